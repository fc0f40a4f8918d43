' Lets the user choose a target Visio XML drawing and a start deliverable, then generates an
' end-to-end process diagram through the shared E2EGenerator instance. The last-used target path
' is kept under the current user's registry key; it seeds the file box on load and whenever Browse
' is used with an empty box. Start deliverables are loaded only after the identify button is
' clicked. Choosing a start hands it to the generator, whose end points fill the checked list. OK
' then passes the file name to the generator and runs generation.
Imports Renvarex.ProcessNavigator.Common.ProcessObjects
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class frmE2EGeneratorWizard
    ''' <summary>
    ''' Single generator kept for the form's lifetime, so the start deliverable set on selection
    ''' change is still in place when OK runs generation.
    ''' </summary>
    Private mobjE2ERoutesFinder As New E2EGenerator
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PopulateControls()
    End Sub

    Private Sub PopulateStartDeliverables()
        ' Copies the map's source deliverables into an ArrayList so the combo can bind to them.
        Dim listArray As New ArrayList()
        For Each de As Deliverable In gProcessObjects.Maps.E2ESourceDeliverables
            listArray.Add(de)
        Next

        ' Set the ListBox data source to the ArrayList   
        comboStart.DataSource = listArray
        ' Setting DataSource first and then DisplayMember makes each item show its
        ' DisplayInListBox text.
        comboStart.DisplayMember = "DisplayInListBox"
    End Sub


    ''' <summary>
    ''' Populates controls in this form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateControls()
        'set file name to initial target file
        txtFileName.Text = VisioSupport.EnsureVisioVersionSpecifcFileExtension(CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last End-to-End Process Diagram Path", ""), String))
    End Sub

#Region " File and Cancel Buttons "


    ''' <summary>
    ''' Handles click event on Browse button
    ''' </summary>
    ''' <param name="sender">Sender of the event</param>
    ''' <param name="e">Arguments raised by the event</param>
    ''' <remarks></remarks>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim filename As String = ""
        Try
            ' A path the user already typed or picked takes precedence over the registry value as
            ' the dialog's starting file.
            If txtFileName.Text <> "" Then
                filename = txtFileName.Text
            Else
                filename = VisioSupport.EnsureVisioVersionSpecifcFileExtension(CType(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last End-to-End Process Diagram Path", ""), String))
            End If
            txtFileName.Text = frmMain.DefInstance.GetFile("Select Visio Xml Drawing", ProcessNavigatorConstants.trFileType.intVisioVDXFiles, 0, ProcessNavigatorConstants.trdlgType.intOpen, filename)
            ' Only a non-empty result is saved back, so the remembered path survives an empty
            ' selection.
            If txtFileName.Text <> "" Then
                RegistryInterface.WriteValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "Last End-to-End Process Diagram Path", txtFileName.Text)
            End If
        Catch ex As Exception
            ' Any failure while reading the registry, showing the dialog or saving is reported,
            ' not rethrown, and the form stays open.
            gEventProgress.RaiseUnanticipatedException("Could not select file", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles click event on Cancel button
    ''' </summary>
    ''' <param name="sender">Sender of the event</param>
    ''' <param name="e">Arguments raised by the event</param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ProcessNavigatorSupport.OpenWebPage(ProcessNavigatorConstants.enumWebPage.trE2EDiagramHelp, True)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If txtFileName.Text = "" Then
            gEventProgress.ReportEvent("Please enter the target file name.", ProcessNavigatorConstants.enumMessageType.trException)
        Else
            mobjE2ERoutesFinder.FullPathAndFileName = txtFileName.Text 'setting this property validates for reasonability and creates target document if it does not exist; if the property does not find this to be reasonable, it raises the warning event
            ' An empty value read back after assignment means the target was rejected, so the
            ' wizard stays open for another entry.
            If mobjE2ERoutesFinder.FullPathAndFileName <> "" Then
                ' DialogResult is set before generation, and the form is hidden so it is not
                ' visible while the diagram is built; Close follows once generation returns.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
                mobjE2ERoutesFinder.GenerateE2EDiagram(True)
                Me.Close()
            End If
        End If
    End Sub


#End Region
#Region "Object Methods and Properties"
    Public ReadOnly Property FileName() As String
        Get
            Return txtFileName.Text
        End Get
    End Property

    Public ReadOnly Property StartDeliverable() As Deliverable
        Get
            ' Returns the combo's current item, which may be Nothing before the start list is
            ' loaded.
            Return comboStart.SelectedItem
        End Get
    End Property
    Private ReadOnly Property EndDeliverable() As Deliverable
        Get
            ' Item highlighted in the checked list, which is separate from the set of checked
            ' items.
            Return chkLBEndDeliverables.SelectedItem
        End Get
    End Property

    Public ReadOnly Property EndDeliverables() As Microsoft.VisualBasic.Collection
        Get
            ' Builds a new Collection on every read holding only the checked items, in list order.
            Dim ret As New Microsoft.VisualBasic.Collection
            For Each de As Object In chkLBEndDeliverables.CheckedItems
                ret.Add(de)
            Next
            Return ret
        End Get
    End Property
#End Region

    Private Sub comboStart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboStart.SelectedIndexChanged
        ' The label is rebuilt from scratch for each new start selection.
        Me.lblStartDescription.Text = "Start Map: " & Me.StartDeliverable.ContainingNode.Name & vbNewLine
        Me.chkLBEndDeliverables.Enabled = True
        mobjE2ERoutesFinder.StartDeliverable = StartDeliverable
        ' The generator's route Count is read after EndPoints, so both figures refer to the same
        ' start deliverable, e.g. "12 End-to-End process routes found with 3 unique end points."
        Dim ePoints As Microsoft.VisualBasic.Collection = mobjE2ERoutesFinder.EndPoints(True)
        Me.lblStartDescription.Text = Me.lblStartDescription.Text & mobjE2ERoutesFinder.Count & " End-to-End process routes found with " & ePoints.Count & " unique end points."
        Dim listArray As New ArrayList()
        For Each de As Deliverable In ePoints
            listArray.Add(de)
        Next
        ' Rebinding replaces any end points listed for a previous start deliverable.
        Me.chkLBEndDeliverables.DataSource = listArray
        Me.chkLBEndDeliverables.DisplayMember = "DisplayInListBox"
        ' Every end point is checked by default, so EndDeliverables returns them all unless the
        ' user unchecks some.
        For i As Integer = 0 To Me.chkLBEndDeliverables.Items.Count - 1
            Me.chkLBEndDeliverables.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub comboEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIdentifyStartDeliverables.Click
        PopulateStartDeliverables()
        ' The combo stays disabled until it has been populated here.
        Me.comboStart.Enabled = True
    End Sub

    Private Sub chkLBEndDeliverables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLBEndDeliverables.SelectedIndexChanged
        ' SelectedItem can be Nothing when no item is highlighted, so the label is cleared instead
        ' of reading ContainingNode.
        If Me.EndDeliverable Is Nothing Then
            Me.lblEndDescription.Text = ""
            Exit Sub
        End If
        Me.lblEndDescription.Text = "End Map: " & Me.EndDeliverable.ContainingNode.Name & vbNewLine

    End Sub
End Class
