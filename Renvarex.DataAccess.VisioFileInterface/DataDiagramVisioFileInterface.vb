Imports System.IO
Imports System.Xml

Imports Renvarex.Infrastructure

''' <summary>
''' Reads and writes drawings and templates stored in Visio's XML drawing format (.vdx, .vtx). The
''' whole file is read into memory by the constructor; PersistSolutionXML writes it back.
''' </summary>
Public NotInheritable Class DataDiagramVisioFileInterface
    Inherits VisioFileInterface

#Region "Constants"

    ''' <summary>
    ''' Attribute names of a Prop row: GetPropertyFromXmlNode tries the universal NameU first and
    ''' falls back to the local Name.
    ''' </summary>
    Private Const PROPERTY_ROW_ATTRIBUTE_NAME As String = "NameU"
    Private Const PROPERTY_ROW_ATTRIBUTE_LOCAL_NAME As String = "Name"

#End Region

#Region "Fields"

    ''' <summary>
    ''' The whole drawing, loaded by the constructor; every query below runs against it, and
    ''' PersistSolutionXML saves it back.
    ''' </summary>
    Private _document As XmlDocument

#End Region

#Region "Constructors"

    ''' <summary>
    ''' When isNewFileFromCopyingTemplate is set, the file is taken as a fresh copy of a template:
    ''' the top-level shapes of its pages get new UniqueIDs and the file is saved before Initialise
    ''' runs.
    ''' </summary>
    Friend Sub New(ByVal fileName As String, Optional ByVal isNewFileFromCopyingTemplate As Boolean = False, Optional ByVal fileAccess As FileAccess = FileAccess.ReadWrite)

        ' The base gets the name and access first; PersistSolutionXML later checks them through
        ' FileName and FileAccess.
        MyBase.New(fileName, fileAccess)

        ' Checked before loading: with FileAccess.Read (1), 1 And Write (2) is 0 and this throws,
        ' while ReadWrite (3) And 2 is 2 and passes.
        If isNewFileFromCopyingTemplate AndAlso (fileAccess And FileAccess.Write) = 0 Then
            Throw New ArgumentException("Write access is required to create a new file by copying a template.")
        End If

        _document = New XmlDocument
        ' Keeps whitespace nodes as read, so the Save calls below write the file back without
        ' reformatting it.
        _document.PreserveWhitespace = True
        _document.LoadWithRetries(fileName)

        ' XPath 1.0 matches unprefixed names only outside any namespace, so every query here goes
        ' through this manager and the NAMESPACE_DEFAULT prefix.
        SolutionXmlNamespaceManager = GetNamespaceManager(_document, NAMESPACE_DEFAULT)

        ' The SolutionXML element sits under the document element, in the drawing's own namespace.
        SolutionXmlElement = CType(_document.DocumentElement.SelectSingleNode(String.Format("{0}:SolutionXML[@Name='{1}']", NAMESPACE_DEFAULT, SOLUTIONXML_NAME_PROCESSNAVIGATOR), SolutionXmlNamespaceManager), XmlElement)

        If isNewFileFromCopyingTemplate Then
            ' Only shapes right under a page's Shapes element that already carry a UniqueID
            ' attribute get a new one; shapes inside groups, master shapes and page sheets keep
            ' theirs.
            For Each uniqueID As XmlAttribute In _document.DocumentElement.SelectNodes(String.Format("{0}:Pages/{0}:Page/{0}:Shapes/{0}:Shape/@UniqueID", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)
                uniqueID.Value = GenerateNewUniqueID()
            Next
            ' Saved before Initialise runs, so the new IDs are in the file from then on.
            _document.Save(fileName)
        End If

        Initialise()

    End Sub

#End Region

#Region "Methods"

    Protected Overrides Function GetVisioTimeSavedDate() As Date
        ' Read from DocumentProperties/TimeSaved and parsed with Date.Parse, so under the current
        ' culture.
        Dim timeSaved As XmlNode = _document.DocumentElement.SelectSingleNode(String.Format("{0}:DocumentProperties/{0}:TimeSaved", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)
        If timeSaved IsNot Nothing Then
            Return Date.Parse(timeSaved.InnerText)
        End If
        ' Without that element the result is Nothing, which for a Date is its default value, 1
        ' January of year 1.
        Return Nothing
    End Function

    Protected Overrides Sub PersistSolutionXML()

        'write access to the file is required
        If (MyBase.FileAccess And FileAccess.Write) = 0 Then
            Throw New NotSupportedException("Write access is required to persist solution xml.")
        End If

        ' Writes the whole document; SolutionXmlElement was taken from this document, so changes
        ' made to that element in place are saved with it.
        _document.Save(FileName)

    End Sub

    Public Overrides Function GetMasterProperties() As Dictionary(Of Integer, [Property]())

        Dim masterProperties As New Dictionary(Of Integer, [Property]())

        ' One entry per master, keyed by its ID attribute; a second master with the same ID makes
        ' Dictionary.Add throw.
        For Each masterNode As XmlNode In _document.DocumentElement.SelectNodes(String.Format("{0}:Masters/{0}:Master", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)
            Dim props As New List(Of [Property])
            ' Prop rows of all of the master's top-level shapes go into one array, in document
            ' order.
            For Each propertyRow As XmlNode In masterNode.SelectNodes(String.Format("{0}:Shapes/{0}:Shape/{0}:Prop", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)
                props.Add(GetPropertyFromXmlNode(propertyRow))
            Next
            masterProperties.Add(Convert.ToInt32(masterNode.Attributes("ID").Value), props.ToArray)
        Next

        Return masterProperties

    End Function

    Public Overrides Sub GetShapeProperties(ByRef shapeProperties As Dictionary(Of PageAndShapeUniqueIdReference, [Property]()), ByRef shapeMasterIds As Dictionary(Of String, Integer))

        MyBase.GetShapeProperties(shapeProperties, shapeMasterIds)

        ' Background pages are skipped: a page is taken when it has no Background attribute or
        ' Background is '0'.
        For Each pageNode As XmlNode In _document.DocumentElement.SelectNodes(String.Format("{0}:Pages/{0}:Page[not(@Background) or @Background='0']", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)

            ' The page's ID comes from its PageSheet; when absent, the key's PageUniqueId stays
            ' Nothing.
            Dim pageUniqueID As XmlAttribute = CType(pageNode.SelectSingleNode(String.Format("{0}:PageSheet/@UniqueID", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager), XmlAttribute)

            For Each shapeNode As XmlNode In pageNode.SelectNodes(String.Format("{0}:Shapes/{0}:Shape", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)

                Dim uniqueID As XmlAttribute = shapeNode.Attributes("UniqueID")
                Dim masterAttribute As XmlAttribute = shapeNode.Attributes("Master")

                ' Shapes with no or an empty Master attribute get no entry; the text is converted
                ' to Integer with CType.
                If masterAttribute IsNot Nothing AndAlso Not String.IsNullOrEmpty(masterAttribute.Value) Then
                    shapeMasterIds.Add(uniqueID.Value, CType(masterAttribute.Value, Integer))
                End If

                Dim props As New List(Of [Property])
                For Each propertyRow As XmlNode In shapeNode.SelectNodes(String.Format("{0}:Prop", NAMESPACE_DEFAULT), SolutionXmlNamespaceManager)
                    props.Add(GetPropertyFromXmlNode(propertyRow))
                Next

                ' Each top-level shape gets an entry; one with no Prop rows gets an empty array.
                shapeProperties.Add(New PageAndShapeUniqueIdReference With {.PageUniqueId = If(pageUniqueID Is Nothing, Nothing, pageUniqueID.Value), .ShapeUniqueId = uniqueID.Value}, props.ToArray)

            Next
        Next

    End Sub

    ''' <summary>
    ''' A Prop row names itself by its NameU attribute (or Name); its cells are child elements.
    ''' A cell the row does not hold is left as Nothing, to be taken from the master.
    ''' </summary>
    Private Function GetPropertyFromXmlNode(ByVal propertyRowNode As XmlNode) As [Property]

        Dim prop As New [Property]

        Dim nameAttribute As XmlAttribute = propertyRowNode.Attributes(PROPERTY_ROW_ATTRIBUTE_NAME)
        If nameAttribute Is Nothing Then
            nameAttribute = propertyRowNode.Attributes(PROPERTY_ROW_ATTRIBUTE_LOCAL_NAME)
        End If
        prop.Name = nameAttribute.Value

        Dim deletedAttribute As XmlAttribute = propertyRowNode.Attributes(PROPERTY_ROW_ATTRIBUTE_DEL)
        If deletedAttribute IsNot Nothing Then
            ' Del holds text such as "1", which CBool reads as True.
            prop.Deleted = CBool(deletedAttribute.Value)
        End If

        ' A deleted row keeps only its name and Deleted; its cells are not read.
        If Not prop.Deleted Then

            prop.Description = GetPropertyRowCellValue(propertyRowNode, PROPERTY_CELL_NAME_LABEL)

            prop.Value = GetPropertyRowCellValue(propertyRowNode, PROPERTY_CELL_NAME_VALUE)
            ' A value whose first character is UNICODE_CODE_POINT_NON_PRINTING_CHAR becomes an
            ' empty string; the length test guards AscW, which throws on an empty string.
            If (prop.Value IsNot Nothing) AndAlso (prop.Value.Length > 0) AndAlso (AscW(prop.Value) = UNICODE_CODE_POINT_NON_PRINTING_CHAR) Then
                prop.Value = String.Empty
            End If

            Dim value As String = GetPropertyRowCellValue(propertyRowNode, PROPERTY_CELL_NAME_TYPE)
            If value IsNot Nothing Then
                prop.DataType = CInt(value)
            End If

            value = GetPropertyRowCellValue(propertyRowNode, PROPERTY_CELL_NAME_INVISIBLE)
            If value IsNot Nothing Then
                ' The cell holds invisibility, so it is inverted: "1" gives Visible False.
                prop.Visible = Not CBool(value)
            End If

        End If

        Return prop

    End Function

    Private Function GetPropertyRowCellValue(ByVal propertyRowNode As XmlNode, ByVal cellName As String) As String
        Dim cellNode As XmlNode = propertyRowNode.SelectSingleNode(String.Format("{0}:{1}", NAMESPACE_DEFAULT, cellName), SolutionXmlNamespaceManager)
        ' A missing cell gives Nothing, not an empty string, so the caller leaves that field
        ' unset.
        If cellNode Is Nothing Then
            Return Nothing
        End If
        Return cellNode.InnerText
    End Function

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        _document = Nothing
    End Sub

#End Region

End Class
