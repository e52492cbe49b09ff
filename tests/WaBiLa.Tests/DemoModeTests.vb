Imports WaBiLa_dt

''' <summary>The demo mode the program starts in without a licence: its limits.</summary>
Public Class DemoModeTests
    <Fact>
    Public Sub DemoModeTakesFiveElementsAndTheLastRowKeepsItsStyleAndDropDowns()
        ' Started with True, the window must disable all seven controls for new, open, save,
        ' save-as, base data and variants.
        Dim f = StartMainForm(True)
        Dim g = f.fg_eingabe
        Dim list = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe
        Assert.Equal({False, False, False, False, False, False, False}, {f.RibbonButton_New.Enabled, f.RibbonButton_open.Enabled,
            f.RibbonButton_save.Enabled, f.RibbonButton_saveAs.Enabled, f.RibbonButton_basedata_modify.Enabled,
            f.RibbonComboBox_Variante.Enabled, f.RibbonButton_VariAdd.Enabled})
        ' Five adds reach the limit. The add button is then hidden, and the grid holds the header
        ' plus five rows with no new-row.
        For i = 1 To 5
            CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
        Next
        Assert.False(f.RibbonButton_ElementAdd.Visible)
        Assert.Equal(6, g.Rows.Count)                                         ' no new-row
        ElementJobs.TypeInto(g, 5, "ObjektTyp", "Maßnahme")
        ' The fifth element, the last allowed row, still gets the measure style and its
        ' drop-downs.
        Assert.Same(g.Styles("MassnahmeReihe"), g.Rows(5).Style)
        ElementJobs.TypeInto(g, 5, "ElementTypCaption", "Versickerungsmulde")
        Assert.Equal("Versickerungsmulde", list(4).ElementTyp)
        Assert.Contains("Ableitung", ElementJobs.Choices(g, 5, "EntwaessertInName"))

        ' Deleting one element goes back under the limit, so the add button and the new-row
        ' return.
        ElementJobs.SelectRow(g, 1)
        CallPrivate(f, "ToolStripMenuItem_FlächeDelete_Click", Nothing, EventArgs.Empty)
        Assert.True(f.RibbonButton_ElementAdd.Visible)
        Assert.True(g.AllowAddNew)
    End Sub
End Class
