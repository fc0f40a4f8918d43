' Stand-in for Aspose.Diagram.Shape (Aspose is paid and not served): a shape of the Visio stand-in
' document. Its rows are read from the Visio shape when first asked for (Prop, User, Hyperlinks,
' Geoms) and written back, row by changed cell, by Diagram.Save.
Imports System.Globalization
Imports V = Microsoft.Office.Interop.Visio

Public Class Shape

    Private ReadOnly _diagram As Diagram
    Friend ReadOnly Source As V.Shape
    Private _props As PropCollection
    Private _users As UserCollection
    Private _hyperlinks As HyperlinkCollection
    Private _geoms As GeomCollection
    Private _shapes As ShapeCollection

    Private Const SectionProp As Short = V.VisSectionIndices.visSectionProp
    Private Const SectionUser As Short = V.VisSectionIndices.visSectionUser

    Friend Sub New(diagram As Diagram, shape As V.Shape)
        _diagram = diagram
        Source = shape
    End Sub

    Public ReadOnly Property ID As Long
        Get
            Return Source.ID
        End Get
    End Property

    Public Property Name As String
        Get
            Return Source.Name
        End Get
        Set(value As String)
            Source.Name = value
        End Set
    End Property

    Public Property NameU As String
        Get
            Return Source.NameU
        End Get
        Set(value As String)
            Source.NameU = value
        End Set
    End Property

    Public ReadOnly Property OneD As Boolean
        Get
            Return Source.OneD <> 0
        End Get
    End Property

    Public ReadOnly Property Shapes As ShapeCollection
        Get
            If _shapes Is Nothing Then _shapes = New ShapeCollection(_diagram, Source.Shapes)
            Return _shapes
        End Get
    End Property

    Public ReadOnly Property Master As Master
        Get
            Return _diagram.MasterOf(Source.Master)
        End Get
    End Property

    ''' <summary>The master's shape this shape is an instance of: the master's top shape, or for a shape in a group the master shape in the same place.</summary>
    Public ReadOnly Property MasterShape As Shape
        Get
            Dim parent As Shape = ParentShape
            If parent Is Nothing Then
                If Source.Master Is Nothing OrElse Source.Master.Shapes.Count = 0 Then Return Nothing
                Return _diagram.ShapeOf(Source.Master.Shapes(1))
            End If
            Dim parentMasterShape As Shape = parent.MasterShape
            If parentMasterShape Is Nothing Then Return Nothing
            Dim position As Integer = Source.Index - 1
            If position < 0 OrElse position >= parentMasterShape.Source.Shapes.Count Then Return Nothing
            Return _diagram.ShapeOf(parentMasterShape.Source.Shapes(position + 1))
        End Get
    End Property

    ''' <summary>The group the shape is in, or Nothing for a shape on a page or master.</summary>
    Public ReadOnly Property ParentShape As Shape
        Get
            Dim container As V.Shape = Source.ContainingShape
            If container Is Nothing OrElse container.Type = V.VisShapeTypes.visTypePage Then Return Nothing
            Return _diagram.ShapeOf(container)
        End Get
    End Property

    Public ReadOnly Property Page As Page
        Get
            If Source.ContainingPage Is Nothing Then Return Nothing
            Return _diagram.Pages.GetPage(Source.ContainingPage.ID)
        End Get
    End Property

    ''' <summary>The unique ID, Guid.Empty for none. Setting Empty deletes it; setting any other value gives the shape one if it has none.</summary>
    Public Property UniqueID As Guid
        Get
            Return GuidOf(Source)
        End Get
        Set(value As Guid)
            ' A non-empty value only makes the shape keep its GUID or get one chosen by Visio, and
            ' the Guid passed in is not stored. Aspose instead sets the shape's UniqueID to the
            ' given value.
            SetGuid(Source, value)
        End Set
    End Property

    Friend Shared Function GuidOf(sheet As V.Shape) As Guid
        Dim text As String = sheet.UniqueID(V.VisUniqueIDArgs.visGetGUID)
        Dim result As Guid
        If String.IsNullOrEmpty(text) OrElse Not Guid.TryParse(text, result) Then Return Guid.Empty
        Return result
    End Function

    Friend Shared Sub SetGuid(sheet As V.Shape, value As Guid)
        If value = Guid.Empty Then
            sheet.UniqueID(V.VisUniqueIDArgs.visDeleteGUID).ToString()
        Else
            sheet.UniqueID(V.VisUniqueIDArgs.visGetOrMakeGUID).ToString()
        End If
    End Sub

    Public Sub SendToBack()
        Source.SendToBack()
    End Sub

    ''' <summary>The shape's text as one run.</summary>
    Public ReadOnly Property Text As TextObj
        Get
            Dim result As New TextObj
            ' The whole shape text comes back as a single Txt run, with no Fld or formatting runs.
            ' Aspose splits shape text into separate runs.
            result.Value.Add(New Txt With {.Text = Source.Text})
            Return result
        End Get
    End Property

    Public ReadOnly Property Group As Group
        Get
            Dim result As New Group
            If Source.CellExistsU("IsTextEditTarget", 0) <> 0 Then result.IsTextEditTarget.Read(Source.CellsU("IsTextEditTarget").FormulaU, "")
            Return result
        End Get
    End Property

    Public ReadOnly Property Protection As Protection
        Get
            Dim result As New Protection
            If Source.CellExistsU("LockTextEdit", 0) <> 0 Then result.LockTextEdit.Read(Source.CellsU("LockTextEdit").FormulaU, "")
            Return result
        End Get
    End Property

    ''' <summary>The image properties of the shape (every shape has them; transparency 0 unless set).</summary>
    Public ReadOnly Property Image As Image
        Get
            Dim result As New Image
            If Source.CellExistsU("Transparency", 0) <> 0 Then
                Dim cell As V.Cell = Source.CellsU("Transparency")
                result.Transparency.Ufe.Read(cell.FormulaU, "")
                result.Transparency.Value = cell.Result(V.VisUnitCodes.visNumber)
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property Props As PropCollection
        Get
            If _props Is Nothing Then
                _props = New PropCollection
                For Each row As Integer In RowIndices(SectionProp)
                    Dim prop As New Prop With {.NameU = RowNameU(SectionProp, row), .Loaded = True}
                    prop.Name = prop.NameU
                    prop.Value.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsValue), Result(SectionProp, row, V.VisCellIndices.visCustPropsValue))
                    prop.Prompt.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsPrompt), "")
                    prop.Label.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsLabel), "")
                    prop.Format.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsFormat), "")
                    prop.SortKey.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsSortKey), "")
                    prop.Type.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsType), "")
                    prop.Invisible.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsInvis), "")
                    prop.Verify.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsAsk), "")
                    prop.LangID.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsLangID), "")
                    prop.Calendar.Read(Formula(SectionProp, row, V.VisCellIndices.visCustPropsCalendar), "")
                    _props.Add(prop)
                Next
            End If
            Return _props
        End Get
    End Property

    Public ReadOnly Property Users As UserCollection
        Get
            If _users Is Nothing Then
                _users = New UserCollection
                For Each row As Integer In RowIndices(SectionUser)
                    Dim user As New User With {.NameU = RowNameU(SectionUser, row), .Loaded = True}
                    user.Name = user.NameU
                    user.Value.Read(Formula(SectionUser, row, V.VisCellIndices.visUserValue), Result(SectionUser, row, V.VisCellIndices.visUserValue))
                    user.Prompt.Read(Formula(SectionUser, row, V.VisCellIndices.visUserPrompt), "")
                    _users.Add(user)
                Next
            End If
            Return _users
        End Get
    End Property

    Public ReadOnly Property Hyperlinks As HyperlinkCollection
        Get
            If _hyperlinks Is Nothing Then
                _hyperlinks = New HyperlinkCollection
                For Each link As V.Hyperlink In Source.Hyperlinks
                    Dim item As New Hyperlink With {.Name = link.Name, .NameU = link.NameU, .Source = link}
                    SetText(item.Address, link.Address)
                    SetText(item.SubAddress, link.SubAddress)
                    SetText(item.Description, link.Description)
                    SetText(item.ExtraInfo, link.ExtraInfo)
                    SetText(item.Frame, link.Frame)
                    item.NewWindow.Value = If(link.NewWindow <> 0, BOOL.TRUE, BOOL.FALSE)
                    item.Default.Value = If(link.IsDefaultLink <> 0, BOOL.TRUE, BOOL.FALSE)
                    _hyperlinks.Add(item)
                Next
            End If
            Return _hyperlinks
        End Get
    End Property

    Private Shared Sub SetText(cell As StrValue, text As String)
        cell.Value = If(text, "")
        cell.Ufev.V = cell.Value
    End Sub

    ''' <summary>The geometry sections, with their NoFill cell and number of coordinate rows.</summary>
    Public ReadOnly Property Geoms As GeomCollection
        Get
            If _geoms Is Nothing Then
                _geoms = New GeomCollection
                Dim index As Integer = 0
                Do While Source.SectionExists(CShort(V.VisSectionIndices.visSectionFirstComponent + index), 0) <> 0
                    Dim section As Short = CShort(V.VisSectionIndices.visSectionFirstComponent + index)
                    Dim geom As New Geom With {.IX = index}
                    geom.NoFill.Read(Source.CellsSRC(section, V.VisRowIndices.visRowComponent, V.VisCellIndices.visCompNoFill).FormulaU, "")
                    geom.CoordinateCol.Count = Math.Max(0, Source.RowCount(section) - 1)
                    _geoms.Add(geom)
                    index += 1
                Loop
            End If
            Return _geoms
        End Get
    End Property

    Private Function RowIndices(section As Short) As IEnumerable(Of Integer)
        Return Enumerable.Range(0, Source.RowCount(section))
    End Function

    Private Function RowNameU(section As Short, row As Integer) As String
        Return Source.Section(section).Row(CShort(row)).NameU
    End Function

    Private Function Formula(section As Short, row As Integer, column As Short) As String
        Return Source.CellsSRC(section, CShort(row), column).FormulaU
    End Function

    Private Function Result(section As Short, row As Integer, column As Short) As String
        Return Source.CellsSRC(section, CShort(row), column).ResultStr(V.VisUnitCodes.visNoCast)
    End Function

    ' The row of that name in the Visio shape's section, or -1.
    Private Function FindRow(section As Short, nameU As String) As Integer
        For Each row As Integer In RowIndices(section)
            If String.Equals(RowNameU(section, row), nameU, StringComparison.OrdinalIgnoreCase) Then Return row
        Next
        Return -1
    End Function

    ' The row of that name, added if the shape lacks it.
    Private Function EnsureRow(section As Short, nameU As String) As Integer
        Dim row As Integer = FindRow(section, nameU)
        If row < 0 Then row = Source.AddNamedRow(section, nameU, V.VisRowTags.visTagDefault)
        Return row
    End Function

    Private Sub WriteCell(section As Short, row As Integer, column As Short, ufe As UnitFormulaErr, formula As String)
        If ufe.Changed(formula) Then Source.CellsSRC(section, CShort(row), column).FormulaU = formula
        ufe.Loaded = formula
    End Sub

    ' Writes the rows read or added: rows marked Del are deleted, the others made if missing and
    ' their changed cells written.
    Friend Sub WriteBack()
        If _props IsNot Nothing Then
            For Each prop As Prop In _props.Items
                If prop.Del = BOOL.TRUE Then
                    Dim existing As Integer = FindRow(SectionProp, prop.NameU)
                    If existing >= 0 Then Source.DeleteRow(SectionProp, CShort(existing))
                    Continue For
                End If
                Dim row As Integer = EnsureRow(SectionProp, prop.NameU)
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsValue, prop.Value.Ufev, prop.Value.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsPrompt, prop.Prompt.Ufe, prop.Prompt.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsLabel, prop.Label.Ufe, prop.Label.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsFormat, prop.Format.Ufe, prop.Format.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsSortKey, prop.SortKey.Ufe, prop.SortKey.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsType, prop.Type.Ufe, prop.Type.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsInvis, prop.Invisible.Ufe, prop.Invisible.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsAsk, prop.Verify.Ufe, prop.Verify.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsLangID, prop.LangID.Ufe, prop.LangID.Formula())
                WriteCell(SectionProp, row, V.VisCellIndices.visCustPropsCalendar, prop.Calendar.Ufe, prop.Calendar.Formula())
            Next
        End If
        If _users IsNot Nothing Then
            For Each user As User In _users.Items
                If user.Del = BOOL.TRUE Then
                    Dim existing As Integer = FindRow(SectionUser, user.NameU)
                    If existing >= 0 Then Source.DeleteRow(SectionUser, CShort(existing))
                    Continue For
                End If
                Dim row As Integer = EnsureRow(SectionUser, user.NameU)
                WriteCell(SectionUser, row, V.VisCellIndices.visUserValue, user.Value.Ufev, user.Value.Formula())
                WriteCell(SectionUser, row, V.VisCellIndices.visUserPrompt, user.Prompt.Ufe, user.Prompt.Formula())
            Next
        End If
        If _hyperlinks IsNot Nothing Then
            For Each item As Hyperlink In _hyperlinks.Items
                Dim link As V.Hyperlink = item.Source
                If link Is Nothing Then link = Source.Hyperlinks.OfType(Of V.Hyperlink)().FirstOrDefault(Function(h) item.NameU <> "" AndAlso String.Equals(h.NameU, item.NameU, StringComparison.OrdinalIgnoreCase))
                If item.Del = BOOL.TRUE Then
                    If link IsNot Nothing Then link.Delete()
                    item.Source = Nothing
                    Continue For
                End If
                If link Is Nothing Then
                    link = Source.AddHyperlink()
                    If item.Name <> "" Then link.Name = item.Name
                End If
                ' SortKey and Invisible are never read or written back, and Default is read but
                ' not written back. Aspose keeps and saves every hyperlink cell.
                If link.Address <> item.Address.Value Then link.Address = item.Address.Value
                If link.SubAddress <> item.SubAddress.Value Then link.SubAddress = item.SubAddress.Value
                If link.Description <> item.Description.Value Then link.Description = item.Description.Value
                If link.ExtraInfo <> item.ExtraInfo.Value Then link.ExtraInfo = item.ExtraInfo.Value
                If link.Frame <> item.Frame.Value Then link.Frame = item.Frame.Value
                If (link.NewWindow <> 0) <> (item.NewWindow.Value = BOOL.TRUE) Then link.NewWindow = If(item.NewWindow.Value = BOOL.TRUE, 1, 0)
                item.Source = link
            Next
        End If
        If _geoms IsNot Nothing Then
            For Each geom As Geom In _geoms.Items
                Dim section As Short = CShort(V.VisSectionIndices.visSectionFirstComponent + geom.IX)
                If Source.SectionExists(section, 0) = 0 Then Continue For
                WriteCell(section, V.VisRowIndices.visRowComponent, V.VisCellIndices.visCompNoFill, geom.NoFill.Ufe, geom.NoFill.Formula())
            Next
        End If
    End Sub


End Class
