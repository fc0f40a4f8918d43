' Gathers the property definitions from the Properties and ProcessMetrics data sources into two
' lists of PropertiesXMLProperty, taking activity, deliverable and node properties from each and
' tagging every entry with its shape type. GetDisplayProperties and GetAggregableProperties filter
' both lists into name-keyed sorted dictionaries, and a metric replaces a property of the same
' name. Each dictionary is built on its first call and cached, so later changes to the lists do
' not reach it. TransformXMLProperty copies each source property into the flat
' PropertiesXMLProperty, which normalises the aggregation method.
Option Explicit On
Option Strict On
Imports Renvarex.DataAccess
Imports Renvarex.DataAccess.Properties
Imports Renvarex.DataAccess.ProcessMetrics
Imports Renvarex.DataAccess.Entities.Properties

Public Class PropertiesXML

    ''' <summary>
    ''' Holds activity, then deliverable, then node entries from the Properties source, in that
    ''' order.
    ''' </summary>
    Private Property PropertiesXMLProperties As List(Of PropertiesXMLProperty)
    ''' <summary>
    ''' Built like the private list but from the ProcessMetrics source. It is publicly settable, but
    ''' either dictionary already built keeps the old entries.
    ''' </summary>
    Public Property ProcessMetrics As List(Of PropertiesXMLProperty)

    Public Sub New()
        Dim objProperties As New Renvarex.DataAccess.Properties

        ' Each predicate returns True, so every defined property of the three shape kinds is
        ' taken.
        PropertiesXMLProperties = objProperties.ActivityProperties.FindProperties(Function(p)
                                                                            Return True
                                                                        End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trActivity)).ToList
        PropertiesXMLProperties.AddRange(objProperties.DeliverableProperties.FindProperties(Function(p)
                                                                                      Return True
                                                                                  End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trDeliverable)))
        PropertiesXMLProperties.AddRange(objProperties.NodeProperties.FindProperties(Function(p)
                                                                               Return True
                                                                           End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trNode)))

        Dim objProcessMetrics As New Renvarex.DataAccess.ProcessMetrics

        ProcessMetrics = objProcessMetrics.ActivityProperties.FindProperties(Function(p)
                                                                    Return True
                                                                End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trActivity)).ToList
        ProcessMetrics.AddRange(objProcessMetrics.DeliverableProperties.FindProperties(Function(p)
                                                                              Return True
                                                                          End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trDeliverable)))
        ProcessMetrics.AddRange(objProcessMetrics.NodeProperties.FindProperties(Function(p)
                                                                       Return True
                                                                   End Function).Select(Function(p) TransformXMLProperty(p, ProcessNavigatorConstants.ShapeType.trNode)))
    End Sub

    ' Note: the _DisplayProperties collection is used to get a fast list of properties to add to forms or options or whatever.
    Private _DisplayProperties As SortedDictionary(Of String, PropertiesXMLProperty)

    ''' <summary>
    ''' Sorting by key gives callers the names in alphabetical order. The dictionary is returned by
    ''' reference, so caller edits change the cache.
    ''' </summary>
    Public Function GetDisplayProperties() As SortedDictionary(Of String, PropertiesXMLProperty)

        If _DisplayProperties Is Nothing Then
            _DisplayProperties = New SortedDictionary(Of String, PropertiesXMLProperty)
            ' Names must be unique among the display properties of this list. A repeated name
            ' makes Add throw, and the cache is left partly filled.
            For Each prop As PropertiesXMLProperty In PropertiesXMLProperties
                If prop.DisplayProperty Then
                    _DisplayProperties.Add(prop.Name, prop)
                End If
            Next prop
            For Each p As PropertiesXMLProperty In ProcessMetrics
                If p.DisplayProperty Then
                    ' Removing before adding lets a metric override a property of the same name.
                    ' Among the metrics themselves, the last entry with a given name wins.
                    If _DisplayProperties.ContainsKey(p.Name) Then
                        _DisplayProperties.Remove(p.Name)
                    End If
                    _DisplayProperties.Add(p.Name, p)
                End If
            Next p
        End If
        Return _DisplayProperties
    End Function

    Private _AggregableProperties As SortedDictionary(Of String, PropertiesXMLProperty)

    ''' <summary>
    ''' Same build and cache as GetDisplayProperties, but filtered on Aggregable and held in a
    ''' separate cache.
    ''' </summary>
    Public Function GetAggregableProperties() As SortedDictionary(Of String, PropertiesXMLProperty)

        If _AggregableProperties Is Nothing Then
            _AggregableProperties = New SortedDictionary(Of String, PropertiesXMLProperty)
            For Each prop As PropertiesXMLProperty In PropertiesXMLProperties
                If prop.Aggregable Then
                    _AggregableProperties.Add(prop.Name, prop)
                End If
            Next prop
            For Each p As PropertiesXMLProperty In ProcessMetrics
                If p.Aggregable Then
                    If _AggregableProperties.ContainsKey(p.Name) Then
                        _AggregableProperties.Remove(p.Name)
                    End If
                    _AggregableProperties.Add(p.Name, p)
                End If
            Next p
        End If
        Return _AggregableProperties
    End Function

    ''' <summary>
    ''' Each field is read in its own Try. A getter that throws only leaves that field at its
    ''' default, and the other fields are still copied.
    ''' </summary>
    Private Function TransformXMLProperty(prop As [Property], shapeType As ProcessNavigatorConstants.ShapeType) As PropertiesXMLProperty

        Dim strName As String = "No Name Specified"
        Try : strName = prop.Name : Catch ex As Exception : End Try
        Dim strCaption As String = "No Caption Specified"
        Try : strCaption = prop.Caption : Catch ex As Exception : End Try
        ' Nothing for Integer, Double and Boolean is their zero value. A failed Type,
        ' VisioDataType or RoundingFactor read gives 0, and a failed Aggregable or DisplayProperty
        ' read gives False.
        Dim intType As Integer = Nothing
        Try : intType = CInt(prop.Type) : Catch ex As Exception : End Try
        Dim intVisioDataType As Integer = Nothing
        Try : intVisioDataType = CInt(prop.VisioDataType) : Catch ex As Exception : End Try
        Dim dblRoundingFactor As Double = Nothing
        Try : dblRoundingFactor = prop.RoundingFactor : Catch ex As Exception : End Try
        ' A value of -1 marks a decimal-places count that could not be read.
        Dim intDecimalPlaces As Integer = -1
        Try : intDecimalPlaces = prop.DecimalPlaces : Catch ex As Exception : End Try
        Dim bolAggregable As Boolean = Nothing
        Try : bolAggregable = prop.Aggregable : Catch ex As Exception : End Try
        ' The constructor upper-cases the method name, so this fallback ends up as "SUM".
        Dim strAggregationMethod As String = "Sum"
        Try : strAggregationMethod = prop.AggregationMethod.ToString : Catch ex As Exception : End Try
        Dim blnDisplayProperty As Boolean = Nothing
        Try : blnDisplayProperty = prop.DisplayProperty : Catch ex As Exception : End Try
        Dim strFormula As String = ""
        Try : strFormula = prop.Formula : Catch ex As Exception : End Try
        Dim strDefault As String = ""
        Try : strDefault = prop.DefaultValue : Catch ex As Exception : End Try

        Return New PropertiesXMLProperty(strName, strCaption, intType, intVisioDataType, dblRoundingFactor, bolAggregable, intDecimalPlaces, strAggregationMethod, blnDisplayProperty, strFormula, shapeType, strDefault)

    End Function

End Class

Public Class PropertiesXMLProperty

    Public Property Name As String
    Public Property Caption As String
    Public Property Type As Integer
    Public Property VisioDataType As Integer
    Public Property RoundingFactor As Double
    Public Property Aggregable As Boolean
    Public Property DecimalPlaces As Integer
    Public Property AggregationMethod As String
    Public Property DisplayProperty As Boolean
    Public Property Formula As String
    Public Property DefaultValue As String
    ''' <summary>
    ''' Read-only after construction. It is set only through the constructor argument and otherwise
    ''' stays trNoShapeType.
    ''' </summary>
    Public ReadOnly Property Shapetype As ProcessNavigatorConstants.ShapeType
        Get
            Return stShapeType
        End Get
    End Property

    Sub New(strPropertyName As String, strCaption As String, intType As Integer, intVisioDataType As Integer, dblRoundingFactor As Double,
                bolAggregable As Boolean, intDecimalPlaces As Integer, strAggregationMethod As String, bolDisplayProperty As Boolean, strFormula As String, Shapetype As ProcessNavigatorConstants.ShapeType, strDefaultValue As String)

        Name = strPropertyName
        Caption = strCaption
        Type = intType
        VisioDataType = intVisioDataType
        RoundingFactor = dblRoundingFactor
        Aggregable = bolAggregable
        DecimalPlaces = intDecimalPlaces
        ' The comparison ignores case, and the stored value is upper-cased. For example, "average"
        ' is stored as "AVERAGE". A null argument would throw here, but TransformXMLProperty
        ' always passes a string.
        If strAggregationMethod.ToUpper = "AVERAGE" Or strAggregationMethod.ToUpper = "MAX" Or strAggregationMethod.ToUpper = "MIN" Or strAggregationMethod.ToUpper = "CONCATENATE" Then
            AggregationMethod = strAggregationMethod.ToUpper
        Else
            ' Any other text falls back to "SUM". For example, "Median" or "" becomes "SUM".
            AggregationMethod = "SUM"
        End If
        DisplayProperty = bolDisplayProperty
        Formula = strFormula
        stShapeType = Shapetype
        DefaultValue = strDefaultValue
    End Sub

    ''' <summary>
    ''' A property counts as calculated when it has a non-empty formula.
    ''' </summary>
    Public Function Calculated() As Boolean

        Calculated = False
        Try
            ' A Nothing Formula throws on Length. The empty Catch turns that into False.
            If Formula.Length > 0 Then Calculated = True
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' This default is kept only until the constructor overwrites it.
    ''' </summary>
    Private stShapeType As ProcessNavigatorConstants.ShapeType = ProcessNavigatorConstants.ShapeType.trNoShapeType

End Class
