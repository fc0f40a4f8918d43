' A dialog that writes positional override properties onto the shapes of a Visio selection, with
' one horizontal and one vertical choice. The constructor stores the selection in mSelObj, which
' cmdOK_Click later reads. The option handlers only retitle, enable or disable the position boxes
' and their tooltips. On OK the typed values are parsed, and relative offsets are written to every
' shape after the first, with the first shape as the anchor. Absolute values or cleared properties
' are then written to every shape, and VisioSupport.ApplyPositionalOverride runs on each shape
' after each write pass.
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Visio = Microsoft.Office.Interop.Visio
Public Class frmPositionalOverride
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal selObj As Visio.Selection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mSelObj = selObj
        ' With a single shape there is nothing to offset from the anchor: the relative loop in
        ' cmdOK_Click runs from 2 to 1 and does nothing, so both relative options are disabled.
        If mSelObj.Count = 1 Then
            optXRelative.Enabled = False
            optYRelative.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Item 1 of this selection is the anchor for relative offsets, and every item receives the
    ''' overrides chosen in cmdOK_Click.
    ''' </summary>
    Private mSelObj As Microsoft.Office.Interop.Visio.Selection

    ''' <summary>
    ''' Sets the label and tooltip only when checked. Enabling the box is left to the No override
    ''' and No change handlers, which enable it whenever they are cleared.
    ''' </summary>
    Private Sub optXAbsolute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXAbsolute.CheckedChanged
        If optXAbsolute.Checked = True Then
            lblXPos.Text = "Position (mm)"
            ToolTip1.SetToolTip(txtXPos, "The absolute position in millimetres from the left hand side of the page")
        End If
    End Sub

    Private Sub optXRelative_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXRelative.CheckedChanged
        If optXRelative.Checked = True Then
            lblXPos.Text = "Offset (mm)"
            ToolTip1.SetToolTip(txtXPos, "The horizontal offset in millimetres from the first shape in the current selection")
        End If
    End Sub

    ''' <summary>
    ''' Runs both when this option is checked and when it is cleared. Clearing re-enables the box so
    ''' an Absolute or Relative choice can take a value, and checking blanks the tooltip so it no
    ''' longer describes a disabled box.
    ''' </summary>
    Private Sub optXNoOverride_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXNoPosOverride.CheckedChanged
        If optXNoPosOverride.Checked = True Then
            lblXPos.Enabled = False
            txtXPos.Enabled = False
            ToolTip1.SetToolTip(txtXPos, "")
        Else
            lblXPos.Enabled = True
            txtXPos.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Disables the box the same way as No override. With No change, however, neither loop in
    ''' cmdOK_Click writes any X property, so existing values remain, whereas No override writes
    ''' empty formulas.
    ''' </summary>
    Private Sub optXNoChange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXNoChange.CheckedChanged
        If optXNoChange.Checked = True Then
            lblXPos.Enabled = False
            txtXPos.Enabled = False
            ToolTip1.SetToolTip(txtXPos, "")
        Else
            lblXPos.Enabled = True
            txtXPos.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the X handler, except that the absolute Y position is measured from the bottom of
    ''' the page.
    ''' </summary>
    Private Sub optYAbsolute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYAbsolute.CheckedChanged
        If optYAbsolute.Checked = True Then
            lblYPos.Text = "Position (mm)"
            ToolTip1.SetToolTip(txtYPos, "The absolute position in millimetres from the bottom of the page")
        End If
    End Sub

    Private Sub optYRelative_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYRelative.CheckedChanged
        If optYRelative.Checked = True Then
            lblYPos.Text = "Offset (mm)"
            ToolTip1.SetToolTip(txtYPos, "The vertical offset in millimetres from the first shape in the current selection.")
        End If
    End Sub

    ''' <summary>
    ''' Vertical counterpart of the X No override handler; clearing it re-enables the Y box.
    ''' </summary>
    Private Sub optYNoOverride_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYNoPosOverride.CheckedChanged
        If optYNoPosOverride.Checked = True Then
            lblYPos.Enabled = False
            txtYPos.Enabled = False
            ToolTip1.SetToolTip(txtYPos, "")
        Else
            lblYPos.Enabled = True
            txtYPos.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Vertical counterpart of the X No change handler: no Y property is touched when it is
    ''' checked.
    ''' </summary>
    Private Sub optYNoChange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optYNoChange.CheckedChanged
        If optYNoChange.Checked = True Then
            lblYPos.Enabled = False
            txtYPos.Enabled = False
            ToolTip1.SetToolTip(txtYPos, "")
        Else
            lblYPos.Enabled = True
            txtYPos.Enabled = True
        End If
    End Sub

    'PURPOSE: Apply positional overrides to all shapes in the selection. Then close this dialog.

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim OKToProceed As Boolean
        Dim dblXPos, dblYPos As Double
        'First check that the new X and Y positions are numeric values (if supplied)
        OKToProceed = True
        ' Text is parsed only when it will be used. CType to Double throws InvalidCastException
        ' for non-numeric text, including an empty box; that case is reported, focus moves to the
        ' box and the dialog stays open. Any other exception is rethrown.
        If (optXAbsolute.Checked = True) Or (optXRelative.Checked = True) Then
            Try
                dblXPos = CType(txtXPos.Text, Double)
            Catch ex As InvalidCastException
                gEventProgress.ReportEvent("The specified horizontal position/offset is not numeric. Please enter a numeric value.", ProcessNavigatorConstants.enumMessageType.trException)
                txtXPos.Focus()
                OKToProceed = False
            Catch ex As Exception
                Throw
            End Try
        End If
        ' Y is checked only after X passes, so a click reports at most one message.
        If OKToProceed = True Then
            If (optYAbsolute.Checked = True) Or (optYRelative.Checked = True) Then
                Try
                    dblYPos = CType(txtYPos.Text, Double)
                Catch ex As InvalidCastException
                    gEventProgress.ReportEvent("The specified vertical position/offset is not numeric. Please enter a numeric value.", ProcessNavigatorConstants.enumMessageType.trException)
                    txtYPos.Focus()
                    OKToProceed = False
                Catch ex As Exception
                    Throw
                End Try
            End If
        End If


        If OKToProceed = True Then
            ' With an empty selection nothing is written, but the dialog still closes.
            If mSelObj.Count > 0 Then
                'Use the first shape in the selection as the anchor. Put a formula in
                'each shape's positional override properties to set its position relative to
                'this anchor (if "relative" option selected) or the page (if "absolute" selected).
                Dim objAnchor As Visio.Shape
                objAnchor = mSelObj.Item(1)
                Dim strAnchorName As String
                strAnchorName = objAnchor.Name
                Dim intCounter As Integer
                Dim objApplyOverride As Visio.Shape
                ' The anchor is skipped because it cannot be offset from itself. The absolute
                ' property of the axis is emptied, so only the relative value and anchor remain.
                ' Example: with A, B, C selected and an X offset of 10, B and C get XRelative =10
                ' mm and XAnchor set to A's name as a quoted string.
                For intCounter = 2 To mSelObj.Count Step 1
                    objApplyOverride = mSelObj.Item(intCounter)
                    If (optXRelative.Checked = True) Then
                        ' The parsed number goes into the formula, not the typed text. For
                        ' example, "25" becomes =25 mm and "-10" becomes =-10 mm.
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XRelative", True, False).Formula = "=" & dblXPos.ToString() & " mm"
                        ' The name is written as a quoted string literal, so the formula holds the
                        ' anchor's name rather than a reference to it.
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAnchor", True, False).Formula = "=""" & strAnchorName & """" '=Name
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAbsolute", True, False).Formula = "="
                    End If
                    If (optYRelative.Checked = True) Then
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YRelative", True, False).Formula = "=" & dblYPos.ToString() & " mm"
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAnchor", True, False).Formula = "=""" & strAnchorName & """" '=Name
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAbsolute", True, False).Formula = "="
                    End If
                    ' Applies each relative override before the second pass; shapes 2 onward are
                    ' applied again at the end of that pass.
                    Call VisioSupport.ApplyPositionalOverride(objApplyOverride)
                Next

                ' This pass covers every shape including the anchor, because absolute and removed
                ' overrides do not depend on an anchor. It writes nothing for an axis set to
                ' relative or No change, so first-pass values survive. Example: X relative with Y
                ' absolute gives the anchor only a Y value and the other shapes both.
                For intCounter = 1 To mSelObj.Count Step 1
                    'Now go through and add the horizontal and vertical overrides to each shape as appropriate.
                    objApplyOverride = mSelObj.Item(intCounter)
                    If optXNoPosOverride.Checked = True Then
                        'Removing existing horizontal positional override
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XRelative", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAnchor", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAbsolute", True, False).Formula = "="
                    End If
                    If optYNoPosOverride.Checked = True Then
                        'Removing existing vertical positional override
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YRelative", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAnchor", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAbsolute", True, False).Formula = "="
                    End If
                    ' Relative and anchor properties are emptied so the absolute value is the only
                    ' one left for this axis.
                    If optXAbsolute.Checked = True Then
                        'Setting an absolute horizontal override
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XRelative", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAnchor", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "XAbsolute", True, False).Formula = "=" & dblXPos.ToString() & " mm"
                    End If
                    ' Same as the X case, applied to the vertical properties.
                    If optYAbsolute.Checked = True Then
                        'Setting an absolute vertical override
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YRelative", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAnchor", True, False).Formula = "="
                        VisioSupport.GetOrMakeCustomProperty(objApplyOverride, "YAbsolute", True, False).Formula = "=" & dblYPos.ToString() & " mm"
                    End If
                    Call VisioSupport.ApplyPositionalOverride(objApplyOverride)
                Next

            End If
            ' Reached only when every needed value parsed; after a failure the dialog stays open
            ' for correction.
            Me.Close()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' Shows the positional override help page through ProcessNavigatorSupport; no shape is
        ' changed.
        Call ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trPositionalOverride, True)
    End Sub
End Class
