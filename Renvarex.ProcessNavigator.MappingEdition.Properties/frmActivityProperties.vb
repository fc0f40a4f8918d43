Partial Friend Class frmActivityProperties
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' This field is Public, not Private like the designer's components field, so code outside the
    ''' form can reach the tooltip directly.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip

#Region "Constants"
    ''' <summary>
    ''' Matches the class name exactly; keep the two in step if the class is renamed.
    ''' </summary>
    Private Const c_mstrModuleName As String = "frmActivityProperties"
    Private Const c_strPromptLabel_Default As String = ""
    Private Const c_strPromptText_Default As String = ""
    ''' <summary>
    ''' Prompts come in pairs, a label constant and a text constant that share a suffix (Name,
    ''' Description, Level and so on), so a new prompt normally needs both.
    ''' </summary>
    Private Const c_strPromptLabel_Name As String = "Name"
    ''' <summary>
    ''' Multi-line prompts are joined with + and no separator. The space at the end of one piece, or
    ''' at the start of the next, is the only gap between those words, so keep it when rewording.
    ''' </summary>
    Private Const c_strPromptText_Name As String = "A short, descriptive name which is unique throughout the map. Activities are things you do, so " + _
                                                   "are generally well described using verbs."
    Private Const c_strPromptLabel_Description As String = "Description"
    Private Const c_strPromptText_Description As String = "A few sentences giving more detail about this Activity."
    Private Const c_strPromptLabel_Available As String = "Available Deliverables"
    Private Const c_strPromptText_Available As String = "This lists the Deliverables on the same page as the Activity. You can use these as inputs or " + _
                                                         "outputs to the Activity by selecting them and clicking the relevant arrow button. Use SHIFT-Click " + _
                                                         "for multi-select or CTRL-Click to toggle."
    Private Const c_strPromptLabel_Inputs As String = "Inputs"
    Private Const c_strPromptText_Inputs As String = "Input Deliverables to the current Activity. You can add or remove Inputs by using the arrow buttons."
    Private Const c_strPromptLabel_Outputs As String = "Outputs"
    Private Const c_strPromptText_Outputs As String = "Output Deliverables of the current Activity. You can add or remove Outputs by using the arrow buttons."
    Private Const c_strPromptLabel_Help As String = "Help"
    Private Const c_strPromptText_Help As String = "Click here for context sensitive help."
    Private Const c_strPromptLabel_Level As String = "Level"
    Private Const c_strPromptText_Level As String = "Level in the Activity hierarchy."
    Private Const c_strPromptLabel_ID As String = "ID"
    Private Const c_strPromptText_ID As String = "Unique user specified ID."
    Private Const c_strPromptLabel_DrillDown As String = "Drill-Down Behaviour"
    ''' <summary>
    ''' The text quotes the option captions 'To Node' and 'Hyperlink' in single quotes, so if those
    ''' captions are renamed on the form, reword this text to match.
    ''' </summary>
    Private Const c_strPromptText_DrillDown As String = "This lets you choose what will happen when this shape is double-clicked. Choose 'To Node' to drill down " + _
                                                        "to a more detailed process map, or 'Hyperlink' to drill down to a document or Web page."
    Private Const c_strPromptLabel_ConxPointsTab As String = "Connection Points Tab"
    Private Const c_strPromptText_ConxPointsTab As String = "This tab allows you to set the number of connection points on each side of the selected shape. " + _
                                                            "Each connection point allows you to connect an additional deliverable to the shape."

    Private Const c_strPromptLabel_Properties As String = "Properties Tab"
    Private Const c_strPromptText_Properties As String = "This is the information that your organisation wants to collect about its activities and decisions. " + _
                                                         "Right-click to modify user properties."
    ''' <summary>
    ''' The next four pairs cover the drill-down choices: default, advanced, link to a document or
    ''' reusable process, and external file. Both the default text and the external-file text
    ''' describe drilling down to a node, and they differ only in where the node lives.
    ''' </summary>
    Private Const c_strPromptLabel_Normal As String = "Default Drill-Down Behaviour"
    Private Const c_strPromptText_Normal As String = "This is the default behaviour when you double-click an activity or decision shape. The shape drills down " + _
                                                     "to a node that can contain more detailed processes."
    Private Const c_strPromptLabel_Advanced As String = "Advanced Options"
    Private Const c_strPromptText_Advanced As String = "This option lets you specify the behaviour you'd like when the shape is double-clicked."
    Private Const c_strPromptLabel_LinkToDocument As String = "Link to Document or Reusable Process"
    Private Const c_strPromptText_LinkToDocument As String = "This option lets you specify a document to open, or allows you to link to a process map that may be " + _
                                                             "the target of multiple Activities (a reusable process). When navigating to a reusable process, " + _
                                                             "Deliverable processing is disabled."
    Private Const c_strPromptLabel_ExternalFile As String = "Drill Down to External File"
    Private Const c_strPromptText_ExternalFile As String = "This option lets you drill down to a node, as with the default behaviour, but lets you choose an external" + _
                                                           " Visio file and links to that when this shape is double-clicked."
    Private Const c_strPromptLabel_HyperlinkAddress As String = "Address"
    ''' <summary>
    ''' This text points the user to the '...' button, which has its own prompt text in
    ''' c_strPromptText_BrowseAddress below. Keep the two in step if the button caption changes.
    ''' </summary>
    Private Const c_strPromptText_HyperlinkAddress As String = "This is the current file that this shape is linked to. To change this file, click on the '...' button."
    Private Const c_strPromptLabel_HyperlinkSubAddress As String = "Sub-Address"
    Private Const c_strPromptText_HyperlinkSubAddress As String = "If the file you are linking to is a Visio file, this corresponds to a page within the file."
    ''' <summary>
    ''' The four IDEF0 prompts give each role its own edge: inputs left, controls top, mechanisms
    ''' bottom, outputs right. Reword them together so that no edge is named twice.
    ''' </summary>
    Private Const c_strPromptLabel_IDEFInputs As String = "IDEF0 Inputs"
    Private Const c_strPromptText_IDEFInputs As String = "Inputs are those inputs that are not classified as Controls or Mechanisms. Inputs are connected to the " + _
                                                         "left edge of an Activity."
    Private Const c_strPromptLabel_IDEFControls As String = "IDEF0 Controls"
    Private Const c_strPromptText_IDEFControls As String = "A Control is an input that is a constraint on the Activity. Controls are connected to the top edge of an " + _
                                                           "Activity."
    Private Const c_strPromptLabel_IDEFMechanisms As String = "IDEF0 Mechanisms"
    Private Const c_strPromptText_IDEFMechanisms As String = "A Mechanism is a resource required by an Activity. Mechanisms are connected to the bottom edge of an " + _
                                                             "Activity."
    Private Const c_strPromptLabel_IDEFOutputs As String = "IDEF0 Outputs"
    Private Const c_strPromptText_IDEFOutputs As String = "Outputs are connected to the right edge of an Activity."

    ''' <summary>
    ''' These two browse-button texts have no matching c_strPromptLabel constant, unlike the label
    ''' and text pairs above.
    ''' </summary>
    Private Const c_strPromptText_BrowseAddress As String = "This button lets you select the file you wish to link to."
    Private Const c_strPromptText_BrowseSubAddress As String = "This button lets you select the page within the file you wish to link to."
    Private Const c_strPromptLabel_UseRelative As String = "Use Relative Path"
    Private Const c_strPromptText_UseRelative As String = "A relative path describes the location of the linked file in relation to the current map. You can move" + _
                                                          " the map and the linked file together (that is, move the entire path structure) without breaking" + _
                                                          " the link."

    ''' <summary>
    ''' The wording follows c_strPromptText_Properties, but it speaks of nodes instead of activities
    ''' and decisions. Both tell the user to right-click to change user properties.
    ''' </summary>
    Private Const c_strPromptLabel_NodeProperties As String = "Node Properties Tab"
    Private Const c_strPromptText_NodeProperties As String = "This is the information that your organisation wants to collect about its nodes. " + _
                                                             "Right-click to modify user properties."

#End Region

#Region "Memory Variables"
    ''' <summary>
    ''' Bounds of the activity rectangle: left 49 to right 224, top 21 to bottom 147.
    ''' </summary>
    Private Const c_lngActTop As Integer = 21
    Private Const c_lngActLeft As Integer = 49
    Private Const c_lngActRight As Integer = 224
    Private Const c_lngActBottom As Integer = 147
    ''' <summary>
    ''' Width and height are stored, not derived: 224 - 49 = 175 and 147 - 21 = 126. If a bound
    ''' changes, change the matching size with it.
    ''' </summary>
    Private Const c_lngActWidth As Integer = 175
    Private Const c_lngActHeight As Integer = 126

    Private msngRightMouseX As Single
    Private msngRightMouseY As Single
    ''' <summary>
    ''' There is one change flag for each of the Name, Description, Level and ID fields, which all
    ''' have prompt pairs above. As Boolean fields they start as False.
    ''' </summary>
    Private bChange_Name As Boolean
    Private bChange_Description As Boolean
    Private bChange_Level As Boolean
    Private bChange_ID As Boolean
    Private mblnIsDecision As Boolean
    Private bMouseOver As Boolean
    ''' <summary>
    ''' Each of these load flags carries the name of a tab or a group of properties: connection
    ''' points, navigation, properties, node properties and role clarity. Each starts as False.
    ''' </summary>
    Private mblnLoadedConxPoints As Boolean
    Private mblnLoadedNavigation As Boolean
    Private mblnLoadedProperties As Boolean
    Private mblnLoadedNodeProperties As Boolean
    ''' <summary>
    ''' This name reads Load rather than Loaded, unlike the flags above it, so search for it by this
    ''' exact spelling.
    ''' </summary>
    Private mblnLoadRoleClarityProperties As Boolean
    Private cntGUIDS As Integer

    ''' <summary>
    ''' These are the placeholder tokens in c_mstrIDEFManyInputsWarning, and each token appears
    ''' exactly once in that text. Renaming a token means editing the message as well.
    ''' </summary>
    Private Const c_mstrDELSearchString As String = "%DEL"
    Private Const c_mstrCOLSearchString As String = "%COL"
    ''' <summary>
    ''' As above, the pieces are joined with no separator, so the leading space on each continued
    ''' piece keeps the words apart. The message states the IDEF0 rule that a deliverable may be
    ''' only one of Input, Control or Mechanism.
    ''' </summary>
    Private Const c_mstrIDEFManyInputsWarning As String = "Deliverables cannot be added as more than one type of input. Inputs, Controls, and Mechanisms are" + _
                                                        " all types of inputs. The Deliverable %DEL is already a member of the %COL collection. Click on the" + _
                                                        " Help button for more information on IDEF0 requirements."

    ''' <summary>
    ''' These are per-side counts of connection points already in use, in the order top, right,
    ''' bottom, left. The group below keeps the same side order.
    ''' </summary>
    Private mlngUsedConnectionPointsTop As Integer
    Private mlngUsedConnectionPointsRight As Integer
    Private mlngUsedConnectionPointsBottom As Integer
    Private mlngUsedConnectionPointsLeft As Integer

    ''' <summary>
    ''' These are per-side connection point counts, separate from the in-use counts above, and they
    ''' follow the same top, right, bottom, left order.
    ''' </summary>
    Private mlngConnectionPointsTop As Integer
    Private mlngConnectionPointsRight As Integer
    Private mlngConnectionPointsBottom As Integer
    Private mlngConnectionPointsLeft As Integer

    ''' <summary>
    ''' Neither Collection is created with New here, so each is Nothing until it is assigned. Each
    ''' properties object has a Collection of deleted properties declared next to it: one pair for
    ''' the activity and one for the node.
    ''' </summary>
    Private mcolDeletedProperties As Collection

    Private mcolProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties
    Private mcolNodeDeletedProperties As Collection
    Private mcolNodeProperties As Renvarex.ProcessNavigator.Common.ProcessObjects.Properties

    Private mencRightSideInputs As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia

    Private mblnIDEF0Checked As Boolean
    Private intPreviousTab As Integer

    Private mblnIDEFVisible As Boolean
    Private mblnRACIVisible As Boolean

    ''' <summary>
    ''' This is a Visual Basic Collection, which is one-based, so its first item is read with index
    ''' 1 and not 0. Like the other Collection fields, it is Nothing until assigned.
    ''' </summary>
    Private mImgConx As Collection
    Private mblnInitialising As Boolean
    ' Set by the first Activated event, which initialises the form once.
    Private mblnIsActivated As Boolean

#End Region

End Class
