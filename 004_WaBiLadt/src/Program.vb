''' <summary>
''' Start of the program: runs the main window's default instance, through which the code
''' reaches the form (My.Forms.WABILA_Main_RibbonForm1).
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(My.Forms.WABILA_Main_RibbonForm1)
    End Sub
End Module

''' <summary>
''' Hands a document or an address to the desktop. Mono's Process.Start runs a file itself instead
''' of opening it, so on Linux the desktop's xdg-open gets it.
''' </summary>
Module Desktop
    Friend Sub OpenWithDesktop(target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", """" & target.Replace("\"c, "/"c) & """")
        Else
            Process.Start(target)
        End If
    End Sub
End Module
