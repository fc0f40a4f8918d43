' Lets the user pick a Visio template and confirm that its stencils should be applied to the
' loaded documents of the template's type. The browse button fills the path box. The OK button
' checks that the file exists and reads the template's document type. It counts the matching
' objects in gProcessObjects and asks for confirmation. Only after a Yes does it set the two
' properties and close with DialogResult OK, so callers should read them only then.
Imports System.IO
Imports Renvarex.DataAccess
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.Infrastructure
Imports Renvarex.Publication.Progress
Imports Renvarex.DataAccess.Exceptions

Public Class frmFixStencils

    ''' <summary>
    ''' Left unset if the dialog is cancelled or the user answers No.
    ''' </summary>
    Public Property TemplateFileName() As String

    Public Property TemplateDocumentType() As enumPNDocumentType

    Private Sub templateBrowseButton_Click(sender As System.Object, e As System.EventArgs) Handles templateBrowseButton.Click
        ' When the box is empty, browsing starts in the version-specific template folder, with a
        ' trailing separator added. Otherwise it starts from the path already typed.
        Dim sfile As String = frmMain.DefInstance.GetFile("Select the Template",
                                            Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.trFileType.intVisioTemplates,
                                            ((Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.trDialogFlags.intOkayIfExists) Or Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.trDialogFlags.intOkayIfExists),
                                            Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.trdlgType.intOpen,
                                            If(String.IsNullOrEmpty(templateTextBox.Text),
                                                            EnsureTrailingString(Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport.ProcessNavigatorVisioVersionSpecificTemplateFolder, IO.Path.DirectorySeparatorChar, StringComparison.Ordinal),
                                                            templateTextBox.Text),
                                            False
                                            )

        ' An empty result, as from a cancelled dialog, keeps the previous path.
        If sfile <> "" Then
            templateTextBox.Text = sfile
            templateTextBox.Select(templateTextBox.Text.Length - 1, 0)
        End If
    End Sub

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        If String.IsNullOrEmpty(templateTextBox.Text) OrElse Not File.Exists(templateTextBox.Text) Then
            MessageBox.Show("You must select a valid template to continue.", "Invalid Template", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            templateTextBox.Focus()
            Exit Sub
        End If

        Try
            Dim templateType As enumPNDocumentType
            Try
                ' The file is opened read-only. A failure to open it, or an InvalidCastException
                ' when it is not a SolutionXmlFileInterface, is rethrown as a
                ' FileDataAccessException for this path and the Read operation.
                Using infc As VisioFileInterface.VisioFileInterface = VisioFileInterface.VisioFileInterface.GetVisioFileInterface(templateTextBox.Text, FileAccess.Read, False)
                    templateType = CType(infc, VisioFileInterface.SolutionXmlFileInterface).PNDocumentType()
                End Using
            Catch ex As Exception
                Throw New FileDataAccessException(templateTextBox.Text, ex, FileDataAccessException.Operation.Read)
            End Try

            Dim count As Integer = 0
            Dim docType As String = ""
            ' Maps and end-to-end diagrams share one template type, so 3 maps plus 2 E2E diagrams
            ' gives a count of 5. Any other type leaves count at 0 and docType empty, so the
            ' message below is shown with a blank type name.
            Select Case templateType
                Case enumPNDocumentType.trMap
                    count = gProcessObjects.Maps.Count + gProcessObjects.E2EDiagrams.Count
                    docType = "maps / end to end diagrams"
                Case enumPNDocumentType.trProcessHierarchy
                    count = gProcessObjects.ProcessHierarchies.Count
                    docType = "process hierarchies"
                Case enumPNDocumentType.trPlanningChart
                    count = gProcessObjects.PlanningCharts.Count
                    docType = "planning charts"
            End Select
            If count = 0 Then
                MessageBox.Show(String.Format("There are 0 {0} loaded. You must choose a template with a different type or close this dialog and load some {0} to proceed.", docType), (Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(String.Format("No {0}", docType))), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Answering No leaves the dialog open and the properties unchanged.
            If MessageBox.Show(String.Format("This process will update {0} {1}. Do you wish to continue?", count, docType), "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                TemplateFileName = templateTextBox.Text
                TemplateDocumentType = templateType
                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As DataAccessException
            MessageBox.Show(ex.Message, "Invalid Template", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
