''' <summary>
''' The values that Main reads from the command line and uses to load and connect the report.
''' </summary>
Module Common
    Public software As Integer
    Public SqlServerName As String
    Public SqlDatabaseName As String
    Public SqlServerLogin As String
    Public SqlServerPassword As String
    Public UserName As String
    Public ReportFile As String
End Module
