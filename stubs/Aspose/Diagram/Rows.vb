' Stand-in for the Aspose.Diagram row types and their collections (Aspose is paid and not served):
' shape data (Prop), user cells (User), hyperlinks, geometry sections, the image's transparency,
' connections, shape text and the document's SolutionXML elements. Rows are read from the Visio
' stand-in shape when first asked for and written back by Diagram.Save.
Imports System.Xml.Linq

''' <summary>A shape data row.</summary>
Public Class Prop
    Public Property ID As Integer
    Public Property Name As String = ""
    Public Property NameU As String = ""
    Public Property Del As BOOL = BOOL.Undefined
    Public ReadOnly Property Value As New Value
    Public ReadOnly Property Label As New StrValue
    Public ReadOnly Property Prompt As New StrValue
    Public ReadOnly Property Format As New StrValue
    Public ReadOnly Property SortKey As New StrValue
    Public ReadOnly Property Type As New TypeValue
    Public ReadOnly Property Invisible As New BoolValue
    Public ReadOnly Property Verify As New BoolValue
    Public ReadOnly Property LangID As New IntValue
    Public ReadOnly Property Calendar As New CalendarCell
    ' Whether the row was read from the shape (so it exists there).
    Friend Loaded As Boolean
End Class

''' <summary>A user-defined cell row.</summary>
Public Class User
    Public Property ID As Integer
    Public Property Name As String = ""
    Public Property NameU As String = ""
    Public Property Del As BOOL = BOOL.Undefined
    Public ReadOnly Property Value As New Value
    Public ReadOnly Property Prompt As New StrValue
    Friend Loaded As Boolean
End Class

''' <summary>A hyperlink row.</summary>
Public Class Hyperlink
    Public Property ID As Integer
    Public Property Name As String = ""
    Public Property NameU As String = ""
    Public Property Del As BOOL = BOOL.Undefined
    Public ReadOnly Property Address As New Str2Value
    Public ReadOnly Property SubAddress As New Str2Value
    Public ReadOnly Property Description As New Str2Value
    Public ReadOnly Property ExtraInfo As New Str2Value
    Public ReadOnly Property Frame As New Str2Value
    Public ReadOnly Property SortKey As New Str2Value
    Public ReadOnly Property NewWindow As New BoolValue
    Public ReadOnly Property [Default] As New BoolValue
    Public ReadOnly Property Invisible As New BoolValue
    ' The Visio stand-in's hyperlink this row was read from.
    Friend Source As Microsoft.Office.Interop.Visio.Hyperlink
End Class

''' <summary>Rows of one kind, in the shape's order; Add returns the new row's index.</summary>
Public Class RowCollection(Of T As Class)
    Implements IEnumerable

    Friend ReadOnly Items As New List(Of T)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As T
        Get
            Return Items(index)
        End Get
    End Property

    Public Overridable Function Add(row As T) As Integer
        Items.Add(row)
        Return Items.Count - 1
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function
End Class

Public Class PropCollection
    Inherits RowCollection(Of Prop)

    Public Overrides Function Add(row As Prop) As Integer
        row.ID = Items.Count + 1
        Return MyBase.Add(row)
    End Function
End Class

Public Class UserCollection
    Inherits RowCollection(Of User)

    Public Overrides Function Add(row As User) As Integer
        row.ID = Items.Count + 1
        Return MyBase.Add(row)
    End Function

    ''' <summary>The row of that universal name (ignoring case), or Nothing.</summary>
    Public Function GetUser(nameU As String) As User
        Return Items.FirstOrDefault(Function(u) String.Equals(u.NameU, nameU, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

Public Class HyperlinkCollection
    Inherits RowCollection(Of Hyperlink)

    Public Overrides Function Add(row As Hyperlink) As Integer
        row.ID = Items.Count + 1
        Return MyBase.Add(row)
    End Function
End Class

''' <summary>One geometry section: its index, NoFill cell and coordinate rows.</summary>
Public Class Geom
    Public Property IX As Integer
    Public ReadOnly Property NoFill As New BoolValue
    Public ReadOnly Property CoordinateCol As New CoordinateCollection
End Class

''' <summary>The coordinate rows of a geometry section (counted only).</summary>
Public Class CoordinateCollection
    Public Property Count As Integer
End Class

Public Class GeomCollection
    Inherits RowCollection(Of Geom)
End Class

''' <summary>The image properties of a picture shape.</summary>
Public Class Image
    Public ReadOnly Property Transparency As New DoubleValue
End Class

Public Class Connect
    Public Property FromSheet As Long
    Public Property ToSheet As Long
    Public Property FromPart As Integer
    Public Property ToPart As Integer
End Class

Public Class ConnectCollection
    Inherits RowCollection(Of Connect)
End Class

''' <summary>A run of shape text.</summary>
Public Class FormatTxt
End Class

Public Class Txt
    Inherits FormatTxt
    Public Property Text As String = ""
End Class

''' <summary>A field in shape text.</summary>
Public Class Fld
    Inherits FormatTxt
End Class

''' <summary>A shape's text as runs.</summary>
Public Class TextObj
    Public ReadOnly Property Value As New List(Of FormatTxt)
End Class

Public Class Group
    Public ReadOnly Property IsTextEditTarget As New BoolValue With {.Value = BOOL.TRUE}
End Class

Public Class Protection
    Public ReadOnly Property LockTextEdit As New BoolValue
End Class

''' <summary>A SolutionXML element of the document: its name and its XML.</summary>
Public Class SolutionXML

    Public Sub New(name As String, xmlValue As String)
        Me.Name = name
        Me.XmlValue = xmlValue
    End Sub

    Public Property Name As String
    Public Property XmlValue As String

    ' The element as Visio keeps it: <SolutionXML Name="...">XmlValue</SolutionXML>.
    Friend Function Element() As String
        Return "<SolutionXML Name=""" & Net.WebUtility.HtmlEncode(Name) & """>" & XmlValue & "</SolutionXML>"
    End Function

    Friend Shared Function FromElement(element As String) As SolutionXML
        Dim root As XElement = XElement.Parse(element)
        Dim name As String = If(root.Attribute("Name") Is Nothing, "", root.Attribute("Name").Value)
        Return New SolutionXML(name, String.Concat(root.Nodes().Select(Function(n) n.ToString(SaveOptions.DisableFormatting))))
    End Function

End Class

Public Class SolutionXMLCollection
    Inherits RowCollection(Of SolutionXML)

    ''' <summary>The element of that name (case-sensitive), or Nothing.</summary>
    Default Public Overloads ReadOnly Property Item(name As String) As SolutionXML
        Get
            Return Items.FirstOrDefault(Function(s) s.Name = name)
        End Get
    End Property
End Class

Public Class DocumentProps
    Public Property TimeSaved As DateTime
End Class
