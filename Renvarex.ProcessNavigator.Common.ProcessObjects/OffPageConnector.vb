' Represents an off-page connector owned by a Deliverable, built either from a Visio shape or from
' a saved XML element. It writes itself back as solution XML. Label is stored in the base Name.
' Type and CrossLibraryLink use private fields when Source is Nothing and the Properties
' collection otherwise, and Type can be assigned only in the first case. The XML constructor reads
' the direction from the element name, and SolutionXML2 turns the direction back into that name,
' so the tag constants and the two Select Case blocks must stay in step.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Renvarex.ProcessNavigator.Common.Helper


Partial Public Class OffPageConnector
    Inherits ElementBase
    ''' <summary>
    ''' The element name itself records the connector's direction. Input and Output map to a Type,
    ''' and Unknown is written only when Type is neither.
    ''' </summary>
    Private Const c_strInputOffPageConnectorTagName As String = "InputOffPageConnector"
    Private Const c_strOutputOffPageConnectorTagName As String = "OutputOffPageConnector"
    Private Const c_strUnknownOffPageConnectorTagName As String = "UnknownOffPageConnector"
    Private Const c_strLabelTagName As String = "Label"

    Private mobjOwnerDeliverable As Deliverable
    ''' <summary>
    ''' Holds the connector type only while Source is Nothing. Otherwise Type is read from the
    ''' shape's properties.
    ''' </summary>
    Private mintType As Deliverable.trConnectedStatus

    'Constructor for development
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal objOwnerDeliverable As Deliverable)

        'initialise this in VP mode in case an event tries to read its name before strLabel has been parsed from the XMLNode.
        MyBase.New(shpArg, objContainingMapPage)

        'set property member strOwnerDeliverableID
        mobjOwnerDeliverable = objOwnerDeliverable

    End Sub

    ''' <summary>
    ''' Loads a connector from a saved element. The owner is stored before parsing so that later
    ''' reads of Deliverable see it.
    ''' </summary>
    Friend Sub New(ByVal xmlnodeOffPageConnector As XmlNode, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal objOwnerDeliverable As Deliverable)

        'initialise this in VP mode in case an event tries to read its name before strLabel has been parsed from the XMLNode.
        MyBase.New(xmlnodeOffPageConnector, objContainingMapPage)

        'set property member strOwnerDeliverableID
        mobjOwnerDeliverable = objOwnerDeliverable

        'initialise class from xml
        Dim xmlnodeLabel As Xml.XmlNode
        Dim objXmlNameSpaceManager As Xml.XmlNamespaceManager
        ' Binds the "visio" prefix to the saved node's own namespace URI, so that the prefixed
        ' queries below match child elements in that namespace.
        objXmlNameSpaceManager = New Xml.XmlNamespaceManager(xmlnodeOffPageConnector.OwnerDocument.NameTable)
        objXmlNameSpaceManager.AddNamespace("visio", xmlnodeOffPageConnector.NamespaceURI)

        'load all hyperlinks
        InitialiseHyperlinksFromXMLNode(xmlnodeOffPageConnector, objXmlNameSpaceManager)

        ' The Label child is optional. When it is missing, Label keeps whatever name the base
        ' constructor gave it.
        xmlnodeLabel = xmlnodeOffPageConnector.SelectSingleNode(UseVisioXMLNamespace(c_strLabelTagName), objXmlNameSpaceManager)
        If Not xmlnodeLabel Is Nothing Then
            ' Decoding goes through the parent map's file interface cast to
            ' SolutionXmlFileInterface. CType raises InvalidCastException if the interface is any
            ' other type.
            Me.Label = CType(Me.ParentMap.VisioFileInterface, Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface).XmlDecodeString(xmlnodeLabel.InnerText)
        End If

        ' Only the Input and Output element names set Type. Any other name, including
        ' UnknownOffPageConnector, leaves Type unassigned.
        Select Case xmlnodeOffPageConnector.Name
            Case c_strInputOffPageConnectorTagName
                Me.Type = Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable.trConnectedStatus.trInput
            Case c_strOutputOffPageConnectorTagName
                Me.Type = Renvarex.ProcessNavigator.Common.ProcessObjects.Deliverable.trConnectedStatus.trOutput
        End Select

    End Sub

    Public ReadOnly Property Deliverable() As Deliverable
        Get
            Return mobjOwnerDeliverable
        End Get
    End Property

    ''' <summary>
    ''' Label is an alias for the base Name, so renaming through either one changes both.
    ''' </summary>
    Public Property Label() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    'CrossLibraryLink
    Private bolCrossLibraryLink As Boolean = False
    ''' <summary>
    ''' The private field is used while Source is Nothing. Otherwise the value round-trips through
    ''' the "CrossLibraryLink" property as the text produced by CStr, "True" or "False", which CType
    ''' converts back to Boolean.
    ''' </summary>
    Public Property CrossLibraryLink() As Boolean
        Get
            If Me.Source Is Nothing Then
                Return bolCrossLibraryLink
            Else
                Return CType(Me.Properties.Item("CrossLibraryLink").Value, Boolean)
            End If
        End Get
        Set(ByVal bolArg As Boolean)
            If Me.Source Is Nothing Then
                bolCrossLibraryLink = bolArg
            Else
                Me.Properties.Item("CrossLibraryLink", True).Value = CStr(bolArg)
            End If
        End Set
    End Property

    Public Property Type() As Deliverable.trConnectedStatus
        Get
            If Me.Source Is Nothing Then
                Return mintType
            Else
                'get the value from the Shape's CustomProperty
                Dim strTypeValue As String = Me.Properties.Item("Type").Value
                ' CType converts the stored text to the enum through its numeric value. Text that
                ' is not numeric, such as "abc", raises InvalidCastException and yields
                ' trUnConnected, while any numeric text converts even if it is not a named member.
                Try
                    Return CType(strTypeValue, Deliverable.trConnectedStatus)
                Catch ex As InvalidCastException
                    Return Deliverable.trConnectedStatus.trUnConnected
                End Try
            End If
        End Get
        Set(ByVal Value As Deliverable.trConnectedStatus)
            If Me.Source Is Nothing Then
                mintType = Value
            Else
                ' Once Source is set, the type comes only from the shape's property, so assigning
                ' it throws rather than being silently ignored.
                Throw New InvalidOperationException("OffPageConnector.Type can only be set in SolutionXML mode.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Unlike NonRenvarexShape, this writes no hyperlink address, sub address, position, size
    ''' or style elements, and it has no exception handling.
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get

            Dim sbXML As Text.StringBuilder
            Dim strReturn As String

            sbXML = New Text.StringBuilder

            Dim strName As String
            ' trInput and trOutput choose their tag. Any other Type, such as trUnConnected, raises
            ' an anticipated error for the user and falls back to the Unknown tag, which the XML
            ' constructor does not map back to a Type.
            Select Case Me.Type
                Case Deliverable.trConnectedStatus.trInput
                    strName = c_strInputOffPageConnectorTagName
                Case Deliverable.trConnectedStatus.trOutput
                    strName = c_strOutputOffPageConnectorTagName
                Case Else
                    gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("An error occurred processing an off-page connector in the file " & Me.ParentMap.FullPathAndFileName & ".", "Please try refreshing off-page connectors and try again.")
                    strName = c_strUnknownOffPageConnectorTagName
            End Select

            'write deliverable shape and a closing tag, and perhaps a reference
            If Not Me.MatchingReference() Is Nothing Then
                sbXML.Append(GetXMLElementOpenWithAttributes(strName, c_strUniqueIDTagName, MatchingReference()))
            Else
                sbXML.Append(GetXMLElementOpenWithAttributes(strName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If


            ' Hyperlinks are written straight after the opening tag and are filtered by the save
            ' type inside their own serializer.
            sbXML.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))

            If Not Me.MatchingReference() Is Nothing Then
                sbXML.Append(GetXMLElementWithAttributes(c_strLabelTagName, Me.Label, "MR", MatchingReference()))
            Else
                sbXML.Append(GetXMLElementWithAttributes(c_strLabelTagName, Me.Label, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' The Properties block appears only for save types at or above trSingleFileCatalogue,
            ' the same threshold NonRenvarexShape uses.
            If intSolutionXMLSaveType >= Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                'properties
                If Not Me.MatchingReference() Is Nothing Then
                    sbXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, MatchingReference()))
                Else
                    sbXML.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                For Each gp As [Property] In Me.Properties
                    If Not MatchingReference() Is Nothing Then
                        sbXML.Append(gp.SolutionXML2(MatchingReference()))
                    Else
                        sbXML.Append(gp.SolutionXML2(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If
                Next
                sbXML.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            'Source file element, and UniqueID
            If Not Me.MatchingReference() Is Nothing Then
                sbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", MatchingReference()))
            Else
                sbXML.Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' Written as plain elements without an MR attribute. MatchingReference follows only
            ' when one exists.
            sbXML.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            sbXML.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            If Not MatchingReference() Is Nothing Then
                sbXML.Append(GetXMLElement(c_strMatchingReference, MatchingReference()))
            End If

            ' Closes with the same name chosen by the Select Case, so the element stays balanced
            ' even in the Unknown case.
            sbXML.Append(GetXMLElementClose(strName))

            strReturn = sbXML.ToString

            Return strReturn

        End Get
    End Property
    Public Overrides ReadOnly Property ElementType() As Helper.ProcessNavigatorConstants.ShapeType
        Get
            Return Helper.ProcessNavigatorConstants.ShapeType.trOffPageConnector
        End Get
    End Property

    ''' <summary>
    ''' Does nothing and returns normally, whereas NonRenvarexShape.Upgrade throws.
    ''' </summary>
    Public Overrides Sub Upgrade()
        'Did not support Upgrade
    End Sub


End Class
