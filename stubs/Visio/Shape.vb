' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): shapes and their ShapeSheet.
' A page's, master's and document's sheet is a Shape too, as in Visio.

''' <summary>A shape, group, page sheet or document sheet.</summary>
Public Class IVShape

    Friend mApp As Application
    Friend mDoc As Document
    Friend mPage As Page
    Friend mMaster As Master
    Friend mParent As Shape
    Friend mSections As New SortedDictionary(Of Integer, Section)
    Friend mShapes As Shapes
    Friend mID As Integer
    Friend mName As String = ""
    Friend mNameU As String = ""
    Friend mText As String = ""
    Friend mType As Short = VisShapeTypes.visTypeShape
    Friend mOneD As Boolean
    Friend mInstanceOf As Master
    Friend mUniqueID As String = ""
    Friend mFillStyle As String = ""
    Friend mLineStyle As String = ""
    Friend mTextStyle As String = ""
    Friend mLayers As New List(Of String)

    Friend Sub New(ByVal page As Page, ByVal master As Master, ByVal doc As Document)
        mPage = page
        mMaster = master
        mDoc = doc
        If doc IsNot Nothing Then mApp = doc.mApp
        mShapes = New Shapes(CType(Me, Shape))
    End Sub

#Region "Identity"

    Public ReadOnly Property Application As Application
        Get
            Return mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mDoc
        End Get
    End Property

    Public ReadOnly Property ContainingPage As Page
        Get
            Return mPage
        End Get
    End Property

    Public ReadOnly Property ContainingMaster As Master
        Get
            Return mMaster
        End Get
    End Property

    ''' <summary>The group this shape is in; for a top-level shape the sheet of its page or master.</summary>
    Public ReadOnly Property ContainingShape As Shape
        Get
            If mParent IsNot Nothing Then Return mParent
            If mPage IsNot Nothing AndAlso mType <> VisShapeTypes.visTypePage Then Return mPage.PageSheet
            If mMaster IsNot Nothing AndAlso mType <> VisShapeTypes.visTypePage Then Return mMaster.PageSheet
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            Dim owner As Shapes = OwnerShapes()
            If owner Is Nothing Then Return 0
            Return CShort(owner.mList.IndexOf(CType(Me, Shape)) + 1)
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            If mType = VisShapeTypes.visTypeShape AndAlso mShapes.mList.Count > 0 Then Return VisShapeTypes.visTypeGroup
            Return mType
        End Get
    End Property

    Public Property Name As String
        Get
            If mName.Length = 0 Then Return NameID
            Return mName
        End Get
        Set(ByVal value As String)
            If mNameU.Length = 0 OrElse mNameU = mName Then mNameU = If(value, "")
            mName = If(value, "")
            MarkDirty()
        End Set
    End Property

    Public Property NameU As String
        Get
            If mNameU.Length = 0 Then Return Name
            Return mNameU
        End Get
        Set(ByVal value As String)
            mNameU = If(value, "")
            MarkDirty()
        End Set
    End Property

    Public ReadOnly Property NameID As String
        Get
            Return "Sheet." & mID
        End Get
    End Property

    Public Property OneD As Integer
        Get
            Return If(mOneD, -1, 0)
        End Get
        Set(ByVal value As Integer)
            ' Only the flag changes here. No Begin/End cells are made and the document is not
            ' marked unsaved, whereas in Visio a shape made 1-D gains begin and end points.
            mOneD = (value <> 0)
        End Set
    End Property

    Public ReadOnly Property Master As Master
        Get
            Return mInstanceOf
        End Get
    End Property

    Public Property Text As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = If(value, "")
            MarkDirty()
        End Set
    End Property

    Public ReadOnly Property Characters As Characters
        Get
            Return New Characters(CType(Me, Shape))
        End Get
    End Property

    Public Property FillStyle As String
        Get
            Return mFillStyle
        End Get
        Set(ByVal value As String)
            ' Only the style's name is kept here, and the same holds for LineStyle, TextStyle and
            ' Style. No cell takes on the style's formatting and the document is not marked
            ' unsaved. In Visio, setting a style applies its formatting and leaves Document.Saved
            ' False.
            mFillStyle = value
        End Set
    End Property

    Public Property LineStyle As String
        Get
            Return mLineStyle
        End Get
        Set(ByVal value As String)
            mLineStyle = value
        End Set
    End Property

    Public Property TextStyle As String
        Get
            Return mTextStyle
        End Get
        Set(ByVal value As String)
            mTextStyle = value
        End Set
    End Property

    Public Property Style As String
        Get
            Return mFillStyle
        End Get
        Set(ByVal value As String)
            mFillStyle = value
            mLineStyle = value
            mTextStyle = value
        End Set
    End Property

    ''' <summary>The shape's unique id, "{GUID}": visGetGUID gives it or "", visGetOrMakeGUID makes one, visDeleteGUID clears it.</summary>
    Public ReadOnly Property UniqueID(ByVal fUniqueID As Short) As String
        Get
            Select Case fUniqueID
                Case VisUniqueIDArgs.visGetOrMakeGUID
                    If mUniqueID.Length = 0 Then
                        mUniqueID = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
                        MarkDirty()
                    End If
                    Return mUniqueID
                Case VisUniqueIDArgs.visDeleteGUID
                    mUniqueID = ""
                    MarkDirty()
                    Return ""
                Case Else
                    Return mUniqueID
            End Select
        End Get
    End Property

    Public ReadOnly Property Shapes As Shapes
        Get
            Return mShapes
        End Get
    End Property

#End Region

#Region "ShapeSheet"

    Public ReadOnly Property Cells(ByVal localeSpecificCellName As String) As Cell
        Get
            Dim c As Cell = FindCell(localeSpecificCellName, False)
            If c Is Nothing Then Throw CellNames.NoSuchCell(localeSpecificCellName)
            Return c
        End Get
    End Property

    Public ReadOnly Property CellsU(ByVal localeIndependentCellName As String) As Cell
        Get
            Return Cells(localeIndependentCellName)
        End Get
    End Property

    Public ReadOnly Property CellsSRC(ByVal Section As Short, ByVal Row As Short, ByVal Column As Short) As Cell
        Get
            ' Every shape has the first row of the Character and Paragraph sections, as in Visio (see FindCell).
            If (Section = VisSectionIndices.visSectionCharacter OrElse Section = VisSectionIndices.visSectionParagraph) AndAlso Row = 0 AndAlso mType <> VisShapeTypes.visTypePage Then
                Dim sText As Section = GetSection(Section, True)
                If sText.mRows.Count = 0 Then sText.mRows.Add(New Row(sText))
            End If
            Dim s As Section = GetSection(Section, Section = VisSectionIndices.visSectionObject)
            Dim r As Row = Nothing
            If s IsNot Nothing Then r = s.FindRow(Row, True)
            If r Is Nothing Then Throw CellNames.NoSuchCell("section " & Section & " row " & Row)
            Return r.GetCell(Column)
        End Get
    End Property

    Public ReadOnly Property CellsSRCExists(ByVal Section As Short, ByVal Row As Short, ByVal Column As Short, ByVal fExistsLocally As Short) As Short
        Get
            If Section = VisSectionIndices.visSectionObject Then Return -1
            Dim s As Section = GetSection(Section, False)
            If s Is Nothing OrElse s.FindRow(Row, False) Is Nothing Then Return 0
            Return -1
        End Get
    End Property

    Public ReadOnly Property CellExists(ByVal localeSpecificCellName As String, ByVal fExistsLocally As Short) As Short
        Get
            ' fExistsLocally is ignored here and in CellsSRCExists, SectionExists and RowExists,
            ' so the answer is the same whatever the flag. In Visio a nonzero flag counts only
            ' what the shape defines locally, not what it inherits from a master or style.
            Return If(FindCell(localeSpecificCellName, False) IsNot Nothing, CShort(-1), CShort(0))
        End Get
    End Property

    Public ReadOnly Property CellExistsU(ByVal localeIndependentCellName As String, ByVal fExistsLocally As Short) As Short
        Get
            Return CellExists(localeIndependentCellName, fExistsLocally)
        End Get
    End Property

    Public ReadOnly Property Section(ByVal Index As Short) As Section
        Get
            Dim s As Section = GetSection(Index, Index = VisSectionIndices.visSectionObject)
            If s Is Nothing Then Throw CellNames.NoSuchCell("section " & Index)
            Return s
        End Get
    End Property

    Public ReadOnly Property SectionExists(ByVal Section As Short, ByVal fExistsLocally As Short) As Short
        Get
            If Section = VisSectionIndices.visSectionObject Then Return -1
            Return If(GetSection(Section, False) IsNot Nothing, CShort(-1), CShort(0))
        End Get
    End Property

    Public ReadOnly Property RowExists(ByVal Section As Short, ByVal Row As Short, ByVal fExistsLocally As Short) As Short
        Get
            Dim s As Section = GetSection(Section, False)
            If s Is Nothing Then Return 0
            If s.IsFixed Then Return -1
            Return If(s.FindRow(Row, False) IsNot Nothing, CShort(-1), CShort(0))
        End Get
    End Property

    Public ReadOnly Property RowCount(ByVal Section As Short) As Short
        Get
            Dim s As Section = GetSection(Section, False)
            If s Is Nothing Then Return 0
            Return CShort(s.mRows.Count)
        End Get
    End Property

    Public ReadOnly Property GeometryCount As Short
        Get
            Dim n As Short = 0
            For Each k As Integer In mSections.Keys
                If k >= VisSectionIndices.visSectionFirstComponent AndAlso k <= VisSectionIndices.visSectionLastComponent Then n += 1S
            Next
            Return n
        End Get
    End Property

    Public ReadOnly Property RowsCellCount(ByVal Section As Short, ByVal Row As Short) As Short
        Get
            Return CShort(Me.Section(Section).Row(Row).mCells.Count)
        End Get
    End Property

    Public ReadOnly Property RowType(ByVal Section As Short, ByVal Row As Short) As Short
        Get
            Return Me.Section(Section).Row(Row).mRowType
        End Get
    End Property

    ''' <summary>Adds a section; for a geometry section asked as visSectionFirstComponent + n it adds the next one free.</summary>
    Public Function AddSection(ByVal Section As Short) As Short
        Dim intSection As Integer = Section
        If intSection >= VisSectionIndices.visSectionFirstComponent AndAlso intSection <= VisSectionIndices.visSectionLastComponent Then
            intSection = VisSectionIndices.visSectionFirstComponent
            While mSections.ContainsKey(intSection)
                intSection += 1
            End While
        End If
        GetSection(intSection, True)
        MarkDirty()
        Return CShort(intSection)
    End Function

    Public Sub DeleteSection(ByVal Section As Short)
        If mSections.Remove(Section) Then MarkDirty()
    End Sub

    ''' <summary>Adds an unnamed row at the index (visRowLast: at the end) and returns its index.</summary>
    Public Function AddRow(ByVal Section As Short, ByVal Row As Short, ByVal RowTag As Short) As Short
        Return InsertRow(Section, Row, "", RowTag)
    End Function

    Public Function AddRows(ByVal Section As Short, ByVal Row As Short, ByVal RowTag As Short, ByVal RowCount As Short) As Short
        Dim intFirst As Short = InsertRow(Section, Row, "", RowTag)
        For i As Integer = 2 To RowCount
            InsertRow(Section, CShort(intFirst + i - 1), "", RowTag)
        Next
        Return intFirst
    End Function

    ''' <summary>Adds a named row at the end of the section and returns its index.</summary>
    Public Function AddNamedRow(ByVal Section As Short, ByVal RowName As String, ByVal RowTag As Short) As Short
        Dim s As Section = GetSection(Section, False)
        If s IsNot Nothing AndAlso s.FindNamedRow(RowName) IsNot Nothing Then
            Throw New System.Runtime.InteropServices.COMException("Row name already exists: " & RowName, -2032464561)
        End If
        Return InsertRow(Section, VisRowIndices.visRowLast, RowName, RowTag)
    End Function

    Friend Function InsertRow(ByVal section As Integer, ByVal row As Integer, ByVal name As String, ByVal rowTag As Short) As Short
        Dim s As Section = GetSection(section, True)
        If s.IsFixed Then Return CShort(s.FindRow(row, True).Index)
        Dim r As New Row(s)
        r.mName = If(name, "")
        r.mRowType = rowTag
        If row < 0 OrElse row >= s.mRows.Count Then
            s.mRows.Add(r)
        Else
            s.mRows.Insert(row, r)
        End If
        MarkDirty()
        Return r.Index
    End Function

    Public Sub DeleteRow(ByVal Section As Short, ByVal Row As Short)
        Dim s As Section = GetSection(Section, False)
        If s Is Nothing OrElse s.IsFixed Then Return
        Dim r As Row = s.FindRow(Row, False)
        If r Is Nothing Then Return
        s.mRows.Remove(r)
        If s.mRows.Count = 0 Then mSections.Remove(Section)
        MarkDirty()
    End Sub

    Friend Function GetSection(ByVal index As Integer, ByVal create As Boolean) As Section
        Dim s As Section = Nothing
        If Not mSections.TryGetValue(index, s) AndAlso create Then
            s = New Section(CType(Me, Shape), CShort(index))
            mSections(index) = s
        End If
        Return s
    End Function

    ''' <summary>The cell of the name, or Nothing; object-section cells always exist, others when their row does.</summary>
    Friend Function FindCell(ByVal name As String, ByVal createRow As Boolean) As Cell
        Dim intSection, intRow As Integer
        Dim strRowName As String = Nothing
        Dim intColumn As Short
        If Not CellNames.Locate(name, intSection, intRow, strRowName, intColumn) Then Return Nothing
        ' Every shape has the first row of the Character and Paragraph sections, as in Visio.
        If (intSection = VisSectionIndices.visSectionCharacter OrElse intSection = VisSectionIndices.visSectionParagraph) AndAlso intRow = 0 AndAlso mType <> VisShapeTypes.visTypePage Then
            Dim sText As Section = GetSection(intSection, True)
            If sText.mRows.Count = 0 Then sText.mRows.Add(New Row(sText))
        End If
        Dim s As Section = GetSection(intSection, intSection = VisSectionIndices.visSectionObject OrElse createRow)
        If s Is Nothing Then Return Nothing
        Dim r As Row
        If strRowName IsNot Nothing Then
            r = s.FindNamedRow(strRowName)
            If r Is Nothing AndAlso createRow Then r = s.mRows(InsertRow(intSection, -1, strRowName, 0))
        Else
            r = s.FindRow(intRow, s.IsFixed)
        End If
        If r Is Nothing Then Return Nothing
        Return r.GetCell(intColumn)
    End Function

#End Region

#Region "Connections"

    ''' <summary>The connections made from this shape (it is their FromSheet).</summary>
    Public ReadOnly Property Connects As Connects
        Get
            Return New Connects(RootConnects().FindAll(Function(c) c.mFromSheet Is Me))
        End Get
    End Property

    ''' <summary>The connections made to this shape (it is their ToSheet).</summary>
    Public ReadOnly Property FromConnects As Connects
        Get
            Return New Connects(RootConnects().FindAll(Function(c) c.mToSheet Is Me))
        End Get
    End Property

    Friend Function RootConnects() As List(Of Connect)
        If mPage IsNot Nothing Then Return mPage.mConnects
        If mMaster IsNot Nothing Then Return mMaster.mConnects
        Return New List(Of Connect)
    End Function

    Friend Sub AddConnect(ByVal fromCell As Cell, ByVal toSheet As Shape, ByVal toPart As Integer, ByVal toCell As Cell)
        Dim list As List(Of Connect) = RootConnects()
        Dim intFromPart As Integer = VisFromParts.visFromNone
        Select Case fromCell.Name.ToUpperInvariant()
            Case "BEGINX", "BEGINY" : intFromPart = VisFromParts.visBegin
            Case "ENDX", "ENDY" : intFromPart = VisFromParts.visEnd
            Case Else
                If fromCell.Section = VisSectionIndices.visSectionControls Then intFromPart = VisFromParts.visControlPoint + fromCell.Row
        End Select
        Dim old As Connect = list.Find(Function(c) c.mFromSheet Is Me AndAlso c.mFromPart = intFromPart)
        If old IsNot Nothing Then
            list.Remove(old)
            mApp?.FireEvent(VisEventCodes.visEvtDel + VisEventCodes.visEvtConnect, mDoc, New Connects(New List(Of Connect) From {old}), Nothing)
        End If
        Dim cnx As New Connect(CType(Me, Shape), intFromPart, fromCell, toSheet, toPart, toCell)
        list.Add(cnx)
        ' The glued end moves onto the target.
        Try
            Dim dblX As Double = toSheet.PinOnPage(True)
            Dim dblY As Double = toSheet.PinOnPage(False)
            If toCell IsNot Nothing AndAlso toCell.Section = VisSectionIndices.visSectionConnectionPts Then
                dblX = dblX - toSheet.Cells("LocPinX").ResultIU + toCell.mRow.GetCell(0).ResultIU
                dblY = dblY - toSheet.Cells("LocPinY").ResultIU + toCell.mRow.GetCell(1).ResultIU
            End If
            If intFromPart = VisFromParts.visBegin Then
                Cells("BeginX").mFormula = CellValue.FormatNumber(dblX) & " in"
                Cells("BeginY").mFormula = CellValue.FormatNumber(dblY) & " in"
            ElseIf intFromPart = VisFromParts.visEnd Then
                Cells("EndX").mFormula = CellValue.FormatNumber(dblX) & " in"
                Cells("EndY").mFormula = CellValue.FormatNumber(dblY) & " in"
            End If
        Catch ex As Exception
        End Try
        MarkDirty()
        mApp?.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtConnect, mDoc, New Connects(New List(Of Connect) From {cnx}), Nothing)
    End Sub

    ''' <summary>Removes the connection of the end whose cell is given (BeginX/Y, EndX/Y), telling the advised sinks.</summary>
    Friend Sub Unglue(ByVal fromCell As Cell)
        Dim intFromPart As Integer
        Select Case fromCell.Name.ToUpperInvariant()
            Case "BEGINX", "BEGINY" : intFromPart = VisFromParts.visBegin
            Case "ENDX", "ENDY" : intFromPart = VisFromParts.visEnd
            Case Else : Return
        End Select
        Dim list As List(Of Connect) = RootConnects()
        Dim old As Connect = list.Find(Function(c) c.mFromSheet Is Me AndAlso c.mFromPart = intFromPart)
        If old Is Nothing Then Return
        list.Remove(old)
        mApp?.FireEvent(VisEventCodes.visEvtDel + VisEventCodes.visEvtConnect, mDoc, New Connects(New List(Of Connect) From {old}), Nothing)
    End Sub

    Friend Function PinOnPage(ByVal x As Boolean) As Double
        Dim dbl As Double = Cells(If(x, "PinX", "PinY")).ResultIU
        Dim p As Shape = mParent
        While p IsNot Nothing
            dbl = dbl - p.Cells(If(x, "LocPinX", "LocPinY")).ResultIU + p.Cells(If(x, "PinX", "PinY")).ResultIU
            p = p.mParent
        End While
        Return dbl
    End Function

    ''' <summary>
    ''' Flags is ignored and only the distance between the two pins is measured, while Visio
    ''' measures between the shapes' outlines and gives 0 for shapes that overlap. For example, pins
    ''' at (1, 1) and (4, 5) on the page give Sqrt(9 + 16) = 5 here.
    ''' </summary>
    Public Function DistanceFrom(ByVal OtherShape As Shape, ByVal Flags As Short) As Double
        Dim dx As Double = PinOnPage(True) - OtherShape.PinOnPage(True)
        Dim dy As Double = PinOnPage(False) - OtherShape.PinOnPage(False)
        Return Math.Sqrt(dx * dx + dy * dy)
    End Function

#End Region

#Region "Hyperlinks, layers"

    Public ReadOnly Property Hyperlinks As Hyperlinks
        Get
            Return New Hyperlinks(CType(Me, Shape))
        End Get
    End Property

    ''' <summary>The shape's first hyperlink; a shape with none throws, as in Visio.</summary>
    Public ReadOnly Property Hyperlink As Hyperlink
        Get
            Dim s As Section = GetSection(VisSectionIndices.visSectionHyperlink, False)
            If s Is Nothing OrElse s.mRows.Count = 0 Then Throw New System.Runtime.InteropServices.COMException("The shape has no hyperlink.", -2032465765)
            Return New Hyperlink(s.mRows(0))
        End Get
    End Property

    ''' <summary>The shape's hyperlink, added when it has none (an existing one is returned, as in Visio).</summary>
    Public Function AddHyperlink() As Hyperlink
        Dim s As Section = GetSection(VisSectionIndices.visSectionHyperlink, False)
        If s IsNot Nothing AndAlso s.mRows.Count > 0 Then Return New Hyperlink(s.mRows(0))
        Return Hyperlinks.Add()
    End Function

    Public ReadOnly Property LayerCount As Short
        Get
            Return CShort(mLayers.Count)
        End Get
    End Property

    Public ReadOnly Property Layer(ByVal Index As Short) As Layer
        Get
            Dim sheet As Shape = If(mPage IsNot Nothing, mPage.PageSheet, mMaster?.PageSheet)
            If sheet Is Nothing Then Return Nothing
            Return New Layers(sheet).Item(mLayers(Index - 1))
        End Get
    End Property

#End Region

#Region "Changing shapes"

    Public Sub Delete()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing Then Return
        mApp?.FireEvent(VisEventCodes.visEvtDel + VisEventCodes.visEvtShape, mDoc, Me, Nothing)
        Dim list As List(Of Connect) = RootConnects()
        Dim gone As List(Of Connect) = list.FindAll(Function(c) c.mFromSheet Is Me OrElse c.mToSheet Is Me)
        If gone.Count > 0 Then
            list.RemoveAll(Function(c) gone.Contains(c))
            mApp?.FireEvent(VisEventCodes.visEvtDel + VisEventCodes.visEvtConnect, mDoc, New Connects(gone), Nothing)
        End If
        owner.mList.Remove(CType(Me, Shape))
        MarkDirty()
        mApp?.FireEvent(VisEventCodes.visEvtCodeShapeDelete, mDoc, Me, Nothing)
        If mApp IsNot Nothing Then mApp.ForgetSelected(CType(Me, Shape))
    End Sub

    Friend Function OwnerShapes() As Shapes
        If mParent IsNot Nothing Then Return mParent.mShapes
        If mType = VisShapeTypes.visTypePage Then Return Nothing
        If mPage IsNot Nothing Then Return mPage.Shapes
        If mMaster IsNot Nothing Then Return mMaster.Shapes
        Return Nothing
    End Function

    Public Sub BringToFront()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing Then Return
        owner.mList.Remove(CType(Me, Shape))
        owner.mList.Add(CType(Me, Shape))
        MarkDirty()
    End Sub

    Public Sub SendToBack()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing Then Return
        owner.mList.Remove(CType(Me, Shape))
        owner.mList.Insert(0, CType(Me, Shape))
        MarkDirty()
    End Sub

    Public Sub BringForward()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing Then Return
        Dim i As Integer = owner.mList.IndexOf(CType(Me, Shape))
        If i < owner.mList.Count - 1 Then
            owner.mList.RemoveAt(i)
            owner.mList.Insert(i + 1, CType(Me, Shape))
        End If
        MarkDirty()
    End Sub

    Public Sub SendBackward()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing Then Return
        Dim i As Integer = owner.mList.IndexOf(CType(Me, Shape))
        If i > 0 Then
            owner.mList.RemoveAt(i)
            owner.mList.Insert(i - 1, CType(Me, Shape))
        End If
        MarkDirty()
    End Sub

    ''' <summary>Puts the shape into a new group of its own and returns the group.</summary>
    Public Function Group() As Shape
        Dim sel As New Selection(mPage)
        sel.mShapes.Add(CType(Me, Shape))
        Return sel.Group()
    End Function

    ''' <summary>Moves the group's shapes up to its container and deletes the group.</summary>
    Public Sub Ungroup()
        Dim owner As Shapes = OwnerShapes()
        If owner Is Nothing OrElse mShapes.mList.Count = 0 Then Return
        ' Each child's pin gets the group's bottom-left corner added to it, but the group's Angle
        ' and flips are left out. Children of a rotated or flipped group therefore land unrotated
        ' here, unlike in Visio.
        Dim dx As Double = Cells("PinX").ResultIU - Cells("LocPinX").ResultIU
        Dim dy As Double = Cells("PinY").ResultIU - Cells("LocPinY").ResultIU
        Dim i As Integer = owner.mList.IndexOf(CType(Me, Shape))
        For Each child As Shape In mShapes.mList.ToArray()
            child.Cells("PinX").ResultIU = child.Cells("PinX").ResultIU + dx
            child.Cells("PinY").ResultIU = child.Cells("PinY").ResultIU + dy
            child.mParent = mParent
            i += 1
            owner.mList.Insert(i, child)
        Next
        mShapes.mList.Clear()
        owner.mList.Remove(CType(Me, Shape))
        MarkDirty()
    End Sub

    ''' <summary>Drops a master or a copy of a shape into this group.</summary>
    Public Function Drop(ByVal ObjectToDrop As Object, ByVal xPos As Double, ByVal yPos As Double) As Shape
        Return mShapes.DropInto(ObjectToDrop, xPos, yPos)
    End Function

    Public Function DrawRectangle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Shape
        Return mShapes.AddRectangle(x1, y1, x2, y2)
    End Function

    Public Function Duplicate() As Shape
        Dim owner As Shapes = OwnerShapes()
        Dim shp As Shape = CType(Me, Shape).CopyTo(mPage, mMaster, mDoc, mParent)
        owner.Adopt(shp, True)
        Return shp
    End Function

#End Region

#Region "Inside the stand-in"

    Friend Sub MarkDirty()
        If mDoc IsNot Nothing Then mDoc.mSaved = False
    End Sub

    Friend Sub RaiseCellChanged(ByVal c As Cell)
        If mApp IsNot Nothing AndAlso mDoc IsNot Nothing Then mApp.FireEvent(VisEventCodes.visEvtMod + VisEventCodes.visEvtCell, mDoc, c, Nothing)
    End Sub

    ''' <summary>A deep copy (sections, text, sub-shapes) for another container; no unique id, no ID yet.</summary>
    Friend Function CopyTo(ByVal page As Page, ByVal master As Master, ByVal doc As Document, ByVal parent As Shape) As Shape
        Dim shp As New Shape(page, master, doc)
        shp.mParent = parent
        shp.mName = mName
        shp.mNameU = mNameU
        shp.mText = mText
        shp.mType = mType
        shp.mOneD = mOneD
        shp.mInstanceOf = mInstanceOf
        shp.mFillStyle = mFillStyle
        shp.mLineStyle = mLineStyle
        shp.mTextStyle = mTextStyle
        shp.mLayers.AddRange(mLayers)
        CopySheetTo(shp)
        For Each child As Shape In mShapes.mList
            shp.mShapes.mList.Add(child.CopyTo(page, master, doc, shp))
        Next
        Return shp
    End Function

    Friend Sub CopySheetTo(ByVal shp As Shape)
        For Each kv As KeyValuePair(Of Integer, Section) In mSections
            Dim s As Section = shp.GetSection(kv.Key, True)
            For Each r As Row In kv.Value.mRows
                Dim rNew As New Row(s)
                rNew.mName = r.mName
                rNew.mFixedIndex = r.mFixedIndex
                rNew.mRowType = r.mRowType
                s.mRows.Add(rNew)
                For Each c As Cell In r.mCells.Values
                    rNew.GetCell(c.mColumn).mFormula = c.mFormula
                Next
            Next
        Next
    End Sub

    ''' <summary>Every shape of the page or master whose sheet this is.</summary>
    Friend Function AllShapesOfOwner() As IEnumerable(Of Shape)
        If mPage IsNot Nothing Then Return mPage.PageSheet.AllShapes()
        If mMaster IsNot Nothing Then Return mMaster.PageSheet.AllShapes()
        Return AllShapes()
    End Function

    ''' <summary>This shape and every shape inside it, depth first.</summary>
    Friend Iterator Function AllShapes() As IEnumerable(Of Shape)
        For Each child As Shape In mShapes.mList
            Yield child
            For Each inner As Shape In child.AllShapes()
                Yield inner
            Next
        Next
    End Function

#End Region

End Class

Public Class Shape
    Inherits IVShape
    Friend Sub New(ByVal page As Page, ByVal master As Master, ByVal doc As Document)
        MyBase.New(page, master, doc)
    End Sub
End Class

''' <summary>The shapes of a page, master or group.</summary>
Public Class IVShapes
    Implements IEnumerable

    Friend mList As New List(Of Shape)
    Friend mGroup As Shape
    Friend mPage As Page
    Friend mMaster As Master

    Friend Sub New(ByVal group As Shape)
        mGroup = group
    End Sub

    Friend Sub New(ByVal page As Page, ByVal master As Master)
        mPage = page
        mMaster = master
    End Sub

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return Document?.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            If mGroup IsNot Nothing Then Return mGroup.mDoc
            If mPage IsNot Nothing Then Return mPage.mDoc
            If mMaster IsNot Nothing Then Return mMaster.mDoc
            Return Nothing
        End Get
    End Property

    ''' <summary>A shape by 1-based index or by Name/NameU.</summary>
    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Shape
        Get
            If TypeOf NameOrIndex Is String Then
                Dim strName As String = CStr(NameOrIndex)
                For Each shp As Shape In mList
                    If String.Equals(shp.Name, strName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(shp.NameU, strName, StringComparison.OrdinalIgnoreCase) Then Return shp
                Next
                For Each shp As Shape In mList
                    If String.Equals(shp.NameID, strName, StringComparison.OrdinalIgnoreCase) Then Return shp
                Next
                ' "ThePage" is the page's (or master's) own sheet, as in Visio.
                If mGroup Is Nothing AndAlso String.Equals(strName, "ThePage", StringComparison.OrdinalIgnoreCase) Then Return If(mPage IsNot Nothing, mPage.PageSheet, mMaster.PageSheet)
                ' A unique ID "{GUID}" is looked up as one; a miss is a bad index, as for ItemFromID.
                If strName.StartsWith("{") Then Return ItemFromUniqueID(strName)
                Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
            End If
            Dim i As Integer = Convert.ToInt32(NameOrIndex)
            If i < 1 OrElse i > mList.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid index.", -2032465756)
            Return mList(i - 1)
        End Get
    End Property

    Public ReadOnly Property ItemU(ByVal NameOrIndex As Object) As Shape
        Get
            Return Item(NameOrIndex)
        End Get
    End Property

    ''' <summary>A shape by ID, looked for in groups too.</summary>
    Public ReadOnly Property ItemFromID(ByVal nID As Integer) As Shape
        Get
            For Each shp As Shape In mList
                If shp.mID = nID Then Return shp
                For Each inner As Shape In shp.AllShapes()
                    If inner.mID = nID Then Return inner
                Next
            Next
            Throw New System.Runtime.InteropServices.COMException("Invalid index.", -2032465756)
        End Get
    End Property

    Public ReadOnly Property ItemFromUniqueID(ByVal uniqueID As String) As Shape
        Get
            For Each shp As Shape In mList
                If String.Equals(shp.mUniqueID, uniqueID, StringComparison.OrdinalIgnoreCase) Then Return shp
                For Each inner As Shape In shp.AllShapes()
                    If String.Equals(inner.mUniqueID, uniqueID, StringComparison.OrdinalIgnoreCase) Then Return inner
                Next
            Next
            Throw New System.Runtime.InteropServices.COMException("Invalid index.", -2032465756)
        End Get
    End Property

    ''' <summary>As Visio's, walks the live collection by index: a shape deleted on the way moves the next one into its place.</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return LiveShapes().GetEnumerator()
    End Function

    Private Iterator Function LiveShapes() As IEnumerable(Of Shape)
        Dim intIndex As Integer = 0
        Do While intIndex < mList.Count
            Yield mList(intIndex)
            intIndex += 1
        Loop
    End Function

    Friend Function OwnerPage() As Page
        If mGroup IsNot Nothing Then Return mGroup.mPage
        Return mPage
    End Function

    Friend Function OwnerMaster() As Master
        If mGroup IsNot Nothing Then Return mGroup.mMaster
        Return mMaster
    End Function

    Friend Function NextID() As Integer
        Dim p As Page = OwnerPage()
        If p IsNot Nothing Then
            p.mNextID += 1
            Return p.mNextID
        End If
        Dim m As Master = OwnerMaster()
        If m IsNot Nothing Then
            m.mNextID += 1
            Return m.mNextID
        End If
        Return 1
    End Function

    ''' <summary>Takes a new shape in: gives it and its sub-shapes IDs and a name, tells the advised sinks.</summary>
    Friend Sub Adopt(ByVal shp As Shape, ByVal fireAdded As Boolean)
        shp.mParent = mGroup
        shp.mID = NextID()
        For Each inner As Shape In shp.AllShapes()
            inner.mID = NextID()
        Next
        If shp.mName.Length > 0 Then
            Dim strBase As String = shp.mName
            Dim intDot As Integer = strBase.LastIndexOf("."c)
            If intDot > 0 AndAlso Integer.TryParse(strBase.Substring(intDot + 1), Nothing) Then strBase = strBase.Substring(0, intDot)
            If NameTaken(strBase) Then
                shp.mName = strBase & "." & shp.mID
                shp.mNameU = shp.mName
            Else
                shp.mName = strBase
                shp.mNameU = strBase
            End If
        End If
        mList.Add(shp)
        shp.MarkDirty()
        If fireAdded AndAlso shp.mApp IsNot Nothing Then shp.mApp.FireEvent(VisEventCodes.visEvtAdd + VisEventCodes.visEvtShape, shp.mDoc, shp, Nothing)
    End Sub

    Private Function NameTaken(ByVal name As String) As Boolean
        Dim p As Page = OwnerPage()
        Dim all As IEnumerable(Of Shape)
        If p IsNot Nothing Then
            all = p.PageSheet.AllShapes()
        ElseIf OwnerMaster() IsNot Nothing Then
            all = OwnerMaster().PageSheet.AllShapes()
        Else
            all = mList
        End If
        For Each s As Shape In all
            If String.Equals(s.mName, name, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Friend Function NewShape() As Shape
        Dim doc As Document = Document
        Return New Shape(OwnerPage(), OwnerMaster(), doc)
    End Function

    ''' <summary>Drops a master (an instance copying its shapes) or a copy of a shape at x, y (inches).</summary>
    Friend Function DropInto(ByVal objectToDrop As Object, ByVal x As Double, ByVal y As Double) As Shape
        Dim doc As Document = Document
        Dim shp As Shape
        Dim mst As Master = TryCast(objectToDrop, Master)
        If mst IsNot Nothing Then
            ' A master from another document (a stencil) is copied into this document first.
            If mst.mDoc IsNot doc AndAlso doc IsNot Nothing Then mst = doc.Masters.Import(mst)
            If mst.Shapes.mList.Count = 1 Then
                shp = mst.Shapes.mList(0).CopyTo(OwnerPage(), OwnerMaster(), doc, mGroup)
            Else
                shp = NewShape()
                shp.mParent = mGroup
                mst.PageSheet.CopySheetTo(shp)
                For Each child As Shape In mst.Shapes.mList
                    shp.mShapes.mList.Add(child.CopyTo(OwnerPage(), OwnerMaster(), doc, shp))
                Next
            End If
            shp.mInstanceOf = mst
            shp.mName = mst.NameU
            shp.mNameU = mst.NameU
        Else
            Dim src As Shape = TryCast(objectToDrop, Shape)
            If src Is Nothing Then Throw New ArgumentException("Drop needs a Master or a Shape.")
            shp = src.CopyTo(OwnerPage(), OwnerMaster(), doc, mGroup)
        End If
        shp.Cells("PinX").mFormula = CellValue.FormatNumber(x) & " in"
        shp.Cells("PinY").mFormula = CellValue.FormatNumber(y) & " in"
        ' The layers the dropped shape belongs to are added to the page (or master) it lands on.
        Dim sheet As Shape = If(OwnerPage() IsNot Nothing, OwnerPage().PageSheet, OwnerMaster()?.PageSheet)
        If sheet IsNot Nothing Then shp.mLayers.ForEach(Sub(strLayer) Call New Layers(sheet).Add(strLayer))
        Adopt(shp, True)
        Return shp
    End Function

    Friend Function AddRectangle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Shape
        Dim shp As Shape = NewShape()
        Dim w As Double = Math.Abs(x2 - x1)
        Dim h As Double = Math.Abs(y2 - y1)
        shp.Cells("Width").mFormula = CellValue.FormatNumber(w) & " in"
        shp.Cells("Height").mFormula = CellValue.FormatNumber(h) & " in"
        shp.Cells("PinX").mFormula = CellValue.FormatNumber((x1 + x2) / 2) & " in"
        shp.Cells("PinY").mFormula = CellValue.FormatNumber((y1 + y2) / 2) & " in"
        shp.Cells("LocPinX").mFormula = CellValue.FormatNumber(w / 2) & " in"
        shp.Cells("LocPinY").mFormula = CellValue.FormatNumber(h / 2) & " in"
        Dim intGeom As Short = shp.AddSection(VisSectionIndices.visSectionFirstComponent)
        shp.AddRow(intGeom, 0, VisRowTags.visTagComponent)
        ' As Visio draws a rectangle: a MoveTo at its origin (row 1), then four LineTo rows round its corners (rows 2 to 5).
        Dim dblCorners As Double(,) = {{0, 0}, {w, 0}, {w, h}, {0, h}, {0, 0}}
        For intCorner As Integer = 0 To 4
            Dim r As Row = shp.Section(intGeom).Row(shp.AddRow(intGeom, VisRowIndices.visRowLast, If(intCorner = 0, VisRowTags.visTagMoveTo, VisRowTags.visTagLineTo)))
            r.GetCell(VisCellIndices.visX).mFormula = CellValue.FormatNumber(dblCorners(intCorner, 0)) & " in"
            r.GetCell(VisCellIndices.visY).mFormula = CellValue.FormatNumber(dblCorners(intCorner, 1)) & " in"
        Next
        Adopt(shp, True)
        Return shp
    End Function

End Class

Public Class Shapes
    Inherits IVShapes
    Friend Sub New(ByVal group As Shape)
        MyBase.New(group)
    End Sub
    Friend Sub New(ByVal page As Page, ByVal master As Master)
        MyBase.New(page, master)
    End Sub
End Class

''' <summary>Glue between two shapes: from a 1-D shape's end (or control point) to a shape or its connection point.</summary>
Public Class IVConnect

    Friend mFromSheet As Shape
    Friend mFromPart As Integer
    Friend mFromCell As Cell
    Friend mToSheet As Shape
    Friend mToPart As Integer
    Friend mToCell As Cell

    Friend Sub New(ByVal fromSheet As Shape, ByVal fromPart As Integer, ByVal fromCell As Cell, ByVal toSheet As Shape, ByVal toPart As Integer, ByVal toCell As Cell)
        mFromSheet = fromSheet
        mFromPart = fromPart
        mFromCell = fromCell
        mToSheet = toSheet
        mToPart = toPart
        mToCell = toCell
    End Sub

    Public ReadOnly Property FromSheet As Shape
        Get
            Return mFromSheet
        End Get
    End Property

    Public ReadOnly Property ToSheet As Shape
        Get
            Return mToSheet
        End Get
    End Property

    Public ReadOnly Property FromPart As Short
        Get
            Return CShort(mFromPart)
        End Get
    End Property

    Public ReadOnly Property ToPart As Short
        Get
            Return CShort(mToPart)
        End Get
    End Property

    Public ReadOnly Property FromCell As Cell
        Get
            Return mFromCell
        End Get
    End Property

    Public ReadOnly Property ToCell As Cell
        Get
            Return mToCell
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mFromSheet.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return mFromSheet.mDoc
        End Get
    End Property

    Public ReadOnly Property ContainingPage As Page
        Get
            Return mFromSheet.mPage
        End Get
    End Property

End Class

Public Class Connect
    Inherits IVConnect
    Friend Sub New(ByVal fromSheet As Shape, ByVal fromPart As Integer, ByVal fromCell As Cell, ByVal toSheet As Shape, ByVal toPart As Integer, ByVal toCell As Cell)
        MyBase.New(fromSheet, fromPart, fromCell, toSheet, toPart, toCell)
    End Sub
End Class

''' <summary>A set of connections (a shape's, or the subject of a connection event).</summary>
Public Class IVConnects
    Implements IEnumerable

    Friend mList As List(Of Connect)

    Friend Sub New(ByVal list As List(Of Connect))
        mList = list
    End Sub

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mList.Count)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Connect
        Get
            If Index < 1 OrElse Index > mList.Count Then Throw New System.Runtime.InteropServices.COMException("Invalid parameter.", -2032465751)
            Return mList(Index - 1)
        End Get
    End Property

    Public ReadOnly Property FromSheet As Shape
        Get
            If mList.Count = 0 Then Return Nothing
            Return mList(0).mFromSheet
        End Get
    End Property

    Public ReadOnly Property ToSheet As Shape
        Get
            If mList.Count = 0 Then Return Nothing
            Return mList(0).mToSheet
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            If mList.Count = 0 Then Return Nothing
            Return mList(0).mFromSheet.mApp
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            If mList.Count = 0 Then Return Nothing
            Return mList(0).mFromSheet.mDoc
        End Get
    End Property

    Public ReadOnly Property ContainingPage As Page
        Get
            If mList.Count = 0 Then Return Nothing
            Return mList(0).mFromSheet.mPage
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mList.ToArray().GetEnumerator()
    End Function

End Class

Public Class Connects
    Inherits IVConnects
    Friend Sub New(ByVal list As List(Of Connect))
        MyBase.New(list)
    End Sub
End Class

''' <summary>A hyperlink: a row of the shape's Hyperlink section.</summary>
Public Class IVHyperlink

    Friend mRow As Row

    Friend Sub New(ByVal row As Row)
        mRow = row
    End Sub

    Private Property Value(ByVal column As Short) As String
        Get
            Return mRow.GetCell(column).ResultStr(VisUnitCodes.visNoCast)
        End Get
        Set(ByVal v As String)
            mRow.GetCell(column).SetFormula("""" & If(v, "").Replace("""", """""") & """")
        End Set
    End Property

    Public Property Address As String
        Get
            Return Value(VisCellIndices.visHLinkAddress)
        End Get
        Set(ByVal v As String)
            Value(VisCellIndices.visHLinkAddress) = v
        End Set
    End Property

    Public Property SubAddress As String
        Get
            Return Value(VisCellIndices.visHLinkSubAddress)
        End Get
        Set(ByVal v As String)
            Value(VisCellIndices.visHLinkSubAddress) = v
        End Set
    End Property

    Public Property Description As String
        Get
            Return Value(VisCellIndices.visHLinkDescription)
        End Get
        Set(ByVal v As String)
            Value(VisCellIndices.visHLinkDescription) = v
        End Set
    End Property

    Public Property ExtraInfo As String
        Get
            Return Value(VisCellIndices.visHLinkExtraInfo)
        End Get
        Set(ByVal v As String)
            Value(VisCellIndices.visHLinkExtraInfo) = v
        End Set
    End Property

    Public Property Frame As String
        Get
            Return Value(VisCellIndices.visHLinkFrame)
        End Get
        Set(ByVal v As String)
            Value(VisCellIndices.visHLinkFrame) = v
        End Set
    End Property

    Public Property NewWindow As Integer
        Get
            Return If(mRow.GetCell(VisCellIndices.visHLinkNewWin).ResultIU <> 0, -1, 0)
        End Get
        Set(ByVal v As Integer)
            mRow.GetCell(VisCellIndices.visHLinkNewWin).SetFormula(If(v <> 0, "TRUE", "FALSE"))
        End Set
    End Property

    Public Property IsDefaultLink As Integer
        Get
            Return If(mRow.GetCell(VisCellIndices.visHLinkDefault).ResultIU <> 0, -1, 0)
        End Get
        Set(ByVal v As Integer)
            mRow.GetCell(VisCellIndices.visHLinkDefault).SetFormula(If(v <> 0, "TRUE", "FALSE"))
        End Set
    End Property

    Public Property Name As String
        Get
            Return mRow.Name
        End Get
        Set(ByVal v As String)
            mRow.Name = v
        End Set
    End Property

    Public ReadOnly Property NameU As String
        Get
            Return mRow.Name
        End Get
    End Property

    Public ReadOnly Property Row As Short
        Get
            Return mRow.Index
        End Get
    End Property

    Public ReadOnly Property Shape As Shape
        Get
            Return mRow.Shape
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mRow.Shape.Application
        End Get
    End Property

    Public Sub Delete()
        mRow.Shape.DeleteRow(VisSectionIndices.visSectionHyperlink, mRow.Index)
    End Sub

    ''' <summary>As Visio follows a link: a drawing (the shape's own when there is no address; a relative address is
    ''' taken from the shape's drawing's folder) is opened, or its window activated, on the page the sub-address names
    ''' ("page" or "page/shape"); any other address goes to the desktop's opener (xdg-open). A file that is not there
    ''' fails the link.</summary>
    Public Sub Follow()
        Dim doc As Document = mRow.Shape.Document
        Dim strAddress As String = Address
        If strAddress <> "" AndAlso Not strAddress.Contains(":") Then
            strAddress = System.IO.Path.Combine(doc.Path, strAddress.Replace("\"c, "/"c))
            If Not System.IO.File.Exists(strAddress) Then Throw New System.Runtime.InteropServices.COMException("The link's target could not be opened.", &H86DB090A)
        End If
        If strAddress <> "" AndAlso Array.IndexOf({".vsd", ".vsdx", ".vsdm", ".vdx"}, System.IO.Path.GetExtension(strAddress).ToLowerInvariant()) < 0 Then
            Process.Start(New ProcessStartInfo("xdg-open", """" & strAddress & """") With {.UseShellExecute = False})
            Return
        End If
        If strAddress <> "" Then doc = doc.Application.Documents.Open(strAddress)
        Dim win As Window = doc.Application.mWindows.mList.Find(Function(w) w.mDocument Is doc AndAlso w.mType = VisWinTypes.visDrawing)
        win.Activate()
        If SubAddress <> "" Then win.Page = SubAddress.Split("/"c)(0)
    End Sub

    ''' <summary>The address joined with the sub-address as Visio shows it.</summary>
    Public Function CreateURL(ByVal CanonicalForm As Integer) As String
        ' CanonicalForm is ignored and a relative address comes back as stored. Visio's CreateURL
        ' gives an absolute URL, resolving a relative address against the drawing's path.
        If SubAddress.Length = 0 Then Return Address
        Return Address & "#" & SubAddress
    End Function

End Class

Public Class Hyperlink
    Inherits IVHyperlink
    Friend Sub New(ByVal row As Row)
        MyBase.New(row)
    End Sub
End Class

Public Class IVHyperlinks
    Implements IEnumerable

    Friend mShape As Shape

    Friend Sub New(ByVal shape As Shape)
        mShape = shape
    End Sub

    Private Function Rows() As List(Of Row)
        Dim s As Section = mShape.GetSection(VisSectionIndices.visSectionHyperlink, False)
        If s Is Nothing Then Return New List(Of Row)
        Return s.mRows
    End Function

    Public ReadOnly Property Count As Short
        Get
            Return CShort(Rows().Count)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal NameOrIndex As Object) As Hyperlink
        Get
            If TypeOf NameOrIndex Is String Then
                For Each r As Row In Rows()
                    If String.Equals(r.Name, CStr(NameOrIndex), StringComparison.OrdinalIgnoreCase) Then Return New Hyperlink(r)
                Next
                Throw New System.Runtime.InteropServices.COMException("Object name not found.", -2032465660)
            End If
            ' Visio's Hyperlinks collection counts from 0, as the hyperlink rows do.
            Dim i As Integer = Convert.ToInt32(NameOrIndex)
            If i < 0 OrElse i >= Rows().Count Then Throw New System.Runtime.InteropServices.COMException("Invalid parameter.", -2032465751)
            Return New Hyperlink(Rows()(i))
        End Get
    End Property

    Public Function Add() As Hyperlink
        Dim s As Section = mShape.GetSection(VisSectionIndices.visSectionHyperlink, True)
        Dim intRow As Short = mShape.InsertRow(VisSectionIndices.visSectionHyperlink, -1, "", 0)
        Dim r As Row = s.mRows(intRow)
        Dim intNumber As Integer = intRow + 1
        While s.FindNamedRow("Row_" & intNumber) IsNot Nothing AndAlso s.FindNamedRow("Row_" & intNumber) IsNot r
            intNumber += 1
        End While
        r.mName = "Row_" & intNumber
        Return New Hyperlink(r)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Rows().ConvertAll(Function(r) New Hyperlink(r)).GetEnumerator()
    End Function

End Class

Public Class Hyperlinks
    Inherits IVHyperlinks
    Friend Sub New(ByVal shape As Shape)
        MyBase.New(shape)
    End Sub
End Class

''' <summary>The text of a shape, and the fields put into it.</summary>
Public Class IVCharacters

    Friend mShape As Shape
    Private mBegin As Integer
    Private mEnd As Integer = -1

    Friend Sub New(ByVal shape As Shape)
        mShape = shape
    End Sub

    Public Property Begin As Integer
        Get
            Return mBegin
        End Get
        Set(ByVal value As Integer)
            mBegin = value
        End Set
    End Property

    Public Property [End] As Integer
        Get
            If mEnd < 0 Then Return mShape.mText.Length
            Return mEnd
        End Get
        Set(ByVal value As Integer)
            mEnd = value
        End Set
    End Property

    Public Property Text As String
        Get
            Dim b As Integer = Math.Min(mBegin, mShape.mText.Length)
            Return mShape.mText.Substring(b, Math.Max(0, Math.Min([End], mShape.mText.Length) - b))
        End Get
        Set(ByVal value As String)
            Dim b As Integer = Math.Min(mBegin, mShape.mText.Length)
            Dim e As Integer = Math.Max(b, Math.Min([End], mShape.mText.Length))
            mShape.Text = mShape.mText.Substring(0, b) & value & mShape.mText.Substring(e)
            mEnd = b + If(value, "").Length
        End Set
    End Property

    ''' <summary>Puts a field (a row of the Text Fields section holding the formula) in place of the range.</summary>
    Public Sub AddCustomField(ByVal Formula As String, ByVal Format As Short)
        Dim intRow As Short = mShape.InsertRow(VisSectionIndices.visSectionTextField, -1, "", 0)
        Dim r As Row = mShape.GetSection(VisSectionIndices.visSectionTextField, False).mRows(intRow)
        r.GetCell(VisCellIndices.visFieldCell).mFormula = Formula
        r.GetCell(VisCellIndices.visFieldFormat).mFormula = CStr(Format)
        ' The field's current result is written into the text as plain characters. It therefore
        ' does not follow later changes to the formula, and Shape.Text returns that result. In
        ' Visio the field stays live, and Shape.Text shows it as the character U+FFFC.
        Text = r.GetCell(VisCellIndices.visFieldCell).ResultStr(VisUnitCodes.visNoCast)
    End Sub

    Public ReadOnly Property Shape As Shape
        Get
            Return mShape
        End Get
    End Property

End Class

Public Class Characters
    Inherits IVCharacters
    Friend Sub New(ByVal shape As Shape)
        MyBase.New(shape)
    End Sub
End Class
