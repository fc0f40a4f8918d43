' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): ShapeSheet cells, rows and
' sections. A cell keeps its formula; a literal formula (number, number with a unit, "text", TRUE/FALSE, GUARD(...)
' round one, or a plain reference to another cell of the same sheet) gives its value, and so do the formulas of
' Formula.vb (those the code writes and reads back). There is no formula engine beyond that. Lengths are kept in
' inches, Visio's internal unit.

Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>One ShapeSheet cell.</summary>
Public Class IVCell

    Friend mRow As Row
    Friend mColumn As Short
    Friend mFormula As String = ""
    Private mEvaluating As Boolean

    Friend Sub New(ByVal row As Row, ByVal column As Short)
        mRow = row
        mColumn = column
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return Shape.Application
        End Get
    End Property

    Public ReadOnly Property Document As Document
        Get
            Return Shape.Document
        End Get
    End Property

    Public ReadOnly Property Shape As Shape
        Get
            Return mRow.mSection.mShape
        End Get
    End Property

    Public ReadOnly Property ContainingRow As Row
        Get
            Return mRow
        End Get
    End Property

    Public ReadOnly Property Section As Short
        Get
            Return mRow.mSection.mIndex
        End Get
    End Property

    Public ReadOnly Property Row As Short
        Get
            Return mRow.Index
        End Get
    End Property

    Public ReadOnly Property Column As Short
        Get
            Return mColumn
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return CellNames.NameFor(mRow, mColumn)
        End Get
    End Property

    Public ReadOnly Property LocalName As String
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property RowName As String
        Get
            Return mRow.Name
        End Get
    End Property

    ''' <summary>
    ''' RowNameU returns the same single name as RowName in this stub, whereas Visio keeps a row's
    ''' local and universal names apart.
    ''' </summary>
    Public ReadOnly Property RowNameU As String
        Get
            Return mRow.NameU
        End Get
    End Property

    ''' <summary>
    ''' All four formula properties read and write the same text in this stub, with no translation
    ''' between local and universal syntax and no GUARD check. In Visio, Formula and FormulaU differ
    ''' in syntax, and only the Force variants replace a formula protected by GUARD.
    ''' </summary>
    Public Property Formula As String
        Get
            Return mFormula
        End Get
        Set(ByVal value As String)
            SetFormula(value)
        End Set
    End Property

    Public Property FormulaU As String
        Get
            Return mFormula
        End Get
        Set(ByVal value As String)
            SetFormula(value)
        End Set
    End Property

    Public Property FormulaForce As String
        Get
            Return mFormula
        End Get
        Set(ByVal value As String)
            SetFormula(value)
        End Set
    End Property

    Public Property FormulaForceU As String
        Get
            Return mFormula
        End Get
        Set(ByVal value As String)
            SetFormula(value)
        End Set
    End Property

    Friend Sub SetFormula(ByVal value As String)
        If value Is Nothing Then value = ""
        If value = mFormula Then Return
        mFormula = value
        Dim shp As Shape = Shape
        shp.MarkDirty()
        shp.RaiseCellChanged(CType(Me, Cell))
        ' A glued end given a formula that refers to no other shape comes unglued, as in Visio.
        If value.IndexOf("!"c) < 0 Then shp.Unglue(CType(Me, Cell))
    End Sub

    ''' <summary>The unit code of the formula's literal (visNumber when it has none).</summary>
    Public ReadOnly Property Units As Integer
        Get
            Return Evaluate().Unit
        End Get
    End Property

    ''' <summary>
    ''' Error always returns 0 in this stub. Visio returns the error code of the cell's last
    ''' evaluation, which is nonzero when the formula fails to evaluate.
    ''' </summary>
    Public ReadOnly Property [Error] As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Stat always returns 0 here. In Visio the value carries status bits, for example when the
    ''' cell or its row has been deleted.
    ''' </summary>
    Public ReadOnly Property Stat As Integer
        Get
            Return 0
        End Get
    End Property

    Public Property ResultIU As Double
        Get
            Return Evaluate().Number
        End Get
        Set(ByVal value As Double)
            SetFormula(CellValue.FormatNumber(value))
        End Set
    End Property

    ''' <summary>
    ''' ResultIUForce is plain ResultIU in this stub, so it behaves like the non-Force setter. In
    ''' Visio only the Force setter overwrites a GUARD-protected cell.
    ''' </summary>
    Public Property ResultIUForce As Double
        Get
            Return ResultIU
        End Get
        Set(ByVal value As Double)
            ResultIU = value
        End Set
    End Property

    Public Property Result(ByVal UnitsNameOrCode As Object) As Double
        Get
            Dim v As CellValue = Evaluate()
            Return v.ConvertTo(CellValue.UnitCode(UnitsNameOrCode, v.Unit))
        End Get
        Set(ByVal value As Double)
            Dim intUnit As Integer = CellValue.UnitCode(UnitsNameOrCode, VisUnitCodes.visNumber)
            SetFormula(CellValue.FormatWithUnit(value, intUnit))
        End Set
    End Property

    Public Property ResultForce(ByVal UnitsNameOrCode As Object) As Double
        Get
            Return Result(UnitsNameOrCode)
        End Get
        Set(ByVal value As Double)
            Result(UnitsNameOrCode) = value
        End Set
    End Property

    Public ReadOnly Property ResultStr(ByVal UnitsNameOrCode As Object) As String
        Get
            Dim v As CellValue = Evaluate()
            Return v.ToText(CellValue.UnitCode(UnitsNameOrCode, VisUnitCodes.visNoCast))
        End Get
    End Property

    Public ReadOnly Property ResultStrU(ByVal UnitsNameOrCode As Object) As String
        Get
            Return ResultStr(UnitsNameOrCode)
        End Get
    End Property

    Public ReadOnly Property ResultInt(ByVal UnitsNameOrCode As Object, ByVal fRound As Integer) As Integer
        Get
            Dim dbl As Double = Result(UnitsNameOrCode)
            If fRound <> 0 Then Return CInt(Math.Round(dbl))
            Return CInt(Math.Truncate(dbl))
        End Get
    End Property

    Public Property ResultFromInt(ByVal UnitsNameOrCode As Object) As Integer
        Get
            Return ResultInt(UnitsNameOrCode, 0)
        End Get
        Set(ByVal value As Integer)
            Result(UnitsNameOrCode) = value
        End Set
    End Property

    ''' <summary>Asks the cell to evaluate again: its dependants are told that it changed.</summary>
    Public Sub Trigger()
        Shape.RaiseCellChanged(CType(Me, Cell))
    End Sub

    ''' <summary>Glues this cell (a 1-D shape's BeginX/EndX, or a control point) to a connection point or
    ''' shape cell of another shape, making a Connect.</summary>
    Public Sub GlueTo(ByVal CellObject As Cell)
        Dim shpTo As Shape = CellObject.Shape
        Dim intToPart As Integer
        If CellObject.Section = VisSectionIndices.visSectionConnectionPts Then
            intToPart = VisToParts.visConnectionPoint + CellObject.Row
        Else
            intToPart = VisToParts.visWholeShape
        End If
        Shape.AddConnect(CType(Me, Cell), shpTo, intToPart, CellObject)
    End Sub

    ''' <summary>Glues this cell to a position of another shape, given as fractions of its width and height.</summary>
    Public Sub GlueToPos(ByVal SheetObject As Shape, ByVal xPercent As Double, ByVal yPercent As Double)
        ' GlueToPos ignores xPercent and yPercent in this stub and records glue to the whole
        ' shape, with PinX as the target cell. Visio glues the cell at that position of the target
        ' shape.
        Shape.AddConnect(CType(Me, Cell), SheetObject, VisToParts.visWholeShape, SheetObject.Cells("PinX"))
    End Sub

    Friend Function Evaluate() As CellValue
        If mEvaluating Then Return New CellValue()
        mEvaluating = True
        Try
            Return CellValue.Parse(mFormula, Shape)
        Finally
            mEvaluating = False
        End Try
    End Function

End Class

Public Class Cell
    Inherits IVCell
    Friend Sub New(ByVal row As Row, ByVal column As Short)
        MyBase.New(row, column)
    End Sub
End Class

''' <summary>A formula's value: a number in internal units (with the unit it was written in), a string or a boolean.</summary>
Friend Class CellValue

    Public Number As Double
    Public Text As String
    Public IsString As Boolean
    Public IsBoolean As Boolean
    Public Unit As Integer = VisUnitCodes.visNumber

    Private Shared ReadOnly mNumberPattern As New Regex("^([-+]?(?:\d+\.?\d*|\.\d+)(?:[eE][-+]?\d+)?)\s*([A-Za-z""'%\.]*)$")
    Private Shared ReadOnly mReferencePattern As New Regex("^[A-Za-z][A-Za-z0-9_]*(\.[A-Za-z0-9_]+)*$")

    Public Shared Function Parse(ByVal formula As String, ByVal shp As Shape) As CellValue
        Dim v As New CellValue()
        Dim s As String = If(formula, "").Trim()
        If s.StartsWith("=") Then s = s.Substring(1).Trim()
        If s.Length = 0 Then
            ' A cell with no formula reads "" as text and 0 as a number, as in Visio.
            v.Text = ""
            v.IsString = True
            Return v
        End If
        If s.StartsWith("GUARD(", StringComparison.OrdinalIgnoreCase) AndAlso s.EndsWith(")") Then
            Return Parse(s.Substring(6, s.Length - 7), shp)
        End If
        If s.StartsWith("""") AndAlso s.EndsWith("""") AndAlso s.Length >= 2 Then
            v.IsString = True
            v.Text = s.Substring(1, s.Length - 2).Replace("""""", """")
            v.Unit = VisUnitCodes.visUnitsString
            Return v
        End If
        If String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s, "FALSE", StringComparison.OrdinalIgnoreCase) Then
            v.IsBoolean = True
            v.Number = If(String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase), 1, 0)
            Return v
        End If
        Dim m As Match = mNumberPattern.Match(s)
        If m.Success Then
            Dim dbl As Double = Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
            Dim intUnit As Integer = UnitFromSuffix(m.Groups(2).Value)
            If intUnit <> VisUnitCodes.visUnitsInval Then
                v.Unit = intUnit
                v.Number = ToInternal(dbl, intUnit)
                Return v
            End If
        End If
        ' A plain reference to another cell of the same sheet gives that cell's value.
        If shp IsNot Nothing AndAlso mReferencePattern.IsMatch(s) AndAlso shp.CellExists(s, 0) <> 0 Then
            Return shp.Cells(s).Evaluate()
        End If
        ' A formula of the kinds the code writes and reads back is calculated.
        Dim vCalculated As CellValue = CellFormula.Calculate(s, shp)
        If vCalculated IsNot Nothing Then Return vCalculated
        ' Anything else is a formula this stand-in does not calculate: its text stands as its value.
        v.Text = s
        v.IsString = True
        Return v
    End Function

    Public Shared Function UnitFromSuffix(ByVal suffix As String) As Integer
        Select Case suffix.Trim().ToLowerInvariant()
            Case "" : Return VisUnitCodes.visNumber
            Case "in", "in.", """", "inch", "inches" : Return VisUnitCodes.visInches
            Case "mm" : Return VisUnitCodes.visMillimeters
            Case "cm" : Return VisUnitCodes.visCentimeters
            Case "m" : Return VisUnitCodes.visMeters
            Case "pt" : Return VisUnitCodes.visPoints
            Case "p" : Return VisUnitCodes.visPicas
            Case "ft", "ft.", "'" : Return VisUnitCodes.visFeet
            Case "deg" : Return VisUnitCodes.visDegrees
            Case "rad" : Return VisUnitCodes.visRadians
            Case "%" : Return VisUnitCodes.visPercent
            Case "u" : Return VisUnitCodes.visNumber
            Case Else : Return VisUnitCodes.visUnitsInval
        End Select
    End Function

    Public Shared Function Suffix(ByVal unit As Integer) As String
        Select Case unit
            Case VisUnitCodes.visInches : Return " in"
            Case VisUnitCodes.visMillimeters : Return " mm"
            Case VisUnitCodes.visCentimeters : Return " cm"
            Case VisUnitCodes.visMeters : Return " m"
            Case VisUnitCodes.visPoints : Return " pt"
            Case VisUnitCodes.visPicas : Return " p"
            Case VisUnitCodes.visFeet : Return " ft"
            Case VisUnitCodes.visDegrees : Return " deg"
            Case VisUnitCodes.visRadians : Return " rad"
            Case VisUnitCodes.visPercent : Return "%"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>How many internal units (inches, radians) one of the unit is; 1 for plain numbers.</summary>
    Public Shared Function Factor(ByVal unit As Integer) As Double
        Select Case unit
            Case VisUnitCodes.visInches, VisUnitCodes.visPageUnits, VisUnitCodes.visDrawingUnits : Return 1
            Case VisUnitCodes.visMillimeters : Return 1 / 25.4
            Case VisUnitCodes.visCentimeters : Return 1 / 2.54
            Case VisUnitCodes.visMeters : Return 1 / 0.0254
            Case VisUnitCodes.visPoints : Return 1 / 72.0
            Case VisUnitCodes.visPicas : Return 1 / 6.0
            Case VisUnitCodes.visFeet : Return 12
            Case VisUnitCodes.visDegrees : Return Math.PI / 180
            Case VisUnitCodes.visPercent : Return 0.01
            Case Else : Return 1
        End Select
    End Function

    Public Shared Function ToInternal(ByVal value As Double, ByVal unit As Integer) As Double
        Return value * Factor(unit)
    End Function

    ''' <summary>The unit asked for: a VisUnitCodes value, or a unit name such as "mm"; "" asks for internal units.</summary>
    Public Shared Function UnitCode(ByVal unitsNameOrCode As Object, ByVal whenEmpty As Integer) As Integer
        If unitsNameOrCode Is Nothing Then Return whenEmpty
        If TypeOf unitsNameOrCode Is String Then
            Dim s As String = CStr(unitsNameOrCode).Trim()
            If s.Length = 0 Then Return VisUnitCodes.visNumber
            Dim intUnit As Integer = UnitFromSuffix(s)
            If intUnit = VisUnitCodes.visUnitsInval Then Return VisUnitCodes.visNumber
            Return intUnit
        End If
        If TypeOf unitsNameOrCode Is Boolean Then Return VisUnitCodes.visNumber
        Return Convert.ToInt32(unitsNameOrCode, CultureInfo.InvariantCulture)
    End Function

    Public Function ConvertTo(ByVal unit As Integer) As Double
        If IsString Then
            Dim dbl As Double
            If Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, dbl) Then Return dbl
            If Double.TryParse(Text, dbl) Then Return dbl
            ' The texts TRUE and FALSE read as 1 and 0 where a number is asked, as in Visio.
            If String.Equals(Text, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return 1
            Return 0
        End If
        Select Case unit
            Case VisUnitCodes.visNoCast, VisUnitCodes.visUnitsString
                Return Number / Factor(Me.Unit)
            Case VisUnitCodes.visNumber
                Return Number
            Case Else
                Return Number / Factor(unit)
        End Select
    End Function

    Public Function ToText(ByVal unit As Integer) As String
        If IsString Then Return If(Text, "")
        If IsBoolean Then Return If(Number <> 0, "TRUE", "FALSE")
        Select Case unit
            Case VisUnitCodes.visNoCast, VisUnitCodes.visUnitsString
                Return FormatNumber(Number / Factor(Me.Unit)) & Suffix(Me.Unit)
            Case VisUnitCodes.visNumber
                Return FormatNumber(Number)
            Case Else
                Return FormatNumber(Number / Factor(unit)) & Suffix(unit)
        End Select
    End Function

    Public Shared Function FormatNumber(ByVal value As Double) As String
        Return Math.Round(value, 10).ToString("0.##########", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function FormatWithUnit(ByVal value As Double, ByVal unit As Integer) As String
        Select Case unit
            Case VisUnitCodes.visNumber, VisUnitCodes.visNoCast, VisUnitCodes.visUnitsString
                Return FormatNumber(value)
            Case Else
                Return FormatNumber(value) & Suffix(unit)
        End Select
    End Function

End Class

''' <summary>A ShapeSheet row: cells by column, a name for the named sections.</summary>
Public Class IVRow
    Implements IEnumerable

    Friend mSection As Section
    Friend mName As String = ""
    Friend mFixedIndex As Short = -1
    Friend mRowType As Short
    Friend mCells As New SortedDictionary(Of Short, Cell)

    Friend Sub New(ByVal section As Section)
        mSection = section
    End Sub

    Public ReadOnly Property ContainingSection As Section
        Get
            Return mSection
        End Get
    End Property

    Public ReadOnly Property Shape As Shape
        Get
            Return mSection.mShape
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mSection.mShape.Application
        End Get
    End Property

    Public ReadOnly Property Index As Short
        Get
            If mFixedIndex >= 0 Then Return mFixedIndex
            Return CShort(mSection.mRows.IndexOf(CType(Me, Row)))
        End Get
    End Property

    Public Property Name As String
        Get
            If mName.Length = 0 AndAlso CellNames.IsNamedSection(mSection.mIndex) Then Return "Row_" & (Index + 1)
            Return mName
        End Get
        Set(ByVal value As String)
            mName = If(value, "")
            Shape.MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' NameU reads and writes the same field as Name in this stub, whereas Visio keeps a row's
    ''' local and universal names apart.
    ''' </summary>
    Public Property NameU As String
        Get
            Return Name
        End Get
        Set(ByVal value As String)
            Name = value
        End Set
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mCells.Count)
        End Get
    End Property

    Public Property RowType As Short
        Get
            Return mRowType
        End Get
        Set(ByVal value As Short)
            mRowType = value
        End Set
    End Property

    ''' <summary>The cell by column index or by its local column name (for example "Value" or "Label").</summary>
    Default Public ReadOnly Property Cell(ByVal IndexOrName As Object) As Cell
        Get
            Dim intColumn As Short
            If TypeOf IndexOrName Is String Then
                intColumn = CellNames.ColumnOf(mSection.mIndex, CStr(IndexOrName), Index)
                If intColumn < 0 Then Throw CellNames.NoSuchCell(CStr(IndexOrName))
            Else
                intColumn = CShort(IndexOrName)
            End If
            Return GetCell(intColumn)
        End Get
    End Property

    Friend Function GetCell(ByVal column As Short) As Cell
        Dim c As Cell = Nothing
        If Not mCells.TryGetValue(column, c) Then
            c = New Cell(CType(Me, Row), column)
            mCells(column) = c
        End If
        Return c
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mCells.Values.GetEnumerator()
    End Function

End Class

Public Class Row
    Inherits IVRow
    Friend Sub New(ByVal section As Section)
        MyBase.New(section)
    End Sub
End Class

''' <summary>A ShapeSheet section. The object section (visSectionObject) holds fixed rows by row index;
''' the others hold rows in order.</summary>
Public Class IVSection
    Implements IEnumerable

    Friend mShape As Shape
    Friend mIndex As Short
    Friend mRows As New List(Of Row)

    Friend Sub New(ByVal shape As Shape, ByVal index As Short)
        mShape = shape
        mIndex = index
    End Sub

    Public ReadOnly Property Index As Short
        Get
            Return mIndex
        End Get
    End Property

    Public ReadOnly Property Shape As Shape
        Get
            Return mShape
        End Get
    End Property

    Public ReadOnly Property Count As Short
        Get
            Return CShort(mRows.Count)
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return mShape.Application
        End Get
    End Property

    Default Public ReadOnly Property Row(ByVal Index As Short) As Row
        Get
            Dim r As Row = FindRow(Index, True)
            If r Is Nothing Then Throw CellNames.NoSuchCell("row " & Index & " of section " & mIndex)
            Return r
        End Get
    End Property

    Friend ReadOnly Property IsFixed As Boolean
        Get
            Return mIndex = VisSectionIndices.visSectionObject
        End Get
    End Property

    ''' <summary>The row at the index; in the object section the fixed row is made when create is set.</summary>
    Friend Function FindRow(ByVal index As Integer, ByVal create As Boolean) As Row
        If IsFixed Then
            For Each r As Row In mRows
                If r.mFixedIndex = index Then Return r
            Next
            If Not create Then Return Nothing
            Dim rNew As New Row(CType(Me, Section))
            rNew.mFixedIndex = CShort(index)
            mRows.Add(rNew)
            Return rNew
        End If
        If index = VisRowIndices.visRowLast Then index = mRows.Count - 1
        If index >= 0 AndAlso index < mRows.Count Then Return mRows(index)
        Return Nothing
    End Function

    Friend Function FindNamedRow(ByVal name As String) As Row
        For Each r As Row In mRows
            If String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mRows.GetEnumerator()
    End Function

End Class

Public Class Section
    Inherits IVSection
    Friend Sub New(ByVal shape As Shape, ByVal index As Short)
        MyBase.New(shape, index)
    End Sub
End Class

''' <summary>Maps between cell names ("PinX", "Prop.Cost.Label", "Connections.X1", "Geometry1.X2") and
''' section/row/column indices.</summary>
Friend NotInheritable Class CellNames

    Private Shared ReadOnly mObjectCells As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly mObjectNames As New Dictionary(Of Integer, String)

    Shared Sub New()
        AddRow(VisRowIndices.visRowXFormOut, "PinX", "PinY", "Width", "Height", "LocPinX", "LocPinY", "Angle", "FlipX", "FlipY", "ResizeMode")
        AddRow(VisRowIndices.visRowLine, "LineWeight", "LineColor", "LinePattern", "Rounding", "EndArrowSize", "BeginArrow", "EndArrow", "LineCap", "BeginArrowSize", "LineColorTrans", "CompoundType")
        AddRow(VisRowIndices.visRowFill, "FillForegnd", "FillBkgnd", "FillPattern", "ShdwForegnd", "ShdwBkgnd", "ShdwPattern", "FillForegndTrans", "FillBkgndTrans", "ShdwForegndTrans", "ShdwBkgndTrans", "ShdwType", "ShapeShdwOffsetX", "ShapeShdwOffsetY")
        AddRow(VisRowIndices.visRowXForm1D, "BeginX", "BeginY", "EndX", "EndY")
        AddRow(VisRowIndices.visRowEvent, "TheData", "TheText", "EventDblClick", "EventXFMod", "EventDrop")
        AddRow(VisRowIndices.visRowLayerMem, "LayerMember")
        AddRow(VisRowIndices.visRowPage, "PageWidth", "PageHeight", "ShdwOffsetX", "ShdwOffsetY", "PageScale", "DrawingScale", "DrawingSizeType", "DrawingScaleType", "InhibitSnap", "", "", "", "", "", "", "DrawingResizeType")
        AddRow(VisRowIndices.visRowText, "LeftMargin", "RightMargin", "TopMargin", "BottomMargin", "VerticalAlign", "TextBkgnd", "DefaultTabStop")
        AddRow(VisRowIndices.visRowTextXForm, "TxtPinX", "TxtPinY", "TxtWidth", "TxtHeight", "TxtLocPinX", "TxtLocPinY", "TxtAngle")
        AddRow(VisRowIndices.visRowLock, "LockWidth", "LockHeight", "LockMoveX", "LockMoveY", "LockAspect", "LockDelete", "LockBegin", "LockEnd", "LockRotate", "LockCrop", "LockVtxEdit", "LockTextEdit", "LockFormat", "LockGroup", "LockCalcWH", "LockSelect", "LockCustProp")
        AddRow(VisRowIndices.visRowMisc, "NoObjHandles", "NonPrinting", "NoCtlHandles", "NoAlignBox", "UpdateAlignBox", "HideText", "", "", "DynFeedback", "NoLiveDynamics", "", "", "", "ObjType", "", "", "Comment", "IsDropSource")
        AddRow(VisRowIndices.visRowPageLayout, "ResizePage", "EnableGrid", "DynamicsOff", "CtrlAsInput", "BlockSizeX", "BlockSizeY", "AvenueSizeX", "AvenueSizeY", "PlaceStyle", "RouteStyle", "PlaceDepth", "PlowCode", "LineJumpCode", "LineJumpStyle", "PageLineJumpDirX", "PageLineJumpDirY")
        AddRow(VisRowIndices.visRowDoc, "OutputFormat", "LockPreview", "", "AddMarkup", "ViewMarkup")
        AddRow(VisRowIndices.visRowGroup, "SelectMode", "DisplayMode", "IsDropTarget", "IsSnapTarget", "IsTextEditTarget", "DontMoveChildren")
    End Sub

    Private Shared Sub AddRow(ByVal row As Integer, ByVal ParamArray names() As String)
        For i As Integer = 0 To names.Length - 1
            If names(i).Length = 0 Then Continue For
            mObjectCells(names(i)) = New Integer() {row, i}
            mObjectNames(row * 1000 + i) = names(i)
        Next
    End Sub

    Public Shared Function IsNamedSection(ByVal section As Integer) As Boolean
        Select Case section
            Case VisSectionIndices.visSectionProp, VisSectionIndices.visSectionUser, VisSectionIndices.visSectionHyperlink,
                 VisSectionIndices.visSectionAction, VisSectionIndices.visSectionLayer
                Return True
        End Select
        Return False
    End Function

    ''' <summary>The prefix of a section's cell names, as Visio writes them.</summary>
    Public Shared Function Prefix(ByVal section As Integer) As String
        Select Case section
            Case VisSectionIndices.visSectionProp : Return "Prop"
            Case VisSectionIndices.visSectionUser : Return "User"
            Case VisSectionIndices.visSectionHyperlink : Return "Hyperlink"
            Case VisSectionIndices.visSectionAction : Return "Actions"
            Case VisSectionIndices.visSectionLayer : Return "Layers"
            Case VisSectionIndices.visSectionConnectionPts : Return "Connections"
            Case VisSectionIndices.visSectionScratch : Return "Scratch"
            Case VisSectionIndices.visSectionCharacter : Return "Char"
            Case VisSectionIndices.visSectionParagraph : Return "Para"
            Case VisSectionIndices.visSectionTextField : Return "Fields"
            Case VisSectionIndices.visSectionControls : Return "Controls"
            Case VisSectionIndices.visSectionTab : Return "Tabs"
        End Select
        If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then
            Return "Geometry" & (section - VisSectionIndices.visSectionFirstComponent + 1)
        End If
        Return Nothing
    End Function

    Public Shared Function SectionOfPrefix(ByVal strPrefix As String) As Integer
        For Each s As Integer In New Integer() {VisSectionIndices.visSectionProp, VisSectionIndices.visSectionUser, VisSectionIndices.visSectionHyperlink,
                                                 VisSectionIndices.visSectionAction, VisSectionIndices.visSectionLayer, VisSectionIndices.visSectionConnectionPts,
                                                 VisSectionIndices.visSectionScratch, VisSectionIndices.visSectionCharacter, VisSectionIndices.visSectionParagraph,
                                                 VisSectionIndices.visSectionTextField, VisSectionIndices.visSectionControls, VisSectionIndices.visSectionTab}
            If String.Equals(Prefix(s), strPrefix, StringComparison.OrdinalIgnoreCase) Then Return s
        Next
        If strPrefix.StartsWith("Geometry", StringComparison.OrdinalIgnoreCase) Then
            Dim n As Integer
            If Integer.TryParse(strPrefix.Substring(8), n) AndAlso n > 0 Then Return VisSectionIndices.visSectionFirstComponent + n - 1
        End If
        Return -1
    End Function

    ''' <summary>The column names of a section's rows (index = column).</summary>
    Public Shared Function Columns(ByVal section As Integer, ByVal row As Integer) As String()
        Select Case section
            Case VisSectionIndices.visSectionProp
                Return New String() {"Value", "Prompt", "Label", "Format", "SortKey", "Type", "Invisible", "Verify", "DataLinked", "", "", "", "", "", "LangID", "Calendar"}
            Case VisSectionIndices.visSectionUser
                Return New String() {"Value", "Prompt"}
            Case VisSectionIndices.visSectionHyperlink
                Return New String() {"Description", "Address", "SubAddress", "ExtraInfo", "Frame", "NewWindow", "", "Default", "Invisible", "", "", "", "", "", "", "SortKey"}
            Case VisSectionIndices.visSectionAction
                Return New String() {"Menu", "Prompt", "Help", "Action", "Checked", "Disabled", "ReadOnly", "Invisible", "BeginGroup", "", "", "", "", "", "TagName", "ButtonFace", "SortKey"}
            Case VisSectionIndices.visSectionLayer
                Return New String() {"Name", "", "Color", "Status", "Visible", "Print", "Active", "Lock", "Snap", "Glue", "NameUniv", "ColorTrans"}
            Case VisSectionIndices.visSectionConnectionPts
                Return New String() {"X", "Y", "DirX", "DirY", "Type", "D"}
            Case VisSectionIndices.visSectionScratch
                Return New String() {"X", "Y", "A", "B", "C", "D"}
            Case VisSectionIndices.visSectionCharacter
                Return New String() {"Font", "Color", "Style", "Case", "Pos", "FontScale", "", "Size", "DblUnderline", "Overline", "Strikethru", "", "", "DoubleStrikethrough", "", "", "Letterspace", "ColorTrans"}
            Case VisSectionIndices.visSectionParagraph
                Return New String() {"IndFirst", "IndLeft", "IndRight", "SpLine", "SpBefore", "SpAfter", "HorzAlign", "Bullet", "BulletStr", "BulletFont", "", "BulletFontSize", "TextPosAfterBullet", "Flags"}
            Case VisSectionIndices.visSectionTextField
                Return New String() {"Value", "", "Format", "Type", "UICat", "UICod", "UIFmt", "Calendar"}
            Case VisSectionIndices.visSectionControls
                Return New String() {"X", "Y", "XDyn", "YDyn", "XCon", "YCon", "CanGlue", "", "Tip"}
        End Select
        If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then
            If row = 0 Then Return New String() {"NoFill", "NoLine", "NoShow", "NoSnap", "Path", "NoQuickDrag"}
            Return New String() {"X", "Y", "A", "B", "C", "D", "E"}
        End If
        Return New String() {}
    End Function

    Public Shared Function ColumnOf(ByVal section As Integer, ByVal name As String, ByVal row As Integer) As Short
        Dim cols() As String = Columns(section, row)
        For i As Integer = 0 To cols.Length - 1
            If cols(i).Length > 0 AndAlso String.Equals(cols(i), name, StringComparison.OrdinalIgnoreCase) Then Return CShort(i)
        Next
        ' Older names of the connection point cells.
        If section = VisSectionIndices.visSectionConnectionPts Then
            Select Case name.ToUpperInvariant()
                Case "A" : Return 2
                Case "B" : Return 3
                Case "C" : Return 4
            End Select
        End If
        Return -1
    End Function

    Public Shared Function NameFor(ByVal row As Row, ByVal column As Short) As String
        Dim intSection As Integer = row.mSection.mIndex
        If intSection = VisSectionIndices.visSectionObject Then
            Dim s As String = Nothing
            If mObjectNames.TryGetValue(row.Index * 1000 + column, s) Then Return s
            Return "Object." & row.Index & "." & column
        End If
        Dim strPrefix As String = Prefix(intSection)
        Dim cols() As String = Columns(intSection, row.Index)
        Dim strColumn As String = If(column < cols.Length, cols(column), column.ToString())
        If IsNamedSection(intSection) Then
            If (intSection = VisSectionIndices.visSectionProp OrElse intSection = VisSectionIndices.visSectionUser) AndAlso column = 0 Then
                Return strPrefix & "." & row.Name
            End If
            Return strPrefix & "." & row.Name & "." & strColumn
        End If
        If intSection = VisSectionIndices.visSectionConnectionPts AndAlso row.mName.Length > 0 Then
            Return strPrefix & "." & row.mName & "." & strColumn
        End If
        If intSection = VisSectionIndices.visSectionCharacter OrElse intSection = VisSectionIndices.visSectionParagraph OrElse intSection = VisSectionIndices.visSectionTextField Then
            If row.Index = 0 Then Return strPrefix & "." & strColumn
            Return strPrefix & "." & strColumn & "[" & (row.Index + 1) & "]"
        End If
        Return strPrefix & "." & strColumn & (row.Index + 1)
    End Function

    ''' <summary>Where a cell name points: section, row (index, or -1 with rowName set), column.
    ''' Returns False for a name this stand-in does not know.</summary>
    Public Shared Function Locate(ByVal name As String, ByRef section As Integer, ByRef row As Integer, ByRef rowName As String, ByRef column As Short) As Boolean
        rowName = Nothing
        Dim fixed As Integer() = Nothing
        If mObjectCells.TryGetValue(name, fixed) Then
            section = VisSectionIndices.visSectionObject
            row = fixed(0)
            column = CShort(fixed(1))
            Return True
        End If
        Dim parts() As String = name.Split("."c)
        If parts.Length < 2 Then Return False
        ' Object-section cells this stand-in has no name for are written "Object.row.column".
        If parts.Length = 3 AndAlso String.Equals(parts(0), "Object", StringComparison.OrdinalIgnoreCase) Then
            Dim intR, intC As Integer
            If Integer.TryParse(parts(1), intR) AndAlso Integer.TryParse(parts(2), intC) Then
                section = VisSectionIndices.visSectionObject
                row = intR
                column = CShort(intC)
                Return True
            End If
        End If
        section = SectionOfPrefix(parts(0))
        If section < 0 Then Return False
        ' The legacy names of Action cells: "Actions.C3" is row 3's Checked cell (A Action, B Menu, C Checked, D Disabled).
        If section = VisSectionIndices.visSectionAction AndAlso parts.Length = 2 Then
            Dim mLegacy As Match = Regex.Match(parts(1), "^([A-D])(\d+)$")
            If mLegacy.Success Then
                row = Integer.Parse(mLegacy.Groups(2).Value) - 1
                column = CShort(Array.IndexOf(New String() {"B", "", "", "A", "C", "D"}, mLegacy.Groups(1).Value))
                Return True
            End If
        End If
        If IsNamedSection(section) OrElse (section = VisSectionIndices.visSectionConnectionPts AndAlso parts.Length = 3) Then
            rowName = parts(1)
            row = -1
            If parts.Length = 2 Then
                column = 0
                If section <> VisSectionIndices.visSectionProp AndAlso section <> VisSectionIndices.visSectionUser Then Return False
                Return True
            End If
            column = ColumnOf(section, parts(2), 1)
            Return column >= 0
        End If
        If parts.Length <> 2 Then Return False
        Dim strCell As String = parts(1)
        Dim m As Match = Regex.Match(strCell, "^([A-Za-z]+)(?:\[(\d+)\]|(\d+))?$")
        If Not m.Success Then Return False
        Dim intRowNumber As Integer = 1
        If m.Groups(2).Success Then intRowNumber = Integer.Parse(m.Groups(2).Value)
        If m.Groups(3).Success Then intRowNumber = Integer.Parse(m.Groups(3).Value)
        row = intRowNumber - 1
        column = ColumnOf(section, m.Groups(1).Value, row)
        Return column >= 0
    End Function

    Public Shared Function NoSuchCell(ByVal name As String) As Exception
        Return New System.Runtime.InteropServices.COMException("Unexpected end of file. (" & name & ")", -2032466967)
    End Function

End Class
