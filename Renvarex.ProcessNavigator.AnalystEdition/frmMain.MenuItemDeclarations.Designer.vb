Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuDeleteallOffPageConnectors As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuGenerateNextLevel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGenerateProcessHierarchy As System.Windows.Forms.MenuItem
    Friend WithEvents imgLoading As System.Windows.Forms.PictureBox
    Friend WithEvents pnlImportProperties As System.Windows.Forms.Panel
    Friend WithEvents imgImportProperties As System.Windows.Forms.PictureBox
    Friend WithEvents imgImportPropertiesDisabled As System.Windows.Forms.PictureBox
    Friend WithEvents imgImportPropertiesDown As System.Windows.Forms.PictureBox
    Friend WithEvents imgImportPropertiesOver As System.Windows.Forms.PictureBox
    Friend WithEvents mnuToolsRunTaskFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGenerateE2E As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataManagers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateDataManager As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefreshLevels As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMappingOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDataManager As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchroniseAllDataManagers As System.Windows.Forms.MenuItem
    Friend WithEvents dlgDataManagerFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuToolsPreviewRetainedHTML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditLoadAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUnloadAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpGettingStarted As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsRepeatLastTaskSet As System.Windows.Forms.MenuItem
    Friend WithEvents sepTaskSet As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpgradeSeperator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVSDMUpgrade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVSTMUpgrade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVSTMUpgradeDivider As System.Windows.Forms.MenuItem
    Friend WithEvents timFileDelete As System.Windows.Forms.Timer
    Friend WithEvents mnuProcessMetrics As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMPSR As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMPCR As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMPTR As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGeneratePlanningChart As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMDPDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMDPInvisible As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPMDPDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsUnlockDivider As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsUnlock As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsFixStencils As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

End Class
