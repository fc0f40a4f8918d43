''' <summary>
''' Describes one custom-property update: a matching reference, a property name, a new value, an
''' integer Visio data type and whether the value is a formula. UpdateCustomPropertiesLTPItem builds
''' these from UpdateCustomProperty child elements through the XML-node constructor. Serialize
''' always writes all five children, but reading treats IsFormula as optional, so elements without
''' it still load with the flag false.
''' </summary>
Public NotInheritable Class UpdateCustomPropertyLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "UpdateCustomProperty"

    Public Property MatchingReference As String
    Public Property PropertyName As String
    Public Property NewValue As String
    Public Property VisioDataType As Integer
    Public Property IsFormula As Boolean = False

    Public Sub New(ByVal matchingReference As String, ByVal propertyName As String, ByVal newValue As String,
                   ByVal visioDataType As Integer, ByVal IsFormula As Boolean)

        Me.MatchingReference = matchingReference
        Me.PropertyName = propertyName
        Me.NewValue = newValue
        Me.VisioDataType = visioDataType
        Me.IsFormula = IsFormula

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        MatchingReference = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "MatchingReference"))
        PropertyName = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "PropertyName"))
        NewValue = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "NewValue"))
        ' VisioDataType is parsed with Convert.ToInt32 without a fallback, unlike IsFormula, so a
        ' non-numeric value throws out of the constructor.
        VisioDataType = Convert.ToInt32(GetChildValue(itemNode, namespaceManager, "VisioDataType"))
        Me.IsFormula = False
        Try

            ' Assigning the decoded string to a Boolean relies on VB's implicit conversion, so
            ' "True" and "False" parse. Any exception from reading or converting leaves IsFormula
            ' at the False set just above.
            Me.IsFormula = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "IsFormula"))
        Catch ex As Exception
            ' ignore any errors if this node does not exist
        End Try
    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        ' IsFormula is written through Boolean formatting as "True" or "False", the text the
        ' reader's implicit conversion accepts. VisioDataType is written as a plain integer for
        ' Convert.ToInt32 to read back.
        Return String.Format("<{0}><MatchingReference>{1}</MatchingReference><PropertyName>{2}</PropertyName>" &
                             "<NewValue>{3}</NewValue><VisioDataType>{4}</VisioDataType><IsFormula>{5}</IsFormula></{0}>",
                             XML_TAG_NAME,
                             solutionXmlInterface.XmlEncodeString(MatchingReference),
                             solutionXmlInterface.XmlEncodeString(PropertyName),
                             solutionXmlInterface.XmlEncodeString(NewValue),
                             VisioDataType,
                             Me.IsFormula)
    End Function

End Class
