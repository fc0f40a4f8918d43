' A page-picker dialog. The PageNames setter fills cboPageName from a one-based Collection, and
' SelectedPageName then preselects a matching entry. Set PageNames first, because SelectedPageName
' searches only items already in the list. OK stores the combo text in the shared
' gstrPagePageNameSelected, and Cancel stores an empty string. DefInstance keeps one shared
' default form and creates a new one when the old one is missing or disposed.
Imports VB = Microsoft.VisualBasic
Imports Renvarex.ProcessNavigator.Common.Helper
Partial Friend Class frmPageName

	Public Sub New()
		MyBase.New()
		' The instance becomes the default only when DefInstance is creating it, or when this form
		' type declares the program's entry point; any failure of that check is ignored.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmPageName
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmPageName
		Get
			' A closed form is disposed, so a disposed default is replaced with a fresh instance
			' instead of being returned.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' The flag lets the constructor know it is being called by DefInstance, so it
				' registers itself as the default.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmPageName()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmPageName)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 

    Private Const c_mstrModuleName As String = "frmPageName"

    Public WriteOnly Property PageNames() As Collection
        Set(value As Collection)
            Dim mcolPages As Collection
            Dim mintPageCount As Int16
            Dim mintPageNumber As Int16

            mcolPages = value
            With mcolPages
                If .Count > 0 Then
                    mintPageCount = .Count
                    ' VB Collection indexes start at 1, so the loop runs from 1 to Count. Items
                    ' are appended to whatever the combo already holds.
                    For mintPageNumber = 1 To mintPageCount
                        cboPageName.Items.Add(.Item(mintPageNumber))
                    Next
                End If
            End With
            mcolPages = Nothing

        End Set
    End Property

    Public WriteOnly Property SelectedPageName() As String
        Set(value As String)
            Dim mintCount As Int16
            Dim mblnFound As Boolean

            With cboPageName
                If .Items.Count > 0 Then
                    mintCount = 0
                    ' The loop stops at the first match. For the items "Main" and "Detail" with
                    ' value "Detail", SelectedIndex becomes 1. If nothing matches, the selection
                    ' is left unchanged.
                    Do Until mintCount > .Items.Count - 1 Or mblnFound = True
                        If .Items.Item(mintCount) = value Then
                            .SelectedIndex = mintCount
                            mblnFound = True
                        End If
                        mintCount = mintCount + 1
                    Loop
                End If
            End With
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        gstrPagePageNameSelected = ""
        Me.Close()
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The combo's Text is read, not its selected item.
        gstrPagePageNameSelected = cboPageName.Text
        Me.Close()
    End Sub


End Class
