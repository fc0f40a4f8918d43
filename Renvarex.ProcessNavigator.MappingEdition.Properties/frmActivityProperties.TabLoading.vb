Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Partial Friend Class frmActivityProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the General and IDEF0 tabs from g_ActivityObj. It is the only place here that assigns
    ''' mcolProperties, and LoadNavigationTab, LoadPropertiesTab and LoadRoleClarityTab all read it,
    ''' so this method must run before any of them. It also fills listOtherDeliverables and
    ''' lstIDEFOtherDeliverables in the same order and with the same count, and the Add routines
    ''' depend on that.
    ''' </summary>
    Private Sub LoadGeneralAndIDEF0Tab()
        '---------------------------------------------
        'Called by Form_Load
        'Used to populate the general
        'properties as well as the IDEF0
        'tab
        '---------------------------------------------
        'Modified:   July 30, 2002
        '---------------------------------------------
        Dim m_intCount As Integer
        Dim m_colDelivs As Collection
        Dim m_colICMs As Collection
        Dim m_colControls As Collection
        Dim m_colMechanisms As Collection
        Dim m_colRightSideInputs As Collection
        Dim m_colOutputs As Collection

        '
        'Initialize progress bar
        pbarActivity.Minimum = 0
        ' The General tab progress is sized at 12 for the fixed steps. Maximum is raised to cover
        ' the deliverable collections once their sizes are known.
        pbarActivity.Value = 0
        pbarActivity.Maximum = 12

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Show the progress bar
        pbarActivity.Visible = True

        'Get the custom properties, if any.
        'If there are any, add them to the custom tab (when the
        'custom tab is chosen--for now, only store them).
        mcolProperties = (g_ActivityObj.Properties)

        '
        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        '
        'Get the diagram object's attributes
        '   Name
        txtName.Text = g_ActivityObj.Name

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        With mcolProperties
            txtDescription.Text = .Item(c_strPromptLabel_Description, True, True).Value
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1

            txtID.Text = .Item(c_strPromptLabel_ID, True, False).Value
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1

            txtLevel.Text = .Item(c_strPromptLabel_Level, True, False).Value
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        End With

        'Reset the change flags, so that we
        'know what changed from the user
        '(we need to do this because of the
        'dependencies between the ID and the Level)
        bChange_Name = False
        bChange_Description = False
        bChange_Level = False
        bChange_ID = False

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        '
        'Get the deliverables
        m_colDelivs = g_ActivityObj.MapPage.Deliverables

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Get the ICMs
        m_colICMs = g_ActivityObj.IDEFInputs

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Get the Controls
        m_colControls = g_ActivityObj.IDEFControls

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Get the Mechanisms
        m_colMechanisms = g_ActivityObj.IDEFMechanisms

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Get the right side inputs
        m_colRightSideInputs = g_ActivityObj.RightSideInputs

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Get the outputs
        m_colOutputs = g_ActivityObj.Outputs

        'Step the progress bar
        pbarActivity.Value = pbarActivity.Value + 1

        'Increase the maximum of the progress bar based on the sizes
        'of the collections
        pbarActivity.Maximum = pbarActivity.Value + m_colDelivs.Count + m_colICMs.Count + _
                                    m_colControls.Count + m_colMechanisms.Count + _
                                    m_colOutputs.Count + m_colRightSideInputs.Count

        'Enumerate the collection of the activity's
        '   deliverables
        '   IDEFs
        '   inputs
        '   control
        '   outputs
        '   mechanisms
        '   right side inputs
        '
        'and add them to the list boxes

        '
        'Deliverables
        For m_intCount = 1 To m_colDelivs.Count
            ' The VB Collections here are 1-based, so loops run from 1 to Count, and an empty
            ' collection adds nothing. Each list box gets its own DeliverableListItem wrapper for
            ' the same deliverable. Later checks compare these wrappers by UniqueID.
            Me.listOtherDeliverables.Items.Add(New DeliverableListItem(CType(m_colDelivs.Item(m_intCount), Deliverable)))
            Me.lstIDEFOtherDeliverables.Items.Add(New DeliverableListItem(CType(m_colDelivs.Item(m_intCount), Deliverable)))
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        'IDEF Inputs
        For m_intCount = 1 To m_colICMs.Count
            'There's no way to distinguish between inputs and controls
            'in the property page.  It's an overkill--they are
            'both inputs--so add them only to inputs
            '(Note, as a result of this, we cannot have both an input and
            'a control with the same name--we don't need that functionality anyway...)
            'User can always change the mode in the model.
            Me.listInputs.Items.Add(New DeliverableListItem(CType(m_colICMs.Item(m_intCount), Deliverable)))
            Me.lstIDEFInputs.Items.Add(New DeliverableListItem(CType(m_colICMs.Item(m_intCount), Deliverable)))
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        'IDEF controls
        For m_intCount = 1 To m_colControls.Count
            ' listInputs collects IDEF inputs, controls, mechanisms and right side inputs
            ' together. A deliverable found in more than one of these collections therefore
            ' appears more than once in listInputs, while the IDEF0 lists keep each role separate.
            Me.listInputs.Items.Add(New DeliverableListItem(CType(m_colControls.Item(m_intCount), Deliverable)))
            Me.lstIDEFControls.Items.Add(New DeliverableListItem(CType(m_colControls.Item(m_intCount), Deliverable)))
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        'IDEF Mechanism
        For m_intCount = 1 To m_colMechanisms.Count
            Me.lstIDEFMechanisms.Items.Add(New DeliverableListItem(CType(m_colMechanisms.Item(m_intCount), Deliverable)))
            Me.listInputs.Items.Add(New DeliverableListItem(CType(m_colMechanisms.Item(m_intCount), Deliverable)))
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        'Right side inputs
        For m_intCount = 1 To m_colRightSideInputs.Count
            ' Right side inputs go only into listInputs and into mencRightSideInputs, keyed by
            ' UniqueID. They have no IDEF0 list of their own.
            Me.listInputs.Items.Add(New DeliverableListItem(CType(m_colRightSideInputs.Item(m_intCount), Deliverable)))
            '
            'Add this object to the list of right side inputs in the property's
            'dictionary object so that later we can do comparisons between inputs
            'and right side inputs
            mencRightSideInputs.Add(m_colRightSideInputs.Item(m_intCount), m_colRightSideInputs.Item(m_intCount).UniqueID)
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        'Outputs
        For m_intCount = 1 To m_colOutputs.Count
            ' Outputs are shown both on the general tab and in the IDEF0 outputs list. The Remove
            ' routine keeps the two lists in step by UniqueID.
            Me.listOutputs.Items.Add(New DeliverableListItem(CType(m_colOutputs.Item(m_intCount), Deliverable)))
            Me.lstIDEFOutputs.Items.Add(New DeliverableListItem(CType(m_colOutputs.Item(m_intCount), Deliverable)))
            'Step the progress bar
            pbarActivity.Value = pbarActivity.Value + 1
        Next m_intCount

        ' The cursor is restored before the bar is forced to Maximum and hidden, so the bar always
        ' ends hidden, whatever value it had reached.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        'Finished loading the properties.
        'Close the progress bar
        pbarActivity.Value = pbarActivity.Maximum
        pbarActivity.Visible = False

    End Sub

    Private Function GetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar) As Integer
        '--------------------------------------------
        'Called by Form_Load, sldSize_Change
        'Used to get the value of the slider depending
        'on which orientation it is
        '(usually produces values inverse to the value
        'of the screen)
        '
        'Input:  sldSlider--the slider control
        'Return: intValue--the value of the slider
        '--------------------------------------------
        'Modified:   June 1, 2002
        'Created:    May 29, 2002
        '--------------------------------------------
        If sldSlider.Orientation = System.Windows.Forms.Orientation.Vertical Then
            ' A vertical TrackBar puts its Maximum at the top, so the reading is flipped to make
            ' "up" mean more points. For example, with Maximum 10 a Value of 3 reads as 8, and a
            ' Value of 10 reads as 1. A horizontal slider returns its Value unchanged.
            GetSliderValue = (sldSlider.Maximum + 1) - sldSlider.Value
        Else
            GetSliderValue = sldSlider.Value
        End If
    End Function

    Private Sub SetSliderValue(ByRef sldSlider As System.Windows.Forms.TrackBar, ByVal intValue As Integer)
        '------------------------------------------
        'Called by Form_Load, sldSize_Change
        'Used to determine orientation of slider
        'and set the proper value based
        'on the value (usually produces values inverse to
        'the value of the screen)
        '
        'Input:  sldSlider--slider control used
        '        intValue--the value the
        '                  slider should be at
        'Return: None
        '------------------------------------------
        'Modified:   June 1, 2002
        'Created:    June 1, 2002
        '------------------------------------------
        If sldSlider.Orientation = System.Windows.Forms.Orientation.Vertical Then
            ' This is the inverse of GetSliderValue, so a read followed by a set returns the same
            ' position. With Maximum 10, an intValue of 8 sets Value to 3. The result must stay
            ' within Minimum..Maximum or TrackBar throws ArgumentOutOfRangeException. With Minimum
            ' 0, intValue 0 would give Maximum + 1.
            sldSlider.Value = sldSlider.Maximum + 1 - intValue
        Else
            sldSlider.Value = intValue
        End If
    End Sub

    Private Sub LoadConxPointsTab()
        '----------------------------------------------
        'Called by Form_Load
        'Used to populate the connection points tab
        'Input:  None
        'Return: None
        '----------------------------------------------
        'Modified:   October 9, 2002
        '  -position ProcM.VisioApp.BaseDir removed
        '----------------------------------------------
        Dim m_intImg As Integer
        Dim resMgrProp As System.Resources.ResourceManager

        '
        'Initialize progress bar
        pbarActivity.Minimum = 0
        ' The connection points tab resets the shared bar to its own range of 13 steps, so
        ' whatever an earlier loader left on the bar does not carry over.
        pbarActivity.Value = 0
        pbarActivity.Maximum = 13

        ' All the images on this tab come from this one resource set: "ConxPoint" for the points
        ' and "VisioDecision" or "VisioActivity" for the shape behind them.
        resMgrProp = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Show the progress bar
        pbarActivity.Visible = True

        'Load all images to images collection
        mImgConx(1).Image = resMgrProp.GetObject("ConxPoint")
        ' Slots 2 to 40 share the very Image object loaded into slot 1 rather than separate
        ' copies. Disposing or changing that one image affects all forty. mImgConx must provide
        ' indices 1 through 40.
        For m_intImg = 2 To 40
            mImgConx(m_intImg).Image = mImgConx(1).Image
        Next

        'Go round the shape and check the density of the
        'connection points on each side
        mlngConnectionPointsTop = g_ActivityObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.sstop)
        '
        'Catch the errors in case we have operations to deal with
        Try
            ' Each of the thirteen steps here matches Maximum 13. An extra step would exceed
            ' Maximum and throw ArgumentOutOfRangeException; the handler pins the bar to Maximum
            ' instead, and loading continues.
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        '
        If mlngConnectionPointsTop > 0 Then
            ' The used count is queried only when this side has points. On a side with none,
            ' mlngUsedConnectionPointsTop keeps whatever value it held before.
            mlngUsedConnectionPointsTop = g_ActivityObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.sstop)
        End If
        '
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        ' Assigning a TrackBar the value it already holds raises no change event, so sldTop_Change
        ' is called directly in that case. The count is compared through GetSliderValue so that
        ' vertical inversion is taken into account.
        If GetSliderValue(sldTop) = mlngConnectionPointsTop Then
            sldTop_Change(sldTop, New System.EventArgs)
        Else
            SetSliderValue(sldTop, mlngConnectionPointsTop)
        End If
        '
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try

        mlngConnectionPointsRight = _
            g_ActivityObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssRight)
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try

        If mlngConnectionPointsRight > 0 Then
            mlngUsedConnectionPointsRight = g_ActivityObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssRight)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        If GetSliderValue(sldRight) = mlngConnectionPointsRight Then
            sldRight_Change(sldRight, New System.EventArgs)
        Else
            SetSliderValue(sldRight, mlngConnectionPointsRight)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try

        mlngConnectionPointsBottom = g_ActivityObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssBottom)

        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        If mlngConnectionPointsBottom > 0 Then
            mlngUsedConnectionPointsBottom = g_ActivityObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssBottom)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        If GetSliderValue(sldBottom) = mlngConnectionPointsBottom Then
            sldBottom_Change(sldBottom, New System.EventArgs)
        Else
            SetSliderValue(sldBottom, mlngConnectionPointsBottom)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try

        mlngConnectionPointsLeft = g_ActivityObj.ConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssLeft)
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try

        If mlngConnectionPointsLeft > 0 Then
            mlngUsedConnectionPointsLeft = g_ActivityObj.UsedConnectionPointCount(ProcessNavigatorConstants.ShapeSides.ssLeft)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        If GetSliderValue(sldLeft) = mlngConnectionPointsLeft Then
            sldLeft_Change(sldLeft, New System.EventArgs)
        Else
            SetSliderValue(sldLeft, mlngConnectionPointsLeft)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        ' The background shape follows mblnIsDecision, so decision activities and plain activities
        ' show different outlines behind the same four sliders.
        If mblnIsDecision Then
            picActivities.BackgroundImage = CType(resMgrProp.GetObject("VisioDecision"), System.Drawing.Image)
        Else
            picActivities.BackgroundImage = CType(resMgrProp.GetObject("VisioActivity"), System.Drawing.Image)
        End If
        Try
            pbarActivity.Value = pbarActivity.Value + 1
        Catch expArgumentOutOfRange As System.ArgumentOutOfRangeException
            'To prevent an error and allow the program to proceed,
            'increase the progress bar (it's out of order)
            pbarActivity.Value = pbarActivity.Maximum
        End Try
        ' Set only after all four sides and the background have loaded, so a failure partway
        ' through leaves the flag False.
        mblnLoadedConxPoints = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        'Finished loading the properties.
        'Close the progress bar
        pbarActivity.Value = pbarActivity.Maximum
        pbarActivity.Visible = False

    End Sub

    Private Sub LoadNavigationTab()
        '------------------------------------------------
        'Called by Form_Load
        'Used to load the Navigation property page
        'Input:  None
        'Return: None
        '------------------------------------------------
        'Changed:   6/21/02
        '       * Added initialization to real "DrillDownBehaviour" property
        '         reading the hidden "FollowHyperlink" property
        '------------------------------------------------
        Dim strFollowHyperlink As String

        '
        'Initialize progress bar
        pbarActivity.Minimum = 0
        pbarActivity.Value = 0
        pbarActivity.Maximum = 4

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Show the progress bar
        pbarActivity.Visible = True

        With mcolProperties
            '
            'Retrieve the value of the hidden FollowHyperlink property
            '(according to OYW05-033, 2009-12-04) and, if it is set,
            'switch the drill down behaviour to a sub page
            strFollowHyperlink = .Item("FollowHyperlink").Value
            ' An empty FollowHyperlink is read as 0, which means False. Any other text goes
            ' through CBool, so it must be "True", "False" or a number; other text throws
            ' InvalidCastException. A True value switches DrillDownBehaviour in mcolProperties to
            ' the sub-page behaviour.
            If CBool(IIf(strFollowHyperlink = String.Empty, 0, strFollowHyperlink)) Then
                .Item("DrillDownBehaviour").Value = CType(ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink, String)
            End If

            'Step the progress bar
            pbarActivity.Value += 1
            ' The hidden property is removed after it has been read, so the conversion happens
            ' once per properties collection. On later loads, Item("FollowHyperlink") no longer
            ' finds it.
            .DeleteProperty("FollowHyperlink")

            'Step the progress bar
            pbarActivity.Value += 1
        End With

        '
        'Make the relative option checked
        chkRelative.CheckState = CheckState.Checked

        'Step the progress bar
        pbarActivity.Value += 1

        With g_ActivityObj
            Select Case .DrillDownBehaviour
                Case ElementBase.enumDrillDownBehaviour.trDrillDownDefault
                    optDefault.Checked = True

                Case ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink

                    'Initialize the controls texts based on the hyperlink
                    'path and address
                    txtAddress.Text = .HyperlinkAddress
                    txtSubaddress.Text = .HyperlinkSubAddress
                    'Is it a new window or not
                    If .Hyperlinks.Count > 0 Then
                        ' The Hyperlinks collection is 1-based. The Count check avoids reading an
                        ' item that does not exist. With no hyperlinks, chkNewWindow keeps its
                        ' current state.
                        chkNewWindow.Checked = .Hyperlinks.Item(1).NewWindow
                    End If
                    '
                    'Only internal hyperlinks are supported here
                    '(no hyperlink folder structure outside of Visio
                    'to set up)
                    optDocument.Checked = True
                    'The 2.0 case is automatically an advanced type
                    optAdvanced.Checked = True

                    'Set the relative option check state based
                    'on whether it is a relative or absolute path
                    If Not txtAddress.Text = "" Then
                        ' chkRelative starts as Checked and changes only when an address is
                        ' present. An empty address therefore always leaves it Checked.
                        If FileSupport.IsRelativePath(txtAddress.Text) Then
                            chkRelative.CheckState = CheckState.Checked
                        Else
                            chkRelative.CheckState = CheckState.Unchecked
                        End If
                    End If

                'External files are supported
                Case ElementBase.enumDrillDownBehaviour.trDrillDownExternal

                    'Initialize the path
                    txtExternal.Text = .HyperlinkAddress

                    'Only external hyperlinks are supported here
                    optExternal.Checked = True
                    'Make sure the user is seeing the right stuff in the advanced options
                    'section (some conditions can take place, i.e. the user clicks on
                    'a folder when choosing a page--then NewWindow and SubAddress
                    'are not supported anyway).
                    optAdvanced.Checked = True

                    '
                    'Set the relative option check state based
                    'on whether it is a relative or absolute path
                    If Not txtExternal.Text = "" Then
                        ' Same rule for external files: an empty path leaves chkRelative at the
                        ' Checked default set before this Select.
                        If FileSupport.IsRelativePath(txtExternal.Text) Then
                            chkRelative.CheckState = CheckState.Checked
                        Else
                            chkRelative.CheckState = CheckState.Unchecked
                        End If
                    End If
                ' Any behaviour value not listed falls back to the default option, so the option
                ' group never ends with nothing checked.
                Case Else
                    'Not a hyperlink possibility? Set the button
                    'to the first option
                    optDefault.Checked = True
            End Select
            'Step the progress bar
            pbarActivity.Value += 1
        End With

        ' Marks this tab as loaded. The FollowHyperlink conversion and deletion above have already
        ' taken place by this point.
        mblnLoadedNavigation = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        pbarActivity.Visible = False

    End Sub

    Private Sub LoadPropertiesTab()
        '--------------------------------------------
        'Called by Form_Load
        'Used to load custom user defined properties on
        'the properties page
        'Input:  None
        'Return: None
        '--------------------------------------------
        'Modified:   May 10, 2002
        'Created:    April 11, 2001
        '  -created
        '--------------------------------------------

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' This reads mcolProperties, so LoadGeneralAndIDEF0Tab must already have run. The shared
        ' progress bar is handed to the loader.
        LoadXMLPropertiesTab(mcolProperties, vgridProperties, pbarActivity, ProcessNavigatorConstants.ShapeType.trActivity)

        '
        'Make sure we do not show either the
        'data description or the title (we don't need it anymore--2010/04/01)
        HideAddUser()
        ' HideAddUser runs after every grid load here, so whichever tab loads last still leaves
        ' those parts hidden.
        mblnLoadedProperties = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub LoadRoleClarityTab()
        '--------------------------------------------------------
        'Called by Form_Load when the properties tab is being
        'selected for the very first time
        'Used to load the Role Clarity tab form
        '--------------------------------------------------------
        'Created:   July 5, 2006
        '--------------------------------------------------------

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The same mcolProperties collection feeds both the role tab and the custom properties
        ' tab, so edits made in one are held in the collection the other reads.
        LoadXMLRoleClarityTab(mcolProperties, pbarActivity, "ActivityProperties")

        HideAddUser()
        mblnLoadRoleClarityProperties = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub LoadNodePropertiesTab()
        '------------------------------------------------
        'Called by Form_Load
        'Used to load the node properties tab
        '------------------------------------------------
        'Modified:   Jun 17, 2002
        'Created:    June 12, 2002
        '------------------------------------------------

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Create a new properties collection
        mcolNodeDeletedProperties = New Microsoft.VisualBasic.Collection

        'Get the diagram object's properties
        mcolNodeProperties = g_ActivityObj.Node.Properties

        ' g_ActivityObj.Node itself must not be Nothing, because its Name is used in the error
        ' message. When binding fails, mblnLoadedNodeProperties stays False and the grid is not
        ' filled. mcolNodeDeletedProperties has still been created, so it is never Nothing after
        ' this method.
        If mcolNodeProperties Is Nothing Then
            'Output an error message.  Node
            'properties have gone missing.
            'Tell the user the bad news
            gEventProgress.ReportEvent("An attempt to bind " & _
                             g_ActivityObj.Node.Name & _
                             "'s properties has failed. Please check that Process Navigator is correctly installed and try again.", _
                             ProcessNavigatorConstants.enumMessageType.trException)
        Else
            'Create a new properties collection
            mcolNodeDeletedProperties = New Microsoft.VisualBasic.Collection

            ' Node properties are loaded with the service symbol shape type, while activity
            ' properties use the activity type. The same progress bar is shared with the other
            ' loaders.
            LoadXMLPropertiesTab(mcolNodeProperties, vgridNodeProperties, pbarActivity, ProcessNavigatorConstants.ShapeType.trNode)

            HideAddUser()
            mblnLoadedNodeProperties = True
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub AddInputToListBoxes()
        '----------------------------------------
        'Called from cmdInAdd_Click,
        'cmdCtrlAdd_Click, cmdIDEFCtrlAdd_Click,
        'cmdMechAdd_Click, and cmdIDEFMechAdd_Click
        'Used to add inputs, IDEF controls, and
        'IDEF mechanisms to the list box of
        'the Inputs section of the IDEF0 tab.
        'Part of IDEF0 relationships support.
        '
        'Input:  Focus is placed on a listbox
        '        within one of the above events
        'Return: None
        '----------------------------------------
        'Modified:   June 11, 2002
        'Created:    August 2, 2001
        '  * Created to add inputs, controls,
        '    and mechanisms to the Inputs list
        '    box (job changed segments 9-2000 and
        '    10-2000)
        '----------------------------------------
        Dim m_intOtherDelivCount As Short
        '
        'Add any deliverables indicated to the
        'IDEF0 Inputs page box
        '
        'Loop through the deliverables list box, <listOtherDeliverables>,
        'of the Inputs section of the IDEF0 tab, and see if there
        'are any selected. If so, add them to the corresponding
        'listbox
        '
        ' Note that the other deliverables should not only be
        ' added to the "Inputs" list box but also to the "Controls" list box
        ' in case they will be marked as such later
        '   13-Nov-2009
        For m_intOtherDelivCount = 0 To Me.listOtherDeliverables.Items.Count - 1
            'If a deliverable is selected, add it to both listboxes
            If Me.listOtherDeliverables.GetSelected(CInt(m_intOtherDelivCount)) Then
                'The Inputs list box must not
                ' contain other Deliverables, controls or
                ' mechanisms
                If Not CheckIfItemExistsInListbox(lstIDEFControls, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                    ' A deliverable goes into lstIDEFInputs only if it is not already a control, a
                    ' mechanism or an input, so it holds one IDEF0 role at a time. Matching is by
                    ' UniqueID, not by object reference, because each list holds its own wrapper
                    ' objects.
                    If Not CheckIfItemExistsInListbox(lstIDEFMechanisms, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                        If Not CheckIfItemExistsInListbox(lstIDEFInputs, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                            Me.lstIDEFInputs.Items.Add(CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem))
                        End If
                    End If
                End If
                'De-select the deliverable (deliverables are added all at once)
                Me.listOtherDeliverables.SetSelected(CInt(m_intOtherDelivCount), False)
                '
                'The Inputs box must not contain other inputs
                If Not CheckIfItemExistsInListbox(listInputs, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                    ' Deselecting does not move the item, so the same index still reads it.
                    ' listInputs takes the deliverable whatever its IDEF0 role and skips it only
                    ' when that UniqueID is already listed. The same DeliverableListItem instance
                    ' is shared with lstIDEFInputs.
                    Me.listInputs.Items.Add(CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem))
                End If
            End If
            '
            If Me.lstIDEFOtherDeliverables.GetSelected(CInt(m_intOtherDelivCount)) Then
                ' The index from listOtherDeliverables is reused for lstIDEFOtherDeliverables.
                ' This relies on the two lists holding the same items in the same order, as the
                ' load step builds them. If lstIDEFOtherDeliverables has fewer items, GetSelected
                ' throws ArgumentOutOfRangeException. A selection in this list adds nothing; it is
                ' only cleared.
                Me.lstIDEFOtherDeliverables.SetSelected(CInt(m_intOtherDelivCount), False)
            End If
        Next
        'The selection has been cleared, so disable the Add buttons
        Me.cmdIDEFIAdd.Enabled = False
        Me.cmdInAdd.Enabled = False

    End Sub

    Private Sub AddOutputToListBoxes()
        '----------------------------------------------
        'Called from: cmdIDEFOAdd_Click, cmdOutAdd_Click
        'Used to add outputs to the Output list
        'box in the Inputs section on the IDEF tab
        '----------------------------------------------
        'Modified:   June 11, 2002
        'Created:   August 2, 2001
        '----------------------------------------------
        Dim m_intOtherDelivCount As Short

        'Loop through the other deliverables looking
        'for any that are selected. If any are,
        'add them to the Outputs listbox
        For m_intOtherDelivCount = 0 To Me.listOtherDeliverables.Items.Count - 1
            'If a deliverable is selected, add it to both listboxes
            If Me.listOtherDeliverables.GetSelected(CInt(m_intOtherDelivCount)) Then
                'The Outputs box must not already contain the output
                If Not CheckIfItemExistsInListbox(listOutputs, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                    ' listOutputs and lstIDEFOutputs are checked separately, so an output already
                    ' in one list is still added to the other. Both lists receive the same
                    ' DeliverableListItem instance.
                    Me.listOutputs.Items.Add(CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem))
                End If
                Me.listOtherDeliverables.SetSelected(CInt(m_intOtherDelivCount), False)
                '
                'The IDEF Outputs list box must not already contain the output
                If Not CheckIfItemExistsInListbox(lstIDEFOutputs, CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem).UniqueID) Then
                    Me.lstIDEFOutputs.Items.Add(CType(Me.listOtherDeliverables.Items.Item(CInt(m_intOtherDelivCount)), DeliverableListItem))
                End If
            End If
            If Me.lstIDEFOtherDeliverables.GetSelected(CInt(m_intOtherDelivCount)) Then
                ' Same shared index as in AddInputToListBoxes: both deliverable lists must have
                ' equal length and order. A selection made only in lstIDEFOtherDeliverables is
                ' cleared without adding an output.
                Me.lstIDEFOtherDeliverables.SetSelected(CInt(m_intOtherDelivCount), False)
            End If
        Next
        'The selection has been cleared, so disable the Add buttons
        Me.cmdOutAdd.Enabled = False
        Me.cmdIDEFOAdd.Enabled = False
    End Sub

    ''' <summary>
    ''' Removes every selected entry of listOutputs, along with its first match by UniqueID in
    ''' lstIDEFOutputs. listOutputs is walked from the last index down so that RemoveAt does not
    ''' shift entries still to be visited. Selections made in lstIDEFOutputs play no part here.
    ''' cmdOutDel is always disabled at the end, but cmdIDEFODel is disabled only when a match was
    ''' removed.
    ''' </summary>
    Private Sub RemoveOutputFromListBoxes()
        '----------------------------------------------------------
        'Date Modified:5.22.2005
        'Modification Purpose:
        '   To remove an output from the list of outputs in PN
        '   after it has been removed from the activity shape
        '   in Visio
        'Called From: Main
        'Date Created:5.22.2005
        'Purpose:
        '   To remove an output from the list of outputs
        ' in PN after it has been removed from the activity
        ' shape in Visio
        'Input:
        '   listOutputs contains an output that has been
        '   removed from the activity shape
        'Operation:
        '   For each item in listOutputs, check if it is
        '   selected. If so, remove it from the listOutputs
        '   and the lstIDEFOutputs and return.
        'Output:
        '   listOutputs will no longer contain the output
        '   that was removed from the activity shape
        '----------------------------------------------------------
        Dim intOutputCount As Integer
        Dim intOutputIDEFCount As Integer
        Dim blnFound As Boolean

        'Loop through the outputs list, listOutputs, and
        'see if any output was removed from the activity shape in Visio.
        'If any were, remove them from the list of outputs and return.
        For intOutputCount = Me.listOutputs.Items.Count() - 1 To 0 Step -1

            'See if the output was selected.
            'If it was remove it from the list of outputs.
            If Me.listOutputs.GetSelected(intOutputCount) Then

                'See if the output was also in the IDEF0
                'list of outputs, lstIDEFOutputs.
                'If it was, remove it from that list as well.
                intOutputIDEFCount = Me.lstIDEFOutputs.Items.Count - 1

                blnFound = False

                ' The scan starts at the last IDEF0 output and stops at the first entry whose Name
                ' sorts before the selected output's Name. It therefore relies on lstIDEFOutputs
                ' being in ascending Name order. In an unsorted list, a matching entry placed
                ' before that point is never reached and stays in the list. At most one match is
                ' removed for each selected output.
                While Not (intOutputIDEFCount < 0 Or blnFound)

                    If CType(Me.lstIDEFOutputs.Items.Item(intOutputIDEFCount),  _
                            DeliverableListItem).UniqueID = CType(Me.listOutputs.Items.Item(intOutputCount),  _
                                DeliverableListItem).UniqueID Then

                        Me.lstIDEFOutputs.Items.RemoveAt(intOutputIDEFCount)
                        Me.cmdIDEFODel.Enabled = False
                        blnFound = True

                    Else

                        If CType(Me.lstIDEFOutputs.Items.Item(intOutputIDEFCount), DeliverableListItem).Name < _
                                CType(Me.listOutputs.Items.Item(intOutputCount), DeliverableListItem).Name Then

                            blnFound = True

                        End If

                    End If

                    intOutputIDEFCount = intOutputIDEFCount - 1

                End While

                'Remove the output from the list of outputs
                Me.listOutputs.Items.RemoveAt(intOutputCount)

            End If

        Next

        Me.cmdOutDel.Enabled = False

    End Sub

End Class
