Imports System.Drawing
Imports System.Web
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.FileSupport
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper

Public Class Activity
    Inherits VariableConnectionPointsElementBase
#Region "Constants"
    ''' <summary>
    ''' Names of the sub-shapes of the Activity master group. They are used both to look up
    ''' sub-shapes and to name the shapes found by geometry.
    ''' </summary>
    Private Const c_mstrMainShapeName As String = "MainShape"
    Private Const c_mstrIDShapeName As String = "IDShape"
    Private Const c_mstrLevelShapeName As String = "LevelShape"
    Private Const c_mstrResponsibilityShapeName As String = "ResponsibilityShape"
    Private Const c_mstrIDAndLevelContainerShapeName As String = "IDAndLevelContainerShape"

    Private Const c_mstrActivityVersion2_6_0 As String = "2.6.0"
    Private Const c_mstrActivityVersion2_6_1 As String = "2.6.1"
    Private Const c_mstrActivityVersion2_7_0 As String = "2.7.0"
    Private Const c_mstrActivityVersion2_8_1 As String = "2.8.1"
    Private Const c_mstrActivityVersion2_8_3 As String = "2.8.3"
    Private Const c_mstrActivityVersion2_9_1 As String = "2.9.1"
    Private Const c_mstrActivityVersion2_9_2 As String = "2.9.2"
    Private Const c_mstrActivityVersion2_9_3 As String = "2.9.3"
    Private Const c_mstrActivityVersion2_10_0 As String = "2.10.0"
    Private Const c_mstrActivityVersion2_10_1 As String = "2.10.1"
    Private Const c_mstrActivityVersion2_11_0 As String = "2.11.0"
    Private Const c_mstrActivityVersion2_11_1 As String = "2.11.1"
    Private Const c_mstrActivityVersion2_11_2 As String = "2.11.2"
    Private Const c_mstrActivityVersion2_12_0 As String = "2.12.0"
    Private Const c_mstrActivityVersion2_12_1 As String = "2.12.1"
    Private Const c_mstrActivityVersion2_13_0 As String = "2.13.0"
    Private Const c_mstrActivityVersion2_13_1 As String = "2.13.1"
    Private Const c_mstrActivityVersion2_13_2 As String = "2.13.2"
    Private Const c_mstrActivityVersion2_13_3 As String = "2.13.3"
    Private Const c_mstrActivityVersion2_14_0 As String = "2.14.0"
#End Region

#Region "Private Member Variables"

    'The objects that the Activity uses to store it's Supplier Deliverable list
    Private mencIDEFControls As Encyclopaedia
    Private mencIDEFInputs As Encyclopaedia
    Private mencIDEFMechanisms As Encyclopaedia
    Private mencInputActivities As Encyclopaedia
    Private mencOutputActivities As Encyclopaedia
    Private mencOutputs As Encyclopaedia
    Private mencRSI As Encyclopaedia

    ''' <summary>
    ''' Each flag becomes True once the matching list has been rebuilt from the Visio shape, and
    ''' stays True until cleared.
    ''' </summary>
    Private mblnCalledOutputs As Boolean
    Private mblnCalledIDEFControls As Boolean
    Private mblnCalledIDEFInputs As Boolean
    Private mblnCalledIDEFMechanisms As Boolean
    Private mblnCalledInputActivities As Boolean
    Private mblnCalledOutputActivities As Boolean
    Private mblnCalledRSI As Boolean
    ''' <summary>
    ''' PageRank recalculates only while this field holds -1.
    ''' </summary>
    Private mintPageRank As Integer

    Private mbolInLoopTest As Boolean
    ''' <summary>
    ''' Set while a PageRank calculation is in progress; see PageRank.
    ''' </summary>
    Private mbolInPageRankCalculation As Boolean = False

    'Cache of all the outputs (Deliverables and Activities) of the Activity
    Private mcolOutputsAll As Collection

    'This variable is used to ensure we add an activity to the list of seen activities once only per PN spreadsheet export
    Private mlngObjectID As Integer
    Private mblnWrittenToXml As Boolean

#End Region

    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        MyBase.New(objContainingMapPage)

        ' Class_Initialize_Renamed raises ActivityAdded before UniqueID and Properties are
        ' assigned, so handlers of that event cannot rely on either.
        Class_Initialize_Renamed()

        'Initialise the Unique ID
        Me.UniqueID = strUniqueID

        'Create the Properties object for this activity
        mobjProperties = New Properties(Me)


    End Sub


    ''' <summary>
    ''' Loads the relation lists from solution XML, and any list whose tag is missing stays empty.
    ''' This constructor does not run Upgrade.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeActivity As XmlNode, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        MyBase.New(xmlnodeActivity, objContainingMapPage)

        Class_Initialize_Renamed()

        'Namespace manager for the current XmlNode - used to locate and select Visio-namespaced children.
        Dim xmlnodeChild As XmlNode
        ' The "visio" prefix is bound to the activity element's own namespace, so the child tags
        ' are found in whatever namespace that element uses.
        Dim xnmgr As New XmlNamespaceManager(xmlnodeActivity.OwnerDocument.NameTable)
        xnmgr.AddNamespace("visio", xmlnodeActivity.NamespaceURI)

        'Retrieve the Activity's IDEFControls (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strIDEFControlsTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseIDEFControlsFromSolutionXML(xmlnodeChild)
        End If

        'Retrieve the Activity's IDEFInputs (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strIDEFInputsTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseIDEFInputsFromSolutionXML(xmlnodeChild)
        End If

        'Retrieve the Activity's InputActivities (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strInputActivitiesTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseInputActivitiesFromSolutionXML(xmlnodeChild)
        End If

        'Retrieve the Activity's IDEFMechanisms (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strIDEFMechanismsTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseIDEFMechanismsFromSolutionXML(xmlnodeChild)

        End If

        'Retrieve the Activity's OutputActivities (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strOutputActivitiesTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseOutputActivitiesFromSolutionXML(xmlnodeChild)
        End If

        'Retrieve the Activity's Outputs (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strOutputsTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseOutputsFromSolutionXML(xmlnodeChild)
        End If

        'Retrieve the Activity's RightSideInputs (Version 2.0.0 onwards)
        xmlnodeChild = xmlnodeActivity.SelectSingleNode(UseVisioXMLNamespace(c_strRightSideInputsTagName), xnmgr)
        If xmlnodeChild IsNot Nothing Then
            InitialiseRightSideInputsFromSolutionXML(xmlnodeChild)
        End If

        'Ensure that any child activities in an EBP converted PN release 2 file
        'are mapped to the correct Style (Generic Child Activity) - failure to do so will result in
        'their not being correctly matched to the existing child activity in the V3 model
        If Me.Style Is Nothing Then Me.Style = c_strActivityTagName

        InitialiseHyperlinkCache()

    End Sub

    ''' <summary>
    ''' Builds the activity from a Visio shape. The upgrade runs only when blnEnableUpgrade is True,
    ''' and only after the hyperlink cache has been filled.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)

        MyBase.New(shpArg, objContainingMapPage)

        Class_Initialize_Renamed()

        'Initialise the Hyperlink string caches
        InitialiseHyperlinkCache()

        'This may result in the upgrading of the shape
        If blnEnableUpgrade Then Upgrade()

    End Sub

    ''' <summary>
    ''' Built against a map rather than a map page; neither the hyperlink cache nor the upgrade runs
    ''' here.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Visio.Shape, ByVal objParentMap As Map)

        MyBase.New(shpArg, objParentMap)

        Class_Initialize_Renamed()

    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' A GUID already present is ignored; the GUID serves as both key and value.
    ''' </summary>
    Public Sub AddIDEFControl(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value

        If Not mencIDEFControls.Contains(strGUID) Then
            'Add the shape to the local collection
            mencIDEFControls.Add(strGUID, strGUID)
        End If

    End Sub

    Public Sub AddIDEFMechanism(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value

        If Not mencIDEFMechanisms.Contains(strGUID) Then
            'Add the shape to the local collection
            mencIDEFMechanisms.Add(strGUID, strGUID)

        End If

    End Sub

    Public Sub AddIDEFInput(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value
        If Not mencIDEFInputs.Contains(strGUID) Then
            'Add the shape to the local collection
            mencIDEFInputs.Add(strGUID, strGUID)
        End If

    End Sub

    Public Sub AddInputActivity(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value

        If Not mencInputActivities.Contains(strGUID) Then
            'Add the shape to the local collection
            mencInputActivities.Add(strGUID, strGUID)

        End If

    End Sub

    Public Sub AddOutputActivity(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value

        If Not mencOutputActivities.Contains(strGUID) Then
            'Add the shape to the local collection
            mencOutputActivities.Add(strGUID, strGUID)

        End If

    End Sub

    Public Sub AddOutput(ByVal strGUID As String)

        'Sub Description:-  Adds GUID to Collection as Key
        'object as Value
        Try
            ' A repeated GUID raises ArgumentException and is ignored; any other exception is
            ' rethrown.
            mencOutputs.Add(strGUID, strGUID)
        Catch ex As ArgumentException
            'Already on the list of Outputs
        Catch x As Exception
            Throw x
        End Try
    End Sub

    ''' <summary>
    ''' Draws a connector from the deliverable's right side to the activity's top, with a single pin
    ''' point at each end. Mechanisms use the activity's bottom, and plain inputs its left side.
    ''' </summary>
    Public Sub ConnectIDEFControl(ByVal objDeliverable As Deliverable)
        'Sub description: Connects objDeliverable as an IDEF Control to
        'the current Activity
        ConnectInput(objDeliverable, _
                     strConnectorStyle:="Dynamic Connector", _
                     strConnectorText:=String.Empty, _
                     intSourceEdge:=ShapeSides.ssRight, _
                     intSourcePinPoint:=1, _
                     intSourceNumberOfPinPoints:=1, _
                     intTargetEdge:=ShapeSides.sstop, _
                     intTargetPinPoint:=1, _
                     intTargetNumberOfPinPoints:=1)

    End Sub

    Public Sub ConnectIDEFMechanism(ByVal objDeliverable As Deliverable)
        'Sub description: Connects objDeliverable as an IDEF Mechanism to
        'the current Activity

        ConnectInput(objDeliverable, _
                     strConnectorStyle:="Dynamic Connector", _
                     strConnectorText:=String.Empty, _
                     intSourceEdge:=ShapeSides.ssRight, _
                     intSourcePinPoint:=1, _
                     intSourceNumberOfPinPoints:=1, _
                     intTargetEdge:=ShapeSides.ssBottom, _
                     intTargetPinPoint:=1, _
                     intTargetNumberOfPinPoints:=1)

    End Sub

    Public Sub ConnectIDEFInput(ByVal objDeliverable As Deliverable)

        'Sub description: Connects objDeliverable as an IDEF Input to
        'the current Activity
        ConnectInput(objDeliverable)
    End Sub

    ''' <summary>
    ''' Default for every input: a Dynamic Connector with no text, running from the source's right
    ''' side to this activity's left side.
    ''' </summary>
    Public Overloads Sub ConnectInput(ByVal objVariableConXPointElement As VariableConnectionPointsElementBase)
        'Sub description: Connects objVariableConXPointElement as an input to
        'the current Activity
        ConnectInput(objVariableConXPointElement, _
                     strConnectorStyle:="Dynamic Connector", _
                     strConnectorText:=String.Empty, _
                     intSourceEdge:=ShapeSides.ssRight, _
                     intSourcePinPoint:=1, _
                     intSourceNumberOfPinPoints:=1, _
                     intTargetEdge:=ShapeSides.ssLeft, _
                     intTargetPinPoint:=1, _
                     intTargetNumberOfPinPoints:=1)
    End Sub

    Public Overloads Sub ConnectInput(ByVal objVariableConXPointElement As VariableConnectionPointsElementBase, _
                                      ByVal strConnectorStyle As String, _
                                      ByVal strConnectorText As String, _
                                      ByVal intSourceEdge As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, _
                                      ByVal intSourcePinPoint As Integer, _
                                      ByVal intSourceNumberOfPinPoints As Integer, _
                                      ByVal intTargetEdge As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, _
                                      ByVal intTargetPinPoint As Integer, _
                                      ByVal intTargetNumberOfPinPoints As Integer)
        'Sub description:-  Connects objVariableConXPointElement as an input to
        'the current Activity

        Call ConnectElement(strConnectorStyle, strConnectorText, objVariableConXPointElement, intSourceEdge, _
                            intSourcePinPoint, intSourceNumberOfPinPoints, Me, _
                            intTargetEdge, intTargetPinPoint, intTargetNumberOfPinPoints)


    End Sub

    ''' <summary>
    ''' Default for every output: the same connector, running from this activity's right side to the
    ''' target's left side.
    ''' </summary>
    Public Overloads Sub ConnectOutput(ByVal objVariableConXPointElement As VariableConnectionPointsElementBase)
        'Sub description:-  Connects objVariableConXPointElement as an output of
        'the current Activity

        ConnectOutput(objVariableConXPointElement, _
                      strConnectorStyle:="Dynamic Connector", _
                      strConnectorText:=String.Empty, _
                      intSourceEdge:=ShapeSides.ssRight, _
                      intSourcePinPoint:=1, _
                      intSourceNumberOfPinPoints:=1, _
                      intTargetEdge:=ShapeSides.ssLeft, _
                      intTargetPinPoint:=1, _
                      intTargetNumberOfPinPoints:=1)

    End Sub

    Public Overloads Sub ConnectOutput(ByVal objVariableConXPointElement As VariableConnectionPointsElementBase, _
                                       ByVal strConnectorStyle As String, _
                                       ByVal strConnectorText As String, _
                                       ByVal intSourceEdge As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, _
                                       ByVal intSourcePinPoint As Integer, _
                                       ByVal intSourceNumberOfPinPoints As Integer, _
                                       ByVal intTargetEdge As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, _
                                       ByVal intTargetPinPoint As Integer, _
                                       ByVal intTargetNumberOfPinPoints As Integer)
        'Sub description:-  Connects objVariableConXPointElement as an output of
        'the current Activity
        Call ConnectElement(strConnectorStyle, strConnectorText, Me, intSourceEdge, intSourcePinPoint, intSourceNumberOfPinPoints, _
                     objVariableConXPointElement, intTargetEdge, intTargetPinPoint, intTargetNumberOfPinPoints)

    End Sub

    ''' <summary>
    ''' ShapeNone removes input connectors from the deliverable on any side; the IDEF and right-side
    ''' variants remove only those glued on their own side.
    ''' </summary>
    Public Sub DisconnectInput(ByVal objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects input connections from objDeliverable

        DisconnectShape(objDeliverable, ConnectionDirection.Input, ShapeSides.ssAll, True)

    End Sub

    Public Sub DisconnectIDEFInput(ByVal objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects input connections from objDeliverable (an IDEF Input)
        DisconnectShape(objDeliverable, ConnectionDirection.Input, ShapeSides.ssLeft, True)
    End Sub

    Public Sub DisconnectIDEFControl(ByRef objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects input connections from objDeliverable (an IDEF Control)
        DisconnectShape(objDeliverable, ConnectionDirection.Input, ShapeSides.sstop, True)
    End Sub

    Public Sub DisconnectIDEFMechanism(ByRef objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects input connections from objDeliverable (an IDEF Mechanism)
        DisconnectShape(objDeliverable, ConnectionDirection.Input, ShapeSides.ssBottom, True)
    End Sub

    Public Sub DisconnectOutput(ByRef objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects output connections to objDeliverable
        DisconnectShape(objDeliverable, ConnectionDirection.Output, ShapeSides.ssAll, True)
    End Sub


    Public Sub DisconnectRightSideInput(ByRef objDeliverable As Deliverable)
        'Sub Description:-
        'This sub disconnects input connections from objDeliverable (a Right Side Input)
        DisconnectShape(objDeliverable, ConnectionDirection.Input, ShapeSides.ssRight, True)
    End Sub

    Private Sub DisconnectShape(ByVal target As ShapeBase, Optional ByVal direction As ConnectionDirection? = Nothing, Optional ByVal side As ShapeSides = ShapeSides.ssAll, Optional ByVal deselectAll As Boolean = True)
        Dim objConnect As Visio.Connect = Nothing
        Dim objDestinationConnect As Visio.Connect = Nothing
        Dim objDestinationShape As Visio.Shape = Nothing
        Dim objShape As Visio.Shape = Nothing
        Dim objConnects As Visio.Connects = Nothing
        Dim objFromConnects As Visio.Connects = Me.Source.FromConnects
        Dim intLoop As Short
        Dim intCounter As Short
        Dim blnConnectionDeleted As Boolean = False

        'Loop backwards through the FromConnects of the Activity shape
        For intLoop = CShort(objFromConnects.Count) To 1 Step -1
            ' The loop runs from the last Connect down because DeleteShape removes the connector
            ' and, with it, its entries in FromConnects. Counting upward would shift later entries
            ' into slots already visited, and they would be skipped.
            objConnect = objFromConnects.Item(intLoop)
            ' When direction is Nothing, both nullable comparisons yield Nothing and the If treats
            ' that as False. No connector is then removed, and only the deselect below runs.
            If (direction = ConnectionDirection.Output AndAlso objConnect.FromPart = CInt(Visio.VisFromParts.visBegin)) _
                        OrElse (direction = ConnectionDirection.Input AndAlso objConnect.FromPart = CInt(Visio.VisFromParts.visEnd)) Then
                ' For a glue to a connection point, ToPart is 100 plus the row index, so
                ' subtracting 100 gives the row GetShapeSide expects; for example, ToPart 103 is
                ' row 3. ShapeNone skips the side test and accepts any side.
                If side = ShapeSides.ssAll OrElse Me.GetShapeSide(objConnect.ToPart - 100) = side Then

                    'Get the parent shape of the Connect object
                    objShape = objConnect.FromSheet
                    'Loop through the Connects collection of the parent shape
                    objConnects = objShape.Connects
                    intCounter = 1
                    blnConnectionDeleted = False
                    ' The first Connect of this connector whose ToSheet is the target causes the
                    ' whole connector to be deleted. blnConnectionDeleted then ends the inner
                    ' loop, because that connector and its Connects no longer exist.
                    While intCounter <= objConnects.Count AndAlso Not blnConnectionDeleted
                        'Get the second Connect object from the collection
                        objDestinationConnect = objConnects.Item(intCounter)
                        'Get the corresponding Shape object
                        objDestinationShape = objDestinationConnect.ToSheet
                        ' The target is matched by GUID. visGetOrMakeGUID gives the connected
                        ' shape a GUID if it has none, which writes to that shape.
                        If String.Compare(objDestinationShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID), target.UniqueID) = 0 Then
                            DeleteShape(objShape)
                            blnConnectionDeleted = True
                        End If
                        intCounter = CShort(intCounter + 1)
                    End While
                End If
            End If
        Next
        ' Deselection acts on the application's active window, whichever page or document that
        ' window shows.
        If deselectAll Then
            Dim app As Visio.Application = Me.Source.Application
            Dim win As Visio.Window = app.ActiveWindow
            win.DeselectAll()
        End If
    End Sub

    ''' <summary>
    ''' Resets the shared counter behind IntegerUniqueID, so the next exported ID is 1. The counter
    ''' is shared by all activities, so call this before each XML export.
    ''' </summary>
    Public Shared Sub InitialiseForXMLOutput()

        'Reinitialise the variable that holds the number of outputted objects
        mlngUniqueID = 0


    End Sub

    ''' <summary>
    ''' A GUID not in the list is left alone, so removing it twice is harmless.
    ''' </summary>
    Public Sub RemoveIDEFInput(ByVal strGUID As String)

        'Sub Description:-
        'This procedure takes a String as argument
        'the String is the GUID of an Object(Deliverable)
        'which is removed from the collection

        If mencIDEFInputs.Contains(strGUID) Then
            mencIDEFInputs.Remove(strGUID)

        End If

    End Sub

    Public Sub RemoveIDEFControl(ByVal strGUID As String)

        'Sub Description:-
        'This procedure takes a String as argument
        'the String is the GUID of an Object(Deliverable)
        'which is removed from the collection
        If mencIDEFControls.Contains(strGUID) Then
            mencIDEFControls.Remove(strGUID)
        End If

    End Sub

    Public Sub RemoveIDEFMechanism(ByVal strGUID As String)

        'Sub Description:-
        'This procedure takes a String as argument
        'the String is the GUID of an Object(Deliverable)
        'which is removed from the collection
        If mencIDEFMechanisms.Contains(strGUID) Then
            mencIDEFMechanisms.Remove(strGUID)

        End If

    End Sub

    Public Sub RemoveOutput(ByVal strGUID As String)

        'Sub Description:-
        'This procedure takes a String as argument
        'the String is the GUID of an Object(Deliverable)
        'which is removed from the collection

        Try
            ' Removing a GUID that is not in the list raises ArgumentException, which is ignored
            ' here.
            mencOutputs.Remove(strGUID)
        Catch ex As ArgumentException
            'Not on the list of Outputs
        Catch x As Exception
            Throw x
        End Try
    End Sub

    ''' <summary>
    ''' The next read of each collection listed here rebuilds its GUID list from the Visio shape.
    ''' </summary>
    Public Sub ResetInputsOutputs()
        'This method ensures that the next time that the
        'Inputs and/or Outputs attribute of the current Activity
        'object is/are queried, the collection is retrieved
        'from the underlying Visio shape

        mblnCalledOutputs = False
        mblnCalledIDEFControls = False
        mblnCalledIDEFInputs = False
        mblnCalledIDEFMechanisms = False
        mblnCalledInputActivities = False
        mblnCalledOutputActivities = False
        mblnCalledRSI = False
    End Sub

    ''' <summary>
    ''' Runs the upgrade steps in ascending version order, and each step runs only if every earlier
    ''' one succeeded. Each step writes its own ShapeVersion, so a chain that stops part way resumes
    ''' from the last completed step on the next upgrade. Shapes that fail IsRenvarexShape are left
    ''' untouched.
    ''' </summary>
    Public Overrides Sub Upgrade()


        'Only proceed if it appears as though this is a Proc Nav shape
        If IsRenvarexShape(Me.Source) Then
            Dim shpVersion2_6_0 As New Version(c_mstrActivityVersion2_6_0)
            Dim blnUpgradeSuccessful As Boolean = True
            Dim shpCurrentVersion As Version = Nothing
            Dim shpVersionCompare As Integer


            'Get the Activity's version in the map
            Try
                shpCurrentVersion = Me.ShapeVersion
            Catch x As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An Activity could not be upgraded.", "There was a problem reading the Activity's version.")
                ' If the version cannot be read, blnUpgradeSuccessful stays False and no later
                ' step runs, so the shape keeps whatever version it had.
                blnUpgradeSuccessful = False
            End Try
            'Compare the version in the map with the version in code.

            If blnUpgradeSuccessful Then
                ' Every comparison in this chain uses the version read once above, not the version
                ' each step writes back. A shape read as 2.9.1 therefore runs every step from
                ' 2.9.2 to 2.13.3, and a shape read as 2.6.0 runs all of them.
                shpVersionCompare = shpVersion2_6_0.CompareTo(shpCurrentVersion)

                ' This first test is >= 0, so a shape exactly at 2.6.0 is upgraded as well as
                ' older ones. Every later test is > 0, so a shape already at that step's version
                ' skips it.
                If shpVersionCompare >= 0 Then
                    'If the version of the shape is not higher than v2.6.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_6_1()
                End If

            End If


            Dim shpVersion2_7_0 As New Version(c_mstrActivityVersion2_7_0)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_7_0.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.7.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_7_0()
                End If

            End If

            Dim shpVersion2_8_1 As New Version(c_mstrActivityVersion2_8_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_8_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.8.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_8_1()
                End If

            End If

            Dim shpVersion2_8_3 As New Version(c_mstrActivityVersion2_8_3)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_8_3.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.8.3
                    blnUpgradeSuccessful = UpgradeActivityTo2_8_3()
                End If

            End If


            Dim shpVersion2_9_1 As New Version(c_mstrActivityVersion2_9_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_9_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.9.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_9_1()
                End If

            End If

            Dim shpVersion2_9_2 As New Version(c_mstrActivityVersion2_9_2)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_9_2.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.9.2
                    blnUpgradeSuccessful = UpgradeActivityTo2_9_2()
                End If

            End If



            Dim shpVersion2_9_3 As New Version(c_mstrActivityVersion2_9_3)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_9_3.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.9.3
                    blnUpgradeSuccessful = UpgradeActivityTo2_9_3()
                End If

            End If

            Dim shpVersion2_10_0 As New Version(c_mstrActivityVersion2_10_0)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_10_0.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.10.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_10_0()
                End If

            End If

            Dim shpVersion2_10_1 As New Version(c_mstrActivityVersion2_10_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_10_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.10.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_10_1()
                End If

            End If

            Dim shpVersion2_11_0 As New Version(c_mstrActivityVersion2_11_0)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_11_0.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.11.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_11_0()
                End If

            End If

            Dim shpVersion2_11_1 As New Version(c_mstrActivityVersion2_11_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_11_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.11.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_11_1()
                End If

            End If

            Dim shpVersion2_11_2 As New Version(c_mstrActivityVersion2_11_2)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_11_2.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.11.2
                    blnUpgradeSuccessful = UpgradeActivityTo2_11_2()
                End If

            End If

            Dim shpVersion2_12_0 As New Version(c_mstrActivityVersion2_12_0)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_12_0.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.12.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_12_0()
                End If

            End If

            Dim shpVersion2_12_1 As New Version(c_mstrActivityVersion2_12_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_12_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.12.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_12_1()
                End If

            End If

            Dim shpVersion2_13_0 As New Version(c_mstrActivityVersion2_13_0)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_13_0.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.13.0
                    blnUpgradeSuccessful = UpgradeActivityTo2_13_0()
                End If

            End If

            Dim shpVersion2_13_1 As New Version(c_mstrActivityVersion2_13_1)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_13_1.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.13.1
                    blnUpgradeSuccessful = UpgradeActivityTo2_13_1()
                End If

            End If

            Dim shpVersion2_13_2 As New Version(c_mstrActivityVersion2_13_2)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_13_2.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.13.2
                    blnUpgradeSuccessful = UpgradeActivityTo2_13_2()
                End If

            End If
            Dim shpVersion2_13_3 As New Version(c_mstrActivityVersion2_13_3)
            If blnUpgradeSuccessful Then
                shpVersionCompare = shpVersion2_13_3.CompareTo(shpCurrentVersion)

                If shpVersionCompare > 0 Then
                    'If the version of the shape is below v2.13.3
                    blnUpgradeSuccessful = UpgradeActivityTo2_13_3()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the child process for this activity. It finds the activity's node, or creates one on a
    ''' new page (or on the first page of an empty document) when none exists. For the hyperlink and
    ''' external behaviours, the target map is asked for when not yet set and is loaded if needed.
    ''' </summary>
    Public Function DrillDown() As Node


        Dim blnUsingDifferentMap As Boolean = Nothing
        Dim blnTargetFileIsRelative As Boolean
        Dim objNode As Node
        Dim objParentNode As Node
        Dim regApplicationInterface As RegistryInterface
        Dim objMap As Map = Nothing
        Dim strDrillDownMapFullFileName As String = Nothing
        objNode = Nothing
        regApplicationInterface = New RegistryInterface
        Dim intDrillDownBehaviour As Integer
        Dim strParentMapFullFilename As String 'This is for when a drill-down for the parent activity is being made in a different MMD
        Dim strPageName As String

        'Create the Helper FileSupport object
        Dim fileRenvarexFileInfo As New FileSupport

        Dim blnTargetFileExists As Boolean

        'Perform behaviour that is appropriate to the
        'current Drill Down Behaviour property for the Activity
        intDrillDownBehaviour = Me.DrillDownBehaviour
        Select Case intDrillDownBehaviour
            Case ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink, ElementBase.enumDrillDownBehaviour.trDrillDownExternal
                blnUsingDifferentMap = True
        End Select

        If blnUsingDifferentMap Then
            ' With no hyperlink yet, the user picks the target file and the hyperlink is stored
            ' relative to this map. Cancelling leaves the address empty and ends the drill-down
            ' below.
            If Me.HyperlinkAddress = "" Then
                'The current shape, the Element, doesn't have a Visio hyperlink associated with it,
                'so ask the user which file should be searched
                Dim cmn As New CommonDialog
                strDrillDownMapFullFileName = _
                        cmn.OpenVisioDrawingVDX("Select the target file for the drill-down", _
                        False, Me.ParentMap.FullPathAndFileName)
                Me.HyperlinkAddress = FileSupport.GetRelativePath(Me.ParentMap.FullPathAndFileName, strDrillDownMapFullFileName)
            End If
            'Error handling if the user cancels out of the FileOpen dialog
            If Me.HyperlinkAddress = "" Then GoTo ExitDrillDownSub

            'Remove fully qualified path of Hyperlink address if present 
            strDrillDownMapFullFileName = Me.HyperlinkAddress
            If IsRelativePath(strDrillDownMapFullFileName) Then
                blnTargetFileIsRelative = True
                strDrillDownMapFullFileName = GetFullPathFromRelative(strDrillDownMapFullFileName, Me.ParentMap.Path)
            End If
            blnTargetFileExists = FileExists(strDrillDownMapFullFileName)
            With gProcessModel.Maps
                If Not .IsLoaded(strDrillDownMapFullFileName) Then
                    objMap = .CreateOrOpenMap(strDrillDownMapFullFileName)
                    ' The opened map can report a different path from the one requested. The
                    ' hyperlink is then rewritten to the opened map's path, so later lookups by
                    ' that path find it.
                    If Not String.Equals(objMap.FullPathAndFileName, strDrillDownMapFullFileName, StringComparison.OrdinalIgnoreCase) Then
                        Me.HyperlinkAddress = FileSupport.GetRelativePath(Me.ParentMap.FullPathAndFileName, objMap.FullPathAndFileName)
                        strDrillDownMapFullFileName = objMap.FullPathAndFileName
                    End If
                    ' Cleared so that the Select below fetches the map from gProcessModel.Maps by
                    ' its final path.
                    objMap = Nothing
                End If
            End With     'gProcessModel.Maps
        Else
            'Ensure that the embedded solution XML within the map 
            'takes precedence over the resident file (or it may not exist at all)
            blnTargetFileExists = True
        End If

' The node is looked up without the link-back check, so a node found by name in another map is
' reused even when its back link points elsewhere.
SearchMapForNode:

        'Set the Parent Activity object
        '**********************************************************
        objParentNode = Me.Node(False)
        'If the ParentActivityObject is NOT visible on a page in a map
        'then create it on a new Visio page and associate this page
        'with the Activity
        '**********************************************************
        If objParentNode Is Nothing Then

            Select Case intDrillDownBehaviour
                Case ElementBase.enumDrillDownBehaviour.trDrillDownDefault
                    objMap = Me.ParentMap
                Case ElementBase.enumDrillDownBehaviour.trDrillDownHyperlink, ElementBase.enumDrillDownBehaviour.trDrillDownExternal
                    'Load the objMap object file, if not already loaded in ProcNavData
                    objMap = gProcessModel.Maps.Item(strDrillDownMapFullFileName)

            End Select

            ' A map holding more than 2000 pages gets no new node page: the error is reported and
            ' nothing is created.
            If objMap IsNot Nothing AndAlso objMap.MapPages.Count > 2000 Then
                gProcessModel.EventProgress.ReportEvent("The maximum number of pages has been exceeded.", enumMessageType.trException)
            ElseIf objMap IsNot Nothing Then
                'Use the value of the Application's Registry-stored
                'Auto Add Shadow setting as the default
                If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True)) Then
                    Me.Shadow = True
                End If

                ' For the hyperlink behaviour, blnTargetFileExists reflects the disk. For the
                ' default behaviour it is always True, so CreateNode adds a real page rather than
                ' using the template target page.
                Me.CreateNode(objMap, blnTargetFileExists)

                ProcessNavigatorSupport.DoEvents()
            End If                  'If objMap Is Nothing Then
        Else

            'Store the parent diagram file name in case
            'it has to be re-located at a later point.
            With objParentNode
                ' Within one map the address becomes Nothing, which clears the hyperlink so the
                ' link stays inside the map. The sub-address is always set to the node's page
                ' name.
                If blnUsingDifferentMap Then
                    strParentMapFullFilename = .ParentMap.FullPathAndFileName(True)
                    If blnTargetFileIsRelative Then
                        strParentMapFullFilename = FileSupport.GetRelativePath(Me.ParentMap.Path, strParentMapFullFilename)
                    End If
                Else
                    strParentMapFullFilename = Nothing
                End If
                strPageName = .MapPage.Name
            End With

            'Check to see if the pageLink property is properly set
            If Me.HyperlinkAddress <> strParentMapFullFilename Then
                Me.HyperlinkAddress = strParentMapFullFilename
            End If
            If Me.HyperlinkSubAddress <> strPageName Then
                Me.HyperlinkSubAddress = strPageName
            End If

            'Use the value of the Application's Registry-stored
            'Auto Add Shadow setting as the default
            If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto Add Shadow", True)) Then
                Me.Shadow = True
            End If

            ' The hyperlink is corrected before it is followed, so the jump lands on the node's
            ' current page.
            Me.FollowHyperlink()

            'Ensure that any additional connections are auto added to
            'the parent Activity object
            objParentNode.ProcessOrphans()
            'Whenever a Node is opened, it should automatically
            'be refreshed (as though the user hit the toolbar button)
            objParentNode.RefreshDeliverableAttributes()

        End If


        'Release the remaining local object variables
        '*********************************************
        If objMap IsNot Nothing Then objMap = Nothing

ExitDrillDownSub:
        Return objNode

    End Function

    ''' <summary>
    ''' The selected IDEF input is being used and should not be removed
    ''' </summary>
    ''' <param name="strGUID">The GUID of the Input</param>
    ''' <returns>True - The Input is in the Collection, False - The Input is not in the Collection</returns>
    ''' <remarks></remarks>
    Public Function ExistsInInputsCollections(ByVal strGUID As String) As Boolean


        ' The cached GUID lists are trusted only when all three have been built; otherwise the
        ' properties below are read, which also builds them. Right-side inputs are not checked in
        ' either path.
        If mblnCalledIDEFControls And mblnCalledIDEFInputs And mblnCalledIDEFMechanisms Then
            If Not mencIDEFControls.Contains(strGUID) And Not mencIDEFInputs.Contains(strGUID) And Not mencIDEFMechanisms.Contains(strGUID) Then
                ExistsInInputsCollections = False
            Else
                ExistsInInputsCollections = True
            End If
        Else

            Dim colDeliverables As Collection
            Dim intLoop As Integer
            Dim blnFound As Boolean = False

            'Check the IDEF Control Deliverables for the current Activity
            'ie. this will check the collection at the activity precedent
            colDeliverables = Me.IDEFControls
            For intLoop = 1 To colDeliverables.Count
                'Compare the GUID of the current Deliverable
                If colDeliverables.Item(intLoop).UniqueID = strGUID Then
                    blnFound = True
                    Exit For
                End If
            Next

            'Check the IDEF Input Deliverables for the current Activity
            'ie. this will check the collection at the activity precedent
            If blnFound = False Then

                colDeliverables = Me.IDEFInputs
                For intLoop = 1 To colDeliverables.Count
                    'Compare the GUID of the current Deliverable
                    If colDeliverables.Item(intLoop).UniqueID = strGUID Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'Check the IDEF Mechanism Deliverables for the current Activity
                'ie. this will check the collection at the activity precedent
                If blnFound = False Then

                    colDeliverables = Me.IDEFMechanisms
                    For intLoop = 1 To colDeliverables.Count
                        'Compare the GUID of the current Deliverable
                        If colDeliverables.Item(intLoop).UniqueID = strGUID Then
                            blnFound = True
                            Exit For
                        End If
                    Next

                End If 'blnFound = False Then
            End If
            ExistsInInputsCollections = blnFound
        End If

    End Function


    Public Overrides Function ToString() As String

        'Function Description:-
        'Returns the Name of the Activity

        Return MyBase.Name

    End Function


#End Region

#Region "Default Properties"

    ''' <summary>
    ''' Returns the activities on the drilled-down node's page, ordered by page rank. The result is
    ''' empty when Node, which applies the link-back check, finds no node.
    ''' </summary>
    Public Overrides ReadOnly Property Children As Collection
        Get
            Dim col As New Collection
            Dim nodeTarget As Node = Me.Node
            If nodeTarget IsNot Nothing Then
                For Each act As Activity In nodeTarget.MapPage.ActivitiesOrderedByPageRank
                    col.Add(act)
                Next
            End If
            Return col
        End Get
    End Property

    Public Overrides ReadOnly Property ElementType() As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeType
        Get
            Return ProcessNavigatorConstants.ShapeType.trActivity
        End Get
    End Property

    ''' <summary>
    ''' For the hyperlink behaviour, only the presence of a hyperlink is tested, not whether it
    ''' leads to a node. Any behaviour not listed gives False.
    ''' </summary>
    Public ReadOnly Property HasDrillDownTarget() As Boolean
        'Returns TRUE if there is a node to drill into
        Get
            Dim blnHasDrillDownTarget As Boolean
            'In the case of an activity the DrillDown method itself can create the node if needed,
            'so the following will return False only if something weird happens to the activity.
            Select Case Me.DrillDownBehaviour
                Case enumDrillDownBehaviour.trDrillDownDefault, _
                    enumDrillDownBehaviour.trDrillDownExternal
                    If Me.Node Is Nothing Then
                        blnHasDrillDownTarget = False
                    Else
                        blnHasDrillDownTarget = True
                    End If

                Case enumDrillDownBehaviour.trDrillDownHyperlink
                    'Don't check Hyperlinks if the Activity has no Hyperlinks
                    If Me.Hyperlinks.Count = 0 Then
                        blnHasDrillDownTarget = False
                    Else
                        blnHasDrillDownTarget = True
                    End If

            End Select       'Select Case Me.DrillDownBehaviour

            Return blnHasDrillDownTarget
        End Get
    End Property


    ''' <summary>
    ''' True only when the node lives in this activity's own map, with paths compared ignoring case,
    ''' and the activity has a name.
    ''' </summary>
    Protected Overrides ReadOnly Property HasInternalDrillDown() As Boolean


        Get


            If Me.Node IsNot Nothing Then
                If String.Compare(Me.Node.ParentMap.FullPathAndFileName, Me.ParentMap.FullPathAndFileName, True) = 0 Then
                    If Not String.IsNullOrEmpty(Me.Name) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Get

    End Property
    ''' <summary>
    ''' Builds the GUID list of shapes of type strShapeType that are joined to this activity by a
    ''' connector glued in the given direction and, unless ShapeNone, on the given side. A repeated
    ''' GUID is kept once, and an activity with no matching connectors gives an empty list.
    ''' </summary>
    Private Function InitialiseConnectionCollection(Optional ByVal shapeSide As ShapeSides = ShapeSides.ssAll, Optional ByVal strShapeType As String = "Deliverable", Optional ByVal direction As ConnectionDirection = ConnectionDirection.Input) As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia

        'Function description: Creates a collection of the GUIDs of the shapes
        'connected to the the SourceShapeBase object used to
        'create the current object

        'Dim's
        Dim enc As New Encyclopaedia
        Dim colFromConnects As Visio.Connects
        Dim objConnect As Visio.Connect
        Dim objShape As Visio.Shape
        Dim objConnects As Visio.Connects
        Dim intLoop As Short
        Dim intCounter As Short
        Dim strDeliverableGUID As String

        'Set the Visio.connects object we want
        colFromConnects = Me.Source.FromConnects

        For intLoop = 1 To colFromConnects.Count

            'Set the object's variables
            objConnect = colFromConnects.Item(intLoop)
            'If we are looking for inputs, ensure that this is an input connection
            'If we are looking for outputs, ensure that this is an output connection
            If (direction = ConnectionDirection.Input AndAlso _
                objConnect.FromPart = CInt(Visio.VisFromParts.visEnd)) _
                    OrElse (direction = ConnectionDirection.Output AndAlso _
            objConnect.FromPart = CInt(Visio.VisFromParts.visBegin)) Then
                If shapeSide = ShapeSides.ssAll OrElse Me.GetShapeSide(objConnect.ToPart - 100) = shapeSide Then

                    'Get the parent shape of the Connect object
                    objShape = objConnect.FromSheet
                    'Loop through the Connects collection of the parent shape
                    objConnects = objShape.Connects
                    ' A connector's Connects lists every shape it is glued to, this activity
                    ' included, so both ends are examined and the activity's own GUID is dropped
                    ' below.
                    For intCounter = 1 To objConnects.Count
                        'Get the second Connect object from the collection
                        objConnect = objConnects.Item(intCounter)
                        objShape = objConnect.ToSheet
                        'Check that the shape is of the requested shape type
                        If GetShapeType(objShape) = strShapeType Then
                            'Get the GUID of the connected shape
                            strDeliverableGUID = objShape.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
                            ' Without this test, an activity-to-activity connector would list the
                            ' activity as its own input or output.
                            If String.Compare(strDeliverableGUID, Me.UniqueID) <> 0 Then
                                If Not enc.Contains(strDeliverableGUID) Then
                                    'Add the GUID to the collection
                                    enc.Add(strDeliverableGUID, strDeliverableGUID)
                                End If
                            End If
                        End If

                    Next 'Shape/Connect
                End If
            End If
        Next 'FromConnects

        'Set the return value of the function
        InitialiseConnectionCollection = enc

    End Function


    ''' <summary>
    ''' Deliverables glued to the top side as inputs. In Visio mode the GUID list is rebuilt from
    ''' the shape on first read and then kept until ResetInputsOutputs. In other source modes the
    ''' list loaded from solution XML is used. Each GUID is resolved against this page's
    ''' Deliverables, and every read returns a new Collection.
    ''' </summary>
    Public ReadOnly Property IDEFControls() As Collection

        'Property Description:-  Collection of IDEFControl objects
        Get
            Dim colDeliverablesIDs As Collection
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim col As Collection
            Dim intLoop As Short

            col = New Collection

            'Recalculate the Deliverable Encyclopaedia list (if necessary)
            If mblnCalledIDEFControls = False AndAlso ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencIDEFControls = InitialiseConnectionCollection(ShapeSides.sstop, c_strDeliverableTagName, ConnectionDirection.Input)
                mblnCalledIDEFControls = True
            End If

            'Populate the collection - if necessary, remove the Deliverable from the internal Deliverable list
            'if it is not present in the map
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Deliverables
            For intLoop = 1 To mencIDEFControls.Count
                strDeliverableID = mencIDEFControls.Item(intLoop)
                ' Collection.Item raises ArgumentException for a GUID no longer on the page, and
                ' Add raises it for a repeated key. In either case the GUID is set aside in col
                ' instead of reaching the result.
                Try
                    'Carry out the add and ignore this item (Deliverable) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Deliverables from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                ' Stale GUIDs are pruned only in Visio mode, where the list can be rebuilt from
                ' the shape. In other modes they stay in the list and are skipped on every read.
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencIDEFControls.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property


    ''' <summary>
    ''' Deliverables glued to the left side as inputs; cached, resolved and pruned as in
    ''' IDEFControls.
    ''' </summary>
    Public ReadOnly Property IDEFInputs() As Collection

        'Property Description:-  Collection of IDEFInput objects (Deliverables)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Deliverable Encyclopaedia list (if necessary)
            If mblnCalledIDEFInputs = False AndAlso ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencIDEFInputs = InitialiseConnectionCollection(ShapeSides.ssLeft, c_strDeliverableTagName, ConnectionDirection.Input)
                mblnCalledIDEFInputs = True
            End If

            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Deliverables
            For intLoop = 1 To mencIDEFInputs.Count
                strDeliverableID = mencIDEFInputs.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Deliverable) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Deliverables from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencIDEFInputs.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property


    ''' <summary>
    ''' Activities glued as inputs on any side, resolved against this page's Activities; cached and
    ''' pruned as in IDEFControls.
    ''' </summary>
    Public ReadOnly Property InputActivities() As Collection
        'Property Description:-  Collection of InputActivity objects (Activities)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Activity Encyclopaedia list (if necessary)
            If mblnCalledInputActivities = False AndAlso ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencInputActivities = InitialiseConnectionCollection(ShapeSides.ssAll, c_strActivityTagName, ConnectionDirection.Input)
                mblnCalledInputActivities = True
            End If

            'Resolve the Encyclopaedia Strings into objects
            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Activities
            For intLoop = 1 To mencInputActivities.Count
                strDeliverableID = mencInputActivities.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Activity) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Activities from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencInputActivities.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property

    ''' <summary>
    ''' Deliverables glued to the bottom side as inputs; cached, resolved and pruned as in
    ''' IDEFControls.
    ''' </summary>
    Public ReadOnly Property IDEFMechanisms() As Collection
        'Property Description:-  Collection of IDEFMechanism objects (Deliverables)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Deliverable Encyclopaedia list (if necessary)
            If mblnCalledIDEFMechanisms = False AndAlso ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencIDEFMechanisms = InitialiseConnectionCollection(ShapeSides.ssBottom, c_strDeliverableTagName, ConnectionDirection.Input)
                mblnCalledIDEFMechanisms = True
            End If


            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Deliverables
            For intLoop = 1 To mencIDEFMechanisms.Count
                strDeliverableID = mencIDEFMechanisms.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Deliverable) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Deliverables from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencIDEFMechanisms.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property


    Public Property InLoopTest() As Boolean
        'Property Description:
        'Get and Let routine(s) for mbolInLoopTest property

        Get
            InLoopTest = mbolInLoopTest
        End Get
        Set(ByVal BooleanValue As Boolean)
            mbolInLoopTest = BooleanValue
        End Set

    End Property

    ''' <summary>
    ''' Starts from a fresh IDEFControls collection and adds IDEF inputs, mechanisms and right-side
    ''' inputs keyed by UniqueID. A deliverable already present makes Add raise ArgumentException
    ''' and is skipped, so each deliverable appears once, under the first side in that order.
    ''' </summary>
    Public ReadOnly Property Inputs() As Collection
        'Property Description:-  Collection of Input objects (Deliverables)
        Get
            Dim objDeliverable As Deliverable
            Dim colInputs As Collection = IDEFControls

            'Add the IDEF Input deliverables to the collection
            For Each objDeliverable In IDEFInputs
                Try
                    colInputs.Add(objDeliverable, objDeliverable.UniqueID)
                Catch objArgumentException As ArgumentException
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Add the IDEF Mechanism deliverables to the collection
            For Each objDeliverable In IDEFMechanisms
                Try
                    colInputs.Add(objDeliverable, objDeliverable.UniqueID)
                Catch objArgumentException As ArgumentException
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Add the Right Side Input deliverables to the collection
            For Each objDeliverable In RightSideInputs
                Try
                    colInputs.Add(objDeliverable, objDeliverable.UniqueID)
                Catch objArgumentException As ArgumentException
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Set the return value
            Return colInputs
        End Get

    End Property

    ''' <summary>
    ''' An empty Decision value reads as False; any other text must be something CBool accepts, such
    ''' as "0", "1" or "TRUE". The setter writes the formula "=True" or "=False".
    ''' </summary>
    Public Property IsDecision() As Boolean
        'Property Description:-  Indicates if the Activity is a
        'Decision activity

        Get
            Dim strValue As String = Me.Properties.Item("Decision").Value
            If strValue = "" Then strValue = "0"
            Return CBool(strValue)
        End Get
        Set(ByVal value As Boolean)
            Dim cel As Visio.Cell = GetOrMakeCustomProperty(Me.Source, "Decision", True, False)
            SetFormula(cel, "=" & value.ToString, False)
        End Set
    End Property


    ''' <summary>
    ''' True unless the hyperlink drill-down points at another map that is not loaded. Every other
    ''' behaviour, and an empty hyperlink, counts as open.
    ''' </summary>
    Public ReadOnly Property IsNodeFileOpen() As Boolean
        Get
            Dim blnIsNodeFileOpen As Boolean
            Dim strMapFullFileName As String = Nothing
            Dim blnUsingDifferentMap As Boolean
            Dim blnTargetRelative As Boolean
            Dim fileRenvarexFileInfo As FileSupport = Nothing
            Dim strOptionsDrilldownBehaviour As String

            strOptionsDrilldownBehaviour = Me.Properties.Item("DrillDownBehaviour").Value
            ' An empty DrillDownBehaviour counts as 0; a non-numeric value makes CInt throw.
            Select Case CInt(IIf(strOptionsDrilldownBehaviour = String.Empty, 0, strOptionsDrilldownBehaviour))
                Case enumDrillDownBehaviour.trDrillDownHyperlink

                    'Check that the drilllink value has a non-null value
                    '*****************************************************

                    strMapFullFileName = Me.HyperlinkAddress
                    If strMapFullFileName <> "" Then
                        'If the map file name has the path prepended then
                        'check whether the name belongs to a relative path
                        'If so then use it to find out the full path
                        'Otherwise leave it as it is

                        If Len(strMapFullFileName) >= 3 Then
                            ' An address shorter than 3 characters, or one with no backslash, is
                            ' treated as relative and appended to the map's folder; "Sub.vdx"
                            ' becomes the map folder followed by "\Sub.vdx".
                            If InStr(1, strMapFullFileName, "\", CompareMethod.Text) = 0 Then
                                blnTargetRelative = True
                            End If
                        Else
                            blnTargetRelative = True
                        End If
                        If blnTargetRelative Then
                            With fileRenvarexFileInfo
                                strMapFullFileName = EnsurePathWithTrailingSlash(Me.ParentMap.Path) & strMapFullFileName
                            End With
                        End If

                        ' This comparison is case-sensitive, so an address that differs from the
                        ' map's path only in case counts as another map.
                        If strMapFullFileName <> Me.ParentMap.FullPathAndFileName Then
                            blnUsingDifferentMap = True
                        End If
                    End If
            End Select

            If blnUsingDifferentMap Then

                With gProcessModel.Maps
                    'Check whether the map is loaded. 
                    If .IsLoaded(strMapFullFileName) Then

                        blnIsNodeFileOpen = True

                    Else

                        blnIsNodeFileOpen = False

                    End If  'If .IsLoaded (strMapFullFileName)
                End With         'gProcessModel.Maps
            Else
                blnIsNodeFileOpen = True
            End If  'If blnUsingDifferentMap Then

            Return blnIsNodeFileOpen
        End Get

    End Property

    Public ReadOnly Property Node() As Node
        Get
            Return Me.Node(True)
        End Get
    End Property


    ''' <summary>
    ''' Finds the node by a case-insensitive name match, in the map the hyperlink points to or, when
    ''' there is no hyperlink, in this activity's own map. The first matching node wins. A target
    ''' map that is not loaded gives Nothing, because this property never loads it.
    ''' </summary>
    Public ReadOnly Property Node(ByVal blnCheckLinkBack As Boolean) As Node
        'Property Description:
        'The node to which the activity links. Nothing if there are no nodes yet.
        'If the Node object is being returned, then the programmer can assume
        'that the Activity object is hyper-linked to an objMap 
        'containing that node.

        'blnCheckLinkBack:
        'The Activity - Node object association is held in the target file
        'but really resides in the source file. A one-to-many relationship
        'is also permitted (several activities to one node). In such cases
        'it is possible that another activity in a target file also links
        'to a node in the source file that doesn't have a link back to the
        'current activity. blnCheckLinkBack will ensure that the node
        'is returned to current activity only if current activity is the
        'first activity to have ever linked to the node.
        Get
            Dim objNode As Node                 'Collection member as part of existing collection processing
            Dim strFullPathAndFileName As String
            Dim blnUsingDifferentMap As Boolean
            Dim objTargetMap As Map   'Used in forward and backward lookups (slow)
            Dim fileRenvarexFileInfo As FileSupport
            Dim objParentNode As Node = Nothing           'The return value
            fileRenvarexFileInfo = New FileSupport

            If Me.ParentMap Is Nothing Then
                'This scenario arises when an activity has been deleted prior to ProcessPageChanges being able to 
                Return Nothing

            End If

            'Associate each node with the map file from which it originates and obtain
            'an instance of the ActivityParentMap object to which it refers (could be the
            'same map in some instances)
            strFullPathAndFileName = Me.HyperlinkAddress
            'Ascertain whether the file is part of a relative path
            'If yes, then convert the relative path to full path
            'Then ascertain if the file is the same as the one to
            'which the Activity belongs. If no, then use the full path
            'to search the publisher map files list for the objTargetMap
            'object.
            If strFullPathAndFileName <> "" Then
                If IsRelativePath(strFullPathAndFileName) Then
                    strFullPathAndFileName = GetFullPathFromRelative(strFullPathAndFileName, Me.ParentMap.Path)
                End If

                ' The comparison ignores case, so a hyperlink to the activity's own map written in
                ' another case still counts as the same map.
                If UCase(strFullPathAndFileName) <> UCase(Me.ParentMap.FullPathAndFileName) Then
                    blnUsingDifferentMap = True
                End If
            End If
            If blnUsingDifferentMap Then
                With gProcessModel.Maps
                    'Check whether the map is in the Map Collection

                    If .IsLoaded(strFullPathAndFileName) Then
                        objTargetMap = .Item(strFullPathAndFileName)

                    Else
                        objTargetMap = Nothing
                    End If  'If .IsLoaded (strFullPathAndFileName)
                End With         'gProcessModel.Maps
            Else
                objTargetMap = ParentMap
            End If
            'Name search algorithm
            'Look through each node in objTargetMap
            'and try to find the node that has the same name as the Activity.

            If objTargetMap IsNot Nothing Then
                For Each objNode In objTargetMap.Nodes
                    If UCase(objNode.Name) = UCase(Me.Name) Then
                        objParentNode = objNode
                        Exit For
                    End If
                Next   'Each objNode in objMap.Nodes
                objTargetMap = Nothing
            End If  'If Not objTargetMap Is Nothing Then


            'If no Visio Hyperlink present or of parent node cannot be located
            '(eg. file/dbase physically removed, spare activity) then objParentNode
            'will be set to nothing at this point

            If blnCheckLinkBack Then
                'The file relationship is held in the target but the join
                'is to a Activity object guid in a different file
                If blnUsingDifferentMap Then
                    'If objParentNode isn't Nothing then test to determine if
                    'objParentNode has a link back to the Activity's
                    'ParentMap
                    If Not objParentNode Is Nothing Then
                        ' The link-back test applies only across maps; within one map the name
                        ' match alone decides. A node whose back-button hyperlink is empty or
                        ' resolves to another map is rejected.
                        strFullPathAndFileName = objParentNode.BackButtonHyperlinkAddress

                        If strFullPathAndFileName <> "" Then
                            'Only consider nodes that link
                            'back to the current activity's parent map.

                            If IsRelativePath(strFullPathAndFileName) Then
                                strFullPathAndFileName = GetFullPathFromRelative(strFullPathAndFileName, objParentNode.ParentMap.Path)
                            End If

                            If UCase(strFullPathAndFileName) <> UCase(Me.ParentMap.FullPathAndFileName) Then
                                'Reset the value of objParentNode
                                objParentNode = Nothing
                            End If
                        Else
                            'Reset the value of objParentNode
                            objParentNode = Nothing
                        End If
                    End If  'If Not objParentNode Is Nothing Then
                End If  'blnUsingDifferentMap
            End If

            'Set the return value of the Property
            '*************************************
            Return objParentNode
        End Get

    End Property


    ''' <summary>
    ''' Only the hyperlink drill-down behaviour is examined, and any other behaviour returns
    ''' Nothing. Unlike Node, no link-back check is made, and a node also matches when it sits on
    ''' the page named by the hyperlink sub-address.
    ''' </summary>
    Public Overrides ReadOnly Property ReusableNode() As Node
        'Property Description:-  Returns the Node
        'object for the page that houses the associated Activity object,
        'if it exists and it has a relationship to the current Activity
        Get
            Dim objNode As Node
            Dim strFullPathAndFileName As String
            Dim strParentPageName As String
            Dim blnUsingDifferentMap As Boolean
            Dim objTargetMap As Map = Nothing
            Dim fileRenvarexFileInfo As FileSupport
            Dim objParentNode As Node = Nothing
            fileRenvarexFileInfo = New FileSupport

            If Me.ParentMap Is Nothing Then
                'This scenario arises when an activity has been deleted prior to ProcessPageChanges being able to 
                Return Nothing

            End If

            If Me.DrillDownBehaviour = enumDrillDownBehaviour.trDrillDownHyperlink Then
                strFullPathAndFileName = Me.HyperlinkAddress
                strParentPageName = Me.HyperlinkSubAddress
                'Ascertain whether the file is part of a relative path
                'If yes, then convert the relative path to full path
                'Then ascertain if the file is the same as the one to
                'which the Activity belongs. If no, then use the full path
                'to search the publisher map files list for the objTargetMap
                'object.
                If strFullPathAndFileName <> "" Then
                    If IsRelativePath(strFullPathAndFileName) Then
                        strFullPathAndFileName = GetFullPathFromRelative(strFullPathAndFileName, Me.ParentMap.Path)
                    End If

                    If UCase(strFullPathAndFileName) <> UCase(Me.ParentMap.FullPathAndFileName) Then
                        blnUsingDifferentMap = True
                    End If
                End If
                If blnUsingDifferentMap Then
                    With gProcessModel.Maps
                        'Check whether the map is in the Map Collection

                        If .IsLoaded(strFullPathAndFileName) Then
                            objTargetMap = .Item(strFullPathAndFileName)
                        End If  'If .IsLoaded (strFullPathAndFileName)
                    End With         'gProcessModel.Maps
                Else
                    objTargetMap = ParentMap
                End If
                'Name search algorithm
                'Look through each node in objTargetMap
                'and try to find the node that has the same name as the Activity
                'or that is on the page the Activity links to.

                If objTargetMap IsNot Nothing Then
                    For Each objNode In objTargetMap.Nodes
                        ' The first node matching either the activity name or the sub-address page
                        ' name is taken; both comparisons ignore case.
                        If UCase(objNode.Name) = UCase(Me.Name) Or UCase(strParentPageName) = UCase(objNode.MapPage.Name) Then
                            objParentNode = objNode
                            Exit For
                        End If
                    Next   'Each objNode in objMap.Nodes
                End If  'If Not objTargetMap Is Nothing Then


            End If       'If Me.DrillDownBehaviour = trDrillDownHyperlink Then

            'Set the return value of the Property
            '*************************************
            Return objParentNode
        End Get

    End Property


    ''' <summary>
    ''' Activities glued as outputs on any side, resolved against this page's Activities; cached and
    ''' pruned as in IDEFControls.
    ''' </summary>
    Public ReadOnly Property OutputActivities() As Collection
        'Property Description:-  Collection of OutputActivity objects (Activities)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Activity Encyclopaedia list (if necessary)
            If mblnCalledOutputActivities = False AndAlso ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencOutputActivities = InitialiseConnectionCollection(ShapeSides.ssAll, c_strActivityTagName, ConnectionDirection.Output)
                mblnCalledOutputActivities = True
            End If

            'Resolve the Encyclopaedia Strings into objects
            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Activities
            For intLoop = 1 To mencOutputActivities.Count
                strDeliverableID = mencOutputActivities.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Activity) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Activities from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencOutputActivities.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property

    ''' <summary>
    ''' Built on the first read and reused afterwards. Later changes to outputs are not seen, and
    ''' ResetInputsOutputs does not clear this cache.
    ''' </summary>
    Public Overrides ReadOnly Property OutputsAll(Optional ByVal blnIncludeOtherPages As Boolean = False) As Collection
        Get
            If mcolOutputsAll Is Nothing Then
                'Initialise the collection
                mcolOutputsAll = New Collection
                For Each objDeliverable As Deliverable In Me.Outputs
                    mcolOutputsAll.Add(objDeliverable)
                Next
                For Each act As Activity In Me.OutputActivities
                    mcolOutputsAll.Add(act)
                Next
            End If
            Return mcolOutputsAll
        End Get
    End Property

    ''' <summary>
    ''' Deliverables glued as outputs on any side; cached, resolved and pruned as in IDEFControls.
    ''' </summary>
    Public ReadOnly Property Outputs() As Collection
        'Property Description:-  Collection of Output objects (Deliverables)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Deliverable Encyclopaedia list (if necessary)
            If mblnCalledOutputs = False And ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencOutputs = InitialiseConnectionCollection(ShapeSides.ssAll, c_strDeliverableTagName, ConnectionDirection.Output)
                mblnCalledOutputs = True
            End If

            'Resolve the Deliverable Encyclopaedia Strings into objects
            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Deliverables
            For intLoop = 1 To mencOutputs.Count
                strDeliverableID = mencOutputs.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Deliverable) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Deliverables from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencOutputs.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property

    Public Property PageRank() As Integer
        'Property Description:-
        'Returns the max(Page Rank) for all of the current activity objects 
        'incoming connects. The starting activities on any objMap are one.
        'All other activity objects PageRanks are deduced based on their
        'connectedness to the objMap's starting activities.
        Get
            Dim intPageRank As Integer
            Dim objPredecessorActivity As Activity

            ' The value is computed only while it holds -1, so assigning -1 through the setter
            ' forces a fresh calculation on the next read. The result is one more than the highest
            ' predecessor rank: predecessors ranked 1 and 3 give 4, and an activity without
            ' predecessors gets 1.
            If mintPageRank = -1 Then
                'Default the PageRank to '1'
                mintPageRank = 1
                ' mintPageRank is set to 1 before predecessors are visited. When a cycle leads
                ' back to this activity, its re-entrant read therefore returns 1 at once instead
                ' of recursing forever.
                If Not mbolInPageRankCalculation Then
                    mbolInPageRankCalculation = True
                    ' Input activities are included here (True), unlike the parameterless
                    ' Predecessors, so directly linked activities also raise the rank.
                    For Each objPredecessorActivity In Me.Predecessors(True)
                        intPageRank = objPredecessorActivity.PageRank
                        If intPageRank >= mintPageRank Then mintPageRank = intPageRank + 1
                    Next
                End If
                mbolInPageRankCalculation = False
            End If
            'Return the PageRank value for the current Activity
            Return mintPageRank
        End Get
        Set(ByVal value As Integer)
            mintPageRank = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for a top-level activity, whose page has no containing node.
    ''' </summary>
    Public ReadOnly Property Parent As Activity
        Get
            Dim nd As Node = Me.ContainingNode
            If nd IsNot Nothing Then
                Dim act As Activity = nd.Activity
                If act IsNot Nothing Then
                    Return act
                Else
                    'It should never happen that the node exists but is not associated with an activity.
                    'So this code should never be reached.
                    'In case we are incorrect, return Nothing
                    Debug.Assert(False) 'The code should never be reached so raise an assertion if it is
                    Return Nothing
                End If
            Else
                'This code is reached for top-level activities
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Predecessors() As Collection
        'Property Description:
        'Calls Activity.Predecessors with a default argument to exclude input activities
        Get
            Return Me.Predecessors(False)
        End Get

    End Property

    ''' <summary>
    ''' Suppliers are keyed by GlobalUniqueID, so an activity supplying several inputs is listed
    ''' once. The activity itself is left out, even when it supplies one of its own inputs.
    ''' </summary>
    Public ReadOnly Property Predecessors(ByVal blnIncludeInputActivities As Boolean) As Collection
        'Property Description:
        'Collection of the Activities that supply the inputs of the current Activity,
        'optionally including the Activities directly connected as input activities
        Get
            Dim encPredecessors As New Encyclopaedia
            Dim objDeliverable As Deliverable
            Dim objSupplier As Activity

            For Each objDeliverable In Me.Inputs
                For Each objSupplier In objDeliverable.Suppliers
                    If objSupplier.UniqueID <> Me.UniqueID Then
                        If Not encPredecessors.Contains(objSupplier.GlobalUniqueID) Then
                            encPredecessors.Add(objSupplier, objSupplier.GlobalUniqueID)
                        End If
                    End If
                Next
            Next

            If blnIncludeInputActivities Then
                For Each objInputActivity As Activity In Me.InputActivities
                    If objInputActivity.UniqueID <> Me.UniqueID Then
                        If Not encPredecessors.Contains(objInputActivity.GlobalUniqueID) Then
                            encPredecessors.Add(objInputActivity, objInputActivity.GlobalUniqueID)
                        End If
                    End If
                Next
            End If

            Return encPredecessors.Items
        End Get
    End Property

    ''' <summary>
    ''' Deliverables glued to the right side as inputs; resolved and pruned as in IDEFControls.
    ''' </summary>
    Public ReadOnly Property RightSideInputs() As Collection

        'Property Description:-  Collection of RightSideInput objects (Deliverables)
        Get
            Dim intLoop As Short
            Dim strDeliverableID As String
            Dim colDeliverables As Collection
            Dim colDeliverablesIDs As Collection
            Dim col As Collection

            col = New Collection

            'Recalculate the Deliverable Encyclopaedia list (if necessary)
            If mblnCalledRSI = False And ParentMap.SourceType = enumObjMode.trVisio Then
                'Type Visio source
                mencRSI = InitialiseConnectionCollection(ShapeSides.ssRight, c_strDeliverableTagName, ConnectionDirection.Input)
                mblnCalledRSI = True
            End If

            'Populate the collection
            colDeliverables = New Collection
            colDeliverablesIDs = Me.MapPage.Deliverables
            For intLoop = 1 To mencRSI.Count
                strDeliverableID = mencRSI.Item(intLoop)
                Try
                    'Carry out the add and ignore this item (Deliverable) if a duplicate error is raised
                    colDeliverables.Add(Item:=colDeliverablesIDs.Item(strDeliverableID), Key:=strDeliverableID)
                Catch objArgumentException As ArgumentException
                    col.Add(Item:=strDeliverableID)
                Catch x As Exception
                    Throw x
                End Try
            Next

            'Remove all Deliverables from the internal list wherever they have not been successfully added to the Collection
            'returned by this property
            If ParentMap.SourceType = enumObjMode.trVisio Then
                If col.Count > 0 Then
                    For intLoop = 1 To col.Count
                        mencRSI.Remove(col.Item(intLoop))
                    Next
                End If
            End If

            col = Nothing

            'Assign the Collection to the return value of the property
            Return colDeliverables
        End Get

    End Property

    ''' <summary>
    ''' Writes the element for this activity, then recursively writes each child activity inside
    ''' Children. Inputs, Outputs and Predecessors are written as lists of UniqueIDs.
    ''' </summary>
    Friend Overloads Sub WriteXml(objXmlOutputFile As XmlTextWriter)

        'Sub Description:-
        'Writes the Activity, its children and its connections to the XML output file

        'Dim's
        Dim objConnect As Activity
        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable
        Dim objProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties


        'Ensure that the shape is only being written to the XML once
        If Not mblnWrittenToXml Then
            ' The flag is raised before the children are written. If this activity turns up again
            ' among its own descendants, the nested call writes nothing and the recursion stops.
            mblnWrittenToXml = True

            gProcessModel.EventProgress.RaiseDisplayProgressMessage(Me.ParentMap.FullPathAndFileName & ":" & Me.Name, 2)

            'Set the Properties variable
            objProperties = Me.Properties

            'Set element name to "Activity" and id to the vendor ID value
            objXmlOutputFile.WriteStartElement(c_strActivityTagName)
            ' IntegerUniqueID increments on each read, so this ID reflects the order in which
            ' activities are written in the current export, not a stored value.
            objXmlOutputFile.WriteElementString("ID", CStr(Me.IntegerUniqueID))

            objXmlOutputFile.WriteElementString(c_strNameTagName, Me.Name)   'Requires a unique constraint

            objXmlOutputFile.WriteStartElement("Children")

            For Each objConnect In Me.Children
                Dim blnDuffMap As Boolean = False

                ' A map recorded as failing is skipped for every later child, so one locked file
                ' is reported once rather than once per activity.
                If gProcessModel.CheckForHierarchyDuffMap(objConnect.ParentMap.FullPathAndFileName) Then
                    blnDuffMap = True
                End If

                If Not blnDuffMap Then
                    Try
                        objConnect.WriteXml(objXmlOutputFile)
                    Catch ex As IO.IOException
                        ' Only IOException is absorbed here, and the map is then recorded so later
                        ' children from it are skipped. Any other exception propagates and ends
                        ' the export.
                        ProcessLockedFileException(objConnect.ParentMap, AssemblyConstants.enumAEFunctionality.trExportToXMLHierarchy, ex)
                        gProcessModel.AddHierarchyDuffMap(objConnect.ParentMap.FullPathAndFileName)
                    End Try
                End If
            Next

            'Need to set this guard-variable back to false in case
            'the Activity object is present in different
            'parts of the same map
            mblnWrittenToXml = False

            objXmlOutputFile.WriteFullEndElement() ' </Children>

            'Add the Hyperlink and page references
            objXmlOutputFile.WriteElementString(c_strHyperlinkAddressTagName, Me.HyperlinkAddress)
            objXmlOutputFile.WriteElementString(c_strHyperlinkSubAddressTagName, Me.HyperlinkSubAddress)

            'Generate the "Inputs" sub-element
            '*******************************

            objXmlOutputFile.WriteStartElement("Inputs")

            ' Me.Inputs merges controls, inputs, mechanisms and right-side inputs and drops
            ' repeats, so a deliverable connected on two sides is listed once.
            For Each objDeliverable In Me.Inputs
                objXmlOutputFile.WriteElementString(c_strUniqueIDTagName, objDeliverable.UniqueID)
            Next

            objXmlOutputFile.WriteFullEndElement() '</Inputs>

            objXmlOutputFile.WriteElementString(c_strLevelTagName, CStr(Me.Level))

            'Generate the "Outputs" sub-element
            '***********************************
            objXmlOutputFile.WriteStartElement(c_strOutputsTagName)

            For Each objDeliverable In Me.Outputs
                objXmlOutputFile.WriteElementString(c_strUniqueIDTagName, objDeliverable.UniqueID)
            Next

            objXmlOutputFile.WriteFullEndElement() '</Outputs>

            'Generate the "Predecessors" sub-element
            '**********************************

            objXmlOutputFile.WriteStartElement("Predecessors")

            'Retrieve a collections of connected activity objects
            For Each objConnect In Me.Predecessors(True)
                'Write the GUID to the XML output file
                objXmlOutputFile.WriteElementString(c_strUniqueIDTagName, objConnect.UniqueID)

            Next

            objXmlOutputFile.WriteFullEndElement() '</Predecessors>

            'Write the Properties
            '*****************************************

            objProperties.WriteXML(objXmlOutputFile)

            'Close off the current element
            objXmlOutputFile.WriteElementString(c_strUniqueIDTagName, Me.UniqueID)
            objXmlOutputFile.WriteFullEndElement()

        End If        'If Not mblnWrittenToXML Then

    End Sub


#End Region

    ''' <summary>
    ''' Finds the ID subshape inside the ID-and-Level container, by name first and otherwise by
    ''' geometry. A shape found by geometry is renamed, so the next lookup by name succeeds. Nothing
    ''' is returned when the container is missing or has no subshapes.
    ''' </summary>
    Private ReadOnly Property IDShape() As Visio.Shape
        Get
            Dim blnFound As Boolean
            Dim shp As Visio.Shape = Nothing
            blnFound = False
            Dim intCounter As Integer

            Dim shpIDAndLevelContainerShape As Visio.Shape = Me.IDAndLevelContainerShape

            If shpIDAndLevelContainerShape IsNot Nothing Then
                With shpIDAndLevelContainerShape.Shapes
                    Try
                        shp = .Item(c_mstrIDShapeName)
                        blnFound = True
                    Catch ex As System.Runtime.InteropServices.COMException
                        ' Only this COM error code is taken as the name not being present; any
                        ' other COM error is rethrown.
                        Select Case ex.ErrorCode
                            Case -2032465660 '&H8BBDB104
                                blnFound = False
                            Case Else
                                Throw ex
                        End Select

                    End Try
                    If Not blnFound Then
                        For intCounter = 1 To .Count
                            If blnFound Then
                                Exit For
                            Else
                                shp = .Item(intCounter)
                                Dim ceX As Visio.Cell = shp.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX)
                                Dim pinX As Double = Math.Round(ceX.Result(Visio.VisUnitCodes.visNoCast), 4)
                                ceX = shp.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormLocPinX)
                                Dim locPinX As Double = Math.Round(ceX.Result(Visio.VisUnitCodes.visNoCast), 4)
                                ' The ID shape is taken to be the first subshape whose PinX equals
                                ' its LocPinX. Both values are rounded to 4 decimals, so
                                ' 0.50000001 and 0.5 compare equal.
                                If pinX = locPinX Then
                                    blnFound = True
                                End If
                            End If
                        Next
                        If blnFound Then
                            shp.Name = c_mstrIDShapeName
                        End If
                    End If
                End With
            End If


            Return shp

        End Get
    End Property

    Private ReadOnly Property LevelShape() As Visio.Shape
        Get
            Dim blnFound As Boolean
            Dim shp As Visio.Shape = Nothing
            blnFound = False
            Dim intCounter As Integer
            Dim shpIDAndLevelContainerShape As Visio.Shape = Me.IDAndLevelContainerShape
            If shpIDAndLevelContainerShape IsNot Nothing Then
                With shpIDAndLevelContainerShape.Shapes
                    Try
                        shp = .Item(c_mstrLevelShapeName)
                        blnFound = True
                    Catch ex As System.Runtime.InteropServices.COMException
                        Select Case ex.ErrorCode
                            Case -2032465660 '&H8BBDB104
                                blnFound = False
                            Case Else
                                Throw ex
                        End Select
                    End Try
                    If Not blnFound Then
                        For intCounter = 1 To .Count

                            If blnFound Then
                                Exit For
                            Else
                                shp = .Item(intCounter)
                                Dim ceX As Visio.Cell = shp.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX)
                                Dim pinX As Double = Math.Round(ceX.Result(Visio.VisUnitCodes.visNoCast), 4)
                                ceX = shp.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormLocPinX)
                                Dim locPinX As Double = Math.Round(ceX.Result(Visio.VisUnitCodes.visNoCast), 4)
                                ' The Level shape is taken to be the first subshape whose PinX
                                ' exceeds its LocPinX, with the same 4-decimal rounding as
                                ' IDShape.
                                If pinX > locPinX Then
                                    blnFound = True
                                End If
                            End If
                        Next
                        If blnFound Then
                            shp.Name = c_mstrLevelShapeName
                        End If
                    End If
                End With
            End If

            Return shp

        End Get
    End Property

    ''' <summary>
    ''' Looked up by name only, with no fallback. It returns Nothing when no subshape has that name,
    ''' which UpgradeActivityTo2_11_2 uses to decide whether to draw one.
    ''' </summary>
    Private ReadOnly Property ResponsibilityShape() As Visio.Shape
        Get
            Dim blnFound As Boolean
            Dim shp As Visio.Shape = Nothing
            blnFound = False

            With Me.Source.Shapes
                Try
                    shp = .Item(c_mstrResponsibilityShapeName)
                    blnFound = True
                Catch ex As System.Runtime.InteropServices.COMException
                    Select Case ex.ErrorCode
                        Case -2032465660 '&H8BBDB104
                            blnFound = False
                        Case Else
                            Throw
                    End Select
                End Try
            End With

            Return shp

        End Get
    End Property

    Private ReadOnly Property IDAndLevelContainerShape() As Visio.Shape
        Get
            Dim blnFound As Boolean
            Dim shp As Visio.Shape = Nothing
            blnFound = False
            Dim intCounter As Integer

            With Me.Source.Shapes
                Try
                    shp = .Item(c_mstrIDAndLevelContainerShapeName)
                    blnFound = True
                Catch ex As System.Runtime.InteropServices.COMException
                    Select Case ex.ErrorCode
                        Case -2032465660 '&H8BBDB104
                            blnFound = False
                        Case Else
                            Throw ex
                    End Select
                End Try
                If Not blnFound Then
                    For intCounter = 1 To .Count
                        If blnFound Then
                            Exit For
                        Else
                            shp = .Item(intCounter)
                            ' The container is taken to be the first subshape holding exactly two
                            ' subshapes, the ID and Level shapes; it is then renamed for later
                            ' lookups.
                            If shp.Shapes.Count = 2 Then
                                blnFound = True
                            End If
                        End If
                    Next
                    If blnFound Then
                        shp.Name = c_mstrIDAndLevelContainerShapeName
                    End If
                End If
            End With

            Return shp

        End Get
    End Property
    Private ReadOnly Property DeprecatedTextShape() As Visio.Shape
        Get
            Return DeprecatedMainShape
        End Get
    End Property

    Private ReadOnly Property DeprecatedMainShape() As Visio.Shape
        Get
            Dim blnFound As Boolean
            Dim shp As Visio.Shape = Nothing
            blnFound = False
            Dim shpLockTextEdit As Visio.Cell
            Dim intCounter As Integer

            With Me.Source.Shapes
                Try
                    shp = .Item(c_mstrMainShapeName)
                    blnFound = True
                    For intCounter = .Count To 1 Step -1
                        If blnFound Then
                            Exit For
                        Else
                            shp = .Item(intCounter)
                            shpLockTextEdit = shp.Cells("LockTextEdit")
                            If CInt(shpLockTextEdit.ResultInt(Visio.VisUnitCodes.visNoCast, 0)) = 0 Then
                                blnFound = True
                            End If
                        End If
                    Next
                    blnFound = True
                Catch ex As System.Runtime.InteropServices.COMException
                    Select Case ex.ErrorCode
                        Case -2032465660 '&H8BBDB104
                            blnFound = False
                        Case Else
                            Throw ex
                    End Select
                End Try
                ' The fallback scans from the last subshape towards the first and takes the first
                ' whose LockTextEdit is 0, then names it so later lookups go by name.
                If Not blnFound Then
                    For intCounter = .Count To 1 Step -1
                        If blnFound Then
                            Exit For
                        Else
                            shp = .Item(intCounter)
                            shpLockTextEdit = shp.Cells("LockTextEdit")
                            If CInt(shpLockTextEdit.ResultInt(Visio.VisUnitCodes.visNoCast, 0)) = 0 Then
                                blnFound = True
                            End If
                        End If
                    Next
                    If blnFound Then
                        shp.Name = c_mstrMainShapeName
                    End If
                End If
            End With

            Return shp

        End Get
    End Property


    ''' <summary>
    ''' Builds this activity's solution XML element by element. Most elements carry an MR attribute
    ''' set to the MatchingReference, or to strID when there is none.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Dim objDeliverable As Deliverable
            Dim objConnect As Activity
            Dim proStringBuilder As New System.Text.StringBuilder
            Dim strMatchingReference As String = Me.MatchingReference
            ' The fallback MR value is the HTML-encoded map path, "#" and the UniqueID, e.g.
            ' "C:\Maps\Top.vdx#{GUID}".
            Dim strID As String = HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID

            gProcessModel.EventProgress.RaiseDisplayProgressMessage("  " & Me.Name, 3)

            proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strActivityTagName, "MR", strMatchingReference))
            proStringBuilder.Append(GetXMLElementWithAttributes(c_strBottomConnectionPointsTagName, CStr(Me.BottomConnectionPoints), "MR", strMatchingReference))

            proStringBuilder.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", strMatchingReference))
            ' Save types at or above CloneSolutionXML also carry the hyperlink address,
            ' sub-address and properties; lower save types omit them.
            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, Me.HyperlinkAddress, "MR", strMatchingReference))
            End If
            proStringBuilder.AppendLine()
            proStringBuilder.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))
            If intSolutionXMLSaveType >= enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, Me.HyperlinkSubAddress, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, Me.HyperlinkSubAddress, "MR", strID))
                End If
            End If

            If Me.IDEFControls.Count = 0 Then
                'Create an empty-element tag
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFControlsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFControlsTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFControlsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFControlsTagName, "MR", strID))
                End If

                For Each objDeliverable In Me.IDEFControls
                    proStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strIDEFControlsTagName))
            End If

            'Write an empty element if no IDEF inputs exist for the current activity
            If Me.IDEFInputs.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFInputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFInputsTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFInputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFInputsTagName, "MR", strID))
                End If
                For Each objDeliverable In Me.IDEFInputs
                    proStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strIDEFInputsTagName))
            End If

            If Me.IDEFMechanisms.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFMechanismsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strIDEFMechanismsTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFMechanismsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strIDEFMechanismsTagName, "MR", strID))
                End If
                For Each objDeliverable In Me.IDEFMechanisms
                    proStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strIDEFMechanismsTagName))
            End If

            Dim activities As Collection = Me.InputActivities
            If activities.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strInputActivitiesTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strInputActivitiesTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strInputActivitiesTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strInputActivitiesTagName, "MR", strID))
                End If
                For Each objConnect In activities
                    proStringBuilder.Append(objConnect.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strInputActivitiesTagName))
            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, CStr(Me.LeftConnectionPoints), "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strLeftConnectionPointsTagName, CStr(Me.LeftConnectionPoints), "MR", strID))
            End If


            ' Level is written only for ComponentSolutionXML and omitted for every other save
            ' type.
            If intSolutionXMLSaveType = enumSolutionXMLSaveType.trMultiFileCatalogue Then

                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", strID))
                End If

            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", strID))
            End If

            Dim outactivities As Collection = Me.OutputActivities
            If outactivities.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputActivitiesTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputActivitiesTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputActivitiesTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputActivitiesTagName, "MR", strID))
                End If
                For Each objConnect In outactivities
                    proStringBuilder.Append(objConnect.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strOutputActivitiesTagName))
            End If

            If Me.Outputs.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strOutputsTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strOutputsTagName, "MR", strID))
                End If
                For Each objDeliverable In Me.Outputs
                    proStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                    proStringBuilder.AppendLine()
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strOutputsTagName))
            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", strID))
            End If
            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", strID))
            End If

            If Not intSolutionXMLSaveType < enumSolutionXMLSaveType.trSingleFileCatalogue Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, "MR", strID))
                End If
                Dim objProperty As [Property]
                For Each objProperty In Me.Properties
                    If Me.MatchingReference IsNot Nothing Then
                        proStringBuilder.Append(objProperty.SolutionXML2(strMatchingReference))
                    Else
                        proStringBuilder.Append(objProperty.SolutionXML2(strID))
                    End If
                Next objProperty
                proStringBuilder.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, CStr(Me.RightConnectionPoints), "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strRightConnectionPointsTagName, CStr(Me.RightConnectionPoints), "MR", strID))
            End If

            If Me.RightSideInputs.Count = 0 Then
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strRightSideInputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementEmptyWithAttributes(c_strRightSideInputsTagName, "MR", strID))
                End If
            Else
                If Me.MatchingReference IsNot Nothing Then
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strRightSideInputsTagName, "MR", strMatchingReference))
                Else
                    proStringBuilder.Append(GetXMLElementOpenWithAttributes(c_strRightSideInputsTagName, "MR", strID))
                End If
                For Each objDeliverable In Me.RightSideInputs
                    proStringBuilder.Append(objDeliverable.SolutionXMLReferenceID2)
                Next
                proStringBuilder.Append(GetXMLElementClose(c_strRightSideInputsTagName))
            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", strID))
            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", strID))

            End If

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, CStr(Me.TopConnectionPoints), "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strTopConnectionPointsTagName, CStr(Me.TopConnectionPoints), "MR", strID))
            End If

            proStringBuilder.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            proStringBuilder.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))

            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference))
            End If
            If Me.MatchingReference IsNot Nothing Then
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", strMatchingReference))
            Else
                proStringBuilder.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", strID))
            End If

            proStringBuilder.Append(GetXMLElementClose(c_strActivityTagName))

            Return proStringBuilder.ToString
        End Get

    End Property

    ''' <summary>
    ''' The UniqueID is HTML-encoded here, which is why the solution XML readers below decode each
    ''' ID before using it.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXMLReferenceID As String
        Get
            Return "<ActivityID>" & HTMLEncodeString(Me.UniqueID) & "</ActivityID>"

        End Get
    End Property 'SolutionXMLReferenceID

    Friend Overrides ReadOnly Property SolutionXMLReferenceID2() As String
        Get
            Dim proStringBuilder As New System.Text.StringBuilder

            proStringBuilder.Append(GetXMLElementWithAttributes(c_strActivityIDTagName, Me.UniqueID(), "MR", Me.UniqueID()))

            Return proStringBuilder.ToString

        End Get
    End Property


#Region "Private Functions and Subs"

    ''' <summary>
    ''' Creates a Node for this activity on a page of objMap, using this activity's map when objMap
    ''' is Nothing, and points the hyperlink sub-address at that page. objMap is ByRef, so a
    ''' caller's Nothing is replaced with the map used.
    ''' </summary>
    Private Sub CreateNode(ByRef objMap As Map, ByVal blnTargetFileExists As Boolean)

        If objMap Is Nothing Then objMap = Me.ParentMap

        '********************************************
        Dim blnUsedActivityName As String
        Dim objVisioDocument As Visio.Document
        Dim objVisioPage As Visio.Page
        Dim shpNode As Visio.Shape
        Dim sngPageX As Single
        Dim sngPageY As Single
        Dim blnDrillDownToMerge As Boolean
        Dim objOutputMapPageObject As MapPage
        Dim objNode As Node

        If blnTargetFileExists Then
            'Decide the target Visio page that will contain the PN Node object:
            'an empty document's first page is used, otherwise a new Visio page is added
            objVisioDocument = objMap.Document
            Dim objVisioPages As Visio.Pages = objVisioDocument.Pages
            ' An empty document's first page is reused instead of a new page being added, so
            ' drilling into a blank map leaves no empty extra page.
            blnDrillDownToMerge = DocIsEmpty(objVisioDocument)

            If blnDrillDownToMerge Then
                objVisioPage = objVisioPages.Item(1)
            Else
                objVisioPage = objVisioPages.Add()
            End If

            ProcessNavigatorSupport.DoEvents()

            'If objMap does not already contain objVisioPage then add it to the map 
            If Not objMap.MapPageExists(objVisioPage.Name) Then
                objMap.AddMapPage(objVisioPage, True)
            End If

            Dim shpMapPageShapeMaster As Visio.Shape = objVisioPage.PageSheet

            ' MapPages are keyed by the map's full path, "!" and the page sheet's GUID, e.g.
            ' "C:\Maps\Top.vdx!{GUID}". AddMapPage above must have registered the page for this
            ' lookup to succeed.
            objOutputMapPageObject = objMap.MapPages.Item(objMap.FullPathAndFileName & "!" & shpMapPageShapeMaster.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID))
        Else
            ' When the target file is not on disk, the node goes on the map's template target page
            ' instead of a new Visio page.
            objOutputMapPageObject = objMap.GetTemplateTargetPage
        End If

        'Name the Visio PN Node page the same name as the PN Activity if this setting is set
        If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Name Page as processobjects.activity", True)) Then
            ' Page renaming defaults to on when the registry value is absent. The page takes
            ' whatever name GetPNMapPageName returns for the activity name in this document.
            blnUsedActivityName = GetPNMapPageName(Me.Name, objMap.Document, True)
            objOutputMapPageObject.Name = blnUsedActivityName
        End If

        'Set a temporary HyperlinkAddress until the activity is attached to the node
        If Me.HyperlinkAddress = "" Then Me.HyperlinkAddress = "TQSRTYDE"

        Me.HyperlinkSubAddress = objOutputMapPageObject.Name

        If objOutputMapPageObject.Node Is Nothing Then

            'Calculate where to place the Visio PN Node object on the page
            sngPageX = GetPageCentreX(objOutputMapPageObject.Source)
            sngPageY = GetPageCentreY(objOutputMapPageObject.Source)
            objOutputMapPageObject.DisabledWindowsCount += 1
            shpNode = DropShape(objOutputMapPageObject.Source, ProcessNavigatorSupport.StencilFileName, c_strNodeTagName, sngPageX, sngPageY)

            If Not shpNode Is Nothing Then
                ' Pending Visio events are processed first, so the page's own handler can create
                ' the Node before the fallback check below.
                ProcessNavigatorSupport.DoEvents()
                If objOutputMapPageObject.Node Is Nothing Then 'The Node is created on the Page Add Window Selection event handler for objOutputMapPageObject page and is the same object
                    objOutputMapPageObject.Add(shpNode)
                End If

            End If

        End If

        objNode = objOutputMapPageObject.Node
        ' The placeholder address set earlier is cleared only inside this block, so when no node
        ' results it stays on the activity.
        If objNode IsNot Nothing Then

            objNode.Name = Me.Name
            ' Clear the value of HyperlinkAddress now that we have attached this activity
            ' to the node on the new or existing page.
            If Me.HyperlinkAddress = "TQSRTYDE" Then Me.HyperlinkAddress = ""

            ' Role and version-management auto-fill both default to off when their registry values
            ' are absent.
            If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto-fill Node Roles", False)) Then
                objNode.PopulateRoles()
            End If

            If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", "Auto-fill Node Version Management", False)) Then
                objNode.PopulateVersionManagement()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Deletes only the first hyperlink, clears the cached addresses and returns the drill-down
    ''' behaviour to the default.
    ''' </summary>
    Public Sub CleanUpDrillDown()
        Me.Shadow = False
        If Me.Hyperlinks.Count > 0 Then Call Me.Hyperlinks(1).Delete()
        Me.HyperlinkAddressCache = ""
        Me.HyperlinkSubAddressCache = ""
        Me.SetDrillDownBehaviour(enumDrillDownBehaviour.trDrillDownDefault)
    End Sub

    Private Sub Class_Initialize_Renamed()

        'Initialise the Encyclopaedia objects that are used to store
        'the GUID list of related Deliverables and Activities
        '*****************************************************
        mencOutputs = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencIDEFControls = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencIDEFInputs = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencIDEFMechanisms = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencInputActivities = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencOutputActivities = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        mencRSI = New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia

        ' Raised from every constructor after the relation lists exist but before the constructor
        ' has finished, so handlers see an activity that is not fully set up.
        gProcessModel.Maps.FireActivityAdded()
    End Sub

    Private Sub InitialiseIDEFControlsFromSolutionXML(ByVal xmlnodeIDEFControls As XmlNode)

        ' Name               : InitialiseIDEFControlsFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the IDEFControls collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        ' Only children carrying the ID tag are read and other children are ignored; an element
        ' without children leaves the list empty.
        If xmlnodeIDEFControls.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeIDEFControls.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strDeliverableIDTagName Then

                    ' IDs are HTML-encoded when written (see SolutionXMLReferenceID), so they are
                    ' decoded before being used as keys.
                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencIDEFControls.Add(strGUID, strGUID)

                End If
            Next
        End If 'xmlnodeIDEFControls.HasChildNodes
    End Sub

    Private Sub InitialiseIDEFInputsFromSolutionXML(ByVal xmlnodeIDEFInputs As XmlNode)

        ' Name               : InitialiseIDEFInputsFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the IDEFInputs collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeIDEFInputs.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeIDEFInputs.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strDeliverableIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencIDEFInputs.Add(strGUID, strGUID)

                End If
            Next
        End If 'xmlnodeIDEFInputs.HasChildNodes
    End Sub

    Private Sub InitialiseIDEFMechanismsFromSolutionXML(ByVal xmlnodeIDEFMechanisms As XmlNode)

        ' Name               : InitialiseIDEFMechanismsFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the IDEFMechanisms collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeIDEFMechanisms.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeIDEFMechanisms.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strDeliverableIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencIDEFMechanisms.Add(strGUID, strGUID)

                End If
            Next
        End If ' xmlnodeIDEFMechanisms.HasChildNodes
    End Sub

    Private Sub InitialiseInputActivitiesFromSolutionXML(ByVal xmlnodeInputActivities As XmlNode)

        ' Name               : InitialiseInputActivitiesFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the InputActivities collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeInputActivities.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeInputActivities.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strActivityIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencInputActivities.Add(strGUID, strGUID)

                End If
            Next
        End If ' If xmlnodeInputActivities.HasChildNodes
    End Sub

    Private Sub InitialiseOutputActivitiesFromSolutionXML(ByVal xmlnodeOutputActivities As XmlNode)

        ' Name               : InitialiseOutputActivitiesFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the OutputActivities collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeOutputActivities.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeOutputActivities.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strActivityIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencOutputActivities.Add(strGUID, strGUID)

                End If
            Next
        End If  'xmlnodeOutputActivities.HasChildNodes
    End Sub

    Private Sub InitialiseOutputsFromSolutionXML(ByVal xmlnodeOutputs As XmlNode)

        ' Name               : InitialiseOutputsFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the Outputs collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeOutputs.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeOutputs.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strDeliverableIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencOutputs.Add(strGUID, strGUID)

                End If
            Next
        End If   'xmlnodeOutputs.HasChildNodes
    End Sub

    Private Sub InitialiseRightSideInputsFromSolutionXML(ByVal xmlnodeRightSideInputs As XmlNode)

        ' Name               : InitialiseRightSideInputsFromSolutionXML
        '  Inputs             : None
        '  Returns            : Nothing
        '  Description        : Adds GUIDS to the RightSideInputs collection

        'The internal variable used to add each ID in the string collection
        '*******************************************************************
        Dim strGUID As String

        If xmlnodeRightSideInputs.HasChildNodes Then
            For Each xmlnodeChild As XmlNode In xmlnodeRightSideInputs.ChildNodes
                'This examination would not be required if the input was a schema validated XML file 
                If xmlnodeChild.Name = c_strDeliverableIDTagName Then

                    strGUID = HTMLDecodeString(xmlnodeChild.InnerText)

                    mencRSI.Add(strGUID, strGUID)

                End If
            Next
        End If    'xmlnodeRightSideInputs.HasChildNodes
    End Sub

    ''' <summary>
    ''' Replaces the text after the "ID: " or "Level: " prefix with a field showing the activity's
    ''' ID or Level property. Only the ID and Level shapes are handled; for any other name
    ''' strPropertyName stays Nothing.
    ''' </summary>
    Private Function SetTextField(ByVal shpObj As Visio.Shape) As Boolean
        Dim blnSuccess As Boolean
        Dim shpSetFLDCell As Visio.Cell
        Dim curSetFDLFormula As String
        Dim visRow As Visio.Row
        Dim sec As Visio.Section
        Dim i As Integer
        Dim propName As String
        Dim strID As String = Nothing
        Dim strPropertyName As String = Nothing
        blnSuccess = False
        'Lock the text against editing while the text field is being set
        shpSetFLDCell = shpObj.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowLock, Visio.VisCellIndices.visLockTextEdit)
        curSetFDLFormula = shpSetFLDCell.Formula
        ' The text lock is cleared while the field is inserted, and the saved formula is put back
        ' afterwards.
        shpSetFLDCell.Formula = False

        'Delete the text fields previously used to hold this information. Their identities have been moved to
        'the Activity shape's Text User-defined Cell
        If Me.ParentMap.EngineVersion.Major >= 11 Then
            sec = shpObj.Section(Visio.VisSectionIndices.visSectionTextField)
            ' Rows are deleted from the last index down, so deleting one row does not shift the
            ' rows still to be deleted. This runs only when the map's engine major version is 11
            ' or higher.
            For i = sec.Count - 1 To 0 Step -1
                visRow = sec.Row(i)
                shpObj.DeleteRow(Visio.VisSectionIndices.visSectionTextField, i)
            Next
        End If

        Select Case shpObj.Name
            Case c_mstrIDShapeName
                strID = "ID: "
                strPropertyName = "ID"
            Case c_mstrLevelShapeName
                strID = "Level: "
                strPropertyName = c_strLevelTagName
        End Select

        If Me.Properties.Item(strPropertyName).Value = "" Then Me.Properties.Item(strPropertyName).Value = ""
        With shpObj.Characters
            ' The range starts after the prefix, so the prefix stays as literal text and the field
            ' takes the rest. The field formula refers to the activity sheet by ID; an activity
            ' with ID 5 gives "Sheet.5!Prop.ID".
            .Begin = Len(strID)
            propName = String.Concat("Sheet.", CStr(Me.Source.ID()), "!Prop.", strPropertyName)
            .AddCustomField(propName, 0)
            shpSetFLDCell.Formula = curSetFDLFormula
        End With

        blnSuccess = True

        Return blnSuccess
    End Function

#Region "Upgrade Sub functions"

    Private Function UpgradeActivityTo2_6_1() As Boolean

        'Function Description:-
        'Add Description Visio Custom Property for the Activity and
        'make it visible


        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.6.0", 2)

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnSuccessful As Boolean = False
        'Objects
        Dim shpActivity As Visio.Shape = Source
        Dim shpCellHide As Visio.Cell


        'Set hide property
        '**********************************
        If Not shpActivity.CellExists("Prop.Description.Invisible", 0) Then
            'Add the cell
            GetOrMakeCustomProperty(shpActivity, "Description", True, False)

        End If


        shpCellHide = shpActivity.Cells("Prop.Description.Invisible")
        SetFormula(shpCellHide, CStr(False), False)
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_6_1
        blnSuccessful = True


        Return blnSuccessful

    End Function

    Private Function UpgradeActivityTo2_7_0() As Boolean
        'Function Description:-
        'The version was done so that all Activity shapes
        'references to 2.6.1 can be inspected for
        'corresponding references to version 2.7.0

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.6.l", 2)


        'Update Version property
        '**********************************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_7_0
        blnSuccessful = True

        Return blnSuccessful

    End Function

    Private Function UpgradeActivityTo2_8_1() As Boolean

        'Function Description:-
        'Changes the hyperlinks to .vsd files into
        'relative hyperlinks to the corresponding .vdx files

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean
        Dim strAddress As String
        Dim strNewAddress As String
        Dim strFileAddress As String
        Dim strTemp As String = Nothing
        blnUpgradeSuccessful = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.7.0", 2)

        Dim intPos As Integer

        For Each hl As Hyperlink In Me.Hyperlinks
            strAddress = hl.Address
            strTemp = Nothing

            'If the hyperlink has an address then proceed to upgrade it
            '************************************************************

            If GetAmendedStringValue(strAddress) <> "" Then
                'Separate out the file name from the bookmark (HyperlinkSubAddress)
                intPos = strAddress.IndexOf("#"c)
                ' The part after '#' is kept and re-appended after the extension change, so
                ' "Sub.vsd#Page-2" becomes "Sub.vdx#Page-2". An absolute path is first made
                ' relative to this map.
                If intPos >= 0 Then
                    If intPos < strAddress.Length Then strTemp = strAddress.Substring(intPos + 1)
                    strFileAddress = strAddress.Substring(0, intPos)
                Else
                    strFileAddress = strAddress
                End If

                ' Only .vsd targets change, with the extension compared ignoring case; other
                ' hyperlinks are left as they are.
                If UCase(GetExtension(strFileAddress)) = "VSD" Then
                    strNewAddress = System.IO.Path.ChangeExtension(strFileAddress, ".vdx")
                    If Not IsRelativePath(strNewAddress) Then
                        strNewAddress = GetRelativePath(Me.ParentMap.FullPathAndFileName, strNewAddress)
                    End If

                    If strTemp <> "" Then strNewAddress = strNewAddress & "#" & strTemp

                    hl.Address = strNewAddress
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Changed file reference " & strAddress & " to " & strNewAddress, 2)
                End If
            End If 'GetAmendedStringValue(strAddress) <> ""
        Next hl

        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_8_1
        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful


    End Function

    Private Function UpgradeActivityTo2_8_3() As Boolean

        'Function Description:-
        'The version was done so that all Activity shapes
        'references to 2.8.2 can be inspected for
        'corresponding references to version 2.8.3

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.8.2", 2)

        'Delete the unused property
        Me.Properties.DeleteProperty("ExternalFileName")

        'Update Version property
        '**********************************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_8_3
        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful


    End Function


    Private Function UpgradeActivityTo2_9_1() As Boolean

        'Function Description:-
        'Adds the Shadow Action row to the Activity shape

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim locCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim locTextInfo As System.Globalization.TextInfo = locCultureInfo.TextInfo
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.0", 2)

        'Insert the shadow subpage Action row if necessary (Only occurs in Activity shapes)
        Dim intCounter As Integer
        Dim blnShadowRowFound As Boolean
        Dim intInsertPosn As Integer
        Dim iNewRow As Integer
        Dim shpActionCell As Visio.Cell
        Dim shpSource As Visio.Shape = Me.Source
        intCounter = 0
        ' The Decision Help row is found by its exact formula text, built with the current
        ' culture's list separator. A row stored with another separator is not matched, and the
        ' Shadow row then goes at the end of the section.
        While intCounter <= (0 + shpSource.RowCount(Visio.VisSectionIndices.visSectionAction) - 1) And Not blnShadowRowFound
            'Check for the presence of the Decision Help row
            If shpSource.CellsSRC(Visio.VisSectionIndices.visSectionAction, intCounter, Visio.VisCellIndices.visActionMenu).Formula = "IF(Prop.Decision=FALSE" & _
                     locTextInfo.ListSeparator & """Activity Help""" & _
                     locTextInfo.ListSeparator & """Decision Help"")" Then
                blnShadowRowFound = True

            Else
                intCounter += 1
            End If
        End While
        If blnShadowRowFound Then
            intInsertPosn = 0 + intCounter
        Else
            intInsertPosn = 0 + shpSource.RowCount(Visio.VisSectionIndices.visSectionAction)
        End If
        ' AddRow inserts at intInsertPosn and moves the Decision Help row down, so Shadow appears
        ' just above it in the menu. The version check in Upgrade keeps this row from being added
        ' twice.
        iNewRow = shpSource.AddRow(Visio.VisSectionIndices.visSectionAction, intInsertPosn, Visio.VisRowTags.visTagDefault)
        shpActionCell = shpSource.CellsSRC(Visio.VisSectionIndices.visSectionAction, iNewRow, Visio.VisCellIndices.visActionAction)
        ' The action toggles Prop.Shadow and the Checked cell mirrors it, so the menu item shows a
        ' tick while the shadow is on.
        SetFormula(shpActionCell, "=SETF(""Prop.Shadow""" & locTextInfo.ListSeparator & _
                                            "NOT(Prop.Shadow))", False)
        shpActionCell = shpSource.CellsSRC(Visio.VisSectionIndices.visSectionAction, iNewRow, Visio.VisCellIndices.visActionMenu)
        SetFormula(shpActionCell, "=""Shadow""", False)

        shpActionCell = shpSource.CellsSRC(Visio.VisSectionIndices.visSectionAction, iNewRow, Visio.VisCellIndices.visActionChecked)
        SetFormula(shpActionCell, "=Prop.Shadow", False)

        shpSource = Nothing

        'Update Version property
        '**********************************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_9_1
        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    ''' <summary>
    ''' Returns False when the ID or Level shape cannot be found. ShapeVersion then stays at the
    ''' earlier value, and no later upgrade step runs.
    ''' </summary>
    Private Function UpgradeActivityTo2_9_2() As Boolean

        'Function Description:-
        'Replaces the text of the ID and Level shapes with text fields
        'that reference the Activity's ID and Level properties

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        Dim shpTFD As Visio.Shape 'Used to refer to the Shape whose text is a TextField
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.1", 2)

        'Only proceed if the ID and Level shapes exist
        If ValidateUpgradeActivityTo2_9_2() Then

            'Set the TextField of the ID shape
            shpTFD = IDShape
            If shpTFD IsNot Nothing Then
                blnUpgradeSuccessful = SetTextField(shpTFD)
            End If

            'Set the TextField of the Level shape
            If blnUpgradeSuccessful Then
                shpTFD = LevelShape
                If shpTFD IsNot Nothing Then
                    blnUpgradeSuccessful = SetTextField(shpTFD)
                End If
            End If

            If blnUpgradeSuccessful Then
                'Update Version property
                '********************
                Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_9_2
                blnUpgradeSuccessful = True
            End If
        End If
        Return blnUpgradeSuccessful
    End Function

    Private Function UpgradeActivityTo2_9_3() As Boolean

        'Function Description:-
        'The version was done so that all Activity shapes
        'references to 2.9.2 can be inspected for
        'corresponding references to version 2.9.3

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.2", 2)

        'Make the cell refer to the Description property
        Dim shpCE As Visio.Cell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowMisc, 16)

        SetFormula(shpCE, "Prop.Description", True)

        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_9_3
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful


    End Function


    Private Function UpgradeActivityTo2_10_0() As Boolean
        'Function Description:-
        'Updates the Version from 2.9.3 to 2.10.0

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.9.3", 2)


        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_10_0
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_10_1() As Boolean

        '**************************************************************************************
        'PN_1900: Upgraded the Properties.Description Value=""  
        'Getting the Description property of the Activity and checking the Value; if it is empty
        'it is set to Value=""
        '**************************************************************************************

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.10.0", 2)

        'PN_1900
        'Updates the Description to Value=""  by getting Properties.Description
        'and checking the Value and setting it to Value=""
        '********************************************************************************
        Dim objPropDescription As [Property] = Me.Properties.Item("Description")
        If objPropDescription.Value = "" Then
            objPropDescription.Value = ""
        End If

        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_10_1
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful
    End Function

    Private Function UpgradeActivityTo2_11_0() As Boolean
        'Function Description:-

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.10.1", 2)


        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_11_0
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_11_1() As Boolean
        'Function Description:-

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.11.0", 2)


        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_11_1
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_11_2() As Boolean
        'Function Description:-

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.11.1", 2)

        Dim blnResponsibilityShapeIsNew As Boolean
        Dim intID As Integer = Me.Source.ID
        Dim shpResponsibility As Visio.Shape = Me.ResponsibilityShape
        Dim shpIDAndLevel As Visio.Shape = Me.IDAndLevelContainerShape
        Dim shpTFD As Visio.Shape 'Used to refer to the Shape whose text is a TextField

        ' The Responsibility rectangle is drawn only when absent. Its size and position are
        ' formulas copied from the ID-and-Level container, so it follows that shape. This step
        ' uses the container and the ID shape without checking for Nothing, so both must exist.
        If shpResponsibility Is Nothing Then
            blnResponsibilityShapeIsNew = True
            shpResponsibility = Me.Source.DrawRectangle(0.0R, 0.0R, 1.0R, 1.0R)
            With shpResponsibility
                .Name = c_mstrResponsibilityShapeName
                .NameU = c_mstrResponsibilityShapeName
                CopyCellFormula(.Cells(c_strHeightTagName), shpIDAndLevel.Cells(c_strHeightTagName), shpIDAndLevel, VisioSupport.enumCellType.trMeasurement)
                CopyCellFormula(.Cells(c_strWidthTagName), shpIDAndLevel.Cells(c_strWidthTagName), shpIDAndLevel, VisioSupport.enumCellType.trMeasurement)
                CopyCellFormula(.Cells("PinX"), shpIDAndLevel.Cells("PinX"), shpIDAndLevel, VisioSupport.enumCellType.trX)
                CopyCellFormula(.Cells("PinY"), shpIDAndLevel.Cells("PinY"), shpIDAndLevel, VisioSupport.enumCellType.trY)
                .TextStyle = "Text Only"
                .LineStyle = "Proc Nav Node Title"
                .FillStyle = "Proc Nav Node Title"
                shpTFD = Me.IDShape
                'Changes to the height of the IDAndLevel shape will make the changes to the TextFieldShape's text size important
                CopyCellFormula(.Cells("Char.Size"), shpTFD.Cells("Char.Size"), shpTFD, VisioSupport.enumCellType.trMeasurement)
                .Cells("Para.HorzAlign").Formula = "=1"
                .Cells("VerticalAlign").Formula = "=1"
            End With

        End If

        'Need to add the InfoBoxText Cell and set its value to the Responsibility text field
        With Me.Source
            'Create the Responsibility custom property if it does not already exist
            If .CellExists("Prop.Responsibility", 0) = 0 Then
                'Add a new custom property
                .AddNamedRow(Visio.VisSectionIndices.visSectionProp, "Responsibility", Visio.VisRowTags.visTagDefault)
                'Label
                With .Cells("Prop.Responsibility.Label")
                    .Formula = "=""Responsibility"""
                End With
                'Prompt
                With .Cells("Prop.Responsibility.Prompt")
                    .Formula = "=""Responsibility"""
                End With
                'Invisible
                With .Cells("Prop.Responsibility.Invisible")
                    .Formula = "=FALSE"
                End With
                'Verify
                With .Cells("Prop.Responsibility.Verify")
                    .Formula = "=FALSE"
                End With
                'Value (Default)
                With .Cells("Prop.Responsibility")
                    .Formula = "="""""
                End With
            End If

            'Create the InfoBoxText custom property if it does not already exist
            If .CellExists("Prop.InfoBoxText", 0) = 0 Then
                'Add a new custom property
                .AddNamedRow(Visio.VisSectionIndices.visSectionProp, "InfoBoxText", Visio.VisRowTags.visTagDefault)
                'Invisible
                With .Cells("Prop.InfoBoxText.Invisible")
                    .Formula = "=TRUE"
                End With
                'Verify
                With .Cells("Prop.InfoBoxText.Verify")
                    .Formula = "=FALSE"
                End With
                'Value (Default)
                With .Cells("Prop.InfoBoxText")
                    ' InfoBoxText mirrors Responsibility, and the new rectangle's text field shows
                    ' InfoBoxText, so editing Responsibility changes the rectangle's text.
                    .Formula = "=Prop.Responsibility"
                End With
            End If
        End With

        'Now create the TextField on the Responsibility shape and set its value
        If blnResponsibilityShapeIsNew Then
            With shpResponsibility.Characters
                .Begin = 0
                .AddCustomField("Sheet." & CStr(Me.Source.ID()) & "!Prop.InfoBoxText", 0)
            End With

            Dim shpLockTextEdit As Visio.Cell

            'This stops a user from being allowed to edit the text through the text pointer tool 
            shpLockTextEdit = shpResponsibility.Cells("LockTextEdit")
            shpLockTextEdit.Formula = "=1"


        End If

        'Add the AdditionalInfo custom property if it is not already there
        With Me.Source()
            If .CellExists("Prop.AdditionalInfo", 0) = 0 Then
                .AddNamedRow(Visio.VisSectionIndices.visSectionProp, "AdditionalInfo", Visio.VisRowTags.visTagDefault)
                'Invisible
                With .Cells("Prop.AdditionalInfo.Invisible")
                    .Formula = "=TRUE"
                End With
                'Verify
                With .Cells("Prop.AdditionalInfo.Verify")
                    .Formula = "=FALSE"
                End With
                'Type - Visio use number code to specify the list type
                With .Cells("Prop.AdditionalInfo.Type")
                    .Formula = "=1"
                End With


                'Format
                With .Cells("Prop.AdditionalInfo.Format")
                    .Formula = "=""Level and ID;Info Box"""
                End With
            End If
        End With

        UpgradeAdditionalInfoUsePageProp()

        'Add the text shape behaviour
        '******************************
        With shpResponsibility
            With .Cells("Geometry1.NoShow")
                ' Both NoShow formulas look up Prop.AdditionalInfo in its own Format list, "Level
                ' and ID;Info Box". "Level and ID" gives 0 and shows the ID-and-Level shape; "Info
                ' Box" gives 1 and shows this Responsibility shape. With ShowLevelAndID false,
                ' both stay hidden. GUARD keeps the formulas from being overwritten.
                .Formula = "GUARD(NOT(AND(Sheet." & CStr(intID) & "!Prop.ShowLevelAndID,LOOKUP(Sheet." & CStr(intID) & "!Prop.AdditionalInfo,Sheet." & CStr(intID) & "!Prop.AdditionalInfo.Format)=1)))"
            End With

            With .Cells("HideText")
                ' The text hides together with the geometry, so the Responsibility text never
                ' shows over a hidden rectangle.
                .Formula = "GUARD(Geometry1.NoShow)"

            End With
        End With

        With shpIDAndLevel
            With .Cells("Geometry1.NoShow")
                .Formula = "GUARD(NOT(AND(Sheet." & CStr(intID) & "!Prop.ShowLevelAndID,LOOKUP(Sheet." & CStr(intID) & "!Prop.AdditionalInfo,Sheet." & CStr(intID) & "!Prop.AdditionalInfo.Format)=0)))"
            End With
        End With

        shpTFD = Me.DeprecatedTextShape
        ' The text shape is brought in front of the other subshapes, including a Responsibility
        ' rectangle drawn during this step.
        shpTFD.BringToFront()

        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_11_2
        blnUpgradeSuccessful = True


        Return blnUpgradeSuccessful

    End Function


    ''' <summary>
    ''' Moves AdditionalInfo to a page-level setting. The page sheet, or the master's page sheet,
    ''' holds the index, and the activity's own property reads the chosen text from it.
    ''' </summary>
    Private Sub UpgradeAdditionalInfoUsePageProp()

        Dim shpParent As Visio.Shape = Nothing
        Dim objMaster As Visio.Master
        Dim objPage As Visio.Page

        'Dereference the parent shape
        '**********************************
        Select Case ObjectType
            ' ObjectType must be a master or a shape. For any other value shpParent is still
            ' Nothing when it is used below.
            Case enumObjectType.trVisioMaster
                objMaster = Source.ContainingMaster
                shpParent = objMaster.PageSheet
            Case enumObjectType.trVisioShape
                objPage = Source.ContainingPage
                shpParent = objPage.PageSheet
        End Select

        'Add the AdditionalInfo custom property if it is not already there
        With shpParent
            If .SectionExists(Visio.VisSectionIndices.visSectionProp, 0) = 0 Then
                .AddSection(Visio.VisSectionIndices.visSectionProp)
            End If
            If .CellExists("Prop.AdditionalInfo", 0) = 0 Then
                .AddNamedRow(Visio.VisSectionIndices.visSectionProp, "AdditionalInfo", Visio.VisRowTags.visTagDefault)
            End If
            'Invisible
            With .Cells("Prop.AdditionalInfo.Invisible")
                .Formula = "=TRUE"
            End With
            'Verify
            With .Cells("Prop.AdditionalInfo.Verify")
                .Formula = "=FALSE"
            End With

            'Page Prop value
            With .Cells("Prop.AdditionalInfo")
                ' Page shapes take the application's ActivityAdditionalInfo setting, and masters
                ' always get 1. Because this runs on every call, re-running it (as the 2.13.1 step
                ' does) resets the page value to the current setting.
                If ObjectType = enumObjectType.trVisioShape Then
                    .Formula = "=" & CStr(CInt(ProcessNavigatorSupport.ActivityAdditionalInfo))
                Else
                    .Formula = "=" & CStr(1)
                End If
            End With

        End With
        shpParent = Nothing

        'Make the Activity's AdditionalInfo custom property refer to the page property
        With Me.Source
            If .SectionExists(Visio.VisSectionIndices.visSectionProp, 0) = 0 Then
                .AddSection(Visio.VisSectionIndices.visSectionProp)
            End If
            If .CellExists("Prop.AdditionalInfo", 0) = 0 Then
                .AddNamedRow(Visio.VisSectionIndices.visSectionProp, "AdditionalInfo", Visio.VisRowTags.visTagDefault)
            End If

            'Page Prop value
            With .Cells("Prop.AdditionalInfo")

                ' The activity now takes its value from the page. INDEX picks the Format item at
                ' the page's index, so a page value of 1 with Format "Level and ID;Info Box" gives
                ' "Info Box". Every activity on the page follows one page setting.
                .Formula = "=INDEX(ThePage!Prop.AdditionalInfo,Prop.AdditionalInfo.Format)"

            End With


        End With
    End Sub

    Private Function UpgradeActivityTo2_12_0() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.11.2", 2)


        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_12_0

        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_12_1() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.12.0", 2)
        Dim pro As Renvarex.ProcessNavigator.Common.ProcessObjects.[Property]
        'Add the Totaleffort custom property if it is not already there
        pro = Me.Properties.Item("TOTALEFFORT")

        With pro
            If .Value = "" Then
                .Value = ""
            End If
            .Description = "Total Effort (man-hours)"
            .VisioDataType = enumVisioDataTypes.trNumber
            .Visible = True
        End With

        'Add the Totalcost custom property if it is not already there
        pro = Me.Properties.Item("TOTALCOST")

        With pro
            If .Value = "" Then
                .Value = ""
            End If
            .Description = "Total Cost"
            .VisioDataType = enumVisioDataTypes.trNumber
            .Visible = True
        End With

        'Add the ElapsedTime custom property if it is not already there
        pro = Me.Properties.Item("ELAPSEDTIME")

        With pro
            If .Value = "" Then
                .Value = ""
            End If
            .Description = "Elapsed time (days)"
            .VisioDataType = enumVisioDataTypes.trNumber
            .Visible = True
        End With

        'Add the Frequencyofoccurence custom property if it is not already there
        pro = Me.Properties.Item("FREQUENCYOFOCCURRENCE")

        With pro
            If .Value = "" Then
                .Value = ""
            End If
            .Description = "Frequency Of Occurrence (weekly)"
            .VisioDataType = enumVisioDataTypes.trNumber
            .Visible = True
        End With


        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_12_1

        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_13_0() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.12.1", 2)

        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_13_0

        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_13_1() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.13.0", 2)

        UpgradeAdditionalInfoUsePageProp()
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_13_1

        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_13_2() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.13.1", 2)
        Dim shpTFD As Visio.Shape = Me.DeprecatedTextShape
        shpTFD.BringToFront()
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_13_2
        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_13_3() As Boolean

        Dim blnUpgradeSuccessful As Boolean = False

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.13.2", 2)

        Dim c As Integer = Me.Source.Shapes.Count

        For i As Integer = 1 To c
            ' FormulaForce writes the cell even where it is guarded. The loop covers each direct
            ' subshape of the activity.
            Me.Source.Shapes.Item(i).CellsSRC(1, 5, 2).FormulaForce = "="
        Next
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_13_3

        blnUpgradeSuccessful = True
        Return blnUpgradeSuccessful

    End Function

    Private Function UpgradeActivityTo2_14_0() As Boolean
        'Function Description:-
        'Not required for v2.14.0, only the version is updated

        'the return value of this function
        'UpgradeSuccessful is *False* by default
        Dim blnUpgradeSuccessful As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.13.0", 2)


        'Update Version property
        '********************
        Me.Properties.Item("ShapeVersion").Value = c_mstrActivityVersion2_14_0
        blnUpgradeSuccessful = True

        Return blnUpgradeSuccessful

    End Function
    Private Function ValidateUpgradeActivityTo2_9_2() As Boolean

        'Function Description:-
        'Checks consistency of the model component with the version code
        'This is essentially a shape inspection routine

        'the return value of this function
        'IsShapeConsistent is *False* by default
        Dim shpShape As Visio.Shape
        Dim blnIsShapeConsistent As Boolean = False

        'Check out the ID work shape. If it doesn't exist then the shape is corrupt
        '*******************************************************************
        shpShape = IDShape
        If shpShape IsNot Nothing Then
            'Check out the Level work shape. If it doesn't exist then the shape is corrupt
            '*******************************************************************
            shpShape = LevelShape

            If shpShape IsNot Nothing Then

                blnIsShapeConsistent = True

            End If

        End If

        'Set the return value
        '*********************
        ValidateUpgradeActivityTo2_9_2 = blnIsShapeConsistent


    End Function


#End Region


#End Region


#Region "Private properties"

    ''' <summary>
    ''' Shared by every activity and reset by InitialiseForXMLOutput.
    ''' </summary>
    Private Shared mlngUniqueID As Int64 = 0
    ''' <summary>
    ''' Every read advances the shared counter, so each call returns a new number: 1, 2, 3 and so
    ''' on, in call order after InitialiseForXMLOutput. Read it only once per element written. The
    ''' value is returned as Integer, so CInt raises OverflowException once the counter passes
    ''' Integer.MaxValue.
    ''' </summary>
    Private ReadOnly Property IntegerUniqueID() As Integer
        Get
            'mlngUniqueID is a Long in order to prevent Integer variable overflows
            mlngUniqueID = mlngUniqueID + 1
            Return CInt(mlngUniqueID)
        End Get
    End Property

#End Region

#Region "Overridden Subs and Functions"

    ''' <summary>
    ''' Rewrites the connection-point X and Y formulas of one side, or of all four sides for
    ''' ShapeNone. Each formula is IF(Prop.Decision, diamond position, rectangle position), so the
    ''' points move when Decision changes without being rewritten. Each diamond point falls in the
    ''' quadrant that GetShapeSide assigns to its side.
    ''' </summary>
    Protected Overrides Sub AutoFitConnections(ByVal lngSide As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides)

        'A --- Top
        'B --- Left
        'C --- Right
        'D --- Bottom

        Dim locCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        Dim locTextInfo As System.Globalization.TextInfo = locCultureInfo.TextInfo

        Dim lngAConPoints() As Integer
        Dim lngDConPoints() As Integer
        Dim lngBConPoints() As Integer
        Dim lngCConPoints() As Integer

        Dim strIncrement As String
        Dim strBias As String
        Dim strIncrementGeneric As String
        Dim strIncrementNormal As String

        Dim i As Integer
        Dim lngConPoints As Integer

        ' The IF arguments are joined with the current culture's list separator, the same
        ' separator this class uses in its other Visio formula text.
        Dim strFormulaStart As String = "=IF(Prop.Decision" & locTextInfo.ListSeparator

        lngAConPoints = Me.ConnectionPoints(ShapeSides.sstop)

        lngDConPoints = Me.ConnectionPoints(ShapeSides.ssBottom)

        lngBConPoints = Me.ConnectionPoints(ShapeSides.ssLeft)

        lngCConPoints = Me.ConnectionPoints(ShapeSides.ssRight)

        Dim curCell As Visio.Cell

        If lngSide = ShapeSides.sstop Or lngSide = ShapeSides.ssAll Then
            'Align the Conpoints on the top accordingly
            lngConPoints = Me.ConnectionPointCount(ShapeSides.sstop)
            ' Top side, with 3 points and i taken as 0, 1, 2: the rectangle X is Width*1/4, 2/4,
            ' 3/4 on the top edge. The diamond points run from the top vertex down the upper-right
            ' edge, at X = 0.5, 0.667, 0.833 of Width and Y = 1, 0.833, 0.667 of Height.
            strIncrement = "(1/" & CStr(lngConPoints + 1) & ")"
            strBias = "1"
            strIncrementGeneric = "(1/" & CStr(lngConPoints) & ")"
            strIncrementNormal = "(1/" & CStr(lngConPoints) & ")"
            For i = LBound(lngAConPoints) To UBound(lngAConPoints)
                'Generate X coordinates for the top accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngAConPoints(i), Visio.VisCellIndices.visX)
                SetFormula(curCell, strFormulaStart & "(Width/2)+((Width/2)*" & "(" & strIncrementGeneric & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Width*" & "(" & strIncrement & "*" & Trim(CStr(i + 1)) & ")" & ")", False)
                'Generate Y coordinates for the top accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngAConPoints(i), Visio.VisCellIndices.visY)
                SetFormula(curCell, strFormulaStart & "Height-((Height/2)*" & "(" & strIncrementNormal & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Height*" & strBias & ")", False)

            Next i

        End If

        If lngSide = ShapeSides.ssRight Or lngSide = ShapeSides.ssAll Then
            'Align the Conpoints on the right accordingly
            lngConPoints = Me.ConnectionPointCount(ShapeSides.ssRight)
            ' Right side, with 3 points: the rectangle X is Width and Y is Height*3/4, 2/4, 1/4,
            ' from top to bottom. The diamond points start at the right vertex (Width, Height/2)
            ' and run down the lower-right edge.
            strIncrement = "1"
            strBias = "(1/" & CStr(lngConPoints + 1) & ")"
            strIncrementGeneric = "(1/" & CStr(lngConPoints) & ")"
            strIncrementNormal = "(1/" & CStr(lngConPoints) & ")"
            For i = LBound(lngCConPoints) To UBound(lngCConPoints)
                'Generate X coordinates for the right accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngCConPoints(i), Visio.VisCellIndices.visX)
                SetFormula(curCell, strFormulaStart & "Width-((Width/2)*" & "(" & strIncrementGeneric & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Width*" & strIncrement & ")", False)
                'Generate Y coordinates for the right accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngCConPoints(i), Visio.VisCellIndices.visY)
                SetFormula(curCell, strFormulaStart & "(Height/2)-((Height/2)*" & "(" & strIncrementNormal & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Height-(Height*" & strBias & "*" & CStr(i + 1) & "))", False)
            Next i

        End If

        If lngSide = ShapeSides.ssBottom Or lngSide = ShapeSides.ssAll Then
            'Align the Conpoints on the bottom accordingly
            lngConPoints = Me.ConnectionPointCount(ShapeSides.ssBottom)
            ' Bottom side, with 3 points: the rectangle X is Width*1/4, 2/4, 3/4 with Y at 0. The
            ' diamond points start at the bottom vertex (Width/2, 0) and run up the lower-left
            ' edge.
            strIncrement = "(1/" & CStr(lngConPoints + 1) & ")"
            strBias = "0"
            strIncrementGeneric = "(1/" & CStr(lngConPoints) & ")"
            strIncrementNormal = "(1/" & CStr(lngConPoints) & ")"

            For i = LBound(lngDConPoints) To UBound(lngDConPoints)
                'Generate X coordinates for the bottom accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngDConPoints(i), Visio.VisCellIndices.visX)
                SetFormula(curCell, strFormulaStart & "(Width/2)-((Width/2)*" & "(" & strIncrementGeneric & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Width*" & "(" & strIncrement & "*" & CStr(i + 1) & ")" & ")", False)
                'Generate Y coordinates for the bottom accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngDConPoints(i), Visio.VisCellIndices.visY)
                SetFormula(curCell, strFormulaStart & "(Height/2)*" & "(" & strIncrementNormal & "*" & CStr(i) & ")" & locTextInfo.ListSeparator & "Height*" & strBias & ")", False)
            Next i


        End If

        If lngSide = ShapeSides.ssLeft Or lngSide = ShapeSides.ssAll Then
            'Align the Conpoints on the left accordingly
            lngConPoints = Me.ConnectionPointCount(ShapeSides.ssLeft)
            ' Left side, with 3 points: the rectangle X is 0 and Y is Height*3/4, 2/4, 1/4. The
            ' diamond points start at the left vertex (0, Height/2) and run up the upper-left
            ' edge.
            strIncrement = "0"
            strBias = "(1/" & CStr(lngConPoints + 1) & ")"
            strIncrementGeneric = "(1/" & CStr(lngConPoints) & ")"
            strIncrementNormal = "(1/" & CStr(lngConPoints) & ")"
            For i = LBound(lngBConPoints) To UBound(lngBConPoints)
                'Generate X coordinates for the left accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngBConPoints(i), Visio.VisCellIndices.visX)
                SetFormula(curCell, strFormulaStart & "(Width/2)*" & "(" & strIncrementGeneric & "*" & CStr(i) & ")" & locTextInfo.ListSeparator & "Width*" & strIncrement & ")", False)
                'Generate Y coordinates for the left accordingly
                curCell = Me.Source.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, lngBConPoints(i), Visio.VisCellIndices.visY)
                SetFormula(curCell, strFormulaStart & "(Height/2)+((Height/2)*" & "(" & strIncrementNormal & "*" & CStr(i) & "))" & locTextInfo.ListSeparator & "Height-(Height*" & strBias & "*" & CStr(i + 1) & "))", False)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Counts input connectors glued on lngSide whose far end is the given deliverable. With
    ''' blnConnectionDeleted True, the connector is taken as already gone, so removal is allowed
    ''' only when no connector is left. With False, exactly one may remain: the one about to be
    ''' deleted.
    ''' </summary>
    Public Function CanRemoveInput(ByVal strGUIDOfDeliverable As String, ByVal lngSide As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides, Optional ByRef blnConnectionDeleted As Boolean = True) As Boolean
        'Function Description:-
        'This function investigates the number of direct connections between the current Activity and the Deliverable
        'if blnConnectionDeleted is false then the connection count on the Deliverable side is assumed to be at least 1 i.e. a connection will be deleted
        'if blnConnectionDeleted is true then the connection count on the Deliverable side is assumed to be 0 i.e. the connection has already been
        'deleted.

        'Dim's:-
        Dim colFromConnects As Visio.Connects
        Dim lngConnectCount As Integer
        Dim intCount As Integer
        Dim enumCount As Integer
        Dim strLCDOfDeliverable As String, intOpenCount As Integer
        Dim blnCanRemoveInput As Boolean

        Dim shpActivateObject As Visio.Shape = Me.Source

        lngConnectCount = 0


        colFromConnects = shpActivateObject.FromConnects
        For intCount = 1 To colFromConnects.Count
            ' Only input connectors (visFrom12) count, as in InitialiseConnectionCollection.
            If colFromConnects.Item(intCount).FromPart = Visio.VisFromParts.visEnd Then
                If Me.GetShapeSide(colFromConnects.Item(intCount).ToPart - 100) = lngSide Then
                    For enumCount = 1 To colFromConnects.Item(intCount).FromSheet.Connects.Count
                        'Make sure that the shape is a Deliverable
                        If GetShapeType(colFromConnects.Item(intCount).FromSheet.Connects.Item(enumCount).ToSheet) = c_strDeliverableTagName Then
                            'Set the value of the Deliverable's GUID
                            '***************************************
                            strLCDOfDeliverable = colFromConnects.Item(intCount).FromSheet.Connects.Item(enumCount).ToSheet.UniqueID(Visio.VisUniqueIDArgs.visGetOrMakeGUID)
                            'Check to see if the GUIDs match
                            If strLCDOfDeliverable = strGUIDOfDeliverable Then
                                'Count the connection
                                lngConnectCount = lngConnectCount + 1
                            End If
                        End If
                    Next enumCount
                End If
            End If
        Next

        ' For example, two connectors from the same deliverable to the left side, with
        ' blnConnectionDeleted False, give a count of 2 against 1, so the input is kept.
        If blnConnectionDeleted Then
            intOpenCount = 0
        Else
            intOpenCount = 1
        End If

        'The input can only be removed if no other connection remains
        If lngConnectCount = intOpenCount Then
            blnCanRemoveInput = True
        Else
            blnCanRemoveInput = False
        End If
        CanRemoveInput = blnCanRemoveInput

    End Function

    ''' <summary>
    ''' Decides a connection point's side from its position relative to the shape's width and
    ''' height. A shape without a Prop.Decision cell, or without the given connection-point row,
    ''' gives ShapeUnknown.
    ''' </summary>
    Public Overrides Function GetShapeSide(ByVal lngIndex As Integer) As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides
        'Function Description:-
        'This function interprets whether the point of connection is 
        'located on the Top,Left, Right or Bottom of the Visio object

        'Dim's
        Dim lngX As Single
        Dim lngY As Single
        Dim lngWidth As Single
        Dim lngHeight As Single
        Dim lngOBJSide As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.ShapeSides
        Dim shpObj As Visio.Shape

        'Default the return value to ShapeUnknown
        '**************************************
        lngOBJSide = ShapeSides.ssUnknown

        shpObj = Source

        'Determine if the Connection point exists
        If shpObj.RowExists(Visio.VisSectionIndices.visSectionConnectionPts, CShort(lngIndex), CShort(Visio.VisExistsFlags.visExistsAnywhere)) <> 0 Then

            'Determine the pinpoint of the connection
            '*****************************************
            lngX = CSng((shpObj.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, CShort(lngIndex), Visio.VisCellIndices.visX)).ResultIU)
            lngY = CSng((shpObj.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, CShort(lngIndex), Visio.VisCellIndices.visY)).ResultIU)

            lngWidth = CSng((shpObj.Cells(c_strWidthTagName)).Result(Visio.VisUnitCodes.visNoCast))
            lngHeight = CSng((shpObj.Cells(c_strHeightTagName)).Result(Visio.VisUnitCodes.visNoCast))

            'Decide the position of the Connection based on these coordinates:-


            'Check if there is a 'Decision' property
            If shpObj.SectionExists(Visio.VisSectionIndices.visSectionProp, Visio.VisExistsFlags.visExistsAnywhere) <> 0 Then
                If shpObj.CellExists("Prop.Decision", Visio.VisExistsFlags.visExistsAnywhere) <> 0 Then
                    ' A true Decision value uses the diamond layout, in which each side is one
                    ' quadrant, tested in the order left, top, right, bottom. With Width 2 and
                    ' Height 1, (0.5, 0.75) is Left, (1.5, 0.75) is Top, (1.5, 0.25) is Right and
                    ' (0.5, 0.25) is Bottom. The centre (1, 0.5) matches none and stays
                    ' ShapeUnknown.
                    If (shpObj.Cells("Prop.Decision")).ResultIU <> 0 Then

                        'LEFT SHAPE PARAGRAPH
                        If lngX < lngWidth / 2 Then
                            If lngY >= lngHeight / 2 And lngY < lngHeight Then
                                lngOBJSide = ShapeSides.ssLeft
                            End If
                        End If

                        'TOP SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            If lngX >= lngWidth / 2 And lngX < lngWidth Then
                                If lngY > lngHeight / 2 Then
                                    lngOBJSide = ShapeSides.sstop
                                End If
                            End If
                        End If

                        'RIGHT SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            If lngX > lngWidth / 2 Then
                                If lngY > 0 And lngY <= lngHeight / 2 Then
                                    lngOBJSide = ShapeSides.ssRight
                                End If
                            End If
                        End If

                        'BOTTOM SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            If lngX > 0 And lngX <= lngWidth / 2 Then
                                If lngY >= 0 And lngY < lngHeight / 2 Then
                                    lngOBJSide = ShapeSides.ssBottom
                                End If
                            End If

                        End If
                    Else  'Decision property set to FALSE
                        'LEFT SHAPE PARAGRAPH
                        If lngX = 0 Then lngOBJSide = ShapeSides.ssLeft

                        'TOP SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            ' In the rectangle layout a point must lie exactly on an edge, because
                            ' the tests use exact equality. Corners go to the first test that
                            ' matches, so (0, Height) is Left, not Top.
                            If lngY = lngHeight Then lngOBJSide = ShapeSides.sstop
                        End If
                        'RIGHT SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            If lngX = lngWidth Then lngOBJSide = ShapeSides.ssRight
                        End If
                        'BOTTOM SHAPE PARAGRAPH
                        If lngOBJSide = ShapeSides.ssUnknown Then
                            If lngY = 0 Then lngOBJSide = ShapeSides.ssBottom
                        End If

                    End If
                End If
            End If


        End If

        'Set the return value
        GetShapeSide = lngOBJSide
    End Function


    ''' <summary>
    ''' Recreates this activity on a generated page at the page's next drop position and copies the
    ''' base data. It then reconnects IDEF controls, inputs, mechanisms, outputs and linked
    ''' activities to their copies on the new page.
    ''' </summary>
    Friend Overloads Sub OutputTo(ByVal objGeneratedMapPage As MapPage)

        'proc desc:- This procedure generates the structure of the
        'activity from the current activity
        'in the generated map page

        Dim dictPosition As Point = objGeneratedMapPage.NextDropPosition()
        Dim objNewActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
        Dim colChildren As Collection

        'Create the delta activity
        'As this code is executed when a map is opened, we do not want to show a popup of style chooser at this point -
        'This will be handled from DrillDown code
        Try
            ' When the style's master is missing, the default activity master is used, so the
            ' generated activity loses its style but is still created.
            objNewActivity = objGeneratedMapPage.CreateActivity(Me.Name, Me.Style, dictPosition.X, dictPosition.Y)
        Catch ex As ActivityMasterNotFoundException
            objNewActivity = objGeneratedMapPage.CreateActivity(Me.Name, CDbl(dictPosition.X), CDbl(dictPosition.Y))
        End Try

        'Output the base object's data to the objNewActivity object
        'Populate the (Property, Hyperlink, Inputs and Outputs) Collections and (Output) Encyclopaedia's
        OutputTo(objNewActivity)

        Dim objDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable
        Dim objNewDeliverable As Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable
        Dim objRelationship As Renvarex.ProcessNavigator.Common.ProcessObjects.Relationship
        Dim objNewRelationship As Renvarex.ProcessNavigator.Common.ProcessObjects.Relationship

        'Get the IDEFControls for the current Activity and create connections with the
        'mapped Deliverable objects in the objGeneratedMapPage object
        colChildren = Me.IDEFControls
        For Each objDeliverable In colChildren
            ' Each deliverable must already exist on the generated page under its
            ' GeneratedUniqueID, so deliverables have to be output before the activities that use
            ' them.
            objNewDeliverable = objGeneratedMapPage.Deliverables(objDeliverable.GeneratedUniqueID)
            ' Input relationships are looked up as (deliverable, this activity) and output ones as
            ' (this activity, deliverable). When one exists, its style, name, sides and pin points
            ' are reproduced; otherwise the Connect methods' default geometry is used.
            objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(objDeliverable.UniqueID(), Me.UniqueID())
            If objRelationship Is Nothing Then
                objNewActivity.ConnectIDEFControl(objNewDeliverable)
            Else
                With objRelationship
                    objNewRelationship = objRelationship
                    objNewActivity.ConnectInput(objNewDeliverable, objNewRelationship.Style, objNewRelationship.Name, _
                        objNewRelationship.SourceConnectedElement.Side, _
                        objNewRelationship.SourceConnectedElement.PinPoint, _
                        objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                        objNewRelationship.TargetConnectedElement.Side, _
                        objNewRelationship.TargetConnectedElement.PinPoint, _
                        objNewRelationship.TargetConnectedElement.NumberOfPinPoints)

                End With
                objNewRelationship = Nothing
            End If

        Next objDeliverable


        'Get the IDEFInputs for the current Activity, create connections with the
        'mapped Deliverable objects in the objGeneratedMapPage object
        colChildren = Me.IDEFInputs

        Dim intNode As Integer

        For intNode = 1 To colChildren.Count

            objDeliverable = colChildren.Item(intNode)
            objNewDeliverable = objGeneratedMapPage.Deliverables(objDeliverable.GeneratedUniqueID)
            objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(objDeliverable.UniqueID(), Me.UniqueID())

            If objRelationship Is Nothing Then

                objNewActivity.ConnectIDEFInput(objNewDeliverable)
            Else
                With objRelationship
                    objNewRelationship = objRelationship
                    objNewActivity.ConnectInput(objNewDeliverable, objNewRelationship.Style, objNewRelationship.Name, _
                        objNewRelationship.SourceConnectedElement.Side, _
                        objNewRelationship.SourceConnectedElement.PinPoint, _
                        objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                        objNewRelationship.TargetConnectedElement.Side, _
                        objNewRelationship.TargetConnectedElement.PinPoint, _
                        objNewRelationship.TargetConnectedElement.NumberOfPinPoints)
                End With
                objNewRelationship = Nothing

            End If

        Next

        'Get the IDEFMechanisms for the current Activity and create connections with the
        'mapped Deliverable objects in the objGeneratedMapPage object
        colChildren = Me.IDEFMechanisms

        For intNode = 1 To colChildren.Count


            objDeliverable = colChildren.Item(intNode)
            objNewDeliverable = objGeneratedMapPage.Deliverables(objDeliverable.GeneratedUniqueID)
            objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(objDeliverable.UniqueID(), Me.UniqueID())

            If objRelationship Is Nothing Then
                objNewActivity.ConnectIDEFMechanism(objNewDeliverable)
            Else
                With objRelationship
                    objNewRelationship = objRelationship
                    objNewActivity.ConnectInput(objNewDeliverable, objNewRelationship.Style, objNewRelationship.Name, _
                        objNewRelationship.SourceConnectedElement.Side, _
                        objNewRelationship.SourceConnectedElement.PinPoint, _
                        objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                        objNewRelationship.TargetConnectedElement.Side, _
                        objNewRelationship.TargetConnectedElement.PinPoint, _
                        objNewRelationship.TargetConnectedElement.NumberOfPinPoints)
                End With
                objNewRelationship = Nothing
            End If

        Next

        'Get the Outputs for the current Activity and create connections with the
        'mapped Deliverable objects in the objGeneratedMapPage object
        colChildren = Me.Outputs

        For intNode = 1 To colChildren.Count

            objDeliverable = colChildren.Item(intNode)
            objNewDeliverable = objGeneratedMapPage.Deliverables(objDeliverable.GeneratedUniqueID)
            objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(Me.UniqueID(), objDeliverable.UniqueID())
            If objRelationship Is Nothing Then
                objNewActivity.ConnectOutput(objNewDeliverable)
            Else
                With objRelationship
                    objNewRelationship = objRelationship

                    objNewActivity.ConnectOutput(objNewDeliverable, objNewRelationship.Style, objNewRelationship.Name, _
                        objNewRelationship.SourceConnectedElement.Side, _
                        objNewRelationship.SourceConnectedElement.PinPoint, _
                        objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                        objNewRelationship.TargetConnectedElement.Side, _
                        objNewRelationship.TargetConnectedElement.PinPoint, _
                        objNewRelationship.TargetConnectedElement.NumberOfPinPoints)
                End With
                objNewRelationship = Nothing
            End If

        Next

        'Get the InputActivities for the current Activity and create connections with the
        'mapped Activity objects in the objGeneratedMapPage object
        colChildren = Me.InputActivities

        Dim objActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
        Dim objNewConnectedActivity As Renvarex.ProcessNavigator.Common.ProcessObjects.Activity
        Dim strGeneratedUniqueID As String
        For intNode = 1 To colChildren.Count

            objActivity = colChildren.Item(intNode)
            ' An activity not yet output has no GeneratedUniqueID and is skipped. A link between
            ' two activities is therefore drawn once, by whichever of the pair is output second.
            strGeneratedUniqueID = objActivity.GeneratedUniqueID()

            'Only proceed if the current object has been successfully
            '"delta-ed"

            If strGeneratedUniqueID <> "" Then


                objNewConnectedActivity = objGeneratedMapPage.Activities(strGeneratedUniqueID)
                objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(objActivity.UniqueID(), Me.UniqueID())

                If objRelationship Is Nothing Then

                    objNewActivity.ConnectInput(objNewConnectedActivity)
                Else
                    With objRelationship
                        objNewRelationship = objRelationship
                        objNewActivity.ConnectInput(objNewConnectedActivity, objNewRelationship.Style, objNewRelationship.Name, _
                            objNewRelationship.SourceConnectedElement.Side, _
                            objNewRelationship.SourceConnectedElement.PinPoint, _
                            objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                            objNewRelationship.TargetConnectedElement.Side, _
                            objNewRelationship.TargetConnectedElement.PinPoint, _
                            objNewRelationship.TargetConnectedElement.NumberOfPinPoints)
                    End With
                    objNewRelationship = Nothing

                End If
            End If
        Next


        colChildren = Me.OutputActivities

        For intNode = 1 To colChildren.Count

            objActivity = colChildren.Item(intNode)
            strGeneratedUniqueID = objActivity.GeneratedUniqueID()

            'Only proceed if the current object has been successfully
            '"delta-ed"

            If strGeneratedUniqueID <> "" Then

                objNewConnectedActivity = objGeneratedMapPage.Activities(strGeneratedUniqueID)
                objRelationship = Me.MapPage.Relationships.GetItemBySourceTarget(Me.UniqueID(), objActivity.UniqueID())
                If objRelationship Is Nothing Then
                    objNewActivity.ConnectOutput(objNewConnectedActivity)
                Else
                    With objRelationship
                        objNewRelationship = objRelationship
                        objNewActivity.ConnectOutput(objNewConnectedActivity, objNewRelationship.Style, objNewRelationship.Name, _
                            objNewRelationship.SourceConnectedElement.Side, _
                            objNewRelationship.SourceConnectedElement.PinPoint, _
                            objNewRelationship.SourceConnectedElement.NumberOfPinPoints, _
                            objNewRelationship.TargetConnectedElement.Side, _
                            objNewRelationship.TargetConnectedElement.PinPoint, _
                            objNewRelationship.TargetConnectedElement.NumberOfPinPoints)
                    End With
                    objNewRelationship = Nothing
                End If
            End If
        Next


    End Sub

#End Region

End Class 'Activity
