Imports System.IO
Imports System.Reflection

''' <summary>
''' Runs QuicReports' own Main with this process's command line; each timer tick writes every
''' visible window but the loading form to standard output (type, title, labels, grid rows) and
''' closes it. A file dialog is answered with the file named in QUICREPORTS_PICK, where it is set.
''' </summary>
Module Host
    Sub Main()
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        Dim program = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuicReports.exe"))
        program.EntryPoint.Invoke(Nothing, Nothing)
        Console.WriteLine("UserName: " & program.GetType("QuicReports.Common").GetField("UserName").GetValue(Nothing))
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each window In Application.OpenForms.Cast(Of Form).ToList
            If Not window.Visible OrElse window.GetType.Name = "frmLoading" Then Continue For
            Console.WriteLine("window " & window.GetType.Name & ": " & window.Text)
            Console.WriteLine(Field(window, "msgbox_text"))
            Write(window)
            Dim dialog = Field(window, "owner")
            Dim pick = Environment.GetEnvironmentVariable("QUICREPORTS_PICK")
            If TypeOf dialog Is FileDialog AndAlso pick <> "" Then
                Field(dialog, "fileNameComboBox", GetType(FileDialog)).Text = pick
                Field(dialog, "openSaveButton", GetType(FileDialog)).PerformClick()
            Else
                window.Close()
            End If
        Next
    End Sub

    ''' <summary>A private field of Mono's own windows, or Nothing where the window has none.</summary>
    Private Function Field(owner As Object, name As String, Optional type As Type = Nothing) As Object
        Return If(type, owner.GetType).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(owner)
    End Function

    Private Sub Write(parent As Control)
        For Each child As Control In parent.Controls
            If TypeOf child Is Label Then Console.WriteLine(child.Text)
            If TypeOf child Is DataGridView Then
                For Each row As DataGridViewRow In CType(child, DataGridView).Rows
                    Console.WriteLine(String.Join(", ", row.Cells.Cast(Of DataGridViewCell).Select(Function(cell) cell.Value)))
                Next
            End If
            Write(child)
        Next
    End Sub
End Module
