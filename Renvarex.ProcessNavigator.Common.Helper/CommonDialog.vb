#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " CommonDialog Class "
''' ---------------------------------------------------------------------------------------
''' <summary>
'''     A class for calling common dialogs. </summary>
''' ---------------------------------------------------------------------------------------
''' 
<System.Runtime.InteropServices.ComVisible(False)>
Public Class CommonDialog

#Region " Methods  "

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the database file. </summary>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenDatabase(Optional ByRef strCurrentFilename As String = "") As String

        ' No boolFileMustExist is passed, so OpenFile's default of True applies and the chosen
        ' file must exist.
        Return CStr(OpenFile("Select the database file", "Access 97 (*.mdb)|*.mdb|All Files (*.*)|*.*", , _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the help file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenHelpFile(Optional ByRef strCaption As String = "Select the Help File", _
                                  Optional ByRef boolFileMustExist As Boolean = True, _
                                  Optional ByRef strCurrentFilename As String = "") As String

        ' These optional parameters are ByRef but never assigned, so the caller's variables come
        ' back unchanged.
        Return CStr(OpenFile(strCaption, "Help Files (*.chm)|*.chm|All Files (*.*)|*.*", boolFileMustExist, _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the HTML file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenHTMLFile(Optional ByRef strCaption As String = "Select the HTML File", _
                                 Optional ByRef boolFileMustExist As Boolean = False, _
                                 Optional ByRef strCurrentFilename As String = "") As String

        Return CStr(OpenFile(strCaption, "HTML Files (*.html;*.htm)|*.html;*.htm|All Files (*.*)|*.*", _
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the icon file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenIconFile(Optional ByRef strCaption As String = "Select the Icon File", _
                                 Optional ByRef strCurrentFilename As String = "") As String

        ' File existence is always required here, and the caller cannot relax it.
        Return CStr(OpenFile(strCaption, "Icon Files (*.ico)|*.ico|All Files (*.*)|*.*", True, _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the log file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenLogFile(Optional ByRef strCaption As String = "Select the Log File", _
                                Optional ByRef boolFileMustExist As Boolean = False, _
                                Optional ByRef strCurrentFilename As String = "") As String

        Return CStr(OpenFile(strCaption, "Log (*.log)|*.log|Text (*.txt)|*.txt|All Files (*.*)|*.*", _
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select a specific file. </summary>
    ''' <param name="strSpecificFileName">
    '''     The specific filename that must be selected. </param>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenSpecificFile(ByVal strSpecificFileName As String, _
                                     Optional ByRef strCaption As String = "Select the File", _
                                     Optional ByRef boolFileMustExist As Boolean = True, _
                                     Optional ByRef strCurrentFilename As String = "") As String

        ' The name serves as both description and pattern, so only files with exactly this name
        ' are listed. Example: "setup.ini" gives the filter "setup.ini|setup.ini". A name
        ' containing "|" makes the filter malformed, and setting Filter then throws
        ' ArgumentException.
        Return CStr(OpenFile(strCaption, strSpecificFileName & "|" & strSpecificFileName, _
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the stylesheet file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenStyleSheetFile(Optional ByRef strCaption As String = "Select the Stylesheet File", _
                                       Optional ByRef strCurrentFilename As String = "") As String

        ' As with icons, existence is always required and cannot be relaxed by the caller.
        Return CStr(OpenFile(strCaption, "Stylesheet Files (*.css)|*.css|All Files (*.*)|*.*", True, _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the text file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenTextFile(Optional ByRef strCaption As String = "Select the Text File", _
                                 Optional ByRef boolFileMustExist As Boolean = True, _
                                 Optional ByRef strCurrentFilename As String = "") As String

        Return CStr(OpenFile(strCaption, "Text (*.txt)|*.txt|All Files (*.*)|*.*", boolFileMustExist, _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the diagram file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenVisioDrawing(Optional ByRef strCaption As String = "Select the Visio Drawing File", _
                                     Optional ByRef boolFileMustExist As Boolean = False, _
                                     Optional ByRef strCurrentFilename As String = "") As String

        Return CStr(OpenFile(strCaption, "Visio Drawing (*.vsd)|*.vsd|All Files (*.*)|*.*", boolFileMustExist, _
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the diagram file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenVisioDrawingVDX(Optional ByRef strCaption As String = "Select the Visio Drawing File", _
                                         Optional ByRef boolFileMustExist As Boolean = False, _
                                         Optional ByRef strCurrentFilename As String = "") As String

        ' At a registered version of 15 or above, both .vsdx and .vsdm drawings are listed, and
        ' below that only .vdx. Example: version 15 gives "Visio Drawing
        ' (*.vsdx;*.vsdm)|*.vsdx;*.vsdm|All Files (*.*)|*.*".
        Dim strFilter As String = If(VisioSupport.GetRegisteredVisioVersion >= 15, "*.vsdx;*.vsdm", "*.vdx")
        Return CStr(OpenFile(strCaption, String.Format("Visio Drawing ({0})|{0}|All Files (*.*)|*.*", strFilter),
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the diagram file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenVisioStencil(Optional ByRef strCaption As String = "Select the Visio Stencil File", _
                                     Optional ByRef boolFileMustExist As Boolean = False, _
                                     Optional ByRef strCurrentFilename As String = "") As String

        ' The .vss pattern is kept in both branches, so older stencils stay selectable at version
        ' 15 and above.
        Dim strFilter As String = If(VisioSupport.GetRegisteredVisioVersion >= 15, "*.vss;*.vssx", "*.vss")
        Return CStr(OpenFile(strCaption, String.Format("Visio Stencil ({0})|{0}|All Files (*.*)|*.*", strFilter),
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the diagram file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenVisioTemplate(Optional ByRef strCaption As String = "Select the Visio Template File",
                                     Optional ByRef boolFileMustExist As Boolean = False,
                                     Optional ByRef strCurrentFilename As String = "") As String

        ' Only one extension is offered for either version. The placeholder appears twice in the
        ' format string, so the description and pattern always agree.
        Dim strExtension As String = If(VisioSupport.GetRegisteredVisioVersion >= 15, "vstm", "vtx")
        Return CStr(OpenFile(strCaption,  String.Format("Visio Template (*.{0})|*.{0}|All Files (*.*)|*.*", strExtension),
                             boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the XML file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenXMLFile(Optional ByRef strCaption As String = "Select the XML File", _
                                Optional ByRef boolFileMustExist As Boolean = False, _
                                Optional ByRef strCurrentFilename As String = "") As String

        ' This filter has no "All Files" entry, so only .xml files can be picked from the list.
        Return CStr(OpenFile(strCaption, "XML File (*.xml)|*.xml", boolFileMustExist, strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens the dialog to ask the user to select the Excel template file. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function OpenExcelTemplate(Optional ByRef strCaption As String = "Select the Excel Template File",
                                Optional ByRef boolFileMustExist As Boolean = False,
                                Optional ByRef strCurrentFilename As String = "") As String

        Return CStr(OpenFile(strCaption, "Excel Template (*.xlt)|*.xlt|All Files (*.*)|*.*", boolFileMustExist,
                             strCurrentFilename))

    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Opens a dialog to ask the user to select a filename. </summary>
    ''' <param name="strCaption">
    '''     The caption for the dialog. </param>
    ''' <param name="strFilter">
    '''     The filter to apply to the dialog. </param>
    ''' <param name="boolFileMustExist">
    '''     True if the selected file has to exist, false otherwise. </param>
    ''' <param name="strCurrentFilename">
    '''     The currently selected filename. </param>
    ''' <returns>
    '''     The selected filename. </returns>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Private Function OpenFile(ByVal strCaption As String, ByVal strFilter As String, _
                      Optional ByVal boolFileMustExist As Boolean = True, _
                      Optional ByVal strCurrentFilename As String = "") As Object

        ' Filter text is pairs of description and pattern separated by "|". An odd number of parts
        ' makes setting Filter throw ArgumentException.
        Dim objFileDialog As New Windows.Forms.OpenFileDialog
        Dim strPath As String

        With objFileDialog
            .Filter = strFilter
            ' FilterIndex is 1-based, so this selects the first pair. Every caller puts its
            ' specific file type there rather than "All Files".
            .FilterIndex = 1
            .Title = strCaption

            ' Trim treats Nothing and whitespace-only names as no current file.
            If Trim(strCurrentFilename) = "" Then
                ' With no current file, the start folder is derived from the drive of the system
                ' folder, with a trailing slash added. Mono has no system folder: the path stays "".
                strPath = FileSupport.GetSystemFolder
                If strPath <> "" Then strPath = FileSupport.GetDrive(strPath)
                If strPath <> "" Then strPath = FileSupport.EnsurePathWithTrailingSlash(strPath)
                ' An empty path leaves InitialDirectory unset, and the dialog falls back to its
                ' own default folder.
                If strPath <> "" Then
                    .InitialDirectory = strPath
                End If
            Else
                ' The folder of the current file is passed through GetExistingPath before use. An
                ' empty result leaves InitialDirectory unset.
                strPath = FileSupport.GetPath(strCurrentFilename)
                strPath = FileSupport.GetExistingPath(strPath)
                If strPath <> "" Then
                    .InitialDirectory = strPath
                End If
                ' The current name is preset even when no start folder was found, so the user can
                ' accept it unchanged.
                .FileName = strCurrentFilename
            End If
            ' When False, a new file name can be typed, but CheckPathExists still requires its
            ' folder to exist.
            .CheckFileExists = boolFileMustExist
            ' Single selection, so FileName holds exactly one path.
            .Multiselect = False
            .CheckPathExists = True
            .ShowReadOnly = False

            ' The dialog is shown without an owner window.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Assigning to the function name sets the return value. No Return statement
                ' follows.
                OpenFile = .FileName
            Else
                ' Cancelling or closing the dialog gives Nothing rather than an empty string.
                OpenFile = Nothing
            End If

            ' The dialog is disposed only after FileName has been read.
            .Dispose()
        End With

        objFileDialog = Nothing

    End Function

#End Region

End Class
#End Region
