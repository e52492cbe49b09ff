Imports WaBiLa_dt

Public Class StartTests
    <Fact>
    Public Sub MainWindowShowsAComputedNewProject()
        Dim f = StartMainForm()
        Dim p = WABILA_Main_RibbonForm1.project
        Assert.Single(p.VariantenListe)
        Assert.Equal("bebaut", f.RibbonComboBox_Variante.Text)
        ' element grid: header and new-row; result grid: header, reference and the variant
        Assert.Equal(2, f.fg_eingabe.Rows.Count)
        Assert.Equal(3, f.fg_Ausgabe.Rows.Count)
        Assert.Equal("bebaut", CStr(f.fg_Ausgabe(2, 0)))
        ' bar chart: reference + variant; deviation chart: its three series with one point each
        Assert.Equal(2, f.C1Chart_Bars.ChartGroups.Group0.ChartData.SeriesList.Count)
        Assert.Equal(1, f.C1Chart_Abweichung.ChartGroups.Group0.ChartData.SeriesList(0).PointData.Length)
        Assert.Equal(800.0, f.RibbonNumericBox_Niederschlag.Value)
        Assert.Contains("0,0 %", f.RibbonLabel_VolError_Val.Text)
    End Sub
End Class
