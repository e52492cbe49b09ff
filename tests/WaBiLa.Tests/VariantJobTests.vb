Imports WaBiLa_dt

Public Class VariantJobTests
    ''' <summary>The name in the result grid's highlighted row.</summary>
    Private Shared Function HighlightedRow(f As WABILA_Main_RibbonForm1) As String
        ' Row 0 is the header, and rows without their own Style are skipped; Single() fails unless
        ' exactly one result row is highlighted.
        Return Enumerable.Range(1, f.fg_Ausgabe.Rows.Count - 1).Where(Function(r) f.fg_Ausgabe.Rows(r).Style IsNot Nothing AndAlso f.fg_Ausgabe.Rows(r).Style.BackColor = Color.LightBlue).Select(Function(r) CStr(f.fg_Ausgabe(r, 0))).Single()
    End Function

    <Fact>
    Public Sub AddCopyRenameAndChooseAVariantMoveGridLabelsAndResultRow()
        Dim f = StartMainForm()
        ImportElements(f, ThreeElements)
        ' The answerer replies to the text prompts in order: "BEBAUT" for the add, "Kopie" for the
        ' copy and "Süd" for the rename.
        Using New DialogAnswerer(TypeText("BEBAUT"), TypeText("Kopie"), TypeText("Süd"))
            ' "BEBAUT" differs from "bebaut" only in case, yet still clashes.
            CallPrivate(f, "VarianteAdd") ' a name in use, in any case, gets " (ID)"
            Dim added = f.RibbonComboBox_Variante.Text
            Assert.Matches("^BEBAUT \(\d+\)$", added)
            ' The new variant is empty, so the grid holds only the header and the new-row.
            Assert.Equal(2, f.fg_eingabe.Rows.Count)
            Assert.Equal(added, HighlightedRow(f))

            f.RibbonComboBox_Variante.SelectedIndex = 0
            ' Back on "bebaut": header, its three elements and the new-row make 5.
            Assert.Equal(5, f.fg_eingabe.Rows.Count)
            Assert.Equal("149,5 m²", f.RibbonLabel_Bauland_Val.Text)
            Assert.Equal("bebaut", HighlightedRow(f))

            ' The copy is named "Kopie", and the rename then makes it "Süd", so "Kopie" is never
            ' listed.
            CallPrivate(f, "VarianteKopieren") ' copies the chosen variant "bebaut"
            CallPrivate(f, "VarianteUmbenennen")
            Assert.Equal({"bebaut", added, "Süd"}, VariantItems(f))
            Assert.Equal("Süd", f.RibbonComboBox_Variante.Text)
            Assert.Equal("Dach", f.fg_eingabe(1, f.fg_eingabe.Cols("NameElement").Index))
            Assert.Equal("Süd", HighlightedRow(f))

            f.RibbonComboBox_Variante.SelectedIndex = 1
            Assert.Equal(2, f.fg_eingabe.Rows.Count)
            ' With no elements, the empty variant leaves the whole site of 1000,0 m² as remaining
            ' area.
            Assert.Equal("1000,0 m²", f.RibbonLabel_Bauland_Val.Text)
            Assert.Equal(added, HighlightedRow(f))
        End Using
        ' every variant has its result row
        Assert.Equal({"Referenz (unbebaut)", "bebaut", f.RibbonComboBox_Variante.Text, "Süd"}, ResultNames(f))
        ' Rows 2 and 4 match because "Süd" is a copy of "bebaut" with the same elements.
        Assert.Equal(CStr(f.fg_Ausgabe(2, 1)), CStr(f.fg_Ausgabe(4, 1)))
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstAndTheLastVariantStays()
        Dim f = StartMainForm()
        ' Only one answer is queued; Seen records each message the code showed.
        Using a As New DialogAnswerer(DialogResult.OK)
            CallPrivate(f, "VarianteDelete")
            Assert.StartsWith("WABILA: Das Projekt enthält nur noch eine", a.Seen.Single()) ' only the message that the last one stays
        End Using
        Assert.Single(WABILA_Main_RibbonForm1.project.VariantenListe)

        Using New DialogAnswerer(TypeText("Nord"))
            CallPrivate(f, "VarianteAdd")
        End Using
        ImportElements(f, ThreeElements)
        ' The first delete gets No and the second gets Yes.
        Using New DialogAnswerer(DialogResult.No, DialogResult.Yes)
            CallPrivate(f, "VarianteDelete") ' No keeps it
            Assert.Equal(2, WABILA_Main_RibbonForm1.project.VariantenListe.Count)
            CallPrivate(f, "VarianteDelete")
        End Using
        ' Deleting "Nord" leaves "bebaut" chosen, and it has no elements, so the grid holds only
        ' its header and new-row.
        Assert.Equal({"bebaut"}, VariantItems(f))
        Assert.Equal("bebaut", WABILA_Main_RibbonForm1.project.VariantenListe.Single().NameVariante)
        Assert.Equal(2, f.fg_eingabe.Rows.Count)
        Assert.Equal({"Referenz (unbebaut)", "bebaut"}, ResultNames(f))
        Assert.Equal("bebaut", HighlightedRow(f))
    End Sub
End Class
