' Shows how the precipitation of an undeveloped state splits into runoff, groundwater recharge and
' evaporation, and lets the user edit the shared clsUnbebauterZustand object in a modal dialog.
' Anzeigen fills the lookup lists, binds the controls to the object and its list of sub-areas,
' sets the option buttons for the chosen calculation method and then calls ShowDialog. While the
' dialog is open, Validated and CheckedChanged handlers call CalculateAufteilungsfaktoren on
' either the whole object or the sub-area selected by the navigator, then copy the results back
' into the fields. The docalculation flag keeps the whole-area recalculation from running until
' setup is finished.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Sizer
Imports C1.Win.C1InputPanel
Imports C1.Win.C1Command
Imports System.ComponentModel
Imports WaBiLa_cr
Imports WaBiLa_cr.Flaechen
Public Class Form_unbebauterZustand
    '
    ' Anzeige des abfluss-, GWneubildungs- und Verdunstungsanteils für einen unbebauten Zustand
    ' die Datenmodelle werden verändert, die Formen aktualisiert

    Dim docalculation As Boolean = False
    ''' <summary>
    ''' The object being edited. Anzeigen sets it, and every handler reads or changes it, so no
    ''' handler may run before Anzeigen has been called.
    ''' </summary>
    Dim naturlicherZustand As clsUnbebauterZustand

    ''' <summary>
    ''' Load runs inside ShowDialog, after Anzeigen has bound the navigator, so Position already
    ''' refers to the current sub-area. The direct call syncs the sub-area option buttons with the
    ''' first item.
    ''' </summary>
    Private Sub Form_unbebauterZustand_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Handle Navigator buttons called

        AddHandler InputDataNavigator1.PositionChanged, AddressOf InputDataNavigator_positionChanges
        InputDataNavigator_positionChanges()
    End Sub

    ''' <summary>
    ''' wird das Fenster mit nur einer freiwählbare Fläche angezeigt, so wird in der "Berechnung"-Option try & error zugelassen.
    ''' </summary>
    ''' <param name="_naturlicherZustand"></param>
    Public Sub AnzeigenGesamtbilanz(ByRef _naturlicherZustand As clsUnbebauterZustand)
        ' Only the multi-area option stays visible, so the multi-area method is selected and
        ' Anzeigen keeps the stored method instead of forcing direct input.
        rbtnEingabe.Visibility = Visibility.Hidden
        rbtnGWNeu.Visibility = Visibility.Hidden
        rbtnFläche.Visibility = Visibility.Visible

        _naturlicherZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen
        Anzeigen(_naturlicherZustand, True)
    End Sub

    ''' <summary>
    ''' rufe die Werte auf und zeige sie an
    ''' die Änderungen werden übernommen
    ''' </summary>
    ''' <param name="_naturlicherZustand">Referenz auf ein clsunbebauterZustand Objekt</param>
    ''' <param name="useExpertModus">True= freie Eingabe möglich</param>
    Public Sub Anzeigen(ByRef _naturlicherZustand As clsUnbebauterZustand, ByVal useExpertModus As Boolean)
        ' Reset so that Anzeigen can be called again on the same form without recalculating during
        ' setup.
        docalculation = False

        naturlicherZustand = _naturlicherZustand
        'Combobox / Excelliste füllen
        cmbBoden.DataSource = GWNeu.Boden
        cmbETpClass.DataSource = GWNeu.Klima
        cmbGWFlur.DataSource = GWNeu.GWFlurabstand
        cmbNutzung.DataSource = GWNeu.Nutzung
        cmbRelief.DataSource = GWNeu.Relief

        cmb_2boden.DataSource = GWNeu.Boden
        cmb_2ETp.DataSource = GWNeu.Klima
        cmb_2Gefälle.DataSource = GWNeu.Relief
        cmb_2GW.DataSource = GWNeu.GWFlurabstand
        cmb_2Nutzung.DataSource = GWNeu.Nutzung

        With naturlicherZustand
            'Aufteilungswerte nur einmal bestimmen, da sie nicht von den Tabs abhängen
            ' auf GWNeu zugreifen, die eine Aufteilung druchführen soll

            .CalculateAufteilungsfaktoren()

            ' The first binding source holds the inner GWNeu data of the whole area, and the
            ' second holds the whole object. Berechnung refreshes both sources after each
            ' calculation.
            BindingSource_GWNEU.DataSource = .GWNeuData.GWNeuData
            BindingSource_unbebauterZustand.DataSource = naturlicherZustand

            ' Each binding is cleared before it is added. WinForms throws an ArgumentException if
            ' a second binding is added to the same control property, which would happen when
            ' Anzeigen runs twice.
            txt_2Name.DataBindings.Clear()
            ' The data member goes through ListeUnbebauterZustand, so the WinForms binding follows
            ' that list's current item. The navigator is bound to the same source and member, so
            ' moving through it changes which sub-area the fields show.
            txt_2Name.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Name")
            num_2ID.DataBindings.Clear()
            num_2ID.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.ID")
            num_2kf.DataBindings.Clear()
            num_2kf.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.kfWert_mmh")
            num_2Groesse.DataBindings.Clear()
            num_2Groesse.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Groesse_m2")
            num_2P.DataBindings.Clear()
            num_2P.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Niederschlag_mm")
            num_2ETp.DataBindings.Clear()
            num_2ETp.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Verdunstung_mm_pot")
            num_2RD.DataBindings.Clear()
            num_2RD.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Abfluss_mm")
            num_2GWN.DataBindings.Clear()
            num_2GWN.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.GWN_mm")
            num_2ETa.DataBindings.Clear()
            num_2ETa.DataBindings.Add("BoundValue", naturlicherZustand, "ListeUnbebauterZustand.Verdunstung_mm")

            num_2a.DataBindings.Clear()
            num_2a.DataBindings.Add("Value", naturlicherZustand, "ListeUnbebauterZustand.aAbfluss")
            num_2g.DataBindings.Clear()
            num_2g.DataBindings.Add("Value", naturlicherZustand, "ListeUnbebauterZustand.aGWN")
            num_2v.DataBindings.Clear()
            num_2v.DataBindings.Add("Value", naturlicherZustand, "ListeUnbebauterZustand.aVerdunstung")

            cmb_2ETp.DataBindings.Clear()
            ' The combo text is bound to the description fields of the current sub-area's nested
            ' GWNeu data, so choosing an entry writes that description into the item.
            cmb_2ETp.DataBindings.Add("Text", naturlicherZustand, "ListeUnbebauterZustand.GWNeuData.GWNeuData.KlimaBeschreibung")
            cmb_2boden.DataBindings.Clear()
            cmb_2boden.DataBindings.Add("Text", naturlicherZustand, "ListeUnbebauterZustand.GWNeuData.GWNeuData.BodenBeschreibung")
            cmb_2Nutzung.DataBindings.Clear()
            cmb_2Nutzung.DataBindings.Add("Text", naturlicherZustand, "ListeUnbebauterZustand.GWNeuData.GWNeuData.NutzungBeschreibung")
            cmb_2Gefälle.DataBindings.Clear()
            cmb_2Gefälle.DataBindings.Add("Text", naturlicherZustand, "ListeUnbebauterZustand.GWNeuData.GWNeuData.ReliefBeschreibung")
            cmb_2GW.DataBindings.Clear()
            cmb_2GW.DataBindings.Add("Text", naturlicherZustand, "ListeUnbebauterZustand.GWNeuData.GWNeuData.GWFlurBeschreibung")

            ' Makes the navigator step through the sub-area list. Its PositionChanged event is
            ' wired up on Load.
            InputDataNavigator1.SetDataBinding(naturlicherZustand, "ListeUnbebauterZustand")


            ' Each share is its amount in mm divided by precipitation. For example, 150 mm of
            ' runoff with 600 mm of precipitation gives 0.25.
            num_a.Value = .Abfluss_mm / .Niederschlag_mm
            num_g.Value = .GWN_mm / .Niederschlag_mm
            num_v.Value = .Verdunstung_mm / .Niederschlag_mm

            'Kopf-Optionsbuttons oben
            If useExpertModus Then
                ' The stored method chooses the checked option. Setting Checked raises WBrbtn,
                ' which writes the method back, but its call to Berechnung returns at once because
                ' docalculation is still False. No case handles other values, so the buttons then
                ' keep their designer state.
                Select Case .BerechnungsMethodeBilanz
                    Case Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
                        rbtnEingabe.Checked = True
                        rbtnGWNeu.Checked = False
                        rbtnFläche.Checked = False
                        grpBerechnung.Enabled = True
                        ' The sub-area tab is shown only for ListeFlächen.
                        C1DockingTabPage_EingabeFlächen.TabVisible = False
                    Case Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu
                        rbtnEingabe.Checked = False
                        rbtnGWNeu.Checked = True
                        grpBerechnung.Enabled = True
                        C1DockingTabPage_EingabeFlächen.TabVisible = False
                    Case Definitionen.BerechnungUnbebauterZustand.ListeFlächen
                        rbtnEingabe.Checked = False
                        rbtnGWNeu.Checked = False
                        rbtnFläche.Checked = True
                        grpBerechnung.Enabled = False
                        C1DockingTabPage_EingabeFlächen.TabVisible = True
                End Select

            Else

                ' Without expert mode, the method is forced to fixed factors, and the calculation
                ' and GWNeu groups are hidden. Only direct input of the mm values remains.
                .BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
                rbtnEingabe.Checked = True
                grpBerechnung.Visibility = Visibility.Collapsed
                grpBerechnung.Collapsed = True

                grpGWNEU.Visibility = Visibility.Collapsed
                grpGWNEU.Collapsed = True
                C1DockingTabPage_EingabeFlächen.TabVisible = False
            End If

            ' Brings the water balance tab to the front each time the dialog opens.
            C1DockingTabPageWB.Show()
        End With
        Berechnung()

        ' Recalculation is allowed from here on. ShowDialog blocks until the user closes the form.
        docalculation = True
        ShowDialog()

        ' The same object reference is given back through ByRef, so the caller sees every change
        ' made through the bindings.
        _naturlicherZustand = naturlicherZustand
    End Sub

    ''' <summary>
    ''' Runs after any whole-area input field or lookup passes validation, so results update when
    ''' the user leaves a field.
    ''' </summary>
    Private Sub Berechnung(sender As Object, e As EventArgs) Handles num_PEingabe.Validated, num_ETp_Eingabe.Validated, cmbETpClass.Validated, cmbBoden.Validated, cmbNutzung.Validated, cmbRelief.Validated, cmbGWFlur.Validated, num_a_mm.Validated, num_g_mm.Validated, num_v_mm.Validated
        Berechnung()
    End Sub

    Private Sub Berechnung()
        'Berechnung in der Eingabemaske vom Aufteilungswerten
        Try
            ' Returns at once during setup, or when the object has no GWNeu data to split from.
            If docalculation = False Or IsNothing(naturlicherZustand.GWNeuData) Then Exit Sub

            With naturlicherZustand
                'Aufteilungswerte nur einmal bestimmen
                .CalculateAufteilungsfaktoren()

                ' The same message goes to all four input fields. An empty string means success,
                ' and only then are the new mm values and shares copied into the fields. On an
                ' error the fields keep their last values.
                num_a_mm.ErrorText = .Fehlermeldung
                num_g_mm.ErrorText = .Fehlermeldung
                num_v_mm.ErrorText = .Fehlermeldung
                num_PEingabe.ErrorText = .Fehlermeldung

                If .Fehlermeldung = "" Then
                    num_a_mm.Value = .Abfluss_mm
                    num_g_mm.Value = .GWN_mm
                    num_v_mm.Value = .Verdunstung_mm

                    num_a.Value = .aAbfluss
                    num_g.Value = .aGWN
                    num_v.Value = .aVerdunstung
                End If

            End With

        Catch ex As Exception

        Finally
            ' Runs even when an exception ends the step, so bound controls always show the
            ' object's current values. False refreshes values only, not the schema.
            BindingSource_GWNEU.ResetBindings(False)
            BindingSource_unbebauterZustand.ResetBindings(False)
        End Try
    End Sub

    ''' <summary>
    ''' A change of option raises CheckedChanged for both the button that was cleared and the one
    ''' that was set. Only the newly checked button gets past the first line.
    ''' </summary>
    Private Sub WBrbtn(sender As InputRadioButton, e As EventArgs) Handles rbtnEingabe.CheckedChanged, rbtnGWNeu.CheckedChanged, rbtnFläche.CheckedChanged
        If sender.Checked = False Then Exit Sub

        If rbtnEingabe.Checked Then
            naturlicherZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
            C1DockingTabPage_EingabeFlächen.TabVisible = False
        ElseIf rbtnGWNeu.Checked Then
            naturlicherZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu
            C1DockingTabPage_EingabeFlächen.TabVisible = False
        ElseIf rbtnFläche.Checked Then
            naturlicherZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen
            C1DockingTabPage_EingabeFlächen.TabVisible = True
            C1DockingTabPage_EingabeFlächen.Show()
        End If

        Berechnung()

        ''GWN Neu
        num_a_mm.ReadOnly = rbtnGWNeu.Checked
        num_g_mm.ReadOnly = rbtnGWNeu.Checked
        num_v_mm.ReadOnly = rbtnGWNeu.Checked

        num_a_mm.Enabled = rbtnEingabe.Checked
        num_g_mm.Enabled = rbtnEingabe.Checked
        num_v_mm.Enabled = rbtnEingabe.Checked

        grpGWNEU.Enabled = rbtnGWNeu.Checked
        grpGWNEU.Collapsed = Not rbtnGWNeu.Checked

        ' Eingabe P & ETp
        num_PEingabe.ReadOnly = rbtnFläche.Checked
        num_ETp_Eingabe.ReadOnly = rbtnFläche.Checked

    End Sub

    ''' <summary>
    ''' Any lookup change on the sub-area tab recalculates only the sub-area the navigator currently
    ''' shows.
    ''' </summary>
    Private Sub CalcFlächen() Handles cmb_2ETp.Validated, cmb_2boden.Validated, cmb_2Nutzung.Validated, cmb_2Gefälle.Validated, cmb_2GW.Validated
        BerechneEinzelflächeAndStore()
    End Sub

    ''' <summary>
    ''' Calculates the navigator's current sub-area and copies its mm values and shares into the
    ''' sub-area fields.
    ''' </summary>
    Private Sub BerechneEinzelflächeAndStore()
        'Caclulate and Save
        If InputDataNavigator1.Position < 0 Then Exit Sub ' No items in list
        ' The navigator position is also the index into ListeUnbebauterZustand, so the two must
        ' refer to the same list.
        With naturlicherZustand.ListeUnbebauterZustand(InputDataNavigator1.Position)
            .CalculateAufteilungsfaktoren()

            num_2RD.Value = .Abfluss_mm
            num_2GWN.Value = .GWN_mm
            num_2ETa.Value = .Verdunstung_mm

            num_2a.Value = .aAbfluss
            num_2g.Value = .aGWN
            num_2v.Value = .aVerdunstung
        End With

    End Sub

    ''' <summary>
    ''' Does the same for the sub-area tab. It locks or unlocks the mm fields, stores the chosen
    ''' method on the current item and recalculates it.
    ''' </summary>
    Private Sub FleachenRBTN(sender As InputRadioButton, e As EventArgs) Handles rbtn_2Eingabe.CheckedChanged, rbtn2_GWNeu.CheckedChanged
        ' Wird ein Radio-Button gewählt?
        If sender.Checked = False Then Exit Sub

        'Werte der Eingabefelder sperren
        num_2RD.Enabled = rbtn_2Eingabe.Checked
        num_2GWN.Enabled = rbtn_2Eingabe.Checked
        num_2ETa.Enabled = rbtn_2Eingabe.Checked

        num_2RD.ReadOnly = Not rbtn_2Eingabe.Checked
        num_2GWN.ReadOnly = Not rbtn_2Eingabe.Checked
        num_2ETa.ReadOnly = Not rbtn_2Eingabe.Checked

        grp_2GWNEU.Enabled = rbtn2_GWNeu.Checked
        grp_2GWNEU.Collapsed = Not rbtn2_GWNeu.Checked

        'Flächenwert berechnen und darstellen, kann auch zwischendrin noch geändert werden
        If InputDataNavigator1.Position < 0 Then Exit Sub ' No items in list
        With naturlicherZustand.ListeUnbebauterZustand(InputDataNavigator1.Position)
            If rbtn2_GWNeu.Checked Then
                .BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu
            ElseIf rbtn_2Eingabe.Checked Then
                .BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
            End If

            ' BerechneEinzelflächeAndStore indexes the same item again by navigator position, so
            ' it calculates with the method that was just set.
            Call BerechneEinzelflächeAndStore()
        End With


    End Sub

    ''' <summary>
    ''' Setting Checked here raises FleachenRBTN, which writes the method back to the item and
    ''' recalculates it. Any method other than EineFläche_fixedFactors shows as GWNeu.
    ''' </summary>
    Private Sub InputDataNavigator_positionChanges()
        ' An empty list gives a position below zero, so nothing is indexed.
        If InputDataNavigator1.Position < 0 Then Exit Sub ' No items in list
        With naturlicherZustand.ListeUnbebauterZustand(InputDataNavigator1.Position)
            If .BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors Then
                rbtn_2Eingabe.Checked = True
                rbtn2_GWNeu.Checked = False
            Else
                rbtn_2Eingabe.Checked = False
                rbtn2_GWNeu.Checked = True
            End If
        End With

    End Sub


    ''' <summary>
    ''' Clicking the general tab recalculates the whole area, picking up sub-area changes made on
    ''' the other tab.
    ''' </summary>
    Private Sub C1DockingTab_Allgemein_Click(sender As Object, e As EventArgs) Handles C1DockingTab_Allgemein.Click
        Berechnung()
    End Sub

    Private Sub Form_unbebauterZustand_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Debug.Print writes only in debug builds. The close itself is not cancelled or checked.
        Debug.Print("Ende")
    End Sub

    Private Sub C1InputPanel_Flächen_Click(sender As Object, e As EventArgs) Handles C1InputPanel_Flächen.Click

    End Sub
End Class
