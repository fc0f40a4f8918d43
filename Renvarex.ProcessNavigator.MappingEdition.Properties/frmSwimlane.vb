' A dialog that edits the lane count of a swimlane shape. The Swimlane setter keeps only the map's
' path and the page's GlobalUniqueID, not the object itself. It also clamps the lane count to the
' up-down control's range, so MaxSwimlanes should be set before it. On OK the map and page are
' looked up again from gProcessObjects. If the map, page or swimlane is gone, an exception-type
' event is reported and nothing changes; otherwise the chosen lane count is written back.
Imports VB = Microsoft.VisualBasic
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.MappingEdition
Partial Friend Class frmSwimlane

    Private Const c_mstrModuleName As String = "frmSwimlane"
    Private Const c_mlngHelpContextID As Short = 8

	<System.Diagnostics.DebuggerNonUserCode()>  Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' These identify the swimlane again when the dialog closes, since the map or page may have
    ''' been closed or removed while it was open.
    ''' </summary>
    Private mstrMapName As String
    Private mstrPageID As String


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trFlexilaneHelp, True)
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim mProcessMap As Common.ProcessObjects.Map
        Dim mPage As Common.ProcessObjects.MapPage = Nothing
        Dim mSwimlane As Common.ProcessObjects.Swimlane
        Dim mblnError As Boolean

        ' A Nothing result is treated as meaning the map was closed.
        mProcessMap = gProcessObjects.Maps.Item(mstrMapName)
        If mProcessMap Is Nothing Then
            gEventProgress.ReportEvent("The Swimlanes' containing Map has been closed, its swimlane count was not updated", ProcessNavigatorConstants.enumMessageType.trException)
        Else
            Try
                ' An ArgumentException here means no page has this ID, which is reported as a
                ' removed page. Any other exception is rethrown.
                mPage = mProcessMap.MapPages.Item(mstrPageID)
            Catch ex As ArgumentException
                mblnError = True
                gEventProgress.ReportEvent("The Swimlanes' containing Page has been removed, its swimlane count was not updated", ProcessNavigatorConstants.enumMessageType.trException)
            Catch exc As Exception
                mblnError = True
                Throw exc
            End Try

            If mblnError = False Then
                mSwimlane = mPage.Swimlane
                If mSwimlane Is Nothing Then
                    gEventProgress.ReportEvent("The Swimlanes shape has been deleted, its swimlane count was not updated", ProcessNavigatorConstants.enumMessageType.trException)
                Else
                    ' The up-down Value is a Decimal, so CInt converts it to the integer lane
                    ' count.
                    mSwimlane.Lanes = CInt(udNumber.Value)
                End If
            End If
        End If

        Me.Close()
    End Sub


    Public WriteOnly Property MaxSwimlanes() As Integer
        Set(ByVal Value As Integer)
            udNumber.Maximum = Value
        End Set
    End Property

    Public WriteOnly Property Swimlane() As Common.ProcessObjects.Swimlane
        Set(ByVal Value As Common.ProcessObjects.Swimlane)
            Dim mintLanes As Integer

            ' Reading ParentMap and MapPage requires Value to be non-Nothing.
            mstrMapName = Value.ParentMap.FullPathAndFileName
            mstrPageID = Value.MapPage.GlobalUniqueID

            mintLanes = Value.Lanes
            ' The lane count is clamped because setting a NumericUpDown Value outside
            ' Minimum..Maximum throws. For example, 12 lanes with a Maximum of 8 gives 8.
            If mintLanes > udNumber.Maximum Then
                mintLanes = CInt(udNumber.Maximum)
            ElseIf mintLanes < udNumber.Minimum Then
                mintLanes = CInt(udNumber.Minimum)
            End If

            udNumber.Value = mintLanes

        End Set
    End Property


    ''' <summary>
    ''' Repeats the map and page lookup from cmdOK_Click without reporting anything. A closed map or
    ''' a missing page is skipped silently, and other exceptions propagate.
    ''' </summary>
    Private Sub frmSwimlane_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim mProcessMap As Common.ProcessObjects.Map
        Dim mPage As Common.ProcessObjects.MapPage = Nothing
        Dim mSwimlane As Common.ProcessObjects.Swimlane
        Dim mblnError As Boolean

        mProcessMap = gProcessObjects.Maps.Item(mstrMapName)
        If Not mProcessMap Is Nothing Then
            Try
                mPage = mProcessMap.MapPages.Item(mstrPageID)
            Catch ex As ArgumentException
                mblnError = True
            Catch exc As Exception
                mblnError = True
                Throw exc
            End Try

            If mblnError = False Then
                mSwimlane = mPage.Swimlane
            End If
        End If

    End Sub

End Class
