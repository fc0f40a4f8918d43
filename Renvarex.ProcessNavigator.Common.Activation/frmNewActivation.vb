Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' hosts the form used to edit/enter  deatils in the Activation Registry Key/Values
''' </summary>
Public Class frmNewActivation
    ''' <summary>
    ''' Shows validation errors to the user; both failure paths in cmdApply_Click report through it.
    ''' </summary>
    Private mEventProgress As New HelperEventProgress
    ''' <summary>
    ''' Base address of the activation page; both link handlers append "?id=" and the current
    ''' activation's unique reference to it.
    ''' </summary>
    Private Const mstrActivationServer As String = "https://activation.example/lp/suite/activationserver2.php"


    ''' <summary>
    ''' Checks the entered code and builds an ActivationInfo from it. Only when that object reports
    ''' valid is it stored as the current activation and the form closed; otherwise the form stays
    ''' open and shows an error.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Dim objActivationInfo As ActivationInfo
        Dim dtmNow As Date = Date.Today
        Dim strMonthCode1 As String = Nothing
        Dim strMonthcode2 As String = Nothing
        Dim strPossibleCheckDigit As String = Nothing
        Dim strlowerCase As String = Nothing

        'Check that Text has been entered
        If txtActivationCode.Text Is Nothing Or txtActivationCode.Text.Trim.Length < 2 Then
            mEventProgress.ReportEvent("Please enter a valid Activation Code", ProcessNavigatorConstants.enumMessageType.trException)
            Exit Sub
        End If

        ' Picks two letters for the current month, which are matched against the two ends of the
        ' code below.
        Select Case dtmNow.Month
            Case 1
                strMonthCode1 = "a"
                strMonthcode2 = "r"
            Case 2
                strMonthCode1 = "e"
                strMonthcode2 = "r"
            Case 3
                strMonthCode1 = "a"
                strMonthcode2 = "c"
            Case 4
                strMonthCode1 = "p"
                strMonthcode2 = "i"
            Case 5
                strMonthCode1 = "a"
                strMonthcode2 = "a"
            Case 6
                strMonthCode1 = "u"
                strMonthcode2 = "n"
            Case 7
                strMonthCode1 = "u"
                strMonthcode2 = "l"
            Case 8
                strMonthCode1 = "u"
                strMonthcode2 = "s"
            Case 9
                strMonthCode1 = "e"
                strMonthcode2 = "e"
            Case 10
                strMonthCode1 = "c"
                strMonthcode2 = "e"
            Case 11
                strMonthCode1 = "o"
                strMonthcode2 = "e"
            Case 12
                strMonthCode1 = "e"
                strMonthcode2 = "e"
        End Select

        ' Both ends are taken from the trimmed, lower-cased text, so case is ignored. For example,
        ' in June ("u", "n") a code starting with "N" and ending with "u" matches.
        strlowerCase = txtActivationCode.Text.Trim.ToLower.Substring(0, 1)
        strPossibleCheckDigit = txtActivationCode.Text.Trim.ToLower.Substring(txtActivationCode.Text.Trim.Length - 1, 1)

        'Let's See if it is our Special Code
        If strMonthCode1 = strPossibleCheckDigit And strMonthcode2 = strlowerCase Then
            objActivationInfo = New ActivationInfo(30)
        Else
            objActivationInfo = New ActivationInfo(txtActivationCode.Text.Trim(), "")
        End If

        If objActivationInfo.IsValid = True Then
            'Store the new Info
            ActivationManager.Activation = objActivationInfo
            Me.Close()
        Else
            mEventProgress.ReportEvent("The Activation Code is not valid", ProcessNavigatorConstants.enumMessageType.trException)
        End If

    End Sub

    ''' <summary>
    ''' Closes without touching the stored activation.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub llblActivationURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Builds the same address as Button1_Click and opens it through
        ' FileSupport.OpenFileInAssociatedApp.
        FileSupport.OpenFileInAssociatedApp(mstrActivationServer & "?id=" & ActivationManager.Activation.UniqueReference, "")
    End Sub

    Private Sub lblStep3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Reads ActivationManager.Activation.UniqueReference, so a current activation must already
    ''' exist when this is clicked.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FileSupport.OpenFileInAssociatedApp(mstrActivationServer & "?id=" & ActivationManager.Activation.UniqueReference, "")
    End Sub

End Class
