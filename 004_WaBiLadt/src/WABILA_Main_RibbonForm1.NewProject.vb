' Resets the form to a fresh project: creates a new clsSystem, points the current kf value,
' variant and binding source at it, rebuilds the grid and ribbon, empties both charts, then
' recalculates.
Imports WaBiLa_cr
Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

    Private Sub NewProject()
        project = New clsSystem(False)
        Me.CurrentkfWert = Me.project.UnbebauterZustand.kfWert_mmh
        'Variante wählen
        Me.CurrentVarianteID = Me.project.VariantenListe(0).IDVariante
        ' Datenquelle
        Me.BindingSource_unbebauterZustand.DataSource = project.UnbebauterZustand
        'Set BaseData
        SetBaseDataFromProject()
        'Grid aufbauen
        _isLayoutInitialized = False
        RefreshUI()

        'Combobox mit Flächentypen füllen
        With Me.fg_eingabe.Cols("ElementTypCaption")
            .ComboList = WaBiLa_cr.Definitionen.GetTypenComboString(WaBiLa_cr.Definitionen.FlRWB.Fläche)
        End With

        ' Varianten Ribbon
        RibbonComboBox_Variante.Items.Clear()
        ' Only the first variant is listed, replacing any left from the previous project.
        RibbonComboBox_Variante.Items.Add(Me.project.VariantenListe(0).NameVariante)
        RibbonComboBox_Variante.Text = Me.project.VariantenListe(0).NameVariante

        'Diagramme leeren
        Me.C1Chart_Bars.ChartGroups.Group0.ChartData.SeriesList.Clear()
        ' The bar chart loses its series entirely, while the deviation chart keeps its series and
        ' only empties their X and Y data and its axis labels.
        For Each series As C1.Win.C1Chart.ChartDataSeries In Me.C1Chart_Abweichung.ChartGroups.Group0.ChartData.SeriesList
            series.Y.Clear()
            series.X.Clear()
        Next
        Me.C1Chart_Abweichung.ChartArea.AxisX.ValueLabels.Clear()

        'Berechne
        Me.Calculate()
    End Sub

End Class
