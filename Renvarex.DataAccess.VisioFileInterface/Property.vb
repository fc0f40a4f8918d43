''' <summary>
''' Describes named shape properties and merges each shape's own rows over those of its master.
''' PropertiesInterface is filled once at construction from a VisioFileInterface. It receives master
''' rows keyed by master id, shape rows keyed by page-and-shape reference, and a map from shape id
''' to master id. GetProperties starts from the master's rows and then overlays, adds or drops rows
''' from the shape's own list. After Dispose the master and shape lookups are Nothing.
''' </summary>
Public Structure PageAndShapeUniqueIdReference
    Implements System.IComparable(Of PageAndShapeUniqueIdReference)

    Private _PageUniqueId As String
    Property PageUniqueId() As String
        Get
            Return _PageUniqueId
        End Get
        Set(value As String)
            _PageUniqueId = value
        End Set
    End Property
    Private _ShapeUniqueId As String
    Property ShapeUniqueId() As String
        Get
            Return _ShapeUniqueId
        End Get
        Set(value As String)
            _ShapeUniqueId = value
        End Set
    End Property
    Private _MasterId As Integer
    Property MasterId() As Integer
        Get
            Return _MasterId
        End Get
        Set(value As Integer)
            _MasterId = value
        End Set
    End Property

    ''' <summary>
    ''' Orders by the joined text, so "P1!S2" sorts before "P1!S3", and MasterId plays no part.
    ''' Dictionary keys are matched by the structure's default field-by-field equality, not by this
    ''' method.
    ''' </summary>
    Public Function CompareTo(other As PageAndShapeUniqueIdReference) As Integer Implements IComparable(Of PageAndShapeUniqueIdReference).CompareTo
        Return String.Join("!", PageUniqueId, ShapeUniqueId).CompareTo(String.Join("!", other.PageUniqueId, other.ShapeUniqueId))
    End Function

End Structure

''' <summary>
''' One property row. Leaving a field Nothing on a shape row lets GetProperties fall back to the
''' master's value for that field.
''' </summary>
Public Class [Property]
    Private _Name As String
    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Description As String
    Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Private _Value As String
    Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    Private _DataType As Nullable(Of Integer)
    Property DataType() As Nullable(Of Integer)
        Get
            Return _DataType
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _DataType = value
        End Set
    End Property

    Private _Visible As Nullable(Of Boolean)
    Property Visible() As Nullable(Of Boolean)
        Get
            Return _Visible
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            _Visible = value
        End Set
    End Property

    ''' <summary>
    ''' On a shape row, marks the master property of the same name as removed from the merged
    ''' result.
    ''' </summary>
    Private _Deleted As Boolean
    Property Deleted() As Boolean
        Get
            Return _Deleted
        End Get
        Set(ByVal value As Boolean)
            _Deleted = value
        End Set
    End Property

    Public Sub New()
        Me.Deleted = False
    End Sub

End Class

Public Class PropertiesInterface
    Implements IDisposable

    Private Property MasterProperties() As Dictionary(Of Integer, [Property]())
    Private Property ShapeProperties() As Dictionary(Of PageAndShapeUniqueIdReference, [Property]())
    ''' <summary>
    ''' Keyed by shape id alone, without the page id.
    ''' </summary>
    Private Property ShapeMasterIds() As Dictionary(Of String, Integer)

    Public Sub New(visioFileInterface As VisioFileInterface)

        MasterProperties = New Dictionary(Of Integer, [Property]())
        ShapeProperties = New Dictionary(Of PageAndShapeUniqueIdReference, [Property]())
        ShapeMasterIds = New Dictionary(Of String, Integer)
        ' Replaces the empty dictionary created above with the one the file returns.
        Me.MasterProperties = visioFileInterface.GetMasterProperties
        ' Fills the two dictionaries in place; the base implementation adds no entries.
        visioFileInterface.GetShapeProperties(Me.ShapeProperties, Me.ShapeMasterIds)
    End Sub

    ''' <summary>
    ''' Matches master rows against shape rows by name, ignoring case. For example, master rows
    ''' Cost="5" and Owner="x" with a shape row "cost" (Value Nothing, DataType 2) give Owner, then
    ''' a new Cost row with Value "5" and DataType 2.
    ''' </summary>
    Public Function GetProperties(pageUniqueId As String, shapeUniqueId As String) As [Property]()
        Dim Result As New List(Of [Property])
        If Me.ShapeMasterIds.ContainsKey(shapeUniqueId) Then
            ' A master id with no entry in MasterProperties raises KeyNotFoundException here.
            Result.AddRange(MasterProperties(Me.ShapeMasterIds(shapeUniqueId)))
        End If
        Dim shapeUniqueIdReference As New PageAndShapeUniqueIdReference
        shapeUniqueIdReference.PageUniqueId = pageUniqueId
        shapeUniqueIdReference.ShapeUniqueId = shapeUniqueId
        If Me.ShapeProperties.ContainsKey(shapeUniqueIdReference) Then
            Dim shapeProperties As [Property]() = Me.ShapeProperties(shapeUniqueIdReference)
            For Each sp As [Property] In shapeProperties
                Dim spName As String = sp.Name
                Dim mp As [Property] = Result.Where(Function(p) String.Compare(p.Name, spName, True) = 0).FirstOrDefault
                ' A shape row with no master counterpart is added as it is, even when it is marked
                ' Deleted.
                If mp Is Nothing Then
                    Result.Add(sp)
                Else

                    ' The master row is always removed. A Deleted shape row therefore leaves
                    ' nothing, and a merged row moves to the end of the list.
                    Result.Remove(mp)
                    If Not sp.Deleted Then

                        Dim p As New [Property]
                        p.Deleted = False
                        p.Name = mp.Name
                        p.Value = sp.Value
                        ' If returns the master's value only when the shape's is Nothing, so an
                        ' empty string on the shape still wins.
                        p.Value = If(p.Value, mp.Value)
                        p.DataType = If(sp.DataType, mp.DataType)
                        p.Description = If(sp.Description, mp.Description)
                        p.Visible = If(sp.Visible, mp.Visible)

                        Result.Add(p)

                    End If
                End If
            Next
        End If

        Return Result.ToArray
    End Function

#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.MasterProperties = Nothing
        Me.ShapeProperties = Nothing
    End Sub
#End Region
End Class
