' Stand-in for DevExpress.XtraEditors repository items (DevExpress WinForms): the editors part 013 sets on property
' grid rows. Each makes the Windows Forms control that edits a row's value in place, reads the value back and paints
' the value of a row that is not being edited.
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>How a check editor shows a null value.</summary>
    Public Enum StyleIndeterminate
        Inactive = 0
        InactiveChecked = 1
        Unchecked = 2
    End Enum

    ''' <summary>Whether the text of an editor may be typed.</summary>
    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor = 1
        HideTextEditor = 2
    End Enum

End Namespace

Namespace DevExpress.XtraEditors.Mask

    Public Enum MaskType
        None = 0
        DateTime = 1
        DateTimeAdvancingCaret = 2
        Numeric = 3
        RegEx = 4
        Regular = 5
        Simple = 6
    End Enum

    Public Class MaskProperties
        Public Property MaskType As MaskType = MaskType.None
        Public Property EditMask As String = ""
        Public Property ShowPlaceHolders As Boolean = True
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>An editor a grid row uses for its value.</summary>
    Public MustInherit Class RepositoryItem

        ''' <summary>The control that edits the value in place.</summary>
        Friend MustOverride Function CreateEditor() As Control

        Friend Overridable Sub SetEditorValue(ByVal Editor As Control, ByVal Value As Object)
            Editor.Text = FormatValue(Value)
        End Sub

        Friend Overridable Function GetEditorValue(ByVal Editor As Control) As Object
            Return Editor.Text
        End Function

        ''' <summary>False when the edited value may not be kept (the row keeps its old value).</summary>
        Friend Overridable Function AcceptsValue(ByVal Value As Object) As Boolean
            Return True
        End Function

        Friend Overridable Function FormatValue(ByVal Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
            Return CStr(Value)
        End Function

        Friend Overridable Sub PaintValue(ByVal Graphics As Graphics, ByVal Bounds As Rectangle, ByVal Value As Object, ByVal Font As Font, ByVal ForeColor As Color)
            TextRenderer.DrawText(Graphics, FormatValue(Value), Font, Bounds, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Sub

    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Public ReadOnly Property Mask As New DevExpress.XtraEditors.Mask.MaskProperties

        Friend Overrides Function CreateEditor() As Control
            Return New TextBox With {.BorderStyle = BorderStyle.None}
        End Function

        ''' <summary>With a RegEx mask the whole text must match it; an empty text is always kept.</summary>
        Friend Overrides Function AcceptsValue(ByVal Value As Object) As Boolean
            ' DevExpress enforces every mask type while the user types and refuses keys that
            ' cannot fit. Here only a RegEx mask has any effect and ShowPlaceHolders is ignored.
            ' The text is typed freely and matched as a whole only in this check.
            If Mask.MaskType <> DevExpress.XtraEditors.Mask.MaskType.RegEx OrElse String.IsNullOrEmpty(Mask.EditMask) Then Return True
            Dim l_strText As String = FormatValue(Value)
            Return l_strText = "" OrElse Regex.IsMatch(l_strText, "^(?:" & Mask.EditMask & ")$")
        End Function

    End Class

    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemTextEdit

        Public Property TextEditStyle As DevExpress.XtraEditors.Controls.TextEditStyles = DevExpress.XtraEditors.Controls.TextEditStyles.Standard

        Friend Overrides Function CreateEditor() As Control
            Dim l_objEditor As TextBox = CType(MyBase.CreateEditor(), TextBox)
            ' DevExpress hides the text box altogether for HideTextEditor. Here DisableTextEditor
            ' and HideTextEditor both only make it read-only.
            l_objEditor.ReadOnly = TextEditStyle <> DevExpress.XtraEditors.Controls.TextEditStyles.Standard
            Return l_objEditor
        End Function

        ''' <summary>
        ''' DevExpress opens the link when the user activates it. Here nothing opens it; the value
        ''' is only painted underlined in blue.
        ''' </summary>
        Friend Overrides Sub PaintValue(ByVal Graphics As Graphics, ByVal Bounds As Rectangle, ByVal Value As Object, ByVal Font As Font, ByVal ForeColor As Color)
            Using l_objLinkFont As New Font(Font, FontStyle.Underline)
                MyBase.PaintValue(Graphics, Bounds, Value, l_objLinkFont, Color.Blue)
            End Using
        End Sub

    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem

        Public ReadOnly Property Items As New ComboBoxItemCollection

        Friend Overrides Function CreateEditor() As Control
            Dim l_objEditor As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
            l_objEditor.Items.AddRange(Items.ToArray())
            Return l_objEditor
        End Function

    End Class

    Public Class ComboBoxItemCollection

        Private ReadOnly m_colItems As New List(Of Object)

        Public Sub AddRange(ByVal Items As ICollection)
            For Each l_objItem As Object In Items
                m_colItems.Add(l_objItem)
            Next
        End Sub

        Friend Function ToArray() As Object()
            Return m_colItems.ToArray()
        End Function

    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem

        Public Property NullStyle As DevExpress.XtraEditors.Controls.StyleIndeterminate = DevExpress.XtraEditors.Controls.StyleIndeterminate.Inactive

        Friend Overrides Function CreateEditor() As Control
            Return New CheckBox With {.ThreeState = False}
        End Function

        Friend Overrides Sub SetEditorValue(ByVal Editor As Control, ByVal Value As Object)
            CType(Editor, CheckBox).CheckState = ToCheckState(Value)
        End Sub

        Friend Overrides Function GetEditorValue(ByVal Editor As Control) As Object
            Return CType(Editor, CheckBox).Checked
        End Function

        Friend Overrides Function FormatValue(ByVal Value As Object) As String
            Return ToCheckState(Value).ToString()
        End Function

        Friend Overrides Sub PaintValue(ByVal Graphics As Graphics, ByVal Bounds As Rectangle, ByVal Value As Object, ByVal Font As Font, ByVal ForeColor As Color)
            Dim l_intSize As Integer = Math.Min(13, Bounds.Height - 2)
            Dim l_objBox As New Rectangle(Bounds.X + 2, Bounds.Y + (Bounds.Height - l_intSize) \ 2, l_intSize, l_intSize)
            Select Case ToCheckState(Value)
                Case CheckState.Checked : ControlPaint.DrawCheckBox(Graphics, l_objBox, ButtonState.Checked Or ButtonState.Flat)
                Case CheckState.Unchecked : ControlPaint.DrawCheckBox(Graphics, l_objBox, ButtonState.Normal Or ButtonState.Flat)
                Case Else : ControlPaint.DrawMixedCheckBox(Graphics, l_objBox, ButtonState.Checked Or ButtonState.Flat)
            End Select
        End Sub

        ''' <summary>A Boolean (or its text) as ticked or not; a null or unreadable value as NullStyle says.</summary>
        Private Function ToCheckState(ByVal Value As Object) As CheckState
            Dim l_blnValue As Boolean
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso Boolean.TryParse(CStr(Value), l_blnValue) Then
                Return If(l_blnValue, CheckState.Checked, CheckState.Unchecked)
            End If
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso IsNumeric(Value) Then Return If(CDbl(Value) <> 0, CheckState.Checked, CheckState.Unchecked)
            Select Case NullStyle
                Case DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked : Return CheckState.Unchecked
                ' DevExpress draws this null state as a greyed, checked box. Here it becomes an
                ' ordinary tick, which looks the same as True.
                Case DevExpress.XtraEditors.Controls.StyleIndeterminate.InactiveChecked : Return CheckState.Checked
                Case Else : Return CheckState.Indeterminate
            End Select
        End Function

    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItem

        Friend Overridable ReadOnly Property PickerFormat As DateTimePickerFormat = DateTimePickerFormat.Short

        Friend Overrides Function CreateEditor() As Control
            Return New DateTimePicker With {.Format = PickerFormat, .ShowUpDown = (PickerFormat = DateTimePickerFormat.Time)}
        End Function

        Friend Overrides Sub SetEditorValue(ByVal Editor As Control, ByVal Value As Object)
            ' DevExpress shows a null date as empty text. A DateTimePicker cannot be empty, so for
            ' a null or non-date value it keeps showing its current date, and GetEditorValue then
            ' returns that date.
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso IsDate(Value) Then CType(Editor, DateTimePicker).Value = CDate(Value)
        End Sub

        Friend Overrides Function GetEditorValue(ByVal Editor As Control) As Object
            Return If(PickerFormat = DateTimePickerFormat.Time, CType(Editor, DateTimePicker).Value, CType(Editor, DateTimePicker).Value.Date)
        End Function

        Friend Overrides Function FormatValue(ByVal Value As Object) As String
            If TypeOf Value Is Date Then Return If(PickerFormat = DateTimePickerFormat.Time, CDate(Value).ToLongTimeString(), CDate(Value).ToShortDateString())
            Return MyBase.FormatValue(Value)
        End Function

    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemDateEdit

        Friend Overrides ReadOnly Property PickerFormat As DateTimePickerFormat = DateTimePickerFormat.Time

    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItem

        Public Property IsFloatValue As Boolean = True

        Friend Overrides Function CreateEditor() As Control
            Return New NumericUpDown With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue, .DecimalPlaces = If(IsFloatValue, 2, 0), .BorderStyle = BorderStyle.None}
        End Function

        Friend Overrides Sub SetEditorValue(ByVal Editor As Control, ByVal Value As Object)
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso IsNumeric(Value) Then CType(Editor, NumericUpDown).Value = CDec(Value)
        End Sub

        Friend Overrides Function GetEditorValue(ByVal Editor As Control) As Object
            Dim l_decValue As Decimal = CType(Editor, NumericUpDown).Value
            Return If(IsFloatValue, l_decValue, Math.Round(l_decValue))
        End Function

    End Class

    Public Class RepositoryItemColorEdit
        Inherits RepositoryItem

        ''' <summary>A button in the colour; pressing it picks another colour.</summary>
        Friend Overrides Function CreateEditor() As Control
            ' DevExpress opens a drop-down of colour palettes and shows the colour beside its
            ' text. Here the editor is a button filled with the value, and it opens the Windows
            ' colour dialog instead.
            Dim l_objEditor As New Button With {.FlatStyle = FlatStyle.Flat, .Text = "..."}
            AddHandler l_objEditor.Click, Sub(sender, e)
                                              Using l_objDialog As New ColorDialog With {.Color = l_objEditor.BackColor}
                                                  If l_objDialog.ShowDialog(l_objEditor.FindForm()) = DialogResult.OK Then l_objEditor.BackColor = l_objDialog.Color
                                              End Using
                                          End Sub
            Return l_objEditor
        End Function

        Friend Overrides Sub SetEditorValue(ByVal Editor As Control, ByVal Value As Object)
            If TypeOf Value Is Color Then Editor.BackColor = CType(Value, Color)
        End Sub

        Friend Overrides Function GetEditorValue(ByVal Editor As Control) As Object
            Return Editor.BackColor
        End Function

        Friend Overrides Function FormatValue(ByVal Value As Object) As String
            If TypeOf Value Is Color Then Return CType(Value, Color).Name
            Return MyBase.FormatValue(Value)
        End Function

        Friend Overrides Sub PaintValue(ByVal Graphics As Graphics, ByVal Bounds As Rectangle, ByVal Value As Object, ByVal Font As Font, ByVal ForeColor As Color)
            If TypeOf Value Is Color Then
                Dim l_objSwatch As New Rectangle(Bounds.X + 2, Bounds.Y + 3, 16, Bounds.Height - 6)
                Using l_objBrush As New SolidBrush(CType(Value, Color))
                    Graphics.FillRectangle(l_objBrush, l_objSwatch)
                End Using
                Graphics.DrawRectangle(Pens.Black, l_objSwatch)
                Bounds = New Rectangle(Bounds.X + 22, Bounds.Y, Math.Max(0, Bounds.Width - 22), Bounds.Height)
            End If
            MyBase.PaintValue(Graphics, Bounds, Value, Font, ForeColor)
        End Sub

    End Class

    ''' <summary>The editors a grid holds for its rows.</summary>
    Public Class RepositoryItemCollection
        Inherits List(Of RepositoryItem)
    End Class

End Namespace
