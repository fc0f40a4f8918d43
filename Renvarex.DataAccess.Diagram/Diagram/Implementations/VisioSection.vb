Option Strict On

Namespace Diagram.Implementations

  ''' <summary>
  ''' Wraps one section of a Visio shape.
  ''' </summary>
  Friend NotInheritable Class VisioSection
    Inherits Renvarex.DataAccess.Entities.Diagram.Section

#Region "Initialization"

    Friend Sub New(section As Microsoft.Office.Interop.Visio.Section)
      Me._section = section
    End Sub

#End Region

    ''' <summary>
    ''' The wrapped Visio section; Row builds a new VisioRow on every read.
    ''' </summary>
    Private ReadOnly _section As Microsoft.Office.Interop.Visio.Section

    Default Public Overrides ReadOnly Property Row(index As Renvarex.DataAccess.Entities.Diagram.RowIndices) As Renvarex.DataAccess.Entities.Diagram.Row
      Get
        ' RowIndices goes to Visio as is; RowFirst, RowUser and RowComponent are all 0 and so
        ' address the same row.
        Return New VisioRow(Me._section.Row(index))
      End Get
    End Property

    Public Overrides ReadOnly Property Index As Short
      Get
        ' Visio's index of the section, such as 243 for the section SectionProp names.
        Return Me._section.Index
      End Get
    End Property

  End Class

End Namespace
