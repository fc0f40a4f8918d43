''' <summary>
''' A load-time instruction that holds other instructions, kept in the order they were read or
''' added.
''' </summary>
Public MustInherit Class ContainerLTPItem
    Inherits LoadTimeProcessingItem

    Protected _subItems As New List(Of LoadTimeProcessingItem)

    Public ReadOnly Property Children() As List(Of LoadTimeProcessingItem)
        Get
            Return _subItems
        End Get
    End Property

    Public ReadOnly Property HasItems() As Boolean
        Get
            Return _subItems.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' The direct sub-items of type T.
    ''' </summary>
    Protected Function ReadLTPItem(Of T As LoadTimeProcessingItem)() As T()
        Return _subItems.OfType(Of T).ToArray
    End Function

    ''' <summary>
    ''' The sub-items of type TChild held by every direct sub-item of type TParent.
    ''' </summary>
    Protected Function ReadLTPItemWithParent(Of TParent As ContainerLTPItem, TChild As LoadTimeProcessingItem)() As TChild()
        Return _subItems.OfType(Of TParent).SelectMany(Function(parent) parent.Children.OfType(Of TChild)).ToArray
    End Function

    ''' <summary>
    ''' Writes the instructions into the file's LoadTimeProcessing element and saves the file.
    ''' Returns 0 when the element already holds exactly these instructions and nothing is written,
    ''' 1 when they were saved.
    ''' </summary>
    Public Function Save(ByVal solutionXmlInterface As SolutionXmlFileInterface) As Integer
        Dim loadTimeProcessingXML As String = Me.Serialize(solutionXmlInterface)
        Dim loadTimeProcessingNode As Xml.XmlNode = solutionXmlInterface.GetLoadTimeProcessingNode
        If loadTimeProcessingNode Is Nothing Then
            If loadTimeProcessingXML.Length = 0 Then Return 0
        Else
            ' Compared as parsed XML, so the text's encoding of characters plays no part.
            Dim probe As Xml.XmlNode = loadTimeProcessingNode.CloneNode(False)
            probe.InnerXml = loadTimeProcessingXML
            If probe.InnerXml = loadTimeProcessingNode.InnerXml Then Return 0
        End If
        CType(solutionXmlInterface, VisioFileInterface).WriteLoadTimeProcessing(loadTimeProcessingXML)
        Return 1
    End Function

End Class
