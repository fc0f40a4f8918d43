' Shows a modal warning for a connector that joins two elements against the connection rules, and
' lets the user delete that connector or keep it. The caller hands the shape in through Connector
' before showing the form. Delete removes the shape through DeleteShape and closes the form, while
' Cancel only closes it. The y and n keys trigger those two buttons, and closing the form always
' drops the held shape reference.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Visio = Microsoft.Office.Interop.Visio
Friend Class frmValidConnection
	Inherits System.Windows.Forms.Form


    '--------------------------------------------------------
    'Module Name: frmValidConnection
    'Description: This form gets displayed if the user connects 2 elements with a connection
    '              which does not follow the rules
    '--------------------------------------------------------


    Private Const c_mstrModuleName As String = "frmValidConnection"

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

#Region "Form Properties"

    Private shpConnector As Visio.Shape

    Public WriteOnly Property Connector() As Visio.Shape
        Set(ByVal shpValue As Visio.Shape)
            shpConnector = shpValue
        End Set
    End Property

#End Region


    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        ' Deletion has to run before Close, because the Closed handler sets the field to Nothing.
        DeleteShape(shpConnector)

        Me.Close()

    End Sub

    Private Sub frmValidConnection_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Codes 121 and 110 are lowercase y and n, so Y and N typed with Shift or Caps Lock do
        ' nothing here.
        Select Case KeyAscii
            Case 121
                Call cmdDelete_Click(cmdDelete, New System.EventArgs())
            Case 110
                Call cmdCancel_Click(cmdCancel, New System.EventArgs())
        End Select
        ' KeyAscii is never changed above, so only a NUL character is marked handled, and y and n
        ' still pass on as normal key presses.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub frmValidConnection_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		
        shpConnector = Nothing

	End Sub
End Class
