' Shows a modal dialog for editing a vegetation area element and recalculates its water balance
' split whenever an input changes. ParameterVegetationModify builds a working
' clsSE_Vegetationsflaeche from the passed system element, and SetupBindings binds it and its
' GWNeuData to the input controls and wires the change handlers. Every change path ends in
' UpdateGWNeuBerechnung, which copies the control values into the element and stores the error
' text in FehlerInBerechnung. The shared isUpdating flag stops handlers from re-entering each
' other. Closing is refused while FehlerInBerechnung is non-empty, and only then is the element's
' data copied back to the caller.
Imports System.ComponentModel

Public Class Form_ParameterVegetation


    ''' <summary>
    ''' Working element that all bindings and handlers read and write. It is created per call of
    ''' ParameterVegetationModify and set to Nothing after the dialog closes.
    ''' </summary>
    Public ElementVegetation As WaBiLa_cr.Flaechen.clsSE_Vegetationsflaeche
    ''' <summary>
    ''' Binds name, area size and the read-only type caption of ElementVegetation.
    ''' </summary>
    Private bindingSource As New BindingSource()
    ''' <summary>
    ''' One binding source per area share, bound to Parameter(0) to Parameter(4), so each numeric
    ''' box edits the Wert of its own parameter object.
    ''' </summary>
    Private bindingSourceParameter0 As New BindingSource()
    Private bindingSourceParameter1 As New BindingSource()
    Private bindingSourceParameter2 As New BindingSource()
    Private bindingSourceParameter3 As New BindingSource()
    Private bindingSourceParameter4 As New BindingSource()

    ''' <summary>
    ''' These four sources all point at the same GWNeuData object. They are separate only so that
    ''' soil, slope, groundwater distance and climate each have their own binding source.
    ''' </summary>
    Private bindingSourceBoden As New BindingSource()
    Private bindingSourceGefaelle As New BindingSource()
    Private bindingSourceGWFA As New BindingSource()
    Private bindingSourceKlima As New BindingSource()

    Private GWNeuData As WaBiLa_cr.GWNeu
    ''' <summary>
    ''' Error text from the last CalculateAufteilungsfaktoren call. Any non-empty value makes
    ''' FormClosing cancel the close. While it is still Nothing, the VB string comparison treats it
    ''' as "", so closing is allowed.
    ''' </summary>
    Private FehlerInBerechnung As String
    ''' <summary>
    ''' Re-entrancy guard. Handlers exit at once while it is True, so writing values from code does
    ''' not start another recalculation cycle.
    ''' </summary>
    Private isUpdating As Boolean = False

    ''' <summary>
    ''' Edits se in a modal dialog and returns "" on success or the exception text on failure.
    ''' Parameter indices 7, 8 and 9 carry the soil, relief and groundwater-distance codes, and 5
    ''' and 6 carry the location and irrigation factors. Only the parameter list, name and size are
    ''' written back to se.
    ''' </summary>
    Public Function ParameterVegetationModify(ByRef se As WaBiLa_cr.clsSystemelement) As String

        Try
            ' Parameter is assigned from se as is, so changes made through the bindings act on the
            ' list that is written back to se below.
            ElementVegetation = New WaBiLa_cr.Flaechen.clsSE_Vegetationsflaeche(se.ElementTyp) With {
                .Name = se.NameElement,
                .Groesse_m2 = se.Groesse_m2,
                .Parameter = se.Parameter,
                .GWNeuData = New WaBiLa_cr.GWNeu With {
                    .Niederschlag_mm = se.Niederschlag_mm,
                    .Verdunstung_ETp = se.Verdunstung_mm_pot,
                    .codeBoden = CInt(se.Parameter(7).Wert),
                    .codeRelief = CInt(se.Parameter(8).Wert),
                    .codeGWF = CInt(se.Parameter(9).Wert)
                }
            }

            ' The bindings must exist before ShowDialog, because the dialog blocks here until
            ' FormClosing accepts the close.
            SetupBindings()
            ShowDialog()

            ' Zurückschreiben
            ElementVegetation.Parameter(7).Wert = ElementVegetation.GWNeuData.codeBoden
            ElementVegetation.Parameter(8).Wert = ElementVegetation.GWNeuData.codeRelief
            ElementVegetation.Parameter(9).Wert = ElementVegetation.GWNeuData.codeGWF

            se.Parameter = ElementVegetation.Parameter
            se.NameElement = ElementVegetation.Name
            se.Groesse_m2 = ElementVegetation.Groesse_m2

            ' Cleared so that UpdateGWNeuBerechnung, guarded by the null-conditional check, does
            ' nothing if a late event arrives after the dialog has closed.
            ElementVegetation = Nothing
            Return ""
        Catch ex As Exception
            ' The caller gets the full exception text, including the stack trace, instead of an
            ' empty string.
            Return ex.ToString
        End Try

    End Function

    ''' <summary>
    ''' Bindings use DataSourceUpdateMode.OnValidation, so a value reaches the data object only when
    ''' the control validates. The handlers below call WriteValue to push values right away. Any
    ''' exception here is only shown in a message box, and the dialog still opens.
    ''' </summary>
    Private Sub SetupBindings()
        Try
            ' BindingSource konfigurieren
            bindingSource.DataSource = ElementVegetation

            InputTextBox_Name.DataBindings.Add(
                "Text", bindingSource, "Name", True, DataSourceUpdateMode.OnValidation)

            InputNumericBox_Groesse.DataBindings.Add(
                 "Value", bindingSource, "Groesse_m2", True, DataSourceUpdateMode.OnValidation)

            Debug.Print("ElementTypCaption: " & ElementVegetation.ElementTypCaption)
            InputTextBox_Vegetationstyp.DataBindings.Add(
                "Text", bindingSource, "ElementTypCaption", True, DataSourceUpdateMode.OnValidation)

            bindingSourceBoden.DataSource = ElementVegetation.GWNeuData
            bindingSourceGefaelle.DataSource = ElementVegetation.GWNeuData
            bindingSourceGWFA.DataSource = ElementVegetation.GWNeuData
            bindingSourceKlima.DataSource = ElementVegetation.GWNeuData


            ' ComboBoxen mit Listenelementen füllen
            InputComboBox_Bodenklasse.Items.Clear()
            ' The item list is filled before the Text binding is added, so that the bound
            ' description text can match one of the listed entries.
            For Each bodenart As String In WaBiLa_cr.GWNeu.Boden
                InputComboBox_Bodenklasse.Items.AddText(bodenart)
            Next

            InputComboBox_Bodenklasse.DataBindings.Add(
                "Text", bindingSourceBoden, "BodenBeschreibung", True, DataSourceUpdateMode.OnValidation)

            InputComboBox_Gefälle.Items.Clear()
            For Each gefaelle As String In WaBiLa_cr.GWNeu.ReliefGefaelleProzent
                InputComboBox_Gefälle.Items.AddText(gefaelle)
            Next

            InputComboBox_Gefälle.DataBindings.Add(
                    "Text", bindingSourceGefaelle, "ReliefGefalleProzentBeschreibung", True, DataSourceUpdateMode.OnValidation)

            InputComboBox_GWFA.Items.Clear()
            For Each flurabstand As String In WaBiLa_cr.GWNeu.GWFlurabstand
                InputComboBox_GWFA.Items.AddText(flurabstand)
            Next
            InputComboBox_GWFA.DataBindings.Add(
                "Text", bindingSourceGWFA, "GWFlurBeschreibung", True, DataSourceUpdateMode.OnValidation)

            ' --------------------------
            ' Klimadaten
            InputComboBox_ETp.Items.Clear()
            For Each Klima As String In WaBiLa_cr.GWNeu.Klima
                InputComboBox_ETp.Items.AddText(Klima)
            Next
            InputComboBox_ETp.DataBindings.Add(
                "Text", bindingSourceKlima, "KlimaBeschreibung", True, DataSourceUpdateMode.OnValidation)

            InputNumericBox_Niederschlag.DataBindings.Add(
                 "Value", bindingSourceKlima, "Niederschlag_mm", True, DataSourceUpdateMode.OnValidation)

            ' --------------------------
            ' Flächenanteile
            bindingSourceParameter0.DataSource = ElementVegetation.Parameter(0)
            InputNumericBox_vegetaionsloseFlaeche.DataBindings.Add(
                "Value", bindingSourceParameter0, "Wert", True, DataSourceUpdateMode.OnValidation)

            bindingSourceParameter1.DataSource = ElementVegetation.Parameter(1)
            InputNumericBox_Gruenland.DataBindings.Add(
                "Value", bindingSourceParameter1, "Wert", True, DataSourceUpdateMode.OnValidation)

            bindingSourceParameter2.DataSource = ElementVegetation.Parameter(2)
            InputNumericBox_Acker.DataBindings.Add(
                "Value", bindingSourceParameter2, "Wert", True, DataSourceUpdateMode.OnValidation)

            bindingSourceParameter3.DataSource = ElementVegetation.Parameter(3)
            InputNumericBox_Laub.DataBindings.Add(
                "Value", bindingSourceParameter3, "Wert", True, DataSourceUpdateMode.OnValidation)

            bindingSourceParameter4.DataSource = ElementVegetation.Parameter(4)
            InputNumericBox_Nadel.DataBindings.Add(
                "Value", bindingSourceParameter4, "Wert", True, DataSourceUpdateMode.OnValidation)


            ' Initial values are written with the guard raised and before any handler is attached,
            ' so filling the controls starts no recalculation.
            isUpdating = True
            Try
                ' Initialwerte setzen
                InputComboBox_Bodenklasse.Text = ElementVegetation.GWNeuData.BodenBeschreibung
                InputComboBox_Gefälle.Text = ElementVegetation.GWNeuData.ReliefGefalleProzentBeschreibung
                InputComboBox_GWFA.Text = ElementVegetation.GWNeuData.GWFlurBeschreibung
                InputComboBox_ETp.Text = ElementVegetation.GWNeuData.KlimaBeschreibung
                ' CDec is needed because the numeric boxes take Decimal while the model stores
                ' Double.
                InputNumericBox_Niederschlag.Value = CDec(ElementVegetation.GWNeuData.Niederschlag_mm)
                InputNumericBox_vegetaionsloseFlaeche.Value = CDec(ElementVegetation.Parameter(0).Wert)
                InputNumericBox_Gruenland.Value = CDec(ElementVegetation.Parameter(1).Wert)
                InputNumericBox_Acker.Value = CDec(ElementVegetation.Parameter(2).Wert)
                InputNumericBox_Laub.Value = CDec(ElementVegetation.Parameter(3).Wert)
                InputNumericBox_Nadel.Value = CDec(ElementVegetation.Parameter(4).Wert)

                ' The irrigation and location controls are not data-bound. They are set from
                ' Parameter(5) and Parameter(6) by hand.
                SetStandortParameter()
            Finally
                isUpdating = False
            End Try

            ' ListChanged Events für automatische Updates (mit Loop-Schutz)
            AddHandler bindingSource.ListChanged, AddressOf BindingSource_ListChanged
            AddHandler bindingSourceParameter0.ListChanged, AddressOf BindingSourceParameter_ListChanged
            AddHandler bindingSourceParameter1.ListChanged, AddressOf BindingSourceParameter_ListChanged
            AddHandler bindingSourceParameter2.ListChanged, AddressOf BindingSourceParameter_ListChanged
            AddHandler bindingSourceParameter3.ListChanged, AddressOf BindingSourceParameter_ListChanged
            AddHandler bindingSourceParameter4.ListChanged, AddressOf BindingSourceParameter_ListChanged
            AddHandler bindingSourceBoden.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            AddHandler bindingSourceGefaelle.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            AddHandler bindingSourceGWFA.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            AddHandler bindingSourceKlima.ListChanged, AddressOf BindingSourceGWNeu_ListChanged

            ' ChangeCommitted: Benutzer bestätigt Änderung - Flächenanteile prüfen
            AddHandler InputNumericBox_vegetaionsloseFlaeche.ChangeCommitted, AddressOf FlaechenanteilChanged
            AddHandler InputNumericBox_Gruenland.ChangeCommitted, AddressOf FlaechenanteilChanged
            AddHandler InputNumericBox_Acker.ChangeCommitted, AddressOf FlaechenanteilChanged
            AddHandler InputNumericBox_Laub.ChangeCommitted, AddressOf FlaechenanteilChanged
            AddHandler InputNumericBox_Nadel.ChangeCommitted, AddressOf FlaechenanteilChanged
            '======================================================

            AddHandler InputNumericBox_Niederschlag.ChangeCommitted, AddressOf GWNeuParameter_Changed
            AddHandler InputComboBox_Bodenklasse.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            AddHandler InputComboBox_Gefälle.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            AddHandler InputComboBox_GWFA.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            AddHandler InputComboBox_ETp.SelectedIndexChanged, AddressOf GWNeuParameter_Changed

            '======================================================

            ' Standort-Parameter
            AddHandler InputCheckBox_Bewaesserung.CheckedChanged, AddressOf StandortParameter_Changed
            AddHandler InputRadioButton_LageSolitaer.SelectedIndexChanged, AddressOf StandortParameter_Changed
            AddHandler InputRadioButton_LageSchattig.SelectedIndexChanged, AddressOf StandortParameter_Changed
            AddHandler InputRadioButton_LageSonnig.SelectedIndexChanged, AddressOf StandortParameter_Changed
            AddHandler InputRadioButton_halbschattig.SelectedIndexChanged, AddressOf StandortParameter_Changed

            ' One calculation for the starting state fills the result boxes and sets
            ' FehlerInBerechnung. An element that starts invalid therefore cannot be closed until
            ' it is corrected.
            UpdateGWNeuBerechnung()

        Catch ex As Exception
            MessageBox.Show("Fehler beim Einrichten der Bindungen: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binden der Radiobuttons an Standortparameter der Vegetationsfläche
    ''' </summary>
    Private Sub SetStandortParameter()
        ' Bewässerung
        InputCheckBox_Bewaesserung.Checked = ElementVegetation.Parameter(6).Wert > 1

        ' Lage der Vegetationsfläche (abhängig von Vegetationsart
        Select Case ElementVegetation.Parameter(5).Wert
            ' Select Case takes the first matching branch from the top, so the thresholds must
            ' stay in descending order.
            Case Is >= 1.3
                If ElementVegetation.ElementTypCaption = "Vegetation: Bäume in Verkehrsflächen" Then
                    InputRadioButton_LageSolitaer.Checked = True
                Else
                    InputRadioButton_LageSonnig.Checked = True
                End If

            Case Is >= 1.1
                InputRadioButton_LageSolitaer.Checked = True

            Case Is >= 1
                InputRadioButton_halbschattig.Checked = True

            Case Else
                InputRadioButton_LageSchattig.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Turns the control states back into factors. Solitär becomes 1.3 for trees in traffic areas,
    ''' 1.1 for vertical greening and 1 otherwise. Shady is 0.7 and sunny is 1.3. A stored 1 is read
    ''' back as halbschattig the next time the form opens.
    ''' </summary>
    Private Sub StandortParameter_Changed(sender As Object, e As EventArgs)
        If isUpdating Then Exit Sub

        If InputCheckBox_Bewaesserung.Checked Then
            ' The irrigation factor is set by the element's own method when checked. Unchecking
            ' resets it to the neutral value 1.
            ElementVegetation.SetFW_AbhaengigVonBodengruppe()
        Else
            ElementVegetation.Parameter(6).Wert = 1
        End If

        ' The checks are made in a fixed order, so if several radio buttons were checked, the
        ' first checked one in this sequence decides.
        If InputRadioButton_LageSolitaer.Checked Then
            If ElementVegetation.ElementTypCaption = "Vegetation: Bäume in Verkehrsflächen" Then
                ElementVegetation.Parameter(5).Wert = 1.3
            ElseIf ElementVegetation.ElementTypCaption = "Vegetation: Vertikale Bauwerksbegrünung" Then
                ElementVegetation.Parameter(5).Wert = 1.1
            Else
                ElementVegetation.Parameter(5).Wert = 1
            End If
        ElseIf InputRadioButton_halbschattig.Checked Then
            ElementVegetation.Parameter(5).Wert = 1
        ElseIf InputRadioButton_LageSchattig.Checked Then
            ElementVegetation.Parameter(5).Wert = 0.7 'schattig
        ElseIf InputRadioButton_LageSonnig.Checked Then
            ElementVegetation.Parameter(5).Wert = 1.3
        End If

        UpdateGWNeuBerechnung()
    End Sub

    ''' <summary>
    ''' The guard is set during the recalculation, so the flag is still raised when
    ''' UpdateGWNeuBerechnung reaches its result block. The result boxes are therefore not refreshed
    ''' on this path.
    ''' </summary>
    Private Sub BindingSourceGWNeu_ListChanged(sender As Object, e As ListChangedEventArgs)
        If isUpdating Then Exit Sub

        Try
            isUpdating = True
            ' Nur für GWNeu-Parameter reagieren
            If e.PropertyDescriptor IsNot Nothing Then
                ' Only changes that carry a property descriptor with one of these names trigger a
                ' recalculation. A whole-list reset has no descriptor and is ignored.
                Select Case e.PropertyDescriptor.Name
                    Case "BodenBeschreibung", "ReliefBeschreibung", "GWFlurBeschreibung", "KlimaBeschreibung", "Niederschlag_mm"
                        UpdateGWNeuBerechnung()
                End Select
            End If
        Finally
            isUpdating = False
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the climate numeric box and the four combo boxes. Because bindings commit only on
    ''' validation, the single binding that SetupBindings added is written at once, so GWNeuData
    ''' holds the new value before the calculation.
    ''' </summary>
    Private Sub GWNeuParameter_Changed(sender As Object, e As EventArgs)
        If isUpdating Then Exit Sub

        Dim inputCombo = TryCast(sender, C1.Win.C1InputPanel.InputComboBox)
        If inputCombo IsNot Nothing AndAlso inputCombo.DataBindings.Count > 0 Then
            inputCombo.DataBindings(0).WriteValue()
        End If

        Dim inputnumber = TryCast(sender, C1.Win.C1InputPanel.InputNumericBox)
        If inputnumber IsNot Nothing AndAlso inputnumber.DataBindings.Count > 0 Then
            inputnumber.DataBindings(0).WriteValue()
        End If

        UpdateGWNeuBerechnung()
    End Sub

    ''' <summary>
    ''' Copies every current control value into the element, runs the calculation and shows its
    ''' error text. Combo texts go into GWNeuData first, and the codes read back from it then fill
    ''' Parameter(7) to Parameter(9). The order matters because the codes are taken from GWNeuData
    ''' after the descriptions are set.
    ''' </summary>
    Private Sub UpdateGWNeuBerechnung()
        Try
            If ElementVegetation?.GWNeuData IsNot Nothing Then

                ElementVegetation.GWNeuData.BodenBeschreibung = InputComboBox_Bodenklasse.Text
                ElementVegetation.GWNeuData.ReliefGefalleProzentBeschreibung = InputComboBox_Gefälle.Text
                ElementVegetation.GWNeuData.GWFlurBeschreibung = InputComboBox_GWFA.Text
                ElementVegetation.Parameter(7).Wert = ElementVegetation.GWNeuData.codeBoden
                ElementVegetation.Parameter(8).Wert = ElementVegetation.GWNeuData.codeRelief
                ElementVegetation.Parameter(9).Wert = ElementVegetation.GWNeuData.codeGWF
                ' The area shares are read straight from the boxes instead of through their
                ' bindings, so the calculation uses what is displayed even before the control has
                ' validated.
                ElementVegetation.Parameter(0).Wert = CDbl(InputNumericBox_vegetaionsloseFlaeche.Value)
                ElementVegetation.Parameter(1).Wert = CDbl(InputNumericBox_Gruenland.Value)
                ElementVegetation.Parameter(2).Wert = CDbl(InputNumericBox_Acker.Value)
                ElementVegetation.Parameter(3).Wert = CDbl(InputNumericBox_Laub.Value)
                ElementVegetation.Parameter(4).Wert = CDbl(InputNumericBox_Nadel.Value)

                ' An empty or Nothing return means success. Any other text is shown in the error
                ' label and, through FehlerInBerechnung, blocks closing.
                FehlerInBerechnung = ElementVegetation.CalculateAufteilungsfaktoren

                If String.IsNullOrEmpty(FehlerInBerechnung) Then
                    InputLabel_error.Text = ""
                Else
                    InputLabel_error.Text = FehlerInBerechnung
                End If


                ' Berechnete Werte aktualisieren (ohne Rekursion)
                If Not isUpdating Then
                    isUpdating = True
                    Try
                        InputNumericBox_a.Value = CDec(ElementVegetation.aAbfluss)
                        InputNumericBox_g.Value = CDec(ElementVegetation.aGWN)
                        InputNumericBox_v.Value = CDec(ElementVegetation.aVerdunstung)
                    Finally
                        isUpdating = False
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Calculation errors are written only to the debug output. FehlerInBerechnung keeps
            ' its previous value in that case.
            Debug.Print("Fehler bei GWNeu-Berechnung: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Name and size changes need no recalculation and fall through the empty case. Only a
    ''' GWNeuData property change triggers one.
    ''' </summary>
    Private Sub BindingSource_ListChanged(sender As Object, e As ListChangedEventArgs)
        If isUpdating Then Exit Sub

        Try
            isUpdating = True
            If e.PropertyDescriptor IsNot Nothing Then
                Select Case e.PropertyDescriptor.Name
                    Case "Name", "Groesse_m2"
                    Case "GWNeuData"
                        UpdateGWNeuBerechnung()
                End Select
            End If
        Finally
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to Wert changes of any of the five share parameters. The recalculation runs for every
    ''' change event that gets past the guard, whether or not it carries a descriptor.
    ''' </summary>
    Private Sub BindingSourceParameter_ListChanged(sender As Object, e As ListChangedEventArgs)
        If isUpdating Then Exit Sub

        Try
            isUpdating = True
            If e.PropertyDescriptor IsNot Nothing AndAlso e.PropertyDescriptor.Name = "Wert" Then
                Dim sum As Double = CDbl(InputNumericBox_vegetaionsloseFlaeche.Value + InputNumericBox_Gruenland.Value + InputNumericBox_Acker.Value + InputNumericBox_Laub.Value + InputNumericBox_Nadel.Value)
                If sum <> 100 Then
                    ' Warnung könnte angezeigt werden
                End If
            End If
            UpdateGWNeuBerechnung()
        Finally
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Validates the five shares after each confirmed edit. For example, 20 + 30 + 50 + 0 + 0 = 100
    ''' clears all error marks, while 20 + 30 + 40 + 0 + 0 = 90 marks every share box.
    ''' </summary>
    Private Sub FlaechenanteilChanged(sender As Object, e As EventArgs)
        If isUpdating Then Exit Sub

        Try
            ' binding explizit auslösen
            Dim input As C1.Win.C1InputPanel.InputNumericBox = TryCast(sender, C1.Win.C1InputPanel.InputNumericBox)
            If input IsNot Nothing AndAlso input.DataBindings.Count > 0 Then
                input.DataBindings(0).WriteValue()
            End If

            ' The sum is formed in Decimal before conversion, so a total such as 33.3 + 33.3 +
            ' 33.4 compares as exactly 100.
            Dim sum As Double = CDbl(InputNumericBox_vegetaionsloseFlaeche.Value + InputNumericBox_Gruenland.Value + InputNumericBox_Acker.Value + InputNumericBox_Laub.Value + InputNumericBox_Nadel.Value)
            If sum <> 100 Then
                InputNumericBox_Acker.ErrorText = "Die Summe der Flächenanteile muss 100% betragen."
                InputNumericBox_Gruenland.ErrorText = "Die Summe der Flächenanteile muss 100% betragen."
                InputNumericBox_Laub.ErrorText = "Die Summe der Flächenanteile muss 100% betragen."
                InputNumericBox_Nadel.ErrorText = "Die Summe der Flächenanteile muss 100% betragen."
                InputNumericBox_vegetaionsloseFlaeche.ErrorText = "Die Summe der Flächenanteile muss 100% betragen."

                ' The recalculation reports the wrong total in FehlerInBerechnung, which keeps the
                ' form open. The result boxes are cleared so no split from an earlier valid total
                ' is shown.
                UpdateGWNeuBerechnung()
                ' Setting ValueIsNull after the recalculation makes the boxes show no value, even
                ' though UpdateGWNeuBerechnung may just have written to them.
                InputNumericBox_a.ValueIsNull = True
                InputNumericBox_g.ValueIsNull = True
                InputNumericBox_v.ValueIsNull = True

            Else
                InputNumericBox_Acker.ErrorText = ""
                InputNumericBox_Gruenland.ErrorText = ""
                InputNumericBox_Laub.ErrorText = ""
                InputNumericBox_Nadel.ErrorText = ""
                InputNumericBox_vegetaionsloseFlaeche.ErrorText = ""

                ' The result boxes are switched back on before the recalculation, so the values it
                ' writes are shown.
                InputNumericBox_a.ValueIsNull = False
                InputNumericBox_g.ValueIsNull = False
                InputNumericBox_v.ValueIsNull = False


                UpdateGWNeuBerechnung()
            End If
        Finally
            ' The flag is reset here although this handler never raises it. This clears any state
            ' left raised by a call made inside it.
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' While an error text is present, the close is cancelled and the dialog stays open, so
    ''' ParameterVegetationModify does not continue. Otherwise all handlers from SetupBindings are
    ''' removed and the bindings are released before control returns to the caller.
    ''' </summary>
    Private Sub Form_ParameterVegetation_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Compared with <> rather than String.IsNullOrEmpty, but VB treats Nothing as equal to ""
        ' here, so an element that was never calculated can still close.
        If FehlerInBerechnung <> "" Then
            MsgBox("Es gibt noch einen Fehler in der Berechnung. Sie können das Fenster erst nach der Korrktur schließen!", MsgBoxStyle.Critical, "Fehler")
            e.Cancel = True

        Else

            ' Event-Handler entfernen
            RemoveHandler bindingSource.ListChanged, AddressOf BindingSource_ListChanged
            RemoveHandler bindingSourceParameter0.ListChanged, AddressOf BindingSourceParameter_ListChanged
            RemoveHandler bindingSourceParameter1.ListChanged, AddressOf BindingSourceParameter_ListChanged
            RemoveHandler bindingSourceParameter2.ListChanged, AddressOf BindingSourceParameter_ListChanged
            RemoveHandler bindingSourceParameter3.ListChanged, AddressOf BindingSourceParameter_ListChanged
            RemoveHandler bindingSourceParameter4.ListChanged, AddressOf BindingSourceParameter_ListChanged


            RemoveHandler bindingSourceBoden.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            RemoveHandler bindingSourceGefaelle.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            RemoveHandler bindingSourceGWFA.ListChanged, AddressOf BindingSourceGWNeu_ListChanged
            RemoveHandler bindingSourceKlima.ListChanged, AddressOf BindingSourceGWNeu_ListChanged

            RemoveHandler InputNumericBox_vegetaionsloseFlaeche.ChangeCommitted, AddressOf FlaechenanteilChanged
            RemoveHandler InputNumericBox_Gruenland.ChangeCommitted, AddressOf FlaechenanteilChanged
            RemoveHandler InputNumericBox_Acker.ChangeCommitted, AddressOf FlaechenanteilChanged
            RemoveHandler InputNumericBox_Laub.ChangeCommitted, AddressOf FlaechenanteilChanged
            RemoveHandler InputNumericBox_Nadel.ChangeCommitted, AddressOf FlaechenanteilChanged

            RemoveHandler InputNumericBox_Niederschlag.ChangeCommitted, AddressOf GWNeuParameter_Changed
            RemoveHandler InputComboBox_Bodenklasse.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            RemoveHandler InputComboBox_Gefälle.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            RemoveHandler InputComboBox_GWFA.SelectedIndexChanged, AddressOf GWNeuParameter_Changed
            RemoveHandler InputComboBox_ETp.SelectedIndexChanged, AddressOf GWNeuParameter_Changed


            RemoveHandler InputCheckBox_Bewaesserung.CheckedChanged, AddressOf StandortParameter_Changed
            RemoveHandler InputRadioButton_LageSolitaer.SelectedIndexChanged, AddressOf StandortParameter_Changed
            RemoveHandler InputRadioButton_LageSchattig.SelectedIndexChanged, AddressOf StandortParameter_Changed
            RemoveHandler InputRadioButton_LageSonnig.SelectedIndexChanged, AddressOf StandortParameter_Changed
            RemoveHandler InputRadioButton_halbschattig.SelectedIndexChanged, AddressOf StandortParameter_Changed

            ' Bindings löschen
            ClearBindingsRecursive(Me)

            ' BindingSources zurücksetzen
            bindingSourceBoden.DataSource = Nothing
            bindingSourceGefaelle.DataSource = Nothing
            bindingSourceGWFA.DataSource = Nothing
            bindingSourceKlima.DataSource = Nothing
        End If
    End Sub
    ' Rekursive Hilfsmethode zum Löschen aller Bindings
    Private Sub ClearBindingsRecursive(parent As Control)

        InputTextBox_Name.DataBindings.Clear()
        InputNumericBox_Groesse.DataBindings.Clear()
        InputTextBox_Vegetationstyp.DataBindings.Clear()
        InputComboBox_Bodenklasse.DataBindings.Clear()
        InputComboBox_Gefälle.DataBindings.Clear()
        InputComboBox_GWFA.DataBindings.Clear()
        InputNumericBox_Niederschlag.DataBindings.Clear()
        InputComboBox_ETp.DataBindings.Clear()
        InputNumericBox_vegetaionsloseFlaeche.DataBindings.Clear()
        InputNumericBox_Gruenland.DataBindings.Clear()
        InputNumericBox_Acker.DataBindings.Clear()
        InputNumericBox_Laub.DataBindings.Clear()
        InputNumericBox_Nadel.DataBindings.Clear()


        For Each ctrl As Control In parent.Controls

            ctrl.DataBindings.Clear()

            ' Rekursiv in Container-Controls (Panels, GroupBoxes)
            If ctrl.HasChildren Then
                ClearBindingsRecursive(ctrl)
            End If
        Next
    End Sub

End Class
