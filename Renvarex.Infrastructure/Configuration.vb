Imports System.Configuration

Namespace Configuration
    ''' <summary>
    ''' The infrastructure settings read from the application's configuration file (appSettings), with defaults
    ''' where a key is absent.
    ''' </summary>
    Public NotInheritable Class AppSettings
        Private Sub New()
        End Sub

        ''' <summary>The number of attempts made to load a file before giving up (appSettings key MaxRetries).</summary>
        Public Shared ReadOnly Property MaxRetries As Integer
            Get
                Return ReadInteger("MaxRetries", 10)
            End Get
        End Property

        ''' <summary>The milliseconds to wait between two attempts (appSettings key RetryInterval).</summary>
        Public Shared ReadOnly Property RetryInterval As Integer
            Get
                Return ReadInteger("RetryInterval", 100)
            End Get
        End Property

        Private Shared Function ReadInteger(key As String, defaultValue As Integer) As Integer
            Dim value As Integer
            If Integer.TryParse(ConfigurationManager.AppSettings(key), value) Then Return value
            Return defaultValue
        End Function
    End Class
End Namespace
