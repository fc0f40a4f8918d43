' Wraps an Aspose.Diagram document loaded from a file path so it can be used through the shared
' Document base. The constructor reads the file once into memory, and every later member works on
' that in-memory diagram. Save and SaveAs write it back in a format chosen from the target
' extension, and SaveAs then adopts the new path, so Name, Path and later Save calls follow it.
' SolutionXMLElement reads and writes named solution XML entries wrapped in a SolutionXML
' envelope. Saved is not supported, and after disposal the diagram reference is cleared.
Option Strict On

Namespace Diagram.Implementations
    Friend NotInheritable Class AsposeDocument
        Inherits Entities.Diagram.Document

        ''' <summary>
        ''' Path the diagram was loaded from; SaveAs replaces it only after a successful write.
        ''' </summary>
        Private _fullName As String
        Private _document As Aspose.Diagram.Diagram

        Friend Sub New(fullName As String)
            MyBase.New()
            _fullName = fullName
            ' The read-only stream is disposed when the constructor returns, so the file is not
            ' held open between calls.
            Using file As New IO.FileStream(_fullName, IO.FileMode.Open, IO.FileAccess.Read)
                _document = New Aspose.Diagram.Diagram(file)
            End Using
        End Sub

        ''' <summary>
        ''' The extension is matched case-insensitively, so "Plan.VSDX" gives ".vsdx" and Vsdx; an
        ''' unlisted extension such as ".vsd" reaches Case Else, and Nothing becomes the enum's zero
        ''' value.
        ''' </summary>
        Private Shared Function GetSaveFileFormat(fileName As String) As Aspose.Diagram.SaveFileFormat
            Select Case IO.Path.GetExtension(fileName).ToLower()
                Case ".vdx"
                    Return Aspose.Diagram.SaveFileFormat.Vdx
                Case ".vtx"
                    Return Aspose.Diagram.SaveFileFormat.Vtx
                Case ".vsdm"
                    Return Aspose.Diagram.SaveFileFormat.Vsdm
                Case ".vstm"
                    Return Aspose.Diagram.SaveFileFormat.Vstm
                Case ".vsdx"
                    Return Aspose.Diagram.SaveFileFormat.Vsdx
                Case ".vstx"
                    Return Aspose.Diagram.SaveFileFormat.Vstx
                Case Else
                    Return Nothing
            End Select
        End Function

        Public Overrides ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(_fullName)
            End Get
        End Property

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _fullName
            End Get
        End Property

        Public Overrides ReadOnly Property Pages As Entities.Diagram.Pages
            Get
                ' Each read builds a new wrapper over the same Aspose page collection, so two
                ' reads give distinct objects over shared data.
                Return New AsposePages(_document.Pages, Me)
            End Get
        End Property

        Public Overrides ReadOnly Property Path As String
            Get
                ' Gives the folder holding the current file, e.g. "C:\d\a.vsdx" yields "C:\d".
                Return IO.Directory.GetParent(_fullName).FullName
            End Get
        End Property

        Public Overrides Property Saved As Boolean
            Get
                Throw New NotSupportedException()
            End Get
            Set(value As Boolean)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides ReadOnly Property TimeSaved As Date
            Get
                Return _document.DocumentProps.TimeSaved
            End Get
        End Property

        ''' <summary>
        ''' Default indexer that is true when an entry with this name exists.
        ''' </summary>
        Default Public Overrides ReadOnly Property SolutionXMLElementExists(elementName As String) As Boolean
            Get
                Return _document.SolutionXMLs.Item(elementName) IsNot Nothing
            End Get
        End Property

        Public Overrides Property SolutionXMLElement(elementName As String) As String
            Get
                ' Returns the same envelope the setter expects, with the name HTML-encoded for the
                ' attribute: name "A&B" with value "<x/>" gives <SolutionXML
                ' Name="A&amp;B"><x/></SolutionXML>; a missing entry gives Nothing.
                Dim solutionXmlItem = _document.SolutionXMLs.Item(elementName)
                If solutionXmlItem IsNot Nothing Then
                    Return $"<SolutionXML Name=""{ Net.WebUtility.HtmlEncode(solutionXmlItem.Name)}"">" &
                        $"{solutionXmlItem.XmlValue}</SolutionXML>"
                End If
                Return Nothing
            End Get
            Set(value As String)
                Dim xDoc As Xml.Linq.XElement = Nothing
                ' Unparsable input becomes Nothing so it fails with the same exception as a wrong
                ' envelope.
                Try
                    xDoc = Xml.Linq.XElement.Parse(value)
                Catch ex As Exception
                    xDoc = Nothing
                End Try

                ' All comparisons are case-sensitive: the element must be exactly SolutionXML and
                ' its Name attribute must equal elementName exactly.
                If xDoc IsNot Nothing _
                AndAlso String.Compare(xDoc.Name.LocalName, "SolutionXML", False) = 0 _
                AndAlso xDoc.Attribute("Name") IsNot Nothing _
                AndAlso String.Compare(xDoc.Attribute("Name").Value, elementName, False) = 0 Then
                    ' Only the first child element is stored; other children and text are dropped,
                    ' and with no child element First throws InvalidOperationException.
                    value = xDoc.Elements().First.ToString()
                Else
                    Throw New Exceptions.Diagram.InvalidSolutionXMLDiagramException(elementName)
                End If

                ' Setting an existing name overwrites its value rather than adding a second entry.
                Dim existing = _document.SolutionXMLs.Item(elementName)
                If existing Is Nothing Then
                    existing = New Aspose.Diagram.SolutionXML(elementName, value)
                    _document.SolutionXMLs.Add(existing)
                Else
                    existing.XmlValue = value
                End If
            End Set
        End Property

        Public Overrides Sub Save()
            SaveAs(_fullName)
        End Sub

        Public Overrides Sub SaveAs(fullName As String)
            ' FileMode.Create truncates any existing file; if writing throws, _fullName keeps its
            ' old value.
            Using file As New IO.FileStream(fullName, IO.FileMode.Create, IO.FileAccess.Write)
                _document.Save(file, GetSaveFileFormat(fullName))
                file.Flush()
                file.Close()
            End Using
            _fullName = fullName
        End Sub

        Friend Sub Export(filename As String, saveOptions As Aspose.Diagram.Saving.SaveOptions)
            ' Writes with caller-supplied options and, unlike SaveAs, leaves the current path
            ' unchanged.
            _document.Save(filename, saveOptions)
        End Sub

        Protected Overrides Sub DisposeManaged()
            MyBase.DisposeManaged()
            ' Any member that uses the diagram after disposal throws NullReferenceException.
            _document = Nothing
        End Sub

    End Class
End Namespace
