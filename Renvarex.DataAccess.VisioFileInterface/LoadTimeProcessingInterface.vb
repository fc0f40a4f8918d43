''' <summary>
''' Holds the load-time processing items of a solution XML file as one ordered list, built from the
''' file's load-time processing node and extendable by callers before it is written back. The
''' constructor walks the children of that node and maps each element name to an item type, passing
''' the node, the namespace manager and the file interface so the item can read its own settings.
''' Read methods query the shared _subItems list by item type. Add methods either append a top-level
''' item or go through AddLoadTimeProcessingItemWithParent, which reuses or creates one container
''' per type and adds a child to it. Serialize joins each item's own output in list order.
''' </summary>
Public Class LoadTimeProcessingInterface : Inherits ContainerLTPItem

#Region "Private Fields"
#End Region

#Region "Public Properties"
#End Region

#Region "Constructors/Destructors"

    Public Sub New(ByVal visioFileInterface As SolutionXmlFileInterface)
        ' If no node comes back (Nothing), the whole loop is skipped and the constructor adds
        ' nothing, so the instance only holds what later Add calls put in.
        Dim ltpRoot As Xml.XmlNode = visioFileInterface.GetLoadTimeProcessingNode

        If ltpRoot IsNot Nothing Then

            ' Children are visited in document order, so _subItems keeps the file's order and
            ' Serialize repeats it. Text and comment nodes have names such as "#text", match no
            ' case below and are ignored.
            For Each loadTimeProcessorItem As Xml.XmlNode In ltpRoot.ChildNodes
                ' The element name alone picks the item type. Elements with any other name are
                ' dropped here, so they are not part of what Serialize writes back.
                Select Case loadTimeProcessorItem.Name
                    Case "MakeDirty"
                        Me._subItems.Add(New MakeDirtyLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "OffPageConnectors"
                        Me._subItems.Add(New OffPageConnectorsLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "ReplaceHyperlinks"
                        Me._subItems.Add(New ReplaceHyperlinksLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    ' The lock and unlock items are built without the node, so any attributes or
                    ' child elements on these elements are not carried into the item.
                    Case "LockForApproval"
                        Me._subItems.Add(New LockForApprovalLTPItem)

                    Case "UnLockForApproval"
                        Me._subItems.Add(New UnLockForApprovalLTPItem)

                    Case "ChangeOverallApprovalStatus"
                        Me._subItems.Add(New ChangeOverallApprovalStatusLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "GenerateFromCatalogue"
                        Me._subItems.Add(New GenerateFromCatalogueLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "RefreshPropertiesFromCatalogue"
                        Me._subItems.Add(New RefreshPropertiesFromCatalogueLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "ReplaceShapes"
                        Me._subItems.Add(New ReplaceShapesLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "UpdateCustomProperties"
                        Me._subItems.Add(New UpdateCustomPropertiesLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "AddBackButton"
                        Me._subItems.Add(New AddBackButtonLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "SetExternalFileNameCell"
                        Me._subItems.Add(New SetExternalFileNameCellLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "SetDeliverableTypeCell"
                        Me._subItems.Add(New SetDeliverableTypeCellLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "SetDeliverableParentCell"
                        Me._subItems.Add(New SetDeliverableParentCellLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    ' The element name "VisioExport" maps to IsVisioExportLTPItem, which is also
                    ' created without reading the node.
                    Case "VisioExport"
                        Me._subItems.Add(New IsVisioExportLTPItem)

                    Case "GenerateMMoaPageFromCatalogue"
                        Me._subItems.Add(New GenerateMMoaPageFromCatalogueLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "DisplayProperties"
                        Me._subItems.Add(New DisplayPropertiesLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "UpdateToVSDMHyperlinks"
                        Me._subItems.Add(New UpdateToVSDMHyperlinksLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                    Case "Translate"
                        Me._subItems.Add(New TranslateLTPItem(loadTimeProcessorItem, visioFileInterface.SolutionXmlNamespaceManager, visioFileInterface))

                End Select

            Next
        End If

    End Sub

#End Region

#Region "GenerateMMoaPageFromCatalogue"

    ''' <summary>
    ''' Returns every GenerateMMoaPageFromCatalogueLTPItem found through the base-class helper, as
    ''' an array.
    ''' </summary>
    Function ReadGenerateMMoaPageFromCatalogue() As GenerateMMoaPageFromCatalogueLTPItem()
        Return ReadLTPItem(Of GenerateMMoaPageFromCatalogueLTPItem)()
    End Function

    ''' <summary>
    ''' Appends a new top-level item on every call, with no search for an existing item for the same
    ''' catalogue, unlike AddGeneratePageFromCatalogue.
    ''' </summary>
    Sub AddGenerateMMoaPageFromCatalogue(ByVal catalogueFileName As String, ByVal layoutStyle As String)
        _subItems.Add(New GenerateMMoaPageFromCatalogueLTPItem(catalogueFileName, layoutStyle))
    End Sub

#End Region

#Region "Replace Hyperlinks"

    ''' <summary>
    ''' The helper takes the container type first and the child type second, so this returns the
    ''' individual hyperlink rules held by ReplaceHyperlinksLTPItem, not the container.
    ''' </summary>
    Function ReadReplaceHyperlinks() As ReplaceHyperlinkLTPItem()
        Return ReadLTPItemWithParent(Of ReplaceHyperlinksLTPItem, ReplaceHyperlinkLTPItem)()
    End Function

    ''' <summary>
    ''' All rules share one ReplaceHyperlinksLTPItem. The first call creates and appends it; later
    ''' calls add to it. For example, three calls give one container with three children, in call
    ''' order.
    ''' </summary>
    Sub AddReplaceHyperlink(ByVal find As String, ByVal replace As String, ByVal caseSensitive As Boolean)
        AddLoadTimeProcessingItemWithParent(Of ReplaceHyperlinksLTPItem)(Sub(parent As ReplaceHyperlinksLTPItem) parent.Children.Add(New ReplaceHyperlinkLTPItem(find, replace, caseSensitive)))
    End Sub

#End Region

#Region "UpdateToVSDMHyperlink"

    ''' <summary>
    ''' Returns the child entries of UpdateToVSDMHyperlinksLTPItem, not the container.
    ''' </summary>
    Function ReadUpdateToVSDMHyperlinks() As UpdateToVSDMHyperlinkLTPItem()
        Return ReadLTPItemWithParent(Of UpdateToVSDMHyperlinksLTPItem, UpdateToVSDMHyperlinkLTPItem)()
    End Function

    ''' <summary>
    ''' Follows the same single-container pattern as AddReplaceHyperlink, so every relative/full
    ''' path pair ends up under one UpdateToVSDMHyperlinksLTPItem.
    ''' </summary>
    Sub AddUpdateToVSDMHyperlink(ByVal relativePathVDX As String, ByVal fullPathVDX As String)
        AddLoadTimeProcessingItemWithParent(Of UpdateToVSDMHyperlinksLTPItem)(Sub(parent As UpdateToVSDMHyperlinksLTPItem) parent.Children.Add(New UpdateToVSDMHyperlinkLTPItem(relativePathVDX, fullPathVDX)))
    End Sub

#End Region

#Region "Lock for approval/Unlock"

    Function ReadLockForApproval() As LockForApprovalLTPItem()
        Return ReadLTPItem(Of LockForApprovalLTPItem)()
    End Function

    ''' <summary>
    ''' Each call appends another item, so calling it twice leaves two lock items and
    ''' ReadLockForApproval returns both.
    ''' </summary>
    Sub AddLockForApproval()
        _subItems.Add(New LockForApprovalLTPItem)
    End Sub

    Function ReadUnLockForApproval() As UnLockForApprovalLTPItem()
        Return ReadLTPItem(Of UnLockForApprovalLTPItem)()
    End Function

    Sub AddUnLockForApproval()
        _subItems.Add(New UnLockForApprovalLTPItem)
    End Sub

#End Region

#Region "DisplayProperties"
    Function ReadDisplayProperties() As DisplayPropertiesLTPItem()
        Return ReadLTPItem(Of DisplayPropertiesLTPItem)()
    End Function

    ''' <summary>
    ''' The strMethod text goes straight to the item's constructor; nothing here checks it.
    ''' </summary>
    Sub AddDisplayProperties(ByVal strMethod As String)
        _subItems.Add(New DisplayPropertiesLTPItem(strMethod))
    End Sub
#End Region

#Region "Change Approval"

    Function ReadChangeOverallApprovalStatus() As ChangeOverallApprovalStatusLTPItem()
        Return ReadLTPItem(Of ChangeOverallApprovalStatusLTPItem)()
    End Function

    ''' <summary>
    ''' Reads TranslateLTPItem entries; the matching AddTranslate sits in the Visio Export region.
    ''' </summary>
    Function ReadTranslate() As TranslateLTPItem()
        Return ReadLTPItem(Of TranslateLTPItem)()
    End Function


    ''' <summary>
    ''' Appends a new top-level item on every call. No existing approval-status item is replaced or
    ''' merged.
    ''' </summary>
    Sub AddChangeOverallApprovalStatus(ByVal approvalStatusProperties As String, ByVal approvedDesignator As String, ByVal incrementVersion As Boolean, ByVal incrementRevision As Boolean, ByVal nodeUniqueId As String)
        _subItems.Add(New ChangeOverallApprovalStatusLTPItem(approvalStatusProperties, approvedDesignator, incrementVersion, incrementRevision, nodeUniqueId))
    End Sub

#End Region

#Region "Generate from Catalogue"

    Function ReadGenerateFromCatalogue() As GenerateFromCatalogueLTPItem()
        Return ReadLTPItem(Of GenerateFromCatalogueLTPItem)()
    End Function

    ''' <summary>
    ''' Builds or extends a three-level tree of catalogue, then file, then page. Each level is
    ''' reused when a match exists and created otherwise, so repeated calls never duplicate a node.
    ''' </summary>
    Sub AddGeneratePageFromCatalogue(ByVal CatalogueFullPathAndFileName As String, ByVal FileRef As String, ByVal PageRef As String)

        ' The match ignores case (String.Compare with True), so "C:\Cat.xml" and "c:\cat.XML"
        ' share one item. If several matching items already exist, for example loaded from the
        ' file, FirstOrDefault picks the first one.
        Dim catalogueLtpItem As GenerateFromCatalogueLTPItem = (From ltpItem In _subItems.OfType(Of GenerateFromCatalogueLTPItem)() Where String.Compare(ltpItem.CatalogueFileName, CatalogueFullPathAndFileName, True) = 0).FirstOrDefault

        'add the catalogue item if it doesnt exist
        If catalogueLtpItem Is Nothing Then
            ' The new catalogue item is appended to the top-level list, so it is serialized after
            ' any items already there.
            catalogueLtpItem = New GenerateFromCatalogueLTPItem(CatalogueFullPathAndFileName)
            Me._subItems.Add(catalogueLtpItem)
        End If

        'add the file item if it doesnt exist
        Dim catalogueFileItem As GenerateFileFromCatalogueLTPItem = (From ltpItem In catalogueLtpItem.Children.OfType(Of GenerateFileFromCatalogueLTPItem)() Where String.Compare(ltpItem.FileRef, FileRef, True) = 0).FirstOrDefault
        ' The search only covers this catalogue's children. The same FileRef under two different
        ' catalogues therefore gives two separate file items.
        If catalogueFileItem Is Nothing Then
            catalogueFileItem = New GenerateFileFromCatalogueLTPItem(FileRef)
            catalogueLtpItem.Children.Add(catalogueFileItem)
        End If

        'add the page item
        Dim CataloguePageItem As GeneratePageFromCatalogueLTPItem = (From ltpItem In catalogueFileItem.Children.OfType(Of GeneratePageFromCatalogueLTPItem)() Where String.Compare(ltpItem.PageRef, PageRef, True) = 0).FirstOrDefault
        ' A PageRef already present in this file, in any case, makes the call change nothing.
        ' Calling twice with identical arguments adds nodes only the first time.
        If CataloguePageItem Is Nothing Then
            CataloguePageItem = New GeneratePageFromCatalogueLTPItem(PageRef)
            catalogueFileItem.Children.Add(CataloguePageItem)
        End If
    End Sub

#End Region

#Region "Refresh from Catalogue"

    ''' <summary>
    ''' Returns the refresh entries held by RefreshPropertiesFromCatalogueLTPItem, not the
    ''' container.
    ''' </summary>
    Function ReadRefreshFromCatalogue() As RefreshFromCatalogueLTPItem()
        Return ReadLTPItemWithParent(Of RefreshPropertiesFromCatalogueLTPItem, RefreshFromCatalogueLTPItem)()
    End Function

    ''' <summary>
    ''' Every refresh entry goes under the single RefreshPropertiesFromCatalogueLTPItem found or
    ''' created by AddLoadTimeProcessingItemWithParent.
    ''' </summary>
    Sub AddRefreshPropertiesFromCatalogue(ByVal shapeName As String, ByVal uniqueId As String, ByVal propertyName As String, ByVal newValue As String)
        AddLoadTimeProcessingItemWithParent(Of RefreshPropertiesFromCatalogueLTPItem)(Sub(parent As RefreshPropertiesFromCatalogueLTPItem) parent.Children.Add(New RefreshFromCatalogueLTPItem(shapeName, uniqueId, propertyName, newValue)))
    End Sub

#End Region

#Region "Replace Shapes"

    ''' <summary>
    ''' ReplaceShapesLTPItem holds both shape and background entries. This asks the helper only for
    ''' ReplaceShapeLTPItem children.
    ''' </summary>
    Function ReadReplaceShapes() As ReplaceShapeLTPItem()
        Return ReadLTPItemWithParent(Of ReplaceShapesLTPItem, ReplaceShapeLTPItem)()
    End Function

    Sub AddReplaceShape(ByVal find As String, ByVal replace As String, ByVal stencil As String, ByVal preserveProperties As Boolean, ByVal replaceVariants As Boolean)
        AddLoadTimeProcessingItemWithParent(Of ReplaceShapesLTPItem)(Sub(parent As ReplaceShapesLTPItem) parent.Children.Add(New ReplaceShapeLTPItem(find, replace, stencil, preserveProperties, replaceVariants)))
    End Sub

    ''' <summary>
    ''' Returns the first ReplaceBackgroundLTPItem in the container, or Nothing when none exists.
    ''' Further background entries added later are not returned.
    ''' </summary>
    Function ReadReplaceBackground() As ReplaceBackgroundLTPItem
        Return ReadLTPItemWithParent(Of ReplaceShapesLTPItem, ReplaceBackgroundLTPItem)().FirstOrDefault
    End Function

    ''' <summary>
    ''' Background entries share the ReplaceShapesLTPItem container with shape replacements and are
    ''' appended after any entries already there.
    ''' </summary>
    Sub AddReplaceBackground(ByVal stencil As String, ByVal updateBackground As Boolean, ByVal backgroundShape As String)
        AddLoadTimeProcessingItemWithParent(Of ReplaceShapesLTPItem)(Sub(parent As ReplaceShapesLTPItem) parent.Children.Add(New ReplaceBackgroundLTPItem(stencil, updateBackground, backgroundShape)))
    End Sub

#End Region

#Region "UpdateCustomProperty"

    Function ReadUpdateCustomProperties() As UpdateCustomPropertyLTPItem()
        Return ReadLTPItemWithParent(Of UpdateCustomPropertiesLTPItem, UpdateCustomPropertyLTPItem)()
    End Function

    ''' <summary>
    ''' When IsFormula is omitted it is False. visioDataType is passed on as a plain Integer with no
    ''' range check here.
    ''' </summary>
    Sub AddUpdateCustomProperty(ByVal matchingReference As String, ByVal propertyName As String, ByVal newValue As String, ByVal visioDataType As Integer, ByVal Optional IsFormula As Boolean = False)
        AddLoadTimeProcessingItemWithParent(Of UpdateCustomPropertiesLTPItem)(Sub(parent As UpdateCustomPropertiesLTPItem) parent.Children.Add(New UpdateCustomPropertyLTPItem(matchingReference, propertyName, newValue, visioDataType, IsFormula)))
    End Sub

#End Region

#Region "AddLoadTimeProcessingItemWithParent"

    ''' <summary>
    ''' Finds the first top-level item of the container type, or creates one with the parameterless
    ''' constructor the New constraint requires, then passes it to the delegate. As a result the Add
    ''' methods that use it create at most one container per type; a container loaded from the file
    ''' is reused.
    ''' </summary>
    Private Sub AddLoadTimeProcessingItemWithParent(Of parent As {ContainerLTPItem, New})(ByVal newLoadTimeProcessingDelegate As Action(Of parent))

        ' Only the top-level _subItems list is searched, not the children of other containers.
        Dim item As parent = (From itm In _subItems.OfType(Of parent)).FirstOrDefault
        ' The new container is appended before the delegate runs, so a nested call to this method
        ' from inside the delegate finds the same container.
        If item Is Nothing Then
            item = New parent
            _subItems.Add(item)
        End If

        ' Call the delegate to add in the item
        newLoadTimeProcessingDelegate.Invoke(item)

    End Sub

#End Region

#Region "Make Dirty"

    ''' <summary>
    ''' Returns only the first MakeDirtyLTPItem, or Nothing when there is none.
    ''' </summary>
    Function ReadMakeDirty() As MakeDirtyLTPItem
        Return (From itm In _subItems.OfType(Of MakeDirtyLTPItem)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Appends on every call, even though ReadMakeDirty only ever returns the first item.
    ''' </summary>
    Sub AddMakeDirty()
        _subItems.Add(New MakeDirtyLTPItem)
    End Sub

#End Region

#Region "Add Back Button"

    ''' <summary>
    ''' Returns all back-button items, one for each AddBackButton call or matching element loaded
    ''' from the file.
    ''' </summary>
    Function ReadAddBackButtons() As AddBackButtonLTPItem()
        Return ReadLTPItem(Of AddBackButtonLTPItem)()
    End Function

    ''' <summary>
    ''' Position is given as Double coordinates, and each call adds a separate top-level item.
    ''' </summary>
    Sub AddBackButton(ByVal xPos As Double, ByVal yPos As Double, ByVal targetAddress As String, ByVal targetSubAddress As String, ByVal nodeUniqueId As String)
        _subItems.Add(New AddBackButtonLTPItem(xPos, yPos, targetAddress, targetSubAddress, nodeUniqueId))
    End Sub


    ''' <summary>
    ''' Appends a new top-level item on every call; nothing checks whether the same target is
    ''' already set.
    ''' </summary>
    Sub AddSetExternalFileNameCell(ByVal targetAddress As String, ByVal sourceNodeUniqueId As String)
        _subItems.Add(New SetExternalFileNameCellLTPItem(targetAddress, sourceNodeUniqueId))
    End Sub

    Function ReadSetDeliverableTypeCells() As SetDeliverableTypeCellLTPItem()
        Return ReadLTPItem(Of SetDeliverableTypeCellLTPItem)()
    End Function

    ''' <summary>
    ''' Appends on every call; ReadSetDeliverableTypeCells returns all such items.
    ''' </summary>
    Sub AddSetDeliverableTypeCell(ByVal type As String, ByVal sourceDeliverableUniqueId As String)
        _subItems.Add(New SetDeliverableTypeCellLTPItem(type, sourceDeliverableUniqueId))
    End Sub

    Function ReadSetDeliverableParentCells() As SetDeliverableParentCellLTPItem()
        Return ReadLTPItem(Of SetDeliverableParentCellLTPItem)()
    End Function

    ''' <summary>
    ''' Appends on every call; ReadSetDeliverableParentCells returns all such items.
    ''' </summary>
    Sub AddSetDeliverableParentCell(ByVal targetName As String, ByVal sourceDeliverableUniqueId As String)
        _subItems.Add(New SetDeliverableParentCellLTPItem(targetName, sourceDeliverableUniqueId))
    End Sub

#End Region

#Region "Off Page Connectors"

    ''' <summary>
    ''' Queries Children rather than _subItems and returns the first match or Nothing.
    ''' </summary>
    Function ReadOffPageConnectors() As OffPageConnectorsLTPItem
        Return (From itm In Children.OfType(Of OffPageConnectorsLTPItem)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Empties the container before adding the clear entry, so afterwards that entry is its only
    ''' child. For example, a container with three connection entries ends with just one
    ''' ClearOffPageConnectorsLTPItem.
    ''' </summary>
    Sub AddClearOffPageConnectors()

        AddLoadTimeProcessingItemWithParent(Of OffPageConnectorsLTPItem)(Sub(parent As OffPageConnectorsLTPItem)
                                                                             parent.Children.Clear()
                                                                             parent.Children.Add(New ClearOffPageConnectorsLTPItem)
                                                                         End Sub)
    End Sub

    Sub AddOldOffPageConnector(ByVal type As Integer, ByVal label As String, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal uniqueId As String)
        AddLoadTimeProcessingItemWithParent(Of OffPageConnectorsLTPItem)(Sub(parent As OffPageConnectorsLTPItem)
                                                                             ' When parent.HasItems is False,
                                                                             ' AddClearOffPageConnectors runs first. It re-enters
                                                                             ' AddLoadTimeProcessingItemWithParent, finds this
                                                                             ' same container, clears it and adds the clear
                                                                             ' entry, so the old connector is placed right after
                                                                             ' it.
                                                                             If Not parent.HasItems Then
                                                                                 AddClearOffPageConnectors()
                                                                             End If
                                                                             parent.Children.Add(New AddOldOffPageConnectorLTPItem(type, label, hyperlinkAddress, hyperlinkSubAddress, uniqueId))
                                                                         End Sub)

    End Sub

    Sub AddOffPageConnection(ByVal type As Integer, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal hyperlinkDescription As String, ByVal sortByLevel As Boolean, ByVal uniqueId As String)
        AddLoadTimeProcessingItemWithParent(Of OffPageConnectorsLTPItem)(Sub(parent As OffPageConnectorsLTPItem)
                                                                             ' Appended without any clear step; connection
                                                                             ' entries keep the order of the calls.
                                                                             parent.Children.Add(New AddOffPageConnectionLTPItem(type, hyperlinkAddress, hyperlinkSubAddress, hyperlinkDescription, sortByLevel, uniqueId))
                                                                         End Sub)
    End Sub

    Sub AddDeleteOffPageConnection(ByVal type As Integer, ByVal hyperlinkAddress As String, ByVal hyperlinkSubAddress As String, ByVal uniqueId As String)
        AddLoadTimeProcessingItemWithParent(Of OffPageConnectorsLTPItem)(Sub(parent As OffPageConnectorsLTPItem)
                                                                             ' Delete entries share the same container and
                                                                             ' ordering as connection entries added by
                                                                             ' AddOffPageConnection.
                                                                             parent.Children.Add(New DeleteOffPageConnectionLTPItem(type, hyperlinkAddress, hyperlinkSubAddress, uniqueId))
                                                                         End Sub)
    End Sub

    Sub AddClearDeliverableOffPageConnectors(ByVal uniqueId As String)
        AddLoadTimeProcessingItemWithParent(Of OffPageConnectorsLTPItem)(Sub(parent As OffPageConnectorsLTPItem)
                                                                             ' Appends a deliverable-scoped clear entry. Unlike
                                                                             ' AddClearOffPageConnectors, it leaves the
                                                                             ' container's existing children in place.
                                                                             parent.Children.Add(New ClearDeliverableOffPageConnectorsLTPItem(uniqueId))
                                                                         End Sub)
    End Sub
#End Region

#Region "Visio Export"

    Function ReadIsVisioExport() As IsVisioExportLTPItem
        ' Returns the first IsVisioExportLTPItem, or Nothing when there is none.
        Return (From itm In Children.OfType(Of IsVisioExportLTPItem)).FirstOrDefault
    End Function

    Sub AddIsVisioExport()
        ' Appends on every call, so repeated calls leave several items while ReadIsVisioExport
        ' returns only the first.
        _subItems.Add(New IsVisioExportLTPItem)
    End Sub

    Sub AddTranslate(ByVal LTDFile As String, ByVal Language As String)
        ' Each call adds a separate TranslateLTPItem for the given file and language;
        ' ReadTranslate returns all of them.
        _subItems.Add(New TranslateLTPItem(LTDFile, Language))
    End Sub

#End Region


    Public Overrides Function Serialize(ByVal solutionXmlInterface As SolutionXmlFileInterface) As String
        Dim ltpList As New Text.StringBuilder
        ' When HasItems is False the loop is skipped and empty text is returned.
        If Me.HasItems Then
            For Each ltpItem As LoadTimeProcessingItem In Me._subItems
                ' Output is joined in list order with no separator or enclosing element added
                ' here. Each item serializes itself using the same file interface.
                ltpList.Append(ltpItem.Serialize(solutionXmlInterface))
            Next
        End If

        Return ltpList.ToString
    End Function

End Class
