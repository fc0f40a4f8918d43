' Shows why an online activation attempt failed, with a message label sized to its text and a
' details box holding the log gathered in a clsOutput. The constructor picks the message and its
' line count from the failure code. LayoutFormForNumberOfLines then stacks the label, the buttons
' and the details box, and records a contracted and an expanded form height. The More button
' switches between those two heights, so the layout must set both before the first click.
Option Strict On
Option Explicit On 

Friend Class frmActivationFailure
    Inherits System.Windows.Forms.Form

#Region "Private Constants"

    ''' <summary>
    ''' Pixel height given to each line of message text; the same value also spaces the controls
    ''' apart.
    ''' </summary>
    Private Const c_intLabelLineSize As Integer = 13
    Private Const c_intSmallestFormHeight As Integer = 24
    Private Const c_intControlSpacing As Integer = c_intLabelLineSize

#End Region

#Region "Private Variables"

    Private mintExpandedFormHeight As Integer
    Private mintContractedFormHeight As Integer
    Private mintNumberOfLines As Integer

    Private mintProductToActivate As trInterface.enumProducts

#End Region

#Region " New "

    Friend Sub New( _
        ByVal intConnectionFailure As AssemblyConstants.enumActivationFailures, _
        ByRef objOutput As clsOutput)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Form Text
        Me.Text = ProductToActivate

        ' Each failure code sets its message and the number of label lines: four for the unknown
        ' errors, five for a single cause, and six where a missing proxy is also possible. A code
        ' with no case here leaves the label text and the layout unchanged.
        Select Case intConnectionFailure

            Case AssemblyConstants.enumActivationFailures.trUnknownError
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgUnknownError)
                LayoutFormForNumberOfLines(4)

            Case AssemblyConstants.enumActivationFailures.trUnknownConnectionError
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgUnknownConnectionError)
                LayoutFormForNumberOfLines(4)

            Case AssemblyConstants.enumActivationFailures.trProxyAuthenticationFailed
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgProxyAuthenticationFailed)
                LayoutFormForNumberOfLines(5)

            Case AssemblyConstants.enumActivationFailures.trNoDNS
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgNoDNS)
                LayoutFormForNumberOfLines(5)

            Case AssemblyConstants.enumActivationFailures.trNoDNSOrMissingProxy
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgNoDNSOrMissingProxy)
                LayoutFormForNumberOfLines(6)

            Case AssemblyConstants.enumActivationFailures.trWebServiceDown
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgWebServiceDown)
                LayoutFormForNumberOfLines(5)

            Case AssemblyConstants.enumActivationFailures.trWebServiceDownOrMissingProxy
                lblMessage.Text = _
                    GetResourceString( _
                        AssemblyConstants.enumResourceStringID.trConxFailMsgWebServiceDownOrMissingProxy)
                LayoutFormForNumberOfLines(6)

        End Select

        ' The advice to try again or make contact follows every message, after one blank line.
        lblMessage.Text += _
            Environment.NewLine + Environment.NewLine + _
            GetResourceString( _
                AssemblyConstants.enumResourceStringID.trConxFailMsgTryAgainContactRenvarex)

        ' The details box gets everything written to the output up to this point.
        txtVerbose.Text = objOutput.Read

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub cmdMore_Click( _
            ByVal eventSender As System.Object, _
            ByVal eventArgs As System.EventArgs _
        ) Handles cmdMore.Click

        ' The current caption decides the direction: the more-details caption expands the form,
        ' and any other caption contracts it.
        If cmdMore.Text = _
            GetResourceString( _
                AssemblyConstants.enumResourceStringID.trConxFailButtonMoreDetails _
            ) _
            Then
            Me.Height = mintExpandedFormHeight
            cmdMore.Text = _
                GetResourceString( _
                    AssemblyConstants.enumResourceStringID.trConxFailButtonLessDetails)

        Else
            Me.Height = mintContractedFormHeight
            cmdMore.Text = _
                GetResourceString( _
                    AssemblyConstants.enumResourceStringID.trConxFailButtonMoreDetails)
        End If

    End Sub

    Private Sub InitialiseForm()

        ' Buttons

        cmdOK.Text = _
            GetResourceString( _
                AssemblyConstants.enumResourceStringID.trConxFailButtonOK)

        cmdMore.Text = _
            GetResourceString( _
                AssemblyConstants.enumResourceStringID.trConxFailButtonMoreDetails)
    End Sub

    ''' <summary>
    ''' For five lines, with the label at top 12 and 23-pixel buttons: the label is 65 high, the
    ''' buttons sit at 90, the details box at 126, and the contracted height is 150. The expanded
    ''' height is 150 plus the box height plus 13.
    ''' </summary>
    Private Sub LayoutFormForNumberOfLines(ByVal intNumberOfLines As Integer)

        lblMessage.Height = (c_intLabelLineSize * intNumberOfLines)

        cmdMore.Top = lblMessage.Top + lblMessage.Height + c_intControlSpacing
        cmdOK.Top = cmdMore.Top

        txtVerbose.Top = cmdOK.Top + cmdOK.Height + c_intControlSpacing

        mintContractedFormHeight = txtVerbose.Top + c_intSmallestFormHeight
        Me.Height = mintContractedFormHeight

        ' Expanding shows the whole details box plus one spacing below it.
        mintExpandedFormHeight = _
            mintContractedFormHeight + txtVerbose.Height + c_intControlSpacing

    End Sub

#End Region

End Class
