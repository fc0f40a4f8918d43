' Diagram exceptions derived from DataAccessException, each building its message from its
' arguments. Callers can catch the base type for any diagram failure, or a specific type to read
' extra data such as the section and row name of a duplicate named row or the file name of a
' failed export.
Option Strict On

Namespace Exceptions.Diagram
Public Class DiagramDataAccessException
    Inherits DataAccessException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub

End Class

Public Class InvalidSolutionXMLDiagramException
    Inherits DiagramDataAccessException
    Public Sub New(elementName As String)
        ' Raised by the solution XML setter when input fails to parse or its envelope or name does
        ' not match.
        MyBase.New($"Invalid Solution XML has been specified. The Solution XML must be valid XML and wrapped in a <SolutionXML name=""{elementName}""></SolutionXML> element.")
    End Sub
End Class

Public Class PartOfAnUndoOperationException
    Inherits DiagramDataAccessException
    Public Sub New()
        MyBase.New("Row has been deleted as part of an undo, and this procedure was called as part of the delete event that occured because of the undo. The cell cannot be created")
    End Sub
End Class

Public Class DuplicateNamedRowExistsDiagramException
    Inherits DiagramDataAccessException

    ''' <summary>
    ''' Kept so handlers can read the conflicting section and row name without parsing the message.
    ''' </summary>
    Private _section As Entities.Diagram.SectionIndices, _rowName As String
    Public Sub New(section As Entities.Diagram.SectionIndices, rowName As String)
        MyBase.New($"Duplicate named row ""{rowName}"" already exists for section ""{section.ToString()}"".")
        _section = section
        _rowName = rowName
    End Sub

    Public ReadOnly Property Section As Entities.Diagram.SectionIndices
        Get
            Return _section
        End Get
    End Property

    Public ReadOnly Property RowName As String
        Get
            Return _rowName
        End Get
    End Property

End Class

Public Class ExportDataAccessException
    Inherits DiagramDataAccessException

    ''' <summary>
    ''' File name kept separate from the message so handlers can read it directly.
    ''' </summary>
    Private _fileName As String
    Public Sub New(message As String, fileName As String)
        MyBase.New(message)
        _fileName = fileName
    End Sub

    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property

End Class

End Namespace
