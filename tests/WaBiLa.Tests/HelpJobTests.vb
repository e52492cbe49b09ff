Imports System.ComponentModel
Imports WaBiLa_dt

Public Class HelpJobTests
    ''' <summary>Runs a help button; Mono 6.8 hands no document to the desktop (it throws instead), so only that is let pass.</summary>
    Private Shared Function Open(f As WABILA_Main_RibbonForm1, handler As String) As Win32Exception
        Try
            CallPrivate(f, handler, f, EventArgs.Empty)
            Return Nothing
        Catch ex As Win32Exception
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub RulebooksAreWrittenToTheApplicationDataFolderAndTheManualIsFoundBesideTheProgram()
        Dim f = StartMainForm()
        Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TORVENEX", "WasserbilanzExpert")
        Dim books = {("RibbonButton_EIN_A1022_Click", "DWA_M_102_2_WD_Wabila.pdf", WaBiLa_dt.My.Resources.DWA_A_102_2_WD_Wabila),
                     ("RibbonButton_EIN_A1024_Click", "DWA_M_102_4_WD_Wabila.pdf", WaBiLa_dt.My.Resources.DWA_M_102_4_WD_Wabila)}
        For Each b In books
            Dim file = IO.Path.Combine(folder, b.Item2)
            If IO.File.Exists(file) Then IO.File.Delete(file)
            Open(f, b.Item1)
            Assert.Equal(b.Item3, IO.File.ReadAllBytes(file))
        Next
        Dim manual = Open(f, "RibbonButton_EIN_Handbuch_Click")
        Assert.True(manual Is Nothing OrElse manual.NativeErrorCode <> 2, "manual not found") ' 2: no such file
    End Sub
End Class
