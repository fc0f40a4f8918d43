''' <summary>
''' Ends the map's approval lock when it is next loaded. A marker with no data.
''' </summary>
Public NotInheritable Class UnLockForApprovalLTPItem
    Inherits LoadTimeProcessingItem

    Public Const XML_TAG_NAME As String = "UnLockForApproval"

    Public Sub New()

    End Sub

    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Return String.Format("<{0} />", XML_TAG_NAME)
    End Function
End Class
