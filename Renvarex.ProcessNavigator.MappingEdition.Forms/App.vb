Option Strict On
Option Explicit On 
Imports System.Reflection

''' <summary>
''' Facts about this assembly that its resource look-ups use.
''' </summary>
Friend Class App

    ''' <summary>
    ''' The ProjectResources of the running assembly, named after its simple name.
    ''' </summary>
    Friend Shared ReadOnly Property ResourceBaseName() As String
        Get
            Return Assembly.GetExecutingAssembly.GetName.Name & ".ProjectResources"
        End Get
    End Property

End Class
