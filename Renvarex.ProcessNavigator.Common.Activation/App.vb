' Builds the resource base name from the simple name of the running assembly, so an assembly named
' Foo gives Foo.ProjectResources.
Option Strict On
Option Explicit On 
Imports System.Reflection

Friend Class App

    Friend Shared ReadOnly Property AssemblyName() As String
        Get
            ' GetExecutingAssembly gives the assembly holding this code, not the host program.
            Dim executing_assembly As Assembly = Assembly.GetExecutingAssembly
            Dim assem_name As System.Reflection.AssemblyName = executing_assembly.GetName
            Return assem_name.Name
        End Get
    End Property

    Friend Shared ReadOnly Property ResourceBaseName() As String
        Get
            Return AssemblyName & ".ProjectResources"
        End Get
    End Property

End Class
