Imports WaBiLa_cr
Imports WaBiLa_dt

''' <summary>A project of two variants for the result, chart, diagram and report jobs, and dialogs that open dialogs.</summary>
Public Module ResultJobSupport
    ''' <summary>
    ''' "bebaut": roof 600 m² draining into a rainwater use, green roof 300 m²; "Variante 2", its copy
    ''' with a 400 m² roof. Entered as a user does: text import, grid cells, "Variante kopieren".
    ''' </summary>
    Public Function TwoVariants() As WABILA_Main_RibbonForm1
        Dim f = StartMainForm()
        ImportElements(f, "Dach" & vbTab & "Steildach, alle Deckungsmaterialien" & vbTab & "600",
                          "Gründach" & vbTab & "Gründach mit Intensivbegrünung" & vbTab & "300")
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", f, EventArgs.Empty)
        SetCell(f, 3, "ObjektTyp", FlRWB.Maßnahme)
        SetCell(f, 3, "ElementTypCaption", "Regenwassernutzung")
        SetCell(f, 3, "NameElement", "RWB")
        SetCell(f, 1, "EntwaessertInName", "RWB")
        Using New DialogAnswerer(TypeText("Variante 2"))
            CallPrivate(f, "VarianteKopieren")
        End Using
        SetCell(f, 1, "Groesse_m2", 400.0)
        Return f
    End Function

    ''' <summary>Writes a cell of the element grid as the grid's editor does (CellChanged follows).</summary>
    Public Sub SetCell(f As WABILA_Main_RibbonForm1, row As Integer, col As String, value As Object)
        f.fg_eingabe(row, f.fg_eingabe.Cols(col).Index) = value
    End Sub

    Public Function VariantNamed(name As String) As clsSystemVariante
        Return WABILA_Main_RibbonForm1.project.VariantenListe.Single(Function(v) v.NameVariante = name)
    End Function
End Module

''' <summary>
''' Answers dialogs that open further dialogs (About → registration → message): each time another
''' modal form comes to the top, the next answer is applied to it after the timer tick has returned,
''' so a dialog the answer opens is answered in turn. Records each top form's texts (and an answer's error).
''' </summary>
Public Class NestedDialogAnswerer
    Implements IDisposable
    Private ReadOnly _answers As New Queue(Of Action(Of Form))
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private _top As Form
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray answers() As Action(Of Form))
        For Each a In answers
            _answers.Enqueue(a)
        Next
        _timer.Start()
    End Sub

    Private Sub Tick() Handles _timer.Tick
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If top Is Nothing OrElse top Is _top Then Exit Sub
        _top = top
        Dim message = top.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(top) ' Mono's message box
        Seen.Add(top.Text & ": " & If(message IsNot Nothing, message & " ", "") & String.Join(" ", DialogAnswerer.AllControls(top).Select(Function(x) x.Text)))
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
