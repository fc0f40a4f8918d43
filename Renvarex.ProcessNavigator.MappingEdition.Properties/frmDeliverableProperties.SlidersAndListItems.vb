' Manages the connection-point preview on this deliverable form and supplies list-item wrappers
' for its lists. Each side slider drives a fixed block of ten images in mImgConx: 11 to 20 for the
' right, 21 to 30 for the bottom and 31 to 40 for the left. A slider may not drop below the number
' of points already used on its side. The internal and external options swap the preview picture
' and replay all four slider handlers, so every point is repositioned for the new layout. While
' IsInitialising is set, the slider handlers do nothing.
Imports TriPNE = Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The members take the default values 0 to 3, from tabGeneral to tabProperties.
    ''' </summary>
    Private Enum DeliverableTabs
        tabGeneral
        tabConxPoints
        tabNavigation
        tabProperties
    End Enum

    ''' <summary>
    ''' Passed as the last argument to GetLeftPos, GetRightPos and GetBottomPos to choose which
    ''' coordinate they return: the result for trTop goes to Top and the result for trLeft goes to
    ''' Left.
    ''' </summary>
    Private Enum enumPosAttr
        trLeft
        trTop
    End Enum

    ''' <summary>
    ''' Shows the first n left-side images, where n is the slider value, and hides the remaining
    ''' images of the block of ten.
    ''' </summary>
    Private Sub sldLeft_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldLeft.ValueChanged
        If Not IsInitialising Then
            Dim i As Integer
            Dim intImage As Integer

            ' Snaps the slider back to the in-use count and reports an exception-type message. On
            ' this path no image is shown, hidden or moved.
            If GetSliderValue(sldLeft) < mlngUsedConnectionPointsLeft Then
                SetSliderValue(sldLeft, mlngUsedConnectionPointsLeft)
                gEventProgress.ReportEvent("There are " & Trim(mlngUsedConnectionPointsLeft) & " connection points being used on the left side." & vbNewLine & "Remove the connecting shapes before trying to set the connection points on this side.", enumMessageType.trException)
            Else
                'Connection points 31 to 40 belong to the left side
                intImage = 31
                Dim lngSliderValue As Integer = GetSliderValue(sldLeft)

                'Show and position the points up to the slider value, hide the rest
                For i = 1 To 10
                    ' With a slider value of 3, images 31 to 33 are shown and images 34 to 40 are
                    ' hidden.
                    If i > lngSliderValue Then
                        mImgConx.Item(intImage).Visible = False
                    Else
                        mImgConx.Item(intImage).Visible = True
                        ' In the external layout, positions come from GetLeftPos. In the internal
                        ' layout, points sit at the fixed column c_lngDelLeft.
                        If optExternal.Checked Then
                            mImgConx.Item(intImage).Top = GetLeftPos(lngSliderValue, i, enumPosAttr.trTop)
                            mImgConx.Item(intImage).Left = GetLeftPos(lngSliderValue, i, enumPosAttr.trLeft)
                        Else
                            ' Spaces n points evenly inside a 105-unit span that starts at 32, so
                            ' no point lands on either end. With n = 2: 105/3 = 35, so Top is 67
                            ' and then 102. The Double result of / is rounded when it is assigned
                            ' to Top.
                            mImgConx.Item(intImage).Top = 32 + 105 / (lngSliderValue + 1) * i
                            mImgConx.Item(intImage).Left = c_lngDelLeft
                        End If
                    End If
                    intImage = intImage + 1
                Next i
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors sldLeft_Change for images 11 to 20, using GetRightPos and the fixed column
    ''' c_lngDelRight.
    ''' </summary>
    Private Sub sldRight_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldRight.ValueChanged
        If Not IsInitialising Then
            Dim i As Integer
            Dim intImage As Integer

            ' The slider value is held at or above mlngUsedConnectionPointsRight, so images for
            ' points in use are never hidden from here.
            If GetSliderValue(sldRight) < mlngUsedConnectionPointsRight Then
                SetSliderValue(sldRight, mlngUsedConnectionPointsRight)
                gEventProgress.ReportEvent("There are " & Trim(mlngUsedConnectionPointsRight) & " connection points being used on the right side." & vbNewLine & "Remove the connecting shapes before trying to set the connection points on this side.", enumMessageType.trException)
            Else
                'Connection points 11 to 20 belong to the right side
                intImage = 11
                Dim lngSliderValue As Integer = GetSliderValue(sldRight)

                'Show and position the points up to the slider value, hide the rest
                For i = 1 To 10
                    If i > lngSliderValue Then
                        mImgConx.Item(intImage).Visible = False
                    Else
                        mImgConx.Item(intImage).Visible = True
                        If optExternal.Checked Then
                            mImgConx.Item(intImage).Top = GetRightPos(lngSliderValue, i, enumPosAttr.trTop)
                            mImgConx.Item(intImage).Left = GetRightPos(lngSliderValue, i, enumPosAttr.trLeft)
                        Else
                            ' Vertical spacing matches the left side. With n = 4: 105/5 = 21,
                            ' giving Top values of 53, 74, 95 and 116.
                            mImgConx.Item(intImage).Top = 32 + 105 / (lngSliderValue + 1) * i
                            mImgConx.Item(intImage).Left = c_lngDelRight
                        End If
                    End If
                    intImage = intImage + 1
                Next i
            End If

        End If
    End Sub

    ''' <summary>
    ''' Drives images 21 to 30. Unlike the left and right sides, the bottom points spread
    ''' horizontally along one fixed row.
    ''' </summary>
    Private Sub sldBottom_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldBottom.ValueChanged
        If Not IsInitialising Then
            Dim i As Integer
            Dim intImage As Integer
            If GetSliderValue(sldBottom) < mlngUsedConnectionPointsBottom Then
                SetSliderValue(sldBottom, mlngUsedConnectionPointsBottom)
                gEventProgress.ReportEvent("There are " & Trim(mlngUsedConnectionPointsBottom) & " connection points being used on the bottom side." & vbNewLine & "Remove the connecting shapes before trying to set the connection points on this side.", enumMessageType.trException)
            Else
                'Connection points 21 to 30 belong to the bottom side
                intImage = 21
                Dim lngSliderValue As Integer = GetSliderValue(sldBottom)

                'Show and position the points up to the slider value, hide the rest
                For i = 1 To 10
                    If i > lngSliderValue Then
                        mImgConx.Item(intImage).Visible = False
                    Else
                        mImgConx.Item(intImage).Visible = True
                        If optExternal.Checked Then
                            mImgConx.Item(intImage).Top = GetBottomPos(lngSliderValue, i, enumPosAttr.trTop)
                            mImgConx.Item(intImage).Left = GetBottomPos(lngSliderValue, i, enumPosAttr.trLeft)
                        Else
                            ' Internal layout uses the fixed row c_lngDelBottom, and points divide
                            ' a 126-unit width starting at c_lngDelLeft. With n = 1, the single
                            ' point sits 63 units right of c_lngDelLeft.
                            mImgConx.Item(intImage).Top = c_lngDelBottom
                            mImgConx.Item(intImage).Left = c_lngDelLeft + 126 / (lngSliderValue + 1) * i
                        End If
                    End If
                    intImage = intImage + 1
                Next i
            End If
        End If
    End Sub


    ''' <summary>
    ''' Both option buttons route to the same routine, which checks optInternal and optExternal
    ''' itself.
    ''' </summary>
    Private Sub optInternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInternal.CheckedChanged
        InternalExternalCheckChanged()
    End Sub


    Private Sub optExternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExternal.CheckedChanged
        InternalExternalCheckChanged()
    End Sub

    Private Sub InternalExternalCheckChanged()
        ' Does nothing until mblnLoadedConXPoints is set, so option changes made before the points
        ' are loaded do not touch the images.
        If mblnLoadedConXPoints Then
            Dim objResources As System.Resources.ResourceManager
            ' A ResourceManager is created on every call, reading from this assembly under
            ' App.ResourceBaseName.
            objResources = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())
            If optInternal.Checked Then
                picDeliverable.BackgroundImage = CType(objResources.GetObject("VisioInternalDeliverable"), System.Drawing.Image)
            Else
                picDeliverable.BackgroundImage = CType(objResources.GetObject("VisioExternalDeliverable"), System.Drawing.Image)
            End If
            ' Replays all four slider handlers with their current values so each visible point
            ' moves to the layout of the selected option. The IsInitialising guard inside each
            ' handler still applies.
            sldTop_Change(sldTop, New System.EventArgs())
            sldBottom_Change(sldBottom, New System.EventArgs())
            sldLeft_Change(sldLeft, New System.EventArgs())
            sldRight_Change(sldRight, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' The shared helper receives the mouse arguments and decides whether to show
    ''' mnuPropertiesContext.
    ''' </summary>
    Private Sub vgridProperties_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridProperties.MouseDown
        mdlProperties.ShowPropRightMouseMenu(sender, e, mnuPropertiesContext)
    End Sub

    ''' <summary>
    ''' Entering the grid hides the add-user controls.
    ''' </summary>
    Private Sub vgridProperties_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles vgridProperties.Enter
        HideAddUser()
    End Sub


    ''' <summary>
    ''' Each mouse move over the grid sets the prompt area to the properties label and text.
    ''' </summary>
    Private Sub vgridProperties_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles vgridProperties.MouseMove
        SetPrompt(c_mstrPromptLabel_Properties, c_mstrPromptText_Properties)
    End Sub

    'A class used to store details relating to a parent deliverable
    Private Class ParentDeliverableItem


        ''' <summary>
        ''' The deliverable is shown in the list, and the child type string travels with it for
        ''' later use.
        ''' </summary>
        Private mobjParentDeliverable As TriPNE.Deliverable
        Private mstrChildDeliverableType As String

        Friend Sub New(objParentDeliverable As TriPNE.Deliverable, strChildDeliverableType As String)
            Me.mobjParentDeliverable = objParentDeliverable
            Me.mstrChildDeliverableType = strChildDeliverableType
        End Sub
        Public ReadOnly Property ChildDeliverableType() As String
            Get
                Return Me.mstrChildDeliverableType
            End Get
        End Property

        Public ReadOnly Property ParentDeliverable() As TriPNE.Deliverable
            Get
                Return Me.mobjParentDeliverable
            End Get
        End Property

        ''' <summary>
        ''' Lists display the parent deliverable's name. If the item was constructed with Nothing,
        ''' this throws a NullReferenceException.
        ''' </summary>
        Public Overrides Function toString() As String
            toString = mobjParentDeliverable.Name
        End Function
    End Class

    ''' <summary>
    ''' Wraps an Activity so it can be listed through IPNElementListItem. Name, UniqueID and the
    ''' display text are all read from the wrapped activity.
    ''' </summary>
    Private Class ActivityListItem
        Implements IPNElementListItem
        Private mobjActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity

        Public Sub New(objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity)
            mobjActivity = objActivity
        End Sub

        ReadOnly Property Activity() As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
            Get
                Return mobjActivity
            End Get
        End Property

        ''' <summary>
        ''' Overrides Object.ToString and also implements the interface's ToString, so list controls
        ''' and interface callers both get the activity name.
        ''' </summary>
        Public Overrides Function toString() As String Implements IPNElementListItem.ToString
            toString = mobjActivity.Name
        End Function

        Public ReadOnly Property Name As String Implements IPNElementListItem.Name
            Get
                Return mobjActivity.Name
            End Get
        End Property

        Public ReadOnly Property UniqueID As String Implements IPNElementListItem.UniqueID
            Get
                Return mobjActivity.UniqueID
            End Get
        End Property
    End Class

End Class
