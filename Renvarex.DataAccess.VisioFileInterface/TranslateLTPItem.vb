''' <summary>
''' Holds an LTDFile name and a language for one load-time step and maps them to a Translate element
''' with LTDFile and Language children. Values are encoded through the solution interface when
''' serialized and decoded when the XML-node constructor reads them back.
''' </summary>
Public NotInheritable Class TranslateLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "Translate"

    Public Property LTDFile As String
    Public Property Language As String

    ''' <summary>
    ''' The parameters share their properties' names, so Me. is what sends each assignment to the
    ''' property rather than back to the parameter.
    ''' </summary>
    Public Sub New(ByVal LTDFile As String, ByVal Language As String)

        Me.LTDFile = LTDFile
        Me.Language = Language

    End Sub

    Public Sub New(ByVal itemNode As Xml.XmlNode, ByVal namespaceManager As Xml.XmlNamespaceManager, ByVal solutionXmlInterface As SolutionXmlFileInterface)

        LTDFile = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "LTDFile"))
        Language = solutionXmlInterface.XmlDecodeString(GetChildValue(itemNode, namespaceManager, "Language"))

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0}><LTDFile>{1}</LTDFile><Language>{2}</Language></{0}>" _
            , XML_TAG_NAME _
            , solutionXmlInterface.XmlEncodeString(LTDFile) _
            , solutionXmlInterface.XmlEncodeString(Language) _
            )
    End Function
End Class
