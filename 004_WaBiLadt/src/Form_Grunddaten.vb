''' <summary>
''' A dialog for viewing and editing the inputs and results of a clsUnbebauterZustand object,
''' together with the project name held on the main ribbon form. Anzeigen loads the object into the
''' controls through SetControlValues and then shows the form modally. While the form is open, each
''' committed numeric edit, combo selection or radio switch writes the controls back into the
''' object, calls CalculateAufteilungsfaktoren, and redraws every control from the recalculated
''' object. The isUpdating and docalculation flags are shared by all handlers, so that controls
''' filled by code do not start another recalculation.
''' </summary>
Public Class Form_Grunddaten

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InputNumericBox_Flaeche.Minimum = 0
        ' The limits are set before any value is loaded. The P and ETp limits come from the
        ' Definitionen constants, while the other limits are fixed numbers.
        InputNumericBox_Flaeche.Maximum = 100000000

        InputNumericBox_kf.Minimum = 0
        InputNumericBox_kf.Maximum = 10000

        InputNumericBox_Pmm.Minimum = WaBiLa_cr.Definitionen.DefaultP_Min
        InputNumericBox_Pmm.Maximum = WaBiLa_cr.Definitionen.DefaultP_Max
        InputNumericBox_ETpmm.Minimum = WaBiLa_cr.Definitionen.DefaultETp_Min
        InputNumericBox_ETpmm.Maximum = WaBiLa_cr.Definitionen.DefaultETp_Max


        InputNumericBox_RDmm.Minimum = 0
        InputNumericBox_RDmm.Maximum = 2000
        InputNumericBox_GWNmm.Minimum = 0
        InputNumericBox_GWNmm.Maximum = 2000
        InputNumericBox_ETamm.Minimum = 0
        InputNumericBox_ETamm.Maximum = 2000

        ' The three fraction boxes allow values from 0 to 1 in steps of 0.05. For example, 0.35
        ' stepped up twice becomes 0.45.
        InputNumericBox_a.Minimum = 0
        InputNumericBox_a.Maximum = 1
        InputNumericBox_a.Increment = 0.05D
        InputNumericBox_g.Minimum = 0
        InputNumericBox_g.Maximum = 1
        InputNumericBox_g.Increment = 0.05D
        InputNumericBox_v.Minimum = 0
        InputNumericBox_v.Maximum = 1
        InputNumericBox_v.Increment = 0.05D

        ' The combo lists are refilled from the GWNeu lists. SetControlValues sets each combo's
        ' Text to a description stored in the object, and ReadControlsAndCalculate writes the Text
        ' back unchanged.
        InputComboBox_Boden.Items.Clear()
        For Each namen As String In WaBiLa_cr.GWNeu.Boden
            InputComboBox_Boden.Items.AddText(namen)
        Next
        InputComboBox_Gefaelle.Items.Clear()
        For Each namen As String In WaBiLa_cr.GWNeu.ReliefGefaelleProzent
            InputComboBox_Gefaelle.Items.AddText(namen)
        Next
        InputComboBox_GWFlurabstand.Items.Clear()
        For Each namen As String In WaBiLa_cr.GWNeu.GWFlurabstand
            InputComboBox_GWFlurabstand.Items.AddText(namen)
        Next

        ' With Break set to None, the next panel element stays on the same row as the label.
        InputLabel_GWFlurabstand.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_gelaendeneigung.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_boden.Break = C1.Win.C1InputPanel.BreakType.None


        InputLabel_P.Break = C1.Win.C1InputPanel.BreakType.None
        InputNumericBox_Pmm.Width = 100
        InputLabel_ETP.Break = C1.Win.C1InputPanel.BreakType.None

        InputLabel_EZG.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_kfWert.Break = C1.Win.C1InputPanel.BreakType.None


        InputLabel_Eingabe.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_RD.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_GWN.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_ETa.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_a.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_g.Break = C1.Win.C1InputPanel.BreakType.None
        InputLabel_v.Break = C1.Win.C1InputPanel.BreakType.None

    End Sub

    ''' <summary>
    ''' Stays False until Anzeigen has finished loading the controls, so change events raised during
    ''' loading are ignored.
    ''' </summary>
    Private docalculation As Boolean = False
    Private naturlicherZustand As WaBiLa_cr.Flaechen.clsUnbebauterZustand
    ''' <summary>
    ''' Set to True while code is writing to the controls or recalculating, so that the change
    ''' events this raises return at once.
    ''' </summary>
    Private isUpdating As Boolean = False
    Private previousBerechnungsMethode As WaBiLa_cr.Definitionen.BerechnungUnbebauterZustand
    ''' <summary>
    ''' Keeps the radio choice between calls to Anzeigen on the same form instance.
    ''' </summary>
    Private UseAufteilungswerteEingabe As Boolean = True

    ''' <summary>
    ''' Edits are written into the referenced object while the dialog is open. After closing, the
    ''' object is handed back through the ByRef parameter and the project name is taken from the
    ''' text box.
    ''' </summary>
    Public Sub Anzeigen(ByRef _naturlicherZustand As WaBiLa_cr.Flaechen.clsUnbebauterZustand, ByVal useExpertModus As Boolean)
        docalculation = False
        isUpdating = True
        naturlicherZustand = _naturlicherZustand
        previousBerechnungsMethode = naturlicherZustand.BerechnungsMethodeBilanz
        ' Must be set before SetControlValues, because that method reads the mm radio button to
        ' decide which boxes to enable.
        InputRadioButton_agv.Checked = UseAufteilungswerteEingabe
        SetControlValues()
        isUpdating = False
        docalculation = True

        ' Blocks until the dialog closes. Every recalculation has already been applied to
        ' naturlicherZustand by then.
        ShowDialog()
        UseAufteilungswerteEingabe = InputRadioButton_agv.Checked
        _naturlicherZustand = naturlicherZustand

        WaBiLa_dt.WABILA_Main_RibbonForm1.project.Name = InputTextBox_Projekt.Text

    End Sub
    Private Sub SetControlValues()
        ' The previous flag value is restored in Finally. When this is called from inside a
        ' handler, isUpdating therefore stays True until the handler's own Finally resets it.
        Dim isupdating_saved As Boolean = isUpdating
        isUpdating = True

        InputTextBox_Projekt.Text = WaBiLa_dt.WABILA_Main_RibbonForm1.project.Name

        Try
            With naturlicherZustand

                ' The object's values are converted with CDec because the numeric boxes hold
                ' Decimal values.
                InputNumericBox_Pmm.Value = CDec(.Niederschlag_mm)
                InputNumericBox_ETpmm.Value = CDec(.Verdunstung_mm_pot)
                InputNumericBox_kf.Value = CDec(.kfWert_mmh)
                InputNumericBox_Flaeche.Value = CDec(.Groesse_m2)
                InputNumericBox_RDmm.Value = CDec(.Abfluss_mm)
                InputNumericBox_GWNmm.Value = CDec(.GWN_mm)
                InputNumericBox_ETamm.Value = CDec(.Verdunstung_mm)
                InputNumericBox_a.Value = CDec(.aAbfluss)
                InputNumericBox_g.Value = CDec(.aGWN)
                InputNumericBox_v.Value = CDec(.aVerdunstung)
                InputComboBox_Boden.Text = .GWNeuData.GWNeuData.BodenBeschreibung
                InputComboBox_Gefaelle.Text = .GWNeuData.GWNeuData.ReliefGefalleProzentBeschreibung
                InputComboBox_GWFlurabstand.Text = .GWNeuData.GWNeuData.GWFlurBeschreibung


                ' Every result and input box shows the same error message taken from the object.
                InputNumericBox_RDmm.ErrorText = .Fehlermeldung
                InputNumericBox_GWNmm.ErrorText = .Fehlermeldung
                InputNumericBox_ETamm.ErrorText = .Fehlermeldung
                InputNumericBox_Pmm.ErrorText = .Fehlermeldung
                InputNumericBox_a.ErrorText = .Fehlermeldung
                InputNumericBox_g.ErrorText = .Fehlermeldung
                InputNumericBox_v.ErrorText = .Fehlermeldung

            End With

            ' In mm mode only the three mm boxes can be edited. Otherwise only the three fraction
            ' boxes can be edited.
            Dim IsChecked As Boolean = InputRadioButton_mm.Checked
            InputNumericBox_RDmm.Enabled = IsChecked
            InputNumericBox_GWNmm.Enabled = IsChecked
            InputNumericBox_ETamm.Enabled = IsChecked

            InputNumericBox_a.Enabled = Not IsChecked
            InputNumericBox_g.Enabled = Not IsChecked
            InputNumericBox_v.Enabled = Not IsChecked
        Finally
            isUpdating = isupdating_saved
        End Try

    End Sub
    Private Sub ReadControlsAndCalculate()
        ' Checked once at the start, so the branch below follows the mode that was active when the
        ' edit was committed.
        Dim useMMinput As Boolean = InputRadioButton_mm.Checked

        WaBiLa_dt.WABILA_Main_RibbonForm1.project.Name = InputTextBox_Projekt.Text
        naturlicherZustand.Niederschlag_mm = CDbl(InputNumericBox_Pmm.Value)
        naturlicherZustand.Verdunstung_mm_pot = CDbl(InputNumericBox_ETpmm.Value)
        naturlicherZustand.kfWert_mmh = CDbl(InputNumericBox_kf.Value)
        naturlicherZustand.Groesse_m2 = CDbl(InputNumericBox_Flaeche.Value)

        naturlicherZustand.GWNeuData.GWNeuData.BodenBeschreibung = InputComboBox_Boden.Text
        naturlicherZustand.GWNeuData.GWNeuData.ReliefGefalleProzentBeschreibung = InputComboBox_Gefaelle.Text
        naturlicherZustand.GWNeuData.GWNeuData.GWFlurBeschreibung = InputComboBox_GWFlurabstand.Text

        ' In mm mode the fixed values come straight from the mm boxes. Otherwise each fraction is
        ' multiplied by Zufluss_mm. For example, a = 0.2 with Zufluss_mm = 600 gives FixedAbfluss
        ' = 120.
        If useMMinput Then
            naturlicherZustand.FixedAbfluss = CDbl(InputNumericBox_RDmm.Value)
            naturlicherZustand.FixedGWN = CDbl(InputNumericBox_GWNmm.Value)
            naturlicherZustand.FixedVerdunstung = CDbl(InputNumericBox_ETamm.Value)
        Else
            naturlicherZustand.aAbfluss = CDbl(InputNumericBox_a.Value)
            naturlicherZustand.aGWN = CDbl(InputNumericBox_g.Value)
            naturlicherZustand.aVerdunstung = CDbl(InputNumericBox_v.Value)

            naturlicherZustand.FixedAbfluss = CDbl(InputNumericBox_a.Value) * naturlicherZustand.Zufluss_mm
            naturlicherZustand.FixedGWN = CDbl(InputNumericBox_g.Value) * naturlicherZustand.Zufluss_mm
            naturlicherZustand.FixedVerdunstung = CDbl(InputNumericBox_v.Value) * naturlicherZustand.Zufluss_mm
        End If

        ' The results are recalculated from the values just written. SetControlValues then redraws
        ' all boxes, including the ones the user did not edit.
        naturlicherZustand.CalculateAufteilungsfaktoren()

        SetControlValues()
    End Sub
    Private Sub InputNumericBox_ValueChanged(sender As Object, e As EventArgs) Handles InputNumericBox_a.ChangeCommitted, InputNumericBox_kf.ChangeCommitted, InputNumericBox_Pmm.ChangeCommitted, InputNumericBox_RDmm.ChangeCommitted, InputNumericBox_v.ChangeCommitted, InputNumericBox_g.ChangeCommitted, _
    InputNumericBox_Flaeche.ChangeCommitted, InputNumericBox_GWNmm.ChangeCommitted, InputNumericBox_ETamm.ChangeCommitted, InputNumericBox_ETpmm.ChangeCommitted
        ' Ignores changes made while loading and changes caused by another handler's update.
        If isUpdating OrElse Not docalculation Then Return

        Try
            isUpdating = True
            ReadControlsAndCalculate()
        Finally
            ' Reset to False rather than to a saved value, because this handler is the outermost
            ' caller.
            isUpdating = False
        End Try

    End Sub
    ''' <summary>
    ''' A combo selection follows the same read-and-recalculate path as a numeric edit.
    ''' </summary>
    Private Sub InputComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InputComboBox_Boden.SelectedIndexChanged, InputComboBox_Gefaelle.SelectedIndexChanged, InputComboBox_GWFlurabstand.SelectedIndexChanged
        If isUpdating OrElse Not docalculation Then Return
        Try
            isUpdating = True
            ReadControlsAndCalculate()
        Finally
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons. Switching to fraction mode sets the method to
    ''' EineFläche_fixedFactors and fills the fixed values with the current Abfluss_mm, GWN_mm and
    ''' Verdunstung_mm. Switching to mm mode changes no values in the object; it only recalculates
    ''' and redraws, which also updates which boxes are enabled.
    ''' </summary>
    Private Sub InputRadioButton_mm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InputRadioButton_mm.SelectedIndexChanged, InputRadioButton_agv.SelectedIndexChanged
        If isUpdating OrElse Not docalculation Then Return
        Try
            isUpdating = True
            Dim IsChecked As Boolean = InputRadioButton_mm.Checked
            If Not IsChecked Then
                naturlicherZustand.BerechnungsMethodeBilanz = WaBiLa_cr.Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
                naturlicherZustand.FixedAbfluss = naturlicherZustand.Abfluss_mm
                naturlicherZustand.FixedGWN = naturlicherZustand.GWN_mm
                naturlicherZustand.FixedVerdunstung = naturlicherZustand.Verdunstung_mm
            Else
            End If

            naturlicherZustand.CalculateAufteilungsfaktoren()
            SetControlValues()
        Finally
            isUpdating = False
        End Try
    End Sub
End Class
