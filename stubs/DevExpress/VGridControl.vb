' Stand-in for DevExpress.XtraVerticalGrid (DevExpress WinForms vertical grid): VGridControl as a small Windows Forms
' control. Each row is a line of caption and value; category rows group rows and expand or collapse; a click on a
' value opens the row's repository editor in place, and PostEditor (or leaving the editor) writes the value back.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows

Namespace DevExpress.Utils

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
    End Class

    ''' <summary>Colours and font of one element of a grid, used where its Options say so.</summary>
    Public Class AppearanceObject
        ''' <summary>
        ''' Assigning BackColor, ForeColor or Font here leaves the matching Options flag false, so
        ''' the value is ignored until that flag is set by hand; DevExpress sets the flag itself
        ''' when the property is assigned.
        ''' </summary>
        Public Property BackColor As Color = Color.Empty
        ''' <summary>
        ''' BackColor2 is never read in this stub, so no gradient is ever painted, whereas
        ''' DevExpress can fill an element with a gradient from BackColor to BackColor2.
        ''' </summary>
        Public Property BackColor2 As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Font As Font
        Public ReadOnly Property Options As New AppearanceOptions

        Friend Function GetBackColor(ByVal DefaultColor As Color) As Color
            Return If(Options.UseBackColor, BackColor, DefaultColor)
        End Function

        Friend Function GetForeColor(ByVal DefaultColor As Color) As Color
            Return If(Options.UseForeColor AndAlso Not ForeColor.IsEmpty, ForeColor, DefaultColor)
        End Function

        Friend Function GetFont(ByVal DefaultFont As Font) As Font
            Return If(Options.UseFont AndAlso Font IsNot Nothing, Font, DefaultFont)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid

    Public Enum LayoutViewStyle
        BandsView = 0
        SingleRecordView = 1
        MultiRecordView = 2
    End Enum

    ''' <summary>
    ''' Only Category (back colour and font) and RecordValue (fore colour) are read when painting;
    ''' the other appearances are kept but change nothing on screen, unlike DevExpress, where each
    ''' one styles its own element.
    ''' </summary>
    Public Class VGridAppearanceCollection
        Public ReadOnly Property Category As New AppearanceObject
        Public ReadOnly Property CategoryExpandButton As New AppearanceObject
        Public ReadOnly Property Empty As New AppearanceObject
        Public ReadOnly Property FocusedRecord As New AppearanceObject
        Public ReadOnly Property RecordValue As New AppearanceObject
        Public ReadOnly Property RowHeaderPanel As New AppearanceObject
    End Class

    ''' <summary>Whether the user may drag the widths of the caption and value columns (this grid keeps them fixed).</summary>
    Public Class VGridOptionsBehavior
        Public Property ResizeRowHeaders As Boolean = True
        Public Property ResizeRowValues As Boolean = True
    End Class

    Public Class VGridHitInfo
        Public ReadOnly Property Row As BaseRow

        Friend Sub New(ByVal Row As BaseRow)
            Me.Row = Row
        End Sub
    End Class

    ''' <summary>Runs a row operation on every row of a grid, parents before their children.</summary>
    Public Class VGridRowsIterator

        Private ReadOnly m_objGrid As VGridControlBase

        Friend Sub New(ByVal Grid As VGridControlBase)
            m_objGrid = Grid
        End Sub

        ''' <summary>
        ''' The operation can neither skip the child rows of a row nor stop the walk early, as a
        ''' DevExpress RowOperation can through NeedsVisitChildren and CanContinueIteration.
        ''' </summary>
        Public Sub DoOperation(ByVal operation As RowOperation)
            For Each l_objRow As BaseRow In m_objGrid.Rows.AllRows()
                operation.Execute(l_objRow)
            Next
        End Sub

    End Class

    Public Class VGridControlBase
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_objRows As VGridRows
        Private ReadOnly m_objScrollBar As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}
        Private m_objFocusedRow As BaseRow
        Private m_objEditor As Control
        Private m_objEditorRow As BaseRow

        Public Sub New()
            m_objRows = New VGridRows(Me, Nothing)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.SupportsTransparentBackColor, True)
            BackColor = SystemColors.Window
            Controls.Add(m_objScrollBar)
            AddHandler m_objScrollBar.ValueChanged, Sub(sender, e)
                                                         PostEditor()
                                                         Invalidate()
                                                     End Sub
        End Sub

        Public ReadOnly Property Rows As VGridRows
            Get
                Return m_objRows
            End Get
        End Property

        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection

        Public ReadOnly Property Appearance As New VGridAppearanceCollection

        Public ReadOnly Property OptionsBehavior As New VGridOptionsBehavior

        ''' <summary>
        ''' LayoutStyle is stored but never read here; rows are always painted as one caption column
        ''' beside one value column, whereas DevExpress arranges rows and records by this style.
        ''' </summary>
        Public Property LayoutStyle As LayoutViewStyle = LayoutViewStyle.BandsView

        Public ReadOnly Property RowsIterator As VGridRowsIterator
            Get
                Return New VGridRowsIterator(Me)
            End Get
        End Property

        Public Property FocusedRow As BaseRow
            Get
                Return m_objFocusedRow
            End Get
            Set(ByVal Value As BaseRow)
                If Value Is m_objFocusedRow Then Return
                PostEditor()
                m_objFocusedRow = Value
                ScrollToRow(Value)
                Invalidate()
            End Set
        End Property

        ''' <summary>Writes the value of the open editor to its row and closes the editor.</summary>
        Public Function PostEditor() As Boolean
            If m_objEditor Is Nothing Then Return True
            Dim l_objEditor As Control = m_objEditor
            Dim l_objRow As BaseRow = m_objEditorRow
            m_objEditor = Nothing
            m_objEditorRow = Nothing
            Dim l_objValue As Object = l_objRow.Properties.RowEdit.GetEditorValue(l_objEditor)
            Dim l_blnAccepted As Boolean = l_objRow.Properties.RowEdit.AcceptsValue(l_objValue)
            If l_blnAccepted Then l_objRow.Properties.Value = l_objValue
            Controls.Remove(l_objEditor)
            l_objEditor.Dispose()
            Invalidate()
            Return l_blnAccepted
        End Function

        Public Function CalcHitInfo(ByVal pt As Point) As VGridHitInfo
            Dim l_intIndex As Integer = (pt.Y \ RowHeight) + FirstShownIndex
            Dim l_colShown As List(Of BaseRow) = ShownRows()
            If pt.Y < 0 OrElse l_intIndex < 0 OrElse l_intIndex >= l_colShown.Count Then Return New VGridHitInfo(Nothing)
            Return New VGridHitInfo(l_colShown(l_intIndex))
        End Function

        ''' <summary>
        ''' BeginInit and EndInit do nothing here, so each row added or changed during
        ''' initialization recomputes the scroll bar and repaints at once; DevExpress holds such
        ''' updates until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Called when rows are added, removed or changed.</summary>
        Friend Sub RowsChanged()
            If m_objEditorRow IsNot Nothing AndAlso m_objEditorRow.Grid IsNot Me Then
                Controls.Remove(m_objEditor)
                m_objEditor.Dispose()
                m_objEditor = Nothing
                m_objEditorRow = Nothing
            End If
            If m_objFocusedRow IsNot Nothing AndAlso m_objFocusedRow.Grid IsNot Me Then m_objFocusedRow = Nothing
            UpdateScrollBar()
            Invalidate()
        End Sub

        Private ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + 6
            End Get
        End Property

        Private ReadOnly Property FirstShownIndex As Integer
            Get
                Return If(m_objScrollBar.Visible, m_objScrollBar.Value, 0)
            End Get
        End Property

        Private ReadOnly Property HeaderWidth As Integer
            Get
                Return ClientSize.Width * 2 \ 5
            End Get
        End Property

        Private ReadOnly Property RowsWidth As Integer
            Get
                Return ClientSize.Width - If(m_objScrollBar.Visible, m_objScrollBar.Width, 0)
            End Get
        End Property

        ''' <summary>The visible rows not inside a collapsed row, in display order.</summary>
        Private Function ShownRows() As List(Of BaseRow)
            Dim l_colShown As New List(Of BaseRow)
            AddShownRows(m_objRows, l_colShown)
            Return l_colShown
        End Function

        Private Sub AddShownRows(ByVal Rows As VGridRows, ByVal Shown As List(Of BaseRow))
            For Each l_objRow As BaseRow In Rows
                If l_objRow.Visible Then
                    Shown.Add(l_objRow)
                    If l_objRow.Expanded Then AddShownRows(l_objRow.ChildRows, Shown)
                End If
            Next
        End Sub

        Private Sub UpdateScrollBar()
            Dim l_intShown As Integer = ShownRows().Count
            Dim l_intFit As Integer = Math.Max(1, ClientSize.Height \ RowHeight)
            m_objScrollBar.Visible = l_intShown > l_intFit
            If m_objScrollBar.Visible Then
                m_objScrollBar.Maximum = l_intShown - 1
                m_objScrollBar.LargeChange = l_intFit
                If m_objScrollBar.Value > l_intShown - l_intFit Then m_objScrollBar.Value = Math.Max(0, l_intShown - l_intFit)
            End If
        End Sub

        Private Sub ScrollToRow(ByVal Row As BaseRow)
            If Row Is Nothing Then Return
            Dim l_objParent As BaseRow = Row.ParentRow
            Do While l_objParent IsNot Nothing
                l_objParent.Expanded = True
                l_objParent = l_objParent.ParentRow
            Loop
            UpdateScrollBar()
            If Not m_objScrollBar.Visible Then Return
            Dim l_intIndex As Integer = ShownRows().IndexOf(Row)
            Dim l_intFit As Integer = Math.Max(1, ClientSize.Height \ RowHeight)
            If l_intIndex < m_objScrollBar.Value Then
                m_objScrollBar.Value = l_intIndex
            ElseIf l_intIndex >= m_objScrollBar.Value + l_intFit Then
                m_objScrollBar.Value = Math.Min(m_objScrollBar.Maximum, l_intIndex - l_intFit + 1)
            End If
        End Sub

        Private Function RowBounds(ByVal Row As BaseRow) As Rectangle
            Dim l_intIndex As Integer = ShownRows().IndexOf(Row) - FirstShownIndex
            Return New Rectangle(0, l_intIndex * RowHeight, RowsWidth, RowHeight)
        End Function

        Private Function ValueBounds(ByVal Row As BaseRow) As Rectangle
            Dim l_objBounds As Rectangle = RowBounds(Row)
            Return New Rectangle(HeaderWidth + 1, l_objBounds.Y + 1, Math.Max(0, RowsWidth - HeaderWidth - 1), RowHeight - 1)
        End Function

        ''' <summary>Opens the row's editor over its value.</summary>
        Private Sub ShowEditor(ByVal Row As BaseRow)
            If Not TypeOf Row Is EditorRow OrElse Row.Properties.RowEdit Is Nothing Then Return
            PostEditor()
            Dim l_objEditor As Control = Row.Properties.RowEdit.CreateEditor()
            l_objEditor.Font = Font
            l_objEditor.Bounds = ValueBounds(Row)
            Row.Properties.RowEdit.SetEditorValue(l_objEditor, Row.Properties.Value)
            m_objEditor = l_objEditor
            m_objEditorRow = Row
            AddHandler l_objEditor.KeyDown, AddressOf Editor_KeyDown
            AddHandler l_objEditor.Leave, Sub(sender, e) If sender Is m_objEditor Then PostEditor()
            Controls.Add(l_objEditor)
            l_objEditor.Focus()
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Enter
                    PostEditor()
                    Focus()
                    e.Handled = True
                Case Keys.Escape
                    Dim l_objEditor As Control = m_objEditor
                    m_objEditor = Nothing
                    m_objEditorRow = Nothing
                    Controls.Remove(l_objEditor)
                    l_objEditor.Dispose()
                    Focus()
                    e.Handled = True
            End Select
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            Focus()
            Dim l_objRow As BaseRow = CalcHitInfo(e.Location).Row
            If l_objRow Is Nothing Then Return
            If l_objRow.ChildRows.Count > 0 AndAlso (TypeOf l_objRow Is CategoryRow OrElse e.X < (l_objRow.Level + 1) * 12) Then
                l_objRow.Expanded = Not l_objRow.Expanded
            End If
            FocusedRow = l_objRow
            If e.X > HeaderWidth Then ShowEditor(l_objRow)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Dim l_colShown As List(Of BaseRow) = ShownRows()
            If l_colShown.Count = 0 Then Return
            Dim l_intIndex As Integer = l_colShown.IndexOf(m_objFocusedRow)
            Select Case e.KeyCode
                Case Keys.Up : FocusedRow = l_colShown(Math.Max(0, l_intIndex - 1))
                Case Keys.Down : FocusedRow = l_colShown(Math.Min(l_colShown.Count - 1, l_intIndex + 1))
                Case Keys.Enter, Keys.F2 : If m_objFocusedRow IsNot Nothing Then ShowEditor(m_objFocusedRow)
            End Select
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If m_objScrollBar.Visible Then m_objScrollBar.Value = Math.Max(0, Math.Min(m_objScrollBar.Maximum - m_objScrollBar.LargeChange + 1, m_objScrollBar.Value - Math.Sign(e.Delta) * 3))
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBar()
            If m_objEditor IsNot Nothing Then m_objEditor.Bounds = ValueBounds(m_objEditorRow)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim l_objGraphics As Graphics = e.Graphics
            Dim l_colShown As List(Of BaseRow) = ShownRows()
            Dim l_intHeight As Integer = RowHeight
            Using l_objLinePen As New Pen(SystemColors.ControlDark)
                For l_intIndex As Integer = FirstShownIndex To l_colShown.Count - 1
                    Dim l_objRow As BaseRow = l_colShown(l_intIndex)
                    Dim l_intTop As Integer = (l_intIndex - FirstShownIndex) * l_intHeight
                    If l_intTop > ClientSize.Height Then Exit For
                    Dim l_intIndent As Integer = l_objRow.Level * 12
                    Dim l_objBounds As New Rectangle(0, l_intTop, RowsWidth, l_intHeight)
                    Dim l_blnFocused As Boolean = l_objRow Is m_objFocusedRow
                    If TypeOf l_objRow Is CategoryRow Then
                        Using l_objBrush As New SolidBrush(Appearance.Category.GetBackColor(SystemColors.Control))
                            l_objGraphics.FillRectangle(l_objBrush, l_objBounds)
                        End Using
                        Dim l_objFont As Font = Appearance.Category.GetFont(New Font(Font, FontStyle.Bold))
                        TextRenderer.DrawText(l_objGraphics, l_objRow.Properties.Caption, l_objFont, New Rectangle(l_intIndent + 14, l_intTop, RowsWidth - l_intIndent - 14, l_intHeight), If(l_blnFocused, SystemColors.HotTrack, ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                    Else
                        Dim l_objHeader As New Rectangle(l_intIndent + 14, l_intTop, HeaderWidth - l_intIndent - 14, l_intHeight)
                        If l_blnFocused Then l_objGraphics.FillRectangle(SystemBrushes.Highlight, New Rectangle(0, l_intTop, HeaderWidth, l_intHeight))
                        TextRenderer.DrawText(l_objGraphics, l_objRow.Properties.Caption, Font, l_objHeader, If(l_blnFocused, SystemColors.HighlightText, ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                        If l_objRow.Properties.RowEdit IsNot Nothing Then
                            l_objRow.Properties.RowEdit.PaintValue(l_objGraphics, New Rectangle(HeaderWidth + 3, l_intTop, RowsWidth - HeaderWidth - 3, l_intHeight), l_objRow.Properties.Value, Font, Appearance.RecordValue.GetForeColor(ForeColor))
                        Else
                            TextRenderer.DrawText(l_objGraphics, If(l_objRow.Properties.Value, "").ToString(), Font, New Rectangle(HeaderWidth + 3, l_intTop, RowsWidth - HeaderWidth - 3, l_intHeight), Appearance.RecordValue.GetForeColor(ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                        End If
                        l_objGraphics.DrawLine(l_objLinePen, HeaderWidth, l_intTop, HeaderWidth, l_intTop + l_intHeight)
                    End If
                    If l_objRow.ChildRows.Count > 0 Then
                        Dim l_objButton As New Rectangle(l_intIndent + 2, l_intTop + (l_intHeight - 9) \ 2, 9, 9)
                        l_objGraphics.DrawRectangle(l_objLinePen, l_objButton)
                        l_objGraphics.DrawLine(Pens.Black, l_objButton.X + 2, l_objButton.Y + 4, l_objButton.Right - 2, l_objButton.Y + 4)
                        If Not l_objRow.Expanded Then l_objGraphics.DrawLine(Pens.Black, l_objButton.X + 4, l_objButton.Y + 2, l_objButton.X + 4, l_objButton.Bottom - 2)
                    End If
                    l_objGraphics.DrawLine(l_objLinePen, 0, l_intTop + l_intHeight - 1, RowsWidth, l_intTop + l_intHeight - 1)
                Next
            End Using
        End Sub

    End Class

    Public Class VGridControl
        Inherits VGridControlBase
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid.Rows

    ''' <summary>The caption, value and editor of a row.</summary>
    Public Class RowProperties

        Private ReadOnly m_objRow As BaseRow
        Private m_strCaption As String = ""
        Private m_objValue As Object
        Private m_objRowEdit As RepositoryItem

        Friend Sub New(ByVal Row As BaseRow)
            m_objRow = Row
        End Sub

        Public Property Caption As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal Value As String)
                m_strCaption = Value
                m_objRow.Changed()
            End Set
        End Property

        Public Property Value As Object
            Get
                Return m_objValue
            End Get
            Set(ByVal Value As Object)
                m_objValue = Value
                m_objRow.Changed()
            End Set
        End Property

        Public Property RowEdit As RepositoryItem
            Get
                Return m_objRowEdit
            End Get
            Set(ByVal Value As RepositoryItem)
                m_objRowEdit = Value
                m_objRow.Changed()
            End Set
        End Property

    End Class

    Public MustInherit Class BaseRow

        Private ReadOnly m_objChildRows As VGridRows
        Private m_blnExpanded As Boolean = True
        Private m_blnVisible As Boolean = True

        Protected Sub New()
            Properties = New RowProperties(Me)
            m_objChildRows = New VGridRows(Nothing, Me)
        End Sub

        Public ReadOnly Property Properties As RowProperties

        Public Property Name As String = ""

        Public Property Tag As Object

        Public ReadOnly Property ChildRows As VGridRows
            Get
                Return m_objChildRows
            End Get
        End Property

        ''' <summary>The row whose child rows hold this row; Nothing for a row of the grid itself.</summary>
        Public ReadOnly Property ParentRow As BaseRow
            Get
                Return If(Owner Is Nothing, Nothing, Owner.ParentRow)
            End Get
        End Property

        Public ReadOnly Property Grid As VGridControlBase
            Get
                Return If(Owner Is Nothing, Nothing, Owner.Grid)
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return m_blnExpanded
            End Get
            Set(ByVal Value As Boolean)
                m_blnExpanded = Value
                Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_blnVisible
            End Get
            Set(ByVal Value As Boolean)
                m_blnVisible = Value
                Changed()
            End Set
        End Property

        ''' <summary>How many rows this row stands under.</summary>
        Friend ReadOnly Property Level As Integer
            Get
                Return If(ParentRow Is Nothing, 0, ParentRow.Level + 1)
            End Get
        End Property

        ''' <summary>The collection holding this row.</summary>
        Friend Property Owner As VGridRows

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.RowsChanged()
        End Sub

    End Class

    Public Class CategoryRow
        Inherits BaseRow
    End Class

    Public Class EditorRow
        Inherits BaseRow
    End Class

    ''' <summary>An operation a VGridRowsIterator runs on each row.</summary>
    Public MustInherit Class RowOperation
        Public MustOverride Sub Execute(ByVal row As BaseRow)
    End Class

    ''' <summary>The rows of a grid, or the child rows of a row.</summary>
    Public Class VGridRows
        Implements IEnumerable

        Private ReadOnly m_objGrid As VGridControlBase
        Private ReadOnly m_colRows As New List(Of BaseRow)

        Friend ReadOnly ParentRow As BaseRow

        Friend Sub New(ByVal Grid As VGridControlBase, ByVal ParentRow As BaseRow)
            m_objGrid = Grid
            Me.ParentRow = ParentRow
        End Sub

        ''' <summary>The grid the rows stand in (through their parent row for child rows).</summary>
        Public ReadOnly Property Grid As VGridControlBase
            Get
                Return If(m_objGrid, If(ParentRow Is Nothing, Nothing, ParentRow.Grid))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_colRows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As BaseRow
            Get
                Return m_colRows(index)
            End Get
        End Property

        ''' <summary>The row of that name here or under any of these rows; Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As BaseRow
            Get
                For Each l_objRow As BaseRow In AllRows()
                    If l_objRow.Name = name Then Return l_objRow
                Next
                Return Nothing
            End Get
        End Property

        Public Function Add(ByVal row As BaseRow) As Integer
            m_colRows.Add(row)
            row.Owner = Me
            row.Changed()
            Return m_colRows.Count - 1
        End Function

        Public Sub Remove(ByVal row As BaseRow)
            If m_colRows.Remove(row) Then
                Dim l_objGrid As VGridControlBase = Grid
                row.Owner = Nothing
                If l_objGrid IsNot Nothing Then l_objGrid.RowsChanged()
            End If
        End Sub

        Public ReadOnly Property FirstVisible As BaseRow
            Get
                Return VisibleRows().FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property LastVisible As BaseRow
            Get
                Return VisibleRows().LastOrDefault()
            End Get
        End Property

        ''' <summary>These rows and all rows under them, each parent before its children.</summary>
        Friend Function AllRows() As List(Of BaseRow)
            Dim l_colAll As New List(Of BaseRow)
            For Each l_objRow As BaseRow In m_colRows.ToArray()
                l_colAll.Add(l_objRow)
                l_colAll.AddRange(l_objRow.ChildRows.AllRows())
            Next
            Return l_colAll
        End Function

        Private Function VisibleRows() As IEnumerable(Of BaseRow)
            Return AllRows().Where(Function(r)
                                       Dim l_objRow As BaseRow = r
                                       Do While l_objRow IsNot Nothing
                                           If Not l_objRow.Visible Then Return False
                                           l_objRow = l_objRow.ParentRow
                                       Loop
                                       Return True
                                   End Function)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_colRows.ToArray().GetEnumerator()
        End Function

    End Class

End Namespace
