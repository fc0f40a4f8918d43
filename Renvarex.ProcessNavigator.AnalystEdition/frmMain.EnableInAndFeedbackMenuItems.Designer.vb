Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuGenerateMatchingRules As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileEnableInSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileEnableInAll As System.Windows.Forms.MenuItem
    Friend WithEvents colHeadExtension As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFeedback As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefreshExcelFiles As System.Windows.Forms.MenuItem
End Class
