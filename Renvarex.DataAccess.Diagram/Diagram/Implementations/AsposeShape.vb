' Wraps a single Aspose.Diagram shape as the application's Shape abstraction. Cells are reached
' either by section, row and column indices or by dotted names such as "Prop.Name.Label",
' "User.Name" or "Geometry1.X1", and both routes resolve to the same Aspose objects. User rows,
' geometry sections and images are read through a merged view in which the shape's own data
' overrides or falls back to its master shape's data. Rows whose Del flag is TRUE are hidden from
' every lookup, count and existence check. Adding, deleting and flagging rows changes the wrapped
' Aspose shape directly, and Delete detaches this wrapper from it for good.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Renvarex.DataAccess.Diagram.Implementations
Imports Renvarex.DataAccess.Entities.Diagram
Imports Renvarex.DataAccess.Exceptions.Diagram
Imports Renvarex.Infrastructure

Namespace Diagram.Implementations

    Friend NotInheritable Class AsposeShape
        Inherits Renvarex.DataAccess.Entities.Diagram.Shape

        ''' <summary>
        ''' Keeps references to the underlying shape, its page wrapper and its document wrapper so
        ''' that child wrappers such as masters, shapes and connects can be built later without
        ''' searching again.
        ''' </summary>
        Friend Sub New(ByVal shape As Aspose.Diagram.Shape, ByVal page As AsposePage, ByVal document As AsposeDocument)
            Me._shape = shape
            Me._page = page
            Me._document = document
        End Sub

        ''' <summary>
        ''' The wrapped Aspose shape. Delete sets it to Nothing, so any member used after Delete
        ''' fails on this field.
        ''' </summary>
        Private _shape As Aspose.Diagram.Shape
        ''' <summary>
        ''' The page wrapper that owns this shape. ContainingPage returns it, and Connects uses its
        ''' Shapes collection to resolve connected shapes.
        ''' </summary>
        Private _page As AsposePage
        ''' <summary>
        ''' The document wrapper, passed on to the master and child-shape wrappers this class
        ''' creates.
        ''' </summary>
        Private _document As AsposeDocument

        Default Public Overrides ReadOnly Property CellsSRC(ByVal section As SectionIndices, ByVal row As RowIndices, ByVal column As CellIndices) As Renvarex.DataAccess.Entities.Diagram.Cell
            Get
                ' Geometry sections form a contiguous range of section indices, so subtracting the
                ' first one gives a zero-based Geoms index. For example, SectionFirstComponent + 2
                ' selects the third geometry section.
                If section >= SectionIndices.SectionFirstComponent AndAlso section <= SectionIndices.SectionLastComponent Then
                    Return GetGeometryCellByIndex(section - SectionIndices.SectionFirstComponent, row, column)
                Else
                    Select Case section
                        Case SectionIndices.SectionUser
                            Return GetUserCellByIndex(row, column)
                        Case SectionIndices.SectionObject
                            ' Only the image row of the object section is supported. Any other row
                            ' in that section falls through to the exception below.
                            If row = RowIndices.RowImage Then
                                Return GetImageCellByIndex(column)
                            End If
                        Case SectionIndices.SectionProp
                            Return GetPropCellByIndex(row, column)
                    End Select
                End If
                ' Reached for unsupported sections and for object-section rows other than the
                ' image row.
                Throw New ArgumentOutOfRangeException("section", section, "section is not a valid Section index.")
            End Get
        End Property

        Public Overrides ReadOnly Property Cells(ByVal localeSpecificName As String) As Renvarex.DataAccess.Entities.Diagram.Cell
            Get
                ' A name with a single component can only be an image cell. Names with two or
                ' three components are parsed as section, row name and an optional cell name. For
                ' example, "Prop.Cost.Label" splits into three parts, and the part after the
                ' section name is passed on.
                Dim nameComponents = localeSpecificName.Split("."c)
                If nameComponents.Count() = 1 Then
                    ' A single-component name that is not an image cell, or that has no image
                    ' behind it, falls through to the exception.
                    If AsposeImageCell.IsImageSectionCell(nameComponents(0)) Then
                        Return GetImageCellByName(nameComponents(0))
                    End If
                ElseIf nameComponents.Count() >= 2 AndAlso _
                        nameComponents.Count() <= 3 Then
                    If String.Compare(nameComponents(0), "Prop", True) = 0 Then
                        Return GetPropCellByName(nameComponents.Skip(1))
                    ElseIf String.Compare(nameComponents(0), "User", True) = 0 Then
                        Return GetUserCellByName(nameComponents.Skip(1))
                    Else
                        Dim geometrySection As Integer
                        ' "Geometry" has eight characters, so Substring(8) holds the section
                        ' number. The number is one-based in names, so "Geometry2.X1" maps to
                        ' Geoms index 1. A suffix that is missing or not numeric makes TryParse
                        ' fail, and the name falls through to the exception.
                        If nameComponents(0).StartsWith("Geometry", StringComparison.OrdinalIgnoreCase) AndAlso _
                                Integer.TryParse(nameComponents(0).Substring(8), geometrySection) Then
                            Return GetGeometryCellByName(geometrySection - 1, nameComponents.Skip(1))
                        End If
                    End If
                End If
                Throw New ArgumentException("localeSpecificName must currently start ""Prop."", ""User."" or ""GeometryN."".", "localeSpecificName")
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the shape has no image or when the name is not an image cell. The
        ''' master's image, when there is one, goes with the shape's image so the cell has a master
        ''' image to fall back on.
        ''' </summary>
        Private Function GetImageCellByName(ByVal cellName As String) As AsposeImageCell
            Dim shapeImage = Me._shape.Image
            If shapeImage IsNot Nothing Then
                Dim cellIndex = AsposeImageCell.GetCellIndexForName(cellName)
                If cellIndex IsNot Nothing Then
                    Dim masterImage As Aspose.Diagram.Image = Nothing
                    If Me._shape.MasterShape IsNot Nothing Then
                        masterImage = Me._shape.MasterShape.Image
                    End If
                    Return New AsposeImageCell(shapeImage, cellIndex.Value, masterImage)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' A row or column name that does not parse gives Nothing. A geometry section that does not
        ''' exist also gives Nothing here, instead of the out-of-range exception that index-based
        ''' access throws.
        ''' </summary>
        Private Function GetGeometryCellByName(ByVal geometrySection As Integer, ByVal nameComponents As IEnumerable(Of String)) As AsposeGeomCell
            Dim tuple = AsposeGeomCell.GetCellIndexForName(nameComponents)
            If tuple IsNot Nothing Then
                Try
                    Return GetGeometryCellByIndex(geometrySection, tuple.Row, tuple.Column)
                Catch ex As ArgumentOutOfRangeException
                End Try
            End If
            Return Nothing
        End Function

        Friend Function MasterBackedShapeGeoms() As Aspose.Diagram.GeomCollection
            ' Return the Geoms collection for the shape, 
            ' or the master shape's if the shape does not have one of its own.
            If Me._shape.Geoms.Count = 0 AndAlso Me._shape.MasterShape IsNot Nothing Then
                Return Me._shape.MasterShape.Geoms
            End If
            Return Me._shape.Geoms
        End Function

        Private Function GetGeometryCellByIndex(ByVal geometrySection As Integer, ByVal row As RowIndices, ByVal column As CellIndices) As AsposeGeomCell
            Dim geom As Aspose.Diagram.Geom = Nothing
            Try
                ' A missing section may show up as an ArgumentOutOfRangeException or as a Nothing
                ' entry. Both cases become the same exception below.
                geom = MasterBackedShapeGeoms()(geometrySection)
            Catch ex As ArgumentOutOfRangeException
                geom = Nothing
            End Try
            If geom Is Nothing Then
                ' The reported section index is converted back into the SectionIndices range, so
                ' callers see the value they would have passed to CellsSRC.
                Throw New ArgumentOutOfRangeException("section", SectionIndices.SectionFirstComponent + geometrySection, "section is not a valid Section index.")
            End If
            Return New AsposeGeomCell(geom, row, column)
        End Function

        Friend Function MasterBackedShapeProps() As IEnumerable(Of Aspose.Diagram.Prop)
            ' Only the shape's own Props are read, and rows flagged as deleted are left out. Row
            ' indices used by the prop methods count positions in this filtered sequence, not in
            ' the raw collection.
            Return Me._shape.Props.AsEnumerable(Of Aspose.Diagram.Prop)().Where(Function(p) p.Del <> Aspose.Diagram.BOOL.TRUE)
        End Function

        Friend Function MasterBackedShapeUsers() As IEnumerable(Of Aspose.Diagram.User)
            ' An empty array keeps the concatenation below working when there is no master shape.
            Dim masterShapeUsers As IEnumerable(Of Aspose.Diagram.User) = New Aspose.Diagram.User() {}
            If Me._shape.MasterShape IsNot Nothing Then
                masterShapeUsers = Me._shape.MasterShape.Users.AsEnumerable(Of Aspose.Diagram.User)()
            End If
            Dim shapeUsers As IEnumerable(Of Aspose.Diagram.User) = Me._shape.Users.AsEnumerable(Of Aspose.Diagram.User)()
            ' Master rows come first and the shape's rows after them, and the last entry in each
            ' NameU group wins, so a local row overrides the master row of the same name. Groups
            ' keep the order in which their names first appear. For example, master rows {A, B}
            ' and shape rows {B deleted, C} give the groups A (master), B (shape, deleted) and C,
            ' and the result is A, C. A local row with Del set to TRUE therefore hides the master
            ' row that has its name.
            Return masterShapeUsers.Concat(shapeUsers) _
                .GroupBy(Function(u) u.NameU) _
                .Select(Function(g) g.Last()) _
                .Where(Function(u) u.Del <> Aspose.Diagram.BOOL.TRUE)
        End Function

        ''' <summary>
        ''' The image row has no row index of its own, so only the column is used. The master's
        ''' image is passed along when there is one, as in GetImageCellByName.
        ''' </summary>
        Private Function GetImageCellByIndex(ByVal column As CellIndices) As AsposeImageCell
            Dim shapeImage = Me._shape.Image
            If shapeImage IsNot Nothing Then
                Dim masterImage As Aspose.Diagram.Image = Nothing
                If Me._shape.MasterShape IsNot Nothing Then
                    masterImage = Me._shape.MasterShape.Image
                End If
                Return New AsposeImageCell(shapeImage, column, masterImage)
            Else
                Return Nothing
            End If
        End Function

        Private Function GetUserCellByIndex(ByVal row As RowIndices, ByVal column As CellIndices) As AsposeUserCell
            Dim holder = GetAsposeUserByRowIndex(row)
            If holder IsNot Nothing Then
                ' The shape's own Users collection is passed on because the resolved row may
                ' belong to the master and have no local entry yet.
                Return New AsposeUserCell(holder, column, Me._shape.Users)
            Else
                Return Nothing
            End If
        End Function

        Private Function GetAsposeUserByRowIndex(ByVal row As RowIndices) As Aspose.Diagram.User
            ' RowLast means the final row of the merged user view. An empty view makes Last throw
            ' an InvalidOperationException, which is converted into the same out-of-range error
            ' that a bad explicit index raises.
            If row = RowIndices.RowLast Then
                Try
                    Return MasterBackedShapeUsers().Last()
                Catch ex As System.InvalidOperationException
                    Throw New ArgumentOutOfRangeException("row", row, "row must be non-negative and below the number of rows of the user defined properties section.")
                End Try
            Else
                Try
                    ' ElementAt throws an ArgumentOutOfRangeException for negative indices and for
                    ' indices past the end. The index counts only rows that are not deleted.
                    Return MasterBackedShapeUsers().ElementAt(row)
                Catch ex As System.ArgumentOutOfRangeException
                    Throw New ArgumentOutOfRangeException("row", row, "row must be non-negative and below the number of rows of the user defined properties section.")
                End Try
            End If
        End Function

        ''' <summary>
        ''' Works like GetAsposeUserByRowIndex, but over the filtered Props sequence, which has no
        ''' master merge.
        ''' </summary>
        Private Function GetAsposePropByRowIndex(ByVal row As RowIndices) As Aspose.Diagram.Prop
            If row = RowIndices.RowLast Then
                Try
                    Return MasterBackedShapeProps().Last()
                Catch ex As System.InvalidOperationException
                    Throw New ArgumentOutOfRangeException("row", row, "row must be non-negative and below the number of rows of the custom properties section.")
                End Try
            Else
                Try
                    Return MasterBackedShapeProps().ElementAt(row)
                Catch ex As System.ArgumentOutOfRangeException
                    Throw New ArgumentOutOfRangeException("row", row, "row must be non-negative and below the number of rows of the custom properties section.")
                End Try
            End If
        End Function

        Private Function GetPropCellByIndex(ByVal row As RowIndices, ByVal column As CellIndices) As AsposePropCell
            Dim holder = GetAsposePropByRowIndex(row)
            If holder IsNot Nothing Then
                Return New AsposePropCell(holder, column)
            Else
                Return Nothing
            End If
        End Function

        Private Function GetPropCellByName(ByVal nameComponents As IEnumerable(Of String)) As AsposePropCell
            ' The row name is matched against NameU ignoring case, and the first match wins. The
            ' whole name, row part included, is then handed on to resolve the cell column.
            Dim asposeProp = MasterBackedShapeProps().FirstOrDefault(Function(p) String.Compare(p.NameU, nameComponents(0), True) = 0)
            If asposeProp IsNot Nothing Then
                Dim cellIndex = AsposePropCell.GetCellIndexForName(nameComponents)
                If cellIndex IsNot Nothing Then
                    Return New AsposePropCell(asposeProp, cellIndex.Value)
                End If
            End If
            Return Nothing
        End Function

        Private Function GetUserCellByName(ByVal nameComponents As IEnumerable(Of String)) As AsposeUserCell
            ' The lookup runs over the merged user view, so a row that exists only on the master
            ' still resolves. The shape's own Users collection goes with it, as in
            ' GetUserCellByIndex.
            Dim asposeUser = MasterBackedShapeUsers().FirstOrDefault(Function(u) String.Compare(u.NameU, nameComponents(0), True) = 0)
            If asposeUser IsNot Nothing Then
                Dim cellIndex = AsposeUserCell.GetCellIndexForName(nameComponents)
                If cellIndex IsNot Nothing Then
                    Return New AsposeUserCell(asposeUser, cellIndex.Value, Me._shape.Users)
                End If
            End If
            Return Nothing
        End Function

        Public Overrides ReadOnly Property Master As Renvarex.DataAccess.Entities.Diagram.Master
            Get
                ' A new wrapper is made on each call, and Nothing is returned when the shape has
                ' no master.
                Dim shapeMaster = Me._shape.Master
                If shapeMaster IsNot Nothing Then
                    Return New AsposeMaster(shapeMaster, Me._document)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Overrides Property Name As String
            Get
                ' A missing name falls back to the master's name, or to "Sheet" when there is no
                ' master, followed by the shape ID. For example, ID 5 with no master gives
                ' "Sheet.5". The setter writes the value through unchanged.
                If String.IsNullOrEmpty(Me._shape.Name) Then
                    Return String.Format("{0}.{1}", If(Me.Master IsNot Nothing, Me.Master.Name, "Sheet"), Me._shape.ID)
                Else
                    Return Me._shape.Name
                End If
            End Get
            Set(ByVal value As String)
                Me._shape.Name = value
            End Set
        End Property

        Public Overrides Property NameU As String
            Get
                If String.IsNullOrEmpty(Me._shape.NameU) Then
                    ' The same fallback as Name, but using the master's universal name.
                    Return String.Format("{0}.{1}", If(Me.Master IsNot Nothing, Me.Master.NameU, "Sheet"), Me._shape.ID)
                Else
                    Return Me._shape.NameU
                End If
            End Get
            Set(ByVal value As String)
                Me._shape.NameU = value
            End Set
        End Property

        Public Overrides ReadOnly Property OneD As Boolean
            Get
                Return Me._shape.OneD
            End Get
        End Property

        Public Overrides ReadOnly Property Shapes As Renvarex.DataAccess.Entities.Diagram.Shapes
            Get
                ' A new wrapper over the child shapes is built on each call, with no page wrapper
                ' attached.
                Return New AsposeShapes(Me._shape.Shapes, Nothing, Me._document)
            End Get
        End Property

        Public Overrides ReadOnly Property UniqueID(ByVal uniqueIDArgs As UniqueIDArgs) As Guid?
            Get
                ' DeleteGUID clears the ID and returns Nothing. GetGUID returns Nothing when the
                ' ID is Guid.Empty. GetOrMakeGUID assigns a new GUID the first time it is asked
                ' and then keeps returning that same value. Any other argument returns Nothing.
                Select Case uniqueIDArgs
                    Case UniqueIDArgs.DeleteGUID
                        Me._shape.UniqueID = Guid.Empty
                    Case UniqueIDArgs.GetGUID
                        If Me._shape.UniqueID.CompareTo(Guid.Empty) <> 0 Then
                            Return Me._shape.UniqueID
                        End If
                    Case UniqueIDArgs.GetOrMakeGUID
                        If Me._shape.UniqueID.CompareTo(Guid.Empty) = 0 Then
                            Me._shape.UniqueID = Guid.NewGuid()
                        End If
                        Return Me._shape.UniqueID
                End Select
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property GeometryCount As Integer
            Get
                ' The count follows the same master fallback as the geometry cells, so it matches
                ' the indices that CellsSRC and SectionExists accept.
                Return MasterBackedShapeGeoms().Count
            End Get
        End Property

        Public Overrides ReadOnly Property Connects As Renvarex.DataAccess.Entities.Diagram.Connects
            Get
                ' Only the page's connects whose FromSheet is this shape's ID are kept, so these
                ' are the connections that start from this shape. The owning page's Shapes wrapper
                ' is used to resolve the shapes at the other end.
                Return New AsposeConnects(Me._shape.Page.Connects.AsEnumerable(Of Aspose.Diagram.Connect)().Where(Function(c) c.FromSheet = Me._shape.ID), DirectCast(Me._page.Shapes, AsposeShapes))
            End Get
        End Property

        Public Overrides ReadOnly Property Hyperlinks As Renvarex.DataAccess.Entities.Diagram.Hyperlinks
            Get
                ' The master shape is passed with the shape's own hyperlinks, possibly as Nothing.
                Return New AsposeHyperlinks(Me._shape.MasterShape, Me._shape.Hyperlinks)
            End Get
        End Property

        Public Overrides ReadOnly Property Hyperlink As Renvarex.DataAccess.Entities.Diagram.Hyperlink
            Get
                ' Returns the first hyperlink, or Nothing when there are none.
                Return Me.Hyperlinks.FirstOrDefault()
            End Get
        End Property

        Public Overrides ReadOnly Property Document As Renvarex.DataAccess.Entities.Diagram.Document
            Get
                Return Me._document
            End Get
        End Property

        Public Overrides ReadOnly Property ContainingPage As Renvarex.DataAccess.Entities.Diagram.Page
            Get
                Return Me._page
            End Get
        End Property

        ''' <summary>
        ''' The name parts exclude "Prop". A name with only the row part, or with a recognised
        ''' sub-cell name checked ignoring case, counts only if a row that is not deleted has that
        ''' NameU. For example, "Cost.Label" is True when a row named Cost exists, and "Cost.Colour"
        ''' is False no matter what.
        ''' </summary>
        Private Function PropExists(ByVal nameComponents As IEnumerable(Of String)) As Boolean
            Dim validPropComponents = {"label", "prompt", "type", "format", "sortkey", "invisible", "verify", "langid", "calendar"}
            If (nameComponents.Count() = 1 OrElse validPropComponents.Contains(nameComponents(1).ToLowerInvariant())) AndAlso _
                    MasterBackedShapeProps().Any(Function(p) String.Compare(p.NameU, nameComponents(0), True) = 0) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' "prompt" is the only sub-cell name accepted for user rows. The row itself is looked up
        ''' in the merged user view, so a row that exists only on the master counts.
        ''' </summary>
        Private Function UserExists(ByVal nameComponents As IEnumerable(Of String)) As Boolean
            If (nameComponents.Count() = 1 OrElse String.Compare(nameComponents(1), "prompt", True) = 0) AndAlso _
                    MasterBackedShapeUsers().Any(Function(u) String.Compare(u.NameU, nameComponents(0), True) = 0) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Only Prop and User names are checked. Any other prefix, or a name with fewer than two or
        ''' more than three parts, throws instead of returning False.
        ''' </summary>
        Public Overrides ReadOnly Property CellExists(ByVal localeSpecificName As String) As Boolean
            Get
                Dim nameComponents = localeSpecificName.Split("."c)
                If nameComponents.Count() >= 2 AndAlso _
                        nameComponents.Count() <= 3 Then
                    If String.Compare(nameComponents(0), "Prop", True) = 0 Then
                        Return PropExists(nameComponents.Skip(1))
                    ElseIf String.Compare(nameComponents(0), "User", True) = 0 Then
                        Return UserExists(nameComponents.Skip(1))
                    End If
                End If
                Throw New ArgumentException("localeSpecificName must currently start ""Prop."" or ""User."".", "localeSpecificName")
            End Get
        End Property

        ''' <summary>
        ''' For a group shape whose IsTextEditTarget is FALSE, text is read from the first child
        ''' whose text is not locked. If every child is locked, the last child is used. A group with
        ''' no children, or one that is its own text target, uses the shape itself.
        ''' </summary>
        Private Function TextEditTarget() As Aspose.Diagram.Shape
            Dim targetShape = Me._shape
            If Me._shape.Shapes.Count > 0 AndAlso _
                    targetShape.Group.IsTextEditTarget.Value = Aspose.Diagram.BOOL.FALSE Then
                targetShape = Me._shape.Shapes.AsEnumerable(Of Aspose.Diagram.Shape)().FirstOrDefault(Function(s) s.Protection.LockTextEdit.Value <> Aspose.Diagram.BOOL.TRUE)
                If targetShape Is Nothing Then
                    targetShape = Me._shape.Shapes.AsEnumerable(Of Aspose.Diagram.Shape)().Last()
                End If
            End If
            Return targetShape
        End Function

        Public Overrides ReadOnly Property Text As String
            Get
                Dim nullText As String = ""
                ' Plain text runs are joined together, and each field becomes a single placeholder
                ' character so its position in the text is kept. Other run types return Nothing,
                ' which String.Join treats as empty.
                Dim result As New System.Text.StringBuilder(String.Join(nullText, TextEditTarget().Text.Value.AsEnumerable(Of Aspose.Diagram.FormatTxt)().Select(
                    Function(t)
                        If TypeOf t Is Aspose.Diagram.Txt Then
                            Return CType(t, Aspose.Diagram.Txt).Text
                        ElseIf TypeOf t Is Aspose.Diagram.Fld Then
                            Return "￼"
                        Else
                            Return Nothing
                        End If
                    End Function)))
                ' Only one trailing CRLF is removed, and only when the text is longer than two
                ' characters, so a text that is exactly CRLF keeps it.
                If result.Length > 2 AndAlso result(result.Length - 2) = vbCr AndAlso result(result.Length - 1) = vbLf Then
                    result.Remove(result.Length - 2, 2)
                End If
                ' Remaining line breaks are normalised to LF. For example, "a\r\nb\r\n" becomes
                ' "a\nb".
                result.Replace(vbCrLf, vbLf)
                Return result.ToString()
            End Get
        End Property

        Public Overrides ReadOnly Property Section(ByVal index As SectionIndices) As Renvarex.DataAccess.Entities.Diagram.Section
            Get
                ' The check uses the same rules as SectionExists, so a geometry section past
                ' GeometryCount is rejected here as well.
                If Not SectionExists(index) Then
                    Throw New ArgumentOutOfRangeException("index", index, "section is not a valid Section index.")
                End If
                Return New AsposeSection(Me, index)
            End Get
        End Property

        ''' <summary>
        ''' User and prop counts leave out deleted rows, in the same views that row indices use. The
        ''' object section always reports 1. A geometry section reports one more than its coordinate
        ''' count, so a Geom with 4 coordinates reports 5 rows.
        ''' </summary>
        Public Overrides ReadOnly Property RowCount(ByVal section As SectionIndices) As Short
            Get
                Select Case section
                    Case SectionIndices.SectionUser
                        Return MasterBackedShapeUsers().Count()
                    Case SectionIndices.SectionObject
                        Return 1
                    Case SectionIndices.SectionProp
                        Return MasterBackedShapeProps().Count()
                    Case Else
                        If section >= SectionIndices.SectionFirstComponent AndAlso section <= SectionIndices.SectionLastComponent Then
                            Dim geometrySection = section - SectionIndices.SectionFirstComponent
                            If geometrySection < GeometryCount Then
                                Return CType(MasterBackedShapeGeoms()(geometrySection).CoordinateCol.Count + 1, Short)
                            End If
                        End If
                End Select
                Throw New ArgumentOutOfRangeException("section", section, "section is not a valid Section index.")
            End Get
        End Property

        Public Overrides ReadOnly Property ID As Integer
            Get
                Return CType(Me._shape.ID, Integer)
            End Get
        End Property

        Public Overrides Sub SendToBack()
            Me._shape.SendToBack()
        End Sub

        ''' <summary>
        ''' Only the user and prop sections are accepted, with the default row tag and a row name
        ''' that is not null and has no space or period. Names longer than 255 characters are cut to
        ''' 255 before the duplicate check.
        ''' </summary>
        Public Overrides Function AddNamedRow(ByVal section As SectionIndices, ByVal rowName As String, ByVal rowTag As RowTags) As Short
            If section <> SectionIndices.SectionUser AndAlso _
                    section <> SectionIndices.SectionProp Then
                Throw New ArgumentException("section can only currently be SectionIndices.SectionUser or SectionIndices.SectionProp.", "section")
            End If
            If rowTag <> RowTags.[Default] Then
                Throw New ArgumentException("rowTag can only currently be RowTags.Default.", "rowTag")
            End If
            If rowName Is Nothing Then
                Throw New ArgumentException("rowName cannot be null.", "rowName")
            End If
            If rowName.Contains(" ") Then
                Throw New ArgumentException("rowName cannot contain spaces.", "rowName")
            End If
            If rowName.Contains(".") Then
                Throw New ArgumentException("rowName cannot contain a period.", "rowName")
            End If
            If rowName.Length() > 255 Then
                rowName = rowName.Substring(0, 255)
            End If
            If rowName.Length > 0 Then
                ' Names are compared ignoring case, and only with the shape's own rows, deleted
                ' ones included. A name that exists only on the master can therefore be added as a
                ' local row, which then overrides the master row in the merged user view.
                If section = SectionIndices.SectionUser AndAlso _
                        Me._shape.Users.AsEnumerable(Of Aspose.Diagram.User)().Any(Function(u) String.Compare(u.NameU, rowName, True) = 0) OrElse _
                        section = SectionIndices.SectionProp AndAlso _
                        Me._shape.Props.AsEnumerable(Of Aspose.Diagram.Prop)().Any(Function(p) String.Compare(p.NameU, rowName, True) = 0) Then
                    Throw New DuplicateNamedRowExistsDiagramException(section, rowName)
                End If
            End If
            If rowName.Length = 0 Then
                ' An empty name is numbered from the row count of its own section, and the
                ' generated name is not checked for duplicates.
                rowName = String.Format("Row_{0}", If(section = SectionIndices.SectionProp, Me._shape.Props.Count, Me._shape.Users.Count) + 1)
            End If
            ' The new user row has value "0" and an empty prompt, with matching formula and value
            ' texts.
            If section = SectionIndices.SectionUser Then
                Dim user As New Aspose.Diagram.User()
                user.NameU = rowName
                user.Value.Val = "0"
                user.Value.Ufev.V = "0"
                user.Value.Ufev.F = "0"
                user.Prompt.Value = ""
                user.Prompt.Ufev.V = ""
                user.Prompt.Ufev.F = """"""
                ' The return value is the index that the Aspose collection's Add reports, narrowed
                ' to Short.
                Return CShort(Me._shape.Users.Add(user))
            Else
                ' Each prop cell gets both a value and a matching formula text. The type is
                ' string, invisible and verify are FALSE, and the language ID comes from the
                ' current UI culture.
                Dim prop As New Aspose.Diagram.Prop()
                prop.NameU = rowName
                prop.Value.Val = ""
                prop.Value.Ufev.V = ""
                prop.Value.Ufev.F = """"""
                prop.Label.Value = ""
                prop.Label.Ufev.V = ""
                prop.Label.Ufev.F = """"""
                prop.Prompt.Value = ""
                prop.Prompt.Ufev.V = ""
                prop.Prompt.Ufev.F = """"""
                prop.Type.Value = Aspose.Diagram.TypePropValue.String
                prop.Type.Ufe.F = "0"
                prop.Format.Value = ""
                prop.Format.Ufe.F = """"""
                prop.Value.Val = "0"
                prop.Value.Ufev.V = "0"
                prop.Value.Ufev.F = "0"
                prop.SortKey.Value = ""
                prop.SortKey.Ufev.V = ""
                prop.SortKey.Ufev.F = """"""
                prop.Invisible.Value = Aspose.Diagram.BOOL.FALSE
                prop.Invisible.Ufe.F = "FALSE"
                prop.Verify.Value = Aspose.Diagram.BOOL.FALSE
                prop.Verify.Ufe.F = "FALSE"
                prop.LangID.Value = System.Globalization.CultureInfo.CurrentUICulture.LCID
                prop.LangID.Ufe.F = Convert.ToString(prop.LangID.Value)
                prop.Calendar.Value = Aspose.Diagram.CalendarValue.Default
                prop.Calendar.Ufe.F = "0"
                Return CShort(Me._shape.Props.Add(prop))
            End If
        End Function

        Public Overrides Function SectionExists(ByVal section As SectionIndices) As Boolean
            ' Prop, User and Object always exist. A geometry section exists only if its zero-based
            ' index is below GeometryCount. AndAlso binds more tightly than OrElse, so the range
            ' test and the count test apply only to the geometry case.
            Return section = SectionIndices.SectionProp OrElse _
                section = SectionIndices.SectionUser OrElse _
                section = SectionIndices.SectionObject OrElse _
                (section >= SectionIndices.SectionFirstComponent AndAlso section <= SectionIndices.SectionLastComponent) AndAlso section - SectionIndices.SectionFirstComponent < GeometryCount
        End Function

        ''' <summary>
        ''' Sections do not need to be created here, so the call does nothing.
        ''' </summary>
        Public Overrides Sub AddSection(ByVal section As Renvarex.DataAccess.Entities.Diagram.SectionIndices)
            ' NoOp for AsposeDiagram.
        End Sub

        Public Overrides Sub Delete()
            Dim collection As Aspose.Diagram.ShapeCollection = Nothing
            ' A shape inside a group is removed from its parent's Shapes, and a top-level shape
            ' from its page's Shapes.
            If Me._shape.ParentShape IsNot Nothing Then
                collection = Me._shape.ParentShape.Shapes
            Else
                collection = Me._shape.Page.Shapes
            End If
            collection.Remove(Me._shape)
            ' Clearing the fields detaches this wrapper, so any later use of it fails instead of
            ' touching a shape that has been removed.
            Me._shape = Nothing
            Me._page = Nothing
            Me._document = Nothing
        End Sub

        Public Overrides Sub DeleteRow(ByVal section As Renvarex.DataAccess.Entities.Diagram.SectionIndices, ByVal row As Renvarex.DataAccess.Entities.Diagram.RowIndices)
            Try
                Select Case section
                    Case SectionIndices.SectionUser
                        ' The row is resolved in the merged view. If it belongs only to the
                        ' master, a local user row with the same name is created and flagged as
                        ' deleted. The merge lets the last entry for each name win, so the flagged
                        ' local row hides the master row.
                        Dim holder = GetAsposeUserByRowIndex(row)
                        If holder IsNot Nothing Then
                            Dim userName = holder.NameU
                            holder = Me._shape.Users.GetUser(userName)
                            If holder Is Nothing Then
                                holder = New Aspose.Diagram.User()
                                holder.NameU = userName
                                Me._shape.Users.Add(holder)
                            End If
                            holder.Del = Aspose.Diagram.BOOL.TRUE
                        End If
                    Case SectionIndices.SectionProp
                        ' Prop rows are always local, so the resolved row is flagged directly.
                        ' After that it drops out of the filtered view, and later row indices
                        ' shift down by one.
                        GetAsposePropByRowIndex(row).Del = Aspose.Diagram.BOOL.TRUE
                    Case Else
                        ' NoOp
                End Select
            Catch ex As ArgumentOutOfRangeException
                ' NoOp -- already deleted row
            End Try
        End Sub

    End Class

End Namespace
