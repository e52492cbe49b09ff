Imports System.Reflection
Imports System.Windows.Forms
Imports WaBiLa_cr
Imports WaBiLa_dt

''' <summary>
''' Sets up the real main window behind the licence check, as its Load does after the check:
''' options (New + LoadOptions), then InitProject on the form's default instance (the code reaches
''' the form through My.Forms). The form is not shown, so Load and its licence dialogs don't run.
''' </summary>
Public Module GuiSupport
    Public Function StartMainForm(Optional demo As Boolean = False) As WABILA_Main_RibbonForm1
        Dim old = WaBiLa_dt.My.MyProject.Forms.WABILA_Main_RibbonForm1
        old.Dispose()
        WaBiLa_dt.My.MyProject.Forms.WABILA_Main_RibbonForm1 = Nothing
        clsWABILAOptions.settings = New clsWABILAOptions
        clsWABILAOptions.settings.LoadOptions()
        WABILA_Main_RibbonForm1.IsDemoModus = demo
        Dim f = WaBiLa_dt.My.MyProject.Forms.WABILA_Main_RibbonForm1
        If demo Then CallPrivate(f, "DemoModusIni")
        CallPrivate(f, "InitProject")
        Return f
    End Function

    ''' <summary>Calls one of the form's own (private) methods, e.g. a ribbon button's handler.</summary>
    Public Function CallPrivate(target As Object, method As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Reads one of the form's own (private) fields.</summary>
    Public Function PrivateField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(target)
    End Function
End Module
