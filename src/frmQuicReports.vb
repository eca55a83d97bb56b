Imports DevExpress.XtraReports.UI

Public Class frmQuicReports
    Public Property XtraReportReference As XtraReport

    Private Sub frmQuicReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' XtraReportReference must be set before Load, because OpenReport reads the report's Name
        ' and data source.
        XrDesignPanel1.OpenReport(XtraReportReference)
    End Sub
End Class
