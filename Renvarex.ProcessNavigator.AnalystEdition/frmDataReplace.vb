' Presents a find-and-replace dialog in which the user ticks properties, grouped under Activity,
' Deliverable and Node, in a checkbox tree and enters search and replacement text. Ticking a node
' cascades down to its descendants and then up to its ancestors, guarded by a reentrancy flag. OK
' validates the choices and hides the form with DialogResult.OK. The caller then reads the
' selected property names and the find, replace, match-case and force-create settings through the
' public functions and properties.
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Public Class frmDataReplace

    ''' <summary>
    ''' Builds a single "All Properties" root with one group node per non-empty descriptor
    ''' collection, so a group whose collection is empty never appears in the tree.
    ''' </summary>
    Public Sub New(ByVal encActivityPropertyDescriptors As Common.Helper.Encyclopaedia, ByVal encDeliverablePropertyDescriptors As Common.Helper.Encyclopaedia, ByVal encNodePropertyDescriptors As Common.Helper.Encyclopaedia)

        Dim objTreeNodeParent As TreeNode

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        gEventProgress = gEventProgress

        With tvwProperties

            .Nodes.Clear()
            ' The selection lookups always start from Nodes(0), so this root must stay the first
            ' and only top-level node.
            objTreeNodeParent = .Nodes.Add("All Properties")

            With objTreeNodeParent
                If encActivityPropertyDescriptors.Count > 0 Then
                    AddChildNodes(.Nodes.Add("Activity"), encActivityPropertyDescriptors)
                End If

                If encDeliverablePropertyDescriptors.Count > 0 Then
                    AddChildNodes(.Nodes.Add("Deliverable"), encDeliverablePropertyDescriptors)
                End If

                If encNodePropertyDescriptors.Count > 0 Then
                    AddChildNodes(.Nodes.Add("Node"), encNodePropertyDescriptors)
                End If
            End With

        End With

    End Sub

#Region "   Control Events"

    ''' <summary>
    ''' Each Checked assignment made by the cascade raises AfterCheck again; the static flag makes
    ''' those nested events return at once, so only the user's original click drives the cascade.
    ''' </summary>
    Private Sub tvwProperties_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwProperties.AfterCheck
        Static blnRecursing As Boolean
        Dim objTreeNode As TreeNode = e.Node
        Dim blnInvestigateAndChangeParentTreeNodeCheckState As Boolean = objTreeNode.Checked

        'Error protection: the code in this event can generate a StackOverflow exception
        'or enter a recursive loop if it is not guarded; a reentrancy flag is the solution

        If Not blnRecursing Then

            'Set a reentrancy flag
            blnRecursing = True

            ' Children are set first so that, when the parent walk counts unchecked children, the
            ' clicked node's own subtree already matches its new state.
            ChangeChildTreeNodeCheckState(objTreeNode)
            InvestigateAndChangeParentTreeNodeCheckState(objTreeNode)

            'Clear the reentrancy flag
            blnRecursing = False

        End If

    End Sub

    ''' <summary>
    ''' Walks up from the node to the root. Unchecking clears every ancestor. Checking sets an
    ''' ancestor only when all of its direct children are checked.
    ''' </summary>
    Private Sub InvestigateAndChangeParentTreeNodeCheckState(ByVal objTreeNode As TreeNode)
        Dim isChecked As Boolean = objTreeNode.Checked
        ' This flag is not reset between levels, so once an unchecked child is found, no higher
        ' ancestor is checked either.
        Dim needGrandParentChecked As Boolean

        Do While (objTreeNode IsNot Nothing)
            objTreeNode = objTreeNode.Parent()
            If objTreeNode IsNot Nothing Then
                If isChecked Then
                    Dim ncIndex As Integer = 0
                    ' Example: with Activity holding three properties and two already ticked,
                    ' ticking the third finds no unchecked child, so Activity becomes checked and
                    ' the climb continues to the root.
                    Do Until needGrandParentChecked OrElse ncIndex > objTreeNode.GetNodeCount(False) - 1
                        Dim ncSub As TreeNode = objTreeNode.Nodes(ncIndex)
                        If ncSub IsNot Nothing Then
                            If Not ncSub.Checked Then
                                needGrandParentChecked = True
                            End If
                        End If
                        ncIndex += 1
                    Loop

                    If Not needGrandParentChecked Then
                        objTreeNode.Checked = isChecked
                    End If
                Else
                    objTreeNode.Checked = isChecked
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Recursive depth-first copy of the node's state to every descendant.
    ''' </summary>
    Private Sub ChangeChildTreeNodeCheckState(ByVal objTreeNode As TreeNode)
        For Each objTreeNodeChild As TreeNode In objTreeNode.Nodes

            objTreeNodeChild.Checked = objTreeNode.Checked
            ChangeChildTreeNodeCheckState(objTreeNodeChild)

        Next
    End Sub

    Private Sub AddChildNodes(ByVal objTreeViewParent As System.Windows.Forms.TreeNode, ByVal encPropertyDescriptors As Common.Helper.Encyclopaedia)
        Dim objTreeNodeChild As TreeNode

        For Each objPropertyDescriptor As PropertyDescriptor In encPropertyDescriptors
            'Record the property name in the node tag
            objTreeNodeChild = objTreeViewParent.Nodes.Add(objPropertyDescriptor.ToString)
            ' The Tag holds the descriptor's Name, which the selection lookups return. The visible
            ' text comes from ToString and may differ from it.
            objTreeNodeChild.Tag = objPropertyDescriptor.Name
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim blnForceExit As Boolean

        ' At least one property must be ticked in some group. Otherwise the dialog stays open
        ' after the message.
        If GetSelectedActivityProperties.Count = 0 AndAlso GetSelectedDeliverableProperties.Count = 0 AndAlso GetSelectedNodeProperties.Count = 0 Then
            MsgBox("One or more properties to replace must be selected.", MsgBoxStyle.Exclamation, Text)
            blnForceExit = True
        End If

        If (blnForceExit = False) Then
            'Show the user warning message, and request permission to continue, if the user has not specified a value to search for:
            If SearchFor = String.Empty Then
                ' An empty search string is allowed only after confirmation, because it means
                ' every selected property is replaced whatever its value; answering No keeps the
                ' dialog open.
                If MsgBox("If you do not specify something to search for, the selected properties will be replaced regardless of their current value." & System.Environment.NewLine & System.Environment.NewLine & "Do you wish to continue?", CType(CType(MsgBoxStyle.Critical + MsgBoxStyle.YesNo, MsgBoxStyle) + MsgBoxStyle.Question, MsgBoxStyle), Text) = MsgBoxResult.No Then
                    blnForceExit = True
                End If
            End If
        End If

        If Not blnForceExit Then
            ' Hide leaves the form undisposed, so the caller can still read the selections and
            ' settings after the dialog returns.
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub

    Public Function GetSelectedActivityProperties() As Common.Helper.Encyclopaedia
        Return GetPropertiesByTreeViewNodeText("Activity")
    End Function

    Public Function GetSelectedDeliverableProperties() As Common.Helper.Encyclopaedia
        Return GetPropertiesByTreeViewNodeText("Deliverable")
    End Function

    Public Function GetSelectedNodeProperties() As Common.Helper.Encyclopaedia
        Return GetPropertiesByTreeViewNodeText("Node")
    End Function

    ''' <summary>
    ''' Finds the first direct child of the root whose text equals the group name and collects the
    ''' Tags of its checked children. If the group was never added, an empty collection is returned.
    ''' </summary>
    Private Function GetPropertiesByTreeViewNodeText(ByVal strTreeViewNodeText As String) As Common.Helper.Encyclopaedia
        Dim encResults As New Common.Helper.Encyclopaedia
        Dim objTreeViewParent As TreeNode = tvwProperties.Nodes(0)
        Dim blnNodeTextMatch As Boolean
        Dim intNodeIndex As Integer
        Dim objTreeNodeSearch As TreeNode = Nothing

        With objTreeViewParent
            'Locate the nested node
            Do Until blnNodeTextMatch Or intNodeIndex > .GetNodeCount(False) - 1
                objTreeNodeSearch = .Nodes(intNodeIndex)
                'Find the treenode with this text
                If objTreeNodeSearch.Text = strTreeViewNodeText Then blnNodeTextMatch = True Else intNodeIndex += 1
            Loop

            ' Only the group's direct children are examined, which are the property leaves added
            ' by AddChildNodes.
            If blnNodeTextMatch Then
                'Step through the treenode children
                For Each objTreeNodeChild As TreeNode In objTreeNodeSearch.Nodes
                    If objTreeNodeChild.Checked Then
                        Dim strTreeNodeTag As String = CStr(objTreeNodeChild.Tag)

                        ' The Contains check means each property name is added once, with the name
                        ' used as both key and value.
                        If Not encResults.Contains(strTreeNodeTag) Then encResults.Add(strTreeNodeTag, strTreeNodeTag)
                    End If
                Next
            End If
        End With

        Return encResults
    End Function

    Public ReadOnly Property MatchCase() As Boolean
        Get
            ' An Indeterminate checkbox counts as not checked here, as it does for ForceCreate.
            Return chkMatchCase.CheckState = CheckState.Checked
        End Get
    End Property

    Public ReadOnly Property ForceCreate() As Boolean
        Get
            Return chkForceCreate.CheckState = CheckState.Checked
        End Get
    End Property

    Public ReadOnly Property ReplaceWith() As String
        Get
            Return txtReplace.Text
        End Get
    End Property

    Public ReadOnly Property SearchFor() As String
        Get
            Return txtFind.Text
        End Get
    End Property
#End Region

#Region "   Standardised Control Events"

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try
            'Display the appropriate WWW Page as requested:
            ProcessNavigatorSupport.OpenWebPage(enumWebPage.trDataReplaceHelp, True)
        Catch excError As Exception
            ' Any failure to open the help page is reported through the shared progress object
            ' rather than propagated to the caller.
            gEventProgress.RaiseUnanticipatedException("An error occurred when trying to open the Help file.", excError)
        End Try

    End Sub
#End Region

End Class
