Imports System.IO
Imports Renvarex.DataAccess.VisioFileInterface

Namespace VisioInterface
  ''' <summary>
  ''' Built with Nothing and FileAccess.Read; each of the three overrides throws
  ''' NotSupportedException, so any base-class path that reaches them fails at run time.
  ''' </summary>
  Public NotInheritable Class BasicVisioFileInterface
    Inherits VisioFileInterface

    Public Sub New()
      MyBase.New(Nothing, FileAccess.Read)
    End Sub

    Public Overrides Function GetMasterProperties() As Dictionary(Of Integer, Renvarex.DataAccess.VisioFileInterface.Property())
      Throw New NotSupportedException
    End Function

    Protected Overrides Function GetVisioTimeSavedDate() As Date
      Throw New NotSupportedException
    End Function

    Protected Overrides Sub PersistSolutionXML()
      Throw New NotSupportedException
    End Sub

  End Class
End Namespace
