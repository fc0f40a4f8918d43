Imports System.IO
Imports System.IO.Packaging
Imports System.Security
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports Renvarex.Infrastructure.Configuration

''' <summary>
''' Helpers for reading and writing the parts of a Visio 2013 package (.vsdx, .vsdm, .vstx, .vstm, .vssx).
''' </summary>
Public Module System_IO_Packaging_Extensions

    ''' <summary>
    ''' Relationship types held by the package itself (/_rels/.rels).
    ''' </summary>
    Public NotInheritable Class RootRelationship
        Public Const VisDocument As String = "http://schemas.microsoft.com/visio/2010/relationships/document"
        Public Const VisFileProperties As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/extended-properties"
        Public Const VisCoreProperties As String = "http://schemas.openxmlformats.org/package/2006/relationships/metadata/core-properties"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Relationship types held by the document part (visio/_rels/document.xml.rels).
    ''' </summary>
    Public NotInheritable Class RelativeRelationship
        Public Const DocumentPages As String = "http://schemas.microsoft.com/visio/2010/relationships/pages"
        Public Const DocumentMasters As String = "http://schemas.microsoft.com/visio/2010/relationships/masters"
        Public Const Solutions As String = "http://schemas.microsoft.com/visio/2010/relationships/solutions"
        Public Const VisioWindowsPart As String = "http://schemas.microsoft.com/visio/2010/relationships/windows"

        Private Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Opens the package, retrying the configured number of times while the file is held by another
    ''' process (AppSettings MaxRetries and RetryInterval, as LoadWithRetries does).
    ''' </summary>
    ''' <remarks>ByRef, so it can be called on a package variable that is still Nothing.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub OpenWithRetries(ByRef package As Package, ByVal fileName As String, ByVal fileAccess As FileAccess)
        Dim share As FileShare = If(fileAccess = FileAccess.Read, FileShare.Read, FileShare.None)
        Dim iAttempts As Integer = 0
        While True
            Try
                package = IO.Packaging.Package.Open(fileName, FileMode.Open, fileAccess, share)
                Return
            Catch exNotFoundDir As DirectoryNotFoundException
                Throw
            Catch exNotFoundFile As FileNotFoundException
                Throw
            Catch exAccess As UnauthorizedAccessException
                Throw
            Catch exSecurity As SecurityException
                Throw
            Catch exIo As IOException
                ' A sharing violation may clear once the other process lets go of the file.
                iAttempts += 1
                If iAttempts >= AppSettings.MaxRetries Then Throw
                Thread.Sleep(AppSettings.RetryInterval)
            End Try
        End While
    End Sub

    ''' <summary>
    ''' The part targeted by the package's first relationship of the given type, or Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPartByRelationshipType(ByVal package As Package, ByVal relationshipType As String) As PackagePart
        For Each relationship As PackageRelationship In package.GetRelationshipsByType(relationshipType)
            Return package.GetPart(relationship.TargetUri, New Uri("/", UriKind.Relative))
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The part targeted by the part's first relationship of the given type, or Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPartByRelationshipType(ByVal part As PackagePart, ByVal relationshipType As String) As PackagePart
        For Each relationship As PackageRelationship In part.GetRelationshipsByType(relationshipType)
            Return part.Package.GetPart(relationship.TargetUri, part.Uri)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The part at a relationship target resolved against the source part's Uri, or Nothing when the
    ''' package holds no such part.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPart(ByVal package As Package, ByVal targetUri As Uri, ByVal baseUri As Uri) As PackagePart
        Dim partUri As Uri = PackUriHelper.ResolvePartUri(baseUri, targetUri)
        If package.PartExists(partUri) Then
            Return package.GetPart(partUri)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the part's content as an XmlDocument.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetXMLDocumentFromPart(ByVal part As PackagePart) As XmlDocument
        Dim document As New XmlDocument
        Using stream As Stream = part.GetStream(FileMode.Open, FileAccess.Read)
            document.Load(stream)
        End Using
        Return document
    End Function

    ''' <summary>
    ''' Replaces the part's content with the node's XML.
    ''' </summary>
    ''' <param name="encoding">The encoding written; Nothing writes UTF-8.</param>
    ''' <param name="omitXmlDeclaration">True writes the XML without its declaration.</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub WriteXmlToPart(ByVal part As PackagePart, ByVal node As XmlNode, ByVal encoding As Encoding, ByVal omitXmlDeclaration As Boolean)
        Dim settings As New XmlWriterSettings
        settings.Encoding = If(encoding, New UTF8Encoding(False))
        settings.OmitXmlDeclaration = omitXmlDeclaration
        settings.ConformanceLevel = ConformanceLevel.Auto
        Using stream As Stream = part.GetStream(FileMode.Create, FileAccess.Write)
            stream.SetLength(0)
            Using writer As XmlWriter = XmlWriter.Create(stream, settings)
                If TypeOf node Is XmlDocument Then
                    ' The declaration, if any, comes from the writer's settings.
                    For Each child As XmlNode In node.ChildNodes
                        If child.NodeType <> XmlNodeType.XmlDeclaration Then child.WriteTo(writer)
                    Next
                Else
                    node.WriteTo(writer)
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Gives the part a new content type. A part's content type cannot be changed in place, so the
    ''' part is replaced by a new one at the same Uri with the same content and relationships.
    ''' </summary>
    ''' <remarks>ByRef: the caller's variable is pointed at the new part.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ChangeContentType(ByRef part As PackagePart, ByVal contentType As String)
        Dim package As Package = part.Package
        Dim partUri As Uri = part.Uri
        Dim compression As CompressionOption = part.CompressionOption
        Dim relationships As List(Of PackageRelationship) = part.GetRelationships().ToList()
        Dim content As New MemoryStream
        Using stream As Stream = part.GetStream(FileMode.Open, FileAccess.Read)
            stream.CopyTo(content)
        End Using

        ' The relationships go first: Mono keeps a deleted part's relationships part, which the new
        ' part would then fail to read.
        For Each relationship As PackageRelationship In relationships
            part.DeleteRelationship(relationship.Id)
        Next
        package.DeletePart(partUri)
        part = package.CreatePart(partUri, contentType, compression)
        Using stream As Stream = part.GetStream(FileMode.Create, FileAccess.Write)
            content.Position = 0
            content.CopyTo(stream)
        End Using
        For Each relationship As PackageRelationship In relationships
            part.CreateRelationship(relationship.TargetUri, relationship.TargetMode, relationship.RelationshipType, relationship.Id)
        Next
    End Sub

End Module
