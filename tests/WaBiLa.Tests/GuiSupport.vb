Imports System.Reflection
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

''' <summary>
''' Answers the modal dialogs (MsgBox, the program's own dialogs) that a job opens, so no dialog is
''' left open: each time one shows, the next answer is applied to it, and its text is recorded.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable
    Private ReadOnly _answers As New Queue(Of Action(Of Form))
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private _top As Form
    Public ReadOnly Seen As New List(Of String)

    ''' <summary>Each answer is a DialogResult (the message box button to press) or an Action(Of Form).</summary>
    Public Sub New(ParamArray answers() As Object)
        For Each a In answers
            If TypeOf a Is DialogResult Then
                Dim r As DialogResult = a
                _answers.Enqueue(Sub(f) Press(f, r))
            Else
                Dim answer As [Delegate] = a
                _answers.Enqueue(Sub(f) answer.DynamicInvoke(f))
            End If
        Next
        _timer.Start()
    End Sub

    Public Shared Sub Press(f As Form, result As DialogResult)
        ' Mono's message box gives its "No" button DialogResult Cancel: the button's text decides first.
        Dim buttons = AllControls(f).OfType(Of Button)()
        Dim b = If(buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = result.ToString()),
                   buttons.FirstOrDefault(Function(x) x.DialogResult = result))
        If b IsNot Nothing Then b.PerformClick() Else f.DialogResult = result
    End Sub

    Public Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>
    ''' Answers the top modal form once, after the tick has returned, so a dialog that the answer
    ''' opens (e.g. a message over a dialog) is answered in turn; with no answers left it is closed.
    ''' </summary>
    Private Sub Tick() Handles _timer.Tick
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If top Is _top Then Exit Sub
        _top = top
        If top Is Nothing Then Exit Sub
        Dim message = top.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(top) ' Mono's message box
        Seen.Add(top.Text & ": " & If(message IsNot Nothing, message & " ", "") & String.Join(" ", AllControls(top).Select(Function(x) x.Text)))
        Dim answer As Action(Of Form) = If(_answers.Count > 0, _answers.Dequeue(), Sub(x) x.Close())
        top.BeginInvoke(New Action(Sub()
                                       Try
                                           answer(top)
                                       Catch ex As Exception
                                           Seen.Add("Fehler: " & ex.ToString())
                                           top.Close()
                                       End Try
                                   End Sub))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
