' Stand-in for DevExpress reporting, which no package registry serves here. A report is read
' from the stand-in's own plain XML .repx layout; its SqlDataSource fills from PostgreSQL through
' Npgsql, standing in for Microsoft SQL Server; the preview window and the designer control show
' the report's name, its data source's name and each query's rows.
Imports Npgsql
Imports DevExpress.DataAccess.ConnectionParameters
Imports DevExpress.DataAccess.Sql

Namespace XtraReports.UI
    Public Class XtraReport
        Public Property Name As String
        Public Property DisplayName As String
        Public Property DataSource As Object

        ''' <summary>
        ''' Reads &lt;Report Name&gt; with an optional &lt;SqlDataSource Name ConnectionName&gt;
        ''' holding &lt;Query Name&gt;SELECT ...&lt;/Query&gt; elements.
        ''' </summary>
        Public Shared Function FromFile(path As String, loadState As Boolean) As XtraReport
            Dim root = XElement.Load(path)
            Dim report As New XtraReport With {.Name = root.@Name, .DisplayName = root.@Name}
            Dim source = root.<SqlDataSource>.FirstOrDefault
            If source IsNot Nothing Then
                Dim sql As New SqlDataSource With {.Name = source.@Name, .ConnectionName = source.@ConnectionName}
                For Each query In source.<Query>
                    sql.Queries.Add(query.@Name, query.Value)
                Next
                report.DataSource = sql
            End If
            Return report
        End Function

        Public Sub FillDataSource()
            If TypeOf DataSource Is SqlDataSource Then CType(DataSource, SqlDataSource).Fill()
        End Sub
    End Class

    Public Class ReportPrintTool
        Implements IDisposable

        Private ReadOnly report As XtraReport

        Public Sub New(report As XtraReport)
            Me.report = report
        End Sub

        Public Sub ShowRibbonPreviewDialog()
            Using preview As New Form With {.Text = report.DisplayName}
                Dim panel As New UserDesigner.XRDesignPanel With {.Dock = DockStyle.Fill}
                panel.OpenReport(report)
                preview.Controls.Add(panel)
                preview.ShowDialog()
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace XtraReports.UserDesigner
    Public Class XRDesignPanel
        Inherits FlowLayoutPanel

        Public Sub OpenReport(report As UI.XtraReport)
            Controls.Clear()
            Controls.Add(New Label With {.Text = report.Name, .AutoSize = True})
            Dim source = TryCast(report.DataSource, SqlDataSource)
            If source Is Nothing Then Return
            Controls.Add(New Label With {.Text = source.Name, .AutoSize = True})
            For Each table As DataTable In source.Result.Tables
                Controls.Add(New DataGridView With {.DataSource = table, .ReadOnly = True, .AllowUserToAddRows = False, .Width = 400})
            Next
        End Sub
    End Class
End Namespace

Namespace DataAccess.Sql
    Public Class SqlDataSource
        Public Property Name As String
        Public Property ConnectionName As String
        Public Property ConnectionParameters As New MsSqlConnectionParameters
        ''' <summary>The SELECT statements by query name; each fills a table of that name.</summary>
        Public ReadOnly Queries As New Dictionary(Of String, String)
        Public ReadOnly Result As New DataSet

        Public Sub Fill()
            Dim login = ConnectionParameters
            Dim builder As New NpgsqlConnectionStringBuilder With {.Host = login.ServerName, .Database = login.DatabaseName}
            ' A Windows login sends no user name, so the server knows the operating-system user.
            If login.AuthorizationType <> MsSqlAuthorizationType.Windows Then
                builder.Username = login.UserName
                builder.Password = login.Password
            End If
            For Each query In Queries
                Using adapter As New NpgsqlDataAdapter(query.Value, builder.ConnectionString)
                    adapter.Fill(Result, query.Key)
                End Using
            Next
        End Sub
    End Class
End Namespace

Namespace DataAccess.ConnectionParameters
    ''' <summary>New connection parameters, and those of a loaded report, start at Windows.</summary>
    Public Enum MsSqlAuthorizationType
        Windows
        SqlServer
    End Enum

    Public Class MsSqlConnectionParameters
        Public Property ServerName As String
        Public Property DatabaseName As String
        Public Property UserName As String
        Public Property Password As String
        Public Property AuthorizationType As MsSqlAuthorizationType
    End Class
End Namespace
