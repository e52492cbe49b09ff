Imports WaBiLa_dt

Public Class ResultJobTests
    Private Shared Function Cell(f As WABILA_Main_RibbonForm1, r As Integer, c As Integer) As Double
        Return CDbl(f.fg_Ausgabe(r, c))
    End Function

    <Fact>
    Public Sub StatusLabelsResultRowsAndSumRowFollowTheCalculation()
        Dim f = TwoVariants()
        Dim p = WABILA_Main_RibbonForm1.project
        Dim b = p.Variante("bebaut").BebauterZustand
        Dim v2 = p.Variante("Variante 2").BebauterZustand

        ' the copy is the current variant: its row is highlighted, its shares are on the status bar
        Assert.Equal({"Referenz (unbebaut)", "bebaut", "Variante 2"}, ResultNames(f))
        Assert.Equal(Color.LightBlue, f.fg_Ausgabe.Rows(3).Style.BackColor)
        Assert.NotEqual(Color.LightBlue, f.fg_Ausgabe.Rows(2).Style?.BackColor)
        Assert.Equal("300,0 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal((v2.aAbfluss + v2.aGWN + v2.aVerdunstung).ToString("0.000"), f.RibbonLabel_Sum_agv_Val.Text)
        Assert.Equal(v2.aEntnahme.ToString("0.000"), f.RibbonLabel_Entnahme_Val.Text)
        Assert.True(v2.aEntnahme > 0) ' the roof drains into the rainwater use
        Assert.Equal("|  keine Fehler", f.RibbonLabel_CalcErr_Val.Text)

        ' each row: mm/a = share × precipitation, and a + g + v + e = 1
        Dim rain = p.UnbebauterZustand.Niederschlag_mm
        For r = 1 To 3
            For c = 1 To 4
                Assert.InRange(Cell(f, r, c) - Cell(f, r, c + 4) * rain, -0.5, 0.5)
            Next
            Assert.Equal("1,000", CStr(f.fg_Ausgabe(r, 9)))
        Next
        Assert.Equal(b.Abfluss_mm.ToString("0.0"), CStr(f.fg_Ausgabe(2, 1)))
        Assert.NotEqual(CStr(f.fg_Ausgabe(2, 1)), CStr(f.fg_Ausgabe(3, 1)))

        ' sum row under the element grid: remaining area and the elements' sum
        Dim area = f.fg_eingabe.Cols("Groesse_m2").Index
        Assert.Equal("300,0", CStr(f.fg_eingabe_summe(0, area)))
        Assert.Equal("700,0", CStr(f.fg_eingabe_summe(1, area)))
        f.fg_eingabe.Cols(area).Width = 137
        Assert.Equal(137, f.fg_eingabe_summe.Cols(area).Width)
        f.fg_eingabe.Size = New Size(300, 200)
        f.fg_eingabe.ScrollPosition = New Point(120, 0)
        Assert.Equal(120, f.fg_eingabe_summe.ScrollPosition.X)

        ' elements larger than the site: the message, and "NaN" for that variant
        SetCell(f, 1, "Groesse_m2", 900.0)
        Assert.Equal("|  Die Summe der Flächen der Elemente ist größer als das Bruttobauland!", f.RibbonLabel_CalcErr_Val.Text)
        Assert.Equal("-200,0 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal(Enumerable.Repeat("NaN", 8), Enumerable.Range(1, 8).Select(Function(c) CStr(f.fg_Ausgabe(3, c))))
        Assert.Equal(b.Abfluss_mm.ToString("0.0"), CStr(f.fg_Ausgabe(2, 1)))

        ' choosing "bebaut" moves the highlight and the labels
        f.RibbonComboBox_Variante.SelectedIndex = 0
        Assert.Equal(Color.LightBlue, f.fg_Ausgabe.Rows(2).Style.BackColor)
        Assert.Equal("100,0 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal("|  Fehler in Berechnung!", f.RibbonLabel_CalcErr_Val.Text) ' the project's calculation: "Variante 2" still fails
    End Sub
End Class
