' Keeps a two-row summary grid under the input grid fg_eingabe and handles the ribbon commands for
' variants, base data, parameters, import, report and licensing. InitSummaryGrid copies the column
' layout, styles the two rows and wires scroll and column-width events so both grids stay
' horizontally aligned. UpdateSummaryGrid then fills row 0 with the remaining area, computed from
' the project's UnbebauterZustand, and row 1 with the totals of the current variant.
' SetSummaryCell maps column names of the main grid to indices in the summary grid, so both grids
' must keep the same column order. The variant handlers keep RibbonComboBox_Variante,
' CurrentVarianteID, clsSystem.CurrentVariante and the project's variant list in step, and the
' commands that change data end by calling Calculate.
Imports C1.Win.C1FlexGrid
Imports WaBiLa_cr

Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm


    ''' <summary>
    ''' Konfiguriert das Summenzeilen-Grid fg_eingabe_summe: nur Horizontal-Scroll,
    ''' scrollt synchron mit fg_eingabe via ScrollPosition-Sync.
    ''' </summary>
    Private Sub InitSummaryGrid()
        With fg_eingabe_summe
            .AllowEditing = False
            .AllowDragging = AllowDraggingEnum.None
            .AllowResizing = AllowResizingEnum.None
            .AllowSorting = AllowSortingEnum.None
            .SelectionMode = SelectionModeEnum.Row
            ' With no fixed rows, both rows are ordinary read-only rows, and selection works on
            ' whole rows.
            .Rows.Fixed = 0
            .Rows.Count = 2
            .Font = fg_eingabe.Font
            ' Column count, widths and visibility are copied so that column i of the summary grid
            ' lies exactly under column i of fg_eingabe; SetSummaryCell depends on this index
            ' match.
            .Cols.Count = fg_eingabe.Cols.Count
            ' Free merging lets adjacent cells with equal text join into one block; which columns
            ' may join is decided per column in UpdateSummaryGrid.
            .AllowMerging = AllowMergingEnum.Free
            ' Spaltenbreiten & Sichtbarkeit kopieren
            For i As Integer = 0 To fg_eingabe.Cols.Count - 1
                .Cols(i).Width = fg_eingabe.Cols(i).Width
                .Cols(i).Visible = fg_eingabe.Cols(i).Visible
            Next
            ' Zeilen IMMER merge-fähig: leere Felder einer Zeile sollen sich zu einzelnen
            ' Blöcken zusammenfügen.
            .Rows(0).AllowMerging = True
            .Rows(1).AllowMerging = True
            ' Anzahl fixer Spalten synchron zum Hauptgrid halten
            .Cols.Fixed = fg_eingabe.Cols.Fixed

            ' Styles für In-Grid-Formatierung anlegen
            ' Style: Fehlende Zelle (nicht bei allen Teilflächenelementen vorhanden)
            Dim csMissing As CellStyle
            ' Reusing an existing style lets a repeated call keep the style rather than add the
            ' same name again.
            If .Styles.Contains("MissingAreaRow") Then
                csMissing = .Styles("MissingAreaRow")
            Else
                csMissing = .Styles.Add("MissingAreaRow")
                csMissing.BackColor = Color.MistyRose
                csMissing.Font = New Font(.Font, FontStyle.Italic)
            End If

            ' Style: Summenzeile
            Dim csSumme As CellStyle
            If .Styles.Contains("SummenRow") Then
                csSumme = .Styles("SummenRow")
            Else
                csSumme = .Styles.Add("SummenRow")
                csSumme.BackColor = Color.LightSteelBlue
                csSumme.Font = New Font(.Font, FontStyle.Bold)
            End If
            ' Row 0 (remaining area) gets the italic rose style, and row 1 (totals) gets the bold
            ' blue style.
            .Rows(0).Style = csMissing
            .Rows(1).Style = csSumme
        End With

        ' ScrollBars-Einstellungen
        fg_eingabe.ScrollBars = ScrollBars.Vertical
        ' The main grid keeps only its vertical bar, so horizontal scrolling happens through the
        ' summary grid's bar, and SyncEingabeGridScroll carries that offset up to fg_eingabe.
        fg_eingabe_summe.ScrollBars = ScrollBars.Horizontal

        ' Events (nur AfterScroll)
        AddHandler fg_eingabe.AfterScroll, AddressOf SyncSummaryGridScroll
        ' Each grid's AfterScroll copies its X offset to the other grid; the inequality checks in
        ' both handlers stop the echo as soon as both offsets match.
        AddHandler fg_eingabe_summe.AfterScroll, AddressOf SyncEingabeGridScroll
        ' Bei Spaltenbreiten-Änderung (manuell oder programmatisch) die Summary-Grid-Breite
        ' analog halten, sonst sind Labels/Werte in der Summenzeile verschoben.
        AddHandler fg_eingabe.AfterResizeColumn, AddressOf SyncSummaryGridColumnWidth
    End Sub

    ''' <summary>
    ''' Hält eine Spaltenbreite der Summary-Grid synchron zur Hauptgrid.
    ''' </summary>
    Private Sub SyncSummaryGridColumnWidth(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        If fg_eingabe_summe Is Nothing Then Exit Sub
        Try
            Dim colIdx As Integer = e.Col
            ' The index check covers a summary grid that has fewer columns than fg_eingabe until
            ' UpdateSummaryGrid copies the count again; any exception is ignored, and widths are
            ' copied anew on the next update.
            If colIdx >= 0 AndAlso colIdx < fg_eingabe_summe.Cols.Count Then
                fg_eingabe_summe.Cols(colIdx).Width = fg_eingabe.Cols(colIdx).Width
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hält das Summenzeilen-Grid horizontal synchron zur Eingabetabelle.
    ''' </summary>
    Private Sub SyncSummaryGridScroll(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs)
        If fg_eingabe_summe Is Nothing Then Exit Sub
        Try
            ' Only the X offset is taken over, and Y is forced to 0 so the summary grid keeps
            ' showing its first row; equal offsets are skipped, so nothing is written back when
            ' SyncEingabeGridScroll has just aligned them.
            If fg_eingabe_summe.ScrollPosition.X <> fg_eingabe.ScrollPosition.X Then
                fg_eingabe_summe.ScrollPosition = New Point(fg_eingabe.ScrollPosition.X, 0)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hält die Eingabetabelle horizontal synchron zum Summenzeilen-Grid
    ''' (falls Scroll doch im Summary-Grid ausgelöst).
    ''' </summary>
    ''' <remarks>
    ''' Die vertikale Position der Eingabetabelle bleibt unverändert.
    ''' </remarks>
    Private Sub SyncEingabeGridScroll(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs)
        If fg_eingabe Is Nothing Then Exit Sub
        Try
            If fg_eingabe.ScrollPosition.X <> fg_eingabe_summe.ScrollPosition.X Then
                ' The main grid keeps its own Y, so scrolling horizontally from the summary bar
                ' does not reset the vertical position of the input rows.
                fg_eingabe.ScrollPosition = New Point(fg_eingabe_summe.ScrollPosition.X, fg_eingabe.ScrollPosition.Y)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Befüllt das Summenzeilen-Grid mit den aktuellen Daten aus der Variante.
    ''' Zeile 0: verbleibende Gebietsfläche (Referenzzustand)
    ''' Zeile 1: Summe über alle Teilflächenelemente
    ''' </summary>
    Private Sub UpdateSummaryGrid()
        ' Any exception is swallowed, leaving the grid filled only as far as it got.
        Try
        If fg_eingabe_summe Is Nothing Then Exit Sub

        ' CurrentVarianteID chooses the variant whose values are shown; VarianteAuswahl sets it.
        Dim var = project.Variante(CurrentVarianteID)
        Dim nElemente As Integer = var.SystemelementeListe.Count

        ' Grid zurücksetzen
        With fg_eingabe_summe
            ' Layout is copied again on every update because fg_eingabe's columns can change after
            ' InitSummaryGrid. Both rows are then cleared so values from a previous state do not
            ' remain, for example row 0's coefficients after the remaining area has dropped to 0.
            .Cols.Count = fg_eingabe.Cols.Count
            ' Spaltenbreiten & Sichtbarkeit kopieren
            For i As Integer = 0 To fg_eingabe.Cols.Count - 1
                .Cols(i).Width = fg_eingabe.Cols(i).Width
                .Cols(i).Visible = fg_eingabe.Cols(i).Visible
            Next
            ' Alle Zeilen bereinigen
            For r As Integer = 0 To 1
                For c As Integer = 0 To .Cols.Count - 1
                    .Item(r, c) = Nothing
                Next
            Next
            .Visible = True
        End With

        ' Label column indices come from the main grid; the same label goes into all three, so
        ' merging turns them into one block.
        Dim ColElementTyp As Integer = fg_eingabe.Cols("ObjektTyp").Index
        Dim ColNameElement As Integer = fg_eingabe.Cols("NameElement").Index
        Dim ColElementtypCaption As Integer = fg_eingabe.Cols("ElementTypCaption").Index

        ' ===== Summe über alle Teilflächenelemente =====
        Dim sumAreaElement As Double = 0.0
        Dim sumAbfluss As Double = 0.0
        Dim sumGWN As Double = 0.0
        Dim sumVerdunstung As Double = 0.0
        Dim sumEntnahme As Double = 0.0
        Dim sumZufluss As Double = 0.0
        ' Row 1's area is this sum of Groesse_m2 over all elements of the variant.
        For Each el As clsSystemelement In var.SystemelementeListe
            sumAreaElement += el.Groesse_m2
            sumAbfluss += el.Abfluss_m3
            sumGWN += el.GWN_m3
            sumVerdunstung += el.Verdunstung_m3
            sumEntnahme += el.Entnahme_m3
            sumZufluss += el.Zufluss_m3
        Next

        ' ===== Verbleibende Gebietsfläche (Referenzzustand) =====
        Dim remainingArea As Double = var.MissingArea
        Dim niederschlagMM As Double = project.UnbebauterZustand.Niederschlag_mm
        Dim remainAbfluss As Double = 0.0
        Dim remainGWN As Double = 0.0
        Dim remainVerdunstung As Double = 0.0
        Dim remainEntnahme As Double = 0.0
        ' Volume = coefficient × Niederschlag_mm × area / 1000, where the division turns mm × m²
        ' into m³. Example: aAbfluss 0.2, 600 mm and 5000 m² give 0.2 × 600 × 5000 / 1000 = 600
        ' m³. With a positive area but a precipitation of 0, the coefficients are still shown
        ' below while all volumes stay 0.0.
        If remainingArea > 0.0 AndAlso niederschlagMM > 0.0 Then
            remainAbfluss = project.UnbebauterZustand.aAbfluss * niederschlagMM * remainingArea / 1000.0
            remainGWN = project.UnbebauterZustand.aGWN * niederschlagMM * remainingArea / 1000.0
            remainVerdunstung = project.UnbebauterZustand.aVerdunstung * niederschlagMM * remainingArea / 1000.0
            remainEntnahme = project.UnbebauterZustand.aEntnahme * niederschlagMM * remainingArea / 1000.0
        End If

        ' Zeile 0: Label setzen, dann Unbebaute-Zustand-Werte (positiv)
        Dim lblRemaining As String = "verbleibende Gebietsfläche (gemäß Referenzzustand)"
        fg_eingabe_summe(0, ColElementTyp) = lblRemaining
        fg_eingabe_summe(0, ColNameElement) = lblRemaining
        fg_eingabe_summe(0, ColElementtypCaption) = lblRemaining
        ' The area is shown even when it is zero or negative, with one decimal; coefficients use
        ' three decimals and volumes one.
        SetSummaryCell(0, "Groesse_m2", String.Format("{0:0.0}", remainingArea))
        If remainingArea > 0.0 Then
            SetSummaryCell(0, "aAbfluss", String.Format("{0:0.000}", project.UnbebauterZustand.aAbfluss))
            SetSummaryCell(0, "aGWN", String.Format("{0:0.000}", project.UnbebauterZustand.aGWN))
            SetSummaryCell(0, "aVerdunstung", String.Format("{0:0.000}", project.UnbebauterZustand.aVerdunstung))
            SetSummaryCell(0, "aEntnahme", String.Format("{0:0.000}", project.UnbebauterZustand.aEntnahme))
            SetSummaryCell(0, "Abfluss_m3", String.Format("{0:0.0}", remainAbfluss))
            SetSummaryCell(0, "GWN_m3", String.Format("{0:0.0}", remainGWN))
            SetSummaryCell(0, "Verdunstung_m3", String.Format("{0:0.0}", remainVerdunstung))
            SetSummaryCell(0, "Entnahme_m3", String.Format("{0:0.0}", remainEntnahme))
        End If

        ' Zeile 1: Summenzeile
        Dim lblSumme As String = ChrW(&H2211) & " Summe"
        ' The Σ label fills the three label columns, in the same way as the label of row 0.
        fg_eingabe_summe(1, ColElementTyp) = lblSumme
        fg_eingabe_summe(1, ColNameElement) = lblSumme
        fg_eingabe_summe(1, ColElementtypCaption) = lblSumme
        ' Only the area comes from the element loop; the coefficients and volumes of row 1 are
        ' read from var.BebauterZustand.
        SetSummaryCell(1, "Groesse_m2", String.Format("{0:0.0}", sumAreaElement))
        ' With no text in FehlerInBerechnung, the results are shown; otherwise row 1 shows error
        ' text in place of the results.
        If var.FehlerInBerechnung = "" Then
            SetSummaryCell(1, "aAbfluss", String.Format("{0:0.000}", var.BebauterZustand.aAbfluss))
                SetSummaryCell(1, "aGWN", String.Format("{0:0.000}", var.BebauterZustand.aGWN))
                SetSummaryCell(1, "aVerdunstung", String.Format("{0:0.000}", var.BebauterZustand.aVerdunstung))
                SetSummaryCell(1, "aEntnahme", String.Format("{0:0.000}", var.BebauterZustand.aEntnahme))

                SetSummaryCell(1, "Zufluss_m3", String.Format("{0:0.0}", var.BebauterZustand.Zufluss_m3))
                SetSummaryCell(1, "Abfluss_m3", String.Format("{0:0.0}", var.BebauterZustand.Abfluss_m3))
                SetSummaryCell(1, "GWN_m3", String.Format("{0:0.0}", var.BebauterZustand.GWN_m3))
                SetSummaryCell(1, "Verdunstung_m3", String.Format("{0:0.0}", var.BebauterZustand.Verdunstung_m3))
                SetSummaryCell(1, "Entnahme_m3", String.Format("{0:0.0}", var.BebauterZustand.Entnahme_m3))
            ' Nur die Beschriftungsspalten mergen, andere Spalten nicht vereinen
            For c As Integer = 0 To fg_eingabe_summe.Cols.Count - 1
                ' An index beyond fg_eingabe's column count is treated as an unnamed column.
                Dim sColName As String = If(c < fg_eingabe.Cols.Count, fg_eingabe.Cols(c).Name, "")
                If sColName = "" OrElse
                   sColName = "ObjektTyp" OrElse
                   sColName = "NameElement" OrElse
                   sColName = "ElementTypCaption" Then
                    fg_eingabe_summe.Cols(c).AllowMerging = True

                Else
                    fg_eingabe_summe.Cols(c).AllowMerging = False
                End If
            Next
        Else
            ' A numeric pattern applied to a string leaves the text unchanged, so these cells
            ' receive the plain message; aEntnahme receives an empty string.
            SetSummaryCell(1, "aAbfluss", String.Format("{0:0.000}", "Fehler in Berechnung"))
            SetSummaryCell(1, "aGWN", String.Format("{0:0.000}", "Fehler In Berechnung"))
            SetSummaryCell(1, "aVerdunstung", String.Format("{0:0.000}", "Fehler in Berechnung"))
            SetSummaryCell(1, "aEntnahme", String.Format("{0:0.000}", ""))

            SetSummaryCell(1, "Zufluss_m3", String.Format("{0:0.0}", "Fehler In Berechnung"))
            SetSummaryCell(1, "Abfluss_m3", String.Format("{0:0.0}", "Fehler In Berechnung"))
            SetSummaryCell(1, "GWN_m3", String.Format("{0:0.0}", "Fehler In Berechnung"))
            SetSummaryCell(1, "Verdunstung_m3", String.Format("{0:0.0}", "Fehler In Berechnung"))
            SetSummaryCell(1, "Entnahme_m3", String.Format("{0:0.0}", "Fehler In Berechnung"))
            ' In this case the result columns may merge as well, so adjacent cells that carry the
            ' same message join into one block; aEntnahme is not in the list and keeps its own
            ' cell.
            For c As Integer = 0 To fg_eingabe_summe.Cols.Count - 1
                Dim colName As String = If(c < fg_eingabe.Cols.Count, fg_eingabe.Cols(c).Name, "")

                Select Case colName
                    Case "", "ObjektTyp", "NameElement", "ElementTypCaption", "aAbfluss", "aGWN", "aVerdunstung", "Zufluss_m3", "Abfluss_m3", "GWN_m3", "Verdunstung_m3", "Entnahme_m3"
                        fg_eingabe_summe.Cols(c).AllowMerging = True

                    Case Else
                        fg_eingabe_summe.Cols(c).AllowMerging = False
                End Select
            Next

        End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setzt eine Zelle im Summenzeilen-Grid.
    ''' </summary>
    Private Sub SetSummaryCell(row As Integer, colName As String, value As Object)
        ' The column is looked up by name in fg_eingabe and written by index in fg_eingabe_summe,
        ' which is correct only while both grids share their column order. A lookup yielding
        ' Nothing skips the cell.
        Dim col = fg_eingabe.Cols(colName)
        If col Is Nothing Then Exit Sub
        fg_eingabe_summe(row, col.Index) = value
    End Sub

    ''' <summary>
    ''' The dialog edits the project's UnbebauterZustand; afterwards the form's base data are
    ''' refreshed from the project, and the results are recalculated.
    ''' </summary>
    Private Sub RibbonButton_basedata_modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_basedata_modify.Click
        Form_Grunddaten.Anzeigen(project.UnbebauterZustand, False)
        SetBaseDataFromProject()
        Calculate()
    End Sub

    Private Sub Change_Current_kf_wert(sender As Object, e As EventArgs) Handles RibbonNumericBox_kf.ValueChanged
        If IsNothing(project) Then Exit Sub
        ' An unchanged value exits early, so setting the box to the current value does not ask the
        ' question again.
        If CDbl(RibbonNumericBox_kf.Value) = CurrentkfWert Then Exit Sub
        ' CurrentkfWert is updated before the question, so answering No keeps the new value as
        ' current without calling ModifykfValues or Calculate.
        CurrentkfWert = CDbl(RibbonNumericBox_kf.Value)

        Dim mrch As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Soll der neue kf-Wert auch für alle Versickerungsanlagen übernommen werden?", MsgBoxStyle.YesNo, "Änderungs Parameterwerte?")
        If mrch <> MsgBoxResult.Yes Then Exit Sub

        ' The new value is applied across every variant in VariantenListe.
        project.ModifykfValues(CurrentkfWert, project.VariantenListe)

        Calculate()

    End Sub


    ''' <summary>
    ''' The variant is found by its displayed title, so the combo texts must match NameVariante and
    ''' be distinct for the right variant to be chosen. clsSystem.CurrentVariante is shared state
    ''' that the parameter dialog handler relies on.
    ''' </summary>
    Private Sub VarianteAuswahl() Handles RibbonComboBox_Variante.SelectedIndexChanged

        ' only for variants listbox
        Dim selectedTitle As String = RibbonComboBox_Variante.SelectedItem.Text
        CurrentVarianteID = project.Variante(selectedTitle).IDVariante
        clsSystem.CurrentVariante = project.Variante(CurrentVarianteID)

        ' reset layout flag for the selected variant
        _isLayoutInitialized = False

        Calculate()
        ' The type list for the ElementTypCaption column is rebuilt after Calculate, for the newly
        ' selected variant.
        fg_eingabe.Cols("ElementTypCaption").ComboList = GetTypenComboString(FlRWB.Fläche)

    End Sub


    Private Sub VarianteUmbenennen() Handles RibbonButton_VariRename.Click
        Dim selectedTitle As String = project.Variante(CurrentVarianteID).NameVariante
        Dim NewName As String = InputBox("Neuer Name der Variante", "WABILA", selectedTitle)
        ' Empty, whitespace-only or unchanged input cancels the rename.
        If String.IsNullOrWhiteSpace(NewName) Then Exit Sub
        If NewName = selectedTitle Then Exit Sub
        ' The item text, the combo text and NameVariante are all updated, so the lookup by title
        ' in VarianteAuswahl still finds the variant.
        RibbonComboBox_Variante.SelectedItem.Text = NewName
        RibbonComboBox_Variante.Text = NewName
        project.Variante(CurrentVarianteID).NameVariante = NewName
        Calculate()
    End Sub


    Private Sub VarianteAdd() Handles RibbonButton_VariAdd.Click
        Dim NameVariante = InputBox("Name der Variante", "WABILA", "")
        If String.IsNullOrWhiteSpace(NameVariante) Then Exit Sub
        Dim newID As Integer = 0
        ' VarianteAdd can hand back a name different from the one entered; the returned name is
        ' what the combo box shows and what later title lookups use.
        NameVariante = project.VarianteAdd(NameVariante, newID)
        RibbonComboBox_Variante.Items.Add(NameVariante)
        RibbonComboBox_Variante.Text = NameVariante
        ' When this changes the index, SelectedIndexChanged runs VarianteAuswahl, which makes the
        ' new variant current.
        RibbonComboBox_Variante.SelectedIndex = RibbonComboBox_Variante.Items.Count - 1
        Calculate()
    End Sub


    Private Sub VarianteDelete() Handles RibbonButton_VariDelete.Click
        ' At least one variant must always remain in the project.
        If RibbonComboBox_Variante.Items.Count = 1 Then
            MsgBox("Das Projekt enthält nur noch eine Variante! Diese kann nicht gelöscht werden!", MsgBoxStyle.Exclamation, "WABILA")
            Exit Sub
        End If
        Dim selectedTitle As String = RibbonComboBox_Variante.SelectedItem.Text
        If MsgBox("Soll die Variante """ & selectedTitle & """ gelöscht werden?", MsgBoxStyle.YesNo, "WABILA") = MsgBoxResult.No Then Exit Sub
        ' The project entry is removed through CurrentVarianteID before the combo item goes. The
        ' first remaining entry is then selected, and through VarianteAuswahl it becomes the
        ' current variant.
        project.VarianteDelete(CurrentVarianteID)
        If Not IsNothing(RibbonComboBox_Variante.SelectedItem) Then RibbonComboBox_Variante.Items.Remove(RibbonComboBox_Variante.SelectedItem)
        If RibbonComboBox_Variante.Items.Count > 0 Then
            RibbonComboBox_Variante.SelectedItem = RibbonComboBox_Variante.Items(0)
            RibbonComboBox_Variante.Text = RibbonComboBox_Variante.SelectedItem.Text
        End If
        Calculate()
    End Sub


    Private Sub VarianteKopieren() Handles RibbonButton_VariCopy.Click
        Dim NameVariante = InputBox("Name der Variante", "WABILA", "")
        If String.IsNullOrWhiteSpace(NameVariante) Then Exit Sub
        ' The current variant is copied; the name returned by VarianteCopy, which may differ from
        ' the input, is added and selected.
        NameVariante = project.VarianteCopy(CurrentVarianteID, NameVariante)
        RibbonComboBox_Variante.Items.Add(NameVariante)
        RibbonComboBox_Variante.SelectedItem = RibbonComboBox_Variante.Items(RibbonComboBox_Variante.Items.Count - 1)
        RibbonComboBox_Variante.Text = NameVariante
        Calculate()
    End Sub


    Private Sub RibbonButton_EIN_Report_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_EIN_Report.Click

        Try
            ' 1. Prüfen, ob ein Projekt geladen ist
            If IsNothing(project) Then
                MsgBox("Kein Projekt geöffnet!", vbExclamation, "Report")
                Exit Sub
            End If

            ' 2. Firmenname aus den Optionen abrufen
            Dim company As String = clsWABILAOptions.settings.company

            ' 3. Demo-Hinweis anhängen, falls aktiv
            If BoLicTimeBased Then
                ' In time-limited mode, the expiry date is appended to the company name handed to
                ' the report.
                company &= " (Demoversion bis " & FinalDate & ")"
            End If

            ' 4. Report-Objekt erstellen
            Dim report As New WABILAReport(
                project,
                company,
                clsWABILAOptions.settings.company_logo,
                C1Chart_Abweichung,
                C1Chart_Bars,
                ternaryBox
            )

            ' 5. Report anzeigen
            report.ShowPreview()

        Catch ex As Exception
            ' Fehlerbehandlung: Zeige eine Fehlermeldung an
            MessageBox.Show("Fehler beim Erstellen des Reports: " & ex.Message, "Report-Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub RibbonButton_Ein_Fehler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_Ein_Fehler.Click
        ' The text comes from project.WarnungenUndFehler, and the form is shown without blocking
        ' the main window.
        Form_Fehlermeldungen.TextBox1.Text = project.WarnungenUndFehler()
        Form_Fehlermeldungen.Show()
    End Sub


    Private Sub RibbonButton_EIN_Parameter_group_modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_EIN_Parameter_group_modify.Click
        Dim elementTyp As String = ""
        Dim parameterName As String = ""
        Dim neuerWert As Double = 0.0
        Dim boChangeForActualVariantOnly As Boolean = True
        ' ModifyParameter fills the ByRef arguments; any non-empty return value cancels the
        ' change.
        Dim mr As String = Form_ModifyParameter.ModifyParameter(elementTyp, parameterName, neuerWert, boChangeForActualVariantOnly)
        If mr <> "" Then Exit Sub

        ' The change applies either to clsSystem.CurrentVariante, which is set when a variant is
        ' selected, or to every variant in VariantenListe.
        If boChangeForActualVariantOnly Then
            clsSystem.CurrentVariante.ModifyParmaeter(elementTyp, parameterName, neuerWert)
        Else
            For Each variante As clsSystemVariante In project.VariantenListe
                variante.ModifyParmaeter(elementTyp, parameterName, neuerWert)
            Next
        End If
        Calculate()

    End Sub


    Private Sub RibbonButton_EIN_File_import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_EIN_File_import.Click
        Dim fdg As New OpenFileDialog
        fdg.Multiselect = False
        fdg.Title = "Auswahl einer txt- oder csv-Datei"
        fdg.Filter = "Textdatei |*.txt| csv-Datei |*.csv| alle Dateien |*.*"
        ' Import and recalculation happen only after OK; the filter offers txt, csv or any file.
        If fdg.ShowDialog = Windows.Forms.DialogResult.OK Then
            clsImportFromtxtFile.Import(fdg.FileName)
            Calculate()
        End If
    End Sub


    Private Sub RibbonButton_EIN_options_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_EIN_options.Click
        Form_Einstellungen.Anzeigen(clsWABILAOptions.settings)
    End Sub


    Private Sub RibbonButton_Ein_Registry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_Ein_Registry.Click
        ' A time-limited licence only shows its expiry date; registration is not checked in that
        ' case.
        If BoLicTimeBased Then
            MsgBox("Dies ist eine zeitlich befristete Version bis zum " & FinalDate, vbOKOnly)
            Exit Sub
        End If

        info_über_WABILA.ShowDialog()

        ' A failed registration switches to demo mode, and answering No clears project and closes
        ' the form. DemoModusIni and DemoModusCheck run afterwards in every branch, applying the
        ' mode and the element limit.
        If Not WABILARegistrierung.WABILA_dt_Registrierung() Then
            IsDemoModus = True
            If MsgBox("WABILA ist nicht registriert! Soll der Demomodus gestartet werden!", vbYesNo, "Keine Lizenz") = MsgBoxResult.No Then
                project = Nothing
                Me.Close()
            End If
        Else
            IsDemoModus = False
        End If
        DemoModusIni()
        ' The element limit is set again for the current variant, as after the start.
        DemoModusCheck()

    End Sub

End Class
