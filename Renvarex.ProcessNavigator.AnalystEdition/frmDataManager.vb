' Dialog that gathers the settings for a data-manager sync set between Visio maps and an Excel
' base file: which maps and folders under the multi-map root, which element properties, level
' scope and filters, sync direction, conflict rule and base file. Create fills the controls for a
' new set, while Edit first loads a DataManager from file, fills the same controls, then checks
' tree nodes whose keys match its saved folders, files and properties. Both trees rely on node
' keys: full paths in tvFolders and "Type:Name:DisplayType" strings in tvwProperties. OK and
' Cancel only hide the form and set bolOK or bolCancel, so the caller reads the public properties
' and functions afterwards.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports System.IO
Imports Renvarex.ProcessNavigator.Common.Helper
Imports System.Collections.ObjectModel

Public Class frmDataManager
#Region "Constants"
    ''' <summary>
    ''' Returned by DisplayNameForVisioDataType for any type outside the five named ones;
    ''' AddChildPropertyNodes then keeps it in the node key but leaves it out of the node text.
    ''' </summary>
    Private Const DATATYPE_DISPLAYNAME_UNKNOWN As String = "Type Not Specified"
#End Region
#Region "Public Properties, Variables, ReadOnly Properties and WriteOnly Properties"
    ''' <summary>
    ''' Set True only by cmdOK_Click after validation passes, as bolCancel is set only by
    ''' cmdCancel_Click; the form is hidden rather than closed so its controls can still be read.
    ''' </summary>
    Public bolOK As Boolean = False
    Public bolCancel As Boolean = False
    ''' <summary>
    ''' Assigned only in Edit, so it stays Nothing for a dialog opened through Create;
    ''' chkIncludeInvisible_CheckedChanged tests this before reapplying saved properties.
    ''' </summary>
    Private mobjDataManager As DataManager
    ''' <summary>
    ''' The getter tests the radio buttons in order; if none is checked the return variable keeps
    ''' the enum's default value. The setter ignores values outside the three cases and leaves the
    ''' radios as they are.
    ''' </summary>
    Public Property SyncDirection() As ProcessNavigatorConstants.enumDMSyncDirection
        Get
            If radBiDirectional.Checked Then
                SyncDirection = ProcessNavigatorConstants.enumDMSyncDirection.trBiDirectional
            ElseIf radToExcelOnly.Checked Then
                SyncDirection = ProcessNavigatorConstants.enumDMSyncDirection.trToExcelOnly
            ElseIf radToVisioOnly.Checked Then
                SyncDirection = ProcessNavigatorConstants.enumDMSyncDirection.trToVisioOnly
            End If
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumDMSyncDirection)
            Select Case value
                Case ProcessNavigatorConstants.enumDMSyncDirection.trBiDirectional
                    radBiDirectional.Checked = True
                Case ProcessNavigatorConstants.enumDMSyncDirection.trToExcelOnly
                    radToExcelOnly.Checked = True
                Case ProcessNavigatorConstants.enumDMSyncDirection.trToVisioOnly
                    radToVisioOnly.Checked = True
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as SyncDirection: the first checked radio decides the value, and an unlisted
    ''' value passed to the setter changes nothing.
    ''' </summary>
    Public Property SyncConflict() As ProcessNavigatorConstants.enumDMSyncConflict
        Get
            If radExcelWins.Checked Then
                SyncConflict = ProcessNavigatorConstants.enumDMSyncConflict.trExcelWins
            ElseIf radVisioWins.Checked Then
                SyncConflict = ProcessNavigatorConstants.enumDMSyncConflict.trVisioWins
            ElseIf radNobodyWinsAndReport.Checked Then
                SyncConflict = ProcessNavigatorConstants.enumDMSyncConflict.trNeitherWinsAndReport
            End If
        End Get
        Set(ByVal value As ProcessNavigatorConstants.enumDMSyncConflict)
            Select Case value
                Case ProcessNavigatorConstants.enumDMSyncConflict.trExcelWins
                    radExcelWins.Checked = True
                Case ProcessNavigatorConstants.enumDMSyncConflict.trNeitherWinsAndReport
                    radNobodyWinsAndReport.Checked = True
                Case ProcessNavigatorConstants.enumDMSyncConflict.trVisioWins
                    radVisioWins.Checked = True
            End Select
        End Set
    End Property
    Private colChosenProperties As Collection(Of String)
    ''' <summary>
    ''' Rebuilds the shared field on each call from the checked third-level nodes of the first two
    ''' roots, which after sorting are "Loaded Properties" and "Properties.xml File"; the tree must
    ''' hold at least two roots or Nodes(1) fails. Each entry is the object type text, a colon, then
    ''' the property node's text, so "Activity" with "Cost:Currency" gives "Activity:Cost:Currency",
    ''' and an XML property with no known type gives "Activity:Owner".
    ''' </summary>
    Public Function ChosenProperties() As Collection(Of String)
        colChosenProperties = New Collection(Of String)
        For intRootIndex As Integer = 0 To 1
            For Each objObjectType As TreeNode In tvwProperties.Nodes(intRootIndex).Nodes
                Dim strObjectType As String = objObjectType.Text
                For Each objProperty As TreeNode In objObjectType.Nodes
                    If objProperty.Checked Then
                        Dim strProperty As String = objProperty.Text
                        ' Built from node text rather than keys; for Loaded Properties nodes the
                        ' text "Name:DisplayType" makes the result equal to the node key.
                        colChosenProperties.Add(strObjectType & ":" & strProperty)
                    End If
                Next
            Next
        Next
        ChosenProperties = colChosenProperties
    End Function
    Public Property EndToEndOnly() As Boolean
        Get
            EndToEndOnly = chkEndToEndTriggers.Checked
        End Get
        Set(ByVal value As Boolean)
            chkEndToEndTriggers.Checked = value
        End Set
    End Property
    Public Property InternalOnly() As Boolean
        Get
            InternalOnly = chkInternal.Checked
        End Get
        Set(ByVal value As Boolean)
            chkInternal.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Kept mutually exclusive with InternalOnly by the two CheckedChanged handlers, though both
    ''' may be unchecked.
    ''' </summary>
    Public Property ExternalOnly() As Boolean
        Get
            ExternalOnly = chkExternal.Checked
        End Get
        Set(ByVal value As Boolean)
            chkExternal.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' The getter trims each line and drops blank ones, so "  Cost ", "" and "Owner" give {"Cost",
    ''' "Owner"}. The setter appends CRLF after each item, and the trailing empty line it leaves is
    ''' dropped again by the getter.
    ''' </summary>
    Public Property SpecificProperties() As Collection(Of String)
        Get
            Dim objSpecificProperties As New Collection(Of String)
            For Each lineInTextBox As String In txtCertainProperties.Lines
                If lineInTextBox.Trim.Length > 0 Then
                   objSpecificProperties.Add(lineInTextBox.Trim)
                End If
            Next
            SpecificProperties = objSpecificProperties
        End Get
        Set(ByVal value As Collection(Of String))
            txtCertainProperties.Clear()
            For Each strProp As String In value
                txtCertainProperties.Text &= strProp & vbCrLf
            Next
        End Set
    End Property
    ''' <summary>
    ''' 0 means all levels and 1 the seabed only; the setter sends any other value to the
    ''' specific-levels radio, so setting 5 and reading back gives 2.
    ''' </summary>
    Public Property LevelScope() As Integer
        Get
            If radAllLevels.Checked Then
                LevelScope = 0
            ElseIf radSeabedOnly.Checked Then
                LevelScope = 1
            Else
                LevelScope = 2
            End If
        End Get
        Set(ByVal value As Integer)
            If value = 0 Then
                radAllLevels.Checked = True
            ElseIf value = 1 Then
                radSeabedOnly.Checked = True
            Else
                radSpecificLevels.Checked = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty collection unless specific levels are chosen; each selected list item goes
    ''' through CInt, so the items must be numeric. The setter selects items by the level's string
    ''' form.
    ''' </summary>
    Public Property ChosenLevels() As Collection(Of Integer)
        Get
            Dim colChosenLevels As New Collection(Of Integer)
            If radSpecificLevels.Checked Then
                For Each objLevel As Object In lbLevels.SelectedItems
                    colChosenLevels.Add(CInt(objLevel))
                Next
            End If
            ChosenLevels = colChosenLevels
        End Get
        Set(ByVal value As Collection(Of Integer))
            lbLevels.SelectedItems.Clear()
            For Each intLevel As Integer In value
                lbLevels.SelectedItems.Add(intLevel.ToString())
            Next
        End Set
    End Property
    Public ReadOnly Property BaseFile() As String
        Get
            BaseFile = txtBaseFile.Text
        End Get
    End Property
    Private colChosenFoldersAndFiles As Collection(Of String)
    ''' <summary>
    ''' Entries are node Names, which PopulateFolderAndFileList sets to full paths. The root node
    ''' adds the multi-map root path only when folders are wanted; children are then walked by
    ''' RecurseCheckedFolders, which writes into the same shared field, so this function must reset
    ''' it first.
    ''' </summary>
    Public Function ChosenFoldersAndFiles(ByVal bolIncludeFolders As Boolean, ByVal bolIncludeFiles As Boolean) As Collection(Of String)
        colChosenFoldersAndFiles = New Collection(Of String)
        If tvFolders.Nodes(0).Checked Then
            'can only check the root folder if include folders flag is true
            If bolIncludeFolders Then
                colChosenFoldersAndFiles.Add(ProcessNavigatorSupport.MultiMapRoot(True))
            End If
        End If
        For Each Node As TreeNode In tvFolders.Nodes(0).Nodes
            RecurseCheckedFolders(Node, bolIncludeFolders, bolIncludeFiles)
        Next
        ChosenFoldersAndFiles = colChosenFoldersAndFiles
    End Function
    ''' <summary>
    ''' A checked node adds its own Name, and its children are visited whether or not it is checked,
    ''' so a checked folder and its checked maps both appear; for example a checked "C:\Maps\A"
    ''' holding a checked "x.vsdx" adds both paths when both flags are True.
    ''' </summary>
    Private Sub RecurseCheckedFolders(ByVal objTreeNode As TreeNode, ByVal bolIncludeFolders As Boolean, ByVal bolIncludeFiles As Boolean)
        If objTreeNode.Checked Then
            ' Files and folders are told apart only by the node text ending in the registered
            ' extension, or in VSDX beside VSDM maps as PopulateFolderAndFileList lists them,
            ' ignoring case. Any other node is treated as a folder.
            Dim strExtension As String = VisioSupport.GetRegisteredVisioDocExtension(False, "")
            If objTreeNode.Text.ToLower.EndsWith(String.Format(".{0}", strExtension.ToLower)) OrElse (strExtension = "VSDM" AndAlso objTreeNode.Text.ToLower.EndsWith(".vsdx")) Then
                If bolIncludeFiles Then
                    colChosenFoldersAndFiles.Add(objTreeNode.Name)
                End If
            Else
                If bolIncludeFolders Then
                    colChosenFoldersAndFiles.Add(objTreeNode.Name)
                End If
            End If
        End If
        For Each Node As TreeNode In objTreeNode.Nodes
            RecurseCheckedFolders(Node, bolIncludeFolders, bolIncludeFiles)
        Next
    End Sub
#End Region
#Region "Private Methods"
    ''' <summary>
    ''' PopulateLoadedPropertiesList clears tvwProperties, so it has to run before
    ''' PopulateXMLPropertiesList or the XML root would be wiped.
    ''' </summary>
    Private Sub PopulateControls()
        'Populate File Scope
        PopulateFolderAndFileList()
        PopulateLoadedPropertiesList()
        PopulateXMLPropertiesList()
        tvwProperties.Sort()
        PopulateConflictAndDirection()
        PopulateBaseFile()
    End Sub
    Private Sub PopulateBaseFile()
        ' The saved registry path is used only while the file still exists; otherwise the template
        ' under the program folder is shown.
        Dim strDefaultBaseFile As String = ProcessNavigatorSupport.ProcessNavigatorFolder & "\Templates and Stencils\Data Manager Base File.xlsx"
        txtBaseFile.Text = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Data Manager Base File", strDefaultBaseFile))
        If Not FileSupport.FileExists(txtBaseFile.Text) Then
            txtBaseFile.Text = strDefaultBaseFile
        End If
    End Sub
    Private Sub PopulateConflictAndDirection()
        ' The conflict group starts disabled and is enabled only for bi-directional sync, matching
        ' radBiDirectional_CheckedChanged.
        grpConflictResolution.Enabled = False
        Select Case gProcessObjects.DMSyncDirection
            Case ProcessNavigatorConstants.enumDMSyncDirection.trBiDirectional
                radBiDirectional.Checked = True
                grpConflictResolution.Enabled = True
            Case ProcessNavigatorConstants.enumDMSyncDirection.trToExcelOnly
                radToExcelOnly.Checked = True
            Case ProcessNavigatorConstants.enumDMSyncDirection.trToVisioOnly
                radToVisioOnly.Checked = True
        End Select
        Select Case gProcessObjects.DMSyncConflict
            Case ProcessNavigatorConstants.enumDMSyncConflict.trExcelWins
                radExcelWins.Checked = True
            Case ProcessNavigatorConstants.enumDMSyncConflict.trVisioWins
                radVisioWins.Checked = True
            Case ProcessNavigatorConstants.enumDMSyncConflict.trNeitherWinsAndReport
                radNobodyWinsAndReport.Checked = True
        End Select
    End Sub
    ''' <summary>
    ''' Key format is "Name:Form:PropertyType". Missing parts stay empty, and any type other than
    ''' the five display names that ChosenProperties saves is shown as "String". For example,
    ''' "Activity:Cost" becomes the node "Activity:Cost:String" under "Activity". The "Loaded
    ''' Properties" root must exist.
    ''' </summary>
    Private Function InsertToLoadedPropertiesList(ByVal strObjectPropertyType As String) As TreeNode
        'This method also takes the key in "Name:Form:PropertyType" format
        'Strips out strobjectname, form and propertytype and inserts into the treeview only if necessary
        Dim objPropertyNode As TreeNode
        Dim objPropertyTypeNode As TreeNode
        ' Parts beyond the third are ignored, and each missing index is caught so that part stays
        ' empty.
        Dim kvpSplat As String() = strObjectPropertyType.Split(":".ToCharArray)
        Dim strObjectName As String = ""
        Dim strForm As String = ""
        Dim strPropertyType As String = ""
        Try : strObjectName = kvpSplat(0) : Catch ex As Exception : End Try
        Try : strForm = kvpSplat(1) : Catch ex As Exception : End Try
        Try : strPropertyType = kvpSplat(2) : Catch ex As Exception : End Try

        objPropertyNode = tvwProperties.Nodes("Loaded Properties")
        If Not objPropertyNode.Nodes.ContainsKey(strObjectName) Then objPropertyNode.Nodes.Add(strObjectName, strObjectName)
        objPropertyTypeNode = objPropertyNode.Nodes(strObjectName)
        Dim strDisplayType As String = "String"
        Select Case strPropertyType
            Case "Boolean", "Currency", "Date", "Duration", "Number" : strDisplayType = strPropertyType
        End Select
        ' The key uses the normalised display type, so "Activity:Cost:Money" is stored and later
        ' found as "Activity:Cost:String"; an existing node is reused instead of being added
        ' twice.
        If Not objPropertyTypeNode.Nodes.ContainsKey(strObjectName & ":" & strForm & ":" & strDisplayType) Then objPropertyTypeNode.Nodes.Add(strObjectName & ":" & strForm & ":" & strDisplayType, strForm & ":" & strDisplayType)
        tvwProperties.Sort()
        ' Looked up by key after sorting so the caller gets the node whether it was just added or
        ' already present, and can check it.
        Return objPropertyTypeNode.Nodes(strObjectName & ":" & strForm & ":" & strDisplayType)
    End Function
    ''' <summary>
    ''' Clears the whole properties tree, including the XML root, so callers must rebuild that root
    ''' afterwards. One child per element type is keyed by ElementTypeString, and properties are
    ''' deduplicated by key, so two Activity elements that each have a Currency property "Cost" give
    ''' a single node "Activity:Cost:Currency" with text "Cost:Currency".
    ''' </summary>
    Private Sub PopulateLoadedPropertiesList()
        tvwProperties.Nodes.Clear()
        Dim objParentLoadedProperties As TreeNode = tvwProperties.Nodes.Add("Loaded Properties", "Loaded Properties")
        Dim objPropertyNode As TreeNode
        For Each objElement As ElementBase In gProcessObjects.AllElements(False, False)
            If Not objParentLoadedProperties.Nodes.ContainsKey(objElement.ElementTypeString) Then objParentLoadedProperties.Nodes.Add(objElement.ElementTypeString, objElement.ElementTypeString)
            objPropertyNode = objParentLoadedProperties.Nodes(objElement.ElementTypeString)
            ' Every element returned by AllElements must be a ShapeBase, or DirectCast throws.
            For Each objProp As [Property] In DirectCast(objElement, ShapeBase).Properties
                If chkIncludeInvisible.Checked Or objProp.Visible Then
                    Dim strDisplayType As String = "String"
                    ' Any data type other than these five is shown as "String".
                    Select Case objProp.VisioDataType
                        Case ProcessNavigatorConstants.enumVisioDataTypes.trBool
                            strDisplayType = "Boolean"
                        Case ProcessNavigatorConstants.enumVisioDataTypes.trCurrency
                            strDisplayType = "Currency"
                        Case ProcessNavigatorConstants.enumVisioDataTypes.trDate
                            strDisplayType = "Date"
                        Case ProcessNavigatorConstants.enumVisioDataTypes.trDuration
                            strDisplayType = "Duration"
                        Case ProcessNavigatorConstants.enumVisioDataTypes.trNumber
                            strDisplayType = "Number"
                    End Select
                    If Not objPropertyNode.Nodes.ContainsKey(objElement.ElementTypeString & ":" & objProp.Name & ":" & strDisplayType) Then objPropertyNode.Nodes.Add(objElement.ElementTypeString & ":" & objProp.Name & ":" & strDisplayType, objProp.Name & ":" & strDisplayType)
                End If
            Next
        Next
        tvwProperties.Sort()
    End Sub

    ''' <summary>
    ''' Adds one object-type node, then one child for every property, since the FindProperties
    ''' predicate accepts all. The key always has three parts, while the text drops the type when it
    ''' is unknown: a property "Owner" of unknown type gets key "Activity:Owner:Type Not Specified"
    ''' and text "Owner", which ChosenProperties turns into "Activity:Owner".
    ''' </summary>
    Private Sub AddChildPropertyNodes(ByVal propertiesXMLTreeViewNode As TreeNode, ByVal name As String, ByVal entities As DataAccess.Entities.Properties.Entities)
        Dim objParentProperty As TreeNode = propertiesXMLTreeViewNode.Nodes.Add(name, name)
        For Each kvpNameTypeName As KeyValuePair(Of String, String) In entities.FindProperties(Function(p As DataAccess.Entities.Properties.Property) (True)).Select(
            Function(p As DataAccess.Entities.Properties.Property)
                Dim visioDisplayType As String = DisplayNameForVisioDataType(p.VisioDataType)
                Dim strPropName As String = p.Name
                If String.Compare(visioDisplayType, DATATYPE_DISPLAYNAME_UNKNOWN, True) <> 0 Then strPropName &= ":" & visioDisplayType
                Return New KeyValuePair(Of String, String)(String.Format("{0}:{1}:{2}", name, p.Name, visioDisplayType), strPropName)
            End Function)
            objParentProperty.Nodes.Add(kvpNameTypeName.Key, kvpNameTypeName.Value)
        Next
    End Sub

    Private Function DisplayNameForVisioDataType(ByVal visioDataType As Renvarex.DataAccess.Entities.Properties.VisioDataType) As String
        Select Case visioDataType
            Case DataAccess.Entities.Properties.VisioDataType.Bool, DataAccess.Entities.Properties.VisioDataType.Currency, DataAccess.Entities.Properties.VisioDataType.Date, DataAccess.Entities.Properties.VisioDataType.Duration, DataAccess.Entities.Properties.VisioDataType.Number
                ' This is the enum member name, such as "Currency" or "Date"; RecurseNodeAndCheck
                ' compares it with the Loaded Properties keys ignoring case.
                Return visioDataType.ToString
            Case Else
                Return DATATYPE_DISPLAYNAME_UNKNOWN
        End Select
    End Function

    ''' <summary>
    ''' Adds the XML root by text only, with no key, and never clears the tree, so each call appends
    ''' another root; it is always run straight after PopulateLoadedPropertiesList. The properties
    ''' come from a DataAccess.Properties object for the three object types Activity, Deliverable
    ''' and Node.
    ''' </summary>
    Private Sub PopulateXMLPropertiesList()
        'Fill in the tree using Caption and Value
        Dim propertiesXMLTreeViewNode As TreeNode = tvwProperties.Nodes.Add("Properties.xml File")
        Dim properties = New DataAccess.Properties

        'Property Metric Changes
        Dim metricsEnabled As Boolean = CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False), Boolean)

        ' Process metric properties are merged into the same object before the nodes are built
        ' only when the registry flag is set; the flag defaults to False.
        If metricsEnabled Then
            Dim metrics As New DataAccess.ProcessMetrics
            metrics.CombineInto(properties)
        End If

        AddChildPropertyNodes(propertiesXMLTreeViewNode, "Activity", properties.ActivityProperties)
        AddChildPropertyNodes(propertiesXMLTreeViewNode, "Deliverable", properties.DeliverableProperties)
        AddChildPropertyNodes(propertiesXMLTreeViewNode, "Node", properties.NodeProperties)
    End Sub

    Private Sub AddChildNodes(ByVal objTreeViewParent As TreeNode, ByVal encPropertyDescriptors As Encyclopaedia)
        For Each objProperty As PropertyDescriptor In encPropertyDescriptors
            Dim propertyNode As TreeNode = objTreeViewParent.Nodes.Add(objProperty.ToString)
            propertyNode.Tag = objProperty.Name
        Next
    End Sub
    Private Sub PopulateFolderAndFileList()
        'Get the Vdxs in each folder
        Dim objParentFolder As TreeNode = tvFolders.Nodes.Add(ProcessNavigatorSupport.MultiMapRoot(True), "Multi-Map Root")
        'Get Document Extension in use for Process Navigator
        Dim arrFiles() As String = Directory.GetFiles(ProcessNavigatorSupport.MultiMapRoot(True)).Where(Function(f) f.EndsWith(VisioSupport.GetRegisteredVisioDocExtension(True, ""), StringComparison.OrdinalIgnoreCase)).ToArray
        Dim intFirstNewLength As Integer = arrFiles.Length
        'If the selected doc extension is .vsdm we need to include vsdx files in the rootfolder
        If VisioSupport.GetRegisteredVisioDocExtension(False, "") = "VSDM" Then
            Dim arrFilesVsdx() As String
            arrFilesVsdx = Directory.GetFiles(ProcessNavigatorSupport.MultiMapRoot(True)).Where(Function(f) f.EndsWith(".VSDX", StringComparison.OrdinalIgnoreCase)).ToArray
            'Redimension the original array
            Array.Resize(arrFiles, intFirstNewLength + arrFilesVsdx.Length)
            arrFilesVsdx.CopyTo(arrFiles, intFirstNewLength)
        End If
        Array.Sort(arrFiles)
        For Each drawing As String In arrFiles
            Dim objTreeNode As TreeNode = objParentFolder.Nodes.Add(drawing, FileSupport.GetFileName(drawing))
        Next
        For Each folder As String In Directory.GetDirectories(ProcessNavigatorSupport.MultiMapRoot(True))
            RecursePopulateFolderAndFileList(objParentFolder, folder)
        Next
        tvFolders.ExpandAll()
    End Sub
    ''' <summary>
    ''' Pushes a node's checked state down to every descendant, depth first. Each assignment raises
    ''' AfterCheck again, which the callers' static flags absorb.
    ''' </summary>
    Private Sub ChangeChildTreeNodeCheckState(ByVal objTreeNode As TreeNode)
        For Each NodeChild As TreeNode In objTreeNode.Nodes
            NodeChild.Checked = objTreeNode.Checked
            ChangeChildTreeNodeCheckState(NodeChild)
        Next
    End Sub

    ''' <summary>
    ''' Each folder node is keyed by its full path and shows only its last segment, so
    ''' "C:\Maps\Sales\East" appears as "East". Any failure is reported and stops that folder's
    ''' branch while its siblings continue.
    ''' </summary>
    Private Sub RecursePopulateFolderAndFileList(ByVal objTreeViewParent As TreeNode, ByVal strRootFolder As String)
        Try
            Dim arrSubFolders() As String = Directory.GetDirectories(strRootFolder)
            Dim strName As String = strRootFolder.Split("\"c)(strRootFolder.Split("\"c).GetUpperBound(0))
            Dim objTreeNode As TreeNode = objTreeViewParent.Nodes.Add(strRootFolder, strName)
            Dim arrFiles() As String = Directory.GetFiles(strRootFolder).Where(Function(f) f.EndsWith(VisioSupport.GetRegisteredVisioDocExtension(True, ""), StringComparison.OrdinalIgnoreCase)).ToArray
            Array.Sort(arrFiles)
            For Each drawing As String In arrFiles
                Dim objChildNode As TreeNode = objTreeNode.Nodes.Add(drawing, FileSupport.GetFileName(drawing))
            Next
            For Each strSubFolder As String In Directory.GetDirectories(strRootFolder)
                RecursePopulateFolderAndFileList(objTreeNode, strSubFolder)
            Next
        Catch ex As Exception
            gEventProgress.RaiseAnticipatedExceptionFromString("Cannot synchronise maps in " & strRootFolder, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only user actions cascade a check to children; changes made by code arrive with
    ''' TreeViewAction.Unknown and are ignored, so checks set by RecurseNodeAndCheck during Edit do
    ''' not spread. Unlike the properties tree, parents are never updated here.
    ''' </summary>
    Private Sub tvFolders_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFolders.AfterCheck
        Static bolChangingTreeFromCode As Boolean

        Dim objTreeNode As TreeNode = e.Node
        Dim bolChecked As Boolean = objTreeNode.Checked
        Select Case e.Action
            Case TreeViewAction.Unknown

            Case Else
                If Not bolChangingTreeFromCode Then
                    bolChangingTreeFromCode = True
                    ChangeChildTreeNodeCheckState(objTreeNode)
                    bolChangingTreeFromCode = False
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Walks up every ancestor. Unchecking unchecks all of them. Checking checks an ancestor only
    ''' when all its direct children are checked; once an unchecked child is found the flag is never
    ''' reset, so no higher ancestor is checked either. Checking the last open property under
    ''' "Activity" checks "Activity", then the root if all its type nodes are checked.
    ''' </summary>
    Private Sub InvestigateAndChangeParentTreeNodeCheckState(ByVal objTreeNode As TreeNode)
        Dim bolChecked As Boolean = objTreeNode.Checked
        Dim bolMatchFound As Boolean
        Do While Not objTreeNode Is Nothing
            objTreeNode = objTreeNode.Parent
            If Not objTreeNode Is Nothing Then
                If bolChecked Then
                    For x As Integer = 0 To objTreeNode.GetNodeCount(False) - 1
                        Dim objChildNode As TreeNode = objTreeNode.Nodes(x)
                        If Not objChildNode Is Nothing Then
                            If Not objChildNode.Checked Then bolMatchFound = True
                        End If
                    Next
                    If Not bolMatchFound Then
                        objTreeNode.Checked = bolChecked
                    End If
                Else
                    objTreeNode.Checked = bolChecked
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Unlike the folders tree, this reacts to changes from code as well, so nodes checked by
    ''' SetObjectsAndProperties also cascade down and up. The static flag stops the nested
    ''' AfterCheck events from repeating the cascade.
    ''' </summary>
    Private Sub tvwProperties_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwProperties.AfterCheck
        Static bolChangingTreeFromCode As Boolean
        Dim objTreeNode As TreeNode = e.Node
        Dim bolChecked As Boolean = objTreeNode.Checked
        If Not bolChangingTreeFromCode Then
            bolChangingTreeFromCode = True
            ChangeChildTreeNodeCheckState(objTreeNode)
            InvestigateAndChangeParentTreeNodeCheckState(objTreeNode)
            bolChangingTreeFromCode = False
        End If
    End Sub
    
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim strProblem As String
            ' Both lists are rebuilt on each call; strProblem stays Nothing unless one of the
            ' three checks fails.
            If ChosenFoldersAndFiles(True, True).Count = 0 And ChosenProperties.Count = 0 Then
                strProblem = "Please select at least one file or folder and at least one Property for the sync set."
            ElseIf ChosenProperties.Count = 0 Then
                strProblem = "Please select at least one Property for the sync set."

            ElseIf ChosenFoldersAndFiles(True, True).Count = 0 Then
                strProblem = "Please select at least one file or folder for the sync set."
            End If
            If Not strProblem Is Nothing Then
                gEventProgress.ReportEvent(strProblem, ProcessNavigatorConstants.enumMessageType.trException)
            Else
                ' On success the direction and conflict choices go to the shared process objects
                ' and the base file to the registry, which PopulateBaseFile reads next time.
                Me.Hide()
                bolOK = True
                gProcessObjects.DMSyncDirection = Me.SyncDirection
                gProcessObjects.DMSyncConflict = Me.SyncConflict
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Data Manager Base File", txtBaseFile.Text)
            End If
        Catch ex As Exception
            gEventProgress.RaiseUnanticipatedException("An Unexpected error occurred creating the Data Manager", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Nothing is saved here; the caller sees bolCancel and leaves bolOK False.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
        bolCancel = True
    End Sub
    Private Sub radBiDirectional_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radBiDirectional.CheckedChanged
        If radBiDirectional.Checked Then grpConflictResolution.Enabled = True Else grpConflictResolution.Enabled = False
    End Sub
    ''' <summary>
    ''' A save dialog allows naming a base file that does not exist yet. It starts in the last
    ''' single-Excel export folder from the registry, or GetDefaultExcelFolder, and updates the text
    ''' box only when the user confirms.
    ''' </summary>
    Private Sub cmdBaseFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBaseFileBrowse.Click
        Dim dlgSingleFile As New SaveFileDialog
        With dlgSingleFile
            .Title = "Specify Excel Base File"
            .DefaultExt = "" 'Means the default from the Filter in Excel format is appended if the user does not specify another
            ' value
            .Filter = "Microsoft Excel 2007/2010 xlsx|*.xlsx|Microsoft Excel 2003 xls|*.xls"
            .OverwritePrompt = False 'This allows the user to specify an overwrite.
            .FileName = ""
            Dim strPath As String = CStr(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last Export To Single Excel Path", GetDefaultExcelFolder()))
            .InitialDirectory = strPath
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtBaseFile.Text = dlgSingleFile.FileName
            End If
        End With
    End Sub
#End Region

#Region "Public Methods - Creation and Editing"
    ''' <summary>
    ''' Fills the controls for a new sync set; mobjDataManager stays Nothing.
    ''' </summary>
    Public Sub Create()
        PopulateControls()
    End Sub
    ''' <summary>
    ''' Returns False and leaves the controls empty if loading the file throws. Otherwise the
    ''' controls are built first so that saved folders, files and properties can be matched to node
    ''' keys before the scalar settings are applied.
    ''' </summary>
    Public Function Edit(ByVal strFileName As String) As Boolean
        mobjDataManager = New DataManager(strFileName)
        Dim bolIsOK As Boolean = True
        Try
            mobjDataManager.Edit()
        Catch ex As Exception
            bolIsOK = False
        End Try
        If bolIsOK Then
            PopulateControls()
            tvwProperties.ExpandAll()
            For Each strChild As String In mobjDataManager.ChosenFolders
                RecurseNodeAndCheck(strChild, tvFolders.Nodes(0))
            Next
            For Each strChildFile As String In mobjDataManager.ChosenFiles
                RecurseNodeAndCheck(strChildFile, tvFolders.Nodes(0))
            Next
            SetObjectsAndProperties()
            Me.LevelScope = mobjDataManager.LevelScope
            Me.ChosenLevels = mobjDataManager.ChosenLevels
            Me.EndToEndOnly = mobjDataManager.EndToEndOnly
            Me.InternalOnly = mobjDataManager.InternalOnly
            Me.ExternalOnly = mobjDataManager.ExternalOnly
            Me.SpecificProperties = mobjDataManager.SpecificProperties
            Me.SyncConflict = mobjDataManager.SyncConflict
            ' Set after SyncConflict; changing the direction radio fires
            ' radBiDirectional_CheckedChanged, which enables or disables the conflict group to
            ' match.
            Me.SyncDirection = mobjDataManager.SyncDirection
            ' Replaces the registry value that PopulateBaseFile showed with the one saved in the
            ' data manager.
            txtBaseFile.Text = mobjDataManager.BaseFile
        End If
        Edit = bolIsOK
    End Function
    ''' <summary>
    ''' Depth-first search that compares node Names ignoring case, so "c:\maps\a.vsdx" matches a
    ''' node named "C:\Maps\A.vsdx". Only the first match is checked, and True is returned so the
    ''' callers up the recursion stop searching their remaining children.
    ''' </summary>
    Private Function RecurseNodeAndCheck(ByVal strKeyToMatch As String, ByVal tvRoot As TreeNode) As Boolean
        Dim bolFound As Boolean = False
        If tvRoot.Name.ToLower = strKeyToMatch.ToLower Then
            tvRoot.Checked = True
            bolFound = True 'Means parent should stop checking her siblings because I've found the node she's interested in !
        Else
            For Each node As TreeNode In tvRoot.Nodes
                bolFound = RecurseNodeAndCheck(strKeyToMatch, node)
                If bolFound Then
                    Exit For
                End If
            Next
        End If
        RecurseNodeAndCheck = bolFound
    End Function

#End Region
    Private Sub radSpecificLevels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSpecificLevels.CheckedChanged
        If radSpecificLevels.Checked Then
            lbLevels.Enabled = True
        Else
            lbLevels.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Unchecking the other box fires its handler, which does nothing because that box is now
    ''' unchecked.
    ''' </summary>
    Private Sub chkExternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExternal.CheckedChanged
        If chkExternal.Checked Then chkInternal.Checked = False
    End Sub
    Private Sub chkInternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInternal.CheckedChanged
        If chkInternal.Checked Then chkExternal.Checked = False
    End Sub
    ''' <summary>
    ''' Rebuilding clears every check in the properties tree; only a loaded data manager's saved
    ''' properties are put back, after which the tree is sorted again.
    ''' </summary>
    Private Sub chkIncludeInvisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeInvisible.CheckedChanged
        PopulateLoadedPropertiesList()
        PopulateXMLPropertiesList()
        'Make sure the nodes in the dialog concur with those in the datamanager
        If Not mobjDataManager Is Nothing Then
            SetObjectsAndProperties()
        End If
        tvwProperties.Sort()
    End Sub
    ''' <summary>
    ''' Entries containing ":text:" in any case are skipped. Every root is searched, so a key
    ''' present under both roots is checked in both; a saved property with no matching node is added
    ''' under Loaded Properties and checked, which also triggers the cascade in
    ''' tvwProperties_AfterCheck.
    ''' </summary>
    Private Sub SetObjectsAndProperties()
        For Each strProp As String In mobjDataManager.ChosenProperties
            If Not strProp.ToLower.Contains(":text:") Then
                Dim bolFound As Boolean = False
                For Each node As TreeNode In tvwProperties.Nodes
                    If RecurseNodeAndCheck(strProp, node) Then bolFound = True
                Next
                If Not bolFound Then InsertToLoadedPropertiesList(strProp).Checked = True
            End If
        Next
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trDataManager, True)
    End Sub
End Class
