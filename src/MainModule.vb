' Opens a DevExpress report in a viewer or designer, driven only by command-line switches. Main
' reads the argument array, stores connection and report settings in shared fields of Common, and
' picks a ReportMode. It then either loads a .repx file or builds a blank report. Next it points
' the report's SqlDataSource at the given server, using SQL or Windows authentication, and fills
' the data. Finally it shows frmQuicReports for design or a ribbon print preview. Any exception
' raised in Main ends in a message box.
Imports DevExpress.XtraReports.UI
Imports DevExpress.DataAccess.Sql
Imports DevExpress.DataAccess.ConnectionParameters

Module MainModule
    Private Enum ReportMode
        ViewReport
        DesignReport
        NewReport
        CustomReports
    End Enum

    Private Enum SoftwareMode
        QuicDocEnterprise
        OfficeTherapy
    End Enum

    ''' <summary>
    ''' Set while the connection is built when no login was supplied; it then decides the
    ''' authorization type given to the data source.
    ''' </summary>
    Dim isWindowsAuthentication As Boolean = False

    <STAThread>
    Sub Main()
        Try
            Dim cla As String() = Environment.GetCommandLineArgs
            ' Index 0 is the executable path, so only extra arguments make Count exceed 1.
            If cla.Count > 1 Then
                Dim cmd As String
                Dim cCount As Integer = 0
                Dim isDesign As Boolean = False
                Dim rptMode As ReportMode
                Dim xtraReport As XtraReport


                ' Switches that take a value advance cCount past that value before the shared
                ' increment below. For example, "/s SRV /d DB" stores SRV from index 2, then
                ' resumes at index 3. Switch names are lowercased, but the values after /a and /c
                ' are matched case-sensitively.
                Do Until cCount >= cla.Count
                    cmd = cla(cCount).ToLower
                    ' "/bpcl" stops parsing at once, so any arguments after it are ignored, and a
                    ' blank report opens in the designer.
                    If cmd = "/bpcl" Then
                        rptMode = ReportMode.NewReport
                        xtraReport = New XtraReport
                        xtraReport.DisplayName = "Report"
                        isDesign = True

                        Exit Do
                    Else
                        ' Tested outside the ElseIf chain, so after "/a" the chain below runs on
                        ' the same cmd and matches none of its branches.
                        If cmd = "/a" Then
                            cCount += 1
                            Select Case cla(cCount)
                                Case "QDE"
                                    Common.software = SoftwareMode.QuicDocEnterprise
                                Case "OT"
                                    Common.software = SoftwareMode.OfficeTherapy
                            End Select
                        End If

                        If cmd = "/s" Or cmd = "-sqlserver" Then
                            cCount += 1
                            Common.SqlServerName = cla(cCount)
                        ElseIf cmd = "/d" Or cmd = "-sqldb" Then
                            cCount += 1
                            Common.SqlDatabaseName = cla(cCount)
                        ElseIf cmd = "/u" Or cmd = "-sqluser" Then
                            cCount += 1
                            Common.SqlServerLogin = cla(cCount)
                        ElseIf cmd = "/p" Or cmd = "-sqlpassword" Then
                            cCount += 1
                            Common.SqlServerPassword = cla(cCount)
                        ElseIf cmd = "-otu" Or cmd = "/otu" Then
                            cCount += 1
                            Common.UserName = cla(cCount)
                        ElseIf cmd = "-otum" Or cmd = "/otum" Then
                            ' Skips the following argument without reading it, and overrides
                            ' credentials from any earlier /u or /p. A later /u or /p still
                            ' replaces these values.
                            cCount += 1
                            Common.SqlServerLogin = "OTMaster"
                            Common.SqlServerPassword = PIS()
                        ElseIf cmd = "-qdu" Or cmd = "/qdu" Then
                        ElseIf cmd = "-f" Or cmd = "/f" Then
                            cCount += 1
                            Common.ReportFile = cla(cCount)
                        ElseIf cmd = "-c" Or cmd = "/c" Then
                            cCount += 1
                            Select Case cla(cCount)
                                Case "V"
                                    rptMode = ReportMode.ViewReport
                                    isDesign = False
                                Case "D"
                                    rptMode = ReportMode.DesignReport
                                    isDesign = True
                                Case "CR"
                                    rptMode = ReportMode.CustomReports
                                    isDesign = False
                                Case "N"
                                    rptMode = ReportMode.NewReport
                                    xtraReport = New XtraReport
                                    xtraReport.DisplayName = "Report"

                                    isDesign = True
                            End Select
                        End If
                    End If

                    cCount += 1
                Loop

                ' With no /c or /bpcl switch, rptMode keeps its default of ViewReport, the first
                ' enum member.
                If rptMode <> ReportMode.CustomReports Then
                    frmLoading.Show()
                    Application.DoEvents()
                Else
                    ' Custom reports let the user pick a .repx file. Cancelling leaves FileName
                    ' empty and Main returns. A chosen file is then handled exactly like "/c V".
                    Dim OFD As New OpenFileDialog
                    OFD.Title = "Select a custom report to run"
                    OFD.Filter = "QuicReports (*.repx)|*.repx"
                    OFD.InitialDirectory = My.Settings.CustomReportPath
                    OFD.ShowDialog()
                    If OFD.FileName <> "" Then
                        frmLoading.Visible = True
                        Application.DoEvents()
                        Common.ReportFile = OFD.FileName
                        rptMode = ReportMode.ViewReport
                    Else
                        Exit Sub
                    End If
                End If
                ' Only existing reports are read from disk; NewReport already created its instance
                ' while parsing.
                If rptMode = ReportMode.DesignReport Or rptMode = ReportMode.ViewReport Then
                    xtraReport = XtraReport.FromFile(Common.ReportFile, True)
                End If
                Dim strConnection As String
                ' A login from /u or /otum selects SQL Server authentication; with no login,
                ' Windows authentication is flagged.
                If Not IsNothing(Common.SqlServerLogin) Then
                    strConnection = "Server=" & Common.SqlServerName & ";" & "Database=" & Common.SqlDatabaseName & ";" &
                        "User Id=" & Common.SqlServerLogin & ";" & "Password=" & Common.SqlServerPassword & ";"
                Else
                    isWindowsAuthentication = True
                    strConnection = "Server=" & Common.SqlServerName & ";" & "Database=" & Common.SqlDatabaseName & ";" &
                        "Trusted_Connection=True;"
                End If

                Dim sqlParams As New MsSqlConnectionParameters
                Dim sqlDataSource As New SqlDataSource
                ' A loaded report keeps the data source saved in its file, including its queries,
                ' and only its server, database and credentials are replaced. That data source
                ' must be a SqlDataSource for the assignment to succeed.
                If rptMode <> ReportMode.NewReport Then
                    sqlDataSource = xtraReport.DataSource
                    sqlParams = sqlDataSource.ConnectionParameters
                    sqlParams.ServerName = Common.SqlServerName
                    sqlParams.DatabaseName = Common.SqlDatabaseName

                    If Not isWindowsAuthentication Then
                        sqlParams.UserName = Common.SqlServerLogin
                        sqlParams.Password = Common.SqlServerPassword
                        sqlParams.AuthorizationType = MsSqlAuthorizationType.SqlServer
                    Else
                        sqlParams.AuthorizationType = MsSqlAuthorizationType.Windows
                    End If
                    xtraReport.DataSource = sqlDataSource
                    xtraReport.FillDataSource()
                Else
                    sqlParams.ServerName = Common.SqlServerName
                    sqlParams.DatabaseName = Common.SqlDatabaseName
                    If Not isWindowsAuthentication Then
                        sqlParams.UserName = Common.SqlServerLogin
                        sqlParams.Password = Common.SqlServerPassword
                        sqlParams.AuthorizationType = MsSqlAuthorizationType.SqlServer
                    Else
                        sqlParams.AuthorizationType = MsSqlAuthorizationType.Windows
                    End If
                    sqlDataSource.ConnectionParameters = sqlParams

                    ' The name follows the /a switch; anything other than "OT", including no /a at
                    ' all, gives QDDataSource.
                    If Common.software = SoftwareMode.OfficeTherapy Then
                        sqlDataSource.Name = "OTDataSource"
                        sqlDataSource.ConnectionName = "OTDataSource"
                    Else
                        sqlDataSource.Name = "QDDataSource"
                        sqlDataSource.ConnectionName = "QDDataSource"
                    End If

                    xtraReport.DataSource = sqlDataSource
                    xtraReport.FillDataSource()
                End If

                ' Applied to every report, so a name stored in a loaded file is overwritten.
                xtraReport.DisplayName = "QuicReport"
                xtraReport.Name = "QuicReport"
                ' isDesign is true after "/c D", "/c N" or "/bpcl", which open the designer
                ' modally; every other mode opens the preview.
                If isDesign = True Then
                    Dim frmQR As New frmQuicReports
                    frmQR.XtraReportReference = xtraReport
                    frmLoading.Visible = False
                    frmQR.ShowDialog()
                Else
                    ' The Using block disposes the print tool once the preview dialog closes.
                    Using rpfTool As New ReportPrintTool(xtraReport)

                        frmLoading.Visible = False
                        rpfTool.ShowRibbonPreviewDialog()
                    End Using
                End If

            Else
                MsgBox("This application can't run by itself.")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Returns the single string from LfHelper for the Photo key. Any other count throws, and
    ''' Main's handler shows that message.
    ''' </summary>
    Friend Function PIS() As String
        Dim val() As String
        val = DTI.Security.LfHelper.GetLfStrings(DTI.Security.LFH_SKGETVARCHAR.Photo)
        If val.Length = 1 Then
            PIS = val(0)
        Else
            Throw New Exception("Could not read LF file")
        End If
    End Function

End Module
