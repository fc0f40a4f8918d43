Option Strict On
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Activation.ActivationInfo

Imports System.Text

Public Class frmActivation

    '==================================
    'NEW
    '==================================

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Filled before the form is shown, so the dialog opens on the current status.
        RefreshActivation()

    End Sub

    '==================================
    'Routines
    '==================================

#Region "Routines"

#Region "Private Routines"

    ''' <summary>
    ''' Only a date strictly before today counts as past, so a licence expiring today still reads as
    ''' valid.
    ''' </summary>
    Private Function GetComponentStatus(ByVal blnComponentValue As Boolean, ByVal dteExpiry As Date, ByVal blnTrial As Boolean, ByVal blnPerpetual As Boolean, ByVal activationType As enumActivationType) As String
        Dim sb As New StringBuilder

        ' If we are beyond the expiry date we are not activated
        If dteExpiry.CompareTo(Now.Date) < 0 Then
            sb.Append("Not activated")
        Else

            ' Activation component is invalid. This is not usually possible as it if this value got corrupted and we activation is not tied to the licence prohibited this
            If blnComponentValue = False Then
                sb.Append("None")

                ' Activation component is valid
            Else

                ' Otherwise, we are activated
                sb.Append("Valid licence")

                ' Activation level
                sb.Append(" (Agreement Type: ")
                ' Shows the member name, so renaming an enumActivationType member changes the
                ' displayed text.
                sb.Append(activationType.ToString)
                sb.Append(")")

                ' Yes. Is the licence currently expired? 
                If dteExpiry.CompareTo(Now.Date) < 0 Then
                    sb.Append(" Expired ")

                    ' Is the licence currently valid?
                Else
                    sb.Append(" Expires ")
                End If

                ' Short date format follows the current culture.
                sb.Append(dteExpiry.ToShortDateString)
            End If

        End If

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Same rule as GetComponentStatus: an expiry of today is still shown as active.
    ''' </summary>
    Private Function GetServerComponentStatus(ByVal dteExpiry As Date) As String
        Dim sb As New StringBuilder

        ' If we are beyond the expiry date we are not activated

        If dteExpiry.CompareTo(Now.Date) < 0 Then
            sb.Append("Not activated")
        Else
            sb.Append("Server Activation (Expires ")
            sb.Append(dteExpiry.ToShortDateString)
            sb.Append(")")
        End If
        Return sb.ToString

    End Function

    Private Sub RefreshActivation()

        ' Read afresh on each refresh so a code saved from the new-activation dialog appears.
        Dim objActivation As ActivationInfo = ActivationManager.Activation

        ' Reset the list
        lvwActivationStatus.Items.Clear()

        ' Get the values
        Dim dteExpiry As Date = CType(objActivation.Expiry.ToShortDateString, Date)
        Dim blnTrial As Boolean = objActivation.Trial

        ' Add an expiry date if this is NOT a server activation
        Dim lviItem As New ListViewItem
        lviItem = New ListViewItem
        lviItem.Text = "Licence"

        ' Create list item for expiry date
        Dim lviExpiryDate As New ListViewItem

        ' Gold Master
        If objActivation.GoldMaster Then
            ' Order matters: Gold Master wins over trial, trial over server activation, and only
            ' the rest go through GetComponentStatus.
            lviItem.SubItems.Add("Gold Master")
        ElseIf objActivation.TrialLicense Then
            lviItem.SubItems.Add("Trial: Expires " & objActivation.Expiry.ToShortDateString)
        ElseIf objActivation.CheckServerActivation Then
            lviItem.SubItems.Add(GetServerComponentStatus(objActivation.Expiry))
        Else
            lviItem.SubItems.Add(GetComponentStatus(objActivation.AEActivated, dteExpiry, blnTrial, objActivation.AEPerpetual, objActivation.ActivationType))
        End If

        ' Add to collection
        lvwActivationStatus.Items.Add(lviItem)
        ' Set after adding so the row sits under the single designer group; Groups(0) throws if
        ' that group is removed.
        lviItem.Group = lvwActivationStatus.Groups(0)

        ' Resize columns
        For Each colCol As ColumnHeader In lvwActivationStatus.Columns
            ' -2 sizes each column to fit both content and header, and the last column fills the
            ' remaining width.
            colCol.Width = -2
        Next

    End Sub

#End Region

#End Region

    '==================================
    'Event Handlers
    '==================================

#Region "Event Handlers"

    Private Sub cmdNewActivation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewActivation.Click

        Using frmNewAct As New frmNewActivation
            frmNewAct.ShowDialog()
        End Using
        ' Runs after the modal dialog closes, so a newly saved code shows without reopening this
        ' form.
        RefreshActivation()

    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trPNActivation, True)
    End Sub

#End Region

End Class
