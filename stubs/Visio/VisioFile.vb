' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): which file format a drawing
' is read from and written as. The Visio 2013 package (.vsdx .vsdm .vstx .vstm .vssx .vssm) is in VisioPackage.vb,
' the 2003-2010 XML drawing (.vdx .vtx .vsx) in VisioXml.vb. A binary .vsd/.vss/.vst is not read; one asked for
' by that name is written as a package (and read back as one).

Imports System.Globalization
Imports System.IO

''' <summary>
''' Picks the reader by the file's first two bytes ("PK" for a package; "&lt;" or a byte-order-mark
''' byte for XML) and the writer by extension, and holds the unit, section, column and row-tag names
''' both formats share. Unlike Visio, which opens and saves its binary format, a binary file throws
''' a COMException here, and every extension other than .vdx, .vtx or .vsx is saved as a package.
''' </summary>
Friend NotInheritable Class VisioFile

    Public Shared Sub Load(ByVal doc As Document, ByVal fileName As String)
        Dim header(1) As Byte
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Read(header, 0, 2)
        End Using
        If header(0) = AscW("P"c) AndAlso header(1) = AscW("K"c) Then
            VisioPackage.Load(doc, fileName)
        ElseIf header(0) = AscW("<"c) OrElse header(0) = &HEF OrElse header(0) = &HFF OrElse header(0) = &HFE Then
            VisioXml.Load(doc, fileName)
        Else
            Throw New System.Runtime.InteropServices.COMException("This stand-in does not read the binary Visio format: " & fileName, -2032466955)
        End If
        doc.mTimeSaved = File.GetLastWriteTime(fileName)
    End Sub

    Public Shared Sub Save(ByVal doc As Document, ByVal fileName As String)
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".vdx", ".vtx", ".vsx"
                VisioXml.Save(doc, fileName)
            Case Else
                VisioPackage.Save(doc, fileName)
        End Select
    End Sub

#Region "Shared by both formats"

    ''' <summary>The unit name files give a value ("IN", "MM", "STR", "BOOL" ...) for a unit code.</summary>
    Public Shared Function UnitName(ByVal unit As Integer) As String
        Select Case unit
            Case VisUnitCodes.visInches : Return "IN"
            Case VisUnitCodes.visMillimeters : Return "MM"
            Case VisUnitCodes.visCentimeters : Return "CM"
            Case VisUnitCodes.visMeters : Return "M"
            Case VisUnitCodes.visPoints : Return "PT"
            Case VisUnitCodes.visPicas : Return "P"
            Case VisUnitCodes.visFeet : Return "FT"
            Case VisUnitCodes.visDegrees : Return "DEG"
            Case VisUnitCodes.visRadians : Return "RAD"
            Case VisUnitCodes.visPercent : Return "PER"
            Case VisUnitCodes.visUnitsString : Return "STR"
            ' Visio names many more unit codes than these. Any other unit gives Nothing here, so
            ' CellXml writes that cell with no U.
            Case Else : Return Nothing
        End Select
    End Function

    Public Shared Function UnitCodeOf(ByVal name As String) As Integer
        Select Case If(name, "").ToUpperInvariant()
            Case "IN", "IN_F", "INCH", "DL", "PAGE" : Return VisUnitCodes.visInches
            Case "MM" : Return VisUnitCodes.visMillimeters
            Case "CM" : Return VisUnitCodes.visCentimeters
            Case "M" : Return VisUnitCodes.visMeters
            Case "PT" : Return VisUnitCodes.visPoints
            Case "P" : Return VisUnitCodes.visPicas
            Case "FT" : Return VisUnitCodes.visFeet
            Case "DEG" : Return VisUnitCodes.visDegrees
            Case "RAD" : Return VisUnitCodes.visRadians
            Case "PER" : Return VisUnitCodes.visPercent
            Case "STR" : Return VisUnitCodes.visUnitsString
            Case "BOOL" : Return -1
            Case Else : Return VisUnitCodes.visNumber
        End Select
    End Function

    ''' <summary>The stored value (V) and unit (U) of a cell.</summary>
    Public Shared Sub ValueOf(ByVal c As Cell, ByRef value As String, ByRef unit As String)
        Dim v As CellValue = c.Evaluate()
        If v.IsString Then
            value = If(v.Text, "")
            unit = "STR"
        ElseIf v.IsBoolean Then
            value = If(v.Number <> 0, "1", "0")
            unit = "BOOL"
        Else
            value = CellValue.FormatNumber(v.Number)
            unit = UnitName(v.Unit)
        End If
    End Sub

    ''' <summary>The formula a cell gets from a file: its F, or else its value (V) written as a literal of its unit (U).</summary>
    Public Shared Function FormulaFrom(ByVal formula As String, ByVal value As String, ByVal unit As String) As String
        If formula IsNot Nothing AndAlso formula.Length > 0 AndAlso formula <> "Inh" AndAlso formula <> "No Formula" Then Return formula
        If value Is Nothing Then Return ""
        Dim intUnit As Integer = UnitCodeOf(unit)
        Dim dbl As Double
        Dim blnNumber As Boolean = Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, dbl)
        If intUnit = -1 Then Return If(blnNumber AndAlso dbl <> 0 OrElse String.Equals(value, "TRUE", StringComparison.OrdinalIgnoreCase), "TRUE", "FALSE")
        If intUnit = VisUnitCodes.visUnitsString OrElse Not blnNumber Then Return """" & value.Replace("""", """""") & """"
        If intUnit = VisUnitCodes.visNumber Then Return value
        Return CellValue.FormatNumber(dbl / CellValue.Factor(intUnit)) & CellValue.Suffix(intUnit)
    End Function

    ''' <summary>The name files give a section of rows.</summary>
    Public Shared Function SectionName(ByVal section As Integer) As String
        Select Case section
            Case VisSectionIndices.visSectionProp : Return "Property"
            Case VisSectionIndices.visSectionUser : Return "User"
            Case VisSectionIndices.visSectionHyperlink : Return "Hyperlink"
            Case VisSectionIndices.visSectionAction : Return "Actions"
            Case VisSectionIndices.visSectionConnectionPts : Return "Connection"
            Case VisSectionIndices.visSectionScratch : Return "Scratch"
            Case VisSectionIndices.visSectionCharacter : Return "Character"
            Case VisSectionIndices.visSectionParagraph : Return "Paragraph"
            Case VisSectionIndices.visSectionTextField : Return "Field"
            Case VisSectionIndices.visSectionControls : Return "Control"
            Case VisSectionIndices.visSectionLayer : Return "Layer"
            Case VisSectionIndices.visSectionTab : Return "Tabs"
        End Select
        If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then Return "Geometry"
        ' Sections outside the list above get no name, so WriteSheet leaves them out, whereas
        ' Visio writes every section a sheet has.
        Return Nothing
    End Function

    Public Shared Function SectionIndex(ByVal name As String, ByVal ix As Integer) As Integer
        If String.Equals(name, "Geometry", StringComparison.OrdinalIgnoreCase) Then Return VisSectionIndices.visSectionFirstComponent + ix
        For Each s As Integer In New Integer() {VisSectionIndices.visSectionProp, VisSectionIndices.visSectionUser, VisSectionIndices.visSectionHyperlink,
                                                 VisSectionIndices.visSectionAction, VisSectionIndices.visSectionConnectionPts, VisSectionIndices.visSectionScratch,
                                                 VisSectionIndices.visSectionCharacter, VisSectionIndices.visSectionParagraph, VisSectionIndices.visSectionTextField,
                                                 VisSectionIndices.visSectionControls, VisSectionIndices.visSectionLayer, VisSectionIndices.visSectionTab}
            If String.Equals(SectionName(s), name, StringComparison.OrdinalIgnoreCase) Then Return s
        Next
        Return -1
    End Function

    ''' <summary>A column's name in a row of the section (object-section cells have their own names).</summary>
    Public Shared Function ColumnName(ByVal section As Integer, ByVal row As Integer, ByVal column As Integer) As String
        Dim cols() As String = CellNames.Columns(section, row)
        If column < cols.Length AndAlso cols(column).Length > 0 Then Return cols(column)
        Return "C" & column
    End Function

    Public Shared Function ColumnIndex(ByVal section As Integer, ByVal row As Integer, ByVal name As String) As Integer
        If name.Length > 1 AndAlso name.StartsWith("C") AndAlso Integer.TryParse(name.Substring(1), Nothing) Then Return Integer.Parse(name.Substring(1))
        Return CellNames.ColumnOf(section, name, row)
    End Function

    Public Shared Function RowTagName(ByVal tag As Short) As String
        Select Case tag
            Case VisRowTags.visTagMoveTo : Return "MoveTo"
            Case VisRowTags.visTagLineTo : Return "LineTo"
            ' Only MoveTo and LineTo rows get a tag. Visio also tags ArcTo, EllipticalArcTo,
            ' NURBSTo and other geometry rows, and those rows are saved here with no T.
            Case Else : Return Nothing
        End Select
    End Function

    Public Shared Function RowTagOf(ByVal name As String) As Short
        Select Case name
            ' Visio keeps RelMoveTo and RelLineTo apart from MoveTo and LineTo. Here they take the
            ' absolute tags, so their coordinates, which Visio reads relative to the shape's size,
            ' are treated as absolute.
            Case "MoveTo", "RelMoveTo" : Return VisRowTags.visTagMoveTo
            Case "LineTo", "RelLineTo" : Return VisRowTags.visTagLineTo
            Case Else : Return VisRowTags.visTagDefault
        End Select
    End Function

    ''' <summary>The LayerMember cell keeps the indices of the page's layers the shape is on; the model keeps names.</summary>
    Public Shared Function LayerIndices(ByVal shp As Shape, ByVal sheet As Shape) As String
        If shp.mLayers.Count = 0 OrElse sheet Is Nothing Then Return Nothing
        Dim lyrs As New Layers(sheet)
        Dim list As New List(Of String)
        For Each strName As String In shp.mLayers
            For i As Integer = 1 To lyrs.Count
                If String.Equals(lyrs.Item(i).Name, strName, StringComparison.OrdinalIgnoreCase) Then list.Add(CStr(i - 1))
            Next
        Next
        Return String.Join(";", list)
    End Function

    Public Shared Sub SetLayers(ByVal shp As Shape, ByVal sheet As Shape, ByVal indices As String)
        If String.IsNullOrEmpty(indices) OrElse sheet Is Nothing Then Return
        Dim lyrs As New Layers(sheet)
        For Each strIndex As String In indices.Split(";"c)
            Dim i As Integer
            If Integer.TryParse(strIndex, i) AndAlso i >= 0 AndAlso i < lyrs.Count Then shp.mLayers.Add(lyrs.Item(i + 1).Name)
        Next
    End Sub

#End Region

End Class
