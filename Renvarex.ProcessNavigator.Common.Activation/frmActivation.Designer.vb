<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Process Navigator", System.Windows.Forms.HorizontalAlignment.Left)
        Me.cmdNewActivation = New System.Windows.Forms.Button()
        Me.lvwActivationStatus = New System.Windows.Forms.ListView()
        Me.chItem = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdNewActivation
        '
        Me.cmdNewActivation.Location = New System.Drawing.Point(282, 305)
        Me.cmdNewActivation.Name = "cmdNewActivation"
        Me.cmdNewActivation.Size = New System.Drawing.Size(204, 23)
        Me.cmdNewActivation.TabIndex = 3
        Me.cmdNewActivation.Text = "&Request New Activation Code"
        Me.cmdNewActivation.UseVisualStyleBackColor = True
        '
        'lvwActivationStatus
        '
        Me.lvwActivationStatus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chItem, Me.chValue})
        ListViewGroup1.Header = "Process Navigator"
        ListViewGroup1.Name = "lvgAnalyst Edition"
        Me.lvwActivationStatus.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        Me.lvwActivationStatus.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwActivationStatus.Location = New System.Drawing.Point(12, 12)
        Me.lvwActivationStatus.Name = "lvwActivationStatus"
        Me.lvwActivationStatus.Size = New System.Drawing.Size(570, 276)
        Me.lvwActivationStatus.TabIndex = 1
        Me.lvwActivationStatus.UseCompatibleStateImageBehavior = False
        Me.lvwActivationStatus.View = System.Windows.Forms.View.Details
        '
        'chItem
        '
        Me.chItem.Text = "Item"
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(504, 305)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(12, 305)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmActivation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(591, 340)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lvwActivationStatus)
        Me.Controls.Add(Me.cmdNewActivation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Renvarex Activation Status"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdNewActivation As System.Windows.Forms.Button
    Friend WithEvents lvwActivationStatus As System.Windows.Forms.ListView
    Friend WithEvents chItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
End Class
