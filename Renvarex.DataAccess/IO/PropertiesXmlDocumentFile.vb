' Reads a property-definition XML file into Group and Property trees, and uses a caller-supplied
' XML string when the file cannot be loaded. The constructor keeps the document's root element.
' Each public getter selects one named section under that root and hands it to GetChildEntities,
' which recurses through nested group elements and turns each row element into a Property. Dispose
' only drops the document references, and the getters cannot be used after it.
Imports Renvarex.DataAccess.Entities.Properties
Imports System.Xml

Namespace IO

    Friend NotInheritable Class PropertiesXmlDocumentFile : Inherits PropertiesXmlFile : Implements IDisposable

        Private _xmlDocument As XmlDocument
        Private _xmlRootItem As XmlNode
        Private disposedValue As Boolean

        Public Sub New(fileName As String, fallbackXML As String)
            MyBase.New(fileName)
            Try
                _xmlDocument = New XmlDocument()
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched.
                _xmlDocument.XmlResolver = Nothing
                ' Any failure here, such as a missing or malformed file, switches to the fallback;
                ' an error in the fallback XML itself escapes the constructor.
                _xmlDocument.Load(Me.FileName)
            Catch ex As Exception
                'load default file
                _xmlDocument = New XmlDocument
                _xmlDocument.XmlResolver = Nothing
                _xmlDocument.LoadXml(fallbackXML)
            End Try
            _xmlRootItem = _xmlDocument.DocumentElement
        End Sub

        Public Overrides Function GetActivityProperties() As Entities.Properties.Entities
            Return GetEntityProperties("ActivityProperties")
        End Function

        Public Overrides Function GetDeliverableProperties() As Entities.Properties.Entities
            Return GetEntityProperties("DeliverableProperties")
        End Function

        Public Overrides Function GetNodeProperties() As Entities.Properties.Entities
            Return GetEntityProperties("NodeProperties")
        End Function

        Private Function GetEntityProperties(entityNodeName As String) As Entities.Properties.Entities
            ' The section must exist under the root element, because GetChildEntities dereferences
            ' the node it is given.
            Dim items As XmlNode = _xmlRootItem.SelectSingleNode(entityNodeName)
            Return GetChildEntities(items, Nothing)
        End Function

        Private Function GetChildEntities(parentEntity As XmlNode, parentGroup As Group) As Entities.Properties.Entities
            Dim entityList As New List(Of Entity)
            ' The union selects only direct children named group or row, in document order, so
            ' mixed groups and rows keep their sequence.
            Dim xmlItems As XmlNodeList = parentEntity.SelectNodes("group|row")
            For i As Integer = 0 To xmlItems.Count - 1
                Dim xmlItem As XmlNode = xmlItems(i)
                If xmlItem.Name = "group" Then

                    Dim grp As New Group(parentGroup)
                    ' groupName and groupCaption are required; a missing attribute leaves a as
                    ' Nothing, and reading Value then throws.
                    Dim a As XmlAttribute = xmlItem.SelectSingleNode("@groupName")
                    grp.Name = a.Value
                    a = xmlItem.SelectSingleNode("@groupCaption")
                    grp.Caption = a.Value
                    ' Replaces the empty collection made by the Group constructor and passes grp
                    ' as the parent of the nested items.
                    grp.Children = GetChildEntities(xmlItem, grp)
                    entityList.Add(grp)

                ElseIf xmlItem.Name = "row" Then

                    Dim prop As New [Property](parentGroup)
                    Dim a As XmlAttribute
                    a = xmlItem.SelectSingleNode("@rowName")
                    ' Spaces become underscores, so "Due Date" is stored as "Due_Date".
                    prop.Name = a.Value.Replace(" "c, "_"c)
                    a = xmlItem.SelectSingleNode("@rowCaption")
                    prop.Caption = a.Value
                    a = xmlItem.SelectSingleNode("@rowType")
                    ' rowType must be numeric text; the integer is cast to EditType without
                    ' checking that it names a member.
                    prop.Type = CType(Convert.ToInt32(a.Value), EditType)
                    a = xmlItem.SelectSingleNode("@rowVisioDataType")
                    If a IsNot Nothing Then prop.VisioDataType = CType(Convert.ToInt32(a.Value), VisioDataType)
                    a = xmlItem.SelectSingleNode("@rowMask")
                    ' The mask is kept only for MaskEdit rows and ignored for all others.
                    If a IsNot Nothing Then If prop.Type = EditType.MaskEdit Then prop.Mask = a.Value
                    Dim textNodes As XmlNodeList = xmlItem.SelectNodes("rowValue")
                    ' Only a PickEdit row with rowValue children gets a choice list. Any other
                    ' row, including a PickEdit row without them, takes its first direct text node
                    ' as Value instead.
                    If textNodes.Count > 0 AndAlso prop.Type = EditType.PickEdit Then
                        For j = 0 To textNodes.Count - 1
                            Dim textNode As XmlNode = textNodes(j)
                            prop.Values.Add(textNode.InnerText)
                        Next
                    Else
                        Dim textNode As XmlText = xmlItem.SelectSingleNode("text()[1]")
                        If textNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(textNode.Value) Then
                            prop.Value = textNode.Value
                        End If
                    End If
                    'rowRoundingFactor
                    a = xmlItem.SelectSingleNode("@rowRoundingFactor")
                    If a IsNot Nothing Then prop.RoundingFactor = Convert.ToDouble(a.Value)
                    a = xmlItem.SelectSingleNode("@rowDecimalPlaces")
                    If a IsNot Nothing Then prop.DecimalPlaces = Convert.ToInt32(a.Value)
                    a = xmlItem.SelectSingleNode("@rowAggregable")
                    ' Boolean attributes accept True or False in any letter case; other text
                    ' throws.
                    If a IsNot Nothing Then prop.Aggregable = Convert.ToBoolean(a.Value)
                    a = xmlItem.SelectSingleNode("@rowAggregationMethod")
                    ' Matched by member name, ignoring case; an unknown name throws.
                    If a IsNot Nothing Then prop.AggregationMethod = CType([Enum].Parse(GetType(AggregationMethod), a.Value, True), AggregationMethod)
                    a = xmlItem.SelectSingleNode("@rowDisplayProperty")
                    If a IsNot Nothing Then prop.DisplayProperty = Convert.ToBoolean(a.Value)
                    ' 2014-08-21
                    a = xmlItem.SelectSingleNode("@rowFormula")
                    If a IsNot Nothing Then prop.Formula = a.Value
                    ' 2014-08-21
                    a = xmlItem.SelectSingleNode("@rowDefault")
                    If a IsNot Nothing Then prop.DefaultValue = a.Value
                    a = xmlItem.SelectSingleNode("@rowInheritable")
                    If a IsNot Nothing Then prop.Inheritable = Convert.ToBoolean(a.Value)
                    ' Absent optional attributes leave the defaults set on the Property class.
                    entityList.Add(prop)
                End If
            Next
            Return New Entities.Properties.Entities(entityList)
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' Only clears the references. It marks the object disposed even when disposing is False,
        ''' and after that the getters fail on the cleared root.
        ''' </summary>
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' dispose managed state (managed objects).
                    _xmlRootItem = Nothing
                    _xmlDocument = Nothing
                End If

                ' free unmanaged resources (unmanaged objects) and override Finalize() below.
                ' set large fields to null.
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
        End Sub

#End Region

    End Class

End Namespace
