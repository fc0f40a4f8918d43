' Records the execution paths run through this process element and ranks them by frequency. A
' caller opens a path with OpenNewPath and feeds each passed token to AddObjectToPath. ClosePath
' then merges runs with identical path text by raising a count. AddObjectToPath also gathers,
' across all runs, the map pages, activities, deliverables, responsibility values and tokens met.
' TopXMostLikelyExecutionPaths ranks paths with ByFrequency and caches the result, which
' PathDifference compares. StartPoints and EndPoints prefix-match model elements by E2EPID, and
' SolutionXML2 serialises the element.
Imports System.Collections.Generic
Imports Renvarex.ProcessNavigator.Common.Helper

Public Class E2EP
    Inherits ElementBase

    ''' <summary>
    ''' Orders paths by descending Frequency, so the most frequent comes first in a SortedSet. Paths
    ''' with equal Path text compare as 0, and the set keeps only one of them. Different paths never
    ''' compare as 0, even at equal frequency, so both are kept. With x at frequency 3 and y at 5,
    ''' the result is 1 and x sorts after y.
    ''' </summary>
    Public Class ByFrequency
        Implements System.Collections.Generic.IComparer(Of ExecutionPath)

        Public Function Compare(x As ExecutionPath, y As ExecutionPath) As Integer Implements IComparer(Of E2EP.ExecutionPath).Compare
            If x.Path = y.Path Then
                Return 0
            End If

            If y.Frequency >= x.Frequency Then
                Return 1
            Else
                Return -1
            End If
        End Function
    End Class
    ''' <summary>
    ''' One distinct run: ClosePath keys it by Path, and Frequency counts the runs that produced the
    ''' same text.
    ''' </summary>
    Public Class ExecutionPath

        ''' <summary>
        ''' The path's frequency of execution
        ''' </summary>
        Public Property Frequency() As Integer

        ''' <summary>
        ''' The path
        ''' </summary>
        Public Property Path() As String

        ''' <summary>
        ''' The path itself is a collection of objects
        ''' </summary>
        Public Property PathObjects() As Collections.ObjectModel.Collection(Of ElementBase) = New Collections.ObjectModel.Collection(Of ElementBase)

        ''' <summary>
        ''' Holds the lowest level achieved on this path
        ''' </summary>
        Public Property MaxLevel() As Integer = 0

        ''' <summary>
        ''' Tokens pertaining to this Execution Path
        ''' </summary>
        Public Property Tokens() As Collections.ObjectModel.Collection(Of TokenPass) = New Collections.ObjectModel.Collection(Of TokenPass)

    End Class

    Public Property IsInfinite As Boolean = False

    ' Constructor
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)

        ' Call the Base Constructor
        MyBase.New(shpArg, objContainingMapPage)
        If blnEnableUpgrade Then
            ' Upgrade the Element if an Upgarde is necessary
            ' This must be called AFTER the base constructor, but BEFORE Initialise
            Call Upgrade()
        End If

        ' Continue with any tasks specific to this Type of Object
        Me.Initialise()

    End Sub
    ' Constructor
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map)

        ' Call the Base Constructor
        MyBase.New(shpArg, objParentMap)

        ' Continue with any tasks specific to this Type of Object
        Me.Initialise()

    End Sub
    ' Constructor
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        ' Call the Base Constructor
        MyBase.New(objContainingMapPage)

        ' Built from an ID alone, with no shape or XML node, so it gets its own Properties object
        ' here and is flagged IsShallow after Initialise.
        Me.UniqueID = strUniqueID
        MyBase.mobjProperties = New Properties(CType(Me, ShapeBase))

        ' Continue with any tasks specific to this Type of Object
        Me.Initialise()

        Me.IsShallow = True

    End Sub
    ' Constructor
    Friend Sub New(ByVal xmlnodeE2EP As System.Xml.XmlNode, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        ' Call the Base Constructor
        MyBase.New(xmlnodeE2EP, objContainingMapPage)

        ' Continue with any tasks specific to this Type of Object
        Me.Initialise()

    End Sub

    ''' <summary>
    ''' Sets Style to the E2EP tag name only when none is set, so an existing style is kept.
    ''' </summary>
    Private Sub Initialise()

        If Me.Style Is Nothing Then Me.Style = c_strE2EPTagName

    End Sub

    Public Overrides ReadOnly Property ElementType() As ProcessNavigatorConstants.ShapeType
        Get
            ElementType = ProcessNavigatorConstants.ShapeType.trE2EP
        End Get
    End Property

    Public Overrides Sub Upgrade()
    End Sub

    ''' <summary>
    ''' Collects every model element whose E2EPID property starts with StartPointID, ignoring case:
    ''' StartPointID "ab" matches both "AB1" and "abc". A StartPointID of "0" yields an empty
    ''' collection.
    ''' </summary>
    Public Function StartPoints() As ObjectModel.Collection(Of ElementBase)
        StartPoints = New ObjectModel.Collection(Of ElementBase)

        For Each objPossibleStart As ElementBase In gProcessModel.AllElements(False, False)

            ' Must have E2EPID property
            If objPossibleStart.Properties.Contains("E2EPID") = True Then

                ' Is the E2EPID the same as any of the Start Poings of this E2EP
                Dim strE2EPID As String = objPossibleStart.Properties.Item("E2EPID").Value.ToLower
                ' Is the E2EP not a Start Point?
                If Me.StartPointID = "0" Then
                Else
                    If strE2EPID.StartsWith(Me.StartPointID.ToLower) Then
                        StartPoints.Add(objPossibleStart)
                    End If
                End If

            End If
        Next

    End Function

    ''' <summary>
    ''' Uses the same prefix match against EndPointID. An element is kept only if calling it with
    ''' False returns an empty collection, and an EndPointID of "0" yields nothing.
    ''' </summary>
    Public Function EndPoints() As ObjectModel.Collection(Of ElementBase)
        EndPoints = New ObjectModel.Collection(Of ElementBase)

        For Each objPossibleEnd As ElementBase In gProcessModel.AllElements(False, False)

            ' Must have E2EPID property
            If objPossibleEnd.Properties.Contains("E2EPID") = True Then

                ' Is the E2EPID the same as any of the End Poings of this E2EP
                Dim strE2EPID As String = objPossibleEnd.Properties.Item("E2EPID").Value.ToLower
                ' Is the E2EP not an End Point?
                If Me.EndPointID = "0" Then
                Else
                    If strE2EPID.StartsWith(Me.EndPointID.ToLower) Then
                        If objPossibleEnd(False).Count = 0 Then
                            EndPoints.Add(objPossibleEnd)
                        End If
                    End If
                End If

            End If
        Next

    End Function

    ''' <summary>
    ''' Both IDs live in Properties, so SolutionXML2 writes them with the other properties when its
    ''' save type includes them.
    ''' </summary>
    Public ReadOnly Property EndPointID() As String
        Get
            Return Me.Properties.Item("EndPointID").Value
        End Get
    End Property

    Public Property StartPointID() As String
        Get
            Return Me.Properties.Item("StartPointID").Value
        End Get
        Set(value As String)
            Me.Properties.Item("StartPointID").Value = value
        End Set
    End Property

    Public Property StartDeliverable() As Deliverable

    Public Property AddedObjectsComparedToAsIs() As New ObjectModel.Collection(Of ElementBase)

    ''' <summary>
    ''' Keyed by path text, so runs giving identical text share one entry.
    ''' </summary>
    Public ExecutionPaths As New SortedDictionary(Of String, ExecutionPath)
    ''' <summary>
    ''' Counts every ClosePath call, whether it added a path or raised an existing frequency.
    ''' </summary>
    Public mintTotalExecutions As Integer = 0
    ''' <summary>
    ''' The E2EP collections gather what AddObjectToPath met across all runs; all but E2EPTokens are
    ''' kept free of duplicates.
    ''' </summary>
    Public E2EPActivities As New ObjectModel.Collection(Of Activity)
    Public E2EPDeliverables As New ObjectModel.Collection(Of Deliverable)
    Public E2EPJobRoles As New ObjectModel.Collection(Of String)
    Public E2EPMapPages As New ObjectModel.Collection(Of MapPage)
    Public E2EPTokens As New ObjectModel.Collection(Of TokenPass)
    ''' <summary>
    ''' Highest SimPathRank of any recorded element.
    ''' </summary>
    Public maxPathRank As Integer = 0

    ''' <summary>
    ''' Set by OpenNewPath. AddObjectToPath and ClosePath use it without a null check, so
    ''' OpenNewPath must come first.
    ''' </summary>
    Public CurrentExecutionPath As ExecutionPath
    ''' <summary>
    ''' Built by the first call to TopXMostLikelyExecutionPaths.
    ''' </summary>
    Private msdTopXMostLikelyExecutionPaths As SortedSet(Of ExecutionPath)


    ''' <summary>
    ''' Builds the E2EP XML block. The UniqueID attribute and every MR attribute use
    ''' MatchingReference when it is not Nothing. Otherwise they use the HTML-encoded map path, "#"
    ''' and UniqueID: map Order.vsdx with UniqueID 17 gives Order.vsdx#17.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            ' Liaise with parent Class
            Dim strbDataStorageXML As New System.Text.StringBuilder

            ' ----------------------------------------------------------------
            ' ----------------------------------------------------------------
            '           NOTE:   ELEMENT IS IDENTIFIED BY ParentMap/UniqueID
            ' ----------------------------------------------------------------
            ' ----------------------------------------------------------------

            '<E2EP><UniqueID>FULL PATH + FILENAME   or   MatchingReference</UniqueID>

            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementOpenWithAttributes(c_strE2EPTagName, c_strUniqueIDTagName, Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementOpenWithAttributes(c_strE2EPTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '  <Height>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '</Height>
            '<Hyperlinks>
            strbDataStorageXML.AppendLine()
            ' Hyperlinks take no MR attribute here; their XML comes whole from the Hyperlinks
            ' collection for the same save type.
            strbDataStorageXML.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))
            '</Hyperlinks>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '  <PageX>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '  </PageX>
            '  <PageY>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '  </PageY>
            If intSolutionXMLSaveType >= ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                '  <Properties>
                If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                    ' The Properties block is written only for save types at or beyond
                    ' trSingleFileCatalogue in the enum's order, and each property gets the same
                    ' reference.
                    strbDataStorageXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, Me.MatchingReference(Nothing, Nothing)))
                Else
                    strbDataStorageXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
                End If
                '   Output all layout formulas
                '   Form control cells before others
                For Each prpThis As [Property] In Me.Properties
                    If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                        strbDataStorageXML.Append(prpThis.SolutionXML2(Me.MatchingReference(Nothing, Nothing)))
                    Else
                        strbDataStorageXML.Append(prpThis.SolutionXML2(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
                    End If
                Next
                '  </Properties>
                strbDataStorageXML.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If
            '  <Style> 
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            '  </Style> 
            '<VisioShapeID>
            strbDataStorageXML.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            '</VisioShapeID>
            '<UniqueID>
            strbDataStorageXML.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            '</UniqueID>
            '<MatchingReference>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                ' MatchingReference gets its own element only when present; VisioShapeID and
                ' UniqueID above carry no MR attribute.
                strbDataStorageXML.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference(Nothing, Nothing)))
            End If
            '</MatchingReference>
            If Me.MatchingReference(Nothing, Nothing) IsNot Nothing Then
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", Me.MatchingReference(Nothing, Nothing)))
            Else
                strbDataStorageXML.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & UniqueID))
            End If
            strbDataStorageXML.Append(GetXMLElementClose(c_strE2EPTagName))

            Return (strbDataStorageXML.ToString)
        End Get
    End Property


    ' ###################################################################################
    ' Functions For Creating Execution Paths and Frequency of Use
    ' ###################################################################################

    Public Sub OpenNewPath()
        ' Replaces any path in progress; a path not yet passed to ClosePath is discarded.
        CurrentExecutionPath = New ExecutionPath()
    End Sub

    ''' <summary>
    ''' Records one token's receiving element in the current path and in the E2EP-wide collections.
    ''' A token is ignored when its element has the same Name as the last recorded one or when it is
    ''' a drill-up token. Either way it reaches neither PathObjects, Tokens nor the totals.
    ''' </summary>
    Public Sub AddObjectToPath(ByVal objToken As TokenPass)

        ' The repeat check compares names, not identity, so two different adjacent elements with
        ' the same name are merged too.
        If CurrentExecutionPath.PathObjects.Count > 0 Then
            If objToken.ReceivingElement.Name = CurrentExecutionPath.PathObjects.Item(CurrentExecutionPath.PathObjects.Count - 1).Name Then
                Exit Sub
            End If
        End If


        If objToken.DrillUpToken Then Exit Sub

        CurrentExecutionPath.PathObjects.Add(objToken.ReceivingElement)
        CurrentExecutionPath.Tokens.Add(objToken)
        ' MaxLevel keeps the largest Level met on this path.
        CurrentExecutionPath.MaxLevel = Math.Max(CurrentExecutionPath.MaxLevel, objToken.ReceivingElement.Level)
        maxPathRank = Math.Max(maxPathRank, objToken.ReceivingElement.SimPathRank)

        ' Path starts with the first element's Name and grows by each later ConnectName. For A
        ' followed by elements with ConnectName B, a relationship, then C, Path becomes ABC,
        ' though the relationship stays in PathObjects.
        If CurrentExecutionPath.Path = "" Then
            CurrentExecutionPath.Path = objToken.ReceivingElement.Name
        Else

            If objToken.ReceivingElement.ElementType = ProcessNavigatorConstants.ShapeType.trRelationship Then
                ' Do not include intersections in an Execution Path's name
                ' as they can result in very long e2ep names and the 
                ' intersection name itself is rarely of real value
            Else
                CurrentExecutionPath.Path &= objToken.ReceivingElement.ConnectName
            End If

        End If

        If E2EPMapPages.Contains(objToken.ReceivingElement.MapPage) Then
        Else
            E2EPMapPages.Add(objToken.ReceivingElement.MapPage)
        End If

        Select Case objToken.ReceivingElement.ElementType
            Case ProcessNavigatorConstants.ShapeType.trActivity
                If E2EPActivities.Contains(CType(objToken.ReceivingElement, Activity)) Then
                Else
                    E2EPActivities.Add(CType(objToken.ReceivingElement, Activity))
                End If
            Case ProcessNavigatorConstants.ShapeType.trDeliverable
                If E2EPDeliverables.Contains(CType(objToken.ReceivingElement, Deliverable)) Then
                Else
                    E2EPDeliverables.Add(CType(objToken.ReceivingElement, Deliverable))
                End If
        End Select
        ' Job roles are the distinct Responsibility values of all elements met, whatever their
        ' type.
        If E2EPJobRoles.Contains(objToken.ReceivingElement.Properties.Item("Responsibility").Value) Then
        Else
            E2EPJobRoles.Add(objToken.ReceivingElement.Properties.Item("Responsibility").Value)
        End If

        ' Tokens are not deduplicated, unlike the other collections.
        E2EPTokens.Add(objToken)

    End Sub

    ''' <summary>
    ''' Files the current path under its text. A new text is stored with Frequency 1. A known text
    ''' only raises the stored path's Frequency, and the current object, with its PathObjects and
    ''' Tokens, is dropped. Runs giving AB, AB and AC leave AB at 2, AC at 1 and mintTotalExecutions
    ''' at 3.
    ''' </summary>
    Public Sub ClosePath()
        If ExecutionPaths.ContainsKey(CurrentExecutionPath.Path) Then
            ExecutionPaths.Item(CurrentExecutionPath.Path).Frequency += 1
            mintTotalExecutions += 1
        Else
            CurrentExecutionPath.Frequency = 1
            ExecutionPaths.Add(CurrentExecutionPath.Path, CurrentExecutionPath)
            mintTotalExecutions += 1
        End If

    End Sub

    ''' <summary>
    ''' Starts from 1, so with no paths or only lower levels the result is 1.
    ''' </summary>
    Public Function MaxLevel() As Integer
        MaxLevel = 1
        For Each objExecutionPath As ExecutionPath In ExecutionPaths.Values
            If objExecutionPath.MaxLevel > MaxLevel Then
                MaxLevel = objExecutionPath.MaxLevel
            End If
        Next
    End Function

    ''' <summary>
    ''' Lists elements that have at least one hyperlink that is neither to a VDX, VSDM or VSDX file
    ''' nor an address containing mailto. It scans all elements on every map page the paths visited,
    ''' not only those on the paths. Each element appears once, however many such links it has.
    ''' </summary>
    Public Function E2EPReferencedDocuments() As ObjectModel.Collection(Of ElementBase)


        E2EPReferencedDocuments = New ObjectModel.Collection(Of ElementBase)

        ' -------------------------------
        '     Check MapPages for
        '  Hyperlinks to NON-VISIO FILES
        ' -------------------------------


        For Each objThisMapPage As MapPage In E2EPMapPages
            For Each objThisElement As ElementBase In objThisMapPage.AllElements
                For Each hplinkThis As Hyperlink In objThisElement.Hyperlinks

                    ' Skip links with a standard visio file extension
                    Select Case Helper.FileSupport.GetExtension(hplinkThis.Address).ToUpper
                        ' The extension is compared in upper case, so any casing is skipped.
                        ' Continue For moves on to the next hyperlink, the innermost For loop.
                        Case "VDX", "VSDM", "VSDX" ' I.e.ANY Visio File
                            Continue For
                        Case Else
                    End Select

                    ' Check it is not a Email Link
                    If hplinkThis.Address.ToLower.Contains("mailto") Then
                        Continue For
                    End If

                    If Not E2EPReferencedDocuments.Contains(objThisElement) Then
                        E2EPReferencedDocuments.Add(objThisElement)
                    End If

                Next

            Next
        Next

    End Function

    ''' <summary>
    ''' Compares the paths at zero-based positions i and j of the top-50 set by UniqueID and returns
    ''' the one-based position of their first difference. A,B,C against A,B,D gives 3, and A,B
    ''' against A,B,C also gives 3, one past the shorter. Paths differing at once give 1, and equal
    ''' i and j give 0. Both positions must lie within the set, or ElementAtOrDefault returns
    ''' Nothing and reading PathObjects throws.
    ''' </summary>
    Public Function PathDifference(ByVal i As Integer, ByVal j As Integer) As Integer
        Dim intReturnValue = 0

        If i <> j Then
            Dim pathLeft As E2EP.ExecutionPath = TopXMostLikelyExecutionPaths(50).ElementAtOrDefault(i)
            Dim pathRight = TopXMostLikelyExecutionPaths(50).ElementAtOrDefault(j)
            Dim index As Integer = 0
            Dim max As Integer = Math.Min(pathLeft.PathObjects.Count, pathRight.PathObjects.Count)
            While index < max AndAlso pathLeft.PathObjects(index).UniqueID = pathRight.PathObjects(index).UniqueID
                index += 1
            End While
            intReturnValue = index + 1
        End If

        Return intReturnValue

    End Function

    ''' <summary>
    ''' Returns paths by descending frequency, cut to the first intX: frequencies 5, 3, 3, 1 with
    ''' intX 2 keep the 5 and one of the 3s. The set is built only on the first call. Later calls
    ''' return it unchanged whatever intX they pass and whatever ClosePath has added since.
    ''' </summary>
    Public Function TopXMostLikelyExecutionPaths(intX As Integer) As SortedSet(Of ExecutionPath)
        If msdTopXMostLikelyExecutionPaths Is Nothing Then
            Dim allExecutionPaths As New SortedSet(Of ExecutionPath)(New ByFrequency)
            msdTopXMostLikelyExecutionPaths = New SortedSet(Of ExecutionPath)(New ByFrequency)

            For Each anExecutionPath As ExecutionPath In ExecutionPaths.Values
                allExecutionPaths.Add(anExecutionPath)
            Next
            ' When intX covers every path, the full set becomes the cache as it is: intX 50 with
            ' 10 paths caches all 10.
            If intX >= allExecutionPaths.Count Then
                msdTopXMostLikelyExecutionPaths = allExecutionPaths
            Else
                For index = 1 To intX
                    msdTopXMostLikelyExecutionPaths.Add(allExecutionPaths.ElementAtOrDefault(index - 1))
                Next
            End If
        End If
        Return msdTopXMostLikelyExecutionPaths
    End Function
End Class
