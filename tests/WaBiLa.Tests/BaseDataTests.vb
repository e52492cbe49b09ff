Imports WaBiLa_dt

''' <summary>Base data (Form_Grunddaten): the project's site, soil and climate and the undeveloped balance.</summary>
Public Class BaseDataTests
    ''' <summary>
    ''' The swale is added and made a Versickerungsmulde before the dialog opens, so that the test
    ''' can check that the dialog's kf of 36 reaches the swale's first parameter.
    ''' </summary>
    <Fact>
    Public Sub BaseDataReachRibbonResultsAndChartsAndKfIsOfferedToTheFacilities()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
        ElementJobs.TypeInto(g, 1, "ObjektTyp", "Maßnahme")
        ElementJobs.TypeInto(g, 1, "ElementTypCaption", "Versickerungsmulde")
        Dim swale = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe(0)
        Dim seen As List(Of String)
        ' The action gets the base-data dialog and fills it in. The Yes that goes with it answers
        ' the follow-up question about using kf for the facilities. Seen keeps the texts shown,
        ' and seen(1) is read below.
        Using d As New DialogAnswerer(New Action(Of Form)(
            Sub(p)
                Dim b As Form_Grunddaten = p
                b.InputTextBox_Projekt.Text = "Neubau Nord"
                ElementJobs.Enter(b.InputNumericBox_Flaeche, "2000")
                ElementJobs.Enter(b.InputNumericBox_kf, "36")
                ElementJobs.Enter(b.InputNumericBox_Pmm, "700")
                ' In mm mode the three parts must add up to the precipitation of 700. RD 140 and
                ' ETa 350 leave GWN 210.
                b.InputRadioButton_mm.Checked = True                          ' balance in mm
                ElementJobs.Enter(b.InputNumericBox_RDmm, "140")
                ElementJobs.Enter(b.InputNumericBox_ETamm, "350")             ' 140 + 210 + 350 = 700
                p.Close()
            End Sub), DialogResult.Yes)                                       ' kf also for the facilities
            CallPrivate(f, "RibbonButton_basedata_modify_Click", Nothing, EventArgs.Empty)
            seen = d.Seen
        End Using
        Assert.Equal("Neubau Nord", WABILA_Main_RibbonForm1.project.Name)
        ' The shares come from the mm values over P 700: 140/700 = 0.2, 210/700 = 0.3 and 350/700
        ' = 0.5.
        Assert.Equal({2000.0, 36, 700, 0.2, 0.3, 0.5}, {f.RibbonNumericBox_Flaeche.Value, f.RibbonNumericBox_kf.Value,
            f.RibbonNumericBox_Niederschlag.Value, f.RibbonNumericBox_a.Value, f.RibbonNumericBox_g.Value, f.RibbonNumericBox_v.Value})
        ' Index 1 is the second text shown. It is the question whether the changed parameter
        ' values apply to the elements.
        Assert.StartsWith("Änderungs Parameterwerte?", seen(1))
        Assert.Equal(36.0, swale.Parameter(0).Wert)
        ' The decimal comma shows that the result grid is formatted under the German culture.
        Assert.Equal("140,0", CStr(f.fg_Ausgabe(1, 1)))                       ' reference runoff in mm
        ' Series 0 of the bar chart is the reference, and point 0 is its RD. It matches the grid's
        ' 140.
        Assert.Equal(140.0, CDbl(f.C1Chart_Bars.ChartGroups.Group0.ChartData.SeriesList(0).Y(0)))
    End Sub
End Class
