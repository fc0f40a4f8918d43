' Stand-in for Microsoft.ServiceBus.TokenProvider (Azure Service Bus client): holds the shared access key name and
' key a factory is made with; the folders of this stand-in ask for no token.
Namespace Microsoft.ServiceBus

    Public Class TokenProvider

        Public ReadOnly Property KeyName As String
        Public ReadOnly Property SharedAccessKey As String

        Private Sub New(ByVal KeyName As String, ByVal SharedAccessKey As String)
            Me.KeyName = KeyName
            Me.SharedAccessKey = SharedAccessKey
        End Sub

        Public Shared Function CreateSharedAccessSignatureTokenProvider(ByVal keyName As String, ByVal sharedAccessKey As String) As TokenProvider
            If String.IsNullOrEmpty(keyName) Then Throw New ArgumentException("A shared access key name is required.", NameOf(keyName))
            If String.IsNullOrEmpty(sharedAccessKey) Then Throw New ArgumentException("A shared access key is required.", NameOf(sharedAccessKey))
            Return New TokenProvider(keyName, sharedAccessKey)
        End Function

    End Class

End Namespace
