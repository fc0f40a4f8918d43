' Abstract base for the diagram elements of a process map. An element is built from a live Visio
' shape, a reusable-page shape or stencil master, or a node of solution XML, and is tied to its
' containing MapPage and parent Map. Construction reads identifiers, geometry, style and
' hyperlinks, then ends in Initialise, except in the constructor taking only a page. Identity
' comes from GlobalUniqueID and a cached MatchingReference, and Equals compares both identity and
' position. A token-passing simulation runs through SimInitialiseRun, SimReceiveToken,
' SimProcessTokens and SimGenerateNewTokens, sharing per-element token collections and lazily
' cached relationship lists.
Option Explicit On

#Region "Imports Statements"

#Region ".NET (alphabetically)"

Imports System.Collections.ObjectModel
Imports System.Text

#End Region

#Region "Third Party (alphabetically)"

Imports Microsoft.Office.Interop.Visio

#End Region

#Region "Renvarex (alphabetically)"

Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.VisioSupport

#End Region

#End Region

''' <summary>
''' This, instead of BPDObjects, is the base object for Renvarex shapes.
''' Developers :
''' Always use OutputsAll to refer to the full array of outputs, which will include outputs from subsequent pages
''' </summary>
Partial Public MustInherit Class ElementBase
    Inherits ShapeBase


#Region "Instance Variables"
#Region "Instance Variables Elements"

#Region "Instance variables Data Reference Fields"

    ''' <summary>
    ''' Element names used in the XML that describes elements. This class uses some of them as child
    ''' names in the XPath lookups of the XML constructor and as return values of ElementTypeString.
    ''' As Friend constants they give other code in the assembly the same names.
    ''' </summary>
    Friend Const c_strActivityTagName As String = "Activity"
    Friend Const c_strActivityIDTagName As String = "ActivityID"
    Friend Const c_strIDEFControlsTagName As String = "IDEFControls"
    Friend Const c_strIDEFInputsTagName As String = "IDEFInputs"
    Friend Const c_strIDEFMechanismsTagName As String = "IDEFMechanisms"
    Friend Const c_strInputActivitiesTagName As String = "InputActivities"
    Friend Const c_strLevelTagName As String = "Level"
    Friend Const c_strNameTagName As String = "Name"
    Friend Const c_strOutputActivitiesTagName As String = "OutputActivities"
    Friend Const c_strOutputsTagName As String = "Outputs"
    Friend Const c_strPropertiesTagName As String = "Properties"
    Friend Const c_strRightSideInputsTagName As String = "RightSideInputs"
    Friend Const c_strSourceNameTagName As String = "SourceName"
    Friend Const c_strStyleTagName As String = "Style"
    Friend Const c_strUniqueIDTagName As String = "UniqueID"
    Friend Const c_strVisioShapeID As String = "VisioShapeID"
    Friend Const c_strMatchingReference As String = "MatchingReference"
    Friend Const c_strHeightTagName As String = "Height"
    Friend Const c_strWidthTagName As String = "Width"
    Friend Const c_strPageXTagName As String = "PageX"
    Friend Const c_strPageYTagName As String = "PageY"
    Friend Const c_strBottomConnectionPointsTagName As String = "BottomConnectionPoints"
    Friend Const c_strTopConnectionPointsTagName As String = "TopConnectionPoints"
    Friend Const c_strLeftConnectionPointsTagName As String = "LeftConnectionPoints"
    Friend Const c_strRightConnectionPointsTagName As String = "RightConnectionPoints"

    Friend Const c_strDeliverableIDTagName As String = "DeliverableID"
    Friend Const c_strDeliverableTagName As String = "Deliverable"
    Friend Const c_strCustomersTagName As String = "Customers"
    Friend Const c_strFormatTagName As String = "Format"
    Friend Const c_strFormatShapeExistsTagName As String = "FormatShapeExists"
    Friend Const c_strInputDeliverablesTagName As String = "InputDeliverables"
    Friend Const c_strInternalStatusTagName As String = "InternalStatus"
    Friend Const c_strLinkStrengthTagName As String = "LinkStrength"
    Friend Const c_strOutputDeliverablesTagName As String = "OutputDeliverables"
    Friend Const c_strSuppliersTagName As String = "Suppliers"

    Friend Const c_strFeedbackEmailTagName As String = "FeedbackEmail"

    Friend Const c_strFlexilaneTagName As String = "Flexilane"
    Friend Const c_strLabelHeightTagName As String = "LabelHeight"
    Friend Const c_strLaneColourTagName As String = "LaneColour"
    Friend Const c_strLanesTagName As String = "Lanes"
    Friend Const c_strLayoutTagName As String = "Layout"
    Friend Const c_strSizedToPageTagName As String = "SizedToPage"
    Friend Const c_strVisibleLanesCountTagName As String = "VisibleLanesCount"

    Friend Const c_strHyperlinkCircleTagName As String = "HyperlinkCircle"
    Friend Const c_strE2EPTagName As String = "E2EP"

    Friend Const c_strNodeTagName As String = "Node"
    Friend Const c_strBackButtonHyperlinkAddressTagName As String = "BackButtonHyperlinkAddress"
    Friend Const c_strBackButtonHyperlinkSubAddressTagName As String = "BackButtonHyperlinkSubAddress"

    Friend Const c_strBorderStyleTagName As String = "BorderStyle"
    Friend Const c_strTextStyleTagName As String = "TextStyle"

    Friend Const c_strRelationshipTagName As String = "Relationship"
    Friend Const c_strSourceConnectedElementTagName As String = "SourceConnectedElement"
    Friend Const c_strTargetConnectedElementTagName As String = "TargetConnectedElement"

    Friend Const c_strSwimlaneTagName As String = "Swimlane"
    Friend Const c_strMaximumHorizontalSwimlanesTagName As String = "MaximumHorizontalSwimlanes"
    Friend Const c_strMaximumVerticalSwimlanesTagName As String = "MaximumVerticalSwimlanes"

    Friend Const c_strUnknownShapePlaceholderTagName As String = "UnknownShapePlaceholder"
    Friend Const c_strUnknownShapePlaceholderIDTagName As String = "UnknownShapePlaceholderID"


    Friend Const c_strInputElementsTagName As String = "InputElements"
    Friend Const c_strOutputElementsTagName As String = "OutputElements"

    ''' <summary>
    ''' Cached result of the default MatchingReference format; Nothing means it must be rebuilt on
    ''' the next read. The Name setter, NullifyMatchingReference and a MatchingReference call with
    ''' strNewText all reset it.
    ''' </summary>
    Protected mstrMatchingReference As String
    ''' <summary>
    ''' Set by the page-based and XML constructors. The stencil-master constructor leaves both
    ''' Nothing, and the reusable-page constructor sets only the map, so members that reach MapPage
    ''' or ParentMap need the right constructor.
    ''' </summary>
    Private mObjParentMap As Map
    Private mobjContainingMapPage As MapPage

#End Region

#End Region

    Public DataHolder As ElementBase = Me

    Public IsShallow As Boolean = False

    Public E2EPsInWhichToDecommission As New Collection(Of E2EP)

    Public Event InfiniteLoop(ByVal objToken As TokenPass)
    Private mintObjectType As enumObjectType
    Private mstrGeneratedUniqueID As String = ""
    Private mstrExcelReferenceID As String = ""


#Region "Instance Variables Enumerations"
    ''' <summary>
    ''' Stored as its integer text ("0", "1" or "2") in the DrillDownBehaviour custom property,
    ''' which DrillDownBehaviour parses and SetDrillDownBehaviour writes.
    ''' </summary>
    Public Enum enumDrillDownBehaviour
        trDrillDownDefault = 0
        trDrillDownHyperlink = 1
        trDrillDownExternal = 2
    End Enum

    ''' <summary>
    ''' Set once by the constructors. The Visio page constructor gives trVisioShape, both solution
    ''' XML constructors give trSolutionXML, and the reusable-page and stencil constructors give
    ''' trVisioMaster.
    ''' </summary>
    Public Enum enumObjectType
        trVisioShape 'Element found in page, viewed from Visio document
        trVisioMaster 'Master element object
        trSolutionXML 'Element from Solution XML
    End Enum
#End Region
#End Region

    Public MustOverride ReadOnly Property ElementType As ProcessNavigatorConstants.ShapeType

    Public MustOverride Sub Upgrade()

#Region "Creation and Destruction"
    ''' <summary>
    ''' The base element has no children, so every read returns a fresh empty collection. OnSeabed
    ''' and SimGenerateNewTokens read its Count, and subclasses may override it.
    ''' </summary>
    Public Overridable ReadOnly Property Children As Collection
        Get
            Dim colChildren As New Collection
            Return colChildren
        End Get
    End Property

    ''' <summary>
    ''' Nothing in the base. SimGenerateNewTokens only enters its reusable-node branch when an
    ''' override returns a node.
    ''' </summary>
    Public Overridable ReadOnly Property ReusableNode As Node
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The base returns Nothing, yet SimGenerateNewTokens reads Count on the result for both False
    ''' and True. It therefore depends on the concrete type overriding this member.
    ''' </summary>
    Public Overridable ReadOnly Property OutputsAll(Optional ByVal blnIncludeOtherPages As Boolean = False) As Collection
        Get
            Return Nothing
        End Get
    End Property

#Region "Initialisation"

#Region "Initialise From Visio"

    ''' <summary>
    ''' Builds from a shape on a Visio page. The page goes to ShapeBase, and the page and its parent
    ''' map are stored here before Initialise runs, so the element is fully linked when Initialise
    ''' fires its notification.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Shape, ByVal objContainingMapPage As MapPage)
        MyBase.New(shpArg, objContainingMapPage) 'pass this one to parent
        mintObjectType = enumObjectType.trVisioShape
        mobjContainingMapPage = objContainingMapPage
        mObjParentMap = mobjContainingMapPage.ParentMap
        mblnIsMaster = False
        Initialise()


    End Sub

#End Region
#Region "Initialise from Solution XML"
    ''' <summary>
    ''' This deliberately does NOT call Me.Initialise as Me.Initialise cannot run until the
    ''' items in colItemsDown are added to their parents
    ''' </summary>
    ''' <param name="objContainingMapPage"></param>
    Friend Sub New(ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage) 'pass this one to parent
        mintObjectType = enumObjectType.trSolutionXML
        mobjContainingMapPage = objContainingMapPage
        mObjParentMap = mobjContainingMapPage.ParentMap
        mblnIsMaster = False
    End Sub
    ''' <summary>
    ''' Builds from a solution XML element node. Each child is looked up by tag name and copied only
    ''' when present, so a missing child leaves the value as ShapeBase set it. Height, PageX, PageY,
    ''' Width and Name are passed through XmlDecodeString, which needs ParentMap.VisioFileInterface
    ''' to be a SolutionXmlFileInterface, otherwise the CType cast throws. SourceName, Style and
    ''' VisioShapeID are taken as raw text.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeObject As Xml.XmlNode, ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)
        'this passes the object and the node 
        'from solutionXML

        mintObjectType = enumObjectType.trSolutionXML
        mobjContainingMapPage = objContainingMapPage
        mObjParentMap = mobjContainingMapPage.ParentMap
        mblnIsMaster = False

        Dim objTempXMLNode As Xml.XmlNode

        ' Binds the prefix visio to the node's own namespace URI, so the XPath expressions below
        ' resolve against whatever namespace the document actually uses.
        Dim NamespaceManager As New Xml.XmlNamespaceManager(xmlnodeObject.OwnerDocument.NameTable)
        NamespaceManager.AddNamespace("visio", xmlnodeObject.NamespaceURI)

        Dim objVisioFileInterface As VisioFileInterface = ParentMap.VisioFileInterface

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strUniqueIDTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            UniqueID = objTempXMLNode.InnerText
        End If
        ' Properties come from different places depending on the source. For VDX files the file
        ' interface supplies them through InitialisePropertiesFromSolutionXML. For a catalogue
        ' they are parsed from the node's Properties child. Any other source type loads no
        ' properties here.
        Select Case ParentMap.XMLSourceType
            Case enumXMLSourceType.trVDX
                InitialisePropertiesFromSolutionXML(ParentMap.VisioFileInterface)
            Case enumXMLSourceType.trCatalogue
                objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strPropertiesTagName), NamespaceManager)
                If Not objTempXMLNode Is Nothing Then
                    mobjProperties = New Properties(objTempXMLNode, Me)
                End If
        End Select

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strHeightTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            Height = CType(objVisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(objTempXMLNode.InnerText)
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strPageXTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            PageX = CType(objVisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(objTempXMLNode.InnerText)
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strPageYTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            PageY = CType(objVisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(objTempXMLNode.InnerText)
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strWidthTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            Width = CType(objVisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(objTempXMLNode.InnerText)
        End If

        ' Hyperlinks are read from the same node with the same namespace manager before the name
        ' and style are set.
        Me.InitialiseHyperlinksFromXMLNode(xmlnodeObject, NamespaceManager)

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strNameTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            Name = CType(objVisioFileInterface, SolutionXmlFileInterface).XmlDecodeString(objTempXMLNode.InnerText)
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strSourceNameTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            SourceName = objTempXMLNode.InnerText
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strStyleTagName), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            ' The Style setter stores the value only while the parent map is in solution XML mode;
            ' in Visio mode the style is read from the shape's master instead.
            Me.Style = objTempXMLNode.InnerText
        End If

        objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strVisioShapeID), NamespaceManager)
        If Not objTempXMLNode Is Nothing Then
            VisioShapeID = objTempXMLNode.InnerText
        End If
        ' Fallback when there is no VisioShapeID child: take the number after the first dot of
        ' SourceName, so "Sheet.42" gives 42. MatchingReference is searched for "dynamic
        ' connector" followed by a number only when SourceName has no dot or starts with one.
        If VisioShapeID Is Nothing Then
            'Create ShapeID from SourceName or MatchingReference, if valid. SourceName is preferred
            Try
                ' A Nothing SourceName or a non-numeric suffix throws here or in the CType, and
                ' the catch below leaves VisioShapeID as Nothing. A suffix of 0 or less is also
                ' ignored, and because a dot was found, MatchingReference is then not tried.
                Dim intIndexOfDot As Integer = SourceName.IndexOf(".")
                If intIndexOfDot > 0 Then
                    Dim strPart As String = SourceName.Substring(intIndexOfDot + 1)
                    If CType(strPart, Integer) > 0 Then
                        VisioShapeID = CType(strPart, Integer)
                    End If
                Else
                    'try to find VisioShapeID in MatchingReference
                    objTempXMLNode = xmlnodeObject.SelectSingleNode(UseVisioXMLNamespace(c_strMatchingReference), NamespaceManager)
                    If Not objTempXMLNode Is Nothing Then
                        Dim strValue As String = objTempXMLNode.InnerText
                        ' The text is lowered so the search ignores case. A match at index 0 is
                        ' skipped because the test is greater than zero.
                        Dim intIndex As Integer = strValue.ToLower.IndexOf("dynamic connector")
                        If intIndex > 0 Then
                            ' 17 is the length of "dynamic connector", so the remainder is the
                            ' trailing number: "mapactivitydynamic connector12" yields "12" and an
                            ' ID of 12.
                            Dim strIDPart As String = strValue.Substring(intIndex + 17)
                            If CType(strIDPart, Integer) > 0 Then
                                VisioShapeID = CType(strIDPart, Integer)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                'pass, VisioShapeID will be nothing
            End Try
        End If

        ' Runs only after the identifiers, properties and geometry above are in place.
        Initialise()

    End Sub

    Public Property HasInherited As Boolean = False
#End Region

    ''' <summary>
    ''' Shared last step of construction. It notifies the model that an element was constructed. For
    ''' elements backed by a Visio shape it then optionally adds process-metric custom properties
    ''' and normalises node shape names. Each shape call is wrapped, so a failure on one metric or
    ''' on the rename does not stop construction.
    ''' </summary>
    Private Sub Initialise()
        gProcessModel.Maps.FireElementConstructed()

        If Not Source Is Nothing Then

            ' Process metrics are added only when a per-user registry value is set; it counts as
            ' False when absent. Only metrics whose Shapetype equals this element's ElementType
            ' are applied.
            If CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Enable Process Metrics", False)) Then

                ' The pass over the metrics runs twice. Each UpdateOrMakeCustomProperty error is
                ' swallowed on its own, so one bad metric does not stop the rest.
                For lngPropertyCounter As Integer = 1 To 2
                    For Each objProcessMetric As PropertiesXMLProperty In gPropertiesXML.ProcessMetrics
                        If objProcessMetric.Shapetype = Me.ElementType Then
                            Try
                                VisioSupport.UpdateOrMakeCustomProperty(Source, objProcessMetric, False, False)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next

            End If

            Try
                ' Node shapes get the Node tag name as their Visio name; the name is written only
                ' when it differs.
                If ElementType = ProcessNavigatorConstants.ShapeType.trNode Then
                    If CType(Source, IVShape).Name <> c_strNodeTagName Then
                        CType(Source, IVShape).Name = c_strNodeTagName
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

#Region "Initialise from reusable page"
    ''' <summary>
    ''' For a shape on a reusable page. No containing page is given, so MapPage stays Nothing while
    ''' ParentMap is the supplied map, and the object is flagged as a master.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Shape, ByVal objParentmap As Map)
        'This is for elements on reusables bling pages
        MyBase.New(shpArg, objParentmap) 'pass this one to parent
        mintObjectType = enumObjectType.trVisioMaster
        mObjParentMap = objParentmap
        mblnIsMaster = True
        Initialise()
    End Sub

    ''' <summary>
    ''' For a master on a stencil. Neither page nor map is stored, so MapPage and ParentMap are
    ''' Nothing, and GlobalUniqueID, Level and ContainingNode cannot be built for this object.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Shape)
        'This one is needed for reusables masters on the stencils
        MyBase.New(shpArg) 'pass this one to parent
        mintObjectType = enumObjectType.trVisioMaster
        mblnIsMaster = True

        Initialise()


    End Sub
#End Region
#End Region
#End Region

    ''' <summary>
    ''' The node that owns this element's page. It needs MapPage to be set.
    ''' </summary>
    Public ReadOnly Property ContainingNode As Node
        Get
            Return Me.MapPage.Node
        End Get
    End Property

    ''' <summary>
    ''' Reads the stored behaviour, reconciles it with the hyperlink caches, and may write while
    ''' being read. An empty value defaults to trDrillDownDefault when HasInternalDrillDown is True,
    ''' else to trDrillDownExternal. If the result is not already trDrillDownHyperlink but the live
    ''' address or sub-address differs from its cached copy, the element is switched to
    ''' trDrillDownHyperlink and saved. Example: empty value with HasInternalDrillDown False gives
    ''' 2; a cached "a.vsd" against a live "b.vsd" then turns it into 1.
    ''' </summary>
    Public ReadOnly Property DrillDownBehaviour() As enumDrillDownBehaviour
        Get
            Dim strRawBehaviour As String
            Dim intBehaviour As Integer
            strRawBehaviour = Me.Properties.Item("DrillDownBehaviour").Value
            ' The If supplies an enum value only when the string is empty; CInt of a stored value
            ' that is not numeric throws.
            intBehaviour = CInt(If(strRawBehaviour = String.Empty, If(HasInternalDrillDown, enumDrillDownBehaviour.trDrillDownDefault, enumDrillDownBehaviour.trDrillDownExternal), strRawBehaviour))
            If intBehaviour <> CType(enumDrillDownBehaviour.trDrillDownHyperlink, Integer) Then
                If Me.HyperlinkAddressCache <> Me.HyperlinkAddress OrElse Me.HyperlinkSubAddressCache <> Me.HyperlinkSubAddress Then
                    intBehaviour = CType(enumDrillDownBehaviour.trDrillDownHyperlink, Integer)
                    ' Writing through SetDrillDownBehaviour also copies the current addresses into
                    ' the caches, so the next read finds them equal and returns
                    ' trDrillDownHyperlink from the stored value.
                    Me.SetDrillDownBehaviour(CType(intBehaviour, enumDrillDownBehaviour))
                End If
            End If
            Return CType(intBehaviour, enumDrillDownBehaviour)
        End Get
    End Property
    ''' <summary>
    ''' False in the base; an override changes which default DrillDownBehaviour uses for an empty
    ''' stored value.
    ''' </summary>
    Protected Overridable ReadOnly Property HasInternalDrillDown As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Maps ElementType to the tag name used for it, mostly the constants above. Lane, links page,
    ''' off-page connector and relationship use literal names instead. Any type not listed, and
    ''' non-recognised shapes, return the not-known text assigned before the Select.
    ''' </summary>
    Public ReadOnly Property ElementTypeString() As String
        Get
            Dim strElementType As String


            'Check the base class of the element being added so we can instantiate
            'the correct new class.
            strElementType = CType("Not a known Renvarex shape.", String)
            Select Case Me.ElementType
                Case ShapeType.trActivity
                    strElementType = CType(c_strActivityTagName, String)
                Case ShapeType.trDeliverable
                    strElementType = CType(c_strDeliverableTagName, String)
                Case ShapeType.trFeedbackEmail
                    strElementType = CType(c_strFeedbackEmailTagName, String)
                Case ShapeType.trFlexilane
                    strElementType = CType(c_strFlexilaneTagName, String)
                Case ShapeType.trHyperlinkCircle
                    strElementType = CType(c_strHyperlinkCircleTagName, String)
                Case ShapeType.trLane
                    strElementType = CType("Lane", String)
                Case ShapeType.trLinksPage
                    strElementType = CType("LinksPageBorder", String)
                Case ShapeType.trNode
                    strElementType = CType(c_strNodeTagName, String)
                Case ShapeType.trNonRenvarexShape
                    strElementType = CType("Not a known Renvarex shape.", String)
                Case ShapeType.trOffPageConnector
                    strElementType = CType("OffPageConnector2", String)
                Case ShapeType.trRelationship
                    strElementType = "Connector"
                Case ShapeType.trSwimlane
                    strElementType = CType(c_strSwimlaneTagName, String)
                Case ShapeType.trUnknownShapePlaceHolder
                    strElementType = CType(c_strUnknownShapePlaceholderTagName, String)
                Case ShapeType.trE2EP
                    strElementType = CType(c_strE2EPTagName, String)
            End Select

            Return strElementType

        End Get
    End Property

#Region "Properties"
#Region "Identifying with other objects"

#Region "IDs"
    Private mstrGlobalUniqueID As String = Nothing

    ''' <summary>
    ''' Page GlobalUniqueID, an exclamation mark, then UniqueID, so "P7" and "42" give "P7!42". It
    ''' is built on first read and kept for the object's life, so a later change of UniqueID is not
    ''' reflected. It needs a containing page.
    ''' </summary>
    Public Overrides ReadOnly Property GlobalUniqueID As String
        Get
            If mstrGlobalUniqueID Is Nothing Then
                Dim sb As New StringBuilder
                sb.Append(mobjContainingMapPage.GlobalUniqueID)
                sb.Append("!")
                sb.Append(UniqueID)
                mstrGlobalUniqueID = sb.ToString
            End If
            Return mstrGlobalUniqueID
        End Get
    End Property

    ''' <summary>
    ''' Setting the address also records it in HyperlinkAddressCache before the base write, so
    ''' DrillDownBehaviour sees cache and live address agree. A NullReferenceException while writing
    ''' the cache is swallowed, so the base address is still set.
    ''' </summary>
    Public Overrides Property HyperlinkAddress As String
        Get
            Return MyBase.HyperlinkAddress
        End Get
        Set(ByVal value As String)
            Try
                HyperlinkAddressCache = value
            Catch ex As NullReferenceException
                'pass
            End Try
            MyBase.HyperlinkAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as HyperlinkAddress, applied to the sub-address and its cache.
    ''' </summary>
    Public Overrides Property HyperlinkSubAddress As String
        Get
            Return MyBase.HyperlinkSubAddress
        End Get
        Set(ByVal value As String)
            Try
                HyperlinkSubAddressCache = value
            Catch ex As NullReferenceException
                'pass
            End Try
            MyBase.HyperlinkSubAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Taken from the page. SimGenerateNewTokens compares it with TokenPass.StartLevel, and
    ''' SimReceiveToken compares the giver's level with this one.
    ''' </summary>
    Public Overridable ReadOnly Property Level As Integer
        Get
            Return Me.MapPage.Level
        End Get
    End Property

    ''' <summary>
    ''' Rank of this element among all elements on its page, ordered by X ascending and, for equal
    ''' X, by Y descending; the element itself never adds to the count. Example: with other elements
    ''' at (1,5) and (2,7), an element at (2,3) gets 1 + 1 + 1 = 3. Elements at the same position
    ''' share a rank.
    ''' </summary>
    Public Overridable ReadOnly Property PageRankUnique() As String
        Get
            'this is called PageRankUnique because it's rank from 001 to 999 NOT unique in Map
            Dim intPageRank As Integer = 1
            For Each objElement As ElementBase In Me.MapPage.AllElements
                If objElement.PageXAsDouble < Me.PageXAsDouble Then
                    intPageRank += 1
                ElseIf objElement.PageXAsDouble = Me.PageXAsDouble Then
                    If objElement.PageYAsDouble > Me.PageYAsDouble Then
                        intPageRank += 1
                    End If
                End If
            Next

            ' Zero-padded to three digits: 7 gives "007" and 42 gives "042"; 1000 and above are
            ' returned unpadded.
            If intPageRank < 10 Then
                Return "00" & intPageRank
            ElseIf intPageRank < 100 Then
                Return "0" & intPageRank
            Else
                Return CType(intPageRank, String)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Node rank, a dot, then the page rank, so "2.1" and "003" give "2.1.003". If the node cannot
    ''' be reached, only the page rank is returned. If that also fails, the Integer 0 is converted
    ''' to "0".
    ''' </summary>
    Public Overridable ReadOnly Property MultiMapRank() As String
        Get
            Try
                Return Me.ContainingNode.MultiMapRank & "." & Me.PageRankUnique
            Catch ex1 As Exception
                Try
                    Return Me.PageRankUnique
                Catch ex2 As Exception
                    Return 0
                End Try
            End Try
        End Get
    End Property

#End Region

    Public Property OverallApprovalChangedToApprovedFlag As Boolean = False

    Public ReadOnly Property MapPage() As MapPage
        Get
            Return mobjContainingMapPage
        End Get
    End Property

#Region "Encoded References"
    Public Sub NullifyMatchingReference()
        mstrMatchingReference = Nothing
    End Sub

    ''' <summary>
    ''' Builds a text key from file, page, style, name and shape ID. strFormat selects an older
    ''' layout: "Pre13.4" uses node name, style and name, and "13.5" uses the root and name. Both
    ''' are recomputed on every call and not cached. Any other format, Nothing included, gives the
    ''' current key, which is cached in mstrMatchingReference. Any exception returns "BadReference".
    ''' </summary>
    Public ReadOnly Property MatchingReference(Optional ByVal strFormat As String = Nothing, Optional ByVal strNewText As String = Nothing) As String
        Get
            Dim strNewMatchingReference As String = ""

            Dim strName As String = Nothing
            ' Passing strNewText drops the cached key. The default format is then rebuilt with
            ' that text instead of Name. It stays cached for later calls without text until Name
            ' changes or NullifyMatchingReference runs.
            If strNewText IsNot Nothing Then
                strName = strNewText
                mstrMatchingReference = Nothing
            Else
                strName = Me.Name
            End If
            Try
                Select Case strFormat
                    Case "Pre13.4"
                        Return HTMLEncodeString(Me.MapPage.Node.Name & Me.Style & strName).ToLower.Trim
                    Case "13.5"
                        Return HTMLEncodeString(Me.MatchingReferenceRoot & strName).ToLower.Trim
                    Case Else
                        If mstrMatchingReference Is Nothing Then
                            ' VisioShapeID is appended without a separator, and a Nothing ID adds
                            ' nothing. CRLF pairs are removed first, then lone CR and LF. Example:
                            ' root "fpActivity", name "Check" + CRLF + "stock" and ID 12 give
                            ' "fpActivityCheckstock12" before encoding.
                            mstrMatchingReference = Me.MatchingReferenceRoot & strName & Me.VisioShapeID
                            If mstrMatchingReference.Contains(vbCrLf) Then
                                mstrMatchingReference = mstrMatchingReference.Replace(vbCrLf, "")
                            End If
                            If mstrMatchingReference.Contains(Chr(13)) Then
                                mstrMatchingReference = mstrMatchingReference.Replace(Chr(13), "")
                            End If
                            If mstrMatchingReference.Contains(Chr(10)) Then
                                mstrMatchingReference = mstrMatchingReference.Replace(Chr(10), "")
                            End If
                            ' The cached key is HTML-encoded, lower case and trimmed, the same
                            ' treatment the two older formats get.
                            mstrMatchingReference = HTMLEncodeString(mstrMatchingReference).ToLower.Trim
                        End If
                End Select
            Catch ex As Exception
                Return "BadReference"
            End Try
            Return mstrMatchingReference
        End Get
    End Property

    ''' <summary>
    ''' The file name the map is saved as, then the page's own matching reference, then the style.
    ''' Any failure, such as a missing page or document, returns "BadReference", which then becomes
    ''' part of MatchingReference.
    ''' </summary>
    Public ReadOnly Property MatchingReferenceRoot As String
        Get
            Try
                Return Me.MapPage.ParentDocumentBase.SaveAsFileName & Me.MapPage.MatchingReference & Me.Style
            Catch ex As Exception
                Return "BadReference"
            End Try
        End Get
    End Property
#End Region
#End Region

    ''' <summary>
    ''' Display name used in simulation progress messages; an empty Name gives "Unnamed object".
    ''' </summary>
    Public Overridable ReadOnly Property ConnectName() As String
        Get
            If Me.Name.Length = 0 Then
                Return ("Unnamed object")
            Else
                Return Me.Name
            End If
        End Get
    End Property
    ''' <summary>
    ''' Any rename clears the cached matching reference, because the default key includes the name.
    ''' </summary>
    Public Overrides Property Name As String
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
            mstrMatchingReference = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Flags whether the object was a FileInterface shape (i.e from a page) or an element from the main file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ObjectType() As enumObjectType
        Get
            Return mintObjectType
        End Get
    End Property

    Public ReadOnly Property ParentMap() As Map
        Get
            Return mObjParentMap
        End Get
    End Property

    ''' <summary>
    ''' Backed by the Shadow custom property. The getter converts its text with CBool, and the
    ''' setter writes "True" or "False".
    ''' </summary>
    Public Property Shadow As Boolean 'From Properties ShapeSheet
        Get
            Return CBool(Me.Properties("Shadow").Value)
        End Get
        Set(ByVal value As Boolean)
            Me.Properties("Shadow").Value = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Parses the ShapeVersion custom property with System.Version, so the value must be dotted
    ''' numbers such as "3.3.0". An empty value or any other form makes the constructor throw.
    ''' </summary>
    Public ReadOnly Property ShapeVersion() As Version 'stores as V3R3M0
        Get
            Dim strRawVersion As String
            Dim objVersion As Version

            strRawVersion = Me.Properties("ShapeVersion").Value

            objVersion = New Version(strRawVersion)

            Return objVersion

        End Get
    End Property

    ''' <summary>
    ''' In solution XML mode the style is the stored text. Otherwise it is the Visio master's name
    ''' with its number suffix removed by StripNumberSuffixFromMasterName, or Nothing when the shape
    ''' has no master.
    ''' </summary>
    Public Property Style As String
        Get
            If Me.ParentMap.SourceType = enumObjMode.trSolutionXML Then
                Return mstrStyle
            Else
                Dim objMaster As Master = CType(Source, IVShape).Master
                If Not objMaster Is Nothing Then
                    Return StripNumberSuffixFromMasterName(objMaster.Name)
                End If
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)
            If Me.ParentMap.SourceType = enumObjMode.trSolutionXML Then
                mstrStyle = value
            End If
        End Set
    End Property
    Private mstrStyle As String

    ''' <summary>
    ''' Whether the element is at the bottom of the drill-down hierarchy. Nodes and E2EPs never are;
    ''' other elements are only when Children is empty. With bolConsiderReusableStatus, a hyperlink
    ''' drill-down also counts as having something below. Any exception keeps the value reached so
    ''' far, which starts as True.
    ''' </summary>
    Public ReadOnly Property OnSeabed(ByVal bolConsiderReusableStatus As Boolean) As Boolean
        'Determines whether or not the object is on the seabed from it's current page
        Get
            Dim bolOnSeabed As Boolean = True
            Try
                If Me.ElementType = ProcessNavigatorConstants.ShapeType.trNode Or Me.ElementType = ProcessNavigatorConstants.ShapeType.trE2EP Then
                    bolOnSeabed = False
                Else
                    ' Count is converted to Boolean, so any nonzero count means the element is not
                    ' on the seabed.
                    If Me.Children.Count Then
                        bolOnSeabed = False
                    End If
                End If

                If bolOnSeabed And bolConsiderReusableStatus Then
                    If Me.DrillDownBehaviour = enumDrillDownBehaviour.trDrillDownHyperlink Then
                        bolOnSeabed = False
                    End If
                End If

            Catch ex As Exception
            End Try
            Return bolOnSeabed
        End Get
    End Property


    ''' <summary>
    ''' Shorthand with an empty file name. For trDrillDownExternal the empty name skips the
    ''' hyperlink update in the full overload.
    ''' </summary>
    Public Sub SetDrillDownBehaviour(ByVal lngBehaviour As enumDrillDownBehaviour)
        SetDrillDownBehaviour(lngBehaviour, "")
    End Sub

    ''' <summary>
    ''' Writes the behaviour into the DrillDownBehaviour custom property and aligns the hyperlink
    ''' with it. In every case the property is made invisible at the end.
    ''' </summary>
    Public Sub SetDrillDownBehaviour(ByVal lngBehaviour As enumDrillDownBehaviour,
                                     ByVal strFileName As String)
        Dim strFullTargetFileName As String
        With Me.Properties.Item("DrillDownBehaviour")
            Select Case lngBehaviour
                Case enumDrillDownBehaviour.trDrillDownDefault
                    .Value = CType(enumDrillDownBehaviour.trDrillDownDefault, String)
                    ' Clearing goes through this class's setters, which also clear the caches. The
                    ' first hyperlink is item 1 and has NewWindow reset, and the Count check
                    ' guards that index.
                    If Me.Hyperlinks.Count > 0 Then 'have to do this or the collection doesn't refresh

                        HyperlinkAddress = Nothing
                        HyperlinkSubAddress = Nothing
                        Me.Hyperlinks.Item(1).NewWindow = False

                    End If
                Case enumDrillDownBehaviour.trDrillDownHyperlink
                    .Value = CType(enumDrillDownBehaviour.trDrillDownHyperlink, String)
                    ' Copies the current addresses into the caches, so DrillDownBehaviour finds
                    ' them equal and keeps the hyperlink mode.
                    HyperlinkAddressCache = HyperlinkAddress
                    HyperlinkSubAddressCache = HyperlinkSubAddress
                Case enumDrillDownBehaviour.trDrillDownExternal
                    ' A relative file name is resolved against the parent map's folder before the
                    ' file is checked.
                    If FileSupport.IsRelativePath(strFileName) Then
                        strFullTargetFileName = FileSupport.GetFullPathFromRelative(strFileName, Me.ParentMap.Path)
                    Else
                        strFullTargetFileName = strFileName
                    End If
                    ' The behaviour is stored when the target file does not exist, or when it
                    ' exists and VerifyFile returns True. An existing file for which VerifyFile
                    ' returns False leaves both the property and the hyperlink unchanged.
                    If Not FileSupport.FileExists(strFullTargetFileName) OrElse VerifyFile(strFullTargetFileName) Then
                        .Value = CType(enumDrillDownBehaviour.trDrillDownExternal, String)

                        If Not String.IsNullOrEmpty(strFileName) Then

                            Dim strParentMapFullPathAndFileName As String = Me.ParentMap.FullPathAndFileName
                            ' Absolute names are turned relative to the parent map only when it
                            ' has an existing path; otherwise they are compared as given.
                            Dim bolParentMapHasPath As Boolean = Not String.IsNullOrEmpty(FileSupport.GetExistingPath(strParentMapFullPathAndFileName))

                            Dim strHyperlinkAddress As String = HyperlinkAddress

                            If bolParentMapHasPath AndAlso Not FileSupport.IsRelativePath(strHyperlinkAddress) Then
                                strHyperlinkAddress = FileSupport.GetRelativePath(strParentMapFullPathAndFileName, strHyperlinkAddress, Nothing)
                            End If

                            Dim strHyperlinkFileName As String = strFileName

                            If bolParentMapHasPath AndAlso Not FileSupport.IsRelativePath(strHyperlinkFileName) Then
                                strHyperlinkFileName = FileSupport.GetRelativePath(strParentMapFullPathAndFileName, strHyperlinkFileName, Nothing)
                            End If

                            ' If the current address and the new file name differ, ignoring case,
                            ' once both are in comparable form, the sub-address is cleared.
                            ' Pointing again at the same file keeps it.
                            If String.Compare(strHyperlinkAddress, strHyperlinkFileName, True) <> 0 Then
                                HyperlinkSubAddress = Nothing
                            End If

                            ' The address is set to strFileName as passed, not to the relative
                            ' form computed for the comparison.
                            HyperlinkAddress = strFileName
                            If Me.Hyperlinks.Count > 0 Then
                                Me.Hyperlinks.Item(1).NewWindow = False
                            End If

                        End If

                    End If
            End Select
            .Visible = False
        End With
    End Sub

    'The following is to support the simulator
#Region "Simulation"


    ''' <summary>
    ''' Decides whether this element may pass its token in the current sweep. An element waiting for
    ''' a drill-down to return always may. Once SimPassCountThisRun exceeds 3 it refuses. Otherwise
    ''' every incoming relationship must already be in SimIncomingBranchesCovered.
    ''' SimCountdownToFire ends as the number still missing, so three inputs with one covered leave
    ''' 2 and return False. Reading this property resets and updates that countdown and raises
    ''' progress messages.
    ''' </summary>
    Public Overridable ReadOnly Property SimCanPassToken As Boolean
        Get
            Dim bolReturn As Boolean = True
            SimCountdownToFire = 0

            If SimWaitForTokenReturnOnDrillDown Then
                Return True
            End If

            'FOLLOWING IS POSSIBLY LIVELOCK?
            If SimPassCountThisRun > 3 Then
                gProcessModel.EventProgress.RaiseDisplayProgressMessage(Me.Name & " has occurred 3 times on this run so will not pass its token.",
                                                    ProcessNavigatorConstants.MessageStatus.trHigh)
                Return False
            End If

            'Mandatory inputs must be received to Fire an AND GATE
            For Each objRelationship As Relationship In SimMandatoryInputs()
                ' Each input adds one and each covered one takes it back, so the net result is the
                ' count of uncovered inputs.
                SimCountdownToFire += 1
                If SimIncomingBranchesCovered.Contains(objRelationship) = False Then
                    bolReturn = False
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(Me.Name & " is an And Gate and is waiting to receive a token from " & objRelationship.ConnectName & " before passing its token.",
                                                    ProcessNavigatorConstants.MessageStatus.trHigh)
                Else
                    SimCountdownToFire -= 1
                End If
            Next
            If bolReturn Then
                ' An element with no incoming relationships passes without a message; the message
                ' is only raised when there were inputs to collect.
                If SimMandatoryInputs().Count > 0 Then
                    SimCountdownToFire = 0
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(Me.Name & " is an And Gate and has received all " & SimMandatoryInputs().Count & " tokens.",
                                                    ProcessNavigatorConstants.MessageStatus.trHigh)
                End If
            End If

            Return bolReturn
        End Get
    End Property

    ''' <summary>
    ''' Each is built per element on first use and then reused. Nothing in this class clears them,
    ''' so they reflect the page's relationships at that first call.
    ''' </summary>
    Private mcolMandatoryInputs As Collection(Of Relationship)
    Private mcolRelationshipsIn As Collection(Of Relationship)
    Private mcolRelationshipsOut As Collection(Of Relationship)
    Private mcol100PercentRelationshipsOut As Collection(Of Relationship)
    Private mcolPercentageRelationshipsOut As Collection(Of Relationship)

    ''' <summary>
    ''' Every incoming relationship is treated as mandatory, so an element with several inputs waits
    ''' for all of them before SimCanPassToken allows a pass. The list is a separate copy of
    ''' SimRelationshipsIn.
    ''' </summary>
    Public Function SimMandatoryInputs() As Collection(Of Relationship)
        If mcolMandatoryInputs Is Nothing Then
            mcolMandatoryInputs = New Collection(Of Relationship)
            For Each objRelationship As Relationship In SimRelationshipsIn()
                mcolMandatoryInputs.Add(objRelationship)
            Next
        End If
        Return mcolMandatoryInputs
    End Function

    ''' <summary>
    ''' Relationships on this element's page whose target element Equals this one, so identity, name
    ''' and position must all match. Relationships on other pages are not included.
    ''' </summary>
    Public Function SimRelationshipsIn() As Collection(Of Relationship)
        If mcolRelationshipsIn Is Nothing Then

            mcolRelationshipsIn = New Collection(Of Relationship)

            For Each objRelationship As Relationship In Me.MapPage.Relationships
                If objRelationship.TargetConnectedElement IsNot Nothing Then
                    If objRelationship.TargetConnectedElement.Element IsNot Nothing Then
                        If CType(objRelationship.TargetConnectedElement.Element, ElementBase).Equals(Me) Then
                            mcolRelationshipsIn.Add(objRelationship)
                        End If
                    End If
                End If
            Next
        End If
        Return mcolRelationshipsIn
    End Function

    ''' <summary>
    ''' Same search, by source element. A failure while scanning is reported as an anticipated
    ''' exception naming the map and page, and the partly filled collection is still cached and
    ''' returned.
    ''' </summary>
    Public Function SimRelationshipsOut() As Collection(Of Relationship)
        If mcolRelationshipsOut Is Nothing Then

            mcolRelationshipsOut = New Collection(Of Relationship)

            Try

                For Each objRelationship As Relationship In Me.MapPage.Relationships
                    If objRelationship.SourceConnectedElement IsNot Nothing Then
                        If objRelationship.SourceConnectedElement.Element IsNot Nothing Then
                            If CType(objRelationship.SourceConnectedElement.Element, ElementBase).Equals(Me) Then
                                mcolRelationshipsOut.Add(objRelationship)
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Unusual connectivity in " & Me.MapPage.ParentMap.FileName & " on page " & Me.MapPage.Name, ex.Message)
            End Try

        End If
        Return mcolRelationshipsOut
    End Function

#End Region

#Region "Simulation full properties"

    ''' <summary>
    ''' SimReceivedTokensLastPassOnly holds tokens received since the last SimProcessTokens, which
    ''' empties it. SimCumulativeReceivedTokensThisRunOnly keeps every token of the current run.
    ''' SimCumulativePassedTokensAllRuns keeps non-drill-up tokens passed on, and SimInitialiseRun
    ''' does not clear it.
    ''' </summary>
    Public SimReceivedTokensLastPassOnly As New Collection(Of TokenPass)
    Public SimCumulativePassedTokensAllRuns As New Collection(Of TokenPass)
    Public SimCumulativeReceivedTokensThisRunOnly As New Collection(Of TokenPass)

    ''' <summary>
    ''' Incoming relationships that have delivered a token since this element last fired.
    ''' SimCanPassToken checks it, and each pass clears it.
    ''' </summary>
    Public Property SimIncomingBranchesCovered As New Collection(Of Relationship)

    Public SimAndGateDependencies As New Collection(Of ElementBase)
    Public SimAndGates As New Collection(Of ElementBase)
    Public SimPotentialStartPoints As New Collection(Of ElementBase)
    Public SimSimulated As Boolean = False
    Public SimTouchedBySimulation As Boolean = False
    Public SimRecursed As Boolean = False
    Public SimCountdownToFire As Integer = 0
    Public SimPassCountThisRun As Integer = 0

    Public Property SimFrequencyOfOccurrence() As Double = 0
    Public Property SimPathRank() As Integer = 0
#End Region

#Region "Methods"

    ''' <summary>
    ''' True when any back-loop target has been recorded in BackLoopTargets.
    ''' </summary>
    Public Function SimBackLoop() As Boolean
        Return Me.BackLoopTargets.Count <> 0
    End Function

    Public Property BackLoopTargets() As Collection(Of ElementBase) = New Collection(Of ElementBase)



#Region "Methods - New Simulation All in One"
    ''' <summary>
    ''' Resets per-run state before a simulation run. Cumulative passed tokens, the cached
    ''' relationship collections, the element's own SimTouchedBySimulation and the drill-down wait
    ''' flag are left unchanged; the containing node's touched flag is reset instead.
    ''' </summary>
    Public Sub SimInitialiseRun()
        SimReceivedTokensLastPassOnly.Clear()
        SimIncomingBranchesCovered.Clear()
        SimCumulativeReceivedTokensThisRunOnly.Clear()
        SimPassCountThisRun = 0
        SimSimulated = False
        If Me.ContainingNode IsNot Nothing Then
            Me.ContainingNode.SimTouchedBySimulation = False
        End If
    End Sub


    ''' <summary>
    ''' Fires this element if allowed and always returns 1. With bolForcePass the gate check is
    ''' skipped and the newest token of the whole run is passed. Otherwise SimCanPassToken must
    ''' allow it, and the newest token of the last pass is used. Either list must be non-empty, or
    ''' indexing at Count - 1 throws. Tokens received this pass are dropped at the end even when the
    ''' element did not fire, while covered branches stay, so a waiting gate remembers which inputs
    ''' arrived.
    ''' </summary>
    Public Function SimProcessTokens(ByRef colTokensGeneratedLastSweep As Collection(Of TokenPass), Optional ByVal bolForcePass As Boolean = False) As Integer

        Dim intReturn As Integer = 1

        If bolForcePass Then
            SimGenerateNewTokens(Me.SimCumulativeReceivedTokensThisRunOnly(Me.SimCumulativeReceivedTokensThisRunOnly.Count - 1), colTokensGeneratedLastSweep)

            'Only add the last token to the cumulative collection - it's only 
            'the last token we're capturing when we're using cycles and pulses.
            If Me.SimCumulativeReceivedTokensThisRunOnly(Me.SimCumulativeReceivedTokensThisRunOnly.Count - 1).DrillUpToken = False Then
                Me.SimCumulativePassedTokensAllRuns.Add(Me.SimCumulativeReceivedTokensThisRunOnly(Me.SimCumulativeReceivedTokensThisRunOnly.Count - 1))
            End If

            ' After firing, the gate state is cleared and the pass is counted toward the limit
            ' that SimCanPassToken checks.
            Me.SimIncomingBranchesCovered.Clear()
            Me.SimCountdownToFire = 0
            Me.SimPassCountThisRun += 1
        Else
            If Me.SimCanPassToken Then
                'Fire the token into all paths out of this object
                SimGenerateNewTokens(Me.SimReceivedTokensLastPassOnly(Me.SimReceivedTokensLastPassOnly.Count - 1), colTokensGeneratedLastSweep)

                'Only add the last token to the cumulative collection - it's only 
                'the last token we're capturing when we're using cycles and pulses.
                If Me.SimReceivedTokensLastPassOnly(Me.SimReceivedTokensLastPassOnly.Count - 1).DrillUpToken = False Then
                    Me.SimCumulativePassedTokensAllRuns.Add(Me.SimReceivedTokensLastPassOnly(Me.SimReceivedTokensLastPassOnly.Count - 1))
                End If

                Me.SimIncomingBranchesCovered.Clear()
                Me.SimCountdownToFire = 0
                Me.SimPassCountThisRun += 1
            End If
        End If
        'The tokens have been sent - empty SimReceivedTokensLastPassOnly
        SimReceivedTokensLastPassOnly.Clear()

        Return intReturn

    End Function

    'Makes more sense to pass a receivetoken argument and iterate
    'through the branches from within the object itself
    Public Sub SimGenerateNewTokens(ByVal objTokenReceived As TokenPass, ByRef colTokensGeneratedLastSweep As Collection(Of TokenPass))
        ' Works out where the received token goes next and adds a new TokenPass per target to
        ' colTokensGeneratedLastSweep, skipping any already there. A relationship forwards to its
        ' target. Any other element tries, in order: drilling into a child page, drilling up when
        ' it has no outputs, entering a reusable node, and finally chasing outputs either back to
        ' a parent element or along outgoing branches. New tokens keep the received TokenID and
        ' PathProbability unless noted below.
        Dim intPathCount As Integer
        Dim intPathOn As Integer
        Dim strPathString As String

        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Level " &
                                                                Me.Level &
                                                                ": " &
                                                                Me.ConnectName &
                                                                " passing token to: ",
                                                                ProcessNavigatorConstants.MessageStatus.trHigh)

        Dim objElement As ElementBase
        'If a relationship, it passes to the connected element.
        If Me.ElementType = ProcessNavigatorConstants.ShapeType.trRelationship Then
            objElement = CType(Me, Relationship).TargetConnectedElement.Element
            If Not objElement Is Nothing Then
                'Generate new tokens for paths flowing from the new object.
                Dim objNewToken As New TokenPass(Me,
                                              objElement,
                                              objTokenReceived.TokenID,
                                              objTokenReceived.PathProbability,
                                              False)
                If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                    colTokensGeneratedLastSweep.Add(objNewToken)
                End If
            End If
        Else
            'Neighbour Chase

            'Next two blocks support drill down chasing of double hop lines
            If Me.SimWaitForTokenReturnOnDrillDown = False And Me.Children.Count > 0 And Me.ElementType = ProcessNavigatorConstants.ShapeType.trActivity Then

                Me.SimWaitForTokenReturnOnDrillDown = True

                Dim objActivity As Activity = CType(Me, Activity)
                Dim objMapPage As MapPage = objActivity.Node.MapPage

                ' Only a token delivered by a relationship drills down here. For any other giver,
                ' the method continues to the sections below with the wait flag already set.
                If objTokenReceived.GivingElement.ElementType = ProcessNavigatorConstants.ShapeType.trRelationship Then
                    Dim objRelationship As Relationship = CType(objTokenReceived.GivingElement, Relationship)

                    Dim objGivingElement As ElementBase = objRelationship.SourceConnectedElement.Element

                    ' When that relationship starts at a deliverable, the token goes to those of
                    ' the deliverable's children whose ConnectedStatus is trInput.
                    If objGivingElement.ElementType = ProcessNavigatorConstants.ShapeType.trDeliverable Then

                        'Either the token was received directly from a relationship pointing at the input
                        'or we need to send the event process down to its children
                        For Each objDeliverable As Deliverable In CType(objGivingElement, Deliverable).Children
                            If objDeliverable.ConnectedStatus = Deliverable.trConnectedStatus.trInput Then

                                'Generate new tokens for paths flowing from the new object.
                                Dim objNewToken As New TokenPass(Me,
                                                                   objDeliverable,
                                                                   objTokenReceived.TokenID,
                                                                   objTokenReceived.PathProbability,
                                                                   False)
                                If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                End If

                            End If
                        Next

                    Else
                        ' Otherwise each of the activity's inputs is followed to those of its
                        ' children that sit on the activity's own node, matched by node UniqueID.
                        If objActivity.Inputs.Count > 0 Then

                            'have to select input on this page for this process chase
                            For Each objInput As Deliverable In objActivity.Inputs
                                For Each objDeliverable As Deliverable In objInput.Children
                                    If objDeliverable.ContainingNode.UniqueID = objActivity.Node.UniqueID Then

                                        'Generate new tokens for paths flowing from the new object.
                                        Dim objNewToken As New TokenPass(Me,
                                                                           objDeliverable,
                                                                           objTokenReceived.TokenID,
                                                                           objTokenReceived.PathProbability,
                                                                           False)
                                        If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                            colTokensGeneratedLastSweep.Add(objNewToken)
                                        End If

                                    End If
                                Next
                            Next
                        Else
                            ' Without activity inputs, the child page's inputs are used. Failing
                            ' that, every activity on the child page with no predecessors becomes
                            ' a start point.
                            If objMapPage.PageInputs.Count > 0 Then
                                For Each objDeliverable As Deliverable In objMapPage.PageInputs

                                    'Generate new tokens for paths flowing from the new object.
                                    Dim objNewToken As New TokenPass(Me,
                                                                       objDeliverable,
                                                                       objTokenReceived.TokenID,
                                                                       objTokenReceived.PathProbability,
                                                                       False)
                                    If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                        colTokensGeneratedLastSweep.Add(objNewToken)
                                    End If

                                Next
                            Else
                                'No input to start looking for activity predecessors
                                'Start from page relationships
                                For Each objPageActivity As Activity In objMapPage.Activities
                                    If objPageActivity.Predecessors(True).Count = 0 Then

                                        'Generate new tokens for paths flowing from the new object.
                                        Dim objNewToken As New TokenPass(Me,
                                                                           objPageActivity,
                                                                           objTokenReceived.TokenID,
                                                                           objTokenReceived.PathProbability,
                                                                           False)
                                        If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                            colTokensGeneratedLastSweep.Add(objNewToken)
                                        End If

                                    End If
                                Next

                            End If
                        End If
                    End If
                    ' Drill-down tokens replace all further chasing for this call.
                    Exit Sub
                End If
            End If

            ' An element with no outputs on its own page, below the start level and inside a node
            ' that has an activity, hands a drill-up token (last argument True) back to that
            ' activity. A deliverable also records its Parent as the token's ParentElement, which
            ' later steers the output chase. The method stops only when the token was new; a
            ' duplicate falls through to the chases below.
            If Me.OutputsAll(False).Count = 0 Then
                If Not Me.ContainingNode.Activity Is Nothing And Me.Level > TokenPass.StartLevel Then
                    Dim objNewToken As New TokenPass(Me,
                                                     Me.ContainingNode.Activity,
                                                     objTokenReceived.TokenID,
                                                     objTokenReceived.PathProbability,
                                                     True)
                    If Me.ElementType = ProcessNavigatorConstants.ShapeType.trDeliverable Then
                        If CType(Me, Deliverable).Parent IsNot Nothing Then
                            objNewToken.ParentElement = CType(Me, Deliverable).Parent
                        End If
                    End If
                    If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                        colTokensGeneratedLastSweep.Add(objNewToken)
                        Exit Sub
                    End If
                End If
            End If

            ' An element with a reusable node enters it once: the wait flag is set, and if that
            ' node is not yet marked simulated, each of its page inputs gets a token. The node is
            ' then marked simulated, so a later visit does not send its inputs again.
            If Me.SimWaitForTokenReturnOnDrillDown = False And Not Me.ReusableNode Is Nothing Then

                Me.SimWaitForTokenReturnOnDrillDown = True

                If Me.ReusableNode.SimSimulated = False Then

                    'neighbor chase inputs
                    For Each objInputElement As ElementBase In Me.ReusableNode.PageInputs

                        'Generate new tokens for paths flowing from the new object.
                        Dim objNewToken As New TokenPass(Me,
                                                      objInputElement,
                                                      objTokenReceived.TokenID,
                                                      objTokenReceived.PathProbability,
                                                      False)
                        If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                            colTokensGeneratedLastSweep.Add(objNewToken)
                        End If

                    Next
                    Me.ReusableNode.SimSimulated = True

                End If

            Else 'neighbor chase outputs

                ' Reached when the element is already waiting on a drill-down or has no reusable
                ' node. A token carrying a ParentElement is sent only along outgoing relationships
                ' whose target has that parent's GlobalUniqueID. Sending one clears the wait flag,
                ' so the element can drill down again later.
                If Not objTokenReceived.ParentElement Is Nothing Then
                    'Send a token up to the parent only if the current object is connected to the parent through a relationship

                    For Each objRelationship As Relationship In SimRelationshipsOut()
                        If objRelationship.TargetConnectedElement IsNot Nothing AndAlso objRelationship.TargetConnectedElement.Element IsNot Nothing AndAlso CType(objRelationship.TargetConnectedElement.Element, ElementBase).GlobalUniqueID = CType(objTokenReceived.ParentElement, ElementBase).GlobalUniqueID Then
                            Dim objNewToken As New TokenPass(Me,
                                                              objRelationship,
                                                              objTokenReceived.TokenID,
                                                              objTokenReceived.PathProbability,
                                                              False)
                            If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                ' A token is never sent along a relationship that is equal to this
                                ' element itself.
                                If Not CType(objRelationship, ElementBase).Equals(Me) Then
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                    SimWaitForTokenReturnOnDrillDown = False
                                End If
                            End If

                        End If
                    Next

                Else
                    ' Elements that are not decisions send one token along a branch picked by
                    ' probability from those strictly between 0 and 1. They also send one token
                    ' along every remaining branch, and to outputs on other pages.
                    If Me.SimIsDecision = False Then
                        'Generate new tokens passing to all elements EXCEPT currently returning tokens on a drilldown

                        'Get a single branch that matches the current relative weighting percentages
                        If Me.SimPercentageRelationshipsOut().Count > 0 Then
                            ' The new token's probability is the product of the path so far and
                            ' the branch, so a path at 0.8 along a branch of 0.25 carries 0.2.
                            Dim objRelationshipPicked As Relationship = SimPickRelationship(Me.SimPercentageRelationshipsOut())

                            'Generate new tokens for paths flowing from the new object.
                            Dim objNewToken As New TokenPass(Me,
                                                          objRelationshipPicked,
                                                          objTokenReceived.TokenID,
                                                          objTokenReceived.PathProbability * objRelationshipPicked.SimProbability,
                                                          False)

                            If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                'Haven't sent a token to the object who sent you one 
                                If Not CType(objRelationshipPicked, ElementBase).Equals(Me) Then
                                    'Send a token to the selected relationship
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                End If
                            End If

                        End If


                        '100% frequency send
                        intPathCount = 1
                        ' With several unconditional branches each token gets the path number
                        ' appended, so TokenID "2" over three branches gives "21", "22" and "23";
                        ' a single branch keeps "2". The counter advances even when a token is
                        ' skipped as a duplicate.
                        intPathOn = Me.Sim100PercentRelationshipsOut().Count
                        strPathString = objTokenReceived.TokenID
                        For Each objRelationship As Relationship In Me.Sim100PercentRelationshipsOut()

                            'Generate new tokens for paths flowing from the new object.
                            Dim objNewToken As New TokenPass(Me,
                                                      objRelationship,
                                                      objTokenReceived.TokenID,
                                                      objTokenReceived.PathProbability,
                                                      False)

                            'Append an increasing number to each path number in the string number
                            If intPathOn > 1 Then
                                objNewToken.TokenID = strPathString & intPathCount
                            End If
                            If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                'Haven't sent a token to the object who sent you one 
                                If Not CType(objRelationship, ElementBase).Equals(Me) Then
                                    'Send a token to the selected relationship
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                End If
                            End If
                            intPathCount += 1
                        Next
                        'End 100% Frequency Send

                        'Parent-Child Chase
                        For Each objChild As ElementBase In Me.OutputsAll(True)

                            'Generate new tokens for paths flowing from the new object.
                            If objChild.MapPage.GlobalUniqueID <> Me.MapPage.GlobalUniqueID Then
                                ' Only outputs on other pages, from OutputsAll(True), are chased
                                ' here; outputs on the same page get no token from this loop.
                                Dim objNewToken As New TokenPass(Me,
                                                          objChild,
                                                          objTokenReceived.TokenID,
                                                          objTokenReceived.PathProbability,
                                                          False)
                                If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                End If
                            End If

                        Next

                    Else

                        'New Type Decision Spots

                        If Me.SimRelationshipsOut().Count > 0 Then
                            ' Decision elements pick exactly one branch from all outgoing
                            ' relationships, whatever their probabilities, and scale the path
                            ' probability by the picked branch.
                            Dim objRelationshipPicked As Relationship = SimPickRelationship(Me.SimRelationshipsOut())

                            'Generate new tokens for paths flowing from the new object.
                            Dim objNewToken As New TokenPass(Me,
                                                  objRelationshipPicked,
                                                  objTokenReceived.TokenID,
                                                  objTokenReceived.PathProbability * objRelationshipPicked.SimProbability,
                                                  False)
                            If Not colTokensGeneratedLastSweep.Contains(objNewToken) Then
                                'Haven't sent a token to the object who sent you one 
                                If Not CType(objRelationshipPicked, ElementBase).Equals(Me) Then
                                    'Send a token to the selected relationship
                                    colTokensGeneratedLastSweep.Add(objNewToken)
                                End If
                            End If

                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set when the element drills into a child page or reusable node. While it is True,
    ''' SimCanPassToken always allows a pass and further drill-downs are skipped. Only the
    ''' parent-element chase clears it, and SimInitialiseRun leaves it unchanged.
    ''' </summary>
    Private Property SimWaitForTokenReturnOnDrillDown() As Boolean = False

    ''' <summary>
    ''' Outgoing branches whose probability is not strictly between 0 and 1, so 0, 1 and values
    ''' above 1 all count as always taken. Together with SimPercentageRelationshipsOut this splits
    ''' SimRelationshipsOut with no overlap. The list is cached on first use.
    ''' </summary>
    Public Function Sim100PercentRelationshipsOut() As Collection(Of Relationship)
        If mcol100PercentRelationshipsOut Is Nothing Then

            mcol100PercentRelationshipsOut = New Collection(Of Relationship)
            For Each objRelationship As Relationship In SimRelationshipsOut()
                If Not (objRelationship.SimProbability > 0 And objRelationship.SimProbability < 1) Then
                    mcol100PercentRelationshipsOut.Add(objRelationship)
                End If
            Next
        End If
        Return mcol100PercentRelationshipsOut
    End Function

    ''' <summary>
    ''' Outgoing branches with 0 &lt; SimProbability &lt; 1, from which SimPickRelationship chooses
    ''' one per pass.
    ''' </summary>
    Public Function SimPercentageRelationshipsOut() As Collection(Of Relationship)
        If mcolPercentageRelationshipsOut Is Nothing Then


            mcolPercentageRelationshipsOut = New Collection(Of Relationship)
            For Each objRelationship As Relationship In SimRelationshipsOut()
                If objRelationship.SimProbability > 0 And objRelationship.SimProbability < 1 Then
                    mcolPercentageRelationshipsOut.Add(objRelationship)
                End If
            Next
        End If

        Return mcolPercentageRelationshipsOut
    End Function

    ''' <summary>
    ''' Reads the RelativeWeighting custom property as a fraction. It is computed once per element
    ''' and then returned from the Static local. Text before a percent sign is used, and values
    ''' above 1 are divided by 100: "45%" and "45" give 0.45, "0.3" stays 0.3, and "1" stays 1. A
    ''' missing, non-numeric or failing value gives 0.
    ''' </summary>
    Public Function SimRelativeWeighting() As Double
        Static dblReturn As Double = -1

        If dblReturn = -1 Then
            Try

                dblReturn = 0

                If Me.Properties.Contains("RelativeWeighting") Then
                    Dim strValue As String = Me.Properties.Item("RelativeWeighting").Value

                    If strValue.Contains("%") Then
                        strValue = strValue.Split("%")(0)
                    End If

                    If IsNumeric(strValue) Then

                        dblReturn = CType(strValue, Double)
                        If dblReturn > 1 Then 'ASSUMES THE DATA CONTRIBUTOR IS ENTERING A PERCENTAGE
                            dblReturn = dblReturn / 100
                        End If
                    End If
                End If

            Catch ex As Exception
                'Leave at default
            End Try
        End If
        Return dblReturn
    End Function

    ''' <summary>
    ''' Chooses one branch at random, weighted by SimProbability. The branches are insertion-sorted
    ''' ascending, then a uniform draw from gobjRand is compared with the running sum. Example: 0.5,
    ''' 0.2 and 0.3 sort to 0.2, 0.3, 0.5; a draw of 0.4 passes 0.2 and stops at a sum of 0.5,
    ''' picking the 0.3 branch. If the probabilities sum to less than the draw, the first branch of
    ''' the unsorted input is returned. An empty list throws.
    ''' </summary>
    Private Function SimPickRelationship(ByVal colRelationships As Collection(Of Relationship)) As Relationship

        If colRelationships.Count = 0 Then Throw New Exception("No Branches")
        Dim dblPick As Double = gProcessModel.gobjRand.NextDouble
        Dim objBranch As Relationship = colRelationships.Item(0)

        Dim dblCumulativePercentage As Double = 0
        Dim colSortedRelationships As Collection(Of Relationship) = New Collection(Of Relationship)

        'Sort the collection
        colSortedRelationships.Add(colRelationships.Item(0))
        ' Each branch is inserted before the first sorted one with an equal or higher probability,
        ' or appended after the last, so among equal probabilities the later branch comes first.
        For intOn As Integer = 1 To colRelationships.Count - 1
            For intInnerOn As Integer = 0 To colSortedRelationships.Count - 1
                If colRelationships.Item(intOn).SimProbability <= colSortedRelationships.Item(intInnerOn).SimProbability Then
                    colSortedRelationships.Insert(intInnerOn, colRelationships.Item(intOn))
                    Exit For
                Else
                    If intInnerOn = colSortedRelationships.Count - 1 Then
                        colSortedRelationships.Insert(intInnerOn + 1, colRelationships.Item(intOn))
                    End If
                End If
            Next
        Next

        For intOn As Integer = 0 To colSortedRelationships.Count - 1
            dblCumulativePercentage += colSortedRelationships.Item(intOn).SimProbability

            If dblPick <= dblCumulativePercentage Then
                objBranch = colSortedRelationships.Item(intOn)
                Exit For
            End If
        Next

        ' The picked relationship must have a target element, because its name is read for the
        ' message.
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("  Picking " & CType(objBranch.TargetConnectedElement.Element, ElementBase).Name & " from one of " & colRelationships.Count & " mutually exclusive branches",
                    ProcessNavigatorConstants.MessageStatus.trHigh)
        Return objBranch

    End Function

    ''' <summary>
    ''' Registers an arriving token. The first time a token is seen this pass, it is logged, the
    ''' element and its node are marked touched, and the token is added to the last-pass and run
    ''' collections. A relationship giver is also recorded as a covered branch for gate checks. A
    ''' duplicate token skips all of that.
    ''' </summary>
    Public Sub SimReceiveToken(ByVal objToken As TokenPass)

        For Each objExistingToken As TokenPass In SimCumulativeReceivedTokensThisRunOnly
            If objToken.TokenID.StartsWith(objExistingToken.TokenID) And objToken.PathProbability = 1 Then
            End If
        Next

        If Not Me.SimReceivedTokensLastPassOnly.Contains(objToken) Then
            gProcessModel.EventProgress.RaiseDisplayProgressMessage(
                " >> Level " &
                Me.Level &
                ": " &
                Me.ConnectName &
                " : " &
                objToken.TokenID,
                ProcessNavigatorConstants.MessageStatus.trHigh)

            '------------
            'Register that something is going on @ the element level
            Me.SimTouchedBySimulation = True
            '------------
            'Register that something is going on @ the Node level
            If Me.ContainingNode IsNot Nothing Then
                Me.ContainingNode.SimTouchedBySimulation = True
            End If

            'Add the token to the receiving element's SimReceivedTokensLastPassOnly collection.
            'Do it right here for consistency.

            If Not SimReceivedTokensLastPassOnly.Contains(objToken) Then
                SimReceivedTokensLastPassOnly.Add(objToken)
                SimCumulativeReceivedTokensThisRunOnly.Add(objToken)
            End If

            '----------------------------------------
            'Register the branch the token came down on so that 
            '    AND GATE elements know to fire
            If objToken.GivingElement.ElementType = ProcessNavigatorConstants.ShapeType.trRelationship Then

                If Not Me.SimIncomingBranchesCovered.Contains(CType(objToken.GivingElement, Relationship)) Then
                    Me.SimIncomingBranchesCovered.Add(CType(objToken.GivingElement, Relationship))
                End If

            End If
            '----------------------------------------
        End If
        ' When the giver lives in a different node, compared by reference, at the same or a
        ' shallower level, the token is also registered once per pass on this element's containing
        ' node, so the node counts as having received it.
        If objToken.GivingElement.ContainingNode IsNot Me.ContainingNode Then
            'Then we've crossed a node boundary and we assume the activity was called from this object

            If objToken.GivingElement.Level <= Me.Level Then
                Dim objParentNode As Node = Me.ContainingNode
                If Not objParentNode.SimReceivedTokensLastPassOnly.Contains(objToken) Then
                    objParentNode.SimReceivedTokensLastPassOnly.Add(objToken)
                    objParentNode.SimCumulativeReceivedTokensThisRunOnly.Add(objToken)
                    objParentNode.SimTouchedBySimulation = True
                End If
            End If
        End If

    End Sub
#End Region

#End Region
#End Region

#Region "Cross Map Connections"
    ''' <summary>
    ''' Copies this element's layout, hyperlinks and properties onto objElement, and records
    ''' objElement's UniqueID here as GeneratedUniqueID. Empty source name, position or size values
    ''' are not copied. Each position and size copy is isolated, so one rejected value does not stop
    ''' the others.
    ''' </summary>
    Friend Overridable Sub OutputTo(ByVal objElement As ElementBase)
        GeneratedUniqueID = objElement.UniqueID
        If Me.SourceName <> "" Then
            objElement.SourceName = Me.SourceName
        End If
        If Me.PageX <> "" Then
            Try
                objElement.PageX = Me.PageX
            Catch ex As Exception
            End Try
        End If
        If Me.PageY <> "" Then
            Try
                objElement.PageY = Me.PageY
            Catch ex As Exception
            End Try
        End If
        If Me.Height <> "" Then
            Try
                objElement.Height = Me.Height
            Catch ex As Exception
            End Try
        End If
        If Me.Width <> "" Then
            Try
                objElement.Width = Me.Width
            Catch ex As Exception
            End Try
        End If
        Me.Hyperlinks.OutputTo(objElement)
        Me.Properties.OutputTo(objElement)
    End Sub

#Region "State Properties"


    Friend Property GeneratedUniqueID() As String
        Get
            Return mstrGeneratedUniqueID
        End Get
        Set(ByVal value As String)
            mstrGeneratedUniqueID = value
        End Set
    End Property
    ''' <summary>
    ''' Two elements are equal when their GlobalUniqueIDs match ignoring case and Name, PageX and
    ''' PageY match exactly. Moving or renaming an element therefore makes it unequal to its earlier
    ''' state, which affects the relationship lookups of the simulation.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim bolReturn As Boolean = False
        Dim objOther As ElementBase = TryCast(obj, ElementBase)

        If Not objOther Is Nothing Then
            If GlobalUniqueID.ToLower = objOther.GlobalUniqueID.ToLower Then
                If Name = objOther.Name Then
                    If PageX = objOther.PageX Then
                        If PageY = objOther.PageY Then
                            bolReturn = True
                        End If
                    End If
                End If
            End If
        End If
        Return bolReturn
    End Function

    Friend Property ExcelReferenceID() As String
        'Only valid in Deliverables
        Get
            Return mstrExcelReferenceID
        End Get
        Set(ByVal value As String)
            mstrExcelReferenceID = value
        End Set
    End Property


    ''' <summary>
    ''' These throw NotSupportedException unless a subclass overrides them.
    ''' </summary>
    Friend Overridable ReadOnly Property SolutionXMLReferenceID() As String
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Default Friend Overridable ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As enumSolutionXMLSaveType) As String
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Friend Overridable ReadOnly Property SolutionXMLReferenceID2() As String
        Get
            Throw New NotSupportedException
        End Get
    End Property
#End Region
#End Region


#Region "Hyperlink Cache Properties"

    ''' <summary>
    ''' Copy of the hyperlink address kept as a custom property, which DrillDownBehaviour compares
    ''' against the live address. When the property does not exist yet, the live address is returned
    ''' and passed to the setter.
    ''' </summary>
    Protected Property HyperlinkAddressCache() As String
        Get
            If Me.Properties.Contains("HyperlinkAddressCache") Then
                Return Me.Properties.Item("HyperlinkAddressCache").Value
            Else
                Dim strReturn As String = HyperlinkAddress
                HyperlinkAddressCache = strReturn
                Return strReturn
            End If
        End Get
        Set(ByVal value As String)
            Me.Properties.Item("HyperlinkAddressCache").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as HyperlinkAddressCache, for the sub-address.
    ''' </summary>
    Protected Property HyperlinkSubAddressCache() As String
        Get
            If Me.Properties.Contains("HyperlinkSubAddressCache") Then
                Return Me.Properties.Item("HyperlinkSubAddressCache").Value
            Else
                Dim strReturn As String = HyperlinkSubAddress
                HyperlinkSubAddressCache = strReturn
                Return strReturn
            End If
        End Get
        Set(ByVal value As String)
            Me.Properties.Item("HyperlinkSubAddressCache").Value = value
        End Set
    End Property

    Protected ReadOnly Property IsMaster() As Boolean
        Get
            Return mblnIsMaster
        End Get
    End Property

    ''' <summary>
    ''' Reads both cache properties only for their getters' side effect of storing the current
    ''' hyperlink when a cache property is absent; the local value is discarded.
    ''' </summary>
    Protected Sub InitialiseHyperlinkCache()

        Dim strDeliverableAddress As String = Me.HyperlinkAddressCache
        strDeliverableAddress = Me.HyperlinkSubAddressCache

    End Sub

#End Region

#Region "Table"

    Private mblnIsMaster As Boolean 'only 1 for master objects, 0 for shapes
    Private mstrHyperlinkAddress As String
    Private mstrHyperlinkSubAddress As String
    Private mstrUniqueID As String
    Private mstrExternalFileName As String
    Private mstrName As String

#End Region

    Private mbolIsDecisionCache As Boolean = False

End Class
