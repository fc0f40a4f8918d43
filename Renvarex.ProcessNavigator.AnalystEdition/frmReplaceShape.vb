' Collects a list of shape-replace jobs, each with a shape to find, a replacement shape,
' preserve-properties and replace-variants flags and a stencil path, and keeps them as rows of
' lvwJobList. cmdAdd checks the input fields and appends a row, and cmdOK requires at least one
' row, plus the background settings when that option is checked, before it sets DialogResult to
' OK. The caller then reads JobList and the read-only properties from the form. The context menu
' saves the rows to an XML file under ProcessNavigator/ReplaceShapeJobList/Job, loads them back,
' or clears them, and cmdBrowse remembers the last chosen stencil in a current-user registry
' value.
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class frmReplaceShape

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        gEventProgress = gEventProgress

    End Sub

#Region " Vars and Properties "

    ''' <summary>
    ''' Only the Checked state counts as True, so an Indeterminate checkbox reads as False.
    ''' </summary>
    Public ReadOnly Property PreserveProperties() As Boolean
        Get
            If chkPreserveProperties.CheckState = CheckState.Checked Then Return True Else Return False
        End Get
    End Property
    Public ReadOnly Property ReplaceWith() As String
        Get
            Return txtReplace.Text
        End Get
    End Property
    Public ReadOnly Property Stencil() As String
        Get
            Return txtStencilName.Text
        End Get
    End Property
    Public ReadOnly Property SearchFor() As String
        Get
            Return txtFind.Text
        End Get
    End Property
    Public ReadOnly Property BackgroundShape() As String
        Get
            Return txtBackgroundShape.Text
        End Get
    End Property
    ''' <summary>
    ''' As with PreserveProperties, only CheckState.Checked gives True.
    ''' </summary>
    Public ReadOnly Property UpdateBackground() As Boolean
        Get
            If chkCreateBackground.CheckState = CheckState.Checked Then Return True Else Return False
        End Get
    End Property
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' cancel starts False, so every check below runs and each one reports its own message. With
    ''' the background option checked and both text boxes empty, for example, two messages are
    ''' reported before the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim cancel As Boolean
        If Not cancel Then
            If UpdateBackground Then
                If BackgroundShape = String.Empty Then
                    gEventProgress.ReportEvent("Please specify a stencil for the background shape.", ProcessNavigatorConstants.enumMessageType.trException)
                    cancel = True
                End If
                If Stencil = String.Empty Then
                    gEventProgress.ReportEvent("Please specify a stencil for the background shape.", ProcessNavigatorConstants.enumMessageType.trException)
                    cancel = True
                End If
            End If
            ' The job rows, not the current Find/Replace text boxes, are what the caller acts on,
            ' so OK is refused until Add has produced at least one row.
            If lvwJobList.Items.Count = 0 Then
                gEventProgress.ReportEvent("Please click the Add button so that at least 1 Shape Replace is performed.", ProcessNavigatorConstants.enumMessageType.trException)
                cancel = True
            End If
        End If

        If Not cancel Then
            ' The form is hidden rather than closed, so the caller can still read JobList and the
            ' properties after the dialog returns.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trShapeReplaceHelp, True)

    End Sub
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim sNewFileName As String
        Dim sInitFileName As String = ""

        Try
            ' The stencil already entered takes precedence as the dialog's starting path;
            ' otherwise the path saved by the last successful browse is used.
            If txtStencilName.Text <> "" Then
                sInitFileName = txtStencilName.Text
            Else
                sInitFileName = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Replace Shape Path", ""))
            End If
            sNewFileName = frmMain.DefInstance.GetFile("Select the Stencil", ProcessNavigatorConstants.trFileType.intStencilFiles, ProcessNavigatorConstants.trDialogFlags.intSelectTHEFile, ProcessNavigatorConstants.trdlgType.intOpen, sInitFileName, False)
            ' An empty result means nothing was chosen, so the text box and the stored registry
            ' path stay as they were.
            If sNewFileName <> "" Then
                txtStencilName.Text = sNewFileName
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Replace Shape Path", txtStencilName.Text)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred when browsing to the Stencil file.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This toggles the current Enabled state instead of copying Checked. The text box and checkbox
    ''' stay in step only if the designer's starting states already match, for example disabled
    ''' while unchecked.
    ''' </summary>
    Private Sub chkCreateBackground_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCreateBackground.CheckedChanged
        txtBackgroundShape.Enabled = Not (txtBackgroundShape.Enabled)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim cancel As Boolean
        If Not cancel Then
            ' The checks are independent, so an empty Find and a rejected Replace both report in
            ' one click.
            If SearchFor = String.Empty Then
                gEventProgress.ReportEvent("Please specify a shape to replace.", ProcessNavigatorConstants.enumMessageType.trException)
                cancel = True
            End If
            ' An empty replacement means the found shape is deleted, which needs an explicit Yes.
            ' Answering No cancels the add.
            If ReplaceWith = String.Empty Then
                If MsgBox("No shape has been specified to replace with, are you sure you want to delete the shape from the maps?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                    gEventProgress.ReportEvent("Please specify a shape to replace with or choose to delete.", ProcessNavigatorConstants.enumMessageType.trException)
                    cancel = True
                End If
            ElseIf ReplaceWith.Trim(" "c) = String.Empty Then
                gEventProgress.ReportEvent("Please specify a shape name to replace with (a set of space characters is invalid).", ProcessNavigatorConstants.enumMessageType.trException)
                cancel = True
            End If
        End If
        ' This check sits outside the block above, and a stencil is demanded only when there is a
        ' replacement. With Find "A", Replace "" and no stencil, answering Yes adds a delete row
        ' with an empty stencil column.
        If Stencil = String.Empty And ReplaceWith <> String.Empty Then
            gEventProgress.ReportEvent("Please specify a stencil containing the new shape.", ProcessNavigatorConstants.enumMessageType.trException)
            cancel = True
        End If
        If Not cancel Then
            ' The column order is find, replace, preserve, variants, stencil. mnuOpen builds rows
            ' in the same order, and ReplaceShapeJobItem is built from these rows, so all three
            ' must change together.
            Dim lviJobLine As New Windows.Forms.ListViewItem(txtFind.Text)
            lviJobLine.SubItems.Add(txtReplace.Text)
            lviJobLine.SubItems.Add(chkPreserveProperties.Checked.ToString)
            lviJobLine.SubItems.Add(chkReplaceVariants.Checked.ToString)
            lviJobLine.SubItems.Add(txtStencilName.Text)
            lvwJobList.Items.Add(lviJobLine)
        End If
    End Sub

    ''' <summary>
    ''' Each call builds a new Collection from the rows as they are at that moment. Later edits to
    ''' the list do not change a collection already returned.
    ''' </summary>
    Friend ReadOnly Property JobList() As Collection
        Get
            Dim colCollection As New Collection
            Dim item As Windows.Forms.ListViewItem
            For Each item In lvwJobList.Items
                Dim jobItem As New ReplaceShapeJobItem(item)
                colCollection.Add(jobItem)
            Next
            Return colCollection
        End Get
    End Property

#Region "Context Menu Handlers"
    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        ' Do File Open Dialog
        Dim dlgOpen As New Windows.Forms.OpenFileDialog
        dlgOpen.Title = "Choose Replace Shape Job List XML File"
        dlgOpen.DefaultExt = "xml"
        dlgOpen.Filter = "XML Document|*.xml"
        dlgOpen.FileName = ""
        ' The dialog result is ignored. Cancelling is detected because FileName was preset to
        ' empty and stays empty.
        dlgOpen.ShowDialog(Me)

        If dlgOpen.FileName <> "" Then
            Dim doc As New System.Xml.XmlDocument
            Try
                doc.Load(dlgOpen.FileName)
            Catch ex As Exception
                gEventProgress.ReportEvent("The job list file could not be opened: " & ex.Message, ProcessNavigatorConstants.enumMessageType.trException)
                Exit Sub
            End Try
            ' The rows are cleared only after the file has loaded, so a file that fails to parse
            ' leaves the existing jobs in place.
            lvwJobList.Items.Clear()
            ' get the root element
            Dim root As System.Xml.XmlElement = doc.DocumentElement
            ' The path is relative to the document element, whose name is not checked. It matches
            ' the ProcessNavigator/ReplaceShapeJobList/Job layout that mnuSave writes.
            Dim njList As System.Xml.XmlNodeList = root.SelectNodes("ReplaceShapeJobList/Job")
            For Each node As System.Xml.XmlNode In njList
                Dim sValue As String
                Dim nnode As System.Xml.XmlNode = node.SelectSingleNode("FindWhat")
                If nnode Is Nothing Then
                    sValue = ""
                Else
                    sValue = nnode.InnerText
                End If
                Dim lviLine As New Windows.Forms.ListViewItem(sValue)
                nnode = node.SelectSingleNode("ReplaceWith")
                If nnode Is Nothing Then
                    sValue = ""
                Else
                    sValue = nnode.InnerText
                End If
                lviLine.SubItems.Add(sValue)
                ' A missing flag element defaults to "True", while missing text elements default
                ' to an empty string. Element text is copied as-is without checking that it is a
                ' valid Boolean.
                nnode = node.SelectSingleNode("PreserveProperties")
                If nnode Is Nothing Then
                    sValue = Boolean.TrueString
                Else
                    sValue = nnode.InnerText
                End If
                lviLine.SubItems.Add(sValue)
                nnode = node.SelectSingleNode("ReplaceVariants")
                If nnode Is Nothing Then
                    sValue = Boolean.TrueString
                Else
                    sValue = nnode.InnerText
                End If
                lviLine.SubItems.Add(sValue)
                nnode = node.SelectSingleNode("StencilName")
                If nnode Is Nothing Then
                    sValue = ""
                Else
                    sValue = nnode.InnerText
                End If
                lviLine.SubItems.Add(sValue)
                lvwJobList.Items.Add(lviLine)
            Next
            doc = Nothing
        End If
    End Sub

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        ' The job rows are read before the dialog opens, so the saved content is the list as it
        ' was when Save was clicked.
        Dim colPane As Collection = JobList

        Dim dlgSave As New Windows.Forms.SaveFileDialog
        dlgSave.Title = "Specify Replace Shape Job List XML File"
        dlgSave.DefaultExt = "xml"
        dlgSave.Filter = "XML|*.xml"
        dlgSave.OverwritePrompt = True
        dlgSave.FileName = ""
        dlgSave.ShowDialog(Me)
        If dlgSave.FileName <> "" Then
            ' The file is created or overwritten directly. OverwritePrompt makes the dialog ask
            ' first when the file already exists.
            Dim writer As New System.Xml.XmlTextWriter(dlgSave.FileName, System.Text.Encoding.UTF8)
            writer.Formatting = System.Xml.Formatting.Indented
            writer.Indentation = 4
            writer.WriteStartDocument()
            writer.WriteComment("Process Navigator Replace Shape Job List XML File")
            writer.WriteStartElement("ProcessNavigator")
            writer.WriteStartElement("ReplaceShapeJobList")
            For Each item As ReplaceShapeJobItem In colPane
                writer.WriteStartElement("Job")
                writer.WriteStartElement("FindWhat")
                ' WriteString escapes markup characters in shape names and paths, so they read
                ' back unchanged through InnerText.
                writer.WriteString(item.FindWhat)
                ' WriteFullEndElement writes an explicit end tag even for an empty value, so an
                ' empty ReplaceWith still produces the element and loads back as "".
                writer.WriteFullEndElement()
                writer.WriteStartElement("ReplaceWith")
                writer.WriteString(item.ReplaceWith)
                writer.WriteFullEndElement()
                writer.WriteStartElement("PreserveProperties")
                ' Boolean.ToString only ever yields "True" or "False", so it is written raw
                ' without escaping. These are the same strings mnuOpen puts into the flag columns.
                writer.WriteRaw(item.PreserveProperties.ToString)
                writer.WriteFullEndElement()
                writer.WriteStartElement("ReplaceVariants")
                writer.WriteRaw(item.ReplaceVariants.ToString)
                writer.WriteFullEndElement()
                writer.WriteStartElement("StencilName")
                writer.WriteString(item.StencilName)
                writer.WriteFullEndElement()
                ' This closes the Job element, and the two calls after the loop close
                ' ReplaceShapeJobList and then ProcessNavigator, in the reverse of their opening
                ' order.
                writer.WriteFullEndElement()
            Next
            writer.WriteFullEndElement()
            writer.WriteFullEndElement()
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()
        End If
    End Sub

    Private Sub mnuClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        ' All rows are removed without confirmation, so OK is refused until a new job is added or
        ' a job list is loaded.
        lvwJobList.Items.Clear()
    End Sub
#End Region

#End Region
End Class
