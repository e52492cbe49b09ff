' Connects the main form's element grid, ribbon buttons and charts to the system elements of the
' current variant, project.Variante(CurrentVarianteID). The add, delete, insert and parameter
' handlers change that variant's SystemelementeListe and then call Calculate. RefreshUI rebinds
' the grid to the variant, rebuilds the Parameter column and the per-row cell styles, sets which
' columns are visible and editable, orders the columns on the first call only, and then reapplies
' the demo limit. Grid row 0 is the header, so the handlers map grid row n to list element n-1.
' GenerateGrafiken fills both charts and the ternary box from all variants and returns an error
' text, which is empty on success.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports C1.Win.Ribbon

Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

    '=============================================================
    Public Shared IsDemoModus As Boolean

    ''' <summary>
    ''' Makes exactly the named columns editable and locks every other column, so each call must
    ''' pass the complete editable set. Matching uses the column Name and is case-sensitive.
    ''' </summary>
    Private Sub AllowEditing(FieldNames() As String)
        With fg_eingabe
            For i = 0 To .Cols.Count - 1
                .Cols(i).AllowEditing = FieldNames.Contains(.Cols(i).Name)

            Next
        End With
    End Sub

    ''' <summary>
    ''' Shows only the named columns and hides every other one. Column 0 is then forced visible
    ''' again, because it is the fixed column and never appears in the lists.
    ''' </summary>
    Private Sub Fg_Col_visible(FieldNames() As String)
        With fg_eingabe
            For i = 0 To .Cols.Count - 1
                .Cols(i).Visible = FieldNames.Contains(.Cols(i).Name)

            Next
            .Cols(0).Visible = True
        End With
    End Sub

    ''' <summary>
    ''' The ribbon button and the context-menu item share this handler. Both append a new element at
    ''' the end of the current variant's list and then recalculate.
    ''' </summary>
    Private Sub ToolStripMenuItem_FlächeAdd_Click(sender As Object, e As EventArgs) Handles RibbonButton_ElementAdd.Click, ToolStripMenuItem_FlächeAdd.Click
        project.Variante(CurrentVarianteID).SystemelementeListe.AddNew()
        Calculate()
    End Sub

    Private Sub ToolStripMenuItem_FlächeDelete_Click(sender As Object, e As EventArgs) Handles RibbonButton_ElementDelete.Click, ToolStripMenuItem_FlächeDelete.Click
        ' Only a single-row selection deletes, so a multi-row selection removes nothing.
        If Not fg_eingabe.Selection.IsSingleRow Then Exit Sub
        ' Grid row r1 shows element r1-1. With 3 elements, grid row 3 removes index 2, while the
        ' header (-1) and the add-new row (index 3 = Count) are rejected on the next line.
        Dim rowid As Integer = fg_eingabe.Selection.r1 - 1
        If rowid < 0 OrElse rowid >= project.Variante(CurrentVarianteID).SystemelementeListe.Count Then Exit Sub
        project.Variante(CurrentVarianteID).SystemelementeListe.RemoveAt(rowid)
        Calculate()
    End Sub
    Private Sub ToolStripMenuItem_insert_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_insert.Click
        ' Inserting at list index r2 places the new element directly below the last selected grid
        ' row, because grid row n shows element n-1. The add-new row and no selection are ignored.
        If fg_eingabe.Selection.r2 < 0 OrElse fg_eingabe.Selection.r2 > project.Variante(CurrentVarianteID).SystemelementeListe.Count Then Exit Sub
        ' Example: with 3 elements and grid row 2 selected, r2 is 2, so the new element takes list
        ' index 2 and appears in grid row 3. Selecting the last row (r2 = 3) appends it.
        project.Variante(CurrentVarianteID).SystemelementeListe.Insert(fg_eingabe.Selection.r2, New WaBiLa_cr.clsSystemelement)
        Calculate()
    End Sub


    '============================================================
    Private Sub fg_Eingabe_CellChanged(sender As Object, e As RowColEventArgs)
        Try
            ' AllowCellChanges is a form-level switch. While it is False, cell changes pass
            ' through without recalculation.
            If Not AllowCellChanges Then Exit Sub
            If IsNothing(project) Then Exit Sub
            Dim ColName As String = fg_eingabe.Cols.Item(e.Col).Name
            Dim ListOfColNamesToCheck = {
                "NameElement",
                "Groesse_m2",
                "ElementTypCaption",
                "EntwaessertInName",
                "ObjektTyp"}
            ' Only edits to the name, size, type, drainage target and object type recalculate.
            ' Edits in any other column, such as the result columns, do not trigger Calculate.
            If ListOfColNamesToCheck.Contains(ColName) Then
                Calculate()
            End If
        Catch ex As Exception

        End Try
    End Sub
    '============================================================
    Private Sub fg_eingabe_BeforeEdit(sender As Object, e As RowColEventArgs)

        ' The header row and negative columns have no element behind them.
        If e.Row < 1 OrElse e.Col < 0 Then Exit Sub
        Dim iSystemElement As Integer = e.Row - 1
        ' The add-new row maps to index Count and is left editable.
        If iSystemElement >= project.Variante(CurrentVarianteID).SystemelementeListe.Count Then Exit Sub

        ' Size cells of elements whose IsGroesse_null is set are locked by cancelling the edit.
        ' This matches the disabled size field in ParameterÄndern.
        If fg_eingabe.Cols.Item(e.Col).Name = "Groesse_m2" Then
            If project.Variante(CurrentVarianteID).SystemelementeListe(iSystemElement).IsGroesse_null Then
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub fg_Eingabe_CellButtonClick(sender As Object, e As RowColEventArgs) Handles fg_eingabe.CellButtonClick
        ' The ellipsis button of the Parameter column, set up in RefreshUI, opens the editor for
        ' element Row-1.
        ParameterÄndern(e.Row - 1)
    End Sub


    '============================================================
    Private Sub RibbonButton_ParameterEdit_Click(sender As Object, e As EventArgs) Handles RibbonButton_elementEdit.Click
        ' Uses the top row of the selection. The header and the add-new row are rejected, as in
        ' the delete handler.
        Dim iSystemElement As Integer = fg_eingabe.Selection.r1 - 1
        If iSystemElement < 0 OrElse iSystemElement >= project.Variante(CurrentVarianteID).SystemelementeListe.Count Then Exit Sub
        ParameterÄndern(iSystemElement)

    End Sub
    '============================================================
    Private Sub ParameterÄndern(IDElement As Integer)
        ' In demo mode no dialog opens, and Calculate is not reached either.
        If IsDemoModus Then Exit Sub
        Dim SystemElement As WaBiLa_cr.clsSystemelement = project.Variante(CurrentVarianteID).SystemelementeListe(IDElement)
        ' Green-area element types use the vegetation form, with every input group enabled except
        ' the water-balance group. All other types use the generic parameter grid dialog.
        If WaBiLa_cr.Definitionen.GruenflaechenTypen.Contains(SystemElement.ElementTyp) Then
            With Form_ParameterVegetation
                .InputGroupHeader_basedata.Enabled = True
                .InputGroupHeader_klima.Enabled = True
                .InputGroupHeader_Boden.Enabled = True
                .InputGroupHeader_Lage.Enabled = True
                .InputGroupHeader_Bewaesserung.Enabled = True
                .InputGroupHeader_Flaechenanteile.Enabled = True
                .InputGroupHeader_Wasserbilanz.Enabled = False
                .ParameterVegetationModify(SystemElement)
            End With
        Else
            With ParameterEingabe
                ' The element itself is the data source, so values edited in the dialog are bound
                ' directly to this list entry.
                .ClsSystemelementBindingSource.DataSource = SystemElement
                ' The caption, limit, recommended-value and message columns are made read-only
                ' every time the dialog opens.
                .C1FlexGrid_Parameter.Cols.Item("Caption").AllowEditing = False
                .C1FlexGrid_Parameter.Cols.Item("Min").AllowEditing = False
                .C1FlexGrid_Parameter.Cols.Item("Max").AllowEditing = False
                .C1FlexGrid_Parameter.Cols.Item("Empfohlenerwert").AllowEditing = False
                .C1FlexGrid_Parameter.Cols.Item("Meldung").AllowEditing = False
                ' For elements with IsGroesse_null, the size field is both disabled and read-only.
                ' This is the same rule fg_eingabe_BeforeEdit applies in the grid.
                .num_Groesse.Enabled = Not SystemElement.IsGroesse_null
                .num_Groesse.ReadOnly = SystemElement.IsGroesse_null
                ' ShowDialog blocks until the dialog closes. ResetCurrentItem then refreshes the
                ' binding with the element's final values.
                .ShowDialog()
                .ClsSystemelementBindingSource.ResetCurrentItem()
            End With
        End If
        ' Recalculates after either dialog, whether or not anything changed.
        Calculate()


    End Sub
    '============================================================
    Private Sub DemoModusIni()
        Try
            ' Every assignment here uses Not IsDemoModus, so the same call disables or hides the
            ' file, variant, help and option commands in demo mode and restores them otherwise.
            RibbonButton_New.Enabled = Not IsDemoModus
            RibbonButton_open.Enabled = Not IsDemoModus
            RibbonButton_save.Enabled = Not IsDemoModus
            RibbonButton_saveAs.Enabled = Not IsDemoModus
            If IsDemoModus Then
                ' Each call in demo mode adds one more hint label to the recent-files menu.
                Dim DemoLabel As New RibbonLabel With {.Text = "(nicht verfügbar im Demomodus)"}
                RibbonMenu_openlast.Items.Add(DemoLabel)
            End If
            RibbonButton_EIN_A1022.Visible = Not IsDemoModus
            RibbonButton_EIN_A1024.Visible = Not IsDemoModus
            RibbonButton_Ein_Fehler.Visible = Not IsDemoModus
            RibbonButton_EIN_Handbuch.Visible = Not IsDemoModus
            RibbonButton_EIN_options.Visible = Not IsDemoModus
            RibbonGroup_Parameter.Visible = Not IsDemoModus
            RibbonButton_basedata_modify.Enabled = Not IsDemoModus
            RibbonComboBox_Variante.Enabled = Not IsDemoModus
            RibbonButton_VariRename.Enabled = Not IsDemoModus
            RibbonButton_VariAdd.Enabled = Not IsDemoModus
            RibbonButton_VariDelete.Enabled = Not IsDemoModus
            RibbonButton_VariCopy.Enabled = Not IsDemoModus
            '--------------------------------------
            ToolStripMenuItem_insert.Enabled = Not IsDemoModus
            ToolStripMenuItem_FlächeAdd.Enabled = Not IsDemoModus
            ' Adding elements is switched off here. DemoModusCheck re-enables it while the variant
            ' has fewer than five elements.
            fg_eingabe.AllowAddNew = Not IsDemoModus
        Catch ex As Exception

        End Try

    End Sub
    '============================================================
    Private Sub DemoModusCheck()
        ' Outside demo mode, the controls keep the state DemoModusIni gave them.
        If Not IsDemoModus Then Exit Sub
        ' With 4 elements all add paths stay open, so the fifth element can still be added. From 5
        ' elements on, the ribbon button is hidden and the menu items and the new-row are
        ' disabled, which caps the demo at five elements.
        If WaBiLa_cr.clsSystem.CurrentVariante.SystemelementeListe.Count < 5 Then
            RibbonButton_ElementAdd.Visible = True
            ToolStripMenuItem_insert.Enabled = True
            ToolStripMenuItem_FlächeAdd.Enabled = True
            fg_eingabe.AllowAddNew = True
        Else
            RibbonButton_ElementAdd.Visible = False
            ToolStripMenuItem_insert.Enabled = False
            ToolStripMenuItem_FlächeAdd.Enabled = False
            fg_eingabe.AllowAddNew = False
        End If
    End Sub
    '============================================================
    Public Shared Sub SetAbwLabels(chart As C1.Win.C1Chart.C1Chart)
        ' Rebuilds the labels from scratch for every point of every series in group 0, so old
        ' labels never pile up.
        chart.ChartLabels.LabelsCollection.Clear()
        Dim angled As Boolean = True
        ' When the first series has three or more points, the labels are rotated by 270 degrees.
        ' With one or two points the text stays horizontal.
        If chart.ChartGroups.Group0.ChartData.SeriesList(0).PointData.Length < 3 Then angled = False

        For d = 0 To chart.ChartGroups.Group0.ChartData.SeriesList.Count - 1
            For p = 0 To chart.ChartGroups.Group0.ChartData.SeriesList(d).PointData.Length - 1

                Dim cl As C1.Win.C1Chart.Label = chart.ChartLabels.LabelsCollection.AddNewLabel()
                With cl
                    ' The text is the Y value with two decimals in the current culture, for
                    ' example 12.345 becomes 12.35. The label is attached to that same data point.
                    Dim y As Double = CDbl(chart.ChartGroups.Group0.ChartData.SeriesList(d).Y(p))
                    .Text = FormatNumber(y, 2)
                    .AttachMethodData.GroupIndex = 0
                    .AttachMethodData.SeriesIndex = d
                    .AttachMethodData.PointIndex = p
                    .AttachMethod = C1.Win.C1Chart.AttachMethodEnum.DataIndexY
                    .AttachMethodData.Y = y
                    ' Positive values put the label above the point, while zero and negative
                    ' values put it below.
                    If y > 0 Then .Compass = C1.Win.C1Chart.LabelCompassEnum.North Else .Compass = C1.Win.C1Chart.LabelCompassEnum.South
                    .Style.BackColor = Color.White
                    .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid
                    If angled Then .Style.Rotation = C1.Win.C1Chart.RotationEnum.Rotate270 Else .Style.Rotation = C1.Win.C1Chart.RotationEnum.Rotate0
                    .Offset = 0
                    .Visible = True
                End With
            Next
        Next
    End Sub

    '============================================================
    Private Sub RefreshUI()
        Try
            With fg_eingabe
                'Binding to fg_Eingabe
                BindingSource_System.DataSource = project.Variante(CurrentVarianteID)
                ' The grid is rebound on every refresh. The unbound Parameter column is then
                ' looked up by name and inserted only if it is missing, so repeated refreshes add
                ' no duplicates.
                BindingSource_System.ResetCurrentItem()
                .SetDataBinding(BindingSource_System, "")

                Dim OKPara As Boolean = False
                For i = 0 To .Cols.Count - 1 'Parameter-Spalte einfügen
                    If .Cols(i).Name = "Paras" Then
                        OKPara = True
                        Exit For

                    End If
                Next
                If Not OKPara Then
                    ' Inserted at index 6. SetColumnOrder also puts it at 6 (list index 5 plus one
                    ' for the fixed column).
                    Dim c As Column = .Cols.Insert(6)
                    ' The ComboList "|..." gives the cells an ellipsis button, whose click reaches
                    ' fg_Eingabe_CellButtonClick.
                    c.ComboList = "|..."
                    c.Caption = "Parameter"
                    c.Name = "Paras"
                    c.AllowEditing = False
                End If
                '-----------------------------------------------
                BindingSource_unbebauterZustand.ResetCurrentItem()
                '-----------------------------------------------
                BindingSource_Bilanz_Bebaut.DataSource = project.Variante(CurrentVarianteID).BebauterZustand
                BindingSource_Bilanz_Bebaut.ResetCurrentItem()
                '-----------------------------------------------
                '------------Einbau Entwässert in Feld

                If IsNothing(project) Then Exit Sub
                ' Column positions are looked up by name on every refresh, because rebinding and
                ' SetColumnOrder can move columns. A value stays -1 if its column is not found.
                Dim ColumnNumberElementTyp As Integer = -1
                Dim ColumnNumberEntwIn As Integer = -1

                For i = 0 To .Cols.Count - 1
                    If .Cols(i).Name = "ElementTypCaption" Then
                        ColumnNumberElementTyp = i
                    ElseIf .Cols(i).Name = "EntwaessertInName" Then
                        ColumnNumberEntwIn = i
                    End If
                Next

                ' Indexed by grid row, so entry 0 (the header row) stays unused. The loop below
                ' covers the element rows, with or without the new-row (demo limit).
                ReDim CSEntInItem(project.Variante(CurrentVarianteID).SystemelementeListe.Count)

                ' The name, size, type, parameter and drainage columns plus unbebauterZustand_Name
                ' become editable, and every result column is locked.
                AllowEditing({"ObjektTyp",
                              "NameElement",
                                  "Groesse_m2",
                                  "ElementTypCaption",
                                  "Paras",
                                  "EntwaessertInName",
                                  "unbebauterZustand_Name"})


                '============ Einzele Items FlächenArt / Maßnahmen verfärben und formatieren
                For Row = 1 To project.Variante(CurrentVarianteID).SystemelementeListe.Count
                    If Row - 1 < project.Variante(CurrentVarianteID).SystemelementeListe.Count Then
                        Dim SElement As WaBiLa_cr.clsSystemelement = project.Variante(CurrentVarianteID).SystemelementeListe(Row - 1)
                        ' Area elements and measure elements get different row styles and
                        ' different styles for the type cell.
                        If SElement.ObjektTyp = WaBiLa_cr.Definitionen.FlRWB.Fläche Then
                            .SetCellStyle(Row, ColumnNumberElementTyp, CSFlaecheItems)
                            .Rows(Row).Style = CSFlaecheRow
                        Else
                            .SetCellStyle(Row, ColumnNumberElementTyp, CSMassnahmeItems)
                            .Rows(Row).Style = CSMassnahmeRow
                        End If
                    End If

                    'entwaessertInName
                    Dim ComBoListStr As String = project.Variante(CurrentVarianteID).SystemelementeListe(Row - 1).Entwaesserungsoptionen
                    ' The drainage options always start with "Ableitung". For example, "A|B"
                    ' becomes "Ableitung|A|B", and an empty string becomes just "Ableitung".
                    If ComBoListStr = "" Then
                        ComBoListStr = "Ableitung"
                    Else
                        ComBoListStr = "Ableitung|" & ComBoListStr
                    End If
                    ' There is one named style per element ID, for example "entwaessertIn7" for ID
                    ' 7, so each row keeps its own drop-down list. Existing styles are reused, so
                    ' repeated refreshes do not add the same key again.
                    Dim StyleKey_EntwIn As String = "entwaessertIn" & CStr(project.Variante(CurrentVarianteID).SystemelementeListe(Row - 1).ID)
                    If .Styles.Contains(StyleKey_EntwIn) Then
                        CSEntInItem(Row) = .Styles(StyleKey_EntwIn)
                    Else
                        CSEntInItem(Row) = .Styles.Add(StyleKey_EntwIn)
                    End If
                    ' The ComboList is overwritten on every refresh, so the drop-down follows
                    ' changes to an element's options.
                    CSEntInItem(Row).ComboList = ComBoListStr 'Options
                    .SetCellStyle(Row, ColumnNumberEntwIn, CSEntInItem(Row))

                Next

                ' Only the input and result columns stay visible, and every other bound column is
                ' hidden.
                Fg_Col_visible({
                                  "ObjektTyp",
                                  "NameElement",
                                  "Groesse_m2",
                                  "ElementTypCaption",
                                  "Paras",
                                  "EntwaessertInName",
                                  "Fehlermeldung",
                                  "aAbfluss",
                                  "aGWN",
                                  "aVerdunstung",
                                  "aEntnahme",
                                  "Zufluss_m3",
                                  "Abfluss_m3",
                                  "GWN_m3",
                                  "Verdunstung_m3",
                                  "Entnahme_m3"
                                  })
                ' Shares show three decimals (0.4567 becomes 0.457), and the volume columns below
                ' show one decimal.
                .Cols.Item("aAbfluss").Format = "0.000"
                .Cols.Item("aGWN").Format = "0.000"
                .Cols.Item("aEntnahme").Format = "0.000"
                .Cols.Item("aVerdunstung").Format = "0.000"

                .Cols.Item("Zufluss_m3").Format = "0.0"
                .Cols.Item("Abfluss_m3").Format = "0.0"
                .Cols.Item("Verdunstung_m3").Format = "0.0"
                .Cols.Item("GWN_m3").Format = "0.0"
                .Cols.Item("Entnahme_m3").Format = "0.0"

                ' Auto-sizing runs after the formats are set, so the widths fit the formatted
                ' text.
                .AutoSizeCols()

            End With

            'Setup for Fixed Col
            SetupFixedColumn()
            ' The column order is applied only on the first refresh. Later refreshes keep the
            ' grid's current order.
            If Not _isLayoutInitialized Then
                SetColumnOrder()
                _isLayoutInitialized = True
            End If
            UpdateSummaryGrid()
            ' DemoModusCheck runs last, so the demo cap follows the list size after each refresh.
            DemoModusCheck()
        Catch ex As Exception
            ' Errors are passed to clsSystem.AddError instead of being shown. The steps after the
            ' failing one are skipped.
            WaBiLa_cr.clsSystem.AddError(ex)
        End Try

    End Sub
    '============================================================
    ''' <summary>
    ''' Reihenfolge der Spalten einstellen
    ''' </summary>
    Private Sub SetColumnOrder()
        Try
            With fg_eingabe

                ' Neue gewünschte Reihenfolge als Array
                Dim columnOrder As String() = {
                    "ObjektTyp",                ' Index 0
                    "NameElement",              ' Index 1
                    "ElementTypCaption",        ' Index 2
                    "Groesse_m2",               ' Index 3
                    "EntwaessertInName",        ' Index 4
                    "Paras",                    ' Index 5
                    "aAbfluss",
                    "aGWN",
                    "aVerdunstung",
                    "aEntnahme",
                    "Zufluss_m3",
                    "Abfluss_m3",
                    "GWN_m3",
                    "Verdunstung_m3",
                    "Entnahme_m3",
                    "Fehlermeldung"              ' Index 15
                                  }
                ' Setzen der Spalten-Reihenfolge
                For i As Integer = 0 To columnOrder.Length - 1
                    ' The moves run in list order, so column i lands at i+1 before column i+1 is
                    ' handled. A move from a higher index shifts only the columns at or after the
                    ' target, so columns already placed stay put. For example, Paras at 9 moved to
                    ' 6 shifts the old columns 6 to 8 one place right.
                    Dim columnName As String = columnOrder(i)
                    Dim column As C1.Win.C1FlexGrid.Column = .Cols(columnName)
                    ' Names that are not present in the grid are skipped.
                    If column IsNot Nothing Then
                        Dim currentIndex As Integer = column.Index
                        Dim desiredIndex As Integer = i + 1 ' +1 für Fixed Column
                        If currentIndex <> desiredIndex Then
                            .Cols.Move(currentIndex, desiredIndex)
                        End If
                    End If
                Next

            End With
        Catch ex As Exception
            ' Unlike RefreshUI, failures here are shown to the user in a message box.
            MessageBox.Show("Fehler beim Setzen der Spaltenreihenfolge: " & ex.Message)
        End Try

    End Sub
    '============================================================
    Public Shared Function GenerateGrafiken(ByRef chartAbweichung As C1.Win.C1Chart.C1Chart, ByRef chartBar As C1.Win.C1Chart.C1Chart, WABILAProjekt As WaBiLa_cr.clsSystem) As String
        Dim ErrorString As String
        Try
            ' Each array holds one value per variant in list order, so index k of every array
            ' belongs to variant k, which is plotted at X = k+1.
            Dim WBsumme() As Double = WABILAProjekt.VariantenListe.Select(Function(x) x.WBsumme_mm).ToArray
            Dim aAbflusssumme() As Double = WABILAProjekt.VariantenListe.Select(Function(x) x.aAbflusssumme).ToArray
            Dim windex() As Double = WABILAProjekt.VariantenListe.Select(Function(x) x.windex).ToArray

            ' The X positions are 1 to N, for example 1, 2 and 3 for three variants. These match
            ' the value labels added at i+1 below.
            Dim ListX As New List(Of Integer)
            For i = 1 To WABILAProjekt.VariantenListe.Count
                ListX.Add(i)
            Next

            ' The deviation chart must already hold three series in group 0. They receive
            ' WBsumme_mm, windex and aAbflusssumme, each with its own fixed colour.
            With chartAbweichung.ChartGroups.Group0.ChartData
                .SeriesList(0).X.CopyDataIn(ListX.ToArray)
                .SeriesList(0).Y.CopyDataIn(WBsumme)
                .SeriesList(0).FillStyle.Color1 = Color.FromArgb(65, 135, 246)
                .SeriesList(0).FillStyle.Color2 = Color.FromArgb(65, 135, 246)
                '
                .SeriesList(1).X.CopyDataIn(ListX.ToArray)
                .SeriesList(1).Y.CopyDataIn(windex)
                .SeriesList(1).FillStyle.Color1 = Color.FromArgb(245, 164, 27)
                .SeriesList(1).FillStyle.Color2 = Color.FromArgb(245, 164, 27)
                '
                .SeriesList(2).X.CopyDataIn(ListX.ToArray)
                .SeriesList(2).Y.CopyDataIn(aAbflusssumme)
                .SeriesList(2).FillStyle.Color1 = Color.FromArgb(9, 183, 126)
                .SeriesList(2).FillStyle.Color2 = Color.FromArgb(9, 183, 126)
            End With
            chartAbweichung.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
            chartAbweichung.ChartArea.AxisX.ValueLabels.Clear()
            For i = 0 To WABILAProjekt.VariantenListe.Count - 1
                chartAbweichung.ChartArea.AxisX.ValueLabels.Add(i + 1, WABILAProjekt.VariantenListe(i).Label)
            Next
            'Label Values on Top
            SetAbwLabels(chartAbweichung)

            '############################################
            chartBar.ChartGroups.Group0.ChartData.SeriesList.Clear()
            chartBar.ColorGeneration = C1.Win.C1Chart.ColorGeneration.ApplicationDefault
            chartBar.ColorGeneration = C1.Win.C1Chart.ColorGeneration.ComponentOne

            ' There are three categories at X 1, 2 and 3, holding Abfluss_mm, GWN_mm and
            ' Verdunstung_mm in that order.
            Dim xarr() As Double = {1, 2, 3}

            Dim yarr() As Double = {WABILAProjekt.UnbebauterZustand.Abfluss_mm, WABILAProjekt.UnbebauterZustand.GWN_mm, WABILAProjekt.UnbebauterZustand.Verdunstung_mm}
            ' The reference series comes from UnbebauterZustand and uses colour index -1.
            Dim cs1 As C1.Win.C1Chart.ChartDataSeries = chartBar.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
            cs1.Label = "Referenz"
            cs1.X.CopyDataIn(xarr)
            cs1.Y.CopyDataIn(yarr)
            cs1.FillStyle.Color1 = TernaryPictureBox.GetColorFromIndex(-1)
            cs1.FillStyle.Color2 = TernaryPictureBox.GetColorFromIndex(-1)
            With WABILAProjekt.UnbebauterZustand
                ' The shares are turned into percentages, so 0.25 becomes 25. The ternary box is
                ' reached through the default form instance.
                My.Forms.WABILA_Main_RibbonForm1.ternaryBox.SetTargetPoint(.aAbfluss * 100, .aGWN * 100, .aVerdunstung * 100)
            End With
            ' The old points are cleared first, so the loop leaves exactly one point per variant.
            My.Forms.WABILA_Main_RibbonForm1.ternaryBox.ClearDataPoints()

            yarr = {0.0, 0.0, 0.0}
            Dim iColor As Integer = 0
            For Each var In WABILAProjekt.VariantenListe
                yarr(0) = var.BebauterZustand.Abfluss_mm
                yarr(1) = var.BebauterZustand.GWN_mm
                yarr(2) = var.BebauterZustand.Verdunstung_mm
                cs1 = chartBar.ChartGroups.Group0.ChartData.SeriesList.AddNewSeries
                cs1.Label = var.Label
                cs1.X.CopyDataIn(xarr)
                cs1.Y.CopyDataIn(yarr)
                ' Variants get colour indexes 0, 1, 2 and so on in list order.
                cs1.FillStyle.Color1 = TernaryPictureBox.GetColorFromIndex(iColor)
                cs1.FillStyle.Color2 = TernaryPictureBox.GetColorFromIndex(iColor)
                iColor = iColor + 1
                ' The same array is refilled with the built state's shares as percentages and
                ' passed to AddDataPoint for the ternary box.
                yarr(0) = var.BebauterZustand.aAbfluss * 100
                yarr(1) = var.BebauterZustand.aGWN * 100
                yarr(2) = var.BebauterZustand.aVerdunstung * 100
                My.Forms.WABILA_Main_RibbonForm1.ternaryBox.AddDataPoint(yarr(0), yarr(1), yarr(2), var.Label)
            Next

            ' An empty string signals success.
            ErrorString = ""
        Catch ex As Exception
            WaBiLa_cr.clsSystem.AddError(ex)
            ' On failure the error is logged and its full text is returned to the caller.
            ErrorString = ex.ToString
        End Try

        Return ErrorString
    End Function
    '============================================================

End Class
