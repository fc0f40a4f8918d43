Imports System.IO
Imports System.IO.Packaging
Imports System.Text

' Writes the smallest Visio 2013 package the 009 file interface reads: document, pages with one
' page and its shapes, masters with one master, solutions with the Process Navigator SolutionXML,
' and the core and app document properties.
Friend Module VisioPackageBuilder
    ''' <summary>
    ''' This base is joined to document, pages, page, masters, master, solutions and solution to
    ''' form each relationship type the reader follows.
    ''' </summary>
    Private Const Rel As String = "http://schemas.microsoft.com/visio/2010/relationships/"
    ''' <summary>
    ''' These attributes declare the main namespace plus the r prefix that the Rel elements use for
    ''' their relationship ids.
    ''' </summary>
    Private Const Main As String = "xmlns=""http://schemas.microsoft.com/office/visio/2012/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"""

    ''' <summary>
    ''' The content type picks drawing or template. The two XML fragments become the only contents
    ''' of page1's and master1's Shapes elements.
    ''' </summary>
    Friend Sub WritePackage(fileName As String, contentType As String, pageShapesXml As String, masterShapesXml As String)
        ' FileMode.Create overwrites an existing file, so each call starts from an empty package.
        Using package As Package = Package.Open(fileName, FileMode.Create)
            Dim document = AddPart(package, "/visio/document.xml", contentType, "<VisioDocument " & Main & "/>")
            ' The main part is reachable only through this package-level relationship, so without
            ' it the document part cannot be found.
            package.CreateRelationship(document.Uri, TargetMode.Internal, Rel & "document")
            Dim core = AddPart(package, "/docProps/core.xml", "application/vnd.openxmlformats-package.core-properties+xml",
                "<cp:coreProperties xmlns:cp=""http://schemas.openxmlformats.org/package/2006/metadata/core-properties"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:dcterms=""http://purl.org/dc/terms/""><dc:title>T</dc:title><dcterms:modified>2020-01-02T03:04:05Z</dcterms:modified></cp:coreProperties>")
            package.CreateRelationship(core.Uri, TargetMode.Internal, "http://schemas.openxmlformats.org/package/2006/relationships/metadata/core-properties")
            Dim app = AddPart(package, "/docProps/app.xml", "application/vnd.openxmlformats-officedocument.extended-properties+xml",
                "<Properties xmlns=""http://schemas.openxmlformats.org/officeDocument/2006/extended-properties"" xmlns:vt=""http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes""><property name=""TimeEdited""><vt:filetime>2020-01-02T03:04:05Z</vt:filetime></property></Properties>")
            package.CreateRelationship(app.Uri, TargetMode.Internal, "http://schemas.openxmlformats.org/officeDocument/2006/relationships/extended-properties")

            Dim pages = AddPart(package, "/visio/pages/pages.xml", "application/vnd.ms-visio.pages+xml",
                "<Pages " & Main & "><Page ID=""0"" NameU=""Page-1""><PageSheet UniqueID=""{00000000-0000-0000-0000-0000000000AA}""/><Rel r:id=""rId1""/></Page></Pages>")
            document.CreateRelationship(pages.Uri, TargetMode.Internal, Rel & "pages")
            Dim page = AddPart(package, "/visio/pages/page1.xml", "application/vnd.ms-visio.page+xml", "<PageContents " & Main & "><Shapes>" & pageShapesXml & "</Shapes></PageContents>")
            ' The explicit id ties this relationship to the Rel element in pages.xml.
            pages.CreateRelationship(page.Uri, TargetMode.Internal, Rel & "page", "rId1")

            Dim masters = AddPart(package, "/visio/masters/masters.xml", "application/vnd.ms-visio.masters+xml",
                "<Masters " & Main & "><Master ID=""2"" NameU=""Activity""><Rel r:id=""rId1""/></Master></Masters>")
            document.CreateRelationship(masters.Uri, TargetMode.Internal, Rel & "masters")
            Dim master = AddPart(package, "/visio/masters/master1.xml", "application/vnd.ms-visio.master+xml", "<MasterContents " & Main & "><Shapes>" & masterShapesXml & "</Shapes></MasterContents>")
            masters.CreateRelationship(master.Uri, TargetMode.Internal, Rel & "master", "rId1")

            Dim solutions = AddPart(package, "/visio/solutions/solutions.xml", "application/vnd.ms-visio.solutions+xml",
                "<Solutions " & Main & "><Solution Name=""Process Navigator""><Rel r:id=""rId1""/></Solution></Solutions>")
            document.CreateRelationship(solutions.Uri, TargetMode.Internal, Rel & "solutions")
            Dim solution = AddPart(package, "/visio/solutions/solution1.xml", "application/vnd.ms-visio.solution+xml",
                "<SolutionXML Name=""Process Navigator""><Map><Version>21</Version></Map></SolutionXML>")
            solutions.CreateRelationship(solution.Uri, TargetMode.Internal, Rel & "solution", "rId1")
        End Using
    End Sub

    Private Function AddPart(package As Package, uri As String, contentType As String, xml As String) As PackagePart
        Dim part = package.CreatePart(New Uri(uri, UriKind.Relative), contentType)
        ' GetBytes emits no byte-order mark, so each part starts directly with its root element.
        Dim bytes = Encoding.UTF8.GetBytes(xml)
        ' FileMode.Create truncates the part stream before writing.
        Using stream = part.GetStream(FileMode.Create)
            stream.Write(bytes, 0, bytes.Length)
        End Using
        Return part
    End Function
End Module
