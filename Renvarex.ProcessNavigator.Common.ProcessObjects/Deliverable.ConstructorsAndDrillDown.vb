Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Microsoft.Office.Interop

Partial Public Class Deliverable
    Inherits VariableConnectionPointsElementBase


#Region " Class Methods and Functions "

    ''' <summary>
    ''' Returns the other deliverables in the model whose trimmed name matches this one ignoring
    ''' case and that pass MatchDeliverable for this deliverable's connected status.
    ''' </summary>
    Public Function MatchedDeliverables() As Collection

        Const strTHISROUTINE As String = "MatchedDeliverables()"

        On Error GoTo ErrorTrap

        ' Stays Nothing, not an empty collection, when the name is blank, the deliverable is
        ' disconnected, the model returns no deliverables or an error is trapped, so callers must
        ' test for Nothing before using Count.
        Dim colMatches As Collection = Nothing

        ' Get the name of this deliverable in UpperCase - the details of other deliverables with the same name must match this one to be deemed a
        ' deliverable flow node with a regards to reconciliation and aggregation.
        Dim strNameUC As String = UCase(Trim(Name))

        If strNameUC <> "" Then

            Dim strMatchUC As String

            Dim blnDeliverableMatchesThis As Boolean
            ' Short limits the scan to 32,767 deliverables; a larger collection overflows here and
            ' ends up in ErrorTrap.
            Dim i As Short
            Dim objDeliverable As Deliverable

            Dim colDeliverables As Collection

            ' Get the current connected status that will be used to check that the connected
            ' status of a matching deliverable is the same. If its the same then it can be
            ' deemed to be a duplicate of itself or a parent or child of itself.
            Dim trMatchingConnectedStatus As Deliverable.trConnectedStatus

            trMatchingConnectedStatus = ConnectedStatus

            Select Case trMatchingConnectedStatus

                ' If the deliverable is unconnected then return the empty collection as there can be no matches on an unconnected
                ' deliverable.
                Case Deliverable.trConnectedStatus.trUnConnected

                Case Else

                    ' Get all the deliverables from the model for searching.
                    colDeliverables = gProcessModel.Maps.Deliverables()

                    If colDeliverables IsNot Nothing Then

                        If colDeliverables.Count Then

                            ' The early stop below only holds if this sort orders deliverables by
                            ' their upper-cased, trimmed name, ascending.
                            SortCollection1(colDeliverables, 1, colDeliverables.Count, False)

                            blnDeliverableMatchesThis = True

                            i = 0

                            colMatches = New Collection

                            Do While blnDeliverableMatchesThis = True

                                i = i + 1

                                If i <= colDeliverables.Count Then

                                    objDeliverable = colDeliverables.Item(i)

                                    If Not objDeliverable Is Nothing Then

                                        ' Only go through the checks if the deliverable from the model is not this one!
                                        If Me.UniqueID <> objDeliverable.UniqueID Then

                                            strMatchUC = UCase(Trim(objDeliverable.Name))

                                            ' We are only interested in the list of deliverables from the model that match this one!
                                            If strMatchUC = strNameUC Then

                                                ' and with the same connected status.
                                                If Me.MatchDeliverable(trMatchingConnectedStatus, objDeliverable) Then

                                                    ' Then we have a match so add it to the collection for the return value.
                                                    colMatches.Add(objDeliverable)

                                                End If

                                            ElseIf strMatchUC > strNameUC Then

                                                ' Otherwise because the collection is sorted the search can be stopped
                                                ' so break out of the loop.
                                                blnDeliverableMatchesThis = False

                                            End If

                                        End If

                                    End If

                                Else

                                    blnDeliverableMatchesThis = False

                                End If

                            Loop

                        End If

                    End If

            End Select

        End If

        ' Returning here keeps normal flow out of ErrorTrap; after a trapped error the function
        ' falls through and returns Nothing.
        Return colMatches

ErrorTrap:

        gProcessModel.EventProgress.RaiseUnanticipatedException(TypeName(Me) & "." & strTHISROUTINE, Err.GetException())

    End Function

#End Region

#Region " Class Events and Functions "

    Private Sub Class_Initialize_Renamed()

        mblnHasOldOffPageConnectorsOverriden = False

        colSuppliers = New Collection

        colCustomers = New Collection

        mencInputDeliverables = New Encyclopaedia
        mencOutputDeliverables = New Encyclopaedia

        ' Fire the event.
        gProcessModel.Maps.FireDeliverableAdded()

    End Sub

    ''' <summary>
    ''' Creates a deliverable with a given UniqueID on a map page, with new, empty supplier,
    ''' customer and deliverable lists.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        MyBase.New(objContainingMapPage)

        ' Class_Initialize_Renamed fires DeliverableAdded before UniqueID and Properties are set,
        ' so listeners see the new deliverable without either.
        Class_Initialize_Renamed()

        ' Set this elements UniqueID.
        Me.UniqueID = strUniqueID

        mobjProperties = New Properties(Me)

    End Sub

    ''' <summary>
    ''' Rebuilds a deliverable from saved XML; each child element is optional and a missing one
    ''' leaves its default.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeDeliverable As Xml.XmlNode, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage)

        MyBase.New(xmlnodeDeliverable, objContainingMapPage)

        ' The collections must be created before the XML loaders below add to them.
        Class_Initialize_Renamed()

        Dim xmlnodeThisNode As Xml.XmlNode
        Dim xmlnspmgr As xml.XmlNamespaceManager

        ' The "visio" prefix is bound to this node's own namespace URI, so the prefixed XPath
        ' queries resolve whatever namespace the saved document uses.
        xmlnspmgr = New Xml.XmlNamespaceManager(xmlnodeDeliverable.OwnerDocument.NameTable)

        xmlnspmgr.AddNamespace("visio", xmlnodeDeliverable.NamespaceURI)

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strCustomersTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            InitialiseCustomersFromSolutionXML(xmlnodeThisNode)
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strFormatTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            mstrFormat = xmlnodeThisNode.InnerText
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strFormatShapeExistsTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            ' CType from String accepts only Boolean or numeric text; anything else throws, and
            ' this constructor has no error handler to stop it.
            mblnFormatShapeExists = CType(xmlnodeThisNode.InnerText, Boolean)
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace("InputOffPageConnector"), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            ' An empty connector element leaves the connector as Nothing rather than building one
            ' with no content.
            If xmlnodeThisNode.HasChildNodes Then
                mobjInputOffPageConnector = New OffPageConnector(xmlnodeThisNode, ParentMap, MapPage, Me)
            End If
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strInputDeliverablesTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            InitialiseInputDeliverablesFromSolutionXML(xmlnodeThisNode)
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strInternalStatusTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            ' The text is converted through the enum's underlying number, so non-numeric text
            ' throws and an out-of-range number is kept unchecked.
            mintInternalStatus = CType(xmlnodeThisNode.InnerText, trInternalStatus)
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strOutputDeliverablesTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            InitialiseOutputDeliverablesFromSolutionXML(xmlnodeThisNode)
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace("OutputOffPageConnector"), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            If xmlnodeThisNode.HasChildNodes Then
                mobjOutputOffPageConnector = New OffPageConnector(xmlnodeThisNode, ParentMap, MapPage, Me)
            End If
        End If

        xmlnodeThisNode = xmlnodeDeliverable.SelectSingleNode(UseVisioXMLNamespace(c_strSuppliersTagName), xmlnspmgr)

        If xmlnodeThisNode IsNot Nothing Then
            InitialiseSuppliersFromSolutionXML(xmlnodeThisNode)
        End If

        ' Applied after loading so that a saved style is never overwritten by the default.
        If Style Is Nothing Then
            Style = c_strDeliverableTagName
        End If

    End Sub

    Private Sub InitialiseCustomersFromSolutionXML(ByVal xmlnodeCustomers As Xml.XmlNode)

        Dim strKey As String

        If xmlnodeCustomers.HasChildNodes Then

            For Each xmlnodeActivityID As Xml.XmlNode In xmlnodeCustomers.ChildNodes

                ' XmlNode.Name includes any prefix and is case-sensitive, so only children whose
                ' qualified name equals the tag constant are read.
                If xmlnodeActivityID.Name = c_strActivityIDTagName Then

                    strKey = HTMLDecodeString(xmlnodeActivityID.InnerText)

                    ' The decoded ID is both item and key; a repeated ID raises a duplicate-key
                    ' error that is not handled here, so it aborts the constructor.
                    colCustomers.Add(strKey, strKey)

                End If

            Next

        End If

    End Sub

    Private Sub InitialiseInputDeliverablesFromSolutionXML(ByVal xmlnodeInputDeliverables As Xml.XmlNode)

        Dim strKey As String

        If xmlnodeInputDeliverables.HasChildNodes Then

            For Each xmlnodeDeliverableID As Xml.XmlNode In xmlnodeInputDeliverables.ChildNodes

                If xmlnodeDeliverableID.Name = c_strDeliverableIDTagName Then

                    strKey = HTMLDecodeString(xmlnodeDeliverableID.InnerText)

                    mencInputDeliverables.Add(strKey, strKey)

                End If

            Next

        End If

    End Sub

    Private Sub InitialiseOutputDeliverablesFromSolutionXML(ByVal xmlnodeOutputDeliverables As Xml.XmlNode)

        Dim strKey As String

        If xmlnodeOutputDeliverables.HasChildNodes Then

            For Each xmlnodeDeliverableID As xml.XmlNode In xmlnodeOutputDeliverables.ChildNodes

                If xmlnodeDeliverableID.Name = c_strDeliverableIDTagName Then

                    strKey = HTMLDecodeString(xmlnodeDeliverableID.InnerText)

                    mencOutputDeliverables.Add(strKey, strKey)

                End If

            Next

        End If

    End Sub

    Private Sub InitialiseSuppliersFromSolutionXML(ByVal xmlnodeSuppliers As Xml.XmlNode)

        Dim strKey As String

        If xmlnodeSuppliers.HasChildNodes Then

            For Each xmlnodeActivityID As Xml.XmlNode In xmlnodeSuppliers.ChildNodes

                If xmlnodeActivityID.Name = c_strActivityIDTagName Then

                    strKey = HTMLDecodeString(xmlnodeActivityID.InnerText)

                    ' The decoded ID is both item and key; a repeated ID raises a duplicate-key
                    ' error that is not handled here, so it aborts the constructor.
                    colSuppliers.Add(strKey, strKey)

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Wraps an existing Visio shape without looking up off-page connectors or running the upgrade.
    ''' </summary>
    Friend Sub New(ByRef shpArg As Visio.Shape, ByRef objParentMap As Map)

        MyBase.New(shpArg, objParentMap)

        Class_Initialize_Renamed()

        InitialiseOPCCount()

    End Sub

    Friend Sub New(ByRef shpArg As Visio.Shape, ByRef objParentMap As Map, ByRef objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)

        ' Call class initialisation routine.
        MyBase.New(shpArg, objContainingMapPage)

        Class_Initialize_Renamed()

        ' Look for a hyperlink in a cache.
        InitialiseHyperlinkCache()

        InitialiseOPCCount()

        ' Get the Input Off-Page Connector if it exists.
        mobjInputOffPageConnector = GetOffPageConnector("OPCI")

        ' Get the Output Off-Page Connector if it exists.
        mobjOutputOffPageConnector = GetOffPageConnector("OPCO")

        ' Upgrade the deliverable.
        If blnEnableUpgrade Then Call Upgrade()

    End Sub

#End Region

#Region " General Class Functions and Subroutines "

    ''' <summary>
    ''' Opens the links page for this deliverable, creating it in this map or in the hyperlinked map
    ''' file when none exists; an existing page's hyperlink is first brought back in line with that
    ''' page's current file and name.
    ''' </summary>
    Public Sub DrillDown()

        Dim objLinksPage As LinksPage

        Dim objMap As Map = Nothing
        Dim strMapFileName As String = Nothing
        Dim strLinksPageName As String

        Dim strParentMapName As String
        Dim strParentPageName As String
        Dim blnActivityBrokenFromOriginalPage As Boolean

        Dim blnDrillDownToMapFile As Boolean

        Select Case DrillDownBehaviour

            Case enumDrillDownBehaviour.trDrillDownDefault

            Case enumDrillDownBehaviour.trDrillDownExternal

                blnDrillDownToMapFile = True

        End Select

        ' Check the Hyperlink address of this rectangle.
        If blnDrillDownToMapFile Then

            Dim dlgCommon As CommonDialog

            If HyperlinkAddress = "" Then

                dlgCommon = New CommonDialog

                strMapFileName = dlgCommon.OpenVisioDrawingVDX("Select the target file for the drill-down", False, ParentMap.FullPathAndFileName)

                ' Get the relative path of the file and set it as the hyperlink address
                ' if it is not an empty string!
                HyperlinkAddress = FileSupport.GetRelativePath(ParentMap.FullPathAndFileName, strMapFileName, Nothing)

            End If

            ' If no address was chosen, nothing is opened and no links page is created.
            If HyperlinkAddress = "" Then Exit Sub

            strMapFileName = HyperlinkAddress

            If FileSupport.IsRelativePath(strMapFileName) Then

                ' Records that the address was relative so the rewritten address below is stored
                ' in relative form as well.
                blnActivityBrokenFromOriginalPage = True
                strMapFileName = FileSupport.GetFullPathFromRelative(strMapFileName, ParentMap.Path)

            End If

            ' Check if the map is already open in the library and if it is find it in the collection.
            With gProcessModel.Maps

                ' The extra parentheses pass a copy of the path, so IsLoaded cannot change
                ' strMapFileName even if it takes it ByRef.
                If Not .IsLoaded((strMapFileName)) Then

                    .CreateOrOpenMap(strMapFileName)

                End If

            End With

        End If

        ' Does this rectangle have a links page associated with it?
        If LinksPage Is Nothing Then

            ' This is a new Links Page. This will be created in this method.

            ' Next get the name of the map page to import into and the model object itself! 
            Select Case DrillDownBehaviour

                Case enumDrillDownBehaviour.trDrillDownDefault

                    objMap = ParentMap

                Case enumDrillDownBehaviour.trDrillDownExternal

                    ' The lookup uses the full path resolved above, not the relative hyperlink
                    ' address.
                    objMap = mdlMain.gProcessModel.Maps.Item(strMapFileName)

            End Select

            If CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True), Boolean) Then

                ' By default shadows on background deliverables are to be turned on.
                Shadow = True

            End If

            ' Now try to create the links page.
            objLinksPage = CreateLinksPage(objMap)

            ' A Nothing result leaves the sub-address unchanged; a newly created page is linked
            ' here but not followed.
            If objLinksPage IsNot Nothing Then

                HyperlinkSubAddress = objLinksPage.MapPage.Name

                If CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True), Boolean) Then

                    ' By default shadows on background deliverables are to be turned on.
                    Shadow = True

                End If

            End If

        Else

            ' If the hyperlink is currently broken then check to see if the links page has been renamed
            ' and if it has update the hyperlink with the new name.

            With LinksPage

                ' Get the current parent page on the Links Page.
                If blnDrillDownToMapFile Then
                    strParentMapName = .ParentMap.FullPathAndFileName

                    If blnActivityBrokenFromOriginalPage Then

                        ' Translate the fullpath to a relative path.
                        strParentMapName = FileSupport.GetRelativePath(ParentMap.Path, strParentMapName, Nothing)

                    End If

                Else
                    ' VB string comparison treats Nothing as "", so an empty HyperlinkAddress is
                    ' left as it is for a parent-page drill-down.
                    strParentMapName = Nothing
                End If

                strParentPageName = .MapPage.Name

            End With

            ' Check if the hyperlink address actually matches the associated companion page.
            If HyperlinkAddress <> strParentMapName Then
                HyperlinkAddress = strParentMapName
            End If

            ' Check if the page name actually matches the associated companion page's name.
            If HyperlinkSubAddress <> strParentPageName Then
                HyperlinkSubAddress = strParentPageName
            End If

            If CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True), Boolean) Then

                ' By default shadows on background deliverables are to be turned on.
                Shadow = True

            End If

            ' Follow the Links Page hyperlink.
            FollowHyperlink()

        End If

    End Sub

    ''' <summary>
    ''' Adds a page named after this deliverable to objMap, or to ParentMap when none is given, and
    ''' drops a links page border at its centre.
    ''' </summary>
    Private Function CreateLinksPage(Optional ByRef objMap As Map = Nothing) As LinksPage

        Dim strPNMapPageName As String
        Dim shpLinksPage As Visio.Shape
        Dim objNewMapPage As MapPage
        Dim objLinksPage As LinksPage = Nothing

        Dim objVisioDocument As Visio.Document

        Dim dblCentreX As Single
        Dim dblCentreY As Single
        Dim blnBlankPage As Boolean
        Dim objNewPage As Visio.Page

        If objMap Is Nothing Then

            ' Just use this Map.
            objMap = ParentMap

        End If

        ' Get the deliverable's name.
        strPNMapPageName = Name

        objVisioDocument = objMap.Document
        ' A blank document reuses its first page instead of adding a second one.
        blnBlankPage = DocIsEmpty(objMap.Document)

        ' Create a new page.
        If blnBlankPage Then

            ' Set the reference to the first page in the document!
            objNewPage = objVisioDocument.Pages.Item(1)

        Else

            ' Create a new page otherwise.
            objNewPage = objVisioDocument.Pages.Add()

        End If

        ' DoEvents lets pending Visio events run first; the MapPageExists check then avoids adding
        ' the page a second time if it is already registered.
        DoEvents()

        With objMap
            If Not .MapPageExists(objNewPage.Name) Then
                objMap.AddMapPage(objNewPage, True)
            End If
        End With

        ' Associate the new page in Visio with a PN Map Page object.
        objNewMapPage = objMap.MapPages.Item(objMap.FullPathAndFileName & "!" & objNewPage.PageSheet.UniqueID(1))

        ' Set the first page's name to this deliverable's name.
        strPNMapPageName = GetPNMapPageName(strPNMapPageName, objVisioDocument, True)

        ' Set the PN page name to this deliverable's name.
        objNewMapPage.Name = strPNMapPageName

        ' Get the location of the centre of our links page for dropping the links page
        ' border into.
        dblCentreX = GetPageCentreX(objNewMapPage.Source)
        dblCentreY = GetPageCentreY(objNewMapPage.Source)

        With objNewMapPage
            .DisabledWindowsCount += 1
        End With

        ' Drop the link's page border in the centre of the page.
        shpLinksPage = DropShape(objNewMapPage.Source, ProcessNavigatorSupport.StencilFileName, "Links Page Border", dblCentreX, dblCentreY)

        If Not shpLinksPage Is Nothing Then

            DoEvents()

            ' Dropping the border may already have set up the links page, so the shape is only
            ' added when it has not.
            If objNewMapPage.LinksPage Is Nothing Then

                ' Add the links page's shapes to the collection.
                objNewMapPage.Add(shpLinksPage)

            End If

            objLinksPage = objNewMapPage.LinksPage

            objLinksPage.Name = Name

        End If

        ' Nothing when the border shape could not be dropped.
        Return objLinksPage

    End Function


#End Region

#Region "Connect and Disconnect from Activity Functions"

    ''' <summary>
    ''' This deliverable becomes an output of the supplying activity.
    ''' </summary>
    Public Sub ConnectSupplier(ByRef objActivity As Activity)
        objActivity.ConnectOutput(Me)
    End Sub

    ''' <summary>
    ''' This deliverable becomes an input of the customer activity.
    ''' </summary>
    Public Sub ConnectCustomer(ByRef objActivity As Activity)
        objActivity.ConnectIDEFInput(Me)
    End Sub

    Public Sub DisconnectSupplier(ByRef objActivity As Activity)
        objActivity.DisconnectOutput(Me)
    End Sub

    Public Sub DisconnectCustomer(ByRef objActivity As Activity)
        objActivity.DisconnectInput(Me)
    End Sub

#End Region

End Class
