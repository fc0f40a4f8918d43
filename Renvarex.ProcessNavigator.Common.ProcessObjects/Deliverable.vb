' Models a deliverable shape in a process map and works out its relationships from the drawing.
' Supplier and customer activities are found through the connectors glued to the shape, and the
' connected status, children and parent are all built on those lookups. To find the parent, the
' code climbs to the activity of the containing node and matches this deliverable against that
' activity's inputs or outputs, first by stored parent name, then by stored unique ID, then by its
' own name. Most state lives in shape custom properties reached through Properties, so several
' getters both read and write the drawing. Connection point formula templates in the constants
' spread points evenly along the sides of the main shape.
Option Explicit On

Imports Microsoft.Office.Interop.Visio
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport

''' <summary>
''' An deliverable is a connection
''' </summary>
Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase
#Region "Enumerations"
    ''' <summary>
    ''' Which side of the deliverable is connected: suppliers only make it an output, customers
    ''' only an input, both make it trBoth.
    ''' </summary>
    Public Enum trConnectedStatus
        ''' <summary>
        ''' trBoth (3) is the sum of trInput (1) and trOutput (2), but MatchDeliverable tests these
        ''' values for equality, so a trBoth target is not treated as containing either single side.
        ''' </summary>
        trUnConnected = 0
        trInput = 1
        trOutput = 2
        trBoth = 3
    End Enum

    ''' <summary>
    ''' Stored in the shape as the text of True or False and read back as a number, with any nonzero
    ''' result mapped to trInternal.
    ''' </summary>
    Public Enum trInternalStatus
        trExternal = 0
        trInternal = 1
    End Enum

    ''' <summary>
    ''' The sub-shapes of the Deliverable master group.
    ''' </summary>
    Private Enum enumInternalShapes
        trMainShape
        trTextShape
        trFormatShape
        trOrphanShape
    End Enum

    Public Enum enumLinkStrength
        trNoLink = 0
        trHasALink = 1
        trParentHasLink = 2
        trNotLinkable = 3
    End Enum
#End Region

#Region "Constants"
    ''' <summary>
    ''' The sub-shape names, one for each member of enumInternalShapes.
    ''' </summary>
    Private Const c_mstrMainShapeName As String = "MainShape"
    Private Const c_mstrTextShapeName As String = "TextShape"
    Private Const c_mstrFormatShapeName As String = "FormatShape"
    Private Const c_mstrOrphanShapeName As String = "OrphanShape"

    Private Const c_mstrDeliverableVersion2_6_3 As String = "2.6.3"
    Private Const c_mstrDeliverableVersion2_6_4 As String = "2.6.4"
    Private Const c_mstrDeliverableVersion2_7_0 As String = "2.7.0"
    Private Const c_mstrDeliverableVersion2_8_1 As String = "2.8.1"
    Private Const c_mstrDeliverableVersion2_8_2 As String = "2.8.2"
    Private Const c_mstrDeliverableVersion2_9_1 As String = "2.9.1"
    Private Const c_mstrDeliverableVersion2_9_2 As String = "2.9.2"
    Private Const c_mstrDeliverableVersion2_9_3 As String = "2.9.3"
    Private Const c_mstrDeliverableVersion2_10_0 As String = "2.10.0"
    Private Const c_mstrDeliverableVersion2_10_1 As String = "2.10.1"
    Private Const c_mstrDeliverableVersion2_11_0 As String = "2.11.0"

    ''' <summary>
    ''' Placeholders in the connection point templates below, replaced by GetExpandedConXFormula
    ''' and GetExpandedConXScratchFormula.
    ''' </summary>
    Private Const c_strListSeperatorSearchString As String = "<LIST-SEP>"
    Private Const c_strScratchFirstRowIndexSearchString As String = "<SCRATCH-ROW-1-INDEX>"
    Private Const c_strScratchSecondRowIndexSearchString As String = "<SCRATCH-ROW-2-INDEX>"
    Private Const c_strMainShapeIDSearchString As String = "<MAIN-SHAPE-ID>"
    Private Const c_strConnectionsIndexRefSearchString As String = "<CONNECTION-POINT-INDEX>"
    Private Const c_strNumberOfPointsSearchString As String = "<NUMBER-OF-POINTS-ON-SIDE>"
    Private Const c_strPointNumberSearchString As String = "<POINT-NUMBER>"

    ''' <summary>
    ''' The first scratch row holds the main shape's width and height, the second its left and
    ''' bottom offsets in the group. The A cells mark the two rows; the first row's marker takes
    ''' no row index, so it is found whatever row it is in.
    ''' </summary>
    Private Const c_strConXScratchFirstAFormula As String = "=""RenvarexConXPointsFirst"""
    ''' <summary>
    ''' The X and Y cells of the first scratch row read the main shape's Width and Height, so the
    ''' point formulas follow the shape's size without being rewritten.
    ''' </summary>
    Private Const c_strConXScratchFirstXFormula As String = "=Sheet.<MAIN-SHAPE-ID>!Width"
    Private Const c_strConXScratchFirstYFormula As String = "=Sheet.<MAIN-SHAPE-ID>!Height"
    ''' <summary>
    ''' The second row's marker embeds the first row's index, which ties the pair together so the
    ''' second row is found relative to the first.
    ''' </summary>
    Private Const c_strConXScratchSecondAFormula As String = "=""RenvarexConXPointsSecond<SCRATCH-ROW-1-INDEX>"""
    ''' <summary>
    ''' PinX minus LocPinX gives the main shape's left edge in group coordinates, and PinY minus
    ''' LocPinY its bottom edge; the side formulas add fractions of Width and Height to these
    ''' offsets.
    ''' </summary>
    Private Const c_strConXScratchSecondXFormula As String = "=Sheet.<MAIN-SHAPE-ID>!PinX-Sheet.<MAIN-SHAPE-ID>!LocPinX"
    Private Const c_strConXScratchSecondYFormula As String = "=Sheet.<MAIN-SHAPE-ID>!PinY-Sheet.<MAIN-SHAPE-ID>!LocPinY"

    ''' <summary>
    ''' Points are spread evenly along a side. The bottom edge is a wave: the lower half of its
    ''' points follow one half of it, the upper half the other, and a middle point sits on the
    ''' edge itself.
    ''' </summary>
    Private Const c_strConXTopBottomXFormula As String = "=Scratch.X<SCRATCH-ROW-2-INDEX>+Scratch.X<SCRATCH-ROW-1-INDEX>*<POINT-NUMBER>/(<NUMBER-OF-POINTS-ON-SIDE>+1)"
    ''' <summary>
    ''' Worked example for any side: with three points on a side, point 2 lies at the offset plus
    ''' size times 2/4, which is halfway along; points 1 and 3 sit at one quarter and three
    ''' quarters, so no point lands on a corner.
    ''' </summary>
    Private Const c_strConXRightLeftYFormula As String = "=Scratch.Y<SCRATCH-ROW-2-INDEX>+Scratch.Y<SCRATCH-ROW-1-INDEX>*<POINT-NUMBER>/(<NUMBER-OF-POINTS-ON-SIDE>+1)"
    ''' <summary>
    ''' The wave displacement is one twentieth of the height times a sine of the point's fraction
    ''' along the side: with three points, point 1 gives SIN(PI()/2) = 1 and so sits a full
    ''' twentieth below the offset; the Upper formula mirrors this by using N+1 minus the point
    ''' number.
    ''' </summary>
    Private Const c_strConXTopYLowerFormula As String = "=Scratch.Y<SCRATCH-ROW-2-INDEX>-Scratch.Y<SCRATCH-ROW-1-INDEX>/20*SIN(2*PI()*<POINT-NUMBER>/(<NUMBER-OF-POINTS-ON-SIDE>+1))"
    ''' <summary>
    ''' The Mid formulas give fixed values, either 0 or the full Height or Width of the sheet
    ''' holding the connection rows, instead of using the scratch offsets.
    ''' </summary>
    Private Const c_strConXTopYMidFormula As String = "=Height*0"
    Private Const c_strConXTopYUpperFormula As String = "=Scratch.Y<SCRATCH-ROW-2-INDEX>+Scratch.Y<SCRATCH-ROW-1-INDEX>/20*SIN(2*PI()*(<NUMBER-OF-POINTS-ON-SIDE>+1-<POINT-NUMBER>)/(<NUMBER-OF-POINTS-ON-SIDE>+1))"
    ''' <summary>
    ''' The sine appears only in the Top Y formulas; on the bottom, right and left sides the Lower
    ''' and Upper templates are identical, so both halves follow the same straight edge.
    ''' </summary>
    Private Const c_strConXBottomYLowerFormula As String = "=Scratch.Y<SCRATCH-ROW-2-INDEX>+Scratch.Y<SCRATCH-ROW-1-INDEX>"
    Private Const c_strConXBottomYMidFormula As String = "=Height"
    Private Const c_strConXBottomYUpperFormula As String = "=Scratch.Y<SCRATCH-ROW-2-INDEX>+Scratch.Y<SCRATCH-ROW-1-INDEX>"
    Private Const c_strConXRightXLowerFormula As String = "=Scratch.X<SCRATCH-ROW-2-INDEX>"
    Private Const c_strConXRightXMidFormula As String = "=Width*0"
    Private Const c_strConXRightXUpperFormula As String = "=Scratch.X<SCRATCH-ROW-2-INDEX>"
    Private Const c_strConXLeftXLowerFormula As String = "=Scratch.X<SCRATCH-ROW-2-INDEX>+Scratch.X<SCRATCH-ROW-1-INDEX>"
    Private Const c_strConXLeftXMidFormula As String = "=Width"
    Private Const c_strConXLeftXUpperFormula As String = "=Scratch.X<SCRATCH-ROW-2-INDEX>+Scratch.X<SCRATCH-ROW-1-INDEX>"
#End Region

#Region "Private Member Variables"
    Private mstrFormat As String
    Private mblnFormatShapeExists As Boolean
    Private mintInternalStatus As trInternalStatus
    Private mintInputOffPageConnectorsCount As Short
    Private mintOutputOffPageConnectorsCount As Short
    Private mobjInputOffPageConnector As OffPageConnector
    Private mobjOutputOffPageConnector As OffPageConnector

    ''' <summary>
    ''' IDs of the connected deliverables and of the supplier and customer activities.
    ''' </summary>
    Private mencInputDeliverables As Encyclopaedia
    Private mencOutputDeliverables As Encyclopaedia
    Private colSuppliers As Collection
    Private colCustomers As Collection
    ''' <summary>
    ''' These flags are set once the GUID caches colSuppliers and colCustomers have been built;
    ''' nothing here resets them, so each cache is built only once per instance.
    ''' </summary>
    Private blnCalledSuppliers As Boolean
    Private blnCalledCustomers As Boolean

    Private mblnHasOldOffPageConnectors As Boolean
    Private mblnHasOldOffPageConnectorsOverriden As Boolean

    ''' <summary>
    ''' The hyperlinks of the off-page connector, cached by OffPageHyperlinks.
    ''' </summary>
    Private ah As Hyperlinks
#End Region

    '''<summary>Given this "MY details" and a details of a possible connection return a flag if there is possible connection</summary>
    Public Function MatchDeliverable(trMyStatus As trConnectedStatus, objTargetDeliverable As Deliverable) As Boolean
        ' A target whose status is 0 never matches. Input and Output each match a target that is
        ' Input or Output, but not one that is trBoth. trBoth matches any connected target, and
        ' trUnConnected matches nothing. Each call recomputes the target's ConnectedStatus, which
        ' reads its connects.
        Dim blnResult As Boolean
        Dim trTargetStatus As trConnectedStatus
        blnResult = False
        If objTargetDeliverable IsNot Nothing Then
            trTargetStatus = objTargetDeliverable.ConnectedStatus
            If trTargetStatus <> 0 Then
                Select Case trMyStatus
                    Case trConnectedStatus.trInput
                        If trTargetStatus = trConnectedStatus.trOutput Or trTargetStatus = trConnectedStatus.trInput Then
                            blnResult = True
                        End If
                    Case trConnectedStatus.trOutput
                        If trTargetStatus = trConnectedStatus.trInput Or trTargetStatus = trConnectedStatus.trOutput Then
                            blnResult = True
                        End If
                    Case trConnectedStatus.trBoth
                        blnResult = True
                End Select
            End If
        End If
        MatchDeliverable = blnResult
    End Function

    ''' <summary>
    ''' Is the deliverable connected and if so is it input or output
    ''' </summary>
    '''<returns>Whether true if the element can be connected in which direction</returns>
    Public ReadOnly Property ConnectedStatus As trConnectedStatus
        Get
            ' Recomputed on every read from Suppliers and Customers: one supplier and no customers
            ' gives trOutput, one of each gives trBoth, and neither gives trUnConnected.
            Dim trResult As trConnectedStatus
            Dim colConnections As Collection
            trResult = trConnectedStatus.trUnConnected
            ' The first read of Suppliers builds the supplier GUID cache from the drawing, so the
            ' first call here does the most work.
            colConnections = Suppliers
            If colConnections IsNot Nothing AndAlso colConnections.Count <> 0 Then
                trResult = trConnectedStatus.trOutput
            End If
            ' Suppliers and Customers return a new collection on each call, so clearing it here
            ' leaves the cached GUID lists untouched.
            ClearCollection(colConnections)
            colConnections = Nothing
            colConnections = Customers
            If colConnections IsNot Nothing AndAlso colConnections.Count <> 0 Then
                If trResult = trConnectedStatus.trOutput Then
                    trResult = trConnectedStatus.trBoth
                Else
                    trResult = trConnectedStatus.trInput
                End If
            End If
            ClearCollection(colConnections)
            colConnections = Nothing
            ConnectedStatus = trResult
        End Get
    End Property

    ''' <summary>
    ''' Is this object a matching name parent to its parent
    ''' </summary>
    '''<returns>Whether true if Deliverable is at the top of its name</returns>
    Public ReadOnly Property IsTopMostInstance As Boolean
        Get
            Dim strParentName As String
            Dim intLoop As Integer
            Dim intCount As Integer
            Dim blnFinished As Boolean
            Dim objElement As Deliverable
            Dim objParent As Deliverable
            ' The result starts as False, so an empty name and running out of iterations both
            ' answer False.
            IsTopMostInstance = False
            ' Names are compared trimmed and upper-cased, so " Report" and "REPORT" count as the
            ' same name.
            strParentName = UCase(Trim(Name))
            If strParentName <> "" Then
                ' The number of deliverables on the map bounds the climb, so a chain of Parent
                ' links that loops back on itself still ends.
                intCount = ParentMap.Deliverables.Count
                intLoop = 1
                blnFinished = False
                objElement = Me
                ' Walks up through Parent. Reaching an element with no parent means no ancestor
                ' shares this name (True), while meeting a same-named ancestor stops with False;
                ' for example, X under Y under X gives False for the lower X. Each Parent read
                ' runs the full parent resolution, including its writes.
                Do Until blnFinished
                    If intLoop <= intCount Then
                        objParent = objElement.Parent
                        If objParent Is Nothing Then
                            IsTopMostInstance = True    'This is not one of my parents
                            blnFinished = True
                        Else
                            Select Case UCase(Trim(objParent.Name))
                                Case strParentName
                                    IsTopMostInstance = False    'This is one of my parents
                                    blnFinished = True
                                Case Else
                                    objElement = objParent
                            End Select
                        End If
                    Else
                        blnFinished = True
                    End If
                    intLoop = intLoop + 1
                Loop
            End If
        End Get
    End Property

    Public ReadOnly Property LinksPage As LinksPage
        Get
            ' Looks for a links page whose name matches this deliverable's name, ignoring case, in
            ' the map this deliverable drills down to.
            Dim strFileName As String = Nothing
            Dim objResultPage As LinksPage = Nothing
            Dim objDocumentMap As Map
            Dim objLinksPage As LinksPage
            Dim blnDifferentPage As Boolean
            If ParentMap Is Nothing Then
                LinksPage = Nothing
            Else
                ' Only drill-down behaviour "2" follows the hyperlink; any other value, or an
                ' empty address, searches the deliverable's own map.
                If Properties("DrillDownBehaviour").Value = "2" Then
                    strFileName = HyperlinkAddress  'Set the filename to the hyperlink address
                    If strFileName <> "" Then
                        ' A relative hyperlink is made absolute from the parent map's path, so it
                        ' can be compared with the map's full file name.
                        If IsRelativePath(strFileName) Then
                            strFileName = GetFullPathFromRelative(strFileName, ParentMap.Path)
                        End If
                        If FilesMatch(strFileName, ParentMap.FullPathAndFileName) = False Then
                            blnDifferentPage = True
                        End If
                    End If
                End If
                If blnDifferentPage Then
                    With gProcessModel.Maps
                        ' A target map that is not already loaded gives Nothing; it is not opened
                        ' here.
                        If .IsLoaded(strFileName) Then
                            objDocumentMap = .Item(strFileName)
                        Else
                            objDocumentMap = Nothing
                        End If
                    End With
                Else
                    objDocumentMap = ParentMap
                End If

                ' With no map, or when no page name matches, the result stays Nothing.
                If objDocumentMap IsNot Nothing Then
                    For Each objLinksPage In objDocumentMap.LinksPages
                        If UCase(objLinksPage.Name) = UCase(Name) Then
                            objResultPage = objLinksPage
                            Exit For
                        End If
                    Next
                    objDocumentMap = Nothing
                End If
                LinksPage = objResultPage
            End If
        End Get
    End Property

    Public ReadOnly Property Suppliers As Collection
        Get
            Dim objCollection As New Collection
            Dim colConnects As Connects
            Dim intConnectNumber As Short
            Dim intSubConnectNumber As Short
            Dim strUniqueId As String
            Dim colArrowConnects As Collection
            Dim colResultCollection As Collection
            Dim intN As Short
            ' The GUID cache is built only on the first read and only for Visio-sourced maps;
            ' later reads reuse it, so connectors glued after that first read are not picked up.
            If blnCalledSuppliers = False And ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                colSuppliers = New Collection
                'Get the shape connects
                colConnects = Source.FromConnects
                'Go through each of the shapes
                For intConnectNumber = 1 To colConnects.Count
                    'Check whether shape connects to a connection point on the 'from' part of the arrow
                    If colConnects(intConnectNumber).FromPart = 12 Then
                        'Get the shape connects from the port shape of this arrow)
                        For intSubConnectNumber = 1 To colConnects(intConnectNumber).FromSheet.Connects.Count
                            'If it is an activity then add it to the collection
                            If GetShapeType(colConnects(intConnectNumber).FromSheet.Connects(intSubConnectNumber).ToSheet) = c_strActivityTagName Then
                                ' The Visio GUID serves as the key, so an activity reached through
                                ' two connectors is stored once: the duplicate-key
                                ' ArgumentException is swallowed and any other error is rethrown.
                                strUniqueId = colConnects(intConnectNumber).FromSheet.Connects(intSubConnectNumber).ToSheet.UniqueID(VisUniqueIDArgs.visGetGUID)
                                Try
                                    colSuppliers.Add(strUniqueId, strUniqueId)
                                Catch ex As ArgumentException
                                Catch ex As Exception
                                    Throw ex
                                End Try
                            End If
                        Next intSubConnectNumber
                    End If
                Next intConnectNumber
                blnCalledSuppliers = True
            End If
            colArrowConnects = New Collection
            ' Each read turns the cached GUIDs into Activity objects from the current page, placed
            ' in a new collection keyed by GUID.
            With MapPage.Activities
                For intN = 1 To colSuppliers.Count
                    strUniqueId = CStr(colSuppliers(intN))
                    Try
                        colArrowConnects.Add(.Item(strUniqueId), strUniqueId)
                    Catch ex As ArgumentException
                        ' A GUID with no matching activity on the page is noted here and removed
                        ' from the cache after the loop, because removing it inside the loop would
                        ' shift the positions that intN walks through.
                        objCollection.Add(strUniqueId)
                    Catch ex As Exception
                        Throw ex
                    End Try
                Next
            End With
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                If objCollection.Count > 0 Then
                    For intN = 1 To objCollection.Count
                        ' Remove with a string argument removes by key, and the key is the GUID
                        ' used when adding.
                        colSuppliers.Remove(objCollection(intN))
                    Next
                End If
            End If
            objCollection = Nothing
            Suppliers = colArrowConnects
        End Get
    End Property


    Public ReadOnly Property Customers As Collection
        Get
            Dim objCollection As New Collection
            Dim colConnects As Connects
            Dim intConnectNumber As Short
            Dim intSubConnectNumber As Short
            Dim strUniqueId As String
            Dim colArrowConnects As Collection
            Dim colResultCollection As Collection
            Dim intN As Short
            ' Works in the same two stages as Suppliers, with FromPart 9 and its own cache and
            ' flag, so an activity glued at both kinds of connector end appears in both lists.
            If blnCalledCustomers = False And ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                colCustomers = New Collection
                'Get the connects from the shape
                colConnects = Source.FromConnects
                'Go through each of the shapes
                For intConnectNumber = 1 To colConnects.Count
                    'Check whether shape connects to a connection point on the 'from' part of the arrow
                    If colConnects(intConnectNumber).FromPart = 9 Then
                        'Get the shape connects from the port shape of this arrow)
                        For intSubConnectNumber = 1 To colConnects(intConnectNumber).FromSheet.Connects.Count
                            'If it is an activity then add it to the collection
                            If GetShapeType(colConnects(intConnectNumber).FromSheet.Connects(intSubConnectNumber).ToSheet) = c_strActivityTagName Then
                                strUniqueId = colConnects(intConnectNumber).FromSheet.Connects(intSubConnectNumber).ToSheet.UniqueID(VisUniqueIDArgs.visGetGUID)
                                Try
                                    colCustomers.Add(strUniqueId, strUniqueId)
                                Catch ex As ArgumentException
                                Catch ex As Exception
                                    Throw ex
                                End Try
                            End If
                        Next
                    End If
                Next
                blnCalledCustomers = True
            End If
            colArrowConnects = New Collection
            With MapPage.Activities
                For intN = 1 To colCustomers.Count
                    strUniqueId = CStr(colCustomers(intN))
                    Try
                        colArrowConnects.Add(.Item(strUniqueId), strUniqueId)
                    Catch ex As ArgumentException
                        objCollection.Add(strUniqueId)
                    Catch ex As Exception
                        Throw ex
                    End Try
                Next
            End With
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                If objCollection.Count > 0 Then
                    For intN = 1 To objCollection.Count
                        colCustomers.Remove(objCollection(intN))
                    Next
                End If
            End If
            objCollection = Nothing
            Customers = colArrowConnects
        End Get
    End Property

    ''' <summary>
    ''' The stored parent name; the Parent setter writes it, and the Parent getter clears it on
    ''' Visio maps when no parent can be found.
    ''' </summary>
    Public ReadOnly Property ParentString() As String
        Get
            ParentString = Properties("Parent").Value
        End Get
    End Property


    Public ReadOnly Property OPCLinkString() As String
        Get
            Dim strText As String
            strText = ""
            ' With name-only linking the name is the key; otherwise the OFFPAGELINKREFERENCE
            ' property is used, falling back to the name when it is empty.
            Select Case gProcessModel.OPCLinkType
                Case ProcessNavigatorConstants.enumOPCLinkType.trNameOnly
                    strText = Name
                Case Else
                    strText = Properties("OFFPAGELINKREFERENCE").Value
                    If strText = "" Then
                        strText = Name
                    End If
            End Select
            OPCLinkString = strText
        End Get
    End Property

    Public Property Orphan() As Boolean
        Get
            ' An empty property reads as False. Any other text goes through CBool, which accepts
            ' the "True" and "False" the setter writes and throws InvalidCastException for
            ' non-boolean text.
            Dim strOrphan As String
            With Properties
                strOrphan = .Item("Orphan").Value
            End With
            If strOrphan = "" Then
                Orphan = False
            Else
                Orphan = CBool(strOrphan)
            End If
        End Get
        Set(ByVal Value As Boolean)
            With Properties
                .Item("Orphan").Value = CStr(Value)
            End With
        End Set
    End Property

    '''<returns>The collection of children of this object</returns>
    Public Overrides ReadOnly Property Children As Microsoft.VisualBasic.Collection
        Get
            ' A child is a deliverable on the drill-down page of a connected activity whose Parent
            ' is this deliverable, compared by UniqueID. Candidates are the page outputs of
            ' suppliers and the page inputs of customers.
            Dim objCollection As New Collection
            Dim colSupplierCollection As Collection
            Dim colCustomerCollection As Collection
            Dim colConnectedDeliverables As Collection
            Dim blnActivityParentMatches As Boolean
            Dim objActivity As Activity
            Dim objElement As Object
            Dim objDeliverable As Deliverable
            Dim objConnectedDeliverable As Deliverable
            colSupplierCollection = Suppliers
            For Each objActivity In colSupplierCollection
                ' An activity with no Node has no drill-down page and contributes nothing.
                If objActivity.Node IsNot Nothing Then
                    colConnectedDeliverables = objActivity.Node.PageOutputs
                    For Each objDeliverable In colConnectedDeliverables
                        ' Reading Parent on each candidate runs its full resolution, which can
                        ' rewrite that candidate's stored parent properties.
                        If objDeliverable.Parent IsNot Nothing Then
                            If objDeliverable.Parent.UniqueID = UniqueID Then
                                objCollection.Add(objDeliverable)
                            End If
                        End If
                    Next
                    colConnectedDeliverables = Nothing
                End If
            Next
            colSupplierCollection = Nothing
            colCustomerCollection = Customers
            For Each objActivity In colCustomerCollection
                If objActivity.Node IsNot Nothing Then
                    colConnectedDeliverables = objActivity.Node.PageInputs
                    For Each objDeliverable In colConnectedDeliverables
                        If objDeliverable.Parent IsNot Nothing Then
                            If objDeliverable.Parent.UniqueID = UniqueID Then
                                objCollection.Add(objDeliverable)
                            End If
                        End If
                    Next
                    colConnectedDeliverables = Nothing
                End If
            Next
            colCustomerCollection = Nothing
            Children = objCollection
            objCollection = Nothing
        End Get
    End Property

    '''<returns> The collection of 'bottom' (i.e. objects with no children) children of this object</returns>
    Public ReadOnly Property ChildrenBottom() As Collection
        Get
            Dim objCollection As New Collection
            Dim objElement As Object
            ' Recurses down through Children to the leaves, and a deliverable without children
            ' returns itself; for example, A with children B (none) and C (children D and E) gives
            ' B, D, E. Children is rebuilt on every access, so the count test and the loop each do
            ' a full search.
            If Children.Count = 0 Then
                objCollection.Add(Me)
            Else
                For Each objElement In Children
                    For Each objDeliverable As Deliverable In CType(objElement, Deliverable).ChildrenBottom
                        objCollection.Add(objDeliverable)
                    Next objDeliverable
                Next objElement
            End If
            ChildrenBottom = objCollection
            objCollection = Nothing
        End Get
    End Property


    Public ReadOnly Property ParentTop() As Deliverable
        Get
            Dim objParentDeliverable As Deliverable
            ' Returns Nothing, not Me, when this deliverable has no parent; otherwise it returns
            ' the last ancestor in the Parent chain.
            objParentDeliverable = Parent
            If objParentDeliverable IsNot Nothing Then
                Do While objParentDeliverable.Parent IsNot Nothing
                    objParentDeliverable = objParentDeliverable.Parent
                Loop

            End If
            ParentTop = objParentDeliverable
        End Get
    End Property


    Public Property Parent() As Deliverable
        Get
            Dim blnOKToClear As Boolean
            Dim blnLastMatchFailure As Boolean
            Dim objCollection As Collection = Nothing
            Dim objDeliverable As Deliverable = Nothing
            Dim objMatchDeliverable As Deliverable = Nothing
            Dim colMatchingDeliverables As Collection
            Dim objParentActivity As Activity = Nothing
            Dim objNode As Node = Nothing
            Dim strParentRef As String
            Dim objProperties As Properties = Nothing
            ' The parent is sought among the inputs or outputs of the activity that owns the node
            ' containing this deliverable, with DeliverableType choosing which list; no containing
            ' node, activity or properties gives Nothing.
            objNode = ContainingNode
            If objNode IsNot Nothing Then
                objParentActivity = objNode.Activity
                If objParentActivity IsNot Nothing Then
                    objProperties = Properties
                    If objProperties IsNot Nothing Then
                        With objParentActivity
                            ' A DeliverableType other than "Input" or "Output" leaves the
                            ' collection Nothing and goes straight to the same-name fallback.
                            Select Case objProperties.Item("DeliverableType").Value
                                Case "Input"
                                    objCollection = .Inputs
                                Case "Output"
                                    objCollection = .Outputs
                            End Select
                        End With
                        If objCollection IsNot Nothing Then
                            colMatchingDeliverables = New Collection
                            For Each objDeliverable In objCollection
                                ' The stored parent name is compared exactly here, case included,
                                ' unlike the case-insensitive fallback; matches are keyed by
                                ' UniqueID.
                                If objDeliverable.Name = ParentString Then
                                    colMatchingDeliverables.Add(objDeliverable, objDeliverable.UniqueID)
                                End If
                                objDeliverable = Nothing
                            Next
                            ' A single name match is taken at once. With several matches, the
                            ' stored ParentRef picks among them; with none, ParentRef is looked up
                            ' by key in the activity's whole Inputs or Outputs collection.
                            Select Case colMatchingDeliverables.Count
                                Case 1
                                    objMatchDeliverable = CType(colMatchingDeliverables(1), Deliverable)
                                    blnOKToClear = True
                                Case Is > 1
                                    objCollection = colMatchingDeliverables
                                    blnOKToClear = False
                                Case Else
                                    blnOKToClear = False
                            End Select
                            If blnOKToClear = False Then
                                strParentRef = objProperties.Item("ParentRef").Value
                                If strParentRef <> "" Then
                                    Try
                                        objDeliverable = CType(objCollection.Item(strParentRef), Deliverable)
                                    Catch ex As ArgumentException
                                        blnLastMatchFailure = True
                                        If colMatchingDeliverables.Count > 1 Then
                                            objMatchDeliverable = CType(colMatchingDeliverables(1), Deliverable)
                                            blnOKToClear = True
                                        Else
                                            blnLastMatchFailure = True
                                            blnOKToClear = False
                                        End If
                                    Catch ex As Exception
                                        Throw ex
                                    End Try
                                    If blnLastMatchFailure = False Then
                                        If objDeliverable IsNot Nothing Then
                                            objMatchDeliverable = objDeliverable
                                            blnOKToClear = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' As a last resort, looks for an input or output of the activity that has
                        ' this deliverable's own name; that search also stores the match as parent
                        ' and updates DeliverableType.
                        If blnOKToClear = False Then
                            objMatchDeliverable = MatchDeliverableWithSameNameParent(objParentActivity, objProperties)
                            If objMatchDeliverable IsNot Nothing Then
                                blnOKToClear = True
                            End If
                        End If
                    End If
                End If
            End If
            If blnOKToClear Then
                ' A match found by name or ParentRef is returned without rewriting the stored
                ' properties; only the fallback stores its match.
                Parent = objMatchDeliverable
                objMatchDeliverable = Nothing
            Else
                ' Reading Parent has side effects: when no parent is found on a Visio map, the
                ' stored Parent and ParentRef are cleared, so a later read cannot recover them.
                Parent = Nothing
                If objParentActivity IsNot Nothing Then
                    If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
                        objProperties.Item("Parent").Value = ""
                        objProperties.Item("ParentRef").Value = ""
                    End If
                End If
            End If
        End Get
        Set(ByVal value As Deliverable)
            ' Setting Nothing is ignored and leaves the stored parent as it was. A real parent
            ' stores its name and UniqueID, the pair the getter looks up, and clears the Orphan
            ' flag.
            If value IsNot Nothing Then
                With Properties
                    .Item("Parent").Value = value.Name
                    .Item("ParentRef").Value = value.UniqueID
                End With
                If Orphan = True Then
                    Orphan = False
                End If
            End If
        End Set

    End Property

    Private Function MatchDeliverableWithSameNameParent(objParentActivity As Activity, objProperties As Properties) As Deliverable
        Dim objMatchDeliverable As Deliverable
        Dim trStatus As trConnectedStatus
        Dim colDeliverables As Collection
        objMatchDeliverable = Nothing
        ' ConnectedStatus decides what is searched: Input or unconnected tries Inputs, and Output
        ' or unconnected then tries Outputs. trBoth searches neither and returns Nothing.
        trStatus = ConnectedStatus
        Select Case trStatus
            Case trConnectedStatus.trInput, trConnectedStatus.trUnConnected
                colDeliverables = objParentActivity.Inputs
                objMatchDeliverable = FindNamedDeliverable(colDeliverables, Name)
                If objMatchDeliverable IsNot Nothing Then
                    ' On a match, the stored parent and DeliverableType are rewritten so the main
                    ' lookup in Parent finds it directly next time.
                    Parent = objMatchDeliverable
                    objProperties.Item("DeliverableType").Value = "Input"
                End If
        End Select
        If objMatchDeliverable Is Nothing Then
            Select Case trStatus
                Case trConnectedStatus.trOutput, trConnectedStatus.trUnConnected
                    colDeliverables = objParentActivity.Outputs
                    objMatchDeliverable = FindNamedDeliverable(colDeliverables, Name)
                    If objMatchDeliverable IsNot Nothing Then
                        Parent = objMatchDeliverable
                        objProperties.Item("DeliverableType").Value = "Output"
                    End If
            End Select
        End If
        MatchDeliverableWithSameNameParent = objMatchDeliverable
    End Function

    Private Function FindNamedDeliverable(colDeliverableCollection As Collection, strName As String) As Deliverable
        Dim strDeliverableName As String
        Dim intCount As Integer
        Dim objNamedDeliverable As Deliverable
        ' Returns the first deliverable whose name equals this deliverable's Name, ignoring case,
        ' and stops at the first hit; an empty collection gives Nothing.
        intCount = 1
        strDeliverableName = Name.ToUpper
        objNamedDeliverable = Nothing
        Do Until intCount > colDeliverableCollection.Count OrElse objNamedDeliverable IsNot Nothing
            ' Each item is cast to Deliverable, so a collection holding anything else throws
            ' InvalidCastException.
            With CType(colDeliverableCollection(intCount), Deliverable)
                If .Name.ToUpper = strDeliverableName Then
                    objNamedDeliverable = CType(colDeliverableCollection(intCount), Deliverable)
                End If
            End With
            intCount = intCount + 1
        Loop
        FindNamedDeliverable = objNamedDeliverable
    End Function

    ''' <summary>
    ''' Whether or not the diagram is an internal one for editing porposes
    ''' </summary>
    ''' <returns>Whether it is internal flowchart</returns>
    Public Property InternalStatus As trInternalStatus
        Get
            ' Solution XML maps keep the value in a field; Visio maps read a custom property cell,
            ' where any nonzero result means internal.
            If ParentMap.SourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
                InternalStatus = mintInternalStatus
            Else
                ' With no Source shape nothing is assigned, so the default, trExternal (0), is
                ' returned.
                If Source IsNot Nothing Then
                    With GetOrMakeCustomProperty(Source, ProcessNavigatorConstants.c_strInternalPropertyCell, True, False)
                        If .ResultInt(VisUnitCodes.visNoCast, 0) Then
                            InternalStatus = trInternalStatus.trInternal
                        Else
                            InternalStatus = trInternalStatus.trExternal
                        End If
                    End With
                End If
            End If
        End Get
        Set(ByVal value As trInternalStatus)
            Dim strValue As String
            Dim celInternal As Cell
            strValue = ""
            ' Only the two enum values produce text; any other number leaves strValue empty and
            ' nothing is written. The setter writes only the shape cell, never mintInternalStatus.
            Select Case value
                Case trInternalStatus.trInternal
                    strValue = CStr(True)
                Case trInternalStatus.trExternal
                    strValue = CStr(False)
            End Select
            If Source IsNot Nothing Then
                If strValue <> "" Then
                    celInternal = GetOrMakeCustomProperty(Source, ProcessNavigatorConstants.c_strInternalPropertyCell, True, False)
                    SetFormula(celInternal, strValue, False)
                End If
            End If
        End Set
    End Property

    '''<returns>The cross reference in the XML for this object, Overrides the default routine in Item</returns>
    Friend Overrides ReadOnly Property SolutionXMLReferenceID As String
        Get
            Dim strReferenceID As String = Nothing
            ' Nothing concatenated with text acts as an empty string, so the result is a new line
            ' followed by a single DeliverableID element holding the encoded UniqueID.
            strReferenceID = strReferenceID & vbNewLine & "<DeliverableID>" & HTMLEncodeString(UniqueID) & "</DeliverableID>"
            SolutionXMLReferenceID = strReferenceID
        End Get
    End Property

End Class
