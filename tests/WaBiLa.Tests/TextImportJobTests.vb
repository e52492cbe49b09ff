Imports WaBiLa_dt

Public Class TextImportJobTests
    <Fact>
    Public Sub ImportAddsTheLinesToTheCurrentVariantAndTheScreenShowsThemComputed()
        Dim f = StartMainForm()
        Using New DialogAnswerer(TypeText("Nord"))
            CallPrivate(f, "VarianteAdd")
        End Using
        ImportElements(f, ThreeElements(0), "nur zwei" & vbTab & "Felder", ThreeElements(1))

        ' only the current variant gets the two three-field lines
        Dim p = WABILA_Main_RibbonForm1.project
        Assert.Empty(p.Variante("bebaut").SystemelementeListe)
        Assert.Equal({"Dach", "Hof"}, p.Variante("Nord").SystemelementeListe.Select(Function(e) e.NameElement))
        Assert.Equal(4, f.fg_eingabe.Rows.Count)
        Assert.Equal("Hof", f.fg_eingabe(2, f.fg_eingabe.Cols("NameElement").Index))
        ' computed: remaining area, and the variant's result row is no longer the reference's
        Assert.Equal("549,5 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.NotEqual(CStr(f.fg_Ausgabe(1, 1)), CStr(f.fg_Ausgabe(3, 1)))
        Assert.Equal(CStr(f.fg_Ausgabe(1, 1)), CStr(f.fg_Ausgabe(2, 1)))
    End Sub
End Class
