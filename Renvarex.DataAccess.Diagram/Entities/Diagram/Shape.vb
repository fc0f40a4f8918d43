' Abstract shape offering cell access by section, row and column indices or by name, section and
' named-row editing, hyperlinks, child shapes and connections. CellExists and SectionExists let
' callers check before reading Cells or Section, and AddSection and AddNamedRow create what is
' missing. RowCount and DeleteRow work per section, Delete removes the shape, and UniqueID yields
' a nullable identifier chosen by its arguments.
Namespace Entities.Diagram
Public MustInherit Class Shape
    Implements Renvarex.DataAccess.Diagram.Interfaces.IElement

    Public MustOverride Property Name As String Implements Renvarex.DataAccess.Diagram.Interfaces.IElement.Name
    Public MustOverride Property NameU As String Implements Renvarex.DataAccess.Diagram.Interfaces.IElement.NameU
    Public MustOverride ReadOnly Property ID As Integer
    Public MustOverride Sub SendToBack()
    Public MustOverride ReadOnly Property CellsSRC(section As SectionIndices, row As RowIndices, column As CellIndices) As Cell
    ''' <summary>
    ''' Looked up by locale-specific name; CellExists takes the same name for a prior check.
    ''' </summary>
    Public MustOverride ReadOnly Property Cells(localeSpecificName As String) As Cell
    Public MustOverride ReadOnly Property Master As Master
    Public MustOverride ReadOnly Property OneD As Boolean
    Public MustOverride ReadOnly Property GeometryCount As Integer
    Public MustOverride ReadOnly Property Hyperlink As Hyperlink
    Public MustOverride ReadOnly Property Document As Document
    Public MustOverride ReadOnly Property ContainingPage As Page
    Public MustOverride ReadOnly Property CellExists(localeSpecificName As String) As Boolean
    Public MustOverride ReadOnly Property Text As String 
    ''' <summary>
    ''' Returns a Short, matching the index type used by Row and Section.
    ''' </summary>
    Public MustOverride Function AddNamedRow(section As SectionIndices, rowName As String, rowTag As RowTags) As Short
    Public MustOverride Function SectionExists(section As SectionIndices) As Boolean
    Public MustOverride Sub AddSection(section As SectionIndices) 
    Public MustOverride ReadOnly Property Section(index As SectionIndices) As Section
    Public MustOverride Sub Delete()
    Public MustOverride ReadOnly Property RowCount(section As SectionIndices) As Short
    Public MustOverride Sub DeleteRow(section As SectionIndices, row As RowIndices)
    Public MustOverride ReadOnly Property Shapes As Shapes
    Public MustOverride ReadOnly Property Connects As Connects
    Public MustOverride ReadOnly Property Hyperlinks As Hyperlinks
    Public MustOverride ReadOnly Property UniqueID(uniqueIDArgs As UniqueIDArgs) As Guid?

End Class
End Namespace
