' Shows a modal dialog about a connector with a shape on its right-hand side, holding the Visio
' connector that the caller passes in through the Connector property. Help opens the connector
' help page and OK only closes the form. The real effect happens when the form closes: the
' connector's end point is pushed to the right. The caller must set Connector before the dialog
' closes, because the Closed handler reads it.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports PN_MAPPING = Renvarex.ProcessNavigator.MappingEdition
Imports Visio = Microsoft.Office.Interop.Visio
Friend Class frmRightSide
	Inherits System.Windows.Forms.Form


    '--------------------------------------------------------
    'Module Name: frmRightSide
    'Description: This form displays information regarding
    '              Connections which contain a shape on the RightSide of the Connector
    '--------------------------------------------------------

    Private Const c_mstrModuleName As String = "frmRightSide"
    Private Const c_mlngHelpContextID As Integer = 2

#Region "Form Events"

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        OpenWebPage(enumWebPage.trConnectorHelp, True)

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Me.Close()

    End Sub

    Private Sub frmRightSide_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        Dim shpConnector As Visio.Shape
        Dim Cell As Visio.Cell

        shpConnector = mshpConnector
        Cell = shpConnector.Cells("EndX")
        ' Result with visNoCast reads EndX in the cell's own units, and the sum is written back as
        ' a constant formula that replaces any formula the cell held, so an EndX of 3 becomes
        ' 3.25.
        Cell.Formula = CStr(Cell.Result(Visio.VisUnitCodes.visNoCast) + 0.25)
        Cell = Nothing

    End Sub

#End Region

#Region "Form Properties"


    Private mshpConnector As Visio.Shape
    Public WriteOnly Property Connector() As Visio.Shape
        Set(ByVal shpValue As Visio.Shape)
            mshpConnector = shpValue
        End Set
    End Property


#End Region


End Class
