Imports System.IO
Imports Microsoft.Win32
Imports System.Xml.Xsl
Imports System.Xml
Imports System.Security.Permissions
Imports Renvarex.ProcessNavigator.Common.Helper

Public Class frmXSLTransform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        gEventProgress = gEventProgress

    End Sub

    ''' <summary>
    ''' Opens a file picker for the XSL report definition and puts the chosen path in txtXSLFile.
    ''' The starting folder is found in three steps: the folder last used, then the configured
    ''' catalogue transforms folder, then a default folder. Any failure goes to gEventProgress as an
    ''' unanticipated exception rather than propagating.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ErrString As String
        Dim InitialDirectory As String
        Try
            Me.OpenFileDialog1.Multiselect = False
            Me.OpenFileDialog1.Filter = "Xsl Transforms(*.xs*)|*.xs*|All files (*.*)|*.*"
            Me.OpenFileDialog1.Title = "Select User Defined Report"
            Me.OpenFileDialog1.RestoreDirectory = False

            '**** get the path last used
            InitialDirectory = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Transform Path", ""))
            ' An empty registry value means no transform has been picked yet, so it falls through
            ' to the system-wide transforms setting.
            If InitialDirectory = "" Then
                '**** get the system path
                InitialDirectory = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Catalogue Transforms", ""))
                If InitialDirectory = "" Then
                    InitialDirectory = GetDefaultCatalogueTransformsFolder()
                End If
            End If

            Me.OpenFileDialog1.InitialDirectory = InitialDirectory
            If Me.OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                Me.txtXSLFile.Text = Me.OpenFileDialog1.FileName
                ' Only the folder is stored, not the file name, so the next browse starts in the
                ' same directory.
                RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Transform Path", _
                    FileSupport.GetPath(Me.txtXSLFile.Text))
            End If

        Catch ex As Exception
            '** set the user message
            ErrString = "An error occurred when browsing to the report definition file."
            '**** log and display the error.
            gEventProgress.RaiseUnanticipatedException(ErrString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads and compiles the chosen transform, asks the user to confirm, and works out the XML
    ''' input. The input is either the catalogue file the user picked or a temporary catalogue
    ''' written from the loaded maps. It then writes the report to the file named by
    ''' clsReportGenerator and displays it.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim xslt As New XslCompiledTransform
        Dim objReportGenerator As New clsReportGenerator
        Dim blnOK As Boolean = True
        Dim strXMLFileName As String = Nothing
        ' Set only when a temporary catalogue is created, so the Finally block never deletes a
        ' file the user picked.
        Dim blnDeleteXMLFileAfterProcessing As Boolean = False
        Dim strErrMsg As String

        Try

            If Me.txtXSLFile.Text Is Nothing Or Me.txtXSLFile.Text = "" Then
                gEventProgress.ReportEvent("Select a valid report definition file.", ProcessNavigatorConstants.enumMessageType.trException)
            Else
                Dim sXSLFile As String = Me.txtXSLFile.Text
                Try
                    ' XsltSettings.Default leaves the document() function and embedded script
                    ' disabled. The XmlUrlResolver lets xsl:include and xsl:import references be
                    ' resolved.
                    Dim xsltSettings As XsltSettings = XsltSettings.Default
                    ' Malformed XML and XSLT compile errors are caught separately so each can show
                    ' its own message. In both cases blnOK becomes False and the report step is
                    ' skipped.
                    xslt.Load(sXSLFile, xsltSettings, New XmlUrlResolver())
                Catch exXml As XmlException
                    gEventProgress.RaiseAnticipatedExceptionFromString("It was not possible to use the specified report definition file." & Environment.NewLine & _
                                                                       "Check that the report definition file is a valid XSL transform." & Environment.NewLine & _
                                                                        "To help diagnose the problem, the full system output is given below." & Environment.NewLine & _
                                                                        exXml.ToString, exXml.Message)
                    blnOK = False
                Catch exCompile As XsltCompileException
                    ' XsltCompileException carries the source URI, line and position, which are
                    ' copied into the message to help the user locate the error.
                    strErrMsg = "The report definition file would not compile. Please ensure the report definition file is a valid XSL transform." & Environment.NewLine & _
                                "An error was identified in " & exCompile.SourceUri & " at Line " & exCompile.LineNumber & ", Position " & exCompile.LinePosition & "."
                    gEventProgress.RaiseAnticipatedExceptionFromString(strErrMsg, "")
                    blnOK = False
                End Try

                If blnOK Then
                    If MsgBox("The report is about to be generated. It is not possible to display progress during this process, but the report is unlikely to exceed two or three minutes." & _
                              Environment.NewLine & Environment.NewLine & _
                              "Do you want to proceed with the report?", MsgBoxStyle.YesNo, "Process Navigator User Defined Report") = MsgBoxResult.Yes Then
                        ' A catalogue named in txtXMLFile takes precedence. Only when it is empty
                        ' is a catalogue built from the maps in memory.
                        If Me.txtXMLFile.Text IsNot Nothing And Me.txtXMLFile.Text <> "" Then
                            strXMLFileName = Me.txtXMLFile.Text
                        Else
                            If gProcessObjects.Maps.Count > 0 Then
                                ' A uniquely named file in the temp folder avoids overwriting an
                                ' earlier catalogue. The flag set on the next line makes Finally
                                ' remove it.
                                strXMLFileName = FileSupport.GenerateUniqueFilename(FileSupport.GetTempFolder, "tmp")
                                blnDeleteXMLFileAfterProcessing = True
                                gEventProgress.RaiseDisplayProgressMessage("Creating temporary XML catalogue in " & strXMLFileName, ProcessNavigatorConstants.MessageStatus.trLow)
                                gProcessObjects.WriteXMLCatalogue(strXMLFileName)
                            Else
                                gEventProgress.ReportEvent("Please load at least one map before running the report.", ProcessNavigatorConstants.enumMessageType.trException)
                                ' Exit Try jumps past Me.Close, so the form stays open for the
                                ' user to load a map. The Finally block still runs.
                                Exit Try
                            End If
                        End If
                        gEventProgress.RaiseDisplayProgressMessage("Applying User Defined Report " & Me.txtXSLFile.Text, ProcessNavigatorConstants.MessageStatus.trLow)
                        Try
                            ' The output file name comes from the XSL file name without its
                            ' extension. For example, a transform at C:\R\summary.xsl gives
                            ' clsReportGenerator the name summary.
                            xslt.Transform(strXMLFileName, objReportGenerator.GetFileName(StripReportNameFromXSLFileName(sXSLFile)))
                            objReportGenerator.DisplayReport()
                        Catch exXml As XmlException
                            gEventProgress.RaiseAnticipatedExceptionFromString("It was not possible to generate the custom report." & Environment.NewLine & _
                                                                           "Check that the report definition file is a valid XSL transform, and that a valid XML catalogue has been selected." & Environment.NewLine & _
                                                                            "To help diagnose the problem, the full system output is given below." & Environment.NewLine & _
                                                                            exXml.ToString, exXml.Message)
                        End Try
                    End If
                End If

            End If
            ' Also reached when the transform failed to load, so the form closes once the error
            ' has been reported.
            Me.Close()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Failure applying transform.", ex)
        Finally
            ' Runs on success, on error and on Exit Try, so a temporary catalogue never outlives
            ' the click.
            If blnDeleteXMLFileAfterProcessing Then
                If FileSupport.FileExists(strXMLFileName) Then FileSupport.DeleteFile(strXMLFileName)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the file name with its final extension removed, leaving it unchanged when there is
    ''' no extension.
    ''' </summary>
    Private Function StripReportNameFromXSLFileName(ByVal strXSLFileName As String) As String
        Dim strFile As String
        Dim strExt As String
        strFile = FileSupport.GetFileName(strXSLFileName)
        strExt = FileSupport.GetExtension(strXSLFileName)
        If strExt.Length > 0 Then
            ' The extra 1 removes the dot before the extension. For example, summary.xsl has 11
            ' characters and an extension of length 3, so the first 11 − 4 = 7 characters,
            ' summary, are kept.
            strFile = strFile.Substring(0, strFile.Length - (strExt.Length + 1))
        End If
        StripReportNameFromXSLFileName = strFile
    End Function

    ''' <summary>
    ''' Same browse pattern as Button1, but for the XML catalogue. It uses its own registry key for
    ''' the last folder, so catalogue and transform folders are remembered separately.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ErrString As String
        Try
            Me.OpenFileDialog2.Multiselect = False
            Me.OpenFileDialog2.Filter = "Xml Files(*.xml)|*.xml|All files (*.*)|*.*"
            Me.OpenFileDialog2.Title = "Select Xml Catalogue"
            '**** get the path last used
            Me.OpenFileDialog2.InitialDirectory = CStr(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Other Reports Catalogue Path", ""))
            ' With no remembered folder, it starts in My Documents instead of a configured
            ' setting.
            If Me.OpenFileDialog2.InitialDirectory = "" Then
                Me.OpenFileDialog2.InitialDirectory = FileSupport.GetMyDocumentsFolder()
            End If

            If Me.OpenFileDialog2.ShowDialog(Me) = DialogResult.OK Then
                Me.txtXMLFile.Text = Me.OpenFileDialog2.FileName
                RegistryInterface.WriteValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Other Reports Catalogue Path", FileSupport.GetPath(Me.txtXMLFile.Text))
            End If

        Catch ex As Exception
            '** set the user message
            ErrString = "An error occurred when browsing to the Process Navigator XML Catalogue file."
            '**** log and display the error.
            gEventProgress.RaiseUnanticipatedException(ErrString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without running a report. The handler is bound to cmdCancel despite its
    ''' name.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the help page for XSL user defined reports through the shared support routine.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trXSLHelp, True)
    End Sub

End Class
