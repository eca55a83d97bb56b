<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmQuicReports
    Inherits System.Windows.Forms.Form

    Friend WithEvents XrDesignPanel1 As DevExpress.XtraReports.UserDesigner.XRDesignPanel

    Private Sub InitializeComponent()
        Me.XrDesignPanel1 = New DevExpress.XtraReports.UserDesigner.XRDesignPanel()
        Me.SuspendLayout()
        Me.XrDesignPanel1.Dock = DockStyle.Fill
        Me.ClientSize = New Drawing.Size(800, 600)
        Me.Controls.Add(Me.XrDesignPanel1)
        Me.Text = "QuicReports Designer"
        Me.ResumeLayout(False)
    End Sub
End Class
