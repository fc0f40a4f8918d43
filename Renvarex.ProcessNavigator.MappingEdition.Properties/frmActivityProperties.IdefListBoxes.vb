' Keeps the activity dialog's general Inputs and Outputs lists in step with the IDEF0 Inputs,
' Controls, Mechanisms and Outputs lists, and places connection-point markers from the side
' sliders. Adding from lstIDEFOtherDeliverables puts each selected deliverable into one IDEF0
' category, refusing with a warning if another category already holds it, and mirrors it into
' listInputs or listOutputs. Removing from either side deletes the partner entry, matched by
' UniqueID, from the other side. Every removal search scans backwards and relies on the lists
' being ordered by Name ascending. The Load handler creates mencRightSideInputs, which the input
' removals read, and the slider handlers compare against the mlngUsedConnectionPoints fields.
Option Strict Off
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Win32
Imports Renvarex.DataAccess

Partial Friend Class frmActivityProperties
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' For each selected general input, deletes its twin from all three IDEF0 lists and from
	''' mencRightSideInputs, then deletes the input itself, so that nothing stays in IDEF0 that is
	''' no longer an input.
	''' </summary>
	Private Sub RemoveInputFromListBoxes()
        Dim intCount As Integer
        Dim intCount2 As Integer
        Dim blnFound As Boolean
		
		' Runs backwards so that RemoveAt only shifts items that have already been visited.
		For intCount = listInputs.Items.Count - 1 To 0 Step -1
			If listInputs.GetSelected(intCount) Then
				'UPGRADE_WARNING: Lower bound of collection lstIDEFInputs.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
				intCount2 = lstIDEFInputs.Items.Count - 1
				' Each inner scan starts at the end of its IDEF0 list and stops at a UniqueID
				' match or at the first Name sorting before the target. For example, with names
				' Budget, Plan, Report and target Charter, the scan passes Report and Plan, then
				' stops at Budget without a match.
				blnFound = False
				' A name that is equal but has a different UniqueID does not stop the scan, so
				' duplicate names are still searched down to the true match.
				Do Until intCount2 < 0 Or blnFound
                    If CType(lstIDEFInputs.Items(intCount2), DeliverableListItem).UniqueID = CType(listInputs.Items(intCount), DeliverableListItem).UniqueID Then
						'UPGRADE_WARNING: Lower bound of collection lstIDEFInputs.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
						lstIDEFInputs.Items.RemoveAt(intCount2)
						cmdIDEFIDel.Enabled = False
						blnFound = True
                    ElseIf CType(lstIDEFInputs.Items(intCount2), DeliverableListItem).Name < listInputs.Items(intCount).Name Then
						blnFound = True
					End If
					intCount2 = intCount2 - 1
				Loop
				
				'UPGRADE_WARNING: Lower bound of collection lstIDEFControls.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
				intCount2 = lstIDEFControls.Items.Count - 1
				blnFound = False
				Do Until intCount2 < 0 Or blnFound
                    If CType(lstIDEFControls.Items(intCount2), DeliverableListItem).UniqueID = CType(listInputs.Items(intCount), DeliverableListItem).UniqueID Then
						'UPGRADE_WARNING: Lower bound of collection lstIDEFControls.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
						lstIDEFControls.Items.RemoveAt(intCount2)
						cmdIDEFCDel.Enabled = False
						blnFound = True
                    ElseIf CType(lstIDEFControls.Items(intCount2), DeliverableListItem).Name < CType(listInputs.Items(intCount), DeliverableListItem).Name Then
						blnFound = True
					End If
					intCount2 = intCount2 - 1
				Loop
				
				'UPGRADE_WARNING: Lower bound of collection lstIDEFMechanisms.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
				intCount2 = lstIDEFMechanisms.Items.Count - 1
				blnFound = False
				Do Until intCount2 < 0 Or blnFound
                    If CType(lstIDEFMechanisms.Items(intCount2), DeliverableListItem).UniqueID = CType(listInputs.Items(intCount), DeliverableListItem).UniqueID Then
						'UPGRADE_WARNING: Lower bound of collection lstIDEFMechanisms.Items has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-48E9-476F-8900-BAC1BE229B44"'
						lstIDEFMechanisms.Items.RemoveAt(intCount2)
						cmdIDEFMDel.Enabled = False
						blnFound = True
                    ElseIf CType(lstIDEFMechanisms.Items(intCount2), DeliverableListItem).Name < CType(listInputs.Items(intCount), DeliverableListItem).Name Then
						blnFound = True
					End If
					intCount2 = intCount2 - 1
				Loop

				' The key is absent when the input has no entry there, so it is checked before
				' Remove.
				If mencRightSideInputs.Contains(CType(listInputs.Items(intCount), DeliverableListItem).UniqueID) Then
					mencRightSideInputs.Remove(CType(listInputs.Items(intCount), DeliverableListItem).UniqueID)
				End If

				' The item is removed last, because every step above still reads it through
				' intCount.
				listInputs.Items.RemoveAt(intCount)
			End If
		Next 
		
		' The selection is gone, so the delete button has nothing to act on.
		cmdInDel.Enabled = False
    End Sub

    ''' <summary>
    ''' Prepares per-dialog state and hides the IDEF0 and RACI tabs according to the activity type
    ''' and the per-user registry flags.
    ''' </summary>
    Private Sub frmActivityProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		cntGUIDS = 0
		
        ' Fresh containers are needed on every load; the removal routines call Contains and Remove
        ' on mencRightSideInputs and would fail if it were Nothing.
        mcolDeletedProperties = New Collection
        mencRightSideInputs = New Encyclopaedia

		mblnIDEFVisible = True
		mblnRACIVisible = True
        mblnIsDecision = g_ActivityObj.IsDecision

        Dim objTab As System.Windows.Forms.TabPage

        objTab = tabIDEF0
        ' Decision activities never show the IDEF0 tab, whatever the registry holds. Detaching a
        ' TabPage by setting Parent to Nothing takes it out of its TabControl.
        If mblnIsDecision Then
            objTab.Parent = Nothing
            mblnIDEFVisible = False
        Else
            'IDEF0 tab visibility settings are now stored in Registry
            If Not CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "ShowIDEFTab", False), Boolean) Then
                ' ShowIDEFTab defaults to False, so the tab stays hidden unless the value exists
                ' and reads as True.
                objTab.Parent = Nothing
                mblnIDEFVisible = False
            End If
        End If
        objTab = Nothing

        objTab = tabRoleClarity
        ' ShowRACITab also defaults to False, and mblnRACI0Checked mirrors whether the RACI tab
        ' stays visible.
        If Not CType(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "ShowRACITab", False), Boolean) Then
            objTab.Parent = Nothing
            mblnRACIVisible = False
            mblnRACI0Checked = False
        Else
            mblnRACI0Checked = True
        End If
        objTab = Nothing

	End Sub
	
	''' <summary>
	''' Adds each selected other-deliverable as an IDEF0 mechanism, but only if no IDEF0 category
	''' holds it yet. Every selected item is also mirrored into listInputs, even when the mechanism
	''' add was refused.
	''' </summary>
	Private Sub AddIDEFMechanismToListBoxes()

        Dim i As Short
		For i = 0 To lstIDEFOtherDeliverables.Items.Count - 1
			
			' i is a Short, so lists with more than 32767 items would overflow the loop bound.
			If lstIDEFOtherDeliverables.GetSelected(i) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object lstIDEFOtherDeliverables.Items(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Not CheckIfItemExistsInListbox(lstIDEFMechanisms, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    If Not CheckIfItemExistsInListbox(lstIDEFControls, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                        If Not CheckIfItemExistsInListbox(lstIDEFInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                            lstIDEFMechanisms.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                        Else
                            ' The warning template has its category placeholder replaced with the
                            ' inputs label and its deliverable placeholder replaced with the name.
                            ' Start 1 and count -1 replace every occurrence, with case-insensitive
                            ' matching.
                            gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, c_strPromptLabel_Inputs, 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                        End If
                    Else
                        gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, "Controls", 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                    End If
                End If

                ' The selection is cleared whether or not the item was added, so a refused item
                ' has to be selected again.
                lstIDEFOtherDeliverables.SetSelected(i, False)

                ' The UniqueID check stops listInputs from getting a second copy when the same
                ' deliverable is added again.
                If Not CheckIfItemExistsInListbox(listInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    listInputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                End If
			End If
			
			' Index i also clears listOtherDeliverables, which assumes that list holds at least as
			' many items as lstIDEFOtherDeliverables.
			If listOtherDeliverables.GetSelected(i) Then
				listOtherDeliverables.SetSelected(i, False)
			End If
		Next 
		
		' All selections are now cleared, so the add buttons are turned off until something is
		' selected again.
		cmdIDEFIAdd.Enabled = False
		cmdInAdd.Enabled = False
	End Sub
	
	''' <summary>
	''' Input version of the add routine. A deliverable that is already an IDEF0 input is skipped
	''' silently, while one held as a control or mechanism draws a warning naming that category.
	''' </summary>
	Private Sub AddIDEFInputToListBoxes()
        Dim i As Short
		For i = 0 To lstIDEFOtherDeliverables.Items.Count - 1
			
			' The check order is inputs, then controls, then mechanisms, so a warning names the
			' first other category found.
			If lstIDEFOtherDeliverables.GetSelected(i) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object lstIDEFOtherDeliverables.Items(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Not CheckIfItemExistsInListbox(lstIDEFInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    If Not CheckIfItemExistsInListbox(lstIDEFControls, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                        If Not CheckIfItemExistsInListbox(lstIDEFMechanisms, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                            lstIDEFInputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                        Else
                            gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, "Mechanisms", 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                        End If
                    Else
                        gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, "Controls", 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                    End If
                End If

                lstIDEFOtherDeliverables.SetSelected(i, False)

                If Not CheckIfItemExistsInListbox(listInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    listInputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                End If
			End If
			
			If listOtherDeliverables.GetSelected(i) Then
				listOtherDeliverables.SetSelected(i, False)
			End If
		Next 
		
		cmdIDEFIAdd.Enabled = False
		cmdInAdd.Enabled = False
	End Sub
	
	''' <summary>
	''' Control version of the add routine. Controls are mirrored into listInputs just like inputs
	''' and mechanisms.
	''' </summary>
	Private Sub AddIDEFControlToListBoxes()
        Dim i As Short
		For i = 0 To lstIDEFOtherDeliverables.Items.Count - 1
			
			If lstIDEFOtherDeliverables.GetSelected(i) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object lstIDEFOtherDeliverables.Items(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Not CheckIfItemExistsInListbox(lstIDEFControls, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    If Not CheckIfItemExistsInListbox(lstIDEFInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                        If Not CheckIfItemExistsInListbox(lstIDEFMechanisms, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                            lstIDEFControls.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                        Else
                            gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, "Mechanisms", 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                        End If
                    Else
                        gEventProgress.ReportEvent(Replace(Replace(c_mstrIDEFManyInputsWarning, c_mstrCOLSearchString, c_strPromptLabel_Inputs, 1, -1, CompareMethod.Text), c_mstrDELSearchString, (CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).Name), 1, -1, CompareMethod.Text), ProcessNavigatorConstants.enumMessageType.trException)
                    End If
                End If

                lstIDEFOtherDeliverables.SetSelected(i, False)

                If Not CheckIfItemExistsInListbox(listInputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    listInputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                End If
			End If
			
			If listOtherDeliverables.GetSelected(i) Then
				listOtherDeliverables.SetSelected(i, False)
			End If
		Next 
		
		cmdIDEFIAdd.Enabled = False
		cmdInAdd.Enabled = False
	End Sub
	
	''' <summary>
	''' Output version of the add routine. No cross-category check is made, and each selected
	''' deliverable goes into both listOutputs and lstIDEFOutputs if missing there.
	''' </summary>
	Private Sub AddIDEFOutputToListBoxes()
        Dim i As Short
		For i = 0 To lstIDEFOtherDeliverables.Items.Count - 1
			
			If lstIDEFOtherDeliverables.GetSelected(i) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object lstIDEFOtherDeliverables.Items(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Not CheckIfItemExistsInListbox(listOutputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    listOutputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                End If

                ' Each list is checked on its own, so an item that already sits in one list is
                ' still added to the other.
                If Not CheckIfItemExistsInListbox(lstIDEFOutputs, CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem).UniqueID) Then
                    lstIDEFOutputs.Items.Add(CType(lstIDEFOtherDeliverables.Items(i), DeliverableListItem))
                End If
				
				lstIDEFOtherDeliverables.SetSelected(i, False)
			End If
			
			If listOtherDeliverables.GetSelected(i) Then
				listOtherDeliverables.SetSelected(i, False)
			End If
		Next 
		
		cmdOutAdd.Enabled = False
		cmdIDEFOAdd.Enabled = False
	End Sub	
	
	''' <summary>
	''' For each selected IDEF0 input, removes the matching general input and its
	''' mencRightSideInputs entry, then removes the IDEF0 entry. It scans backwards so that removals
	''' do not disturb unvisited indices.
	''' </summary>
	Private Sub RemoveIDEFInputFromListBoxes()
		Dim intCount As Integer
        Dim intCount2 As Integer
		Dim blnFound As Boolean
		
		For intCount = lstIDEFInputs.Items.Count - 1 To 0 Step -1
			If lstIDEFInputs.GetSelected(intCount) Then
                intCount2 = listInputs.Items.Count - 1
                blnFound = False
                ' The same sorted early stop applies: the scan ends once a listInputs Name sorts
                ' before the target's Name.
                Do Until intCount2 < 0 Or blnFound
                    If CType(listInputs.Items(intCount2), DeliverableListItem).UniqueID = CType(lstIDEFInputs.Items(intCount), DeliverableListItem).UniqueID Then
                        ' Among the IDEF0 removal routines, only this one clears
                        ' mencRightSideInputs.
                        If mencRightSideInputs.Contains(CType(listInputs.Items(intCount2), DeliverableListItem).UniqueID) Then
                            mencRightSideInputs.Remove(CType(listInputs.Items(intCount2), DeliverableListItem).UniqueID)
                        End If
                        listInputs.Items.RemoveAt(intCount2)
                        cmdInDel.Enabled = False
                        blnFound = True
                    ElseIf CType(listInputs.Items(intCount2), DeliverableListItem).Name < CType(lstIDEFInputs.Items(intCount), DeliverableListItem).Name Then
                        blnFound = True
                    End If
                    intCount2 = intCount2 - 1
                Loop

                lstIDEFInputs.Items.RemoveAt(intCount)
			End If
		Next 
		
		cmdIDEFIDel.Enabled = False
	End Sub
	
	''' <summary>
	''' Removes each selected IDEF0 control together with its twin in listInputs.
	''' mencRightSideInputs is not touched here.
	''' </summary>
	Private Sub RemoveIDEFControlFromListBoxes()
		Dim intCount As Integer
        Dim intCount2 As Integer
		Dim blnFound As Boolean
		
		For intCount = lstIDEFControls.Items.Count - 1 To 0 Step -1
			If lstIDEFControls.GetSelected(intCount) Then
                ' The scan runs backwards through listInputs and stops at a match or at the first
                ' smaller Name.
                intCount2 = listInputs.Items.Count - 1
                blnFound = False
                Do Until intCount2 < 0 Or blnFound
                    If CType(listInputs.Items(intCount2), DeliverableListItem).UniqueID = CType(lstIDEFControls.Items(intCount), DeliverableListItem).UniqueID Then
                        listInputs.Items.RemoveAt(intCount2)
                        cmdInDel.Enabled = False
                        blnFound = True
                    ElseIf CType(listInputs.Items(intCount2), DeliverableListItem).Name < CType(lstIDEFControls.Items(intCount), DeliverableListItem).Name Then
                        blnFound = True
                    End If
                    intCount2 = intCount2 - 1
                Loop

				lstIDEFControls.Items.RemoveAt(intCount)
			End If
		Next 
		
		cmdIDEFCDel.Enabled = False
	End Sub
	
	''' <summary>
	''' Removes each selected IDEF0 mechanism together with its twin in listInputs, using the same
	''' backwards search that stops at the first smaller Name.
	''' </summary>
	Private Sub RemoveIDEFMechanismFromListBoxes()
		Dim intCount As Integer
        Dim intCount2 As Integer
		Dim blnFound As Boolean
		
		For intCount = lstIDEFMechanisms.Items.Count - 1 To 0 Step -1
			If lstIDEFMechanisms.GetSelected(intCount) Then
                intCount2 = listInputs.Items.Count - 1
                blnFound = False
                Do Until intCount2 < 0 Or blnFound
                    If CType(listInputs.Items(intCount2), DeliverableListItem).UniqueID = CType(lstIDEFMechanisms.Items(intCount), DeliverableListItem).UniqueID Then
                        listInputs.Items.RemoveAt(intCount2)
                        cmdInDel.Enabled = False
                        blnFound = True
                    ElseIf CType(listInputs.Items(intCount2), DeliverableListItem).Name < CType(lstIDEFMechanisms.Items(intCount), DeliverableListItem).Name Then
                        blnFound = True
                    End If
                    intCount2 = intCount2 - 1
                Loop

				lstIDEFMechanisms.Items.RemoveAt(intCount)
			End If
		Next 
		
		cmdIDEFMDel.Enabled = False
	End Sub
	
	''' <summary>
	''' Removes each selected IDEF0 output and its twin in listOutputs, which is the only removal
	''' here that works on the output lists.
	''' </summary>
	Private Sub RemoveIDEFOutputFromListBoxes()
		Dim intCount As Integer
        Dim intCount2 As Integer
		Dim blnFound As Boolean
		
		For intCount = lstIDEFOutputs.Items.Count - 1 To 0 Step -1
			If lstIDEFOutputs.GetSelected(intCount) Then
                ' A missing twin is tolerated: the scan runs out or stops at a smaller Name, and
                ' the IDEF0 entry is removed anyway.
                intCount2 = listOutputs.Items.Count - 1
                blnFound = False
                Do Until intCount2 < 0 Or blnFound
                    If CType(listOutputs.Items(intCount2), DeliverableListItem).UniqueID = CType(lstIDEFOutputs.Items(intCount), DeliverableListItem).UniqueID Then
                        listOutputs.Items.RemoveAt(intCount2)
                        cmdOutDel.Enabled = False
                        blnFound = True
                    ElseIf CType(listOutputs.Items(intCount2), DeliverableListItem).Name < CType(lstIDEFOutputs.Items(intCount), DeliverableListItem).Name Then
                        blnFound = True
                    End If
                    intCount2 = intCount2 - 1
                Loop

                lstIDEFOutputs.Items.RemoveAt(intCount)
			End If
		Next 
		
		cmdIDEFODel.Enabled = False
	End Sub
	
    ''' <summary>
    ''' Shows or hides the ten top-side markers, mImgConx items 1 to 10, to match the slider value
    ''' n, and positions the visible ones.
    ''' </summary>
    Private Sub sldTop_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldTop.ValueChanged
		Dim intCount As Integer
        Dim intCount2 As Integer

        ' Value changes made while the form is initialising are ignored, so the layout is not
        ' redrawn from partial state.
        If IsInitialising Then Exit Sub

		' The slider cannot drop below the number of points in use. It is pushed back and the user
		' is told to remove the connectors first.
		If GetSliderValue(sldTop) < mlngUsedConnectionPointsTop Then
            SetSliderValue(sldTop, mlngUsedConnectionPointsTop)

            gEventProgress.ReportEvent("There are " & Trim(CStr(mlngUsedConnectionPointsTop)) & " connection points being used on the top side." & vbCrLf & "Remove the connecting shapes before trying to set the connection points on this side.", ProcessNavigatorConstants.enumMessageType.trException)
            Exit Sub
        End If

		intCount2 = 1
		' Slots above n are hidden. With n = 0 every slot is hidden, so the 1/n terms below are
		' never evaluated.
		For intCount = 1 To 10
			If intCount > GetSliderValue(sldTop) Then
				mImgConx.Item(intCount2).Visible = False
			Else
				mImgConx.Item(intCount2).Visible = True
                If mblnIsDecision Then
                    ' For a decision shape, points run from (136.5, 21) toward (224, 84) in steps
                    ' of 1/n. With n = 2 they fall at (136.5, 21) and (180.75, 52.5).
                    mImgConx.Item(intCount2).Top = 21 + (63 * (1 / GetSliderValue(sldTop) * (intCount - 1)))
                    mImgConx.Item(intCount2).Left = 136.5 + (87.5 * (1 / GetSliderValue(sldTop) * (intCount - 1)))
                Else
                    mImgConx.Item(intCount2).Top = c_lngActTop
                    ' For an activity, points are spread evenly across the width. With n = 4 the
                    ' step is 175/5 = 35, giving Left values of 84, 119, 154 and 189.
                    mImgConx.Item(intCount2).Left = 49 + (175 / (GetSliderValue(sldTop) + 1) * intCount)
                End If
            End If
			intCount2 = intCount2 + 1
		Next 
	End Sub
	
    ''' <summary>
    ''' Left-side counterpart of the top handler, laying out mImgConx items 31 to 40.
    ''' </summary>
    Private Sub sldLeft_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldLeft.ValueChanged
		Dim intCount As Integer
        Dim intCount2 As Integer

        If IsInitialising Then Exit Sub

		If GetSliderValue(sldLeft) < mlngUsedConnectionPointsLeft Then
            SetSliderValue(sldLeft, mlngUsedConnectionPointsLeft)

            gEventProgress.ReportEvent("There are " & Trim(CStr(mlngUsedConnectionPointsLeft)) & " connection points being used on the left side." & vbCrLf & "Remove the connecting shapes before trying to set the connection points on this side.", ProcessNavigatorConstants.enumMessageType.trException)
            Exit Sub
        End If

		' Left markers occupy mImgConx items 31 to 40, so intCount2 starts at 31.
		intCount2 = 31
		For intCount = 1 To 10
			If intCount > GetSliderValue(sldLeft) Then
				mImgConx.Item(intCount2).Visible = False
			Else
				mImgConx.Item(intCount2).Visible = True
				If mblnIsDecision Then
                    ' For a decision shape, points run from (49, 84) toward (136.5, 21), moving up
                    ' and right by one nth of that edge per point.
                    mImgConx.Item(intCount2).Top = 84 - (63 * (1 / GetSliderValue(sldLeft) * (intCount - 1)))
                    mImgConx.Item(intCount2).Left = 49 + (87.5 * (1 / GetSliderValue(sldLeft) * (intCount - 1)))
                Else
                    ' For an activity, points are spread evenly down the height. With n = 2 the
                    ' step is 126/3 = 42, giving Top values of 63 and 105.
                    mImgConx.Item(intCount2).Top = 21 + 126 / (GetSliderValue(sldLeft) + 1) * intCount
                    mImgConx.Item(intCount2).Left = c_lngActLeft
                End If
            End If
			intCount2 = intCount2 + 1
		Next 
	End Sub
	
    ''' <summary>
    ''' Right-side counterpart of the top handler, laying out mImgConx items 11 to 20 under the same
    ''' lower limit.
    ''' </summary>
    Private Sub sldRight_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldRight.ValueChanged
		Dim intCount As Integer
        Dim intCount2 As Integer

        If IsInitialising Then Exit Sub

		If GetSliderValue(sldRight) < mlngUsedConnectionPointsRight Then
            SetSliderValue(sldRight, mlngUsedConnectionPointsRight)

            gEventProgress.ReportEvent("There are " & Trim(CStr(mlngUsedConnectionPointsRight)) & " connection points being used on the right side." & vbCrLf & "Remove the connecting shapes before trying to set the connection points on this side.", ProcessNavigatorConstants.enumMessageType.trException)
            Exit Sub
        End If
		
		' Right markers occupy mImgConx items 11 to 20.
		intCount2 = 11
		For intCount = 1 To 10
			If intCount > GetSliderValue(sldRight) Then
				mImgConx.Item(intCount2).Visible = False
			Else
				mImgConx.Item(intCount2).Visible = True
                If mblnIsDecision Then
                    ' For a decision shape, points run from (224, 84) toward (136.5, 147). With n
                    ' = 2 they fall at (224, 84) and (180.25, 115.5).
                    mImgConx.Item(intCount2).Top = 84 + 63 * (1 / GetSliderValue(sldRight) * (intCount - 1))
                    mImgConx.Item(intCount2).Left = 224 - (87.5 * (1 / GetSliderValue(sldRight) * (intCount - 1)))
                Else
                    mImgConx.Item(intCount2).Top = 21 + 126 / (GetSliderValue(sldRight) + 1) * intCount
                    mImgConx.Item(intCount2).Left = c_lngActRight
                End If
            End If
			intCount2 = intCount2 + 1
		Next 
	End Sub
	
End Class
