' Shows a dialog when a process element is dropped, tailored to that element's type. The
' constructor picks the title, picture, description text, help page and control layout from the
' type. The caller then assigns the element through Element before the form is activated. On first
' activation the form copies the element's name into the text box. OK can save a per-type "don't
' show" setting in the current user's registry, writes an edited name back to the element unless
' it is a Connector, and closes the form.
Option Compare Text
Imports Microsoft.Office
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Friend Class frmDrop


    ''' <summary>
    ''' Set by any TextChanged on txtName, including the one raised when the Activated handler loads
    ''' the element's name, so a name differing from the box's initial text counts as changed even
    ''' if the user never types.
    ''' </summary>
    Private bChange_Name As Boolean



    ''' <summary>
    ''' Late-bound element whose Name property is read on activation and written on OK; it is
    ''' assigned only through the Element property and must be set before activation for any type
    ''' other than Connector.
    ''' </summary>
    Private mobjElement As Object

    ''' <summary>
    ''' Fixed at construction; it selects the registry value name on OK and decides whether the name
    ''' field is used at all.
    ''' </summary>
    Private mlngElementType As ProcessNavigatorConstants.StencilMaster
    Private Const c_mstrModuleName As String = "frmDrop"
    ''' <summary>
    ''' Chosen per type in the constructor and passed to OpenWebPage by the Help button; an unlisted
    ''' type leaves it at the enum's default value.
    ''' </summary>
    Private mlngHelpContextID As ProcessNavigatorConstants.enumWebPage
    ''' <summary>
    ''' Builds all type-specific content up front. For example, etInternalDeliverable gives the
    ''' title "New Internal Deliverable", fills the help sentence with "Deliverables" and
    ''' "Deliverable", and selects trDeliverableHelp. A type not listed leaves the title as "New "
    ''' and the description as Nothing, and falls to the Case Else layout.
    ''' </summary>
    Public Sub New(ByVal lngElementType As ProcessNavigatorConstants.StencilMaster)
        InitializeComponent()
        Dim strDescription As String = Nothing

        Dim strElementType As String = Nothing
        mlngElementType = lngElementType
        picElement.Image = GetBitmapFromElementType(lngElementType)
        Dim strText As String = "New "
        Select Case lngElementType
            Case ProcessNavigatorConstants.StencilMaster.etActivity
                strText = strText & "Activity"
                ' The shared template has two placeholders, filled in two Replace passes: first
                ' the plural, then the singular.
                strElementType = Replace("You can learn more about %PLURALELEMENTS by clicking the Help button below." & vbNewLine & vbNewLine & "You can conveniently add the name of the %SINGLEELEMENT by typing it in the Name field below.", "%PLURALELEMENTS", "Activities")
                strElementType = Replace(strElementType, "%SINGLEELEMENT", "Activity")
                strDescription = "Activities are things you do. They use and produce Deliverables." & vbNewLine & vbNewLine & strElementType
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trActivityHelp
            Case ProcessNavigatorConstants.StencilMaster.etDecision
                strText = strText & "Decision"
                strElementType = Replace("You can learn more about %PLURALELEMENTS by clicking the Help button below." & vbNewLine & vbNewLine & "You can conveniently add the name of the %SINGLEELEMENT by typing it in the Name field below.", "%PLURALELEMENTS", "Decisions")
                strElementType = Replace(strElementType, "%SINGLEELEMENT", "Decision")
                strDescription = "Decisions are things you do. Decisions are special types of Activity where only one of the outputs is produced." & vbNewLine & vbNewLine & strElementType
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trDecisionHelp
            Case ProcessNavigatorConstants.StencilMaster.etInternalDeliverable
                strText = strText & "Internal Deliverable"
                strElementType = Replace("You can learn more about %PLURALELEMENTS by clicking the Help button below." & vbNewLine & vbNewLine & "You can conveniently add the name of the %SINGLEELEMENT by typing it in the Name field below.", "%PLURALELEMENTS", "Deliverables")
                strElementType = Replace(strElementType, "%SINGLEELEMENT", "Deliverable")
                strDescription = "Deliverables are things you produce or use. Internal Deliverables are produced or consumed within the company." & vbNewLine & vbNewLine & strElementType
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trDeliverableHelp
            Case ProcessNavigatorConstants.StencilMaster.etExternalDeliverable
                strText = strText & "External Deliverable"
                strElementType = Replace("You can learn more about %PLURALELEMENTS by clicking the Help button below." & vbNewLine & vbNewLine & "You can conveniently add the name of the %SINGLEELEMENT by typing it in the Name field below.", "%PLURALELEMENTS", "Deliverables")
                strElementType = Replace(strElementType, "%SINGLEELEMENT", "Deliverable")
                strDescription = "Deliverables are things you produce or use. External Deliverables are produced or consumed outside of the company." & vbNewLine & vbNewLine & strElementType
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trDeliverableHelp
            Case ProcessNavigatorConstants.StencilMaster.etConnector
                strText = strText & "Connector"
                ' The Connector text skips the template because a Connector has no name field to
                ' mention.
                strDescription = "A Connector is used to show a flow from one shape to another. You can connect two shapes by connecting either end of the connector to a connection point on a shape." & vbNewLine & vbNewLine & "You can learn more about Connectors by clicking the Help button below."
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trConnectorHelp
            Case ProcessNavigatorConstants.StencilMaster.etNode
                strText = strText & "Node"
                strElementType = Replace("You can learn more about %PLURALELEMENTS by clicking the Help button below." & vbNewLine & vbNewLine & "You can conveniently add the name of the %SINGLEELEMENT by typing it in the Name field below.", "%PLURALELEMENTS", "Nodes")
                strElementType = Replace(strElementType, "%SINGLEELEMENT", "Node")
                strDescription = "Nodes are logically equivalent to Activities. They are used as containers for expanded views of their associated Activities." & vbNewLine & vbNewLine & strElementType
                mlngHelpContextID = ProcessNavigatorConstants.enumWebPage.trNodeHelp
        End Select
        Me.Text = strText
        lblDescription.Text = strDescription
        ' Three layouts: Activity's description box is 11 pixels shorter than the default, so its
        ' name row and buttons sit 14 pixels higher; Connector hides the name row and moves the
        ' buttons to 262.
        Select Case lngElementType
            Case ProcessNavigatorConstants.StencilMaster.etActivity
                Me.Height = 373
                lblDescription.Height = 85
                lblName.Top = 272
                txtName.Top = 272
                cmdOK.Top = 304
                cmdHelp.Top = 304
                chkDontShow.Top = 304
            Case ProcessNavigatorConstants.StencilMaster.etConnector
                Me.Height = 331
                txtName.Visible = False
                lblName.Visible = False
                cmdOK.Top = 262
                cmdHelp.Top = 262
                chkDontShow.Top = 262
            Case Else
                Me.Height = 386
                lblDescription.Height = 96
                lblName.Top = 286
                txtName.Top = 286
                cmdOK.Top = 318
                cmdHelp.Top = 318
                chkDontShow.Top = 318
        End Select


    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(mlngHelpContextID, True)

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim strValue As String = Nothing

        ' When checked, stores False under a value named after the element type, such as "Show on
        ' Node", in the Mapping Edition key under HKEY_CURRENT_USER. An unlisted type leaves
        ' strValue as Nothing.
        If chkDontShow.CheckState = System.Windows.Forms.CheckState.Checked Then
            Select Case mlngElementType
                Case ProcessNavigatorConstants.StencilMaster.etActivity
                    strValue = "Show on Activity"
                Case ProcessNavigatorConstants.StencilMaster.etDecision
                    strValue = "Show on Decision"
                Case ProcessNavigatorConstants.StencilMaster.etInternalDeliverable
                    strValue = "Show on IntDeliverable"
                Case ProcessNavigatorConstants.StencilMaster.etExternalDeliverable
                    strValue = "Show on ExtDeliverable"
                Case ProcessNavigatorConstants.StencilMaster.etConnector
                    strValue = "Show on Connector"
                Case ProcessNavigatorConstants.StencilMaster.etNode
                    strValue = "Show on Node"
            End Select
            RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Mapping Edition", strValue, False)
        End If


        ' Connectors have no visible name field, so their name is never written back; for other
        ' types the name is written only when the text box raised TextChanged.
        If Not (mlngElementType = ProcessNavigatorConstants.StencilMaster.etConnector) Then
            If bChange_Name Then
                mobjElement.Name = txtName.Text
            End If
        End If
        Me.Close()
    End Sub

    Private Sub frmDrop_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' A Static local keeps its value for the life of this form instance. The name is therefore
        ' loaded only on the first activation, and switching back to the form later does not
        ' overwrite what the user typed.
        Static bDone As Boolean
        If Not bDone Then
            If Not (mlngElementType = ProcessNavigatorConstants.StencilMaster.etConnector) Then
                ' Assigning Text here raises txtName_TextChanged when the value differs, which
                ' sets bChange_Name before the user acts.
                txtName.Text = mobjElement.Name
                SelectText(txtName)
            End If
            bDone = True
        End If
    End Sub

    Private Sub txtName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged
        bChange_Name = True
    End Sub
    ''' <summary>
    ''' Write-only, so the form cannot hand the element back; callers keep their own reference.
    ''' </summary>
    Public WriteOnly Property Element() As Object
        Set(ByVal Value As Object)
            mobjElement = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new ResourceManager over App.ResourceBaseName in the executing assembly on every
    ''' call. It looks up a fixed resource key per element type, and the Object returned by
    ''' GetObject is converted to Bitmap on assignment.
    ''' </summary>
    Public Function GetBitmapFromElementType(ByVal intElementType As ProcessNavigatorConstants.StencilMaster) As System.Drawing.Bitmap
        Dim bmpReturn As System.Drawing.Bitmap = Nothing
        Dim temp_ResourceManager As New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)
        Select Case intElementType
            Case ProcessNavigatorConstants.StencilMaster.etActivity
                bmpReturn = temp_ResourceManager.GetObject("DropImageActivity")
            Case ProcessNavigatorConstants.StencilMaster.etConnector
                bmpReturn = temp_ResourceManager.GetObject("DropImageConnector")
            Case ProcessNavigatorConstants.StencilMaster.etDecision
                bmpReturn = temp_ResourceManager.GetObject("DropImageDecision")
            Case ProcessNavigatorConstants.StencilMaster.etExternalDeliverable
                bmpReturn = temp_ResourceManager.GetObject("DropImageExternalDeliverable")
            Case ProcessNavigatorConstants.StencilMaster.etInternalDeliverable
                bmpReturn = temp_ResourceManager.GetObject("DropImageInternalDeliverable")
            Case ProcessNavigatorConstants.StencilMaster.etNode
                bmpReturn = temp_ResourceManager.GetObject("DropImageNode")
            ' An unlisted type returns Nothing, the same result the final Return gives, so the
            ' picture box is left without an image.
            Case Else
                Return bmpReturn
        End Select

        Return bmpReturn
    End Function

    Private Sub cmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperties.Click

    End Sub
End Class
