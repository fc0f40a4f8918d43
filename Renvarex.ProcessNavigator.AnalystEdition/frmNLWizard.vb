' A three-step wizard form that gathers the top-level map pages to use, then a target Visio XML
' drawing and page name, and hands them to a clsGNL object that generates the next level. Load
' calls InitialiseForm, which calls SetStep(1); the Back and Next buttons call SetStep with the
' step one lower or higher. SetStep refills the page list when moving forward into step 2, shows
' only the current step's frame, and refreshes the caption and buttons. Next on step 2 copies the
' selected pages into mobjGNL. Finish validates the file and page name, then hides the form, runs
' the generation and closes the form.
Option Strict Off
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Microsoft.VisualBasic.Compatibility
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Friend Class frmNLWizard
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Shared default instance, created on demand by DefInstance or claimed by the constructor.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmNLWizard
	''' <summary>
	''' True only while the DefInstance getter is constructing a form, so the constructor knows to
	''' register that new form as the default.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	
	Private mcolMapPages As Collection
    Private mencGNLMaps As Encyclopaedia
    Private mstrFullPathAndFileName As String
	Private mstrPageName As String
	
	''' <summary>
	''' Total step count substituted into the caption; it matches the three values of enumStep.
	''' </summary>
	Private Const c_minTotalSteps As Short = 3
	''' <summary>
	''' Indexes into the cmdNav control array; cmdNav_Click branches on them and SetNavBtns enables
	''' or disables buttons by them.
	''' </summary>
	Private Const c_mintHelpButtonIndex As Short = 0
	Private Const c_mintCancelButtonIndex As Short = 1
	Private Const c_mintBackButtonIndex As Short = 2
	Private Const c_mintNextButtonIndex As Short = 3
	Private Const c_mintFinishButtonIndex As Short = 4
	
	''' <summary>
	''' Used when the form loads and again on Finish if the page box has been left blank.
	''' </summary>
	Private Const c_mstrDefaultPageName As String = "Map Page-1"
	
	''' <summary>
	''' Placeholders replaced in the resource caption string: on step 2, %Start becomes 2 and %End
	''' becomes 3.
	''' </summary>
	Private Const c_mstrStart As String = "%Start"
	Private Const c_mstrEnd As String = "%End"
	
	''' <summary>
	''' Left offset given to inactive step frames, which puts them well outside the visible area so
	''' only the current frame shows.
	''' </summary>
	Private Const c_mintFramePosition As Integer = - 10000
	
    ''' <summary>
    ''' 1-based step number, changed only in SetStep; it is zero until the first SetStep call at
    ''' load.
    ''' </summary>
    Private mintCurrentStep As Short
    Private Const c_mstrModuleName As String = "Form: frmNextLevelWizard"
    Private Const c_mstrModuleToLog As String = "frmNextLevelWizard"

    ''' <summary>
    ''' Accumulates the selected map pages, target file and page name across the steps; Finish calls
    ''' GenerateNextLevel on it.
    ''' </summary>
    Private mobjGNL As New clsGNL

    'Private section to define constants to be used in the form 
    Private Const c_mstrPage As String = "PAGE"

    ''' <summary>
    ''' Step values 1 to 3; SetStep shows fraStep(step - 1), so each value must have a matching
    ''' frame index.
    ''' </summary>
    Private Enum enumStep
        trStep1 = 1
        trStep2 = 2
        trStep3 = 3
    End Enum

    ''' <summary>
    ''' Wraps a MapPage so the list box displays a readable label through ToString, while the Next
    ''' handler can still retrieve the MapPage from the selected item.
    ''' </summary>
    Private Class TopLevelMapPageItem
        Private mobjMapPage As MapPage

        Public Sub New(ByVal objMapPage As MapPage)
            mobjMapPage = objMapPage
        End Sub

        Public ReadOnly Property MapPage() As MapPage
            Get
                Return mobjMapPage
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' For example, a page named Overview in a map whose FileName is Sales.vdx is listed as
            ' "Sales.vdx: Overview".
            Return mobjMapPage.ParentMap.FileName & ": " & mobjMapPage.Name
        End Function
    End Class

	''' <summary>
	''' If the DefInstance getter is constructing this form, it becomes the default instance;
	''' otherwise it does so only when this form type declares the entry point. The empty Catch
	''' covers cases where EntryPoint gives nothing to compare, so the form is still built.
	''' </summary>
	Public Sub New()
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

	''' <summary>
	''' Rebuilds the form when none exists or the last one was disposed, for example after Finish or
	''' Cancel closed it, so callers always get a usable instance.
	''' </summary>
	Public Shared Property DefInstance() As frmNLWizard
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmNLWizard()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmNLWizard)
			m_vb6FormDefInstance = Value
		End Set
	End Property


    ''' <summary>
    ''' The dialog starts from the path already in the box, or else from the last path stored in the
    ''' registry, with its extension adjusted to the installed Visio version. A non-empty choice is
    ''' written back to the registry for next time.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click

		Dim strFileFilter As String = ""
		
		Try
		
            If txtFile.Text <> "" Then
                strFileFilter = txtFile.Text
            Else
                strFileFilter = VisioSupport.EnsureVisioVersionSpecifcFileExtension(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Next Level Path", ""))
            End If

            txtFile.Text = frmMain.DefInstance.GetFile("Select Visio Xml Drawing", trFileType.intVisioVDXFiles, trDialogFlags.intSelectTHEFile, trdlgType.intOpen, strFileFilter, False)

            If txtFile.Text <> "" Then
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Next Level Path", txtFile.Text)
		    End If

        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("Could not select file", ex)
        End Try
    End Sub
	
	Private Sub cmdNav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNav.Click
		' Position of the clicked button in the cmdNav control array, compared with the c_mint
		' index constants below.
		Dim Index As Short = cmdNav.GetIndex(eventSender)
		
        Dim strMessage As String

        Try

            Select Case Index

                Case c_mintHelpButtonIndex
                    ProcessNavigatorSupport.OpenWebPage(enumWebPage.trGNLHelp, True)

                Case c_mintCancelButtonIndex

                    'Cancel
                    Close()

                Case c_mintBackButtonIndex

                    'Back
                    Try
                        ' SetNavBtns disables Back on step 1, so this never drops the step below
                        ' 1.
                        SetStep(CurrentStep - 1)
                    Catch ex As Exception
                        strMessage = "An error occurred when trying to navigate to the previous step in the wizard."
                        gEventProgress.RaiseUnanticipatedException(strMessage, ex)
                    End Try

                Case c_mintNextButtonIndex

                    'Next
                    Try
                        Dim blnCollectionBuilt As Boolean

                        ' Only step 2 validates before moving on; step 1 advances unconditionally,
                        ' and Next is disabled on step 3.
                        Select Case CurrentStep

                            Case enumStep.trStep2

                                If lstSelectedTopLevelMaps.SelectedItems.Count > 0 Then
                                    Dim colMapPages As Collection = New Collection
                                    ' The item count is captured before the loop so that a list
                                    ' which shrinks while the selection is gathered can be
                                    ' detected below.
                                    Dim intItemCount As Integer = lstSelectedTopLevelMaps.Items.Count

                                    ' Walks from the last item to the first, so the collection
                                    ' holds the selected pages in reverse list order; with items 0
                                    ' and 2 selected it holds item 2, then item 0.
                                    For i As Short = (lstSelectedTopLevelMaps.Items.Count - 1) To 0 Step -1
                                        If lstSelectedTopLevelMaps.GetSelected(i) = True Then
                                            colMapPages.Add(CType(lstSelectedTopLevelMaps.Items(i), TopLevelMapPageItem).MapPage)
                                        End If
                                    Next

                                    blnCollectionBuilt = True
                                    If blnCollectionBuilt Then

                                        ' A shorter list is reported with the maps-closed message,
                                        ' and the wizard stays on step 2 without storing the
                                        ' pages.
                                        If lstSelectedTopLevelMaps.Items.Count < intItemCount Then

                                            gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLMapsClosedMsg), enumMessageType.trException)
                                            blnCollectionBuilt = False

                                        Else

                                            mobjGNL.MapPages = colMapPages
                                            blnCollectionBuilt = True
                                        End If
                                    End If
                                Else
                                    ' Nothing is selected, so the message is shown and the step
                                    ' does not change.
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdMDWSelectItemSMsg), enumMessageType.trException)
                                    blnCollectionBuilt = False
                                End If

                            Case Else
                                blnCollectionBuilt = True
                        End Select

                        If blnCollectionBuilt Then
                            SetStep(CurrentStep + 1)
                        End If
                    Catch ex As Exception
                        strMessage = "An error occurred when trying to navigate to the next step in the wizard."
                        gEventProgress.RaiseUnanticipatedException(strMessage, ex)
                    End Try

                Case c_mintFinishButtonIndex

                    'OK
                    Try
                        ' The file path is stored on mobjGNL before validation, so it keeps the
                        ' typed value even when Finish is rejected.
                        mobjGNL.FullPathAndFileName = txtFile.Text
                        Dim blnSave As Boolean

                        If mobjGNL.FullPathAndFileName <> "" Then
                            blnSave = IsValidMapFile(mobjGNL.FullPathAndFileName)

                            If blnSave Then
                                ' Appending "" and trimming makes sure a blank or whitespace-only
                                ' entry falls back to the default page name.
                                txtPage.Text = Trim(txtPage.Text & "")
                                If txtPage.Text = "" Then
                                    txtPage.Text = c_mstrDefaultPageName
                                End If
                                Dim strPageName As String = txtPage.Text 'needs to be string to pass by ref (Properties are passed by value)

                                ' IsValidPage reads txtPage.Text directly, and the text has
                                ' already been trimmed and defaulted above.
                                If IsValidPage(strPageName) Then
                                    mobjGNL.PageName = txtPage.Text
                                    blnSave = True
                                Else
                                    gEventProgress.ReportEvent(GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLInValidPageNameMsg), enumMessageType.trException)
                                    ' Focuses the page box and selects all of its text so the user
                                    ' can retype the name at once.
                                    txtPage.Focus()
                                    txtPage.SelectionStart = 0
                                    txtPage.SelectionLength = Len(txtPage.Text)
                                    blnSave = False
                                End If

                            Else
                                gEventProgress.ReportEvent(mobjGNL.FullPathAndFileName & GetResourceString(AssemblyConstants.enumResourceStringID.trIdDRMValidMapFileMsg), enumMessageType.trException)
                                txtFile.Focus()
                                blnSave = False
                            End If

                        Else
                            ' An empty file path fails silently: focus simply moves to the file
                            ' box.
                            txtFile.Focus()
                            blnSave = False
                        End If

                        If blnSave Then
                            ' The form is hidden during generation and then closed, and the
                            ' DefInstance getter builds a fresh form for the next use.
                            Me.Hide()
                            mobjGNL.GenerateNextLevel()
                            Me.Close()
                        End If
                    Catch ex As Exception
                        strMessage = "An error occurred when trying to complete the next level."
                        gEventProgress.RaiseUnanticipatedException(strMessage, ex)
                    End Try

            End Select

        Catch ex As Exception
            strMessage = "An error occurred in the Generate Next Level wizard."
            gEventProgress.RaiseUnanticipatedException(strMessage, ex)
        End Try
    End Sub
	
	
	Private Sub frmNLWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		
		Try
		
		    ' F1 is routed through the Help button's handler, so it opens the same help page.
		    If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
			    cmdNav_Click(cmdNav.Item(c_mintHelpButtonIndex), New System.EventArgs())
		    End If
		
		Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An error occurred in processing key strokes in the Generate Next Level wizard.", ex)
        End Try
	End Sub

    ''' <summary>
    ''' Returns the 1-based step stored in mintCurrentStep.
    ''' </summary>
    Private ReadOnly Property CurrentStep() As enumStep
        'Screen numbering starts from 1 (Rather than from 0 which is the usual way of indexing MS-Forms)
        Get
            CurrentStep = mintCurrentStep
        End Get
    End Property

    ''' <summary>
    ''' Records the old step before setting the new one, so the step 2 branch can tell forward from
    ''' backward movement. The wait cursor is shown while the list and frames are updated.
    ''' </summary>
    Private Sub SetStep(ByVal intStep As enumStep)
        Dim objPage As MapPage


        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim intOldStep As Short

        intOldStep = CurrentStep
        mintCurrentStep = intStep



        Select Case intStep

            Case enumStep.trStep1

            Case enumStep.trStep2

                ' The list is rebuilt only when arriving from step 1, so going Back from step 3
                ' keeps the user's earlier selection.
                If CurrentStep > intOldStep Then

                    lstSelectedTopLevelMaps.Items.Clear()


                    ' Only top-level, non-background pages are listed. A CircularityException on
                    ' one page is reported, and the loop continues with the remaining pages.
                    For Each objPage In gProcessObjects.Maps.MapPages


                        Try
                            If objPage.IsTopLevel Then
                                If objPage.IsBackground = False Then
                                    lstSelectedTopLevelMaps.Items.Add(New TopLevelMapPageItem(objPage))
                                End If
                            End If
                        Catch ex As CircularityException
                            gEventProgress.ReportEvent(ex.Message, enumMessageType.trException)
                            '--- go on and populate the map collection
                        End Try

                    Next

                End If

            Case enumStep.trStep3

        End Select

        ' Navigate to the page selected
        For intFrame As Short = 0 To fraStep.Count() - 1
            ' Frame index is the step minus one: on step 2, fraStep(1) moves to Left 0 and is
            ' enabled, and the others move to -10000 and are disabled.
            If intFrame = CurrentStep - 1 Then
                fraStep(intFrame).Left = 0
                fraStep(intFrame).Enabled = True
            Else
                fraStep(intFrame).Left = c_mintFramePosition
                fraStep(intFrame).Enabled = False
            End If
        Next

        ' SetCaption and SetNavBtns both read CurrentStep, so they must run after mintCurrentStep
        ' is assigned above.
        SetCaption()

        SetNavBtns()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	''' <summary>
	''' Back is off on step 1, Next is off on step 3, and Finish is on only on step 3; Help and
	''' Cancel are left enabled throughout.
	''' </summary>
	Private Sub SetNavBtns()
        Select Case CurrentStep

            Case enumStep.trStep1
                cmdNav(c_mintNextButtonIndex).Enabled = True
                cmdNav(c_mintBackButtonIndex).Enabled = False
                cmdNav(c_mintFinishButtonIndex).Enabled = False

            Case enumStep.trStep2
                cmdNav(c_mintNextButtonIndex).Enabled = True
                cmdNav(c_mintBackButtonIndex).Enabled = True
                cmdNav(c_mintFinishButtonIndex).Enabled = False

            Case enumStep.trStep3
                cmdNav(c_mintNextButtonIndex).Enabled = False
                cmdNav(c_mintBackButtonIndex).Enabled = True
                cmdNav(c_mintFinishButtonIndex).Enabled = True
        End Select
	End Sub
	
	Private Sub SetCaption()
		
		Dim strCaption As String
		
		strCaption = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLWizardStep)
        ' With Option Strict Off, the numeric step and total are converted to text for Replace.
        strCaption = Replace(strCaption, c_mstrStart, CurrentStep)
        strCaption = Replace(strCaption, c_mstrEnd, c_minTotalSteps)
        Me.Text = strCaption
	End Sub
	
	Private Sub frmNLWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
	End Sub


    Private Sub InitialiseForm()
        '---Set the initial step of the form
        SetStep(enumStep.trStep1)

        SetCaption()

        ' The banner image and all labels are loaded from resources here rather than set in the
        ' designer.
        picTop.Image = GetResourceBitmap(AssemblyConstants.enumResourceBitmapID.trAnalystEdition)

        ' Set after SetStep so that the page box holds the default name when the wizard first
        ' appears.
        txtPage.Text = c_mstrDefaultPageName

        lblOverview1.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Info1Caption)
        lblOverview2.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Info2Caption)
        lblOverview3.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Info3Caption)
        lblOverview4.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Info4Caption)
        lblOverview6.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Info5Caption)
        lblNumber1.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Number1Caption)
        lblNumber2.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Number2Caption)
        lblNumber3.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Number3Caption)
        lblNumber4.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr1Number4Caption)

        lblDescription.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr2SelectPagesCaption)
        lblTopLevel.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr2TopLevelMapsCaption)
        lblSelect1.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr2MultiSelectInfo1Caption)
        lblSelect2.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr2MultiSelectInfo2Caption)
        lblSelectMapPages.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr3SelectFileCaption)
        lblFile.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr3FileCaption)
        lblPage.Text = GetResourceString(AssemblyConstants.enumResourceStringID.trIdGNLScr3PageCaption)

    End Sub


    ''' <summary>
    ''' Rejects exactly "PAGE" in any case. Names of four characters or fewer, and names not
    ''' starting with PAGE, are accepted. If the rest after PAGE is numeric, the name is valid only
    ''' when that rest starts with "-", "+" or a space: "Page-1" passes, "Page1" fails, and "Page
    ''' Two" passes because its rest is not numeric. It reads txtPage.Text and leaves the ByRef
    ''' argument unchanged.
    ''' </summary>
    Private Function IsValidPage(ByRef strPageName As String) As Boolean

        Dim strTmpPage As String

        IsValidPage = False

        If UCase(txtPage.Text) <> c_mstrPage Then

            If Len(txtPage.Text) > Len(c_mstrPage) Then

                If UCase(Microsoft.VisualBasic.Left(txtPage.Text, Len(c_mstrPage))) = c_mstrPage Then
                    If IsNumeric(Mid(txtPage.Text, Len(c_mstrPage) + 1, Len(txtPage.Text) - Len(c_mstrPage))) Then
                        strTmpPage = Mid(txtPage.Text, Len(c_mstrPage) + 1, 1)
                        If strTmpPage = "-" OrElse strTmpPage = "+" OrElse strTmpPage = " " Then
                            IsValidPage = True
                        Else
                            IsValidPage = False

                        End If
                    Else
                        IsValidPage = True
                    End If
                Else
                    IsValidPage = True
                End If
            Else
                IsValidPage = True
            End If
        Else
            IsValidPage = False
        End If
    End Function
	
	''' <summary>
	''' Both text boxes hand themselves to SelectText when they receive focus.
	''' </summary>
	Private Sub txtFile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFile.Enter
		SelectText(txtFile)
	End Sub
	
	Private Sub txtPage_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPage.Enter
		SelectText(txtPage)
	End Sub
End Class
