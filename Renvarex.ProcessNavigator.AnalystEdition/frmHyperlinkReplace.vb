' Collects a hyperlink search string, its replacement and a match-case choice, and exposes them
' through read-only properties. OK and Cancel hide the form rather than close it, so these values
' stay readable afterwards. The match-case choice is loaded from the current user's registry on
' Load and written back only after OK passes validation. A shared DefInstance keeps one reusable
' form instance and builds a new one once the old one is disposed.
Option Strict Off
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.MappingEdition.Forms

Friend Class frmHyperlinkReplace
#Region "Windows Form Designer generated code "
	''' <summary>
	''' The constructor records itself as the default instance in two cases: when DefInstance is
	''' building it, or when this form type declares the assembly's entry point.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        gEventProgress = gEventProgress
    End Sub
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmHyperlinkReplace
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmHyperlinkReplace
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag makes the constructor store this new instance as the default one.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmHyperlinkReplace()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(Value As frmHyperlinkReplace)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
#End Region

#Region "Properties"

    Public ReadOnly Property MatchCase() As Boolean
        Get
            ' Only Checked counts as true, so an Indeterminate state reads as False.
            Select Case chkMatchCase.CheckState
                Case System.Windows.Forms.CheckState.Checked
                    MatchCase = True
                Case Else : MatchCase = False
            End Select
        End Get
    End Property
    Public ReadOnly Property ReplaceWith() As String
        Get
            ReplaceWith = txtReplace.Text
        End Get
    End Property
    Public ReadOnly Property SearchFor() As String
        Get
            SearchFor = txtFind.Text
        End Get
    End Property

#End Region

#Region "Methods"
    Private Sub ProcessOK()
        ' The registry is written only after validation succeeds. On failure the dialog stays open
        ' with no DialogResult set.
        If ValidateSettings() Then
            UpdateRegistry()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub
    Private Sub InitialiseForm()
        Me.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIDHRFormCaption)
        lblFind.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIDHRFindCaption)
        lblReplace.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIDHRReplaceCaption)
        chkMatchCase.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIDHRMatchCaseCaption)
        ' False is passed as the fallback, and Option Strict Off lets the returned value be tested
        ' as a Boolean.
        If RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Hyperlinks Match Case", False) Then
			chkMatchCase.CheckState = System.Windows.Forms.CheckState.Checked
		Else
			chkMatchCase.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
    Private Sub UpdateRegistry()
        ' Saves the current checkbox state so that the next InitialiseForm restores it.
        RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Hyperlinks Match Case", MatchCase)
    End Sub
    Private Function ValidateSettings() As Boolean
        ValidateSettings = True
        ' This replaces the True set above, so the search text is the only rule checked.
        ValidateSettings = ValidateSearchFor()
        If Not ValidateSettings Then
            ' On failure, focus returns to the find box with its text selected, so the user can
            ' retype it at once.
            txtFind.Focus()
            SelectText(txtFind)
        End If
    End Function
    Private Function ValidateSearchFor() As Boolean
        Dim oFileUpdate As New clsFileUpdate
        ' Any result other than the two listed leaves the function at its default value, False,
        ' which rejects the input.
        Select Case oFileUpdate.ValidateSearchFor(SearchFor)
            Case clsFileUpdate.enumStringValidation.trValid
                ValidateSearchFor = True
            Case clsFileUpdate.enumStringValidation.trEmpty
                ValidateSearchFor = False
        End Select
    End Function

#End Region

#Region "Event Handlers"
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Cancel also hides the form instead of closing it, so the same instance can be shown
            ' again.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Hide()
        Catch ex As System.Exception
            ' The exception is passed on through the shared progress handler instead of being
            ' rethrown.
            gEventProgress.RaiseUnanticipatedException("An error occurred when trying to cancel the hyperlink replace, and close the form.", ex)
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ProcessOK()
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred replacing hyperlinks.", ex)
        End Try
    End Sub
    Private Sub frmHyperlinkReplace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
    End Sub
    Private Sub txtFind_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFind.Enter
        ' Selecting the whole text on entry means that typing replaces the previous entry.
        SelectText(txtFind)
    End Sub
    Private Sub txtReplace_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtReplace.Enter
        SelectText(txtReplace)
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Opens the help page for this dialog.
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trHylerlinkReplaceHelp, True)
    End Sub
#End Region


End Class
