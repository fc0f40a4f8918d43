' Stands in for Microsoft Visio itself (VISIO.EXE) in the part a Visio user sees of the Mapping
' Edition add-in: it makes the Visio Application (the stand-in in stubs/Visio), which connects the
' add-in registered for Visio (Renvarex.ProcessNavigator.MappingEdition.Wrapper.Connect, ProgId trMEWrapper_Net.Connect),
' loads its ribbon, opens a drawing and does what its command line says, then shuts the add-in down.
'
'   mono VISIO.exe <drawing> [command ...]      (a drawing that does not exist is made new)
'
' Commands, run in order:
'   ribbon                  print each ribbon control's label and enabled state
'   press:<control id>      press a ribbon button (its onAction callback, when it is enabled)
'   stencil:<file>          open a stencil beside the drawing
'   drop:<master>,<x>,<y>   drop a master of the drawing or an open stencil on the active page
'   select:<shape>          select a shape of the active page (by name)
'   connect:<from>,<to>[,<connector master>]
'                           glue a connector (default master "Dynamic connector") from one shape to another
'   dblclick:<shape>        double-click a shape (runs its EventDblClick formula)
'   save | saveas:<file>    save the drawing
Option Explicit On

Imports System.Xml
Imports Microsoft.Office.Core
Imports Visio = Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.MappingEdition.Wrapper

Module Program

    Private mappVisio As Visio.Application
    Private mobjAddIn As Connect
    Private mxmlRibbon As XmlDocument
    Private mnsRibbon As XmlNamespaceManager

    ''' <summary>The ribbon Visio hands to the add-in's onLoad callback.</summary>
    Private Class HostRibbonUI
        Implements IRibbonUI

        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            Console.WriteLine("  (ribbon invalidated)")
        End Sub

        Public Sub InvalidateControl(ByVal ControlID As String) Implements IRibbonUI.InvalidateControl
            Console.WriteLine("  (ribbon control invalidated: " & ControlID & ")")
        End Sub
    End Class

    ''' <summary>The control a ribbon callback is made for.</summary>
    Private Class HostRibbonControl
        Implements IRibbonControl

        Private mstrId As String

        Public Sub New(ByVal strId As String)
            mstrId = strId
        End Sub

        Public ReadOnly Property Id As String Implements IRibbonControl.Id
            Get
                Return mstrId
            End Get
        End Property

        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
            Get
                Return mappVisio.ActiveWindow
            End Get
        End Property

        Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
            Get
                Return ""
            End Get
        End Property
    End Class

    Function Main(ByVal args As String()) As Integer

        If args.Length < 1 Then
            Console.WriteLine("Usage: mono VISIO.exe <drawing> [ribbon | press:<id> | stencil:<file> | drop:<master>,<x>,<y> | select:<shape> | connect:<from>,<to> | dblclick:<shape> | save | saveas:<file>] ...")
            Return 2
        End If

        Application.EnableVisualStyles()
        mappVisio = New Visio.Application

        ' Visio connects its COM add-ins as it starts (the stand-in connects those registered for Visio), then asks for their ribbon.
        mobjAddIn = CType(mappVisio.COMAddIns.Item("trMEWrapper_Net.Connect").Object, Connect)
        Console.WriteLine("Connected trMEWrapper_Net.Connect")

        mxmlRibbon = New XmlDocument
        mxmlRibbon.LoadXml(mobjAddIn.GetCustomUI("Microsoft.Visio.Drawing"))
        mnsRibbon = New XmlNamespaceManager(mxmlRibbon.NameTable)
        mnsRibbon.AddNamespace("r", mxmlRibbon.DocumentElement.NamespaceURI)
        CallRibbon(mxmlRibbon.DocumentElement.GetAttribute("onLoad"), New HostRibbonUI)
        Console.WriteLine("Ribbon loaded: " & mxmlRibbon.SelectNodes("//r:button", mnsRibbon).Count & " buttons")

        Dim strDrawing As String = System.IO.Path.GetFullPath(args(0))
        Dim docDrawing As Visio.Document
        If System.IO.File.Exists(strDrawing) Then
            docDrawing = mappVisio.Documents.Open(strDrawing)
            Console.WriteLine("Opened " & docDrawing.FullName)
        Else
            ' A drawing that is not there yet is made new and saved under that name (File > New, Save As).
            docDrawing = mappVisio.Documents.Add("")
            docDrawing.SaveAsEx(strDrawing, 0)
            Console.WriteLine("New drawing " & docDrawing.FullName)
        End If
        DoEvents()

        For intArg As Integer = 1 To args.Length - 1
            Try
                RunCommand(args(intArg))
                DoEvents()
            Catch ex As Exception
                Console.WriteLine("  failed: " & ex.ToString())
            End Try
        Next

        ' Visio closes its documents, then shuts its add-ins down.
        For intDoc As Integer = mappVisio.Documents.Count To 1 Step -1
            Console.WriteLine("Closing " & mappVisio.Documents(intDoc).Name)
            mappVisio.Documents(intDoc).Close()
        Next
        mappVisio.Quit()
        Console.WriteLine("Add-in shut down")
        Return 0
    End Function

    Private Sub RunCommand(ByVal strCommand As String)
        Dim intColon As Integer = strCommand.IndexOf(":"c)
        Dim strVerb As String = If(intColon < 0, strCommand, strCommand.Substring(0, intColon)).ToLower()
        Dim strArgs As String() = If(intColon < 0, New String() {}, strCommand.Substring(intColon + 1).Split(","c))

        Console.WriteLine("> " & strCommand)
        ' With no drawing open (the add-in closes a map it refuses), Visio offers no drawing commands.
        If mappVisio.ActiveDocument Is Nothing AndAlso strVerb <> "stencil" Then
            Console.WriteLine("  no drawing is open")
            Return
        End If
        Select Case strVerb
            Case "ribbon"
                For Each xmlControl As XmlElement In mxmlRibbon.SelectNodes("//r:tab|//r:group|//r:button", mnsRibbon)
                    Console.WriteLine(String.Format("  {0,-26} {1,-34} {2}", xmlControl.GetAttribute("id"), _
                        """" & ControlLabel(xmlControl) & """", If(ControlEnabled(xmlControl), "enabled", "disabled")))
                Next

            Case "press"
                Dim xmlButton As XmlElement = mxmlRibbon.SelectSingleNode("//r:button[@id='" & strArgs(0) & "']", mnsRibbon)
                If xmlButton Is Nothing Then
                    Console.WriteLine("  no such button")
                ElseIf Not ControlEnabled(xmlButton) Then
                    Console.WriteLine("  " & strArgs(0) & " is disabled")
                Else
                    CallRibbon(xmlButton.GetAttribute("onAction"), New HostRibbonControl(strArgs(0)))
                End If

            Case "stencil"
                Dim docStencil As Visio.Document = mappVisio.Documents.OpenEx(System.IO.Path.GetFullPath(strArgs(0)), Visio.VisOpenSaveArgs.visOpenDocked)
                Console.WriteLine("  opened stencil " & docStencil.Name & " (" & docStencil.Masters.Count & " masters)")

            Case "drop"
                Dim shpDropped As Visio.Shape = mappVisio.ActivePage.Drop(FindMaster(strArgs(0)), CDbl(Val(strArgs(1))), CDbl(Val(strArgs(2))))
                Console.WriteLine("  dropped " & shpDropped.Name & " on " & mappVisio.ActivePage.Name)

            Case "select"
                mappVisio.ActiveWindow.Select(mappVisio.ActivePage.Shapes.Item(strArgs(0)), Visio.VisSelectArgs.visDeselectAll + Visio.VisSelectArgs.visSelect)
                Console.WriteLine("  selected " & strArgs(0))

            Case "connect"
                ' As with Visio's connector tool, in one action: a connector is dropped and its ends glued to the two shapes.
                Dim shpConnector As Visio.Shape = Nothing
                mappVisio.RunUserAction(Sub()
                                            shpConnector = mappVisio.ActivePage.Drop(FindMaster(If(strArgs.Length > 2, strArgs(2), "Dynamic connector")), 0, 0)
                                            shpConnector.Cells("BeginX").GlueToPos(mappVisio.ActivePage.Shapes.Item(strArgs(0)), 0.5, 0.5)
                                            shpConnector.Cells("EndX").GlueToPos(mappVisio.ActivePage.Shapes.Item(strArgs(1)), 0.5, 0.5)
                                        End Sub)
                Console.WriteLine("  connected " & strArgs(0) & " to " & strArgs(1) & " with " & shpConnector.Name)

            Case "dblclick"
                DoubleClick(mappVisio.ActivePage.Shapes.Item(strArgs(0)))

            Case "save"
                mappVisio.ActiveDocument.Save()
                Console.WriteLine("  saved " & mappVisio.ActiveDocument.FullName)

            Case "saveas"
                mappVisio.ActiveDocument.SaveAsEx(System.IO.Path.GetFullPath(strArgs(0)), 0)
                Console.WriteLine("  saved as " & mappVisio.ActiveDocument.FullName)

            Case Else
                Console.WriteLine("  unknown command")
        End Select
    End Sub

    ''' <summary>
    ''' Calls a ribbon callback of the add-in by the name the ribbon markup gives it, as Visio does.
    ''' </summary>
    Private Function CallRibbon(ByVal strCallback As String, ByVal objArgument As Object) As Object
        Return CallByName(mobjAddIn, strCallback, CallType.Method, objArgument)
    End Function

    Private Function ControlLabel(ByVal xmlControl As XmlElement) As String
        If xmlControl.HasAttribute("getLabel") Then Return CStr(CallRibbon(xmlControl.GetAttribute("getLabel"), New HostRibbonControl(xmlControl.GetAttribute("id"))))
        Return xmlControl.GetAttribute("label")
    End Function

    Private Function ControlEnabled(ByVal xmlControl As XmlElement) As Boolean
        If xmlControl.HasAttribute("getEnabled") Then Return CBool(CallRibbon(xmlControl.GetAttribute("getEnabled"), New HostRibbonControl(xmlControl.GetAttribute("id"))))
        Return True
    End Function

    Private Function FindMaster(ByVal strMaster As String) As Visio.Master
        For Each docOpen As Visio.Document In mappVisio.Documents
            For Each mstOpen As Visio.Master In docOpen.Masters
                If String.Compare(mstOpen.Name, strMaster, True) = 0 OrElse String.Compare(mstOpen.NameU, strMaster, True) = 0 Then Return mstOpen
            Next
        Next
        Throw New ArgumentException("No open drawing or stencil has a master named " & strMaster)
    End Function

    ''' <summary>
    ''' Runs the shape's double-click action: a queued marker event or a jump to a page. Other
    ''' actions need Visio's formula engine and are only shown.
    ''' </summary>
    Private Sub DoubleClick(ByVal shpTarget As Visio.Shape)
        Dim strFormula As String = ""
        If shpTarget.CellExists("EventDblClick", Visio.VisExistsFlags.visExistsAnywhere) <> 0 Then strFormula = shpTarget.Cells("EventDblClick").Formula
        Dim mtcAction As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(strFormula, "^=?\s*(\w+)\s*\(\s*""(.*)""\s*\)\s*$")
        Console.WriteLine("  double-clicked " & shpTarget.Name & ": " & If(strFormula = "", "(no action)", strFormula))
        If mtcAction.Success Then
            Select Case mtcAction.Groups(1).Value.ToUpper()
                Case "QUEUEMARKEREVENT"
                    mappVisio.QueueMarkerEvent(mtcAction.Groups(2).Value)
                Case "GOTOPAGE"
                    mappVisio.ActiveWindow.Page = mtcAction.Groups(2).Value
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Lets the windows the add-in shows paint and run their events, as Visio's message loop does.
    ''' </summary>
    Private Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Module
