' Stands in for Microsoft Visio's interop library (Microsoft.Office.Interop.Visio): reading and writing the Visio
' 2013 package (.vsdx .vsdm .vstx .vstm .vssx .vssm) with System.IO.Packaging: document and document sheet, pages
' with their shapes (groups nested), cells (N, V, U, F), sections and rows, connects, masters, the document
' properties (docProps/core.xml, docProps/app.xml) and each SolutionXML element in a part of its own listed in
' visio/solutions/solutions.xml, as Visio keeps them.

Imports System.IO
Imports System.IO.Compression
Imports System.IO.Packaging
Imports System.Text
Imports System.Xml

''' <summary>
''' Writes a whole package into a temporary file that then replaces the target, and reads a package
''' by following relationships from the package root to the document, masters, pages, solutions and
''' windows parts. Unlike Visio, the document part gets only DocumentSettings and a DocumentSheet,
''' with no style sheets, colors or fonts. The LineStyle, FillStyle and TextStyle ids a shape
''' carries therefore name nothing in the saved file.
''' </summary>
Friend NotInheritable Class VisioPackage

    Public Const NS_MAIN As String = "http://schemas.microsoft.com/office/visio/2012/main"
    Public Const NS_REL As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    Private Const NS_CORE As String = "http://schemas.openxmlformats.org/package/2006/metadata/core-properties"
    Private Const NS_DC As String = "http://purl.org/dc/elements/1.1/"
    Private Const NS_DCTERMS As String = "http://purl.org/dc/terms/"
    Private Const NS_XSI As String = "http://www.w3.org/2001/XMLSchema-instance"
    Private Const NS_APP As String = "http://schemas.openxmlformats.org/officeDocument/2006/extended-properties"
    Private Const NS_VT As String = "http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes"

    Private Const REL_DOCUMENT As String = "http://schemas.microsoft.com/visio/2010/relationships/document"
    Private Const REL_CORE As String = "http://schemas.openxmlformats.org/package/2006/relationships/metadata/core-properties"
    Private Const REL_APP As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/extended-properties"
    Private Const REL_PAGES As String = "http://schemas.microsoft.com/visio/2010/relationships/pages"
    Private Const REL_PAGE As String = "http://schemas.microsoft.com/visio/2010/relationships/page"
    Private Const REL_MASTERS As String = "http://schemas.microsoft.com/visio/2010/relationships/masters"
    Private Const REL_MASTER As String = "http://schemas.microsoft.com/visio/2010/relationships/master"
    Private Const REL_SOLUTIONS As String = "http://schemas.microsoft.com/visio/2010/relationships/solutions"
    Private Const REL_SOLUTION As String = "http://schemas.microsoft.com/visio/2010/relationships/solution"
    Private Const REL_WINDOWS As String = "http://schemas.microsoft.com/visio/2010/relationships/windows"

    ''' <summary>Windows-1252: the encoding Visio (and part 009) keep a solution part in, without a declaration.</summary>
    Private Const ANSI_CODE_PAGE As Integer = 1252

#Region "Saving"

    Public Shared Sub Save(ByVal doc As Document, ByVal fileName As String)
        Dim strTemp As String = fileName & ".tmp" & Guid.NewGuid().ToString("N").Substring(0, 6)
        SeedPackage(strTemp)
        Using pkg As Package = Package.Open(strTemp, FileMode.Open, FileAccess.ReadWrite)
            Dim partDoc As PackagePart = pkg.CreatePart(New Uri("/visio/document.xml", UriKind.Relative), MainContentType(fileName), CompressionOption.Normal)
            pkg.CreateRelationship(partDoc.Uri, TargetMode.Internal, REL_DOCUMENT, "rId1")
            WriteCore(pkg, doc)
            WriteApp(pkg, doc)

            Dim xDoc As XmlDocument = NewVisioXml("VisioDocument")
            xDoc.DocumentElement.AppendChild(xDoc.CreateElement("DocumentSettings", NS_MAIN))
            Dim xSheet As XmlElement = xDoc.CreateElement("DocumentSheet", NS_MAIN)
            xSheet.SetAttribute("NameU", "TheDoc")
            xSheet.SetAttribute("Name", "TheDoc")
            WriteSheet(xSheet, doc.mDocSheet, Nothing)
            xDoc.DocumentElement.AppendChild(xSheet)
            WriteXml(partDoc, xDoc)

            WriteMasters(pkg, partDoc, doc)
            WritePages(pkg, partDoc, doc)
            WriteSolutions(pkg, partDoc, doc)
            WriteWindows(pkg, partDoc, doc, fileName)
        End Using
        If File.Exists(fileName) Then File.Delete(fileName)
        File.Move(strTemp, fileName)
    End Sub

    ''' <summary>Starts the file as an empty package (content types and package relationships only): Mono's
    ''' Package.Open with FileMode.Create leaves an empty relationships part that it then fails to read.</summary>
    Private Shared Sub SeedPackage(ByVal fileName As String)
        Using z As ZipArchive = ZipFile.Open(fileName, ZipArchiveMode.Create)
            Using w As New StreamWriter(z.CreateEntry("[Content_Types].xml").Open(), New UTF8Encoding(False))
                w.Write("<?xml version=""1.0"" encoding=""utf-8""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml"" /></Types>")
            End Using
            Using w As New StreamWriter(z.CreateEntry("_rels/.rels").Open(), New UTF8Encoding(False))
                w.Write("<?xml version=""1.0"" encoding=""utf-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"" />")
            End Using
        End Using
    End Sub

    Public Shared Function MainContentType(ByVal fileName As String) As String
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".vsdm" : Return "application/vnd.ms-visio.drawing.macroEnabled.main+xml"
            Case ".vstx", ".vst" : Return "application/vnd.ms-visio.template.main+xml"
            Case ".vstm" : Return "application/vnd.ms-visio.template.macroEnabled.main+xml"
            Case ".vssx", ".vss" : Return "application/vnd.ms-visio.stencil.main+xml"
            Case ".vssm" : Return "application/vnd.ms-visio.stencil.macroEnabled.main+xml"
            Case Else : Return "application/vnd.ms-visio.drawing.main+xml"
        End Select
    End Function

    Private Shared Function NewVisioXml(ByVal rootName As String) As XmlDocument
        Dim x As New XmlDocument()
        x.AppendChild(x.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Dim root As XmlElement = x.CreateElement(rootName, NS_MAIN)
        root.SetAttribute("xmlns:r", NS_REL)
        x.AppendChild(root)
        Return x
    End Function

    Private Shared Sub WriteXml(ByVal part As PackagePart, ByVal x As XmlDocument)
        Using s As Stream = part.GetStream(FileMode.Create, FileAccess.Write)
            Using w As XmlWriter = XmlWriter.Create(s, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                x.Save(w)
            End Using
        End Using
    End Sub

    Private Shared Sub WriteCore(ByVal pkg As Package, ByVal doc As Document)
        Dim part As PackagePart = pkg.CreatePart(New Uri("/docProps/core.xml", UriKind.Relative), "application/vnd.openxmlformats-package.core-properties+xml", CompressionOption.Normal)
        pkg.CreateRelationship(part.Uri, TargetMode.Internal, REL_CORE, "rId2")
        Dim x As New XmlDocument()
        x.AppendChild(x.CreateXmlDeclaration("1.0", "utf-8", "yes"))
        Dim root As XmlElement = x.CreateElement("cp", "coreProperties", NS_CORE)
        root.SetAttribute("xmlns:dc", NS_DC)
        root.SetAttribute("xmlns:dcterms", NS_DCTERMS)
        root.SetAttribute("xmlns:xsi", NS_XSI)
        x.AppendChild(root)
        Dim strNow As String = Date.UtcNow.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'")
        AddText(root, "dc", "title", NS_DC, doc.Title)
        AddText(root, "dc", "subject", NS_DC, doc.Subject)
        AddText(root, "dc", "creator", NS_DC, doc.Creator)
        AddText(root, "cp", "keywords", NS_CORE, doc.Keywords)
        AddText(root, "dc", "description", NS_DC, doc.Description)
        AddText(root, "cp", "category", NS_CORE, doc.Category)
        ' Both created and modified get the time of saving, where Visio keeps the created time the
        ' document already had. ReadProperties does not read either of them back.
        For Each strName As String In New String() {"created", "modified"}
            Dim e As XmlElement = AddText(root, "dcterms", strName, NS_DCTERMS, strNow)
            e.SetAttribute("type", NS_XSI, "dcterms:W3CDTF")
        Next
        WriteXml(part, x)
    End Sub

    Private Shared Sub WriteApp(ByVal pkg As Package, ByVal doc As Document)
        Dim part As PackagePart = pkg.CreatePart(New Uri("/docProps/app.xml", UriKind.Relative), "application/vnd.openxmlformats-officedocument.extended-properties+xml", CompressionOption.Normal)
        pkg.CreateRelationship(part.Uri, TargetMode.Internal, REL_APP, "rId3")
        Dim x As New XmlDocument()
        x.AppendChild(x.CreateXmlDeclaration("1.0", "utf-8", "yes"))
        Dim root As XmlElement = x.CreateElement("Properties", NS_APP)
        root.SetAttribute("xmlns:vt", NS_VT)
        x.AppendChild(root)
        AddText(root, Nothing, "Application", NS_APP, "Microsoft Visio")
        AddText(root, Nothing, "Manager", NS_APP, doc.Manager)
        AddText(root, Nothing, "Company", NS_APP, doc.Company)
        ' The time the drawing was last edited, where part 009 reads and sets it.
        Dim prop As XmlElement = x.CreateElement("property", NS_APP)
        prop.SetAttribute("name", "TimeEdited")
        AddText(prop, "vt", "filetime", NS_VT, Date.UtcNow.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'"))
        root.AppendChild(prop)
        WriteXml(part, x)
    End Sub

    Private Shared Function AddText(ByVal parent As XmlElement, ByVal prefix As String, ByVal name As String, ByVal ns As String, ByVal text As String) As XmlElement
        Dim e As XmlElement = If(prefix Is Nothing, parent.OwnerDocument.CreateElement(name, ns), parent.OwnerDocument.CreateElement(prefix, name, ns))
        e.InnerText = If(text, "")
        parent.AppendChild(e)
        Return e
    End Function

    Private Shared Sub WriteMasters(ByVal pkg As Package, ByVal partDoc As PackagePart, ByVal doc As Document)
        If doc.mMasters.mList.Count = 0 Then Return
        Dim part As PackagePart = pkg.CreatePart(New Uri("/visio/masters/masters.xml", UriKind.Relative), "application/vnd.ms-visio.masters+xml", CompressionOption.Normal)
        partDoc.CreateRelationship(New Uri("masters/masters.xml", UriKind.Relative), TargetMode.Internal, REL_MASTERS, "rId1")
        Dim x As XmlDocument = NewVisioXml("Masters")
        Dim n As Integer = 0
        For Each m As Master In doc.mMasters.mList
            n += 1
            Dim e As XmlElement = x.CreateElement("Master", NS_MAIN)
            e.SetAttribute("ID", CStr(m.mID))
            e.SetAttribute("NameU", m.NameU)
            e.SetAttribute("Name", m.mName)
            If m.mPrompt.Length > 0 Then e.SetAttribute("Prompt", m.mPrompt)
            e.SetAttribute("UniqueID", m.UniqueID)
            e.SetAttribute("BaseID", m.BaseID)
            e.SetAttribute("IconSize", CStr(m.mIconSize))
            If m.mHidden Then e.SetAttribute("Hidden", "1")
            If m.mMatchByName Then e.SetAttribute("MatchByName", "1")
            Dim xSheet As XmlElement = x.CreateElement("PageSheet", NS_MAIN)
            WriteSheet(xSheet, m.mSheet, Nothing)
            e.AppendChild(xSheet)
            Dim rel As XmlElement = x.CreateElement("Rel", NS_MAIN)
            rel.SetAttribute("id", NS_REL, "rId" & n)
            e.AppendChild(rel)
            x.DocumentElement.AppendChild(e)
            Dim partM As PackagePart = pkg.CreatePart(New Uri("/visio/masters/master" & n & ".xml", UriKind.Relative), "application/vnd.ms-visio.master+xml", CompressionOption.Normal)
            part.CreateRelationship(New Uri("master" & n & ".xml", UriKind.Relative), TargetMode.Internal, REL_MASTER, "rId" & n)
            WriteXml(partM, ContentsXml("MasterContents", m.mShapes, m.mConnects, m.mSheet))
        Next
        WriteXml(part, x)
    End Sub

    Private Shared Sub WritePages(ByVal pkg As Package, ByVal partDoc As PackagePart, ByVal doc As Document)
        Dim part As PackagePart = pkg.CreatePart(New Uri("/visio/pages/pages.xml", UriKind.Relative), "application/vnd.ms-visio.pages+xml", CompressionOption.Normal)
        partDoc.CreateRelationship(New Uri("pages/pages.xml", UriKind.Relative), TargetMode.Internal, REL_PAGES, "rId2")
        Dim x As XmlDocument = NewVisioXml("Pages")
        Dim n As Integer = 0
        For Each p As Page In doc.mPages.mList
            n += 1
            Dim e As XmlElement = x.CreateElement("Page", NS_MAIN)
            e.SetAttribute("ID", CStr(p.mID))
            e.SetAttribute("NameU", p.NameU)
            e.SetAttribute("Name", p.mName)
            If p.mBackground Then e.SetAttribute("Background", "1")
            If p.mBackPage IsNot Nothing Then e.SetAttribute("BackPage", CStr(p.mBackPage.mID))
            Dim xSheet As XmlElement = x.CreateElement("PageSheet", NS_MAIN)
            xSheet.SetAttribute("UniqueID", p.mSheet.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
            WriteSheet(xSheet, p.mSheet, Nothing)
            e.AppendChild(xSheet)
            Dim rel As XmlElement = x.CreateElement("Rel", NS_MAIN)
            rel.SetAttribute("id", NS_REL, "rId" & n)
            e.AppendChild(rel)
            x.DocumentElement.AppendChild(e)
            Dim partP As PackagePart = pkg.CreatePart(New Uri("/visio/pages/page" & n & ".xml", UriKind.Relative), "application/vnd.ms-visio.page+xml", CompressionOption.Normal)
            part.CreateRelationship(New Uri("page" & n & ".xml", UriKind.Relative), TargetMode.Internal, REL_PAGE, "rId" & n)
            WriteXml(partP, ContentsXml("PageContents", p.mShapes, p.mConnects, p.mSheet))
        Next
        WriteXml(part, x)
    End Sub

    Private Shared Function ContentsXml(ByVal rootName As String, ByVal shapes As Shapes, ByVal connects As List(Of Connect), ByVal sheet As Shape) As XmlDocument
        Dim x As XmlDocument = NewVisioXml(rootName)
        If shapes.mList.Count > 0 Then x.DocumentElement.AppendChild(ShapesXml(x, shapes, sheet))
        If connects.Count > 0 Then
            Dim xConnects As XmlElement = x.CreateElement("Connects", NS_MAIN)
            For Each c As Connect In connects
                Dim e As XmlElement = x.CreateElement("Connect", NS_MAIN)
                e.SetAttribute("FromSheet", CStr(c.mFromSheet.mID))
                If c.mFromCell IsNot Nothing Then e.SetAttribute("FromCell", c.mFromCell.Name)
                e.SetAttribute("FromPart", CStr(c.mFromPart))
                e.SetAttribute("ToSheet", CStr(c.mToSheet.mID))
                If c.mToCell IsNot Nothing Then e.SetAttribute("ToCell", c.mToCell.Name)
                e.SetAttribute("ToPart", CStr(c.mToPart))
                xConnects.AppendChild(e)
            Next
            x.DocumentElement.AppendChild(xConnects)
        End If
        Return x
    End Function

    Private Shared Function ShapesXml(ByVal x As XmlDocument, ByVal shapes As Shapes, ByVal sheet As Shape) As XmlElement
        Dim xShapes As XmlElement = x.CreateElement("Shapes", NS_MAIN)
        For Each shp As Shape In shapes.mList
            Dim e As XmlElement = x.CreateElement("Shape", NS_MAIN)
            e.SetAttribute("ID", CStr(shp.mID))
            If shp.mName.Length > 0 Then
                e.SetAttribute("NameU", shp.NameU)
                e.SetAttribute("Name", shp.mName)
            End If
            ' Visio also writes Type "Foreign" for pictures and embedded objects. Here such a
            ' shape is saved as Shape or Group, and ReadShapes keeps only Guide.
            e.SetAttribute("Type", If(shp.mShapes.mList.Count > 0, "Group", If(shp.mType = VisShapeTypes.visTypeGuide, "Guide", "Shape")))
            If shp.mInstanceOf IsNot Nothing Then e.SetAttribute("Master", CStr(shp.mInstanceOf.mID))
            ' Every shape of a saved package carries a unique id, as part 009 expects of the files it reads.
            e.SetAttribute("UniqueID", shp.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID))
            If shp.mLineStyle.Length > 0 Then e.SetAttribute("LineStyle", shp.mLineStyle)
            If shp.mFillStyle.Length > 0 Then e.SetAttribute("FillStyle", shp.mFillStyle)
            If shp.mTextStyle.Length > 0 Then e.SetAttribute("TextStyle", shp.mTextStyle)
            If shp.mOneD Then
                For Each strCell As String In New String() {"BeginX", "BeginY", "EndX", "EndY"}
                    Dim c As Cell = shp.Cells(strCell)
                    If c.mFormula.Length = 0 Then c.mFormula = "0 in"
                Next
            End If
            WriteSheet(e, shp, sheet)
            If shp.mText.Length > 0 Then
                Dim t As XmlElement = x.CreateElement("Text", NS_MAIN)
                t.InnerText = shp.mText
                e.AppendChild(t)
            End If
            If shp.mShapes.mList.Count > 0 Then e.AppendChild(ShapesXml(x, shp.mShapes, sheet))
            xShapes.AppendChild(e)
        Next
        Return xShapes
    End Function

    ''' <summary>Writes a sheet's object-section cells, then its sections of rows.</summary>
    Private Shared Sub WriteSheet(ByVal e As XmlElement, ByVal shp As Shape, ByVal layerSheet As Shape)
        Dim x As XmlDocument = e.OwnerDocument
        Dim objSection As Section = shp.GetSection(VisSectionIndices.visSectionObject, False)
        If objSection IsNot Nothing Then
            For Each r As Row In objSection.mRows
                For Each c As Cell In r.mCells.Values
                    If c.mFormula.Length = 0 OrElse c.Name = "LayerMember" Then Continue For
                    e.AppendChild(CellXml(x, c.Name, c))
                Next
            Next
        End If
        Dim strLayers As String = VisioFile.LayerIndices(shp, layerSheet)
        If strLayers IsNot Nothing Then
            Dim l As XmlElement = x.CreateElement("Cell", NS_MAIN)
            l.SetAttribute("N", "LayerMember")
            l.SetAttribute("V", strLayers)
            e.AppendChild(l)
        End If
        For Each kv As KeyValuePair(Of Integer, Section) In shp.mSections
            Dim strSection As String = VisioFile.SectionName(kv.Key)
            If strSection Is Nothing Then Continue For
            Dim xs As XmlElement = x.CreateElement("Section", NS_MAIN)
            xs.SetAttribute("N", strSection)
            Dim blnGeometry As Boolean = strSection = "Geometry"
            If blnGeometry Then xs.SetAttribute("IX", CStr(kv.Key - VisSectionIndices.visSectionFirstComponent))
            For Each r As Row In kv.Value.mRows
                Dim xParent As XmlElement = xs
                If Not (blnGeometry AndAlso r.Index = 0) Then
                    Dim xr As XmlElement = x.CreateElement("Row", NS_MAIN)
                    If r.mName.Length > 0 AndAlso kv.Key <> VisSectionIndices.visSectionLayer Then
                        xr.SetAttribute("N", r.mName)
                    Else
                        xr.SetAttribute("IX", CStr(r.Index))
                    End If
                    Dim strTag As String = VisioFile.RowTagName(r.mRowType)
                    If strTag IsNot Nothing Then xr.SetAttribute("T", strTag)
                    xs.AppendChild(xr)
                    xParent = xr
                End If
                For Each c As Cell In r.mCells.Values
                    If c.mFormula.Length = 0 Then Continue For
                    xParent.AppendChild(CellXml(x, VisioFile.ColumnName(kv.Key, r.Index, c.mColumn), c))
                Next
                ' Visio writes every cell of a data row; an unset Value is written as empty text, an
                ' unset Type or Invisible as 0.
                If kv.Key = VisSectionIndices.visSectionProp Then
                    For Each strCell As String In {"Value", "Type", "Invisible"}
                        If xParent.SelectSingleNode("*[@N='" & strCell & "']") Is Nothing Then
                            Dim xc As XmlElement = x.CreateElement("Cell", NS_MAIN)
                            xc.SetAttribute("N", strCell)
                            xc.SetAttribute("V", If(strCell = "Value", "", "0"))
                            If strCell = "Value" Then xc.SetAttribute("U", "STR")
                            xParent.AppendChild(xc)
                        End If
                    Next
                End If
            Next
            e.AppendChild(xs)
        Next
    End Sub

    Private Shared Function CellXml(ByVal x As XmlDocument, ByVal name As String, ByVal c As Cell) As XmlElement
        Dim e As XmlElement = x.CreateElement("Cell", NS_MAIN)
        e.SetAttribute("N", name)
        Dim strValue As String = Nothing
        Dim strUnit As String = Nothing
        VisioFile.ValueOf(c, strValue, strUnit)
        e.SetAttribute("V", strValue)
        If strUnit IsNot Nothing Then e.SetAttribute("U", strUnit)
        e.SetAttribute("F", c.mFormula)
        Return e
    End Function

    Private Shared Sub WriteSolutions(ByVal pkg As Package, ByVal partDoc As PackagePart, ByVal doc As Document)
        If doc.mSolutionXml.Count = 0 Then Return
        Dim part As PackagePart = pkg.CreatePart(New Uri("/visio/solutions/solutions.xml", UriKind.Relative), "application/vnd.ms-visio.solutions+xml", CompressionOption.Normal)
        partDoc.CreateRelationship(New Uri("solutions/solutions.xml", UriKind.Relative), TargetMode.Internal, REL_SOLUTIONS, "rId3")
        Dim x As XmlDocument = NewVisioXml("Solutions")
        Dim n As Integer = 0
        For Each kv As KeyValuePair(Of String, String) In doc.mSolutionXml
            n += 1
            Dim e As XmlElement = x.CreateElement("Solution", NS_MAIN)
            e.SetAttribute("Name", kv.Key)
            Dim rel As XmlElement = x.CreateElement("Rel", NS_MAIN)
            rel.SetAttribute("id", NS_REL, "rId" & n)
            e.AppendChild(rel)
            x.DocumentElement.AppendChild(e)
            Dim partS As PackagePart = pkg.CreatePart(New Uri("/visio/solutions/solution" & n & ".xml", UriKind.Relative), "application/vnd.ms-visio.solution+xml", CompressionOption.Normal)
            part.CreateRelationship(New Uri("solution" & n & ".xml", UriKind.Relative), TargetMode.Internal, REL_SOLUTION, "rId" & n)
            ' The element as the document holds it, in windows-1252 and with no declaration.
            Dim bytes() As Byte = Encoding.GetEncoding(ANSI_CODE_PAGE).GetBytes(StripDeclaration(kv.Value))
            Using s As Stream = partS.GetStream(FileMode.Create, FileAccess.Write)
                s.Write(bytes, 0, bytes.Length)
            End Using
        Next
        WriteXml(part, x)
    End Sub

    ''' <summary>visio/windows.xml as Visio 2013 writes it: the document's drawing window (WindowType "Drawing",
    ''' the ID of the page it shows) and a "Stencil" window for each stencil docked in it (ParentWindow, the
    ''' stencil's Document path). A document with no window open keeps the windows part it was read with.</summary>
    Private Shared Sub WriteWindows(ByVal pkg As Package, ByVal partDoc As PackagePart, ByVal doc As Document, ByVal fileName As String)
        Dim part As PackagePart = pkg.CreatePart(New Uri("/visio/windows.xml", UriKind.Relative), "application/vnd.ms-visio.windows+xml", CompressionOption.Normal)
        partDoc.CreateRelationship(New Uri("windows.xml", UriKind.Relative), TargetMode.Internal, REL_WINDOWS, "rId4")
        Dim win As Window = doc.mApp.mWindows.mList.Find(Function(w) w.mDocument Is doc)
        If win Is Nothing AndAlso doc.mWindowsXml IsNot Nothing Then
            WriteXml(part, doc.mWindowsXml)
            Return
        End If
        Dim x As XmlDocument = NewVisioXml("Windows")
        ' The client area is fixed at 1024 by 768 and the drawing window at ViewScale 1, where
        ' Visio records its actual window sizes and zoom.
        x.DocumentElement.SetAttribute("ClientWidth", "1024")
        x.DocumentElement.SetAttribute("ClientHeight", "768")
        Dim e As XmlElement = x.CreateElement("Window", NS_MAIN)
        e.SetAttribute("ID", "0")
        Select Case Path.GetExtension(fileName).ToLowerInvariant()
            Case ".vss", ".vssx", ".vssm", ".vsx"
                e.SetAttribute("WindowType", "Stencil")
                e.SetAttribute("WindowState", "67109889")
                e.SetAttribute("WindowLeft", "0")
                e.SetAttribute("WindowTop", "0")
                e.SetAttribute("WindowWidth", "200")
                e.SetAttribute("WindowHeight", "768")
            Case Else
                e.SetAttribute("WindowType", "Drawing")
                e.SetAttribute("WindowState", "1073741824")
                e.SetAttribute("WindowLeft", "0")
                e.SetAttribute("WindowTop", "0")
                e.SetAttribute("WindowWidth", "1024")
                e.SetAttribute("WindowHeight", "768")
                e.SetAttribute("ContainerType", "Page")
                Dim p As Page = If(win IsNot Nothing, CType(win.Page, Page), doc.mPages.mList.Find(Function(q) Not q.mBackground))
                If p IsNot Nothing Then e.SetAttribute("Page", CStr(p.mID))
                e.SetAttribute("ViewScale", "1")
        End Select
        x.DocumentElement.AppendChild(e)
        If win IsNot Nothing Then
            Dim n As Integer = 0
            For Each st As Document In win.mDocked
                n += 1
                Dim xs As XmlElement = x.CreateElement("Window", NS_MAIN)
                xs.SetAttribute("ID", CStr(n))
                xs.SetAttribute("WindowType", "Stencil")
                xs.SetAttribute("WindowState", "67109889")
                xs.SetAttribute("ParentWindow", "0")
                xs.SetAttribute("Document", st.FullName)
                If st.mReadOnly Then xs.SetAttribute("ReadOnly", "1")
                x.DocumentElement.AppendChild(xs)
            Next
        End If
        WriteXml(part, x)
    End Sub

    Private Shared Function StripDeclaration(ByVal text As String) As String
        Dim s As String = If(text, "").TrimStart()
        If s.StartsWith("<?xml") Then
            Dim i As Integer = s.IndexOf("?>")
            If i >= 0 Then s = s.Substring(i + 2).TrimStart()
        End If
        Return s
    End Function

#End Region

#Region "Loading"

    ''' <summary>
    ''' Reads only the parts reached through the relationships below. Theme, media, data-recordset
    ''' and comment parts that Visio keeps in a package are not read, so a Save after this Load
    ''' writes the package without them.
    ''' </summary>
    Public Shared Sub Load(ByVal doc As Document, ByVal fileName As String)
        Using pkg As Package = Package.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim partDoc As PackagePart = RelatedPart(pkg, Nothing, REL_DOCUMENT)
            If partDoc Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Not a Visio package: " & fileName, -2032466955)
            ReadProperties(pkg, doc)
            Dim xDoc As XmlDocument = ReadXml(partDoc)
            Dim ns As XmlNamespaceManager = NsManager(xDoc)
            Dim xSheet As XmlElement = CType(xDoc.DocumentElement.SelectSingleNode("v:DocumentSheet", ns), XmlElement)
            If xSheet IsNot Nothing Then ReadSheet(xSheet, doc.mDocSheet, ns, Nothing)

            Dim masterIds As New Dictionary(Of Integer, Master)
            Dim partMasters As PackagePart = RelatedPart(pkg, partDoc, REL_MASTERS)
            If partMasters IsNot Nothing Then
                Dim x As XmlDocument = ReadXml(partMasters)
                For Each e As XmlElement In x.DocumentElement.SelectNodes("v:Master", ns)
                    Dim m As New Master(doc)
                    m.mID = IntAttr(e, "ID", doc.mNextMasterID + 1)
                    doc.mNextMasterID = Math.Max(doc.mNextMasterID, m.mID)
                    m.mName = e.GetAttribute("Name")
                    m.mNameU = e.GetAttribute("NameU")
                    If m.mName.Length = 0 Then m.mName = m.mNameU
                    m.mPrompt = e.GetAttribute("Prompt")
                    m.mUniqueID = e.GetAttribute("UniqueID")
                    m.mBaseID = e.GetAttribute("BaseID")
                    m.mHidden = e.GetAttribute("Hidden") = "1"
                    m.mMatchByName = e.GetAttribute("MatchByName") = "1"
                    If e.HasAttribute("IconSize") Then m.mIconSize = CShort(IntAttr(e, "IconSize", 1))
                    Dim xs As XmlElement = CType(e.SelectSingleNode("v:PageSheet", ns), XmlElement)
                    If xs IsNot Nothing Then ReadSheet(xs, m.mSheet, ns, Nothing)
                    doc.mMasters.mList.Add(m)
                    masterIds(m.mID) = m
                    Dim partM As PackagePart = RelPart(pkg, partMasters, e, ns)
                    If partM IsNot Nothing Then ReadContents(ReadXml(partM), ns, m.mShapes, m.mConnects, m.mSheet, masterIds)
                    m.mNextID = MaxID(m.mShapes)
                Next
            End If

            Dim partPages As PackagePart = RelatedPart(pkg, partDoc, REL_PAGES)
            If partPages IsNot Nothing Then
                Dim x As XmlDocument = ReadXml(partPages)
                Dim backPages As New Dictionary(Of Page, Integer)
                For Each e As XmlElement In x.DocumentElement.SelectNodes("v:Page", ns)
                    Dim p As New Page(doc)
                    p.mID = IntAttr(e, "ID", doc.mNextPageID)
                    doc.mNextPageID = Math.Max(doc.mNextPageID, p.mID + 1)
                    p.mName = e.GetAttribute("Name")
                    p.mNameU = e.GetAttribute("NameU")
                    If p.mName.Length = 0 Then p.mName = p.mNameU
                    p.mBackground = e.GetAttribute("Background") = "1"
                    If e.HasAttribute("BackPage") Then backPages(p) = IntAttr(e, "BackPage", -1)
                    Dim xs As XmlElement = CType(e.SelectSingleNode("v:PageSheet", ns), XmlElement)
                    If xs IsNot Nothing Then
                        p.mSheet.mUniqueID = xs.GetAttribute("UniqueID")
                        ReadSheet(xs, p.mSheet, ns, Nothing)
                    End If
                    doc.mPages.mList.Add(p)
                    Dim partP As PackagePart = RelPart(pkg, partPages, e, ns)
                    If partP IsNot Nothing Then ReadContents(ReadXml(partP), ns, p.mShapes, p.mConnects, p.mSheet, masterIds)
                    p.mNextID = MaxID(p.mShapes)
                Next
                For Each kv As KeyValuePair(Of Page, Integer) In backPages
                    kv.Key.mBackPage = doc.mPages.mList.Find(Function(q) q.mID = kv.Value)
                Next
            End If

            Dim partSolutions As PackagePart = RelatedPart(pkg, partDoc, REL_SOLUTIONS)
            If partSolutions IsNot Nothing Then
                Dim x As XmlDocument = ReadXml(partSolutions)
                For Each e As XmlElement In x.DocumentElement.SelectNodes("v:Solution", ns)
                    Dim partS As PackagePart = RelPart(pkg, partSolutions, e, ns)
                    If partS Is Nothing Then Continue For
                    Dim strText As String
                    Using s As Stream = partS.GetStream(FileMode.Open, FileAccess.Read)
                        Using ms As New MemoryStream()
                            s.CopyTo(ms)
                            strText = Encoding.GetEncoding(ANSI_CODE_PAGE).GetString(ms.ToArray())
                        End Using
                    End Using
                    doc.mSolutionXml.Add(New KeyValuePair(Of String, String)(e.GetAttribute("Name"), StripDeclaration(strText)))
                Next
            End If

            Dim partWindows As PackagePart = RelatedPart(pkg, partDoc, REL_WINDOWS)
            If partWindows IsNot Nothing Then doc.mWindowsXml = ReadXml(partWindows)
        End Using
    End Sub

    Friend Shared Function MaxID(ByVal shapes As Shapes) As Integer
        Dim n As Integer = 0
        For Each shp As Shape In shapes.mList
            n = Math.Max(n, shp.mID)
            n = Math.Max(n, MaxID(shp.mShapes))
        Next
        Return n
    End Function

    Friend Shared Function IntAttr(ByVal e As XmlElement, ByVal name As String, ByVal defaultValue As Integer) As Integer
        Dim n As Integer
        If Integer.TryParse(e.GetAttribute(name), n) Then Return n
        Return defaultValue
    End Function

    Private Shared Function NsManager(ByVal x As XmlDocument) As XmlNamespaceManager
        Dim ns As New XmlNamespaceManager(x.NameTable)
        ns.AddNamespace("v", NS_MAIN)
        ns.AddNamespace("r", NS_REL)
        Return ns
    End Function

    Private Shared Function ReadXml(ByVal part As PackagePart) As XmlDocument
        Dim x As New XmlDocument()
        Using s As Stream = part.GetStream(FileMode.Open, FileAccess.Read)
            x.Load(s)
        End Using
        Return x
    End Function

    Private Shared Function RelatedPart(ByVal pkg As Package, ByVal source As PackagePart, ByVal relType As String) As PackagePart
        Dim rels As PackageRelationshipCollection = If(source Is Nothing, pkg.GetRelationshipsByType(relType), source.GetRelationshipsByType(relType))
        For Each rel As PackageRelationship In rels
            Dim partUri As Uri = PackUriHelper.ResolvePartUri(If(source Is Nothing, New Uri("/", UriKind.Relative), source.Uri), rel.TargetUri)
            If pkg.PartExists(partUri) Then Return pkg.GetPart(partUri)
        Next
        Return Nothing
    End Function

    ''' <summary>The part a list entry's &lt;Rel r:id&gt; points at.</summary>
    Private Shared Function RelPart(ByVal pkg As Package, ByVal listPart As PackagePart, ByVal e As XmlElement, ByVal ns As XmlNamespaceManager) As PackagePart
        Dim rel As XmlElement = CType(e.SelectSingleNode("v:Rel", ns), XmlElement)
        If rel Is Nothing Then Return Nothing
        Dim strId As String = rel.GetAttribute("id", NS_REL)
        If Not listPart.RelationshipExists(strId) Then Return Nothing
        Dim partUri As Uri = PackUriHelper.ResolvePartUri(listPart.Uri, listPart.GetRelationship(strId).TargetUri)
        If Not pkg.PartExists(partUri) Then Return Nothing
        Return pkg.GetPart(partUri)
    End Function

    Private Shared Sub ReadContents(ByVal x As XmlDocument, ByVal ns As XmlNamespaceManager, ByVal shapes As Shapes, ByVal connects As List(Of Connect), ByVal sheet As Shape, ByVal masterIds As Dictionary(Of Integer, Master))
        Dim xShapes As XmlElement = CType(x.DocumentElement.SelectSingleNode("v:Shapes", ns), XmlElement)
        If xShapes IsNot Nothing Then ReadShapes(xShapes, ns, shapes, Nothing, sheet, masterIds)
        For Each e As XmlElement In x.DocumentElement.SelectNodes("v:Connects/v:Connect", ns)
            ReadConnect(e, shapes, connects)
        Next
    End Sub

    ''' <summary>A Connect element (the same attributes in the package and in .vdx), kept when both its shapes exist.</summary>
    Friend Shared Sub ReadConnect(ByVal e As XmlElement, ByVal shapes As Shapes, ByVal connects As List(Of Connect))
        Dim shpFrom As Shape = FindByID(shapes, IntAttr(e, "FromSheet", -1))
        Dim shpTo As Shape = FindByID(shapes, IntAttr(e, "ToSheet", -1))
        If shpFrom Is Nothing OrElse shpTo Is Nothing Then Return
        Dim cellFrom As Cell = If(e.HasAttribute("FromCell"), shpFrom.FindCell(e.GetAttribute("FromCell"), False), Nothing)
        Dim cellTo As Cell = If(e.HasAttribute("ToCell"), shpTo.FindCell(e.GetAttribute("ToCell"), False), Nothing)
        connects.Add(New Connect(shpFrom, IntAttr(e, "FromPart", 0), cellFrom, shpTo, IntAttr(e, "ToPart", 0), cellTo))
    End Sub

    Private Shared Function FindByID(ByVal shapes As Shapes, ByVal id As Integer) As Shape
        For Each shp As Shape In shapes.mList
            If shp.mID = id Then Return shp
            Dim inner As Shape = FindByID(shp.mShapes, id)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Sub ReadShapes(ByVal xShapes As XmlElement, ByVal ns As XmlNamespaceManager, ByVal shapes As Shapes, ByVal parent As Shape, ByVal sheet As Shape, ByVal masterIds As Dictionary(Of Integer, Master))
        For Each e As XmlElement In xShapes.SelectNodes("v:Shape", ns)
            Dim shp As Shape = shapes.NewShape()
            shp.mParent = parent
            shp.mID = IntAttr(e, "ID", 0)
            shp.mName = e.GetAttribute("Name")
            shp.mNameU = e.GetAttribute("NameU")
            If shp.mName.Length = 0 Then shp.mName = shp.mNameU
            If e.GetAttribute("Type") = "Guide" Then shp.mType = VisShapeTypes.visTypeGuide
            Dim m As Master = Nothing
            If e.HasAttribute("Master") AndAlso masterIds.TryGetValue(IntAttr(e, "Master", -1), m) Then shp.mInstanceOf = m
            shp.mUniqueID = e.GetAttribute("UniqueID")
            shp.mLineStyle = e.GetAttribute("LineStyle")
            shp.mFillStyle = e.GetAttribute("FillStyle")
            shp.mTextStyle = e.GetAttribute("TextStyle")
            ReadSheet(e, shp, ns, sheet)
            shp.mOneD = shp.FindCell("BeginX", False)?.mFormula.Length > 0
            Dim xText As XmlElement = CType(e.SelectSingleNode("v:Text", ns), XmlElement)
            ' Visio's Text element interleaves cp, pp, tp and fld markers that tie runs of text to
            ' Character, Paragraph, Tabs and Field rows. InnerText keeps only the characters, so
            ' those ties are lost on load and are absent from the saved Text.
            If xText IsNot Nothing Then shp.mText = xText.InnerText
            shapes.mList.Add(shp)
            Dim xInner As XmlElement = CType(e.SelectSingleNode("v:Shapes", ns), XmlElement)
            If xInner IsNot Nothing Then ReadShapes(xInner, ns, shp.mShapes, shp, sheet, masterIds)
        Next
    End Sub

    Private Shared Sub ReadSheet(ByVal e As XmlElement, ByVal shp As Shape, ByVal ns As XmlNamespaceManager, ByVal layerSheet As Shape)
        For Each xc As XmlElement In e.SelectNodes("v:Cell", ns)
            Dim strName As String = xc.GetAttribute("N")
            If strName = "LayerMember" Then
                VisioFile.SetLayers(shp, layerSheet, xc.GetAttribute("V"))
                Continue For
            End If
            Dim c As Cell = shp.FindCell(strName, False)
            ' A cell the model has no name for is dropped here, while Visio keeps every cell it
            ' reads. Such cells are therefore gone after the next Save.
            If c Is Nothing Then Continue For
            c.mFormula = VisioFile.FormulaFrom(AttrOrNothing(xc, "F"), AttrOrNothing(xc, "V"), AttrOrNothing(xc, "U"))
        Next
        For Each xs As XmlElement In e.SelectNodes("v:Section", ns)
            Dim intSection As Integer = VisioFile.SectionIndex(xs.GetAttribute("N"), IntAttr(xs, "IX", 0))
            If intSection < 0 Then Continue For
            Dim s As Section = shp.GetSection(intSection, True)
            Dim blnGeometry As Boolean = intSection >= VisSectionIndices.visSectionFirstComponent AndAlso intSection <= VisSectionIndices.visSectionLastComponent
            If blnGeometry Then
                Dim rComponent As New Row(s)
                s.mRows.Add(rComponent)
                ReadCells(xs, ns, rComponent, intSection, 0)
            End If
            For Each xr As XmlElement In xs.SelectNodes("v:Row", ns)
                If xr.GetAttribute("Del") = "1" Then Continue For
                Dim r As New Row(s)
                r.mName = If(xr.HasAttribute("N") AndAlso intSection <> VisSectionIndices.visSectionLayer, xr.GetAttribute("N"), "")
                r.mRowType = VisioFile.RowTagOf(xr.GetAttribute("T"))
                s.mRows.Add(r)
                ReadCells(xr, ns, r, intSection, r.Index)
            Next
        Next
    End Sub

    Private Shared Sub ReadCells(ByVal e As XmlElement, ByVal ns As XmlNamespaceManager, ByVal r As Row, ByVal section As Integer, ByVal row As Integer)
        For Each xc As XmlElement In e.SelectNodes("v:Cell", ns)
            Dim intColumn As Integer = VisioFile.ColumnIndex(section, row, xc.GetAttribute("N"))
            If intColumn < 0 Then Continue For
            r.GetCell(CShort(intColumn)).mFormula = VisioFile.FormulaFrom(AttrOrNothing(xc, "F"), AttrOrNothing(xc, "V"), AttrOrNothing(xc, "U"))
        Next
    End Sub

    Private Shared Function AttrOrNothing(ByVal e As XmlElement, ByVal name As String) As String
        If e.HasAttribute(name) Then Return e.GetAttribute(name)
        Return Nothing
    End Function

    Private Shared Sub ReadProperties(ByVal pkg As Package, ByVal doc As Document)
        Dim partCore As PackagePart = RelatedPart(pkg, Nothing, REL_CORE)
        If partCore IsNot Nothing Then
            Dim x As XmlDocument = ReadXml(partCore)
            For Each n As XmlNode In x.DocumentElement.ChildNodes
                Select Case n.LocalName
                    Case "title" : doc.mProperties("Title") = n.InnerText
                    Case "subject" : doc.mProperties("Subject") = n.InnerText
                    Case "creator" : doc.mProperties("Creator") = n.InnerText
                    Case "keywords" : doc.mProperties("Keywords") = n.InnerText
                    Case "description" : doc.mProperties("Description") = n.InnerText
                    Case "category" : doc.mProperties("Category") = n.InnerText
                End Select
            Next
        End If
        Dim partApp As PackagePart = RelatedPart(pkg, Nothing, REL_APP)
        If partApp IsNot Nothing Then
            Dim x As XmlDocument = ReadXml(partApp)
            For Each n As XmlNode In x.DocumentElement.ChildNodes
                Select Case n.LocalName
                    Case "Manager" : doc.mProperties("Manager") = n.InnerText
                    Case "Company" : doc.mProperties("Company") = n.InnerText
                End Select
            Next
        End If
    End Sub

#End Region

End Class
