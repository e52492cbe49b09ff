Imports WaBiLa_dt

Public Class HelpJobTests
    ''' <summary>
    ''' Manual and rulebooks: the rulebooks are written from the program's resources to the
    ''' application-data folder, and each document is handed to the desktop (a recording xdg-open).
    ''' </summary>
    <Fact>
    Public Sub ManualAndRulebooksAreHandedToTheDesktop()
        Dim f = StartMainForm()
        ' A folder holding a shell script named xdg-open is put first on PATH. The script appends
        ' its first argument to opened.txt, so each document the program opens is recorded instead
        ' of shown; chmod makes the script runnable.
        Dim bin = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "wabila-desktop-" & Guid.NewGuid().ToString("N"))).FullName
        Dim log = IO.Path.Combine(bin, "opened.txt")
        IO.File.WriteAllText(IO.Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & log & """" & vbLf)
        Process.Start("chmod", "+x """ & IO.Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path)
        Try
            Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TORVENEX", "WasserbilanzExpert")
            Dim books = {("RibbonButton_EIN_A1022_Click", "DWA_M_102_2_WD_Wabila.pdf", WaBiLa_dt.My.Resources.DWA_A_102_2_WD_Wabila),
                         ("RibbonButton_EIN_A1024_Click", "DWA_M_102_4_WD_Wabila.pdf", WaBiLa_dt.My.Resources.DWA_M_102_4_WD_Wabila)}
            For Each b In books
                Dim file = IO.Path.Combine(folder, b.Item2)
                ' Deleting the file first means the byte comparison can only pass if the handler
                ' wrote it from the resource.
                If IO.File.Exists(file) Then IO.File.Delete(file)
                CallPrivate(f, b.Item1, f, EventArgs.Empty)
                Assert.Equal(b.Item3, IO.File.ReadAllBytes(file))
            Next
            CallPrivate(f, "RibbonButton_EIN_Handbuch_Click", f, EventArgs.Empty)
            Dim manual = IO.Path.Combine(My.Application.Info.DirectoryPath, "docs", "WasserbilanzExpert_Handbuch_2026.pdf")
            Dim wanted = {IO.Path.Combine(folder, books(0).Item2), IO.Path.Combine(folder, books(1).Item2), manual}
            ' The opens run as separate processes, so the log is polled until it has three lines,
            ' for at most 100 × 50 ms = 5 s. Both lists are sorted before comparing because the
            ' order of the writes is not fixed.
            For i = 1 To 100
                If IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length = 3 Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.Equal(wanted.OrderBy(Function(x) x), IO.File.ReadAllLines(log).OrderBy(Function(x) x))
            Assert.True(IO.File.Exists(manual))
        Finally
            ' PATH is restored and the script folder removed even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(bin, True)
        End Try
    End Sub
End Class
