Imports WaBiLa_dt

''' <summary>The element grid: add, insert, delete, edit in the cells, and move rows by dragging.</summary>
Public Class ElementGridTests
    <Fact>
    Public Sub ElementsAddedEditedAndDeletedInTheGridRecalculate()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        Dim list = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe
        ' The add leaves one element in row 1. Typing a name into row 2, the new-row, creates the
        ' second element.
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)   ' ribbon "hinzufügen"
        Assert.True(ElementJobs.TypeInto(g, 1, "Groesse_m2", "200"))
        Assert.True(ElementJobs.TypeInto(g, 2, "NameElement", "Hof"))                   ' typed in the new-row
        Assert.Equal(2, list.Count)
        ElementJobs.TypeInto(g, 2, "ObjektTyp", "Maßnahme")
        Assert.Contains("Versickerungsmulde", ElementJobs.Choices(g, 2, "ElementTypCaption"))
        ElementJobs.TypeInto(g, 2, "ElementTypCaption", "Versickerungsmulde")
        ElementJobs.TypeInto(g, 2, "Groesse_m2", "30")
        Dim swale = list(1)
        ' For the roof, only Ableitung and the swale are offered. The row's own element is not
        ' among the choices.
        Assert.Equal({"Ableitung", swale.NameElement}, ElementJobs.Choices(g, 1, "EntwaessertInName"))
        ElementJobs.TypeInto(g, 1, "EntwaessertInName", swale.NameElement)

        ' the roof drains into the swale: the swale's inflow and the sums and labels follow
        Assert.Equal(swale.ID, list(0).EntwaessertIn)
        ' The 30 m² swale gets 24 m³ of rain directly. 169.6 − 24 leaves 145.6 m³ as the roof's
        ' runoff.
        Assert.Equal(list(0).Abfluss_m3 + 30 * 0.8, swale.Zufluss_m3, 6)     ' roof runoff + rain on the swale
        Assert.Equal(169.6, swale.Zufluss_m3, 0)
        Assert.Same(g.Styles("MassnahmeReihe"), g.Rows(2).Style)
        ' The sum row adds the areas: 200 + 30 = 230.
        Assert.Equal("230,0", f.fg_eingabe_summe(1, g.Cols("Groesse_m2").Index))
        ' 770 m² is what remains of the site after the 230 m² the elements cover.
        Assert.Equal("770,0 m²", f.RibbonLabel_Bauland_Val.Text)
        Assert.Equal("|  keine Fehler", f.RibbonLabel_CalcErr_Val.Text)

        ' Inserting at row 1 puts a new element before the roof, which pushes the swale to index
        ' 2.
        ElementJobs.SelectRow(g, 1)
        CallPrivate(f, "ToolStripMenuItem_insert_Click", Nothing, EventArgs.Empty)       ' context "einfügen"
        Assert.Equal(3, list.Count)
        Assert.Same(swale, list(2))
        ElementJobs.SelectRow(g, 2)
        CallPrivate(f, "ToolStripMenuItem_FlächeDelete_Click", Nothing, EventArgs.Empty) ' "löschen"
        Assert.Equal(2, list.Count)
        Assert.Same(swale, list(1))
        ' Row 3 is the add-new row. Inserting there adds nothing, so the count stays 2.
        ElementJobs.SelectRow(g, 3)                                                      ' the add-new row
        CallPrivate(f, "ToolStripMenuItem_insert_Click", Nothing, EventArgs.Empty)
        Assert.Equal(2, list.Count)
    End Sub

    <Fact>
    Public Sub AnAreaOnATypeWithoutAreaIsRefused()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
        ElementJobs.TypeInto(g, 1, "ObjektTyp", "Maßnahme")
        ElementJobs.TypeInto(g, 1, "ElementTypCaption", "Regenwassernutzung")
        ' A rainwater-use element has no area, so the grid will not open the cell. TypeInto
        ' returns False and the area stays 0.
        Assert.False(ElementJobs.TypeInto(g, 1, "Groesse_m2", "50"))
        Assert.Equal(0.0, WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe(0).Groesse_m2)
    End Sub

    <Fact>
    Public Sub DraggingARowMovesTheElement()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        Dim list = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe
        For i = 1 To 3
            CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
            ElementJobs.TypeInto(g, i, "NameElement", "E" & i)
        Next
        ' Dragging row 3 onto row 1 moves E3 to the front, and the others shift down.
        Drag(g, 3, 1)
        Assert.Equal({"E3", "E1", "E2"}, list.Select(Function(x) x.NameElement).ToArray())
        ' Column 0 is the fixed handle column. After the move it shows "1 ●" for row 1.
        Assert.Equal("1 ●", CStr(g(1, 0)))
    End Sub

    Private Shared Sub Drag(g As C1.Win.C1FlexGrid.C1FlexGrid, fromRow As Integer, toRow As Integer)
        ' The drag first passes through the neighbouring row toward the target before reaching it,
        ' as a hand drag would, and is then released on the target row.
        ElementJobs.Mouse(g, "OnMouseDown", fromRow)
        ElementJobs.Mouse(g, "OnMouseMove", fromRow + If(toRow > fromRow, 1, -1))
        ElementJobs.Mouse(g, "OnMouseMove", toRow)
        ElementJobs.Mouse(g, "OnMouseUp", toRow)
    End Sub
End Class
