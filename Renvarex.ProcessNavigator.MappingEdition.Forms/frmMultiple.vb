' Shows a dialog tied to one Visio connector and the side of a shape it meets. When the dialog
' closes for any reason, the code moves the connector's end point a quarter unit outward from that
' side. The constructor stores the side and the connector, and the Closed handler reads them. The
' help button opens the connector help page.
Imports Visio = Microsoft.Office.Interop.Visio

Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport

Friend Class frmMultiple
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both fields are set only in the constructor and are read only in the Closed handler.
    ''' </summary>
    Private mshpConnector As Visio.Shape
    Private mlngSide As Integer

    Private Const c_mstrModuleName As String = "frmMultiple"
    Private Const c_mlngHelpContextID As Integer = 0

#Region "Constructor/Destructors"
    Public Sub New(ByVal intSide As Integer, ByVal shpConnector As Visio.Shape)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mlngSide = intSide
        mshpConnector = shpConnector

    End Sub

#End Region

#Region "Form Level Events"
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Call OpenWebPage(enumWebPage.trConnectorHelp, True)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmMultiple_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        Try
            ' A side other than top, left or bottom leaves the connector unchanged. For example,
            ' top with EndY 3 becomes 3.25, replacing any formula with that constant.
            Select Case mlngSide
                Case ShapeSides.sstop
                    With mshpConnector.Cells("EndY")
                        .Formula = .Result(Visio.VisUnitCodes.visNoCast) + 0.25
                    End With
                Case ShapeSides.ssLeft
                    With mshpConnector.Cells("EndX")
                        .Formula = .Result(Visio.VisUnitCodes.visNoCast) - 0.25
                    End With
                Case ShapeSides.ssBottom
                    With mshpConnector.Cells("EndY")
                        .Formula = .Result(Visio.VisUnitCodes.visNoCast) - 0.25
                    End With
            End Select

        Catch excError As System.Runtime.InteropServices.COMException
            ' One COM error code is ignored so the close finishes quietly. Any other code is
            ' rethrown.
            Select Case excError.ErrorCode
                Case -2032465756
                Case Else
                    Throw excError
            End Select

        Catch excError As System.Exception
            Throw excError
        End Try

    End Sub
#End Region

End Class
