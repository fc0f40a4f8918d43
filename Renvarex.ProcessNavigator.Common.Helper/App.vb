Option Strict On
Option Explicit On
Imports System.Reflection

''' <summary>
''' This assembly's name and the base name of its ProjectResources strings.
''' </summary>
Friend Class App

    Friend Shared ReadOnly Property ResourceBaseName() As String
        Get
            Return Assembly.GetExecutingAssembly.GetName.Name & ".ProjectResources"
        End Get
    End Property

End Class
