' Copies the window layout of a template Visio drawing into every document of the given
' collections, and points each copy's drawing window at that document's own first foreground page.
' FixStencilsFile uses the registered Visio version to choose between a package-based handler and
' one that streams the single-file XML format. Both handlers offer the same three steps: extract
' the windows XML, look up a page, and rewrite the windows section. The template's windows XML and
' its drawing-window Page attribute are read once and then shared. Each target overwrites that
' attribute's value before the whole document is written into it, so targets must be handled one
' at a time. Progress and cancellation go through gEventProgress, and a data-access failure on one
' file is reported without ending the run.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.IO.Packaging
Imports System.Xml

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.DataAccess.Exceptions
Imports Renvarex.Infrastructure

''' <summary>
''' Offers only shared entry points and the nested file handlers; the private constructor prevents
''' instances.
''' </summary>
Public NotInheritable Class FixStencils

    Private Sub New()
        'intentionally left empty
    End Sub

    ''' <summary>
    ''' Opens the template only long enough to pull out its windows document and the drawing-window
    ''' Page attribute. Both objects are then used after the template handler has been disposed, and
    ''' the same pair is handed to every collection.
    ''' </summary>
    Public Shared Sub FixStencilsForProjectEdition(ByVal documentsCollections() As DocumentsBase, ByVal templateFileName As String)
        Dim visioWindowsXmlDocument As XmlDocument
        Dim drawingWindowPageAttribute As XmlAttribute
        ' The template goes through the same factory as the targets, so its format is chosen by
        ' the registered Visio version and not by the file.
        Using [file] As FixStencils.FixStencilsFile = FixStencils.FixStencilsFile.CreateInstance(templateFileName)
            Dim tuple As Tuple(Of XmlDocument, XmlAttribute) = [file].GetWindowsXmlDocumentWithPageIdAttribute()
            visioWindowsXmlDocument = tuple.Item1
            drawingWindowPageAttribute = tuple.Item2
        End Using
        Dim i As Integer = 0
        ' Cancellation is checked before each collection. A collection that is already running
        ' stops at its own per-file check.
        While Not gEventProgress.Cancelled AndAlso i < documentsCollections.Count
            ProcessDocuments(documentsCollections(i), visioWindowsXmlDocument, drawingWindowPageAttribute)
            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Rewrites the windows section of every file in one collection. A file that fails with a
    ''' DataAccessException is reported and skipped, and the loop carries on with the next one.
    ''' </summary>
    Private Shared Sub ProcessDocuments(ByVal documents As DocumentsBase, ByVal templateWindowsXmlDocument As XmlDocument, ByVal drawingWindowPageAttribute As XmlAttribute)
        ' File names are collected up front, so the loop works on a fixed array rather than on the
        ' live collection.
        Dim fullFileNames As String() = documents.AsEnumerable(Of DocumentBase).Select(Function(d As DocumentBase) d.FullPathAndFileName).ToArray()
        Dim i As Integer = 0
        Dim fullFileName As String = vbNullString
        While Not gEventProgress.Cancelled AndAlso i < fullFileNames.Count
            fullFileName = fullFileNames(i)
            gEventProgress.RaiseDisplayProgressMessage(String.Format("Processing '{0}'", fullFileName), ProcessNavigatorConstants.MessageStatus.trLow)
            Try
                Using [file] As FixStencils.FixStencilsFile = FixStencils.FixStencilsFile.CreateInstance(fullFileName)
                    ' The attribute belongs to the shared template document, so this assignment
                    ' edits that document and replaces whatever value the previous file left
                    ' there. When the template had no drawing-window Page attribute, the Page
                    ' value it holds is written out unchanged.
                    If drawingWindowPageAttribute IsNot Nothing Then drawingWindowPageAttribute.Value = CStr([file].GetFirstForegroundPageId())
                    [file].UpdateWindowsSection(templateWindowsXmlDocument)
                End Using
                gEventProgress.RaiseProgressIncrement(String.Format("Processed '{0}'", fullFileName), ProcessNavigatorConstants.MessageStatus.trLow, Nothing)
            Catch ex As DataAccessException
                gEventProgress.RaiseAnticipatedExceptionFromString("Error while re-attaching stencils.", ex.Message)
            End Try
            i = i + 1
            ProcessNavigatorSupport.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Base for one open drawing file. Subclasses supply the raw windows XML, the namespace used in
    ''' XPath queries, the page lookup and the write-back. Dispose is routed through DisposeManaged
    ''' so that subclasses can release what they hold open.
    ''' </summary>
    Public MustInherit Class FixStencilsFile
        Implements IDisposable

        Private _fileName As String

        Protected MustOverride Function GetWindowsXmlDocument() As XmlDocument

        Protected MustOverride ReadOnly Property VisioNamespace As String

        Public MustOverride Function GetFirstForegroundPageId() As Integer

        Public MustOverride Sub UpdateWindowsSection(ByVal windowsXmlDocument As XmlDocument)

        Protected Sub New(ByVal fileName As String)
            _fileName = fileName
        End Sub

        ''' <summary>
        ''' Picks the handler by the registered Visio version rather than by file extension.
        ''' Versions after the 2010 entry of the enum get the package handler, and every other
        ''' version gets the XML stream handler.
        ''' </summary>
        Public Shared Function CreateInstance(ByVal fileName As String) As FixStencilsFile
            If VisioSupport.GetRegisteredVisioVersion() > VisioSupport.enumVisioVersion.trVisio2010 Then
                Return New OpenPackageConventionFixStencilsFile(fileName)
            Else
                Return New DataDiagramFixStencilsFile(fileName)
            End If
        End Function

        Public ReadOnly Property FileName As String
            Get
                Return _fileName
            End Get
        End Property

        ''' <summary>
        ''' The returned attribute is a node of the returned document, so setting its Value later
        ''' changes that document in place. The namespace prefix v is bound to the subclass
        ''' namespace because the elements sit in that namespace while the attributes are
        ''' unqualified.
        ''' </summary>
        Public Function GetWindowsXmlDocumentWithPageIdAttribute() As Tuple(Of XmlDocument, XmlAttribute)
            Dim windowsXmlDocument As XmlDocument
            Dim namespaceManager As XmlNamespaceManager
            Dim pageIdAttribute As XmlAttribute
            gEventProgress.RaiseDisplayProgressMessage(String.Format("Extracting window information from '{0}'", FileName), ProcessNavigatorConstants.MessageStatus.trLow)
            windowsXmlDocument = GetWindowsXmlDocument()
            namespaceManager = New XmlNamespaceManager(windowsXmlDocument.NameTable)
            namespaceManager.AddNamespace("v", VisioNamespace)
            ' Selects the Page attribute of the first Window child of the root whose WindowType is
            ' Drawing. When no such window exists, Item2 is Nothing and callers leave the page
            ' untouched.
            pageIdAttribute = CType(windowsXmlDocument.DocumentElement.SelectSingleNode("v:Window[@WindowType='Drawing']/@Page", namespaceManager), XmlAttribute)
            Return New Tuple(Of XmlDocument, XmlAttribute)(windowsXmlDocument, pageIdAttribute)
        End Function

#Region "IDisposable Support"
        ''' <summary>
        ''' Makes a second Dispose call a no-op, so DisposeManaged runs at most once after it has
        ''' completed.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Private Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    DisposeManaged()
                End If
            End If
            disposedValue = True
        End Sub


        ''' <summary>
        ''' Hook for subclass cleanup; the base class holds nothing to release.
        ''' </summary>
        Protected Overridable Sub DisposeManaged()
            'Intentionally left blank
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Handler for package-based drawings. Every operation follows relationships from the package
    ''' root to the document part, and from there to the windows part or the pages part. The package
    ''' stays open from construction until DisposeManaged.
    ''' </summary>
    Private Class OpenPackageConventionFixStencilsFile
        Inherits FixStencilsFile

        Private _package As Package = Nothing
        Private _firstForegroundPageId As Integer

        Public Sub New(ByVal fileName As String)
            MyBase.New(fileName)
            Try
                ' The package is opened for read-write because UpdateWindowsSection writes back
                ' into it. Any failure to open is reported as a read error on fileName.
                _package.OpenWithRetries(fileName, FileAccess.ReadWrite)
            Catch ex As Exception
                Throw New FileDataAccessException(fileName, ex, FileDataAccessException.Operation.Read)
            End Try
        End Sub

        Protected Overrides Function GetWindowsXmlDocument() As XmlDocument
            Dim windowPart As PackagePart = Nothing
            Dim windowsXmlDocument As XmlDocument = Nothing
            Try
                ' The path runs from the root relationship to the document part, then to the
                ' windows part related to it.
                windowPart = _package.GetPartByRelationshipType(System_IO_Packaging_Extensions.RootRelationship.VisDocument)
                windowPart = windowPart.GetPartByRelationshipType(System_IO_Packaging_Extensions.RelativeRelationship.VisioWindowsPart)
                windowsXmlDocument = windowPart.GetXMLDocumentFromPart()
            Catch ex As Exception
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
            Return windowsXmlDocument
        End Function

        Protected Overrides ReadOnly Property VisioNamespace As String
            Get
                Return "http://schemas.microsoft.com/office/visio/2012/main"
            End Get
        End Property

        ''' <summary>
        ''' Returns the ID of the first page that is not marked as a background page. It returns 0
        ''' when no page qualifies, because the field is never assigned in that case.
        ''' </summary>
        Public Overrides Function GetFirstForegroundPageId() As Integer
            Try
                Dim documentPart As PackagePart = _package.GetPartByRelationshipType(System_IO_Packaging_Extensions.RootRelationship.VisDocument)
                documentPart = documentPart.GetPartByRelationshipType(System_IO_Packaging_Extensions.RelativeRelationship.DocumentPages)
                Dim documentXmlDocument As XmlDocument = documentPart.GetXMLDocumentFromPart()
                Dim namespaceManager As New XmlNamespaceManager(documentXmlDocument.NameTable)
                namespaceManager.AddNamespace("v", "http://schemas.microsoft.com/office/visio/2012/main")
                ' The predicate treats a missing Background attribute as 0. With no attribute,
                ' not(@Background) is true, 1 div 1 is 1, substring('0',1) gives '0' and the
                ' concat gives '0'. With Background='1', 1 div 0 is infinity, the substring is
                ' empty and the concat gives '1', so that page is rejected.
                Dim foregroundPageIdAttribute As XmlAttribute = CType(documentXmlDocument.DocumentElement.SelectSingleNode("v:Page[concat(@Background,substring('0', 1 div not(@Background)))='0'][1]/@ID", namespaceManager), XmlAttribute)
                If foregroundPageIdAttribute IsNot Nothing Then
                    ' A non-numeric ID makes CInt throw, and the catch below turns that into
                    ' FileDataAccessException.
                    _firstForegroundPageId = CInt(foregroundPageIdAttribute.Value)
                End If
            Catch ex As Exception
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
            Return _firstForegroundPageId
        End Function

        Public Overrides Sub UpdateWindowsSection(ByVal windowsXmlDocument As XmlDocument)
            Try
                Dim windowPart As PackagePart = _package.GetPartByRelationshipType(System_IO_Packaging_Extensions.RootRelationship.VisDocument)
                windowPart = windowPart.GetPartByRelationshipType(System_IO_Packaging_Extensions.RelativeRelationship.VisioWindowsPart)
                ' Replaces the content of the windows part with the template document. The package
                ' is flushed and closed only in DisposeManaged, so the change is written out when
                ' this instance is disposed.
                windowPart.WriteXmlToPart(windowsXmlDocument, Nothing, False)
            Catch ex As Exception
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
        End Sub

        Protected Overrides Sub DisposeManaged()
            MyBase.DisposeManaged()
            'Closing package will also close the underlying stream
            '
            'Flush directly needed because _package.Close() doesn't take the new created 
            'PackageParts into account.
            'http://www.tech-archive.net/Archive/Development/microsoft.public.dotnet.framework.performance/2006-08/msg00026.html

            'Encapsulate to minimize the scope of disposed objects
            '_package's Stream shouldb e disposed twice which in theory has no repercution
            'http://stackoverflow.com/questions/312444/is-it-ok-to-dispose-of-a-stream-twice
            Try
                If (_package.FileOpenAccess And FileAccess.Write) = FileAccess.Write Then
                    _package.Flush()
                End If
                _package.Close()
                _package = Nothing
            Catch ex As Exception
                ' A failure while flushing or closing surfaces from Dispose, that is, at the end
                ' of the caller's Using block.
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Write)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Handler for the single-file XML drawing format. It reads and writes the file with
    ''' forward-only readers and holds nothing open between calls, so it has no cleanup override.
    ''' </summary>
    Private Class DataDiagramFixStencilsFile
        Inherits FixStencilsFile

        Public Sub New(ByVal fileName As String)
            MyBase.New(fileName)
        End Sub

        Protected Overrides Function GetWindowsXmlDocument() As XmlDocument
            Dim windowsXmlDocument As New XmlDocument()
            ' DTDs are prohibited, and comments, processing instructions and insignificant
            ' whitespace are dropped from the extracted section.
            Dim readerSettings As New XmlReaderSettings With {
                .CheckCharacters = True,
                .CloseInput = True,
                .ConformanceLevel = ConformanceLevel.Document,
                .IgnoreComments = True,
                .IgnoreProcessingInstructions = True,
                .IgnoreWhitespace = True,
                .ProhibitDtd = True,
                .ValidationType = ValidationType.None
            }
            Try
                Using xmlReader As XmlReader = XmlReader.Create(FileName, readerSettings)
                    Try
                        xmlReader.MoveToContent()
                        If Not xmlReader.EOF Then
                            ' Windows is found only as a later sibling of DocumentProperties. If
                            ' either element is missing, the returned document is empty and has no
                            ' root element.
                            If xmlReader.ReadToDescendant("DocumentProperties") Then
                                If xmlReader.ReadToNextSibling("Windows") Then
                                    ' ReadNode copies the whole Windows subtree, which becomes the
                                    ' document root, so the XPath query from DocumentElement sees
                                    ' its Window children.
                                    Dim docElement As XmlElement = CType(windowsXmlDocument.ReadNode(xmlReader), XmlElement)
                                    windowsXmlDocument.AppendChild(docElement)
                                End If
                            End If
                        End If
                    Finally
                        xmlReader.Close()
                    End Try
                End Using
            Catch ex As Exception
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
            Return windowsXmlDocument
        End Function

        Protected Overrides ReadOnly Property VisioNamespace As String
            Get
                Return "http://schemas.microsoft.com/visio/2003/core"
            End Get
        End Property

        ''' <summary>
        ''' Walks VisioDocument, then Pages, then each Page. The callback returns True to stop at
        ''' the first page whose Background is not "1". For example, with pages ID 0 Background="1"
        ''' and then ID 4 without Background, the first call stores 0 and continues, and the second
        ''' stores 4 and stops, so 4 is returned. When there are no pages the result is 0.
        ''' </summary>
        Public Overrides Function GetFirstForegroundPageId() As Integer
            Dim foregroundPageId As Integer
            Dim readerSettings As New XmlReaderSettings With {
                .CheckCharacters = True,
                .CloseInput = True,
                .ConformanceLevel = ConformanceLevel.Document,
                .IgnoreComments = True,
                .IgnoreProcessingInstructions = True,
                .IgnoreWhitespace = True,
                .ProhibitDtd = True,
                .ValidationType = ValidationType.None
            }
            Try
                Using xmlReader As XmlReader = XmlReader.Create(FileName, readerSettings)
                    Try
                        ReadChildElement(xmlReader, "VisioDocument",
                                         Sub(visioReader As XmlReader)
                                             LoopElements(visioReader, "Pages", "Page",
                                                          Function(pageReader As XmlReader) As Boolean
                                                              ProcessNavigatorSupport.DoEvents()
                                                              ' A fresh subtree reader starts in the Initial
                                                              ' state, and MoveToContent places it on the Page
                                                              ' element so its attributes can be read.
                                                              If pageReader.ReadState = ReadState.Initial Then
                                                                  pageReader.MoveToContent()
                                                              End If
                                                              ' The ID is stored before Background is checked, so
                                                              ' the variable always holds the ID of the last page
                                                              ' visited.
                                                              If pageReader.MoveToAttribute("ID") AndAlso Not pageReader.EOF Then foregroundPageId = CInt(pageReader.Value)
                                                              If pageReader.MoveToAttribute("Background") AndAlso Not pageReader.EOF Then
                                                                  If pageReader.Value = "1" Then
                                                                      Return False
                                                                  End If
                                                              End If
                                                              Return True
                                                          End Function)
                                         End Sub)
                    Finally
                        xmlReader.Close()
                    End Try
                End Using
            Catch ex As Exception
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
            Return foregroundPageId
        End Function

        ''' <summary>
        ''' Streams the file node by node into a temporary file, putting the given document in place
        ''' of the top-level Windows element, and then swaps the temporary file in for the original.
        ''' </summary>
        Public Overrides Sub UpdateWindowsSection(ByVal windowsXmlDocument As XmlDocument)
            ' GetTempFileName creates an empty file, which is why opening it with FileMode.Open
            ' below succeeds.
            Dim tempFileName As String = Path.GetTempFileName()
            Try
                Using visioStream As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                    Using visioReader As XmlReader = XmlReader.Create(visioStream)
                        Try
                            Using tempStream As New FileStream(tempFileName, FileMode.Open, FileAccess.Write)
                                Using tempWriter As XmlWriter = XmlWriter.Create(tempStream)
                                    Try
                                        Do While visioReader.Read()
                                            ' Depth 1 limits the replacement to a Windows element
                                            ' directly under the root element; elements with that
                                            ' name at other depths are copied as they are.
                                            If visioReader.NodeType = XmlNodeType.Element AndAlso visioReader.LocalName = "Windows" AndAlso visioReader.Depth = 1 Then
                                                Try
                                                    windowsXmlDocument.WriteContentTo(tempWriter)
                                                Catch ex As Exception
                                                    Throw New FileDataAccessException(tempFileName, ex, FileDataAccessException.Operation.Write)
                                                End Try
                                                ' Skip leaves the reader on the node after the
                                                ' original Windows subtree. That node is copied by
                                                ' the Select Case below in the same pass, so no Read
                                                ' call in between can lose it.
                                                visioReader.Skip()
                                            End If
                                            Try
                                                ' Node types that are not listed here, such as
                                                ' comments, CDATA sections, the document type and
                                                ' ordinary whitespace, are not written to the new
                                                ' file.
                                                Select Case visioReader.NodeType
                                                    Case XmlNodeType.Element
                                                        tempWriter.WriteStartElement(visioReader.Prefix, visioReader.LocalName, visioReader.NamespaceURI)
                                                        tempWriter.WriteAttributes(visioReader, True)
                                                        ' An empty element produces no EndElement node, so
                                                        ' it has to be closed straight away.
                                                        If visioReader.IsEmptyElement Then
                                                            tempWriter.WriteEndElement()
                                                        End If
                                                    Case XmlNodeType.Text
                                                        tempWriter.WriteString(visioReader.Value)
                                                    Case XmlNodeType.EndElement
                                                        tempWriter.WriteFullEndElement()
                                                    Case XmlNodeType.ProcessingInstruction, XmlNodeType.XmlDeclaration
                                                        ' The XML declaration is written again through
                                                        ' WriteProcessingInstruction under the name xml.
                                                        tempWriter.WriteProcessingInstruction(visioReader.Name, visioReader.Value)
                                                    Case XmlNodeType.SignificantWhitespace
                                                        tempWriter.WriteWhitespace(visioReader.Value)
                                                End Select
                                            Catch ex As Exception
                                                Throw New FileDataAccessException(tempFileName, ex, FileDataAccessException.Operation.Write)
                                            End Try
                                            ProcessNavigatorSupport.DoEvents()
                                        Loop
                                    Catch ex As DataAccessException 'for the above throw...
                                        Throw
                                    Catch ex As Exception
                                        Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
                                    End Try
                                End Using
                            End Using
                        Catch ex As DataAccessException 'for the above throw...
                            Throw
                        Catch ex As Exception
                            Throw New FileDataAccessException(tempFileName, ex, FileDataAccessException.Operation.Write)
                        End Try
                    End Using
                End Using
            Catch ex As DataAccessException 'for the above throw...
                File.Delete(tempFileName)
                Throw
            Catch ex As Exception
                File.Delete(tempFileName)
                Throw New FileDataAccessException(FileName, ex, FileDataAccessException.Operation.Read)
            End Try
            Try
                ' File.Move fails if the target exists, so the original is first moved aside and
                ' only deleted once the new file is in place.
                Dim backupFileName As String = Path.Combine(Path.GetDirectoryName(FileName), Path.GetRandomFileName())
                File.Move(FileName, backupFileName)
                Try
                    File.Move(tempFileName, FileName)
                Catch
                    ' If the new file cannot be moved into place, the original is moved back from
                    ' the backup before the error is rethrown.
                    File.Move(backupFileName, FileName)
                    Throw
                End Try
                ' The backup is removed only after the new file is in place under the original
                ' name.
                File.Delete(backupFileName)
            Catch ex As Exception
                Throw New SourceTargetFileDataAccessException(tempFileName, FileName, ex, SourceTargetFileDataAccessException.Operation.Move)
            End Try
        End Sub

        ''' <summary>
        ''' Finds the container element from wherever the reader stands: on the container itself,
        ''' below the document start, or somewhere later in the stream. It then passes each matching
        ''' child to the action through its own subtree reader, and stops as soon as the action
        ''' returns True.
        ''' </summary>
        Private Sub LoopElements(ByRef reader As XmlReader, ByVal containerName As String, ByVal elementName As String, ByRef action As Func(Of XmlReader, Boolean))
            If Not reader.EOF AndAlso (
                    (reader.LocalName = containerName AndAlso reader.IsStartElement()) OrElse
                    (reader.ReadState = ReadState.Initial AndAlso reader.ReadToDescendant(containerName)) OrElse
                    (reader.ReadState = ReadState.Interactive AndAlso reader.ReadToFollowing(containerName))
                    ) Then
                Dim containerReader As XmlReader = reader.ReadSubtree()
                Dim proceed As Boolean = True
                Do While proceed AndAlso (
                        (containerReader.LocalName = elementName AndAlso containerReader.IsStartElement()) OrElse
                        (containerReader.ReadState = ReadState.Initial AndAlso containerReader.ReadToDescendant(elementName)) OrElse
                        (containerReader.ReadState = ReadState.Interactive AndAlso containerReader.ReadToFollowing(elementName))
                        )
                    If Not reader.IsEmptyElement Then
                        ' Closing this subtree reader leaves containerReader on the element's end
                        ' tag, so the next ReadToFollowing moves on to the following sibling.
                        Dim elementReader As XmlReader = containerReader.ReadSubtree()
                        proceed = Not action.Invoke(elementReader)
                        elementReader.Close()
                    Else
                        ' Advances one node so that the loop condition does not keep matching the
                        ' same node.
                        containerReader.Read()
                    End If
                Loop
                containerReader.Close()
            End If
        End Sub

        ''' <summary>
        ''' Runs the action on the named element, or its first descendant of that name, through a
        ''' subtree reader, and then consumes the element's end tag so the caller's reader is
        ''' positioned past it.
        ''' </summary>
        Private Sub ReadChildElement(ByRef reader As XmlReader, ByVal elementName As String, ByRef action As Action(Of XmlReader))
            If Not reader.EOF Then
                If (reader.LocalName = elementName OrElse reader.ReadToDescendant(elementName)) AndAlso Not reader.IsEmptyElement Then
                    Dim childReader As XmlReader = reader.ReadSubtree()
                    action.Invoke(childReader)
                    childReader.Close()
                End If
                ' After the subtree reader has been closed, the outer reader rests on the
                ' element's end tag, and ReadEndElement consumes it.
                If Not reader.EOF AndAlso Not reader.IsEmptyElement Then reader.ReadEndElement()
            End If
        End Sub

    End Class

End Class
