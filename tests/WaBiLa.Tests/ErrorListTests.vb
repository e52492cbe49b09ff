Imports WaBiLa_cr
Imports WaBiLa_dt

''' <summary>The error list (Form_Fehlermeldungen).</summary>
Public Class ErrorListTests
    <Fact>
    Public Sub ErrorListShowsTheWarningsOfEveryVariant()
        Dim f = StartMainForm()
        Dim p = WABILA_Main_RibbonForm1.project
        p.VarianteAdd("Variante 2", Nothing)
        For Each v In p.VariantenListe                                        ' a roof into a swale too small, too large
            Dim roof = AddElement(v, Definitionen.FlRWB.Fläche, "Steildach, alle Deckungsmaterialien", 200, "Dach")
            ' The same 200 m² roof drains into a 5 m² swale in the first variant and a 100 m²
            ' swale in the second. One variant therefore gets the too-small warning and the other
            ' the too-large one.
            AddElement(v, Definitionen.FlRWB.Maßnahme, "Versickerungsmulde", If(v Is p.VariantenListe(0), 5, 100), "Mulde")
            roof.EntwaessertInName = "Mulde"
        Next
        clsSystem.CurrentVariante = p.VariantenListe(0)
        CallPrivate(f, "Calculate")
        CallPrivate(f, "RibbonButton_Ein_Fehler_Click", Nothing, EventArgs.Empty)
        Dim list = WaBiLa_dt.My.MyProject.Forms.Form_Fehlermeldungen
        Dim text = list.TextBox1.Text
        ' The handler returns with the list still open, so its text is read and the form closed
        ' here. Both variants' warnings appear although only the first variant is current.
        list.Close()
        Assert.Matches("Variante: bebaut\s+ID 1:Mulde Die Größe der Muldenversickerung ist zu klein", text)
        Assert.Matches("Variante: Variante 2\s+ID 1:Mulde Die Größe der Muldenversickerung ist zu groß", text)
    End Sub
End Class
