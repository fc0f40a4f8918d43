''' <summary>
''' These strings are the actual cell, setting and tag names that are looked up. Changing a
''' value changes which cell or setting is found, not just a label.
''' </summary>
Friend Class AssemblyConstants

    '/// <summary>
    '/// Blocks the automatic ungrouping of End-to-End Diagrams on drag and drop.
    '/// </summary>
    '/// <remarks>This constant is used by the Renvarex Task Pane and by the 
    '/// Renvarex Ribbon.</remarks>
    Friend Const c_gstrE2EUngroupondrop As String = "End-to-End Diagram Ungroup on Drop"

    '/// <summary>
    '/// Varies how to handle multiple report requests from the same feedback email.
    '/// </summary>
    '/// <remarks>If False, multiple reports will be generated for a single feedback 
    '/// email. If True only the last report request needs to be actioned.
    '/// </remarks>
    Friend Const c_gstrDeleteDuplicates As String = "Delete Duplicate Feedback E-mails"

    '/// <summary>
    '/// Whether the Automate Processes wizard automatically creates a separate 
    '/// page for each un-connected Business Process structure.
    '/// </summary>
    Friend Const c_gstrProcessIslandsSeparatePage As String = "Put Process Islands on Separate Page"

    '/// <summary>
    '/// The part of the property Prop.ShapeType applicable to this object.
    '/// </summary>
    '/// <remarks>Prop.ShapeType is designed by Renvarex for storing metadata 
    '/// about the underlying object to which the Shape refers.</remarks>
    Friend Const c_strShapeTypePropertyCell As String = "Prop.ShapeType"

    '/// <summary>
    '/// The cell value could be either 'Input' or 'Output'. This denotes whether 
    '/// the shape represents either an Input Deliverable or Output Deliverable.
    '/// </summary>
    Friend Const c_strDeliverableTypeCellName As String = "DeliverableType"

    ''' <summary>
    ''' Represents an Input deliverable
    ''' </summary>
    ''' <remarks></remarks>
    Friend Const c_gstrDeliverableTypeValueInput As String = "Input"

    ''' <summary>
    ''' Represents an Output deliverable
    ''' </summary>
    ''' <remarks></remarks>
    Friend Const c_gstrDeliverableTypeValueOutput As String = "Output"

    '/// <summary>
    '/// The Drill-Down Behaviour property is a property of the subprocess and 
    '/// reference shapes and is stored as a user-defined cell on the owning shape.
    '/// </summary>
    Friend Const c_strDrillDownBehaviourCell As String = "DrillDownBehaviour"

    '/// <summary>
    '/// Stores the path to any drilled-down subprocess page.
    '/// </summary>
    Friend Const c_strExternalFileNameCell As String = "ExternalFileName"
    '/// <summary>
    '/// Points to the parent container shape, if any.
    '/// </summary>
    Friend Const c_strParentCell As String = "Parent"
    '/// <summary>
    '/// Used by Protect metadata add-on and by Microsoft (but obscured for some reason).
    '/// </summary>
    Friend Const c_strOffPageLinkCell As String = "OFFPAGELINKREFERENCE"
    '/// <summary>
    '/// Used by Protect Metadata add-on via API but not by Microsoft User Interface (!).
    '/// </summary>
    Friend Const c_strParentRefCell As String = "ParentRef"

    '/// <summary>
    '/// Metadata versioning of a shape metadata property for Renvarex solution XML format.
    '/// </summary>
    '/// <remarks>This purpose of this property is to determine how to interpret the 
    '/// assignment of shape metadata.</remarks>
    Friend Const c_strShapeVersionCell As String = "ShapeVersion"

    '/// <summary>
    '/// The help context ID cell issued by Microsoft
    '/// </summary>
    Friend Const c_strHelpContextIDCell As String = "HelpContextID"


    Friend Const c_strSwapTitleCell As String = "SwapTitle"

    Friend Const c_strHyperlinkAddressCacheCell As String = "HyperlinkAddressCache"
    Friend Const c_strHyperlinkSubAddressCacheCell As String = "HyperlinkSubAddressCache"

    Friend Const c_sngUnglueDistance As Single = 0.25

    ''' <summary>
    ''' Declared as Short despite the prefix, so any value above 32767 will not compile.
    ''' </summary>
    Friend Const c_intMaxPages As Short = 2000
    ''' <summary>
    ''' The message on the next line contains this same token literally. Change both together or
    ''' the token in the message no longer matches.
    ''' </summary>
    Friend Const c_gstrElement As String = "%Element"
    Friend Const c_gstrShapeNameReadOnly As String = "The %Element name could not be set as it is read only"
    Friend Const c_gstrRowObj As String = "rowObj"
    Friend Const c_gstrNameU As String = "NameU"
    Friend Const c_gstrDel As String = "Del"
    Friend Const c_gstrLabel As String = "Label"
    Friend Const c_gstrValue As String = "Value"
    Friend Const c_gstrInvisible As String = "Invisible"
    Friend Const c_gstrType As String = "Type"
    Friend Const c_glngNonPrintingCharacter As Long = 57344
    Friend Const c_gstrInputOffPageConnectorCell As String = "OPCI"
    Friend Const c_gstrOutputOffPageConnectorCell As String = "OPCO"
    ''' <summary>
    ''' Public inside a Friend class, so it is still only reachable from within this assembly.
    ''' </summary>
    Public Const c_strNotRenvarexShape As String = "Not a known Renvarex shape."
    ''' <summary>
    ''' ConnectedElement binds this prefix to the namespace URI of the node it is reading, so
    ''' only the prefix is fixed here.
    ''' </summary>
    Friend Const c_strVisioXMLNamespace As String = "visio"
    Friend Const c_gstrOPCLinkTypeValue As String = "OPC Link Type"
    Friend Const c_gstrDMSyncDirection As String = "Sync Direction"
    Friend Const c_gstrDMSyncConflict As String = "Sync Conflict"

    ''' <summary>
    ''' Members count up from trFormatShapes = 1, so trReports is 11 and
    ''' trGeneratePlanningChart, after the end-of-list marker, is 12. Inserting a member in the
    ''' middle shifts every later value.
    ''' </summary>
    Friend Enum enumAEFunctionality
        ' Process Navigator delivers these custom Visio menus.
        trFormatShapes = 1
        trReplaceHyperlink
        trRefreshOffPageConnectors
        trGenerateNextLevel
        trGenerateProcessHierarchy
        trExportToDatabase
        trExportToHTML
        trExportToXMLHierarchy
        trExportToXMLCatalogue
        trExportToProjectXML
        trReports
        ' end of list marker for process navigator
        trGeneratePlanningChart
    End Enum

    ''' <summary>
    ''' No member has the value 0, so an unassigned variable of this type matches neither
    ''' trMessage nor trException.
    ''' </summary>
    Friend Enum enumMessageType
        trMessage = 1
        trException
    End Enum
    ' Technical Note TN-2021-6003 
    ' tracking enum for OPC linking type, which determines what message can be shown to the user when a dumbbell shape is dropped
    ' when some extra properties are setup, previous code only links one object, based on some problems encountered when only one type of linking is accepted
    ' default value to mimic previous linking type.
    Public Enum enumOPCLinkType
        ' link the object by its name regardless of any properties
        trNameOnly
        ' link only by the extra properties set for the object
        trPropertyOnly
        ' link both based on name and the extra properties.
        trBothNameAndProperty
    End Enum

    ''' <summary>
    ''' The default is typed by the enumOPCLinkType in ProcessNavigatorConstants, not by the
    ''' enum declared in this class, so editing the enum here does not change this default.
    ''' trNameOnly is the first member of that enum.
    ''' </summary>
    Friend Const c_gintOPCLinkTypeDefault As Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumOPCLinkType = Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants.enumOPCLinkType.trNameOnly
    ''' <summary>
    ''' Includes the leading dot, so it is appended directly to a name.
    ''' </summary>
    Friend Const c_strHTMLSuffix As String = ".html"

End Class
