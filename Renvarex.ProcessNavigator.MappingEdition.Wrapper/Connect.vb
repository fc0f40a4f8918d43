' Connects the add-in to Visio and drives its ribbon. On connection it creates the shared process
' model and an application event sink, then rewrites Visio's stencil, template and add-on search
' paths. When the ribbon UI is in use, the ribbon is refreshed whenever the sink reports a window
' change. Ribbon callbacks take control text from a dictionary filled when the ribbon loads, and
' they decide enablement from the active document and window. Button presses are not carried out
' here: each becomes a marker string queued on the Visio application, and on shutdown the sink is
' deleted and the shared model disposed.
Imports Microsoft.Office.Core
Imports Renvarex.ProcessNavigator.MappingEdition.Progress
Imports Renvarex.ProcessNavigator.Common.DrillDown
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports visio = Microsoft.Office.Interop.Visio

<Runtime.InteropServices.ProgId("trMEWrapper_Net.Connect"), _
Runtime.InteropServices.Guid("19627800-CD77-4888-AB33-962E800B63A6"), _
Runtime.InteropServices.ComVisible(True)> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2, IRibbonExtensibility

    ''' <summary>
    ''' Stays Nothing until Ribbon_Load runs, so code that refreshes the ribbon must check it first.
    ''' </summary>
    Private mribbon As IRibbonUI 'The ribbon that contains this *Connect* instance
    ''' <summary>
    ''' Each array holds three strings in the order label, screentip, supertip, so that
    ''' GetControlText can index it directly with a RibbonCtrlTextTypes value.
    ''' </summary>
    Private mdictControlsText As Dictionary(Of String, String()) 'Dictionary of control Ids and corresponding types of text
    ''' <summary>
    ''' Set to "|" in the constructor and used to join the fields of the marker strings that
    ''' OnAction and OnAction_WebCall queue.
    ''' </summary>
    Private mstrMarkerSep As String 'Separator for marker event messages

    ''' <summary>
    ''' Created and initialised in OnConnection, then deleted and cleared in OnBeginShutdown.
    ''' </summary>
    Public mobjAppEventSink As clsAppEventSink.IclsAppEventSink

    ''' <summary>
    ''' Assigned in OnConnection from the host's application object; every ribbon callback reads it
    ''' afterwards.
    ''' </summary>
    Private mappVisio As visio.Application

#Region "IRibbonExtensibility Interface"
    ''' <summary>
    ''' Invalidate makes Office query the callbacks again, so GetEnabled and GetLabel return fresh
    ''' values for the current document and window.
    ''' </summary>
    Public Sub UpdateRibbon()
        ' Call this sub if you need to force an update of your ribbon contents
        ' for any reason.

        mribbon.Invalidate()

    End Sub

    ''' <summary>
    ''' Supplies half of the test in GetEnabled: the enable button needs this to be False, while the
    ''' feature buttons need it to be True.
    ''' </summary>
    Private Function IsActiveDocRenvarexTarget() As Boolean

        Return VisioSupport.IsProcessNavigatorDoc(mappVisio.ActiveDocument)

    End Function

    ''' <summary>
    ''' Both conditions depend on the window's Type and SubType. When no window is open, the
    ''' short-circuit returns False before either property is read.
    ''' </summary>
    Private Function IsActiveWindowDrawingType() As Boolean

        'Current window must be a Drawing
        Return Not mappVisio.ActiveWindow Is Nothing AndAlso _
                    mappVisio.ActiveWindow.Type = visio.VisWinTypes.visDrawing AndAlso _
                    mappVisio.ActiveWindow.SubType = 128

    End Function

    ''' <summary>
    ''' The ribbon XML is held in an embedded resource and returned whatever ribbonID is passed.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI

        Return My.Resources.Resources.Ribbon

    End Function

    ''' <summary>
    ''' The text dictionary is built before the ribbon reference is stored. A second load rebuilds
    ''' it from scratch, so the Add calls never meet an existing key.
    ''' </summary>
    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)

        LoadControlsText()

        mribbon = ribbonUI

    End Sub

    ''' <summary>
    ''' The enable button and the feature buttons are mutually exclusive. With a drawing window
    ''' active, an ordinary document enables only the enable button, while a document already
    ''' recognised as a target enables the feature buttons but not the enable button. Any other
    ''' window disables all of them, and ids not listed here return False.
    ''' </summary>
    Public Function GetEnabled(ByVal control As IRibbonControl) As Boolean

        Select Case control.Id

            Case "btnRenvarexEnable"
                Return Not IsActiveDocRenvarexTarget() AndAlso IsActiveWindowDrawingType()

            Case "btnQuickSim", "btnAutoLayout", "btnAutoLayoutPositional", "btnShapeProps", _
                 "btnDrillDown", "btnOptions"

                Return IsActiveDocRenvarexTarget() AndAlso IsActiveWindowDrawingType()

            Case Else
                WarnControlNotFound("GetEnabled", control.Id)

                Return False

        End Select

    End Function

    ''' <summary>
    ''' The two tab labels are fixed in code rather than taken from the dictionary, so that their
    ''' case can follow the host's type-library version. Every other control takes its label from
    ''' the dictionary.
    ''' </summary>
    Public Function GetLabel(ByVal control As IRibbonControl) As String

        If control.Id = "tabRenvarex" Then

            Dim strTabLabel As String = "Renvarex"

            If mappVisio.TypelibMinorVersion = 15 Then

                'Visio 2013 requires labels for ribbon tabs to be upper case
                Return strTabLabel.ToUpper()

            Else

                Return strTabLabel

            End If

        ElseIf control.Id = "tabPnTools" Then

            Dim strTabLabel As String = "Process Navigator Tools"

            If mappVisio.TypelibMinorVersion = 15 Then

                'Visio 2013 requires labels for ribbon tabs to be upper case
                Return strTabLabel.ToUpper()

            Else

                Return strTabLabel

            End If

        Else

            ' An empty result means the id is not in the dictionary, or the dictionary has not
            ' been loaded yet.
            Dim strLabel As String = GetControlText(control, RibbonCtrlTextTypes.Label)

            If String.IsNullOrEmpty(strLabel) Then
                WarnControlNotFound("GetLabel", control.Id)
            End If

            Return strLabel

        End If

    End Function

    ''' <summary>
    ''' Group entries store empty tips, so a group asking for a screentip gets String.Empty and also
    ''' reaches WarnControlNotFound.
    ''' </summary>
    Public Function GetScreentip(ByVal control As IRibbonControl) As String

        Dim strScreentip As String = GetControlText(control, RibbonCtrlTextTypes.Screentip)

        If String.IsNullOrEmpty(strScreentip) Then
            WarnControlNotFound("GetScreentip", control.Id)
        End If

        Return strScreentip

    End Function

    ''' <summary>
    ''' Works the same way as GetScreentip, but reads the third entry of the control's text array.
    ''' </summary>
    Public Function GetSupertip(ByVal control As IRibbonControl) As String

        Dim strSupertip As String = GetControlText(control, RibbonCtrlTextTypes.Supertip)

        If String.IsNullOrEmpty(strSupertip) Then
            WarnControlNotFound("GetSupertip", control.Id)
        End If

        Return strSupertip

    End Function

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so every id below must appear only once. Groups
    ''' carry only a label, while buttons also carry a short screentip and a longer supertip.
    ''' </summary>
    Private Sub LoadControlsText()

        mdictControlsText = New Dictionary(Of String, String())

        mdictControlsText.Add("grpRenvarexDocs", _
                              New String() {"Renvarex Documents", "", ""})
        mdictControlsText.Add("btnRenvarexEnable", _
                              New String() {"Enable", "", ""})

        mdictControlsText.Add("grpSimulation", _
                              New String() {"Simulation", "", ""})

        mdictControlsText.Add("grpLayout", _
                              New String() {"Layout", "", ""})
        mdictControlsText.Add("btnAutoLayout", _
                              New String() {"Auto-Layout", "Auto-Layout", "Auto-Layout this page"})
        mdictControlsText.Add("btnAutoLayoutPositional", _
                              New String() {"Auto-Layout Positional Override", "Positional override for Auto-Layout", _
                                            "Apply a positional override to the selected shapes for Auto-Layout"})

        mdictControlsText.Add("grpShapes", _
                              New String() {"Shapes", "", ""})
        mdictControlsText.Add("btnShapeProps", _
                              New String() {"Shape Properties", "Load shape properties", _
                                            "Loads the properties for the selected shape"})
        mdictControlsText.Add("btnDrillDown", _
                              New String() {"Drill-Down", "Decompose the currently selected Activity or Deliverable", _
                                            "Decomposes the currently selected Activity or Deliverable"})

        mdictControlsText.Add("grpOptions", _
                              New String() {"Options", "", ""})
        mdictControlsText.Add("btnOptions", _
                              New String() {"Options...", "Configure Process Navigator", _
                                            "Shows the Process Navigator Options form"})

        mdictControlsText.Add("grpHelp", _
                              New String() {"Help", "", ""})
        mdictControlsText.Add("btnPNHelp", _
                              New String() {"Process Navigator Help", "Show Process Navigator Help", _
                                            "Shows the Process Navigator Help File"})
        mdictControlsText.Add("btnActivationStatus", _
                              New String() {"Activation Status", "Show the Renvarex Activation Status", _
                                            "Shows the Renvarex Activation Status and allows you to enter a new Activation Code"})
        mdictControlsText.Add("btnCheckUpdates", _
                              New String() {"Check for Updates", "Check the web for updates", _
                                            "Checks the web for updates to Process Navigator"})
        mdictControlsText.Add("btnAbout", _
                              New String() {"About", "About Process Navigator", _
                                            "Displays the Process Navigator About dialog"})

        mdictControlsText.Add("grpPnOnTheWeb", _
                              New String() {"Process Navigator on the Web", "", ""})
        mdictControlsText.Add("btnSupportHome", _
                              New String() {"Support Home", "Open Process Navigator Support Home", _
                                            "Opens the Process Navigator Support Home Web Page"})
        mdictControlsText.Add("btnWebFAQs", _
                              New String() {"FAQs", "Open Process Navigator FAQs", _
                                            "Opens the Process Navigator FAQs Web Page"})
        mdictControlsText.Add("btnWebKB", _
                              New String() {"Knowledge Base", "Open Process Navigator Knowledge Base", _
                                        "Opens the Process Navigator Knowledge Base Web Page"})
        mdictControlsText.Add("btnWebForum", _
                              New String() {"Support Forum", "Open Process Navigator Support Forum", _
                                            "Opens the Process Navigator Support Forum Web Page"})

        mdictControlsText.Add("grpTriBasicTools", New String() {"Basic tools", "", ""})


        mdictControlsText.Add("grpTriSpacingAndConns", New String() {"Spacing and connections", "", ""})


        mdictControlsText.Add("grpTriShpNamesAndStencil", New String() {"Shape names and stencil", "", ""})


        mdictControlsText.Add("grpTriLayers", New String() {"Layers", "", ""})


        mdictControlsText.Add("grpTriPageSize", New String() {"Page size", "", ""})


    End Sub

    ''' <summary>
    ''' Returns String.Empty when the dictionary is still Nothing, the control is Nothing, or the id
    ''' is unknown. Otherwise it indexes the array by the enum value, for example Screentip = 1
    ''' picks the middle string.
    ''' </summary>
    Private Function GetControlText(ByVal control As IRibbonControl, _
                                    ByVal textType As RibbonCtrlTextTypes) As String

        If Not mdictControlsText Is Nothing AndAlso _
            Not control Is Nothing Then

            If mdictControlsText.ContainsKey(control.Id) Then

                Return mdictControlsText(control.Id)(textType)

            End If

        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Each button queues a marker string on Visio instead of running its feature inline. Visio
    ''' raises the marker as an event later, where the string is handled outside this class. Nothing
    ''' is queued before OnConnection has stored the application.
    ''' </summary>
    Public Sub OnAction(ByVal control As IRibbonControl)

        'This call is used for any of the controls that pass an argument
        'when the action function is called.
        '
        If Not mappVisio Is Nothing Then

            Select Case control.Id

                Case "btnRenvarexEnable"
                    mappVisio.QueueMarkerEvent("PNENABLEDOC")

                Case "btnAutoLayout"
                    ' With the separator "|", the queued string is "PNLAYOUTSHAPES||": two
                    ' separators with empty fields between and after them.
                    mappVisio.QueueMarkerEvent(String.Format("PNLAYOUTSHAPES{0}{1}", _
                                                             mstrMarkerSep, mstrMarkerSep))

                Case "btnAutoLayoutPositional"
                    mappVisio.QueueMarkerEvent("PNPOSITIONALOVERRIDE")

                Case "btnShapeProps"
                    mappVisio.QueueMarkerEvent("PNPROPERTIES")

                Case "btnDrillDown"
                    mappVisio.QueueMarkerEvent("PNDRILLDOWN")

                Case "btnOptions"
                    mappVisio.QueueMarkerEvent("PNCONFIGURE")

                Case "btnActivationStatus"
                    mappVisio.QueueMarkerEvent("PNACTIVATIONSTATUS")

                Case "btnCheckUpdates"
                    mappVisio.QueueMarkerEvent("PNCHECKFORUPDATES")

                Case "btnAbout"
                    mappVisio.QueueMarkerEvent("PNABOUT")

                Case Else
                    WarnControlNotFound("OnAction", control.Id)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Only the quick-simulation button is routed to this callback; any other id goes to the
    ''' warning path.
    ''' </summary>
    Public Sub OnAction_Simulation(ByVal control As IRibbonControl)

        'for Simulation controls that pass an argument when the action function is called.
        Select Case control.Id
            Case "btnQuickSim"

                mappVisio.QueueMarkerEvent("PNQUICKSIM")

            Case Else

                WarnControlNotFound("OnAction_Simulation", control.Id)

        End Select
    End Sub
    ''' <summary>
    ''' Help and web buttons are routed here. Each web button queues "PNOPENWEBPAGEFROMENUM", the
    ''' separator, and its OpenWebPages member, which string concatenation turns into its numeric
    ''' value.
    ''' </summary>
    Public Sub OnAction_WebCall(ByVal control As IRibbonControl)
        'As a work-around for "Method or Property ... not implemented" error,
        '  this sub is needed to open Process Navigator Web pages
        'Called from contorls in grpPnOnTheWeb
        'The magic number passed is the id of the Web page to open
        If Not mappVisio Is Nothing Then

            Select Case control.Id

                Case "btnPNHelp"
                    ' Same layout as the layout marker: the name followed by two separators.
                    mappVisio.QueueMarkerEvent(String.Format("PNHELP{0}{1}", _
                                                             mstrMarkerSep, mstrMarkerSep))

                Case "btnSupportHome"
                    mappVisio.QueueMarkerEvent("PNOPENWEBPAGEFROMENUM" & mstrMarkerSep & _
                                               OpenWebPages.PNSupport)

                Case "btnWebFAQs"
                    mappVisio.QueueMarkerEvent("PNOPENWEBPAGEFROMENUM" & mstrMarkerSep & _
                                               OpenWebPages.PNFAQs)

                Case "btnWebKB"
                    mappVisio.QueueMarkerEvent("PNOPENWEBPAGEFROMENUM" & mstrMarkerSep & _
                                               OpenWebPages.PNKnowledgeBase)

                Case "btnWebForum"
                    mappVisio.QueueMarkerEvent("PNOPENWEBPAGEFROMENUM" & mstrMarkerSep & _
                                               OpenWebPages.PNSupportForum)

                Case Else

                    WarnControlNotFound("OnAction", control.Id)

            End Select

        End If

    End Sub

    Private Shared Sub WarnControlNotFound(ByVal methodName As String, ByVal controlId As String)

        'NOTE: leaving this one blank is intentional

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    ''' <summary>
    ''' Cleanup is routed through OnBeginShutdown for every disconnect mode except host shutdown.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As extensibility.ext_DisconnectMode, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        If RemoveMode <> extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
            ' Note that OnBeginShutdown is not called when the host is being shut down
            OnBeginShutdown(custom)
        End If

    End Sub

    ''' <summary>
    ''' Both steps sit in one Try, so an exception from deleting the sink skips disposing the model.
    ''' Any exception is reported to the user in a message box instead of being passed back to the
    ''' host.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

        Try

            mobjAppEventSink.Delete()
            mobjAppEventSink = Nothing

            gProcessModel.Dispose()
            gProcessModel = Nothing

        Catch ex As Exception

            ' Builds the message as namespace.type.method: message, followed by the stack trace,
            ' taking the names from the exception's TargetSite.
            Dim strError As String = "Exception in " & ex.TargetSite.ReflectedType.Namespace & "."
            strError = strError & ex.TargetSite.ReflectedType.Name & "."
            strError = strError & ex.TargetSite.Name & ": "
            strError = strError & ex.Message & vbNewLine & vbNewLine
            strError = strError & "Call stack contents: "
            strError = strError & vbNewLine & ex.StackTrace

            MsgBox(strError, MsgBoxStyle.Exclamation, "Process Navigator")

        End Try

    End Sub

    ''' <summary>
    ''' Order matters here. The shared model and sink are created first, the application must be
    ''' stored before the search paths are set and before the sink is initialised with it, and the
    ''' window handler is attached last and only for the ribbon UI. An exception at any step skips
    ''' the steps after it and is shown in a message box.
    ''' </summary>
    Public Sub OnConnection(ByVal objApplication As Object, ByVal ConnectMode As extensibility.ext_ConnectMode, ByVal objAddInInst As Object, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnConnection

        Try

            System.Windows.Forms.Application.EnableVisualStyles()

            'Instantiate the clsProcessModel class
            '
            gProcessModel = New ProcessModel(enumCallingApplication.trMappingEdition)

            'Instantiate the object for the Application event sink
            '
            mobjAppEventSink = New clsAppEventSink

            'Receive a reference to the application from MSVBA
            '
            mappVisio = objApplication

            'Make sure search path is updated properly on startup.
            '
            EnsureChosenPathInRegistry(mappVisio)

            'initialise the application event sink instance
            '
            mobjAppEventSink.Initialise(mappVisio)

            ' The handler is attached only when the ribbon UI is in use, because its only job is
            ' to refresh the ribbon.
            If VisioSupport.UseRibbonUi Then

                'Define any handlers for applicaton events in this class
                '
                AddHandler mobjAppEventSink.AppWindowsChanged, _
                    AddressOf AppWindowsChangedHandler

            End If

        Catch ex As Exception

            Dim strError As String = "Exception in " & ex.TargetSite.ReflectedType.Namespace & "."
            strError = strError & ex.TargetSite.ReflectedType.Name & "."
            strError = strError & ex.TargetSite.Name & ": "
            strError = strError & ex.Message & vbNewLine & vbNewLine
            strError = strError & "Call stack contents: "
            strError = strError & vbNewLine & ex.StackTrace

            MsgBox(strError, MsgBoxStyle.Exclamation, "Process Navigator")

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Window events can arrive before Ribbon_Load has stored the ribbon, hence the Nothing check.
    ''' </summary>
    Public Sub AppWindowsChangedHandler()

        'Respond to application windows changed event

        If Not mribbon Is Nothing Then
            UpdateRibbon()
        End If

    End Sub

    ''' <summary>
    ''' The separator must be set before any callback builds a marker string, so it is set at
    ''' construction.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'Initialise the separator for marker event messages
        mstrMarkerSep = "|"

    End Sub

    ''' <summary>
    ''' Search paths are updated only when the folder property returns a non-empty string; otherwise
    ''' Visio's paths are left as they are.
    ''' </summary>
    Private Sub EnsureChosenPathInRegistry(ByVal appVisio As visio.Application)
        'Make sure that the path to the correct Visio folder is in the registry

        Dim strThisPath = ProcessNavigatorSupport.ProcessNavigatorFolder
        'This property ends in \Version 12.0\Bin\ (In Visio 2010)

        If strThisPath <> "" Then

            With appVisio
                SetVisioSearchPath(appVisio)

            End With
        End If
    End Sub

    ''' <summary>
    ''' Entries under the base installation folder are removed, and the version-specific template
    ''' folder is added to the stencil and template paths. The add-on path instead gains the
    ''' add-in's own folder.
    ''' </summary>
    Private Sub SetVisioSearchPath(ByVal appVisio As visio.Application)

        Dim pathsToRemove As String() = New String() {
            ProcessNavigatorSupport.BaseInstallationFolder
        }

        Dim pathsToAdd As New List(Of String) From {
            ProcessNavigatorSupport.ProcessNavigatorVisioVersionSpecificTemplateFolder
        }

        With appVisio

            Dim stencilPath As String = ProcessNavigatorSupport.StencilFileName
            ' The stencil file's folder is added only when no folder already in the list is a
            ' case-insensitive prefix of the stencil file name. For example, a stencil inside the
            ' template folder adds nothing extra.
            If Not pathsToAdd.Any(Function(current) stencilPath.StartsWith(current, StringComparison.OrdinalIgnoreCase)) Then
                ' Add the path to the stencil, which may be an alternate location from the PN templates if the user
                ' has assigned new paths through registry settings to override our target locations.
                pathsToAdd.Add(FileSupport.GetPath(stencilPath))
            End If

            Dim newPath As String = UpdateSearchPath(.StencilPaths, pathsToAdd, pathsToRemove)
            ' The property is written back only when the text differs, ignoring case, so an
            ' unchanged path is never reassigned.
            If String.Compare(.StencilPaths, newPath, ignoreCase:=True) <> 0 Then
                .StencilPaths = newPath
            End If

            newPath = UpdateSearchPath(.TemplatePaths, pathsToAdd, pathsToRemove)
            If String.Compare(.TemplatePaths, newPath, ignoreCase:=True) <> 0 Then
                .TemplatePaths = newPath
            End If

            newPath = UpdateSearchPath(.AddonPaths, New String() {ProcessNavigatorSupport.ProcessNavigatorFolder}, pathsToRemove)
            If String.Compare(.AddonPaths, newPath, ignoreCase:=True) <> 0 Then
                .AddonPaths = newPath
            End If
        End With

    End Sub


    ''' <summary>
    ''' Splits on ";", drops every entry that starts with a path to remove, then appends each path
    ''' to add that is not already present, comparing without case. For example, "C:\Old;D:\Base\S"
    ''' with remove "D:\Base" and add "E:\Tpl" gives "C:\Old;E:\Tpl".
    ''' </summary>
    Private Function UpdateSearchPath(searchPath As String, pathsToAdd As IEnumerable(Of String), pathsToRemove As IEnumerable(Of String))
        Dim paths As New List(Of String)(searchPath.Split(";"c))

        paths.RemoveAll(Function(current) pathsToRemove.Any(Function([remove]) current.StartsWith([remove], StringComparison.OrdinalIgnoreCase)))

        For Each path In pathsToAdd
            If Not paths.Contains(path, StringComparer.OrdinalIgnoreCase) Then
                paths.Add(path)
            End If
        Next

        Dim newPath As String = String.Join(";", paths)
        ' When the existing search path is empty, Split yields one empty entry, so the join starts
        ' with ";". For example, an empty path plus "E:\Tpl" joins to ";E:\Tpl", and the leading
        ' separator is trimmed here.
        If newPath.StartsWith(";") Then
            newPath = newPath.Substring(1)
        End If

        Return newPath

    End Function

    ''' <summary>
    ''' The values are used as array indexes into the dictionary entries, so they must stay 0, 1 and
    ''' 2 in this order.
    ''' </summary>
    Public Enum RibbonCtrlTextTypes
        Label = 0
        Screentip = 1
        Supertip = 2
    End Enum

End Class
