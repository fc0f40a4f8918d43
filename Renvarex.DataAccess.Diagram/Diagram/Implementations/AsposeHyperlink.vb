' Presents a shape hyperlink as an instance layer over a master hyperlink. Reads return the
' instance value unless its value and formula are both empty and a master exists, in which case
' the master value is used. Writes first ensure an instance hyperlink exists by copying the master
' into a new one added to the instance collection, then set the value on that copy. The
' inheritance holder is updated to point at the new instance, so later reads and writes use it.
Option Strict On

Namespace Diagram.Implementations
Friend NotInheritable Class AsposeHyperlink
    Inherits Entities.Diagram.Hyperlink

    ''' <summary>
    ''' Holds the instance and master hyperlinks; EnsureInstancedEdit writes the new instance back
    ''' into it.
    ''' </summary>
    Private _hyperlinkInheritance As HyperlinkInheritance
    ''' <summary>
    ''' Collection that receives the instance copy when one is first created.
    ''' </summary>
    Private _instanceHyperlinksCollection As Aspose.Diagram.HyperlinkCollection

    Friend Sub New(hyperlinkInheritance As HyperlinkInheritance, instanceHyperlinksCollection As Aspose.Diagram.HyperlinkCollection)
        _hyperlinkInheritance = hyperlinkInheritance
        _instanceHyperlinksCollection = instanceHyperlinksCollection
    End Sub

    Public Overrides Property Address As String
        Get
            Return GetValueWithInheritance(Function(h) h?.Address)
        End Get
        Set(value As String)
            SetValue(Function(h) h.Address, value)
        End Set
    End Property

    Public Overrides Property Description As String
        Get
            Return GetValueWithInheritance(Function(h) h?.Description)
        End Get
        Set(value As String)
            SetValue(Function(h) h.Description, value)
        End Set
    End Property

    Public Overrides Property ExtraInfo As String
        Get
            Return GetValueWithInheritance(Function(h) h?.ExtraInfo)
        End Get
        Set(value As String)
            SetValue(Function(h) h.ExtraInfo, value)
        End Set
    End Property

    Public Overrides Property SubAddress As String
        Get
            Return GetValueWithInheritance(Function(h) h?.SubAddress)
        End Get
        Set(value As String)
            SetValue(Function(h) h.SubAddress, value)
        End Set
    End Property

    ''' <summary>
    ''' The value goes into both Value and Ufev.V; because VB's = treats Nothing as "", both an
    ''' empty and a Nothing value also set both formula fields to "No Formula".
    ''' </summary>
    Private Sub SetValue(selector As Func(Of Aspose.Diagram.Hyperlink, Aspose.Diagram.Str2Value), value As String)
        EnsureInstancedEdit()
        Dim strObj As Aspose.Diagram.Str2Value = selector.Invoke(_hyperlinkInheritance.InstanceHyperlink)
        strObj.Value = value
        strObj.Ufev.V = value
        If value = String.Empty Then
            strObj.Ufe.F = "No Formula"
            strObj.Ufev.F = "No Formula"
        End If
    End Sub

    Private Function GetValueWithInheritance(selector As Func(Of Aspose.Diagram.Hyperlink, Aspose.Diagram.Str2Value)) As String
        ' When there is no instance hyperlink, both checks see Nothing and the master value is
        ' returned; with no master either, the instance branch returns Nothing.
        If String.IsNullOrEmpty(selector.Invoke(_hyperlinkInheritance.InstanceHyperlink)?.Ufev?.V) AndAlso String.IsNullOrEmpty(selector.Invoke(_hyperlinkInheritance.InstanceHyperlink)?.Ufev?.F) AndAlso _hyperlinkInheritance.MasterHyperlink IsNot Nothing Then
            Return selector.Invoke(_hyperlinkInheritance.MasterHyperlink)?.Value
        Else
            Return selector.Invoke(_hyperlinkInheritance.InstanceHyperlink)?.Value
        End If
    End Function

    Public Overrides ReadOnly Property NewWindow As Short
        Get
            ' The instance setting wins unless it is Undefined or missing; e.g. instance Undefined
            ' and master TRUE gives -1, VB's numeric True, and anything other than TRUE gives 0.
            Dim instanceValue As Aspose.Diagram.BOOL = If(_hyperlinkInheritance.InstanceHyperlink?.NewWindow?.Value, Aspose.Diagram.BOOL.Undefined)
            Dim masterValue As Aspose.Diagram.BOOL = If(_hyperlinkInheritance.MasterHyperlink?.NewWindow?.Value, Aspose.Diagram.BOOL.Undefined)
            Return CShort(If(If(instanceValue <> Aspose.Diagram.BOOL.Undefined, instanceValue, masterValue) = Aspose.Diagram.BOOL.TRUE, -1, 0))
        End Get
    End Property

    ''' <summary>
    ''' Copy-on-write: runs only when no instance exists, copying names and cell values from the
    ''' master and setting Del to FALSE; with neither hyperlink present, reading
    ''' MasterHyperlink.Name throws.
    ''' </summary>
    Private Sub EnsureInstancedEdit()
        If _hyperlinkInheritance.InstanceHyperlink Is Nothing Then
            Dim hyperlink As New Aspose.Diagram.Hyperlink
            With hyperlink
                .Name = _hyperlinkInheritance.MasterHyperlink.Name
                .NameU = _hyperlinkInheritance.MasterHyperlink.NameU

                .Address.Value = _hyperlinkInheritance.MasterHyperlink.Address.Value
                .SubAddress.Value = _hyperlinkInheritance.MasterHyperlink.SubAddress.Value
                .ExtraInfo.Value = _hyperlinkInheritance.MasterHyperlink.ExtraInfo.Value
                .Frame.Value = _hyperlinkInheritance.MasterHyperlink.Frame.Value
                .[Default].Value = _hyperlinkInheritance.MasterHyperlink.[Default].Value
                .Del = Aspose.Diagram.BOOL.FALSE

                .Description.Value = _hyperlinkInheritance.MasterHyperlink.Description.Value
                .Invisible.Value = _hyperlinkInheritance.MasterHyperlink.Invisible.Value
                .NewWindow.Value = _hyperlinkInheritance.MasterHyperlink.NewWindow.Value
                .SortKey.Value = _hyperlinkInheritance.MasterHyperlink.SortKey.Value
            End With
            Dim idx As Integer = _instanceHyperlinksCollection.Add(hyperlink)
            ' The element read back from the collection at the returned index is stored, not the
            ' local object.
            _hyperlinkInheritance.InstanceHyperlink = _instanceHyperlinksCollection(idx)
        End If
    End Sub

End Class
End Namespace
