Imports Xunit

''' <summary>
''' One test a job of the program: each starts the host with the job's options against the
''' sample database (tests/sample.sql) and reads what the windows showed.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Server, database, user and password options for the tests that log in with a password.
    ''' </summary>
    Const SqlLogin = "/s localhost /d quicdemo /u quic /p quic-secret "
    ''' <summary>
    ''' The two sample rows as Host.Write prints them: cells joined by a comma and a space, one row
    ''' per line.
    ''' </summary>
    Const Rows = "Ada Lovelace, London" & vbLf & "Alan Turing, Manchester"

    Private Shared Function Run(options As String, Optional pick As String = "") As String
        ' Runs this test assembly under mono, so the host's Main runs with these options; the
        ' working directory lets relative .repx names resolve.
        Dim start As New ProcessStartInfo("mono", """" & GetType(JobTests).Assembly.Location & """ " & options) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        ' When pick is empty, the host closes a file dialog instead of answering it, which cancels
        ' the choice.
        start.EnvironmentVariables("QUICREPORTS_PICK") = pick
        Using child = Process.Start(start)
            ' Reading starts before the wait so a full output pipe cannot stall the child.
            Dim output = child.StandardOutput.ReadToEndAsync()
            ' A child still running after 60 seconds is killed, and the output read so far is
            ' returned.
            If Not child.WaitForExit(60000) Then child.Kill()
            ' Removing carriage returns lets expected text join lines with vbLf alone.
            Return output.Result.Replace(vbCr, "")
        End Using
    End Function

    <Fact>
    Sub NoOptionRefusesToRun()
        Assert.Contains("This application can't run by itself.", Run(""))
    End Sub

    <Fact>
    Sub ViewWithSqlLoginShowsThePreview()
        Dim output = Run("-sqlserver localhost -sqldb quicdemo -sqluser quic -sqlpassword quic-secret /f sample.repx /c V")
        ' After the title line comes an empty line, because the preview form has no msgbox_text
        ' field. Then come the report name, the data source name and the rows.
        Assert.Contains("window Form: QuicReport" & vbLf & vbLf & "QuicReport" & vbLf & "QDDataSource" & vbLf & Rows, output)
    End Sub

    <Fact>
    Sub ViewWithTrustedLoginShowsTheRows()
        ' A socket-directory host with no /u or /p must still return rows.
        Assert.Contains(Rows, Run("/s /var/run/postgresql /d quicdemo /f sample.repx"))
    End Sub

    <Fact>
    Sub DesignOpensTheFilledReportInTheDesigner()
        Dim output = Run(SqlLogin & "/f sample.repx /c D")
        Assert.Contains("window frmQuicReports", output)
        Assert.Contains(Rows, output)
    End Sub

    <Fact>
    Sub NewReportNamesItsDataSourceAfterTheSoftware()
        ' With /a OT and then /a QDE, the data source is named QDDataSource. Alone, /a OT gives
        ' OTDataSource.
        Assert.Contains("window frmQuicReports: QuicReports Designer" & vbLf & vbLf & "QuicReport" & vbLf & "QDDataSource", Run(SqlLogin & "/a OT /c N /a QDE"))
        ' /bpcl stops reading, so the /a QDE after it is not seen.
        Assert.Contains("OTDataSource", Run("/a OT /bpcl /a QDE"))
    End Sub

    <Fact>
    Sub CustomReportIsChosenInTheFileDialog()
        Dim cancelled = Run(SqlLogin & "/c CR")
        ' With no pick, the dialog is closed unanswered, so no report name appears.
        Assert.Contains("window DialogForm: Select a custom report to run", cancelled)
        Assert.DoesNotContain("QuicReport" & vbLf, cancelled)
        ' With a pick, the host types the path into the dialog and clicks its open button.
        Assert.Contains(Rows, Run(SqlLogin & "/c CR", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.repx")))
    End Sub

    <Fact>
    Sub MasterLoginNeedsTheLfFile()
        ' GetLfStrings returns an empty array, and /otum then reports that it cannot read the LF
        ' file.
        Assert.Contains("Could not read LF file", Run("/otum"))
    End Sub

    <Fact>
    Sub UserNameIsKept()
        ' Host prints Common.UserName after Main returns, so the /otu value must last until exit.
        Assert.Contains("UserName: Ann", Run("/otu Ann /qdu /c N"))
    End Sub

    ''' <summary>
    ''' In the trailing "/c D /f", the /f has no value after it.
    ''' </summary>
    <Theory>
    <InlineData("/s localhost /d quicdemo /u quic /p wrong /f sample.repx", "28P01: password authentication failed for user ""quic""")>
    <InlineData("/f missing.repx", "Could not find file")>
    <InlineData("/f nosource.repx", "Object reference not set")>
    <InlineData("/c D /f", "Index was outside the bounds of the array.")>
    Sub ErrorsShowTheirMessageAndNoReport(options As String, message As String)
        Dim output = Run(options)
        ' The message box's msgbox_text follows its title line directly.
        Assert.Contains("window MessageBoxForm: QuicReports" & vbLf & message, output)
        Assert.DoesNotContain("QuicReport" & vbLf, output)
    End Sub
End Class
