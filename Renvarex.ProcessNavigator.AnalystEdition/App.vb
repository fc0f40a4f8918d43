' Shared read-only properties that describe the executing assembly: its simple name, a fixed
' resource base name, a four-part version string, the full location of its file and the folder
' derived from that location.
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' This class provides a set of properties that represent values
''' of the Assembly (Project).
''' </summary>
''' <summary>
''' Shared, read-only facts about the executing assembly. Every property is computed again on each
''' access.
''' </summary>
Public Class App
#Region "Assembly Properties"

    Friend Shared ReadOnly Property AssemblyName() As String
        Get
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim objAssemblyName As System.Reflection.AssemblyName = objAssembly.GetName()
            Return objAssemblyName.Name
        End Get
    End Property

    ''' <summary>
    ''' A literal string rather than a value read through reflection, so it does not change if the
    ''' assembly or its namespace is renamed.
    ''' </summary>
    Friend Shared ReadOnly Property ResourceBaseName() As String
        Get
            ResourceBaseName = "Renvarex.ProcessNavigator.AnalystEdition.ProjectResources"
        End Get
    End Property

    Friend Shared ReadOnly Property Version() As String
        Get
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim objAssemblyName As System.Reflection.AssemblyName = objAssembly.GetName()
            Dim objVersion As System.Version = objAssemblyName.Version
            Dim objStringBuilder As New System.Text.StringBuilder

            objStringBuilder.Append(objVersion.Major)
            objStringBuilder.Append(".")
            objStringBuilder.Append(objVersion.Minor)
            objStringBuilder.Append(".")
            objStringBuilder.Append(objVersion.Build)
            objStringBuilder.Append(".")
            objStringBuilder.Append(objVersion.Revision)

            Return objStringBuilder.ToString()

        End Get
    End Property

    Friend Shared ReadOnly Property ExecutingAssembly() As String
        Get
            Return System.Reflection.Assembly.GetExecutingAssembly().Location
        End Get
    End Property

    Friend Shared ReadOnly Property Path() As String
        Get
            ' Passes the full file location from ExecutingAssembly to FileSupport.GetPath.
            Return Renvarex.ProcessNavigator.Common.Helper.FileSupport.GetPath(ExecutingAssembly)
        End Get
    End Property

#End Region
End Class
