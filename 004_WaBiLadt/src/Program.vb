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
