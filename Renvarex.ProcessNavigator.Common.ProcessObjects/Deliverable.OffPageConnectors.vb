Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Office.Interop.Visio
Imports Visio = Microsoft.Office.Interop.Visio

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase

    ''' <summary>
    ''' Needs both a UniqueID match and the same object instance, so another object sharing the
    ''' UniqueID is not counted. A new collection is returned on each call and is empty when there
    ''' are no pairs.
    ''' </summary>
    Public ReadOnly Property OPCPairedOutputs() As Collection
        Get
            Dim mdpPair As MatchedDeliverablePair
            Dim colOutput As New Collection

            For Each mdpPair In gProcessModel.Maps.MatchedDeliverablePairs
                If mdpPair.OutputDeliverable.UniqueID = UniqueID Then
                    If mdpPair.OutputDeliverable Is Me Then
                        colOutput.Add(mdpPair.InputDeliverable)
                    End If
                End If
            Next

            OPCPairedOutputs = colOutput
        End Get
    End Property

    ''' <summary>
    ''' Matches on UniqueID only. A new collection is returned on each call and is empty when there
    ''' are no pairs.
    ''' </summary>
    Public ReadOnly Property OPCPairedInputs() As Collection
        Get
            Dim mdpPair As MatchedDeliverablePair
            Dim colInput As New Collection

            For Each mdpPair In gProcessModel.Maps.MatchedDeliverablePairs
                If mdpPair.InputDeliverable.UniqueID = UniqueID Then
                    colInput.Add(mdpPair.OutputDeliverable)
                End If
            Next

            OPCPairedInputs = colInput
        End Get
    End Property

#Region "OFF PAGE CONNECTOR Methods"

    Private Function GetOffPageConnector(strCellRef As String) As OffPageConnector
        'Return the OffPageConnector object for the given Cell
        Dim objOPC As OffPageConnector = Nothing
        ' Alpha 2.4.4
        Dim intOPCType As trConnectedStatus
        Dim strOPCRef As String
        Dim objProperties As Properties
        objProperties = Properties
        If objProperties.Contains(strCellRef) Then
            strOPCRef = objProperties(strCellRef).Value
            If strOPCRef = "" Then
                Return Nothing
            End If
            ' An empty cell or a cell with no formula result means no connector, and no search is
            ' made.
            If strOPCRef = VisioSupport.NoFormulaResult Then
                Return Nothing
            End If
            ' The cell name alone decides which connector type to look for.
            If strCellRef = "OPCI" Then
                intOPCType = trConnectedStatus.trInput
            ElseIf strCellRef = "OPCO" Then
                intOPCType = trConnectedStatus.trOutput
            End If
            objOPC = FindOffPageConnector(strOPCRef, intOPCType)
            ' The stored reference no longer resolves, so the property is deleted and later calls
            ' do not search again.
            If objOPC Is Nothing Then
                'Cell has disappeared
                objProperties.DeleteProperty(strCellRef)
            End If
        End If
        GetOffPageConnector = objOPC
    End Function

    Private Function FindOffPageConnector(strOPCUniqueID As String, intOPCType As trConnectedStatus) As OffPageConnector
        'Find the OffPageConnector for type (in or out) referencing a specific Deliverable
        Dim objOPC As OffPageConnector = Nothing
        Dim shsCollection As Visio.Shapes
        Dim shpCurrent As Visio.Shape = Nothing
        Dim blnContainsChildren As Boolean
        Dim intCurrShapeCount As Integer
        Dim strShapeType As String
        Dim strOPC As String = Nothing

        ' Identify the shape on the same page as the deliverable,
        '  with the same unique ID
        Try
            shpCurrent = MapPage.Source.Shapes.Item(strOPCUniqueID)
            objOPC = New OffPageConnector(shpCurrent, ParentMap, MapPage, Me)
            blnContainsChildren = True
        Catch exCom As System.Runtime.InteropServices.COMException
            Select Case exCom.ErrorCode
                Case -2032465756, -2032465660 'The item is not in the collection / Index into Shapes collection is invalid -- item not found
                    ' OK, there is no shape with this ID
                    blnContainsChildren = False
                Case Else
                    Throw
            End Select
        End Try
        If blnContainsChildren Then
            ' A shape whose name matches the stored ID counts only if its PinX formula references
            ' this deliverable; otherwise the whole page is scanned.
            If OffPageConnectorReferencesDeliverable(shpCurrent) Then
                Return objOPC
            Else
                blnContainsChildren = False
            End If
        End If

        ' The offpageconnector with the same UniqueID as the deliverable
        '  is NOT THE ONE. 

        ' So select each OPC in turn.

        shsCollection = CType(Source, Visio.Shape).ContainingPage.Shapes
        intCurrShapeCount = 1
        ' Scans every shape on the deliverable's page and stops at the first OffPageConnector2 of
        ' the requested type that references this deliverable.
        While Not blnContainsChildren AndAlso intCurrShapeCount <= shsCollection.Count

            shpCurrent = shsCollection.Item(intCurrShapeCount)
            strShapeType = VisioSupport.GetShapeType(shpCurrent)
            If strShapeType = "OffPageConnector2" Then
                objOPC = New OffPageConnector(shpCurrent, ParentMap, MapPage, Me)
                If objOPC.Type = intOPCType Then
                    blnContainsChildren = OffPageConnectorReferencesDeliverable(shpCurrent)
                    If Not blnContainsChildren Then
                        objOPC = Nothing
                    End If
                Else
                    objOPC = Nothing
                End If
            End If
            intCurrShapeCount = intCurrShapeCount + 1
        End While

        If blnContainsChildren Then
            If intOPCType = trConnectedStatus.trInput Then
                strOPC = "OPCI"
            ElseIf intOPCType = trConnectedStatus.trOutput Then
                strOPC = "OPCO"
            End If
            ' The matched connector's UniqueID is written to OPCI or OPCO, which
            ' GetOffPageConnector reads and passes back here on later calls.
            Properties(strOPC).Value = objOPC.UniqueID
        End If

        FindOffPageConnector = objOPC
    End Function

    Private Function OffPageConnectorReferencesDeliverable(shpOPCObj As Visio.Shape) As Boolean
        ' Return whether the OPC is connected by reference to this Deliverable
        OffPageConnectorReferencesDeliverable = CellReferencesDeliverable(shpOPCObj.CellsSRC(VisSectionIndices.visSectionObject, VisRowIndices.visRowXFormOut, VisCellIndices.visXFormPinX))
    End Function

    Private Function CellReferencesDeliverable(cellObj As Visio.Cell) As Boolean
        'Return whether the Cell has a formula that references this Deliverable
        Dim strCellValue As String
        Dim strSourceReference As String

        strCellValue = cellObj.Formula
        strSourceReference = Source.Name
        ' A Visio cell reference has the form ShapeName!Cell, so "Sheet.12!PinX" matches the shape
        ' with ID 12. The trailing "!" stops "Sheet.1" from matching "Sheet.12". When neither form
        ' is found, the result stays False.
        If InStr(strCellValue, strSourceReference & "!") > 0 Then
            CellReferencesDeliverable = True
        Else
            strSourceReference = "Sheet." & Source.ID
            If InStr(strCellValue, strSourceReference & "!") > 0 Then
                CellReferencesDeliverable = True
            End If
        End If
    End Function

    Public Sub ClearOffPageConnectors()
        ' We only need to do this once when we load
        '  the Deliverable, so we find out which IDs
        '  exist, and delete their off page connectors.
        '  This won't clear old OPCs, but that's not
        '  a problem (enough ?)
        Dim sngCounter As Short

        If mintInputOffPageConnectorsCount > 0 Or mintOutputOffPageConnectorsCount > 0 Then
            ' Numbered slots 1 to 8 are cleared on both sides, and the counts reset only when
            ' either count is positive.
            For sngCounter = 1 To 8
                DeleteOffPageConnector("OPCI" & CStr(sngCounter))
                DeleteOffPageConnector("OPCO" & CStr(sngCounter))
            Next
            mintInputOffPageConnectorsCount = 0
            mintOutputOffPageConnectorsCount = 0
        End If
        ' The single input and output connectors are then dropped, and their shapes deleted.
        RemoveInputOffPageConnector(True)
        RemoveOutputOffPageConnector(True)
    End Sub

    'UPGRADE_NOTE: Alpha 2.4.4 - Fix Multiple OPC Error
    Friend Sub SetSingleOPCtoNull()
        If mobjInputOffPageConnector IsNot Nothing Then
            mobjInputOffPageConnector = Nothing
            Properties("OPCI").Value = ""
        End If
        If mobjOutputOffPageConnector IsNot Nothing Then
            mobjOutputOffPageConnector = Nothing
            Properties("OPCO").Value = ""
        End If

        If mintInputOffPageConnectorsCount > 0 Or mintOutputOffPageConnectorsCount > 0 Then
            Dim sngCounter As Short
            For sngCounter = 1 To 8
                DeleteOffPageConnector("OPCI" & CStr(sngCounter))
                DeleteOffPageConnector("OPCO" & CStr(sngCounter))
            Next
            mintInputOffPageConnectorsCount = 0
            mintOutputOffPageConnectorsCount = 0
        End If
    End Sub

    Private Sub setmultipleopctonull(strOPCCellName As String)
        Dim opcCell As Visio.Cell

        If Source.CellExists("Prop." & strOPCCellName, VisExistsFlags.visExistsAnywhere) <> 0 Then
            opcCell = VisioSupport.GetOrMakeCustomProperty(Source, strOPCCellName, True, False)
            ' The formula ="" leaves the property holding an empty string. Nothing happens when
            ' the property does not exist.
            VisioSupport.SetFormula(opcCell, "=""""", False)
        End If
    End Sub

    Friend Sub RemoveInputOffPageConnector(blnDelete As Boolean)
        ' Input Deliverable is no longer linked to this 
        '  deliverable. Remove the reference to its associated
        '  Off Page Connector and delete the connector shape.
        Dim shpObj As Visio.Shape

        If mobjInputOffPageConnector IsNot Nothing Then
            ' With blnDelete False, only the reference and the OPCI value are cleared and the
            ' shape stays on the page.
            If blnDelete Then
                shpObj = mobjInputOffPageConnector.Source
                If Not VisioToDeleteShape(shpObj) Then VisioSupport.DeleteShape(shpObj)
            End If
            mobjInputOffPageConnector = Nothing
            Properties("OPCI").Value = ""
        End If
    End Sub

    Friend Sub RemoveOutputOffPageConnector(blnDelete As Boolean)
        ' Output Deliverable is no longer linked to this 
        '  deliverable. Remove the reference to its associated
        '  Off Page Connector and delete the connector shape.
        Dim shpObj As Visio.Shape

        If mobjOutputOffPageConnector IsNot Nothing Then
            ' With blnDelete False, only the reference and the OPCO value are cleared and the
            ' shape stays on the page.
            If blnDelete Then
                shpObj = mobjOutputOffPageConnector.Source
                If Not VisioToDeleteShape(shpObj) Then VisioSupport.DeleteShape(shpObj)
            End If
            mobjOutputOffPageConnector = Nothing
            Properties("OPCO").Value = ""
        End If
    End Sub

    Private Sub DeleteOffPageConnector(strOPCCellName As String)
        Dim strOPCUniqueID As String
        Dim objOPC As Visio.Shape = Nothing
        Dim opcCell As Visio.Cell
        Dim intOriginalOPCCount As Integer
        Dim blnOPCError As Boolean
        Dim blnShapeIsNotOnPage As Boolean

        If Source.CellExists("Prop." & strOPCCellName, VisExistsFlags.visExistsAnywhere) <> 0 Then
            opcCell = VisioSupport.GetOrMakeCustomProperty(Source, strOPCCellName, True, False)
            strOPCUniqueID = opcCell.ResultStr("")
            ' Only values of at least 38 characters are looked up, so empty or short cells are
            ' left as they are.
            If Len(strOPCUniqueID) >= 38 Then
                Dim shsCollection As Visio.Shapes = CType(Source, Visio.Shape).ContainingPage.Shapes
                intOriginalOPCCount = shsCollection.Count

                Try
                    objOPC = shsCollection.Item(strOPCUniqueID)
                Catch exCom As System.Runtime.InteropServices.COMException
                    blnOPCError = True
                    Select Case exCom.ErrorCode
                        Case -2032465756, -2032465660 'The item is not in the collection / Index into Shapes collection is invalid -- item not found
                            ' OK, there is no off page connector with this ID
                            ' Just clear the cell
                            blnShapeIsNotOnPage = True
                        ' Any other COM failure is rethrown before the delete, so neither the
                        ' connector shape nor the cell is touched.
                        Case Else
                            ' If anything else goes wrong, we shouldn't be deleting the O.P.C. shape.
                            Throw exCom
                    End Select
                Catch ex As Exception
                    blnOPCError = True
                    Throw ex
                End Try

                If Not blnOPCError Then
                    ' The connector is skipped when the current selection holds this deliverable's
                    ' shape before it, so the shape is not deleted twice.
                    If Not VisioToDeleteShape(objOPC) Then VisioSupport.DeleteShape(objOPC)
                End If
                objOPC = Nothing
                ' The cell is cleared only when the ID no longer names a shape on the page, or
                ' when the page has exactly one shape fewer than before the delete. If the shape
                ' was left for Visio to delete with the selection, the count is unchanged and the
                ' cell keeps its ID.
                If blnShapeIsNotOnPage OrElse shsCollection.Count = intOriginalOPCCount - 1 Then
                    VisioSupport.SetFormula(opcCell, "=""""", False)
                End If

                shsCollection = Nothing

            End If
        End If
    End Sub

#End Region

#Region "Supplier / Customer Collection Methods"

    Public Sub AddSupplier(ByRef strGUID As String)
        Try
            ' The GUID is also the key, so adding it twice is a no-op, because the duplicate-key
            ' ArgumentException is swallowed.
            colSuppliers.Add(strGUID, strGUID)
        Catch exArg As System.ArgumentException
            ' Key is probably already in collection
            Exit Sub
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Public Sub AddCustomer(ByRef strGUID As String)
        Try
            colCustomers.Add(strGUID, strGUID)
        Catch exArg As System.ArgumentException
            ' Key is probably already in collection
            Exit Sub
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Public Sub RemoveSupplier(ByRef strGUID As String)
        Try
            ' Removing a GUID that is not present is a no-op, because the ArgumentException is
            ' swallowed.
            colSuppliers.Remove(strGUID)
        Catch exArg As System.ArgumentException
            ' Key is probably not in collection
            Exit Sub
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Public Sub RemoveCustomer(ByRef strGUID As String)
        Try
            colCustomers.Remove(strGUID)
        Catch exArg As System.ArgumentException
            ' Key is probably not in collection
            Exit Sub
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only the flags are reset; the supplier and customer collections keep their contents.
    ''' </summary>
    Public Sub ResetSuppliersCustomers()
        blnCalledSuppliers = False
        blnCalledCustomers = False
    End Sub

#End Region

    Private Function IdentifyInternalShape(ByRef shpObj As Visio.Shape) As enumInternalShapes

        ' Attempt to identify which sub-shape has been passed to us
        With shpObj
            ' Values are rounded to four decimal places of millimetres so that the zero test is
            ' not upset by floating-point noise. PinY minus LocPinY plus the height below zero
            ' marks the format shape. A difference of exactly zero is then split by the text lock
            ' and Geometry1.NoShow cells. Any other position falls through and returns the enum's
            ' default value.
            If Math.Round(.Cells("PinY").Result(VisUnitCodes.visMillimeters), 4) - Math.Round(.Cells("LocPinY").Result(VisUnitCodes.visMillimeters), 4) + Math.Round(.Cells(c_strHeightTagName).Result(VisUnitCodes.visMillimeters), 4) < 0 Then
                Return enumInternalShapes.trFormatShape
            ElseIf Math.Round(.Cells("PinY").Result(VisUnitCodes.visMillimeters), 4) - Math.Round(.Cells("LocPinY").Result(VisUnitCodes.visMillimeters), 4) = 0 Then
                If .Cells("LockTextEdit").Result(VisUnitCodes.visNumber) = 0 Then
                    Return enumInternalShapes.trTextShape
                Else
                    If .Cells("Geometry1.NoShow").ResultInt(VisUnitCodes.visNoCast, 0) = 0 Then
                        Return enumInternalShapes.trMainShape
                    Else
                        Return enumInternalShapes.trOrphanShape
                    End If
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' No connector is changed here directly. Deletions and additions are queued as load-time
    ''' actions on the parent map.
    ''' </summary>
    Public Sub UpdateOPCs()
        'This is down to Off Page Connectors for Create Suppliers - Alpha 2.4.4 / 2.5.6
        If HasOldOffPageConnectors Then
            ParentMap.AddClearDeliverableOffPageConnectorsLoadTimeAction(UniqueID)
        End If
        ' Only a purely input or purely output deliverable keeps off-page links. Both and
        ' unconnected clear both sides.
        Select Case ConnectedStatus
            Case trConnectedStatus.trInput
                ' Delete any output off page connections
                ClearOffPageConnections(trConnectedStatus.trOutput)
                ' Add any "input" off page connections
                ModifyOffPageConnections(trConnectedStatus.trInput)
            Case trConnectedStatus.trOutput
                ' Delete any input off page connections
                ClearOffPageConnections(trConnectedStatus.trInput)
                ' Add any "output" off page connections
                ModifyOffPageConnections(trConnectedStatus.trOutput)
            Case trConnectedStatus.trBoth, trConnectedStatus.trUnConnected
                ' Delete any off page connections
                ClearOffPageConnections(trConnectedStatus.trInput)
                ClearOffPageConnections(trConnectedStatus.trOutput)
        End Select
    End Sub

    Private Sub ClearOffPageConnections(intType As trConnectedStatus)
        Dim objOffPageConnector As OffPageConnector = Nothing
        Dim objHyperlink As Hyperlink

        Select Case intType
            Case trConnectedStatus.trInput
                objOffPageConnector = InputOffPageConnector
            Case trConnectedStatus.trOutput
                objOffPageConnector = OutputOffPageConnector
        End Select

        If objOffPageConnector IsNot Nothing Then
            ' Remove them 
            For Each objHyperlink In objOffPageConnector.Hyperlinks
                ' Every hyperlink on the connector is queued for deletion under this deliverable's
                ' UniqueID.
                ParentMap.AddDeleteOffPageConnectionLoadTimeAction(intType, objHyperlink.Address, objHyperlink.SubAddress, UniqueID)
            Next
        End If

    End Sub

    Private Sub ModifyOffPageConnections(intType As trConnectedStatus)
        ' Updates the hyperlinks in the given ConnectionPoint's Off Page Connector.
        Dim colCurrentOffPageMapPages As Encyclopaedia

        ' Get the complete list of map pages that should have Off Page
        '  references at the moment
        colCurrentOffPageMapPages = GetCurrentOffPageMapPages(intType)
        ' Delete any Hyperlinks in the OffPageConnector that refer to a Map Page that
        '  is NOT in the current list
        RemoveRedundantHyperlinks(intType, colCurrentOffPageMapPages)
        ' Add a hyperlink into MapPage for every Map Page in the current list
        '  that does not already have a Hyperlink (if such a connector cannot yet
        '  be found (on a lower page), create one!)
        AddNewHyperlinks(intType, colCurrentOffPageMapPages)
    End Sub

    Private Function GetCurrentOffPageMapPages(intType As trConnectedStatus) As Encyclopaedia
        Dim clnCurrentOffPageMapPages As Encyclopaedia = Nothing

        Select Case intType
            Case trConnectedStatus.trInput
                clnCurrentOffPageMapPages = gProcessModel.Maps.MatchedMapPagesByDelTypeCache.MatchesByInput
            Case trConnectedStatus.trOutput
                clnCurrentOffPageMapPages = gProcessModel.Maps.MatchedMapPagesByDelTypeCache.MatchesByOutput
        End Select

        ' A deliverable with no entry in the cache gets an empty collection, so callers can
        ' iterate without a null check.
        If clnCurrentOffPageMapPages.Contains(DirectCast(Me, ElementBase).GlobalUniqueID) Then
            'Return the specific collection for this deliverable
            Return CType(clnCurrentOffPageMapPages.Item(DirectCast(Me, ElementBase).GlobalUniqueID), Encyclopaedia)
        Else
            Return New Encyclopaedia
        End If
    End Function

    ''' <summary>
    ''' A deliverable connected both ways always has a link. A deliverable that qualifies but has no
    ''' matched pages inherits trParentHasLink from its parent, recursively up the chain. One that
    ''' does not qualify is trNotLinkable, and the default is trNoLink.
    ''' </summary>
    Public ReadOnly Property LinkStrength() As enumLinkStrength
        Get
            LinkStrength = enumLinkStrength.trNoLink
            If ConnectedStatus = trConnectedStatus.trBoth Then
                LinkStrength = enumLinkStrength.trHasALink
            ElseIf DeliverableQualifiesForOPCProcessing(Me) Then
                If GetCurrentOffPageMapPages(ConnectedStatus).Count > 0 Then
                    LinkStrength = enumLinkStrength.trHasALink
                Else
                    Dim objParent As Deliverable = Parent
                    If objParent IsNot Nothing Then
                        Select Case objParent.LinkStrength
                            Case enumLinkStrength.trParentHasLink, enumLinkStrength.trHasALink
                                LinkStrength = enumLinkStrength.trParentHasLink
                        End Select
                    End If
                End If
            Else
                LinkStrength = enumLinkStrength.trNotLinkable
            End If
        End Get
    End Property

    Private Sub RemoveRedundantHyperlinks(intType As trConnectedStatus, colCurrentOffPageMapPages As Encyclopaedia)
        Dim intHyperlink As Integer
        Dim objHyperlink As Hyperlink
        Dim objHyperlinks As Hyperlinks
        Dim strHyperlinkAddress As String
        Dim strHyperlinkSubAddress As String
        Dim blnFound As Boolean
        Dim intMapPage As Integer
        Dim objMapPage As MapPage = Nothing
        Dim strLibraryDesignator As String
        Dim strTargetLibraryDesignator As String

        ' For all objects
        intHyperlink = 1
        objHyperlinks = OffPageConnections
        ' The loop stops early if the user cancels, leaving the remaining links unchecked.
        Do Until intHyperlink > objHyperlinks.Count OrElse gProcessModel.EventProgress.Cancelled
            objHyperlink = objHyperlinks.Item(intHyperlink)
            ' Stored addresses can be relative, because AddNewHyperlinks writes relative paths.
            ' They are resolved first and compared case-insensitively with the page's full path
            ' and name.
            strHyperlinkAddress = ResolveAddress(objHyperlink.Address)
            strHyperlinkAddress = strHyperlinkAddress.ToUpper
            strHyperlinkSubAddress = objHyperlink.SubAddress
            strHyperlinkSubAddress = strHyperlinkSubAddress.ToUpper
            blnFound = False
            ' Look for this map page in the collection, stop looping through 
            '  current list as soon as we find it
            intMapPage = 1
            Do While intMapPage <= colCurrentOffPageMapPages.Count AndAlso Not blnFound AndAlso Not gProcessModel.EventProgress.Cancelled
                objMapPage = CType(colCurrentOffPageMapPages.Item(intMapPage), MapPage)
                If strHyperlinkAddress = objMapPage.ParentMap.FullPathAndFileName.ToUpper Then
                    If strHyperlinkSubAddress = objMapPage.Name.ToUpper Then
                        blnFound = True
                    End If
                End If
                If Not blnFound Then
                    intMapPage = intMapPage + 1
                End If
            Loop
            ' Unmatched links are removed only within the current library. Links to another
            ' library are kept and reported as a debug message.
            If blnFound = False Then
                ' Cross-library link cause has now been resolved (1.6.2)
                strLibraryDesignator = ProcessNavigatorSupport.GetLibraryDesignator(ProcessNavigatorSupport.MultiMapRoot(True))
                strTargetLibraryDesignator = ProcessNavigatorSupport.GetTargetLibraryDesignator(strHyperlinkAddress, ProcessNavigatorSupport.MultiMapRoot(True))
                If strLibraryDesignator.ToLower = strTargetLibraryDesignator.ToLower Then
                    ParentMap.AddDeleteOffPageConnectionLoadTimeAction(intType, objHyperlink.Address, objHyperlink.SubAddress, UniqueID)
                Else
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Cross-library link from " & strLibraryDesignator & " to " & strTargetLibraryDesignator & " not removed",
                                                                Common.Helper.ProcessNavigatorConstants.MessageStatus.trHigh)
                End If
            Else
                ' A page that is still matched but whose link text is out of date is queued for
                ' deletion. AddNewHyperlinks then queues a re-add with the new description, so the
                ' delete must be queued first.
                If objHyperlink.Description <> GetNewOPCHLinkDescription(objMapPage) Then
                    ParentMap.AddDeleteOffPageConnectionLoadTimeAction(intType, objHyperlink.Address, objHyperlink.SubAddress, UniqueID)
                End If
            End If

            intHyperlink = intHyperlink + 1

        Loop

    End Sub

    ' Alpha 2.4.4 - Levelling of OPC descriptions
    Private Function GetNewOPCHLinkDescription(objMapPage As MapPage) As String
        ' Add in the level, unless level is only taken into account in viewing:
        Dim strOPCHLinkDescription = ""

        Dim strNewParentMapName As String = objMapPage.ParentMap.FullPathAndFileName
        Dim strNewMapPageName As String = objMapPage.Name
        If objMapPage.Node IsNot Nothing Then strOPCHLinkDescription = objMapPage.Node.Name
        If Not gProcessModel.EnableLevelMatching Then
            ' With level matching off and no node, the text is the page name plus the map's
            ' relative path. With level matching on and no node, the description stays empty.
            If objMapPage.Node Is Nothing Then strOPCHLinkDescription = strNewMapPageName & " - " &
                    FileSupport.GetRelativePath(ParentMap.FullPathAndFileName, strNewParentMapName, Nothing)
            ' With level matching off, the text is prefixed with the relative level. Deliverable
            ' level 3 against page level 1 gives "+2: ", level 1 against 3 gives "-2: ", and equal
            ' levels give "0: ".
            Dim intRelativeLevel As Integer = Me.Level - objMapPage.Level
            Dim strRelativeVisibleLevel As String = intRelativeLevel & ": "
            If intRelativeLevel > 0 Then
                strRelativeVisibleLevel = "+" & strRelativeVisibleLevel
            End If
            strOPCHLinkDescription = strRelativeVisibleLevel & strOPCHLinkDescription
        End If
        GetNewOPCHLinkDescription = strOPCHLinkDescription
    End Function


    Private Sub AddNewHyperlinks(intType As trConnectedStatus, colCurrentOffPageMapPages As Encyclopaedia)
        Dim intMapPage As Integer
        Dim objMapPage As MapPage
        Dim strMapPageName As String
        Dim strParentMapName As String
        Dim strOPCHLinkDescription As String
        Dim colOffPageConnectionHyperLinks As Microsoft.VisualBasic.Collection

        ' Check whether each page is represented in the OffPageConnector 
        ' hyperlink collection. 
        intMapPage = 1
        While intMapPage <= colCurrentOffPageMapPages.Count AndAlso Not gProcessModel.EventProgress.Cancelled
            objMapPage = CType(colCurrentOffPageMapPages.Item(intMapPage), MapPage)
            strParentMapName = objMapPage.ParentMap.FullPathAndFileName
            strMapPageName = objMapPage.Name

            strOPCHLinkDescription = GetNewOPCHLinkDescription(objMapPage)

            ' Alpha 2.4.5 - If we put in the relative paths here, we won't have
            '  problems with the links out of the current map.
            '  (This fix is suboptimal, as the paths may become out of date)
            colOffPageConnectionHyperLinks = GetMatchingOffPageConnections(intType, strParentMapName, strMapPageName)

            strParentMapName = FileSupport.GetRelativePath(ParentMap.FullPathAndFileName, strParentMapName, Nothing)

            ' A link is queued when the page has none, or when the first matching link's
            ' description differs. Any further matches are not compared.
            If colOffPageConnectionHyperLinks.Count = 0 Then
                ParentMap.AddAddOffPageConnectionLoadTimeAction(intType, strParentMapName, strMapPageName, strOPCHLinkDescription,
                    Not gProcessModel.EnableLevelMatching, UniqueID)
            Else
                Dim OffpageOPCHyperlink As Hyperlink = CType(colOffPageConnectionHyperLinks.Item(1), Hyperlink)
                If OffpageOPCHyperlink.Description <> strOPCHLinkDescription Then
                    ParentMap.AddAddOffPageConnectionLoadTimeAction(intType, strParentMapName, strMapPageName, strOPCHLinkDescription,
                           Not gProcessModel.EnableLevelMatching, UniqueID)
                End If
            End If
            intMapPage = intMapPage + 1
        End While
    End Sub

    ''' <summary>
    ''' Returns True only when both the connector and this deliverable's shape are in the active
    ''' window's selection and the deliverable comes first. It returns False when any argument, the
    ''' window or the selection is missing, or when either shape is not selected.
    ''' </summary>
    Private Function VisioToDeleteShape(ByVal shpObj As Visio.Shape) As Boolean
        ' 1.5.2 - Deleted off page connection objects were being moved
        '  onto the recycle bin, but were still being active upon return.
        '  This function checks whether the selection contains the parent
        '  before shpObj.

        Dim vsoWindow As Visio.Window
        Dim intCount As Integer
        Dim shpCurrent As Visio.Shape
        Dim intObjectSelected As Integer
        Dim intParentSelected As Integer
        Dim strObjectID As String
        Dim strParentID As String
        Dim strCurrentID As String

        If shpObj Is Nothing Then
            Exit Function
        End If
        ' Get the containing window
        Dim shpSource As Visio.Shape = Me.Source
        If shpSource Is Nothing Then
            Exit Function
        End If
        vsoWindow = shpSource.Application.ActiveWindow
        If vsoWindow Is Nothing Then
            Exit Function
        End If
        ' Get the current selection
        Dim vsoSelection As Visio.Selection = vsoWindow.Selection
        If vsoSelection Is Nothing Then
            Exit Function
        End If
        ' Initialise two intergers to zero
        intObjectSelected = 0
        intParentSelected = 0
        ' Store a copy of the ID's of both the object and parent
        strObjectID = shpObj.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
        strParentID = shpSource.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)

        ' Itterate through the selection until both are found:
        intCount = 1
        ' The loop stops as soon as both positions are known, or when the selection runs out.
        Do While (intObjectSelected <= 0 OrElse intParentSelected <= 0) AndAlso intCount <= vsoSelection.Count
            ' Check the ID of each shape & compare to the object and parent:
            shpCurrent = vsoSelection.Item(intCount)
            strCurrentID = shpCurrent.UniqueID(VisUniqueIDArgs.visGetOrMakeGUID)
            ' If the current ID of the current shape = the object ID of the shape, set the
            ' object integer to be the current index count
            If strCurrentID = strObjectID Then
                intObjectSelected = intCount
                ' else if the current ID of the shape is the parent ID, set the parent integer
                ' to be the current index count
            ElseIf strCurrentID = strParentID Then
                intParentSelected = intCount
            End If
            intCount = intCount + 1
        Loop

        'if both integers != 0 then:
        If intObjectSelected > 0 AndAlso intParentSelected > 0 Then
            ' If the parent integer is lower than the object integer, then return true, else false
            ' (i.e., the object is selected AND the parent is selected before it) then return true to VisioToDeleteShape
            ' else, return false.
            If intParentSelected < intObjectSelected Then
                VisioToDeleteShape = True
            End If
        End If

    End Function

    ''' <summary>
    ''' The version is read once, so every step compares against the shape's original version. Steps
    ''' run from oldest to newest, each only when its target is newer than that version. The first
    ''' step that returns False stops the chain.
    ''' </summary>
    Public Overrides Sub Upgrade()
        ' Pass control to lowest level

        Dim objDeliverableVersion2_11_0 As System.Version
        Dim objDeliverableVersion2_10_1 As System.Version
        Dim objDeliverableVersion2_10_0 As System.Version
        Dim objDeliverableVersion2_9_3 As System.Version
        Dim objDeliverableVersion2_9_2 As System.Version
        Dim objDeliverableVersion2_9_1 As System.Version
        Dim objDeliverableVersion2_8_2 As System.Version
        Dim objDeliverableVersion2_8_1 As System.Version
        Dim objDeliverableVersion2_7_0 As System.Version
        Dim objDeliverableVersion2_6_4 As System.Version
        Dim objDeliverableVersion2_6_3 As System.Version
        Dim objCurrentDeliverableVersion As System.Version = Nothing
        Dim blnContinue As Boolean = True

        If VisioSupport.IsRenvarexShape(Source) Then
            ' Get the current version and compare to upgrade versions in reverse order of application (latest version first)
            Try
                objCurrentDeliverableVersion = ShapeVersion
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A Deliverable could not be upgraded.", "There was a problem reading the Deliverable's version.")
                blnContinue = False
            End Try

            If blnContinue Then
                objDeliverableVersion2_6_3 = New System.Version(c_mstrDeliverableVersion2_6_3)
                If objDeliverableVersion2_6_3.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_6_3()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_6_4 = New System.Version(c_mstrDeliverableVersion2_6_4)
                If objDeliverableVersion2_6_4.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_6_4()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_7_0 = New System.Version(c_mstrDeliverableVersion2_7_0)
                If objDeliverableVersion2_7_0.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_7_0()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_8_1 = New System.Version(c_mstrDeliverableVersion2_8_1)
                If objDeliverableVersion2_8_1.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_8_1()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_8_2 = New System.Version(c_mstrDeliverableVersion2_8_2)
                If objDeliverableVersion2_8_2.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_8_2()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_9_1 = New System.Version(c_mstrDeliverableVersion2_9_1)
                If objDeliverableVersion2_9_1.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_9_1()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_9_2 = New System.Version(c_mstrDeliverableVersion2_9_2)
                If objDeliverableVersion2_9_2.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_9_2()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_9_3 = New System.Version(c_mstrDeliverableVersion2_9_3)
                If objDeliverableVersion2_9_3.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeActivityTo2_9_3()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_10_0 = New System.Version(c_mstrDeliverableVersion2_10_0)
                If objDeliverableVersion2_10_0.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_10_0()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_10_1 = New System.Version(c_mstrDeliverableVersion2_10_1)
                If objDeliverableVersion2_10_1.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_10_1()
                End If
            End If

            If blnContinue Then
                objDeliverableVersion2_11_0 = New System.Version(c_mstrDeliverableVersion2_11_0)
                If objDeliverableVersion2_11_0.CompareTo(objCurrentDeliverableVersion) > 0 Then
                    blnContinue = UpgradeDeliverableTo2_11_0()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the format, main, orphan and text sub-shapes are all found. The
    ''' checks stop at the first one that is missing.
    ''' </summary>
    Private Function ValidateUpgradeDeliverableTo2_6_4() As Boolean
        Dim shpTest As Visio.Shape
        ValidateUpgradeDeliverableTo2_6_4 = False
        ' Cause break, opening values
        shpTest = FormatShape
        ' Go faster by keeping processing on project,
        ' until we start to hack incorrect values in.
        If shpTest IsNot Nothing Then
            shpTest = MainShape
            If shpTest IsNot Nothing Then
                shpTest = OrphanShape
                If shpTest IsNot Nothing Then
                    shpTest = TextShape
                    If shpTest IsNot Nothing Then
                        ValidateUpgradeDeliverableTo2_6_4 = True
                    End If
                End If
            End If
        End If

    End Function

    Private Function UpgradeDeliverableTo2_6_3() As Boolean
        '===============================================================================
        ' NO PROCESSING HAPPENS HERE FOR THIS VERSION EXCEPT
        '   TO HIDE THE "ParentRef" property row.
        ' This all happens in the ShapeUpgrade stream
        '
        '===============================================================================

        Dim objProperties As Properties
        Dim objProperty As [Property]

        UpgradeDeliverableTo2_6_3 = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & DirectCast(Me, ElementBase).Name & " From v2.6.3",
                Common.Helper.ProcessNavigatorConstants.MessageStatus.trLow)

        objProperties = Properties
        ' The ParentRef row is hidden before ShapeVersion is set. An exception here leaves the
        ' version unchanged and propagates to the caller.
        objProperty = objProperties.Item("ParentRef")
        objProperty.Visible = False

        ' Update version number
        objProperties.Item("ShapeVersion").Value = c_mstrDeliverableVersion2_6_3

        UpgradeDeliverableTo2_6_3 = True
    End Function


End Class
