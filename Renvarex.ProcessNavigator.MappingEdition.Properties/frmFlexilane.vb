' Edits a Flexilane in a dialog: its label height, layout, lane colour, page sizing, and the
' heights and captions of up to nine lanes. The Flexilane property fills the controls, remembers
' the map, page and shape IDs, then clears the dirty flags. Change handlers set one flag per
' setting unless IsInitialising is true. Checked lane rows are kept as an unbroken block from row
' 0, and ToggleRow makes every enable, disable and checkbox change. ValidateLaneHeight trims
' heights when they total more than 100, and on OK only flagged settings are written to
' g_FlexilaneObj.
Option Strict Off
Option Explicit On
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Friend Class frmFlexilane
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set by ToggleRow while it changes a checkbox itself, so chkLaneEnabled_CheckStateChanged
	''' skips its cascade and does not toggle rows recursively.
	''' </summary>
	Private blnDisallowLaneVisibleEvent As Boolean
	''' <summary>
	''' Guard against re-entry: ValidateLaneHeight edits lane height text, and that can lead back
	''' into validation.
	''' </summary>
	Private blnDisallowLaneHeightEvent As Boolean
	''' <summary>
	''' Dirty flags, one per setting; cmdOK_Click writes a setting to the Flexilane only when its
	''' flag is set.
	''' </summary>
	Private mblnAnyWidthChanged As Boolean
	Private mblnVisibleChanged As Boolean
	Private mblnLabelHeightChanged As Boolean
	Private mblnLayoutChanged As Boolean
	Private mblnLaneColourChanged As Boolean
	Private mblnCenterOnPageChanged As Boolean
       ''' <summary>
       ''' Map path, page ID and shape ID captured by the Flexilane setter; frmFlexilane_Closed uses
       ''' the first two to find the page again.
       ''' </summary>
       Private mstrMapName As String
       Private mstrPageID As String
       Private mstrShapeID As String
       Private Const c_mstrModuleName As String = "frmFlexilane"
       Private Const c_mlngHelpContextID As Short = 12

       Public WriteOnly Property Flexilane() As Flexilane
           Set(ByVal Value As Flexilane)

               ' Identity is captured first so the form can find the page again after closing,
               ' without holding the object.
               With Value
                   mstrMapName = .ParentMap.FullPathAndFileName
                   mstrPageID = .MapPage.GlobalUniqueID
                   mstrShapeID = .UniqueID
               End With

               With Value
                   txtLabelHeight.Text = Trim(CStr(.LabelHeight))
                   ' The combo index maps straight onto the layout value; cmdOK_Click casts it
                   ' back to Swimlane.trSwimlaneLayout.
                   cboLayout.SelectedIndex = .Layout
                   If .LaneColour Then
                       chkColour.CheckState = System.Windows.Forms.CheckState.Checked
                   Else
                       chkColour.CheckState = System.Windows.Forms.CheckState.Unchecked
                   End If
                   If .SizedToPage Then
                       chkCenter.CheckState = System.Windows.Forms.CheckState.Checked
                       chkCenter.Tag = "Cant Uncheck"
                   Else
                       chkCenter.CheckState = System.Windows.Forms.CheckState.Unchecked
                   End If
               End With

               Dim objLane As Lane
               Dim intLane As Integer
               ' Lanes numbered up to VisibleLanesCount become enabled, checked rows; the rest are
               ' disabled with height 0, so the checked rows start at row 0 and run unbroken.
               For Each objLane In Value.Lanes
                   intLane = objLane.LaneNumber - 1 'Control Array is zero based
                   mTxtLaneHeight(intLane).Text = Trim(objLane.Width)
                   mTxtLaneCaption(intLane).Text = objLane.LaneText
                   If objLane.LaneNumber <= Value.VisibleLanesCount Then
                       ToggleRow(CShort(intLane), True, True)
                   Else
                       ToggleRow(CShort(intLane), False, True)
                   End If
               Next

               ' Filling the controls fires the change handlers, which set these flags, so they
               ' are cleared last so that only user edits count.
               mblnAnyWidthChanged = False
               mblnLabelHeightChanged = False
               mblnVisibleChanged = False
               mblnLayoutChanged = False
               mblnLaneColourChanged = False
               mblnCenterOnPageChanged = False
           End Set
       End Property
       ''' <summary>
       ''' Rows 0 to 8 of the dialog, nine per array, indexed by lane number minus one. They must be
       ''' filled by InitialiseControlArrays before the Flexilane setter or any handler indexes
       ''' them.
       ''' </summary>
       Private mTxtLaneHeight(8) As TextBox
	Private mTxtLaneCaption(8) As TextBox
	Private mChkLaneEnabled(8) As CheckBox
	
	Private Sub InitialiseControlArrays()
		'Arrage the control array according to arrangment on sheet so as can use in For loops, et cetera
		mTxtLaneHeight(8) = _txtLaneHeight_8
		mTxtLaneHeight(7) = _txtLaneHeight_7
		mTxtLaneHeight(6) = _txtLaneHeight_6
		mTxtLaneHeight(5) = _txtLaneHeight_5
		mTxtLaneHeight(4) = _txtLaneHeight_4
		mTxtLaneHeight(3) = _txtLaneHeight_3
		mTxtLaneHeight(2) = _txtLaneHeight_2
		mTxtLaneHeight(1) = _txtLaneHeight_1
		mTxtLaneHeight(0) = _txtLaneHeight_0
		
		mTxtLaneCaption(8) = _txtLaneCaption_8
		mTxtLaneCaption(7) = _txtLaneCaption_7
		mTxtLaneCaption(6) = _txtLaneCaption_6
		mTxtLaneCaption(5) = _txtLaneCaption_5
		mTxtLaneCaption(4) = _txtLaneCaption_4
		mTxtLaneCaption(3) = _txtLaneCaption_3
		mTxtLaneCaption(2) = _txtLaneCaption_2
		mTxtLaneCaption(1) = _txtLaneCaption_1
		mTxtLaneCaption(0) = _txtLaneCaption_0
		
		mChkLaneEnabled(8) = _chkLaneEnabled_8
		mChkLaneEnabled(7) = _chkLaneEnabled_7
		mChkLaneEnabled(6) = _chkLaneEnabled_6
		mChkLaneEnabled(5) = _chkLaneEnabled_5
		mChkLaneEnabled(4) = _chkLaneEnabled_4
		mChkLaneEnabled(3) = _chkLaneEnabled_3
		mChkLaneEnabled(2) = _chkLaneEnabled_2
		mChkLaneEnabled(1) = _chkLaneEnabled_1
		mChkLaneEnabled(0) = _chkLaneEnabled_0
	End Sub
	
	''' <summary>
	''' Counts checked lane boxes; because checked rows run unbroken from row 0, the count also
	''' gives the index of the last visible row, which is the count minus one.
	''' </summary>
	Private ReadOnly Property CountOfVisibleSwimlanes() As Integer
		Get
			Dim intVisibleLanes As Integer
			Dim Index As Integer
			
			For Index = 0 To 8
				If mChkLaneEnabled(Index).CheckState = System.Windows.Forms.CheckState.Checked Then intVisibleLanes = intVisibleLanes + 1
			Next 
			
			CountOfVisibleSwimlanes = intVisibleLanes
		End Get
	End Property
	
	''' <summary>
	''' Adds the heights of the checked rows in order. At the first row where the running total
	''' passes 100, every later row is disabled and that row is cut back by the excess. Example:
	''' rows 40, 40, 30 total 40, 80, 110, so row 2 becomes 20 and rows 3 to 8 are switched off.
	''' </summary>
	Private Sub ValidateLaneHeight()
		
		Dim lngLoop As Integer
		Dim lngOverflow As Integer
		Dim lngTotalHeight As Integer
		Dim lngHeight As Integer
		Dim lngLastItem As Integer
		
		If blnDisallowLaneHeightEvent Then Exit Sub
		blnDisallowLaneHeightEvent = True
		
		lngLastItem = -1
		For lngLoop = 0 To 8 'Swimlanes are a constant size
			If mChkLaneEnabled(lngLoop).CheckState = System.Windows.Forms.CheckState.Checked Then 'If its active
				' An empty box counts as 0 and is written back, so the later CInt on this text
				' succeeds.
				If Len(mTxtLaneHeight(lngLoop).Text) = 0 Then mTxtLaneHeight(lngLoop).Text = 0
				
				Try
					lngHeight = CInt(mTxtLaneHeight(lngLoop).Text)
				Catch ex1 As OverflowException
					lngHeight = 100
					mTxtLaneHeight(lngLoop).Text = CStr(lngHeight)
				Catch ex As System.Exception
					lngHeight = DefaultLaneHeight
					mTxtLaneHeight(lngLoop).Text = CStr(lngHeight)
					blnDisallowLaneHeightEvent = False
					Throw (ex)
				End Try
				
				lngTotalHeight = (lngTotalHeight + lngHeight)
			End If
			' Only the first row that passes 100 is recorded; lngOverflow is the excess at that
			' point. The running total only grows on checked rows, so the recorded row is always a
			' checked one.
			If lngTotalHeight > 100 Then
				If lngLastItem = -1 Then
					lngLastItem = lngLoop
					lngOverflow = (lngTotalHeight - 100)
				End If
			End If
		Next 
		
		If Not lngLastItem = -1 Then 'force the visible count to match
			
			For lngLoop = lngLastItem + 1 To 8
				ToggleRow(CShort(lngLoop), False)
			Next 
			
			' Setting this text fires txtLaneHeight_TextChanged, so the trimmed height is marked
			' as a width change.
			mTxtLaneHeight(lngLastItem).Text = CStr(CInt(mTxtLaneHeight(lngLastItem).Text) - lngOverflow)
		End If
		
		blnDisallowLaneHeightEvent = False
		
	End Sub
	
	Private Sub cboLayout_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboLayout.SelectedIndexChanged
		If Not IsInitialising Then
			mblnLayoutChanged = True
		End If
	End Sub

	Private Sub chkCenter_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCenter.CheckStateChanged
		If Not IsInitialising Then
			mblnCenterOnPageChanged = True
		End If
	End Sub

	Private Sub chkColour_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkColour.CheckStateChanged
		If Not IsInitialising Then
			mblnLaneColourChanged = True
		End If
	End Sub

	Private Sub chkLaneEnabled_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkLaneEnabled_7.CheckStateChanged, _chkLaneEnabled_6.CheckStateChanged, _chkLaneEnabled_5.CheckStateChanged, _chkLaneEnabled_4.CheckStateChanged, _chkLaneEnabled_3.CheckStateChanged, _chkLaneEnabled_2.CheckStateChanged, _chkLaneEnabled_1.CheckStateChanged, _chkLaneEnabled_8.CheckStateChanged, _chkLaneEnabled_0.CheckStateChanged
		Dim Index As Short = CShort(CType(eventSender, System.Windows.Forms.CheckBox).Tag)
		If Not IsInitialising Then
			If Not blnDisallowLaneVisibleEvent Then
				Dim lngLoop As Short
				
				' Row 0 cannot be unchecked: doing so clears rows 1 to 8 and checks row 0 again,
				' which leaves one lane visible.
				If Index = 0 Then
					If mChkLaneEnabled(0).CheckState = System.Windows.Forms.CheckState.Unchecked Then
						For lngLoop = 1 To 8
							ToggleRow(lngLoop, False)
						Next 
						ToggleRow(0, True)
					End If
				Else
					
					' Checking row N also checks every row above it. Unchecking row N clears it
					' and every row below it. This keeps the checked rows unbroken from row 0, and
					' the user's own box is left as it is.
					If mChkLaneEnabled(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
						For lngLoop = 1 To Index
							If lngLoop = Index Then
								ToggleRow(lngLoop, True, False)
							Else
								ToggleRow(lngLoop, True)
							End If
						Next 
					Else
						
						For lngLoop = Index To 8
							If lngLoop = Index Then
								ToggleRow(lngLoop, False, False)
							Else
								ToggleRow(lngLoop, False)
							End If
						Next 
						
					End If
				End If
			End If
			' Reached even during ToggleRow's own changes, because only the cascade is suppressed,
			' so programmatic toggles also mark visibility as changed.
			mblnVisibleChanged = True
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trFlexilaneHelp, True)
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		Dim objFlexilane As Flexilane
		Dim objSwimlane As Lane
		Dim intLaneHeight As Integer
		Dim lngLoop As Integer
		Dim intTotalHeight As Integer
		Dim lngVisibleLanes As Integer
		Dim lngHeightOverflow As Integer

		
		objFlexilane = g_FlexilaneObj
		
		' Lane heights are trimmed to at most 100 before they are read below; a failed parse there
		' throws out of OK before anything is written.
		ValidateLaneHeight()

		If mblnLabelHeightChanged Then
			Try
				intLaneHeight = CInt(txtLabelHeight.Text)
			Catch ex1 As OverflowException
				intLaneHeight = 100
				txtLabelHeight.Text = CStr(intLaneHeight)
			Catch ex As System.Exception
				intLaneHeight = 5
				txtLabelHeight.Text = CStr(intLaneHeight)
				Throw (ex)
			End Try
			
			If intLaneHeight > 100 Then intLaneHeight = 100
			objFlexilane.LabelHeight = CShort(intLaneHeight)
		End If
		
		If mblnVisibleChanged = True Then objFlexilane.VisibleLanesCount = CountOfVisibleSwimlanes
		If mblnLayoutChanged = True Then objFlexilane.Layout = CType(cboLayout.SelectedIndex, Swimlane.trSwimlaneLayout)
		
		If mblnLaneColourChanged = True Then
			Select Case chkColour.CheckState
				Case System.Windows.Forms.CheckState.Checked
					objFlexilane.LaneColour = True
				Case System.Windows.Forms.CheckState.Unchecked
					objFlexilane.LaneColour = False
			End Select
		End If
		
		' Only checking the box acts (SizeToPage); unchecking it writes nothing.
		If mblnCenterOnPageChanged = True Then
			If chkCenter.CheckState = System.Windows.Forms.CheckState.Checked Then
				objFlexilane.SizeToPage()
			End If
		End If
		
		' intTotalHeight collects the negative sum of the checked heights, so lngHeightOverflow
		' becomes 100 minus that sum: 33, 33 and 33 give 1.
		For lngLoop = 0 To 8
			If mChkLaneEnabled(lngLoop).CheckState = System.Windows.Forms.CheckState.Checked Then
				intTotalHeight = intTotalHeight - CInt(mTxtLaneHeight(lngLoop).Text)
				lngVisibleLanes = lngVisibleLanes + 1
			End If
		Next 
		
		lngHeightOverflow = intTotalHeight + 100
		
		For lngLoop = 0 To 8
			If mChkLaneEnabled(lngLoop).CheckState = System.Windows.Forms.CheckState.Checked Then
				' Lanes are keyed by lane number as a string; Str puts a leading space before a
				' positive number, and Trim removes it, giving "1" to "9".
				objSwimlane = objFlexilane.Lanes.Item(Trim(Str(lngLoop + 1)))
				
				' The last visible row, at index count minus one, takes the shortfall so the
				' widths total 100. With 33, 33, 33 the third lane is set to 34. Captions are
				' written for every checked row, whether or not a width changed.
				If mblnAnyWidthChanged = True Then objSwimlane.Width = IIf(lngLoop = lngVisibleLanes - 1, CInt(mTxtLaneHeight(lngLoop).Text) + lngHeightOverflow, CInt(mTxtLaneHeight(lngLoop).Text))
				objSwimlane.LaneText = mTxtLaneCaption(lngLoop).Text
				
			End If
		Next 
		
		Me.Close()

	End Sub

	Private Sub frmFlexilane_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

		Dim objMap As Map
		Dim objMapPage As MapPage = Nothing
		Dim objSwimlane As Swimlane
		Dim blnError As Boolean

		' Finds the edited page again by map path and page ID. A missing page (ArgumentException)
		' is only noted; other errors are rethrown.
		objMap = gProcessObjects.Maps.Item(mstrMapName)
		If Not objMap Is Nothing Then
			Try
				objMapPage = objMap.MapPages(mstrPageID)
			Catch ex1 As System.ArgumentException
				blnError = True
			Catch ex As System.Exception
				blnError = True
				Throw (ex)
			End Try

			If Not blnError Then
				objSwimlane = objMapPage.Swimlane
			End If
		End If

	End Sub

       Private Property IsInitialising() As Boolean
           Get
               IsInitialising = blnInitialising
           End Get
           Set(ByVal Value As Boolean)
               blnInitialising = Value
           End Set
       End Property
       Private blnInitialising As Boolean

       ''' <summary>
       ''' An even share of 100 over the checked rows, rounded by CInt: 3 rows give 33. With no
       ''' checked rows it gives 100, which avoids dividing by zero.
       ''' </summary>
       Private ReadOnly Property DefaultLaneHeight() As Integer
           Get
               Dim intVisibleLanes As Integer = CountOfVisibleSwimlanes
               If intVisibleLanes > 0 Then
                   DefaultLaneHeight = CInt(100 / intVisibleLanes)
               Else
                   DefaultLaneHeight = 100
               End If
           End Get
       End Property
	
	Private Sub txtLabelHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabelHeight.TextChanged
		If Not IsInitialising Then
			mblnLabelHeightChanged = True
		End If
	End Sub
	
	''' <summary>
	''' Lets through only backspace, the digits and a full stop; Keys.Back and Keys.D0 to Keys.D9
	''' have the same codes as those characters. Setting Handled drops any other key.
	''' </summary>
	Private Sub txtLabelHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLabelHeight.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case Keys.Back, Keys.D0 To Keys.D9, Asc(".")
			Case Else
				KeyAscii = 0
		End Select
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtLaneHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtLaneHeight_7.TextChanged, _txtLaneHeight_6.TextChanged, _txtLaneHeight_5.TextChanged, _txtLaneHeight_4.TextChanged, _txtLaneHeight_3.TextChanged, _txtLaneHeight_2.TextChanged, _txtLaneHeight_1.TextChanged, _txtLaneHeight_8.TextChanged, _txtLaneHeight_0.TextChanged
		If Not IsInitialising Then
			mblnAnyWidthChanged = True
		End If
	End Sub
	
	''' <summary>
	''' Like the label filter, but with no full stop, because lane heights are parsed as whole
	''' numbers. Text that arrives without a key press is not filtered here.
	''' </summary>
	Private Sub txtLaneHeight_KeyPress(ByVal objSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _txtLaneHeight_6.KeyPress, _txtLaneHeight_5.KeyPress, _txtLaneHeight_4.KeyPress, _txtLaneHeight_3.KeyPress, _txtLaneHeight_2.KeyPress, _txtLaneHeight_1.KeyPress, _txtLaneHeight_0.KeyPress, _txtLaneHeight_8.KeyPress, _txtLaneHeight_7.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case Keys.Back, Keys.D0 To Keys.D9
			Case Else
				KeyAscii = 0
		End Select
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' The only code that enables or disables a lane row. Pass blnModifyCheckBox False when the
	''' user has already set the box, so its state is not written again.
	''' </summary>
	Private Sub ToggleRow(ByVal Index As Short, ByVal blnEnabled As Boolean, Optional ByVal blnModifyCheckBox As Boolean = True)
		Dim lngColour As Integer
		Dim shtCheckState As Short
		
		If blnEnabled Then
			lngColour = &H80000005
			' 1 and 0 are the Checked and Unchecked CheckState values, assigned without a cast
			' because Option Strict is Off.
			shtCheckState = 1
		Else
			lngColour = &H8000000F
			shtCheckState = 0
		End If
		
		If blnModifyCheckBox Then
			' Raising the flag around the change stops chkLaneEnabled_CheckStateChanged from
			' starting another cascade.
			blnDisallowLaneVisibleEvent = True
			mChkLaneEnabled(Index).CheckState = shtCheckState
			blnDisallowLaneVisibleEvent = False
		End If
		
		mTxtLaneHeight(Index).Enabled = blnEnabled
		mTxtLaneCaption(Index).Enabled = blnEnabled
		mTxtLaneHeight(Index).BackColor = System.Drawing.ColorTranslator.FromOle(lngColour)
		mTxtLaneCaption(Index).BackColor = System.Drawing.ColorTranslator.FromOle(lngColour)
		
		' A disabled row's height is reset to 0 so it adds nothing to totals. The width-changed
		' flag is put back afterwards, because this edit comes from code and not from the user.
		If Not blnEnabled Then
			Dim blnOldVal As Boolean = mblnAnyWidthChanged
			mTxtLaneHeight(Index).Text = CStr(0)
			mblnAnyWidthChanged = blnOldVal
		End If
		
	End Sub
	
	''' <summary>
	''' Heights are checked each time focus leaves a lane height box, so an excess is trimmed and
	''' later rows are switched off straight away.
	''' </summary>
	Private Sub txtLaneHeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtLaneHeight_7.Leave, _txtLaneHeight_6.Leave, _txtLaneHeight_5.Leave, _txtLaneHeight_4.Leave, _txtLaneHeight_3.Leave, _txtLaneHeight_2.Leave, _txtLaneHeight_1.Leave, _txtLaneHeight_8.Leave, _txtLaneHeight_0.Leave
		ValidateLaneHeight()
	End Sub
End Class
