' Provides the shared helpers behind the shape property dialogs: it opens modal forms for nodes,
' deliverables, activities, swimlanes, flexilanes and hyperlink circles over the Visio main
' window, and it fills and reads back a DevExpress vertical property grid. LoadXMLPropertiesTab
' builds rows from the data-access property definitions through the mutually recursive AddXMLItem
' and SetupXMLItem. It then overlays the shape's own values with RetrieveShapeSheetProperties and
' AddRowOrSetValue, which puts any name without a defined row under a "UserProperties" category.
' DeleteUserProp records removed names that UpdateProperties later deletes after writing the grid
' back. Module-level globals carry the current shape objects into the forms, the page name chosen
' in frmPageName, and the RACI flag that hides the four RACI rows.
Option Explicit On

Imports Microsoft.Win32
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Renvarex.DataAccess.Entities.Properties
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Entity = Renvarex.DataAccess.Entities.Properties.Entity
Imports [Property] = Renvarex.DataAccess.Entities.Properties.Property
Imports ProcessMetrics = Renvarex.DataAccess.ProcessMetrics
Imports DataAccessProperties = Renvarex.DataAccess.Properties

Module mdlProperties

    Private Declare Function GetForegroundWindow Lib "user32.dll" Alias "GetForegroundWindow" () As IntPtr

    ' ========================================================================================================='
    ' Project specific declarations
    ' ========================================================================================================='

    Friend gProcessObjects As ProcessModel              '  Instance of the ProcessObjetcs
    ''' <summary>
    ''' Current shape objects handed to the dialogs; SwimlaneProperties reads g_SwimlaneObj and
    ''' FlexilaneProperties reads g_FlexilaneObj, so callers set the matching field before opening
    ''' the dialog.
    ''' </summary>
    Public g_NodeObj As Node
    Public g_DeliverableObj As Deliverable
    Public g_SwimlaneObj As Swimlane
    Public g_FlexilaneObj As Flexilane
    Public g_ActivityObj As Activity
    Public g_HyperlinkCircleObj As HyperlinkCircle

    '  Instantiate object to dock the ProgressBar control
    Friend gEventProgress As New HelperEventProgress
    ''' <summary>
    ''' GetPageName returns this value when frmPageName closes with OK, so it must hold the chosen
    ''' name by the time that dialog returns.
    ''' </summary>
    Public gstrPagePageNameSelected As String

    ''' <summary>
    ''' Evaluated once, when the module is first used: the main window handle of the first process
    ''' named Visio, used as the owner of every dialog opened here.
    ''' </summary>
    Private visWin As IntPtr = System.Diagnostics.Process.GetProcessesByName("Visio")(0).MainWindowHandle


    '  Variables to correct usability issue when clicking RACI0 setting

    Public mblnRACI0Checked As Boolean
    Public mblnRACIExists As Boolean
    Public mblnRolesFifthvalue As Boolean

    ''' <summary>
    ''' Adapts a raw window handle to IWin32Window so ShowDialog can take the Visio window, which is
    ''' not a .NET form, as owner and keep the dialog modal over it.
    ''' </summary>
    Public Class WindowWrapper
        Implements IWin32Window
        Private _hwnd As IntPtr

        Public Sub New(ByVal handle As IntPtr)
            _hwnd = handle
        End Sub

        Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
            Get
                Return _hwnd
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shows the node dialog modally over Visio, then disposes it; the other dialog openers in this
    ''' module follow the same pattern.
    ''' </summary>
    Public Sub NodeProperties()
        Dim frmProperties As New frmNodeProperties  '  Running the form from within the class

        Try
            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            ' If the owned ShowDialog call throws, the form is shown again without an owner, so
            ' the user still gets the dialog.
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing

    End Sub

    Public Sub DeliverableProperties()
        Dim frmProperties As New frmDeliverableProperties

        Try
            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing
    End Sub

    ''' <summary>
    ''' Returns the input unchanged unless it is numeric text equal to VisioSupport.NoFormulaResult,
    ''' in which case it returns an empty string so that value is never shown in the grid;
    ''' non-numeric text skips the comparison entirely.
    ''' </summary>
    Public Function GetAmendedStringValue(ByRef strString As String) As String
        Dim strNewValue As String

        strNewValue = strString
        If IsNumeric(strString) Then
            If strString = VisioSupport.NoFormulaResult Then strNewValue = ""
        End If

        Return strNewValue
    End Function

    Public Sub ActivityProperties()
        Dim frmProperties As New frmActivityProperties

        Try
            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing
    End Sub

    ''' <summary>
    ''' Selects all of the box's text, e.g. for "abc" the selection starts at 0 and has a length of
    ''' 3.
    ''' </summary>
    Public Sub SelectText(ByRef ctl As TextBox)
        ctl.SelectionStart = 0
        ctl.SelectionLength = Len(ctl.Text)

    End Sub

    ''' <summary>
    ''' Appends one row per entity: a Group becomes a CategoryRow and a Property becomes an
    ''' EditorRow whose editor type follows its EditType, with unknown types getting a plain text
    ''' editor. SetupXMLItem then fills the row and recurses into group children, so nested groups
    ''' become nested category rows. An entity that is neither type leaves vgridRow as Nothing, adds
    ''' no row, and SetupXMLItem touches nothing.
    ''' </summary>
    Public Sub AddXMLItem(ByVal entity As Entity, ByRef vgridRows As VGridRows)

        Dim vgridRow As BaseRow = Nothing
        Dim index As Integer

        If TypeOf entity Is Group Then
            index = vgridRows.Add(New CategoryRow())
            vgridRow = vgridRows(index)
        ElseIf TypeOf entity Is [Property] Then
            Dim property_ = CType(entity, [Property])
            Dim rowEdit As RepositoryItem

            Select Case property_.Type
                Case EditType.PickEdit
                    rowEdit = New RepositoryItemComboBox()
                Case EditType.CheckEdit
                    ' A null value is drawn as unchecked rather than indeterminate.
                    rowEdit = New RepositoryItemCheckEdit() With {.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked}
                Case EditType.DateEdit
                    rowEdit = New RepositoryItemDateEdit()
                Case EditType.SpinEdit
                    ' Restricts the spin editor to whole numbers.
                    rowEdit = New RepositoryItemSpinEdit() With {.IsFloatValue = False}
                Case EditType.TimeEdit
                    rowEdit = New RepositoryItemTimeEdit()
                Case EditType.HyperlinkEdit
                    rowEdit = New RepositoryItemHyperLinkEdit() With {.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard}
                Case EditType.ColourEdit
                    rowEdit = New RepositoryItemColorEdit()
                Case Else
                    rowEdit = New RepositoryItemTextEdit()
            End Select

            ' The editor is registered with the grid's repository before being assigned to the new
            ' row.
            vgridRows.Grid.RepositoryItems.Add(rowEdit)
            index = vgridRows.Add(New EditorRow())
            vgridRow = vgridRows(index)
            vgridRow.Properties.RowEdit = rowEdit
        End If

        SetupXMLItem(entity, vgridRow)
    End Sub

    ''' <summary>
    ''' For a group, sets the caption and name, then adds each child under this row's ChildRows
    ''' through AddXMLItem. For a property, sets the caption, an upper-case name and a data-type
    ''' Tag, then applies the regex mask or the pick-list values and, if it is non-empty, the
    ''' default value.
    ''' </summary>
    Private Sub SetupXMLItem(ByRef entity As Entity, ByRef vgridRow As BaseRow)

        With vgridRow
            If TypeOf entity Is Group Then
                .Properties.Caption = entity.Caption
                .Name = entity.Name

                For Each childEntity In CType(entity, Group).Children

                    Dim mvgridRow As BaseRow = vgridRow
                    Dim mentity As Entity = childEntity

                    AddXMLItem(mentity, mvgridRow.ChildRows)

                Next

            ElseIf TypeOf entity Is [Property] Then
                Dim property_ = CType(entity, [Property])

                .Properties.Caption = property_.Caption
                ' Upper-cased because AddRowOrSetValue looks rows up by UCase(name); a definition
                ' named "Owner" becomes row "OWNER", which a shape property "owner" then matches
                ' instead of creating a user row.
                .Name = property_.Name.ToUpper
                ' The Visio data type is kept on the row as an integer.
                .Tag = Convert.ToInt32(property_.VisioDataType)

                If property_.Type = EditType.TextEdit Then
                    If Not String.IsNullOrEmpty(property_.Mask) Then
                        ' Safe to cast because a TextEdit property always received a
                        ' RepositoryItemTextEdit in AddXMLItem; the mask is applied only when a
                        ' mask text is given.
                        Dim textEdit = CType(.Properties.RowEdit, RepositoryItemTextEdit)
                        With textEdit.Mask
                            .MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
                            .ShowPlaceHolders = True
                            .EditMask = property_.Mask
                        End With
                    End If
                ElseIf property_.Type = EditType.PickEdit Then
                    CType(vgridRow.Properties.RowEdit, RepositoryItemComboBox).Items.AddRange(property_.Values)
                End If

                ' An empty definition value leaves the row without a default.
                If Not String.IsNullOrEmpty(property_.Value) Then .Properties.Value = property_.Value

            End If
        End With

    End Sub

    ''' <summary>
    ''' Finds the row by upper-case name. If it is missing and the property is visible, adds a
    ''' text-editor row under the "UserProperties" category, creating that category at the end if
    ''' needed; an invisible property with no row is dropped. Then sets the value, unless it is
    ''' empty, converting it to the row's editor type, and optionally focuses the row.
    ''' </summary>
    Public Sub AddRowOrSetValue(ByRef strPropName As String, ByRef strPropValue As String, ByRef blnFocused As Boolean, ByRef vgridProperties As VGridControl, Optional ByVal strPropDescription As String = "", Optional ByVal blnVisible As Boolean = True)
        Dim blnAddUserPropGroup As Boolean
        Dim intRowIndex As Integer
        Dim vgridRow As BaseRow

        vgridRow = vgridProperties.Rows.Item(UCase(strPropName))
        If vgridRow Is Nothing Then
            If blnVisible Then
                vgridRow = vgridProperties.Rows.Item("UserProperties")

                If vgridRow Is Nothing Then
                    ' The category is reused only when it is the top-level ancestor of the last
                    ' visible row; in every other case, including an empty grid, a new category is
                    ' appended.
                    If vgridProperties.Rows.Count = 0 Then
                        blnAddUserPropGroup = True
                    Else
                        vgridRow = vgridProperties.Rows.LastVisible
                        Do While vgridRow.ParentRow IsNot Nothing
                            vgridRow = vgridRow.ParentRow
                        Loop
                        If vgridRow.Name <> "UserProperties" Then blnAddUserPropGroup = True
                    End If

                    If blnAddUserPropGroup = True Then
                        intRowIndex = vgridProperties.Rows.Add(New CategoryRow())
                        vgridRow = vgridProperties.Rows(intRowIndex)

                        With vgridRow
                            .Name = "UserProperties"
                            .Properties.Caption = "User Properties"
                        End With
                    End If
                End If

                Dim rowEdit As RepositoryItem = New RepositoryItemTextEdit()
                vgridRow.Grid.RepositoryItems.Add(rowEdit)

                intRowIndex = vgridRow.ChildRows.Add(New EditorRow())
                vgridRow = vgridRow.ChildRows(intRowIndex)
                vgridRow.Properties.RowEdit = rowEdit

                With vgridRow
                    .Name = UCase(strPropName)
                    ' The caption falls back to the name as given, keeping its original case,
                    ' while the row name is upper-cased.
                    If strPropDescription = vbNullString Then
                        .Properties.Caption = strPropName
                    Else
                        .Properties.Caption = strPropDescription
                    End If
                End With
            End If
        End If

        If vgridRow IsNot Nothing Then
            With vgridRow
                ' An empty value never overwrites what the row already holds, so AddUserProperty
                ' can re-target an existing row without clearing it.
                If strPropValue <> "" Then
                    If vgridRow.Properties.RowEdit.GetType Is GetType(RepositoryItemColorEdit) Then
                        ' Colour values arrive as OLE colour integers, e.g. "255" becomes red.
                        .Properties.Value = ColorTranslator.FromOle(CInt(strPropValue))
                    ElseIf vgridRow.Properties.RowEdit.GetType Is GetType(RepositoryItemCheckEdit) Then
                        .Properties.Value = CBool(strPropValue)
                    Else
                        ' Whole numbers stored with a decimal part lose it, e.g. "3.00" gives 3 =
                        ' Round(3) and becomes "3", while "2.5" stays as it is.
                        If strPropValue.Contains(".") And IsNumeric(strPropValue) Then
                            Dim dblValue As Double = CDbl(strPropValue)
                            Dim dblRounded As Double = Math.Round(dblValue)

                            If dblValue = dblRounded Then strPropValue = strPropValue.Split(".".ToCharArray)(0)
                        End If
                        .Properties.Value = strPropValue
                    End If
                End If
                If blnFocused Then vgridProperties.FocusedRow = vgridRow
            End With
        End If
    End Sub

    ''' <summary>
    ''' Walks the shape's properties in order, advancing the progress bar one step each. Values and
    ''' descriptions pass through GetAmendedStringValue first. Some names get no row, yes/no-style
    ''' codes are turned into words, and all other names go through AddRowOrSetValue. When
    ''' mblnRACI0Checked is set, the four RACI names are passed as invisible, so no user row is made
    ''' for them.
    ''' </summary>
    Public Sub RetrieveShapeSheetProperties(ByRef objProperties As ProcessObjects.Properties, ByRef vgridProperties As VGridControl, ByRef pbarProgress As ProgressBar)
        Dim objProperty As ProcessObjects.Property
        Dim strPropName As String
        Dim strPropValue As String
        Dim strPropDescription As String
        Dim blnPropVisible As Boolean


        pbarProgress.Minimum = 0
        pbarProgress.Value = 0
        pbarProgress.Maximum = objProperties.Count
        pbarProgress.Visible = True

        For Each objProperty In objProperties
            With objProperty
                strPropName = .Name
                strPropValue = .Value
                strPropDescription = .Description
                blnPropVisible = .Visible
            End With
            strPropValue = GetAmendedStringValue(strPropValue)
            strPropDescription = GetAmendedStringValue(strPropDescription)

            Select Case LCase(strPropName)
                Case "shapeversion", "shapetype", "parent", "viewformat", "orphan", "internal", "format", "deliverabletype", _
                     "shadow", "decision", "description", "id", "level", "drilldownbehavior",
                     "showlevelandid"
                    '  In some instances, it has been decided NOT to add a row for these items

                Case "hsinvolveschildren", "hsinvolvesanimals", "hsinvolvespublic", "hsinvolveshazenv", "hsinvolvesotherrisk", _
                     "hsdiscuss", "conmoneydepartments", "conmoneysuppliers", "conmoneystaff", "conmoneyanyoneelse", "concheckingprocess", _
                     "conauthorisingprocess", "indinvolvesmanual", "indinvolvesconversion", "indinvolveshandovers", "indistrm", _
                     "oppdiscuss"

                    ' Appending vbNullString turns a Nothing value into "" before trimming; codes
                    ' other than 1 to 3, e.g. "Yes", pass unchanged.
                    Select Case Trim(strPropValue & vbNullString)
                        Case "1" : strPropValue = "Yes"
                        Case "2" : strPropValue = "No"
                        Case "3" : strPropValue = "Don't Know"
                    End Select

                    AddRowOrSetValue(strPropName, strPropValue, False, vgridProperties, strPropDescription, blnPropVisible)

                Case Else
                    '  This is a user-defined property added to a shape.
                    '  See if the shape exists in the property grid.  If 
                    '  not, add it

                    If mblnRACI0Checked Then
                        If UCase(strPropName) = "RESPONSIBILITY" Or UCase(strPropName) = "ACCOUNTABILITY" _
                            Or UCase(strPropName) = "CONSULTED" Or UCase(strPropName) = "INFORMED" Then

                            AddRowOrSetValue(strPropName, strPropValue, False, vgridProperties, strPropDescription, False)
                        Else
                            AddRowOrSetValue(strPropName, strPropValue, False, vgridProperties, strPropDescription, blnPropVisible)

                        End If
                    Else
                        AddRowOrSetValue(strPropName, strPropValue, False, vgridProperties, strPropDescription, blnPropVisible)

                    End If
            End Select
            pbarProgress.Value = pbarProgress.Value + 1
        Next
        ' Leaves the bar full before hiding it.
        pbarProgress.Value = pbarProgress.Maximum
        pbarProgress.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the page-name picker preset with the current name, returning gstrPagePageNameSelected
    ''' on OK and the current name on any other result. DialogResult is read before Dispose.
    ''' </summary>
    Public Function GetPageName(ByVal colPageNames As Collection, ByVal strCurrentPageName As String) As String
        Dim objPageName As New frmPageName
        Dim dlgResult As DialogResult

        With objPageName
            .PageNames = colPageNames
            .SelectedPageName = strCurrentPageName
            .ShowDialog()
            dlgResult = .DialogResult
            .Dispose()

        End With
        objPageName = Nothing

        If dlgResult = DialogResult.OK Then
            GetPageName = gstrPagePageNameSelected
        Else
            GetPageName = strCurrentPageName
        End If
    End Function

    ''' <summary>
    ''' Builds the grid for one shape. It loads the property definitions, merges in process metrics
    ''' when the current-user registry flag is on (it defaults to off), and picks the definition
    ''' list for the shape type. It adds rows for that list, then overlays the shape's values,
    ''' applies the expand/collapse registry setting (default expanded), and focuses the first
    ''' visible row.
    ''' </summary>
    Public Sub LoadXMLPropertiesTab(ByRef objProperties As ProcessObjects.Properties, ByRef vgridProperties As VGridControl, ByRef pbarProgress As ProgressBar, ByVal shapeType As ProcessNavigatorConstants.ShapeType)
        Dim craciProperties As String() = {"RESPONSIBILITY", "ACCOUNTABILITY", "CONSULTED", "INFORMED"}
        Dim xmlProperties As DataAccessProperties = New DataAccessProperties()
        Dim entityList As Entities = Nothing

        If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then
            Dim metrics = New ProcessMetrics
            metrics.CombineInto(xmlProperties)
        End If

        Select Case shapeType
            Case ProcessNavigatorConstants.ShapeType.trActivity : entityList = xmlProperties.ActivityProperties
                If mblnRACI0Checked Then

                    ' Matches the RACI names without regard to case, keeps at most four matches,
                    ' and materialises them with ToArray so the removals below do not change the
                    ' list while it is being searched.
                    Dim propertiesToDelete As [Property]() =
                            entityList.FindProperties(Function(p) craciProperties.Contains(p.Name,
                                                StringComparer.OrdinalIgnoreCase)).Take(craciProperties.Length).ToArray()

                    For i As Integer = propertiesToDelete.Length - 1 To 0 Step -1
                        Call DataAccessProperties.RemoveEntity(propertiesToDelete(i), entityList)
                    Next
                End If
            Case ProcessNavigatorConstants.ShapeType.trDeliverable : entityList = xmlProperties.DeliverableProperties
            Case ProcessNavigatorConstants.ShapeType.trNode : entityList = xmlProperties.NodeProperties
        End Select

        For Each mEntity In entityList

            Dim gridRows As VGridRows = vgridProperties.Rows
            Dim entity_ = mEntity
            AddXMLItem(entity_, gridRows)

        Next

        ' Must follow the definition rows so that shape values fill the defined rows and only
        ' unknown names fall into User Properties.
        RetrieveShapeSheetProperties(objProperties, vgridProperties, pbarProgress)

        With vgridProperties
            If CBool(RegistryInterface.ReadValue(Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Expand Property Groups", True)) Then
                Dim expandRow As New ExpandCollapseRow(True)
                .RowsIterator.DoOperation(expandRow)
            Else
                Dim expandRow As New ExpandCollapseRow(False)
                .RowsIterator.DoOperation(expandRow)
            End If

            If .Rows.FirstVisible IsNot Nothing Then .FocusedRow = .Rows.FirstVisible

        End With

    End Sub

    ''' <summary>
    ''' Scans the list in order, casting each item to IPNElementListItem and comparing UniqueID, and
    ''' stops at the first match; an empty list returns False at once because the count check passes
    ''' immediately.
    ''' </summary>
    Public Function CheckIfItemExistsInListbox(ByVal listScope As ListBox, ByVal strGUID As String) As Boolean
        Dim intLoop As Short
        Dim blnExists As Boolean

        blnExists = False
        intLoop = 0
        Do Until intLoop = listScope.Items.Count Or blnExists = True
            If CType(listScope.Items(intLoop), IPNElementListItem).UniqueID = strGUID Then blnExists = True
            intLoop = intLoop + 1
        Loop

        CheckIfItemExistsInListbox = blnExists
    End Function

    ''' <summary>
    ''' Scans the 1-based Collection, reading UniqueID on each item late-bound, and stops at the
    ''' first match; an empty collection returns False without reading any item.
    ''' </summary>
    Public Function CheckIfItemExistsInCollection(ByRef colScope As Collection, ByRef GUID As String) As Boolean
        Dim intLoop As Short
        Dim blnExists As Boolean

        If colScope.Count = 0 Then
            blnExists = False
        Else
            blnExists = False
            intLoop = 1
            Do
                If colScope.Item(intLoop).UniqueID = GUID Then blnExists = True
                intLoop = intLoop + 1
            Loop Until intLoop = colScope.Count + 1 Or blnExists = True
        End If

        CheckIfItemExistsInCollection = blnExists
    End Function

    ''' <summary>
    ''' Caps the form's swimlane count by the layout's horizontal or vertical maximum; any other
    ''' layout leaves MaxSwimlanes unset. Requires g_SwimlaneObj to be set.
    ''' </summary>
    Public Sub SwimlaneProperties()
        Dim frmProperties As New frmSwimlane  '  Running the form from within the class

        With g_SwimlaneObj
            Select Case .Layout
                Case Swimlane.trSwimlaneLayout.trHorizontal : frmProperties.MaxSwimlanes = .MaximumHorizontalSwimlanes
                Case Swimlane.trSwimlaneLayout.trVertical : frmProperties.MaxSwimlanes = .MaximumVerticalSwimlanes
            End Select
        End With
        frmProperties.Swimlane = g_SwimlaneObj
        Try
            '  If using an older version of Microsoft .NET FrameWork 1.0.3705, then pass the
            '  handle of the visio application.  If using ME.NET FrameWork 1.1.4322.573,
            '  the method Me.ShowDialog(Me) can be used to anchor child to parent application

            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing
    End Sub

    ''' <summary>
    ''' Passes g_FlexilaneObj to the form, so it must be set before the call.
    ''' </summary>
    Public Sub FlexilaneProperties()
        Dim frmProperties As New frmFlexilane  '  Running the form from within the class

        frmProperties.Flexilane = g_FlexilaneObj
        Try
            '  If using an older version of Microsoft .NET FrameWork 1.0.3705, then pass the
            '  handle of the visio application.  If using ME.NET FrameWork 1.1.4322.573,
            '  the method Me.ShowDialog(Me) can be used to anchor child to parent application

            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing
    End Sub

    ''' <summary>
    ''' Same owned-or-fallback modal pattern, with no object passed to the form.
    ''' </summary>
    Public Sub HyperlinkCircleProperties()
        Dim frmProperties As New frmHyperlinkCircleProperties  '  Running the form from within the class

        Try
            '  If using an older version of Microsoft .NET FrameWork 1.0.3705, then pass the
            '  handle of the visio application.  If using ME.NET FrameWork 1.1.4322.573,
            '  the method Me.ShowDialog(Me) can be used to anchor child to parent application

            frmProperties.ShowDialog(New WindowWrapper(visWin))
        Catch excError As Exception
            frmProperties.ShowDialog()
        End Try

        frmProperties.Dispose()
        frmProperties = Nothing
    End Sub

    ''' <summary>
    ''' A blank or whitespace-only name reports an error, refocuses the box and returns False;
    ''' comparing to Nothing counts "" as equal. Otherwise it adds the row with an empty value and
    ''' the typed text as caption; an existing name simply gets focused with its value kept. It
    ''' returns True.
    ''' </summary>
    Public Function AddUserProperty(ByRef vgridProperties As VGridControl, ByRef txtUserPropName As TextBox) As Boolean
        Dim strPropValue As String

        If Trim(txtUserPropName.Text) = Nothing Then
            gEventProgress.ReportEvent("Please enter a name.", ProcessNavigatorConstants.enumMessageType.trException)
            txtUserPropName.Focus()
            AddUserProperty = False
        Else
            With txtUserPropName
                strPropValue = ""
                AddRowOrSetValue(.Text, strPropValue, True, vgridProperties, txtUserPropName.Text)
            End With
            vgridProperties.Focus()

            AddUserProperty = True
        End If
    End Function

    ''' <summary>
    ''' Writes the grid back into the shape's properties, then deletes each name recorded by
    ''' DeleteUserProp, but only if no row of that name exists now, e.g. one re-added after
    ''' deletion. The progress bar goes up once per deleted name.
    ''' </summary>
    Public Sub UpdateProperties(ByRef colProperties As ProcessObjects.Properties, ByRef colDeletedProperties As Collection, ByRef vgridProperties As VGridControl, ByRef pbarProgressBar As ProgressBar)
        Dim intLoop As Integer
        Dim strPropName As String

        ' Commits the cell being edited so the iterator sees its latest value.
        vgridProperties.PostEditor()

        vgridProperties.RowsIterator.DoOperation(New UpdateProperty(colProperties, pbarProgressBar))


        For intLoop = 1 To colDeletedProperties.Count
            strPropName = colDeletedProperties.Item(intLoop)

            If vgridProperties.Rows.Item(strPropName) Is Nothing Then colProperties.DeleteProperty(strPropName)
            pbarProgressBar.Value = pbarProgressBar.Value + 1
        Next

    End Sub

    ''' <summary>
    ''' Records the focused row's name for UpdateProperties and removes the row from its parent
    ''' category, removing the category too once it is empty. The focused row must be a child of a
    ''' CategoryRow, which ShowPropRightMouseMenu's enabling rule ensures for the remove command.
    ''' </summary>
    Friend Sub DeleteUserProp(ByVal vgridControl As VGridControl, ByVal colDeletedProperties As Collection)
        Dim indexedRow As BaseRow
        Dim parentRow As CategoryRow
        Dim gridRows As VGridRows

        indexedRow = vgridControl.FocusedRow
        colDeletedProperties.Add(indexedRow.Name)
        parentRow = CType(indexedRow.ParentRow, CategoryRow)

        gridRows = parentRow.ChildRows

        gridRows.Remove(indexedRow)

        'check if there are other existing rows under a group
        If gridRows.Count = 0 Then
            gridRows = vgridControl.Rows
            gridRows.Remove(parentRow)
        End If
    End Sub

    ''' <summary>
    ''' Handles a right-click: disables the remove item (menu index 1), focuses the row under the
    ''' cursor and climbs to its top-level ancestor. It enables removal only when that ancestor is
    ''' "UserProperties" and at least one step was climbed, so clicking the category itself keeps
    ''' removal off. The menu shows at the click point even over empty space.
    ''' </summary>
    Friend Sub ShowPropRightMouseMenu(ByVal sender As VGridControl, ByVal e As MouseEventArgs, mnuPropertiesContext As ContextMenu)
        Dim indexedRow As BaseRow
        Dim mnuRemoveUserProp As MenuItem
        Dim hiUserPropHitTest As VGridHitInfo
        Dim blnIsUserPropGroupSelected As Boolean
        Dim p As Point

        mnuRemoveUserProp = mnuPropertiesContext.MenuItems(1)

        p = New Point(e.X, e.Y)

        If e.Button = MouseButtons.Right Then
            mnuRemoveUserProp.Enabled = False

            hiUserPropHitTest = sender.CalcHitInfo(p)
            indexedRow = hiUserPropHitTest.Row

            If Not indexedRow Is Nothing Then
                sender.FocusedRow = indexedRow
                Do While Not indexedRow.ParentRow Is Nothing
                    indexedRow = indexedRow.ParentRow
                    blnIsUserPropGroupSelected = True
                Loop
            End If

            If blnIsUserPropGroupSelected Then
                If indexedRow.Name = "UserProperties" Then mnuRemoveUserProp.Enabled = True
            End If
            mnuPropertiesContext.Show(sender, p)
        End If

    End Sub

End Module
