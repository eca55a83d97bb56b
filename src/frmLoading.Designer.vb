<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLoading
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblLoading As Label

    Private Sub InitializeComponent()
        Me.lblLoading = New Label()
        Me.SuspendLayout()
        Me.lblLoading.Dock = DockStyle.Fill
        Me.lblLoading.Text = "Loading report..."
        Me.lblLoading.TextAlign = Drawing.ContentAlignment.MiddleCenter
        Me.ClientSize = New Drawing.Size(240, 80)
        Me.Controls.Add(Me.lblLoading)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "QuicReports"
        Me.ResumeLayout(False)
    End Sub
End Class
