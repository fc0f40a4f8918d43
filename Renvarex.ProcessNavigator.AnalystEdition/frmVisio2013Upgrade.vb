' A dialog for choosing which maps to upgrade, whether and where to archive the old VDX files, and
' an overwrite policy for existing VSDM files. The constructor fills the list from the given
' entries. Load then restores the archive and overwrite settings from the current user's registry
' key and checks every row. On OK, IsValid decides whether the dialog closes; only a passing check
' writes the settings back and sets DialogResult to OK. The caller then reads the user's choices
' through the read-only properties.
Imports Renvarex.ProcessNavigator.AnalystEdition.frmVisio2013Upgrade
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.IO
Imports Renvarex.DataAccess
Imports Renvarex.Infrastructure

Public Class frmVisio2013Upgrade

    ''' <summary>
    ''' One list row's data, with fields in the same order as the column indices below.
    ''' </summary>
    Public Structure MapForList
        Property Path As String
        Property Name As String
        Property FullPathAndFileName As String
    End Structure

    ''' <summary>
    ''' Column position of each subitem in a row; MapsToUpgrade reads column 2 to get the full path
    ''' back out.
    ''' </summary>
    Private Enum MapsToUpgradeListViewIndices
        Path = 0
        Name = 1
        FullPathAndFileName = 2
    End Enum

    Public Sub New(mapsForList As MapForList())
        MyBase.New
        InitializeComponent()
        ' The string array order must match MapsToUpgradeListViewIndices, or MapsToUpgrade will
        ' return the wrong column.
        For Each mapItem In mapsForList
            mapsToUpgradeListView.Items.Add(New ListViewItem(New String() {mapItem.Path,
                                            mapItem.Name, mapItem.FullPathAndFileName}))
        Next mapItem   'Create a ListView item, so we can set the CheckBox
    End Sub

    ''' <summary>
    ''' Keeps the archive path controls usable only while archiving is on, including when Load
    ''' restores a different value from the registry.
    ''' </summary>
    Private Sub archiveCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles archiveCheckbox.CheckedChanged
        Dim checked As Boolean = archiveCheckbox.Checked
        archiveLabel.Enabled = checked
        archiveTextBox.Enabled = checked
        archiveBrowseButton.Enabled = checked
    End Sub

    Private Sub archiveBrowseButton_Click(sender As Object, e As EventArgs) Handles archiveBrowseButton.Click
        ' The current path is passed as the starting point, and whatever the call returns replaces
        ' the text.
        archiveTextBox.Text = BrowseForFolder2(Me, "Please select an archive folder", archiveTextBox.Text)
    End Sub

    Private Sub frmVisio2013Upgrade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A missing value defaults to "True", so archiving starts on; a stored string that CBool
        ' cannot convert throws.
        archiveCheckbox.Checked = CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Archive", "True"))
        archiveTextBox.Text = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Archive Path",
                                                                            ProcessNavigatorSupport.GetDefaultFolder("Process Navigator\Archived VDX files")))
        ' Enum.Parse accepts numeric text or a case-insensitive name. A number outside the enum
        ' parses without error, matches no Case and leaves the radio buttons as designed.
        Dim overwrite As AssemblyConstants.VSDMUpgradeOverwrite = CType([Enum].Parse(GetType(AssemblyConstants.VSDMUpgradeOverwrite),
            CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Overwrite",
                                                         AssemblyConstants.VSDMUpgradeOverwrite.Newer)), True), AssemblyConstants.VSDMUpgradeOverwrite)
        Select Case overwrite
            Case AssemblyConstants.VSDMUpgradeOverwrite.Always
                overwriteAlwaysRadioButton.Checked = True
            Case AssemblyConstants.VSDMUpgradeOverwrite.Newer
                overwriteNewerRadioButton.Checked = True
            Case AssemblyConstants.VSDMUpgradeOverwrite.Never
                overwriteNeverRadioButton.Checked = True
        End Select

        'Check all of the maps in the ListView
        For Each item As ListViewItem In mapsToUpgradeListView.Items
            item.Checked = True
        Next
    End Sub

    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles okButton.Click
        ' On failure the dialog stays open; IsValid has already reported the problem and moved
        ' focus.
        If IsValid() Then
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Archive", Convert.ToString(archiveCheckbox.Checked))
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Archive Path", archiveTextBox.Text)
            ' Stored as an integer, which the numeric branch of Enum.Parse in Load reads back.
            RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "VSDM Upgrade Overwrite", Convert.ToInt32(OverwriteExistingVSDM))
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Function IsValid() As Boolean
        Dim errorMessage As String
        ' The list is checked first, so a click reports at most one problem.
        If mapsToUpgradeListView.CheckedItems.Count = 0 Then
            errorMessage = "Please select one or more maps to upgrade."
            gEventProgress.ReportEvent(errorMessage, ProcessNavigatorConstants.enumMessageType.trException)
            mapsToUpgradeListView.Focus()
            Return False
        End If

        Dim folderValid As Boolean
        Try
            ' OrElse short-circuits: with archiving off the path is never tested, so an empty path
            ' passes. Any exception from the check counts as not writable.
            folderValid = archiveCheckbox.Checked = False OrElse FileSupport.IsPathWritable(archiveTextBox.Text)
        Catch ex As Exception
            folderValid = False
        End Try
        If Not folderValid Then
            errorMessage = "The specified archive folder is not writable."
            gEventProgress.ReportEvent(errorMessage, ProcessNavigatorConstants.enumMessageType.trException)
            archiveTextBox.Focus()
            Return False
        End If

        'All is well
        Return True
    End Function

    ''' <summary>
    ''' Full paths of the checked rows, in list order. The result is empty if nothing is checked,
    ''' but OK cannot succeed in that state.
    ''' </summary>
    Friend ReadOnly Property MapsToUpgrade As String()
        Get
            Return mapsToUpgradeListView.CheckedItems.AsEnumerable(Of ListViewItem)().
                Select(Function(lvi) lvi.SubItems(MapsToUpgradeListViewIndices.FullPathAndFileName).Text).ToArray()
        End Get
    End Property

    Friend ReadOnly Property ArchiveVDXFiles As Boolean
        Get
            Return archiveCheckbox.Checked
        End Get
    End Property

    ''' <summary>
    ''' Raw text, validated only when archiving is on.
    ''' </summary>
    Friend ReadOnly Property ArchiveVDXFilesFolder As String
        Get
            Return archiveTextBox.Text
        End Get
    End Property

    Friend ReadOnly Property OverwriteExistingVSDM As AssemblyConstants.VSDMUpgradeOverwrite
        Get
            ' Newer is the fallback if no radio button is checked.
            Dim refresh As AssemblyConstants.VSDMUpgradeOverwrite = AssemblyConstants.VSDMUpgradeOverwrite.Newer
            If overwriteAlwaysRadioButton.Checked Then
                refresh = AssemblyConstants.VSDMUpgradeOverwrite.Always
            ElseIf overwriteNewerRadioButton.Checked Then
                refresh = AssemblyConstants.VSDMUpgradeOverwrite.Newer
            ElseIf overwriteNeverRadioButton.Checked Then
                refresh = AssemblyConstants.VSDMUpgradeOverwrite.Never
            End If

            Return refresh
        End Get
    End Property

    Private Sub mapsToUpgradeListView_KeyDown(sender As Object, e As KeyEventArgs) Handles mapsToUpgradeListView.KeyDown
        ' Only Ctrl+A is handled here; other keys get the default ListView handling.
        If e.Control AndAlso e.KeyCode = Keys.A Then ListViewSelectAll(mapsToUpgradeListView)
    End Sub

End Class
