Friend Partial Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

    Public WithEvents sldTop As TrackBar
    Public WithEvents picDeliverable As System.Windows.Forms.Panel
    Private WithEvents vgridProperties As DevExpress.XtraVerticalGrid.VGridControl
End Class
