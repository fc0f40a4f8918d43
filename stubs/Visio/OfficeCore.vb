' Stands in for Microsoft Visio's interop library; this file stands in for the Office shared library
' (Microsoft.Office.Core ribbon interfaces, the COM add-ins of Application.COMAddIns) and Extensibility (IDTExtensibility2) that a Visio COM add-in implements.

Namespace Global.Microsoft.Office.Core

    ''' <summary>The ribbon the host hands to the add-in's onLoad callback.</summary>
    Public Interface IRibbonUI
        Sub Invalidate()
        Sub InvalidateControl(ByVal ControlID As String)
    End Interface

    ''' <summary>The control a ribbon callback is made for.</summary>
    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
        ReadOnly Property Tag As String
    End Interface

    ''' <summary>An add-in that supplies ribbon markup.</summary>
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    ''' <summary>The COM add-ins the host has connected.</summary>
    Public Class COMAddIns
        Friend ReadOnly mList As New List(Of COMAddIn)

        ''' <summary>An add-in by its ProgId.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As COMAddIn
            Get
                Dim objAddIn As COMAddIn = mList.Find(Function(a) String.Compare(a.ProgId, CStr(Index), True) = 0)
                If objAddIn Is Nothing Then Throw New System.Runtime.InteropServices.COMException("The COM add-in " & CStr(Index) & " is not connected.")
                Return objAddIn
            End Get
        End Property
    End Class

    ''' <summary>A connected COM add-in: its ProgId and the object the host made.</summary>
    Public Class COMAddIn
        Public ReadOnly Property ProgId As String
        Public ReadOnly Property [Object] As Object

        Friend Sub New(ByVal strProgId As String, ByVal objAddIn As Object)
            ProgId = strProgId
            [Object] = objAddIn
        End Sub
    End Class

End Namespace

Namespace Global.Extensibility

    Public Enum ext_ConnectMode
        ext_cm_AfterStartup = 0
        ext_cm_Startup = 1
        ext_cm_External = 2
        ext_cm_CommandLine = 3
    End Enum

    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
        ext_dm_UserClosed = 1
    End Enum

    ''' <summary>The add-in's connection to its host.</summary>
    Public Interface IDTExtensibility2
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array)
        Sub OnAddInsUpdate(ByRef custom As System.Array)
        Sub OnStartupComplete(ByRef custom As System.Array)
        Sub OnBeginShutdown(ByRef custom As System.Array)
    End Interface

End Namespace
