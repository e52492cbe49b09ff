Imports C1.Win.C1FlexGrid
Imports C1.Win.Ribbon
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports WaBiLa_cr
Imports System.IO
Imports System.Reflection

Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

#Region "Calculation"

    Private _isCalculating As Boolean = False

    Private Sub Calculate()
        ' Returns at once if a calculation is already running, so a UI update made during the run
        ' cannot start a nested recalculation.
        If _isCalculating Then Exit Sub
        _isCalculating = True

        'Disable Handler, so that no reaction to changes
        Dim allowChanges As Boolean = AllowCellChanges
        ' The caller's AllowCellChanges value is saved and restored in Finally, so a caller that
        ' had switched cell handling off gets it back off, not on.
        AllowCellChanges = False

        Try
            Dim CalcErr As String = project.BerechnungBebauterZustand

            'update infos after calculation
            If CalcErr = "" Or CalcErr.StartsWith("Nichts zu berechnen") Then
                RibbonLabel_CalcErr_Val.Text = "|  keine Fehler"
            Else
                RibbonLabel_CalcErr_Val.Text = "|  Fehler in Berechnung!" 'Hinweis nur, keine genaue Fehler
            End If

            'Volfehler und Bauland nur Durch acale_bebauung und berechnung nach acale_bebauung, hiervo prevolerror > 10%
            RibbonLabel_VolError_Val.Text = String.Format("{0:0.0} %", project.Variante(CurrentVarianteID).VolFehler * 100)
            RibbonLabel_Bauland_Val.Text = String.Format("{0:0.0} m²", project.Variante(CurrentVarianteID).MissingArea)

            'Summe agv
            Dim aBebauterzustand As WaBiLa_cr.Flaechen.clsUnbebauterZustand = project.Variante(CurrentVarianteID).BebauterZustand
            ' Shows the built state's shares without withdrawal, e.g. 0.300 + 0.250 + 0.450 shows
            ' "1.000".
            RibbonLabel_Sum_agv_Val.Text = String.Format("{0:0.000}", aBebauterzustand.aAbfluss + aBebauterzustand.aGWN + aBebauterzustand.aVerdunstung)
            '
            Dim aEntnahme = 0.0
            ' Withdrawal is shown only if the current variant has at least one element of type
            ' "Regenwassernutzung"; otherwise the label shows 0.000 whatever aEntnahme holds.
            Dim anzahlRWN = project.Variante(CurrentVarianteID).SystemelementeListe.Where(Function(rwn) rwn.ElementTyp = "Regenwassernutzung").Count
            If anzahlRWN > 0 Then
                aEntnahme = aBebauterzustand.aEntnahme
            End If
            RibbonLabel_Entnahme_Val.Text = String.Format("{0:0.000}", aEntnahme)
            '
            If aBebauterzustand.Groesse_m2 > project.UnbebauterZustand.Groesse_m2 Then
                ' This runs after the error text above, so the area message replaces it when the
                ' elements' total area exceeds the gross site area.
                RibbonLabel_CalcErr_Val.Text = "|  Die Summe der Flächen der Elemente ist größer als das Bruttobauland!"
            End If

            ' Charts, table and UI are refreshed only after the calculation, so they all show its
            ' results.
            GenerateGrafiken(C1Chart_Abweichung, C1Chart_Bars, project)

            UpdateAusgabeTabelle()

            RefreshUI()

        Catch ex As Exception
            ' Finally still runs after this Exit Sub, so both flags are reset even when the
            ' calculation throws.
            Exit Sub
        Finally
            AllowCellChanges = allowChanges
            _isCalculating = False
        End Try
    End Sub

    Private Sub UpdateAusgabeTabelle()
        Try
            Dim grid As C1FlexGrid = fg_Ausgabe

            ' 1. Setup Grid
            grid.Rows.Count = 1
            ' The columns are the name, four mm/a values, four shares and their sum; the loops
            ' below write indexes 1 to 8 and 9 and rely on this count.
            grid.Cols.Count = 10 ' Variante + 8 Telements + Summe
            grid(0, 0) = "Variante"
            grid(0, 1) = "Abfluss (mm/a)"
            grid(0, 2) = "GWN (mm/a)"
            grid(0, 3) = "Verdunstung (mm/a)"
            grid(0, 4) = "Entnahme (mm/a)"
            grid(0, 5) = "a (-)"
            grid(0, 6) = "g (-)"
            grid(0, 7) = "v (-)"
            grid(0, 8) = "e (-)"
            grid(0, 9) = "Summe a+g+v+e"

            ' Style Header
            Dim csHeader As CellStyle
            ' Named styles are looked up before they are added, so repeated calls reuse one style
            ' per name.
            If grid.Styles.Contains("Header") Then
                csHeader = grid.Styles("Header")
            Else
                csHeader = grid.Styles.Add("Header")
                csHeader.BackColor = Color.LightGray
                csHeader.Font = New Font(grid.Font, FontStyle.Bold)
            End If
            grid.Rows(0).Style = csHeader

            ' 2. Reference (Unbebaut)
            Dim csRef As CellStyle
            If grid.Styles.Contains("Referenz") Then
                csRef = grid.Styles("Referenz")
            Else
                csRef = grid.Styles.Add("Referenz")
                csRef.BackColor = Color.LightYellow
            End If

            Dim r As Integer = grid.Rows.Add().Index
            grid(r, 0) = "Referenz (unbebaut)"
            grid(r, 1) = String.Format("{0:0.0}", project.UnbebauterZustand.Abfluss_mm)
            grid(r, 2) = String.Format("{0:0.0}", project.UnbebauterZustand.GWN_mm)
            grid(r, 3) = String.Format("{0:0.0}", project.UnbebauterZustand.Verdunstung_mm)
            grid(r, 4) = String.Format("{0:0.0}", project.UnbebauterZustand.Entnahme_mm)
            grid(r, 5) = String.Format("{0:0.000}", project.UnbebauterZustand.aAbfluss)
            grid(r, 6) = String.Format("{0:0.000}", project.UnbebauterZustand.aGWN)
            grid(r, 7) = String.Format("{0:0.000}", project.UnbebauterZustand.aVerdunstung)
            grid(r, 8) = String.Format("{0:0.000}", project.UnbebauterZustand.aEntnahme)

            ' Calculate Sum of the 'a' values
            Dim refSum As Double = project.UnbebauterZustand.aAbfluss + project.UnbebauterZustand.aGWN + project.UnbebauterZustand.aVerdunstung + project.UnbebauterZustand.aEntnahme
            grid(r, 9) = String.Format("{0:0.000}", refSum)

            grid.Rows(r).Style = csRef

            ' 3. Variations
            For Each v As clsSystemVariante In project.VariantenListe
                r = grid.Rows.Add().Index
                grid(r, 0) = v.NameVariante

                If v.FehlerInBerechnung = "" Then
                    grid(r, 1) = String.Format("{0:0.0}", v.BebauterZustand.Abfluss_mm)
                    grid(r, 2) = String.Format("{0:0.0}", v.BebauterZustand.GWN_mm)
                    grid(r, 3) = String.Format("{0:0.0}", v.BebauterZustand.Verdunstung_mm)
                    grid(r, 4) = String.Format("{0:0.0}", v.BebauterZustand.Entnahme_mm)
                    grid(r, 5) = String.Format("{0:0.000}", v.BebauterZustand.aAbfluss)
                    grid(r, 6) = String.Format("{0:0.000}", v.BebauterZustand.aGWN)
                    grid(r, 7) = String.Format("{0:0.000}", v.BebauterZustand.aVerdunstung)
                    grid(r, 8) = String.Format("{0:0.000}", v.BebauterZustand.aEntnahme)
                Else
                    ' A variant with a calculation error shows "NaN" in columns 1 to 8.
                    For c As Integer = 1 To 8
                        grid(r, c) = "NaN"
                    Next
                End If

                ' The sum is still computed from the stored values, even for a variant whose other
                ' cells show "NaN".
                Dim sum As Double = v.BebauterZustand.aAbfluss + v.BebauterZustand.aGWN + v.BebauterZustand.aVerdunstung + v.BebauterZustand.aEntnahme
                grid(r, 9) = String.Format("{0:0.000}", sum)

                ' Highlight Current Selection
                If v.IDVariante = CurrentVarianteID Then
                    ' The style name carries the variant ID, and only the row whose ID equals
                    ' CurrentVarianteID gets it.
                    Dim styleName = "Current_" & v.IDVariante.ToString

                    Dim csHighlight As CellStyle
                    If grid.Styles.Contains(styleName) Then
                        csHighlight = grid.Styles(styleName)
                    Else
                        csHighlight = grid.Styles.Add(styleName)
                        csHighlight.BackColor = Color.LightBlue
                    End If

                    grid.Rows(r).Style = csHighlight
                End If
            Next

            ' 4. Formatting
            grid.AutoSizeCols()
            grid.Cols(0).TextAlign = TextAlignEnum.LeftCenter

            ' Set text alignment for numbers to right
            For c As Integer = 1 To grid.Cols.Count - 1
                grid.Cols(c).TextAlign = TextAlignEnum.RightCenter
            Next

            grid.AllowEditing = False

            ' Keeps the header row fixed while the data rows scroll.
            grid.Rows.Fixed = 1

        Catch ex As Exception
            MessageBox.Show("Fehler beim Aktualisieren der Ausgabe-Tabelle: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Form Load"
    Public Sub New()

        ' Initialisiere den Lizenzstatus
        BoLicTimeBased = False
        ' CDate parses FINAL_DATE with the current culture's date rules.
        FinalDate = CDate(FINAL_DATE)
        BoMeOnclosing = False
        CurrentkfWert = 0

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region "Form Events Load, Close, EventsNotProjectDependend"

    Private Sub WABILA_Main_RibbonForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'license and variant settings
            clsWABILAOptions.settings = New clsWABILAOptions
            ' Options are loaded first because later steps read them, e.g. the recent-projects
            ' list in Setlastprojects.
            clsWABILAOptions.settings.LoadOptions()

            ' Lade Ribbon-Layout aus Datei
            LoadRibbonLayout()

            ' License and Variant
            If Not CheckLicense() Then
                HandleUnlicensed()
                ' HandleUnlicensed sets this flag when the user refuses demo mode and the form is
                ' closing, so project setup is skipped.
                If BoMeOnclosing Then
                    Exit Sub
                End If
            End If


            ' Initialize project and UI
            InitProject()
            Setlastprojects()

        Catch ex As Exception
            MessageBox.Show("Fehler beim Laden: " & ex.Message)
        End Try
    End Sub

    Private Function CheckLicense() As Boolean
        ' A time-based license before FinalDate hides the registration buttons and skips the
        ' registration check; every other case shows them and depends on the registration result.
        If Now < FinalDate And BoLicTimeBased = True Then
            RibbonButton_EIN_A1022.Visible = False
            RibbonButton_EIN_A1024.Visible = False
            Return True
        Else
            RibbonButton_EIN_A1022.Visible = True
            RibbonButton_EIN_A1024.Visible = True
            Return WaBiLa_cr.WABILARegistrierung.WABILA_dt_Registrierung
        End If
    End Function

    Private Sub HandleUnlicensed()
        info_über_WABILA.ShowDialog()
        ' Cleared first, so only a refusal of demo mode below leaves it set.
        BoMeOnclosing = False

        ' Handle licensing and demo mode
        If Not WaBiLa_cr.WABILARegistrierung.WABILA_dt_Registrierung Then
            If MsgBox("WABILA ist nicht registriert! Soll der Demomodus gestartet werden!", vbYesNo, "Keine Lizenz") = MsgBoxResult.Yes Then
                IsDemoModus = True
                DemoModusIni()
            Else
                ' Cell handling is switched off before closing, so grid events raised during
                ' shutdown do no work.
                AllowCellChanges = False
                BoMeOnclosing = True
                Me.Close()
                Exit Sub
            End If
        Else
            IsDemoModus = False ' Ensure demo mode is not activated if successfully registered
        End If
    End Sub


    Private Sub InitProject()

        'Init Events and CellStyles
        AllowCellChanges = False

        'Cellstyles, Buttonstyles
        Dim g As C1FlexGrid = fg_eingabe
        'FlexGrid
        CSFlaecheRow = g.Styles.Add("FlaecheReihe")

        CSFlaecheItems = g.Styles.Add("FlaecheItems")
        ' The combo list offers the surface types; the measure styles below get the measure types.
        CSFlaecheItems.ComboList = Definitionen.GetTypenComboString(Definitionen.FlRWB.Fläche)

        CSMassnahmeRow = g.Styles.Add("MassnahmeReihe")
        CSMassnahmeRow.BackColor = Color.LightGray

        CSMassnahmeItems = g.Styles.Add("MassnahmeItems")
        CSMassnahmeItems.ComboList = Definitionen.GetTypenComboString(Definitionen.FlRWB.Maßnahme)
        g = Nothing

        ' Initialisiere die Summary Grid
        Call InitSummaryGrid()
        InitializeDragDrop()

        'init Ternary
        ternaryBox = New TernaryPictureBox
        C1DockingTabPage_Dreiecke.Controls.Add(ternaryBox)
        ternaryBox.Dock = DockStyle.Fill

        'Init New Project
        NewProject()

        'Demomodus Check
        DemoModusCheck()

        'set header (title)
        SetHeader()

        'Set projectdependent user-controls
        project.LoadDefaultParameter()


        ' Initialize RibbonApplicationMenu_Datei.RightPaneItems('User paths/folders' for wabila) to clear existing menu items (if any)
        RibbonApplicationMenu_Datei.RightPaneItems.Clear()

        ' Version
        ' Get the file version attribute from the assembly
        Dim versionText As String = Reflection.Assembly.GetExecutingAssembly().GetCustomAttribute(Of Reflection.AssemblyFileVersionAttribute)()?.Version

        ' Info Panel
        ' Lizenz-Typ Anzeigen
        If BoLicTimeBased Then
            RibbonLabel_Version.Text = "|  Demoversion bis " & FinalDate.ToString("dd.MM.yyyy") & " | Version: " & versionText
        Else
            RibbonLabel_Version.Text = "|  Version: " & versionText
        End If

        'allow updates
        AllowCellChanges = True

        'reset fg_eingabe change (ist über re-init notwendig)
        AddHandler fg_eingabe.CellChanged, AddressOf fg_Eingabe_CellChanged
        AddHandler fg_eingabe.BeforeEdit, AddressOf fg_eingabe_BeforeEdit

        'Base Data from Project
        SetBaseDataFromProject()

        'calculate and update
        Calculate()

    End Sub

    Private Sub SetBaseDataFromProject()

        ' Set the Numebox Ranges
        RibbonNumericBox_Flaeche.Minimum = 0
        ' Area may go up to 10,000,000,000 m²; kf up to 10,000; precipitation, potential
        ' evaporation and the mm values up to 2,000; the a, g and v shares from 0 to 1.
        RibbonNumericBox_Flaeche.Maximum = 10000000000

        RibbonNumericBox_kf.Minimum = 0
        RibbonNumericBox_kf.Maximum = 10000

        RibbonNumericBox_Niederschlag.Minimum = 0
        RibbonNumericBox_Niederschlag.Maximum = 2000


        RibbonNumericBox_ETp.Minimum = 0
        RibbonNumericBox_ETp.Maximum = 2000

        RibbonNumericBox_amm.Minimum = 0
        RibbonNumericBox_amm.Maximum = 2000
        RibbonNumericBox_gmm.Minimum = 0
        RibbonNumericBox_gmm.Maximum = 2000
        RibbonNumericBox_vmm.Minimum = 0
        RibbonNumericBox_vmm.Maximum = 2000

        RibbonNumericBox_a.Minimum = 0
        RibbonNumericBox_a.Maximum = 1
        RibbonNumericBox_g.Minimum = 0
        RibbonNumericBox_g.Maximum = 1
        RibbonNumericBox_v.Minimum = 0
        RibbonNumericBox_v.Maximum = 1

        ' Base Data from Project
        RibbonNumericBox_Flaeche.Value = project.UnbebauterZustand.Groesse_m2

        RibbonNumericBox_kf.Value = project.UnbebauterZustand.kfWert_mmh
        RibbonNumericBox_Niederschlag.Value = project.UnbebauterZustand.Niederschlag_mm
        RibbonNumericBox_ETp.Value = project.UnbebauterZustand.Verdunstung_mm_pot

        RibbonNumericBox_a.Value = project.UnbebauterZustand.aAbfluss
        RibbonNumericBox_amm.Value = project.UnbebauterZustand.Abfluss_mm

        RibbonNumericBox_g.Value = project.UnbebauterZustand.aGWN
        RibbonNumericBox_gmm.Value = project.UnbebauterZustand.GWN_mm

        RibbonNumericBox_v.Value = project.UnbebauterZustand.aVerdunstung
        RibbonNumericBox_vmm.Value = project.UnbebauterZustand.Verdunstung_mm

        ' Set basic soilparameters
        RibbonComboBox_Boden.Text = project.UnbebauterZustand.GWNeuData.GWNeuData.BodenBeschreibung
        RibbonComboBox_Gefaelle.Text = project.UnbebauterZustand.GWNeuData.GWNeuData.ReliefGefalleProzentBeschreibung
        RibbonComboBox_Grundwasserflurabstand.Text = project.UnbebauterZustand.GWNeuData.GWNeuData.GWFlurBeschreibung

    End Sub

    Private Sub WABILA_Main_RibbonForm1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Speichere Ribbon-Layout in Datei
            SaveRibbonLayout()

            ' There is no save prompt in demo mode or without a project.
            If (IsNothing(project)) Or (IsDemoModus = True) Then
                Exit Sub
            End If
            Dim DialogR As MsgBoxResult = MsgBox("Soll das aktuelle Projekt gespeichert werden?", MsgBoxStyle.YesNoCancel, "Speichern?")
            If DialogR = MsgBoxResult.Cancel Then
                ' Cancel keeps the form open; the options below are still saved, as they are for
                ' Yes and No.
                e.Cancel = True
            ElseIf DialogR = MsgBoxResult.Yes Then
                If IsNothing(project.FileAndPath) Then
                    ' A project without a file goes through Save As; if that dialog is cancelled,
                    ' nothing is saved and the form still closes.
                    SpeichernUnterToolStripMenuItem_Click()
                Else
                    ' A failed save has shown its error; the form stays open, so the work is not lost.
                    If project.Save(project.VariantenListe) <> "" Then e.Cancel = True
                End If

                If Not e.Cancel Then AllowCellChanges = False
            Else
                project = Nothing
            End If

            clsWABILAOptions.settings.SaveOptions()
        Catch ex As Exception

        End Try

    End Sub


#End Region

#Region "Menues & Buttons"

    Private Sub NeuToolStripMenuItem_Click() Handles RibbonButton_New.Click
        If CheckOpenedProject() = False Then
            Exit Sub
        End If

        AllowCellChanges = False
        NewProject()
        SetHeader()
        AllowCellChanges = True
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_close.Click
        ' FormClosing asks the save question once (as for the window's X) and saves the options.
        Me.Close()
    End Sub

    Private Sub ÖffnenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButton_open.Click
        ' Wenn ein Projekt geöffnet ist, frage, ob gespeichert werden soll
        If CheckOpenedProject() = False Then
            Exit Sub
        End If

        Dim openDialog As New OpenFileDialog() With {
        .Filter = "WaBiLa Projekt | *.wxl",
        .Multiselect = False ' Mehrfachauswahl von Dateien ist nicht erlaubt
    }

        ' Wenn der Benutzer eine Datei auswählt, öffne das Projekt
        If openDialog.ShowDialog() = DialogResult.OK Then
            open_project(openDialog.FileName)
        Else
            ' Kein Projekt geöffnet, erstelle ein neues Projekt

            NeuToolStripMenuItem_Click()
        End If

    End Sub


    Private Sub SpeichernToolStripMenuItem_Click() Handles RibbonButton_save.Click
        ' Projekt speichern
        If (IsNothing(project)) = True Then
            Exit Sub
        End If
        If IsNothing(project.FileAndPath) = True Then
            SpeichernUnterToolStripMenuItem_Click()
        Else
            project.Save(project.VariantenListe)
        End If
        SetHeader()
    End Sub
    Private Sub SpeichernUnterToolStripMenuItem_Click() Handles RibbonButton_saveAs.Click
        If IsNothing(project) Then
            Exit Sub
        End If
        Dim saveDialog As New SaveFileDialog With {
            .Filter = "WaBiLa Projekt | *.wxl"
            }
        ' On cancel, FileAndPath stays unchanged and nothing is saved.
        If (saveDialog.ShowDialog() <> DialogResult.OK) Then Exit Sub

        ' Erstelle ein neues FileInfo-Objekt fuer das ausgewaehlte Projekt und speichere es
        project.FileAndPath = New IO.FileInfo(saveDialog.FileName)
        project.Save(project.VariantenListe)
        SetHeader()
        ' Only a save under a new name adds the file to the recent list.
        lastproject_setnew(project.FileAndPath.FullName)
    End Sub


    Private Sub SetHeader()
        ' Setze den Titel des Formulars
        Try
            If IsNothing(project) = True Then
                Exit Sub
            End If

            If IsDemoModus = True Then
                Me.Text = "Wasserbilanz-Expert Testversion"
            ElseIf IsNothing(project.FileAndPath) = False Then
                ' Shows the file name without its extension, e.g. "Bau.wxl" becomes "Bau".
                Me.Text = "Wasserbilanz-Expert - <" + project.FileAndPath.Name.Substring(0, (project.FileAndPath.Name.Length - project.FileAndPath.Extension.Length)) + ">"
            Else
                Me.Text = "Wasserbilanz-Expert - <keine Datei>"
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub Setlastprojects()
        'Last Projects
        Try
            ' Löschen vorhandener Schaltflächen in der RibbonMenu_openlast
            RibbonMenu_openlast.Items.Clear()

            ' The menu was cleared above, so demo mode shows an empty recent list.
            If IsDemoModus = True Then
                Exit Sub
            End If

            ' Überprüfen, ob es zuletzt geöffnete Projekte gibt
            If clsWABILAOptions.settings.last_projects.Count = 0 Then
                Dim emptyLabel As New RibbonLabel() With {.Text = "(keine Dateien)"}
                RibbonMenu_openlast.Items.Add(emptyLabel)
                Exit Sub
            End If

            ' Durchlaufen der zuletzt geöffneten Projekte und Erstellen von Schaltflächen
            Dim i = 1
            For Each datei As String In clsWABILAOptions.settings.last_projects
                Dim info As New FileInfo(datei)
                Dim projectButton As New RibbonButton() With {
                    .Text = i.ToString & "  " & info.Name,
                    .ToolTip = info.FullName,
                    .Tag = info.FullName
                }
                AddHandler projectButton.Click, AddressOf RibbonLastProject_Click ' Verbindung der Schaltfläche zum Event-Handler herstellen
                RibbonMenu_openlast.Items.Add(projectButton) ' Hinzufügen der Schaltfläche zur RibbonMenu_openlast
                i = i + 1
            Next

        Catch ex As Exception
            MessageBox.Show("Fehler beim Hinzufügen der letzten Projekte: " & ex.Message)
        End Try

    End Sub

    Private Sub RibbonLastProject_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Überprüfen, ob der Sender ein RibbonButton ist
        Dim projectButton As RibbonButton = TryCast(sender, RibbonButton)
        If projectButton Is Nothing Then
            Return
        End If

        ' Den Dateipfad aus dem Tag des Buttons extrahieren
        Dim filePath As String = CStr(projectButton.Tag)

        ' Überprüfen, ob ein Projekt bereits geöffnet ist und fragen, ob gespeichert werden soll
        If CheckOpenedProject() = False Then
            Exit Sub
        End If

        ' Das Projekt öffnen
        open_project(filePath)
    End Sub

    Sub lastproject_openproject(ByVal sender As ToolStripItem, ByVal e As EventArgs)

        'Projekt offen, fragen ob sichern
        If CheckOpenedProject() = False Then
            Exit Sub
        End If
        open_project(sender.Text)

    End Sub

    Sub lastproject_setnew(datei As String)
        With clsWABILAOptions.settings

            'neue Datei am Anfang setzen
            If .last_projects.Contains(datei) Then Exit Sub
            .last_projects.Insert(0, datei)

            'Liste kürzen
            If .last_projects.Count > .last_projects_number Then
                ' Removes everything past the allowed count, e.g. with last_projects_number 5 and
                ' 6 entries, one entry at index 5 is removed.
                .last_projects.RemoveRange(.last_projects_number, .last_projects.Count - .last_projects_number)
            End If

        End With
        Setlastprojects()

    End Sub

    Private Sub open_project(FileName As String)

        'Projekt laden
        project = New clsSystem(FileName, False)
        'kfWert FullProjekt
        CurrentkfWert = project.UnbebauterZustand.kfWert_mmh

        'Update Abbildung und Beschriftung
        clsSystem.CurrentVariante = project.VariantenListe.Item(0)
        ' The first variant becomes current; loading needs at least one variant in the file.
        CurrentVarianteID = clsSystem.CurrentVariante.IDVariante

        'Header setzen
        SetHeader()

        'Variantenbox erstellen
        RibbonComboBox_Variante.Items.Clear()
        For Each Variante_ As clsSystemVariante In project.VariantenListe
            RibbonComboBox_Variante.Items.Add(Variante_.NameVariante)
        Next
        RibbonComboBox_Variante.Text = project.VariantenListe.Item(0).NameVariante

        'Binding Reset, für die UnbebauterZustand propertys
        'no supress InitFormFire setzt Flache und kf neu.... not neccesary here
        project.UnbebauterZustand.CalculateAufteilungsfaktoren()
        Me.BindingSource_unbebauterZustand.DataSource = project.UnbebauterZustand

        SetBaseDataFromProject()

        'update
        Me._isLayoutInitialized = False 'Damit das Layout neu geladen wird
        Calculate()

        ' Setzen der ComboList für fg_Eingabe speziell hier, da sonst das event CellbeforeEdit durch setzen/clear/load ausgelöst wird
        Dim ElementTypColumn = fg_eingabe.Cols("ElementTypCaption")
        ElementTypColumn.ComboList = Definitionen.GetTypenComboString(Definitionen.FlRWB.Fläche)

        'Über Menuepunkt aufrufen
        lastproject_setnew(FileName)

    End Sub

    ''' <summary>
    ''' Returns False only when the user cancels; No discards the current project, and Yes saves it
    ''' as Save (ribbon) does: through Save as if it has no file yet.
    ''' </summary>
    Private Function CheckOpenedProject() As Boolean

        'open project or new project with values
        If IsNothing(project) = False Then

            'Projekt offen, fragen ob sichern
            If project.IsProjectSaved = False Then

                Dim DialogR As MsgBoxResult = MsgBox("Soll das aktuelle Projekt gespeichert werden?", MsgBoxStyle.YesNoCancel, "Speichern?")
                If DialogR = MsgBoxResult.Cancel Then
                    Return False
                ElseIf DialogR = MsgBoxResult.Yes Then
                    SpeichernToolStripMenuItem_Click()
                    Return True
                Else
                    project = Nothing
                    Return True
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

#End Region

#Region "CalcButtons"


#End Region

#Region "Eigenschaften, Abbildung, Beschriftung"
#End Region

End Class
