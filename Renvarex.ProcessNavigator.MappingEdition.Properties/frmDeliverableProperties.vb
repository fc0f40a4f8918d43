Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declared Public and without WithEvents, so other assemblies can reach this field, but no
    ''' Handles clause in this class can bind to its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Like ToolTip1, this is Public with no WithEvents, so its events can only be hooked with
    ''' AddHandler.
    ''' </summary>
    Public MainMenu1 As System.Windows.Forms.MainMenu

#End Region

    ' Name of this module for error handling.
    Private Const c_mstrModuleName As String = "frmDeliverableProperties"

    ''' <summary>
    ''' This is a 16-bit Short, so it holds values from -32768 to 32767.
    ''' </summary>
    Private intCurFrame As Short

    ' Text for the 'Help' text box when no control has been selected, or if no control
    ' as a 'Prompt' of its own.
    Private Const c_mstrPromptLabel_Default As String = ""
    Private Const c_mstrPromptText_Default As String = ""

    ''' <summary>
    ''' Each field has a PromptLabel and a PromptText constant sharing one suffix. The label titles
    ''' the help box and the text fills it. Adding a field means adding both constants.
    ''' </summary>
    Private Const c_mstrPromptLabel_Name As String = "Name"
    Private Const c_mstrPromptText_Name As String = "Name of the Deliverable element, as represented by its displayed text."

    Private Const c_mstrPromptLabel_Parent As String = "Parent"
    Private Const c_mstrPromptText_Parent As String = "Parent Deliverable element of this Deliverable element."

    ' Prompts for the 'Description' text box
    Private Const c_strPromptLabel_Description As String = "Description"
    ''' <summary>
    ''' Declared with the c_str prefix rather than c_mstr, so a search on the c_mstrPrompt prefix
    ''' does not find it.
    ''' </summary>
    Private Const c_strPromptText_Description As String = "A few sentences giving more detail about this Deliverable."

    ' Prompts for the 'Input/Output' check boxes
    Private Const c_mstrPromptLabel_DelInternal As String = "Source - Internal"
    Private Const c_mstrPromptText_DelInternal As String = "Select Internal if this Deliverable is produced and consumed within the company."

    Private Const c_mstrPromptLabel_DelExternal As String = "Source - External"
    Private Const c_mstrPromptText_DelExternal As String = "Select External if this Deliverable is produced or consumed outside the company."

    ''' <summary>
    ''' This label has no PromptText partner.
    ''' </summary>
    Private Const c_mstrPromptLabel_Help As String = "Help"

    ' Prompts for the 'Other activities' list box
    Private Const c_mstrPromptLabel_OtherActivities As String = "Available Activities"
    ''' <summary>
    ''' This help text promises SHIFT-Click and CTRL-Click selection. The list box's selection mode
    ''' has to allow several items for that to hold.
    ''' </summary>
    Private Const c_mstrPromptText_OtherActivities As String = "This lists the Activities on the same page as the Deliverable. You can use these as suppliers or customers to the Deliverable by selecting them and clicking the relevant arrow button. Use SHIFT-Click for multi-select or CTRL-Click to toggle."

    ' Prompts for the 'I/O Activities' list box
    Private Const c_mstrPromptLabel_Suppliers As String = "Suppliers"
    Private Const c_mstrPromptText_Suppliers As String = "Supplier Activities to the current Deliverable. You can Add or Remove Suppliers by using the arrow buttons."

    Private Const c_mstrPromptLabel_Customers As String = "Customers"
    Private Const c_mstrPromptText_Customers As String = "Customer Activities of the current Deliverable. You can Add or Remove Customers by using the arrow buttons."

    ' Prompts for the navigation options on the Navigation tab
    Private Const c_mstrPromptLabel_Normal As String = "Default Drill-Down Behaviour"
    Private Const c_mstrPromptLabel_Advanced As String = "Advanced Options"
    Private Const c_mstrPromptLabel_LinkToDocument As String = "Link to Document or Reusable Process"
    Private Const c_mstrPromptLabel_ExternalFile As String = "Drill Down to External File"

    ''' <summary>
    ''' The four Navigation prompts pair by suffix: Normal, Advanced, LinkToDocument and
    ''' ExternalFile. These match the optDDDefault, optDDAdvanced, optDDDocument and optDDExternal
    ''' radio buttons.
    ''' </summary>
    Private Const c_mstrPromptText_Normal As String = "This is the default behaviour when you double-click a deliverable shape. The shape drills down to a links page that can be used to place links to related documents."
    Private Const c_mstrPromptText_Advanced As String = "This option lets you specify the behaviour you'd like when the shape is double-clicked."
    Private Const c_mstrPromptText_LinkToDocument As String = "This option lets you specify a document to open, or allows you to link to a process map that may be the target of multiple Deliverables (a reusable process)."
    Private Const c_mstrPromptText_ExternalFile As String = "This option lets you drill down to a links page, as with the default behaviour, but lets you choose an external Visio file and links to that when this shape is double-clicked."

    Private Const c_mstrPromptLabel_HyperlinkAddress As String = "Address"
    Private Const c_mstrPromptLabel_HyperlinkSubAddress As String = "Sub-Address"
    ''' <summary>
    ''' The text refers to the '...' button. Renaming the browse buttons' caption would leave this
    ''' prompt describing a button the user cannot find.
    ''' </summary>
    Private Const c_mstrPromptText_HyperlinkAddress As String = "This is the current file that this shape is linked to. To change this file, click on the '...' button."
    Private Const c_mstrPromptText_HyperlinkSubAddress As String = "If the file you are linking to is a Visio file, this corresponds to a page within the file."

    Private Const c_mstrPromptLabel_ViewFormat As String = "View Format"
    Private Const c_mstrPromptText_ViewFormat As String = "View format of the Deliverable."

    ' Prompts for the ... which mostly all link to format
    Private Const c_mstrPromptLabel_Format As String = "Format"
    ''' <summary>
    ''' The single quotes sit inside a double-quoted VB string, so they need no escaping.
    ''' </summary>
    Private Const c_mstrPromptText_Format As String = "Format of the Deliverable. For example, 'printed document', 'e-mail'."

    ''' <summary>
    ''' These prompts pair with cmdAddress and cmdSubAddress. They have no PromptLabel constants of
    ''' their own.
    ''' </summary>
    Private Const c_strPromptText_BrowseAddress As String = "This button lets you select the file you wish to link to."
    Private Const c_strPromptText_BrowseSubAddress As String = "This button lets you select the page within the file you wish to link to."

    ' Prompts for the Properties tab
    Private Const c_mstrPromptLabel_Properties As String = "Properties Tab"
    Private Const c_mstrPromptText_Properties As String = "This is the information that your organisation wants to collect about its deliverables. Right-click to modify user properties."

    Private Const c_strPromptLabel_UseRelative As String = "Use Relative Path"
    ''' <summary>
    ''' This is shown for chkRelative. It describes a path kept relative to the map, so moving the
    ''' map without the linked file still breaks the link.
    ''' </summary>
    Private Const c_strPromptText_UseRelative As String = "A relative path describes the location of the linked file in relation to the current map. You can move the map and the linked file together (that is, move the entire path structure) without breaking the link."

    ' And one for this module.
    Private bChange_Parent As Boolean
    ''' <summary>
    ''' This and bChange_Parent start False, like every Boolean field.
    ''' </summary>
    Private bChange_Description As Boolean

    ' and one for the properties
    Private Const c_mstrDeliverableTypeCell As String = "DeliverableType"
    ''' <summary>
    ''' These are the two values named here for the DeliverableType cell. A comparison against them
    ''' is exact string equality, so the text must match what was stored, letter for letter.
    ''' </summary>
    Private Const c_mstrDeliverableTypeValueInput As String = "Input"
    Private Const c_mstrDeliverableTypeValueOutput As String = "Output"

    '============================================
    'Dirty Flags
    '============================================
    Private mblnLoadedGeneral As Boolean
    ''' <summary>
    ''' Together with mblnLoadedGeneral, there is one flag per tab: General, Connection Points,
    ''' Navigation and Properties. Each starts False until code in this class sets it.
    ''' </summary>
    Private mblnLoadedConXPoints As Boolean
    Private mblnLoadedNavigation As Boolean
    Private mblnLoadedProperties As Boolean

    ' Collection of InfoTrakProperty that have been deleted from the list but not saved 
    Private colDeletedProperties As Collection

    ' Collection of property objects for this diagram element
    Private colProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

    ' Help context ID
    Private Const c_mlngHelpContextID As Short = 1

    ' Connection point pictureboxes
    Private mImgConx As Collection

    ' coordinates of selected connection point on diagram
    Private mlngUsedConnectionPointsTop As Integer
    ''' <summary>
    ''' These hold positions on the diagram. The matching set below holds positions on the
    ''' connection-point picture, so the two sets are separate and must not be mixed.
    ''' </summary>
    Private mlngUsedConnectionPointsRight As Integer
    Private mlngUsedConnectionPointsBottom As Integer
    Private mlngUsedConnectionPointsLeft As Integer

    ' coordinates of selected connection point on connection points
    Private mlngConnectionPointsTop As Integer
    ''' <summary>
    ''' These are the picture-side counterparts of the mlngUsedConnectionPoints fields above.
    ''' </summary>
    Private mlngConnectionPointsRight As Integer
    Private mlngConnectionPointsBottom As Integer
    Private mlngConnectionPointsLeft As Integer

    Private mblnInitialising As Boolean
    ' Set by the first Activated event, which initialises the form once.
    Private IsActivated As Boolean

    ''' <summary>
    ''' The edges of the deliverable rectangle. Width and Height are not computed from the edges:
    ''' 200 - 74 = 126 and 137 - 32 = 105. Moving an edge means updating the matching size constant
    ''' by hand, or the two will disagree.
    ''' </summary>
    Private Const c_lngDelTop As Integer = 32
    Private Const c_lngDelLeft As Integer = 74
    Private Const c_lngDelRight As Integer = 200
    Private Const c_lngDelBottom As Integer = 137
    ''' <summary>
    ''' Must equal c_lngDelRight - c_lngDelLeft.
    ''' </summary>
    Private Const c_lngDelWidth As Integer = 126
    ''' <summary>
    ''' Must equal c_lngDelBottom - c_lngDelTop.
    ''' </summary>
    Private Const c_lngDelHeight As Integer = 105

    ' Collections to hold the top, left, right, bottom of each connection point

End Class
