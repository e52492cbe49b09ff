<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_unbebauterZustand
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_unbebauterZustand))
        Me.C1DockingTab_Allgemein = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPageWB = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel13 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_PEingabe = New C1.Win.C1InputPanel.InputNumericBox()
        Me.BindingSource_unbebauterZustand = New System.Windows.Forms.BindingSource(Me.components)
        Me.InputLabel14 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_ETp_Eingabe = New C1.Win.C1InputPanel.InputNumericBox()
        Me.grpBerechnung = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.rbtnEingabe = New C1.Win.C1InputPanel.InputRadioButton()
        Me.rbtnGWNeu = New C1.Win.C1InputPanel.InputRadioButton()
        Me.rbtnFläche = New C1.Win.C1InputPanel.InputRadioButton()
        Me.grpGWNEU = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmbETpClass = New C1.Win.C1InputPanel.InputComboBox()
        Me.BindingSource_GWNEU = New System.Windows.Forms.BindingSource(Me.components)
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmbBoden = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel4 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmbNutzung = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel5 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmbRelief = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel6 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmbGWFlur = New C1.Win.C1InputPanel.InputComboBox()
        Me.grpAufteilungswerte = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel7 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_a_mm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel10 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_a = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel8 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_g_mm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel11 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_g = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel9 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_v_mm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel12 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_v = New C1.Win.C1InputPanel.InputNumericBox()
        Me.C1DockingTabPage_EingabeFlächen = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.C1InputPanel_Flächen = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader6 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputDataNavigator1 = New C1.Win.C1InputPanel.InputDataNavigator()
        Me.InputGroupHeader7 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel22 = New C1.Win.C1InputPanel.InputLabel()
        Me.txt_2Name = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputLabel29 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2ID = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel30 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2Groesse = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2kf = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel15 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2P = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel16 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2ETp = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader3 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.rbtn_2Eingabe = New C1.Win.C1InputPanel.InputRadioButton()
        Me.rbtn2_GWNeu = New C1.Win.C1InputPanel.InputRadioButton()
        Me.grp_2GWNEU = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel17 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmb_2ETp = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel18 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmb_2boden = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel19 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmb_2Nutzung = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel20 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmb_2Gefälle = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel21 = New C1.Win.C1InputPanel.InputLabel()
        Me.cmb_2GW = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputGroupHeader5 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel23 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2RD = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel24 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2a = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel25 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2GWN = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel26 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2g = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel27 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2ETa = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel28 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_2v = New C1.Win.C1InputPanel.InputNumericBox()
        CType(Me.C1DockingTab_Allgemein, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab_Allgemein.SuspendLayout()
        Me.C1DockingTabPageWB.SuspendLayout()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_GWNEU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage_EingabeFlächen.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.C1InputPanel_Flächen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1DockingTab_Allgemein
        '
        Me.C1DockingTab_Allgemein.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1DockingTab_Allgemein.Controls.Add(Me.C1DockingTabPageWB)
        Me.C1DockingTab_Allgemein.Controls.Add(Me.C1DockingTabPage_EingabeFlächen)
        Me.C1DockingTab_Allgemein.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab_Allgemein.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTab_Allgemein.Name = "C1DockingTab_Allgemein"
        Me.C1DockingTab_Allgemein.SelectedIndex = 1
        Me.C1DockingTab_Allgemein.ShowSingleTab = False
        Me.C1DockingTab_Allgemein.Size = New System.Drawing.Size(803, 601)
        Me.C1DockingTab_Allgemein.TabIndex = 1
        Me.C1DockingTab_Allgemein.VisualStyle = C1.Win.C1Command.VisualStyle.Office2010Black
        Me.C1DockingTab_Allgemein.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Black
        '
        'C1DockingTabPageWB
        '
        Me.C1DockingTabPageWB.Controls.Add(Me.C1InputPanel1)
        Me.C1DockingTabPageWB.Location = New System.Drawing.Point(0, 24)
        Me.C1DockingTabPageWB.Name = "C1DockingTabPageWB"
        Me.C1DockingTabPageWB.Size = New System.Drawing.Size(803, 577)
        Me.C1DockingTabPageWB.TabIndex = 0
        Me.C1DockingTabPageWB.Text = "Wasserbilanz"
        '
        'C1InputPanel1
        '
        Me.C1InputPanel1.AutoSizeElement = C1.Framework.AutoSizeElement.[Both]
        Me.C1InputPanel1.DesignScaleFactor = 1.000793!
        Me.C1InputPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel13)
        Me.C1InputPanel1.Items.Add(Me.num_PEingabe)
        Me.C1InputPanel1.Items.Add(Me.InputLabel14)
        Me.C1InputPanel1.Items.Add(Me.num_ETp_Eingabe)
        Me.C1InputPanel1.Items.Add(Me.grpBerechnung)
        Me.C1InputPanel1.Items.Add(Me.rbtnEingabe)
        Me.C1InputPanel1.Items.Add(Me.rbtnGWNeu)
        Me.C1InputPanel1.Items.Add(Me.rbtnFläche)
        Me.C1InputPanel1.Items.Add(Me.grpGWNEU)
        Me.C1InputPanel1.Items.Add(Me.InputLabel1)
        Me.C1InputPanel1.Items.Add(Me.cmbETpClass)
        Me.C1InputPanel1.Items.Add(Me.InputLabel3)
        Me.C1InputPanel1.Items.Add(Me.cmbBoden)
        Me.C1InputPanel1.Items.Add(Me.InputLabel4)
        Me.C1InputPanel1.Items.Add(Me.cmbNutzung)
        Me.C1InputPanel1.Items.Add(Me.InputLabel5)
        Me.C1InputPanel1.Items.Add(Me.cmbRelief)
        Me.C1InputPanel1.Items.Add(Me.InputLabel6)
        Me.C1InputPanel1.Items.Add(Me.cmbGWFlur)
        Me.C1InputPanel1.Items.Add(Me.grpAufteilungswerte)
        Me.C1InputPanel1.Items.Add(Me.InputLabel7)
        Me.C1InputPanel1.Items.Add(Me.num_a_mm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel10)
        Me.C1InputPanel1.Items.Add(Me.num_a)
        Me.C1InputPanel1.Items.Add(Me.InputLabel8)
        Me.C1InputPanel1.Items.Add(Me.num_g_mm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel11)
        Me.C1InputPanel1.Items.Add(Me.num_g)
        Me.C1InputPanel1.Items.Add(Me.InputLabel9)
        Me.C1InputPanel1.Items.Add(Me.num_v_mm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel12)
        Me.C1InputPanel1.Items.Add(Me.num_v)
        Me.C1InputPanel1.Location = New System.Drawing.Point(0, 0)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(803, 577)
        Me.C1InputPanel1.TabIndex = 1
        Me.C1InputPanel1.VisualStyle = C1.Win.C1InputPanel.VisualStyle.Office2010Black
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Klimadaten"
        '
        'InputLabel13
        '
        Me.InputLabel13.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel13.Name = "InputLabel13"
        Me.InputLabel13.Text = "P (mm/a)"
        Me.InputLabel13.Width = 100
        '
        'num_PEingabe
        '
        Me.num_PEingabe.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "Niederschlag_mm", True))
        Me.num_PEingabe.DecimalPlaces = 0
        Me.num_PEingabe.Format = "n"
        Me.num_PEingabe.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_PEingabe.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.num_PEingabe.Minimum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.num_PEingabe.Name = "num_PEingabe"
        Me.num_PEingabe.Value = New Decimal(New Integer() {800, 0, 0, 0})
        '
        'BindingSource_unbebauterZustand
        '
        '
        'InputLabel14
        '
        Me.InputLabel14.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel14.Name = "InputLabel14"
        Me.InputLabel14.Text = "ETp (mm/a)"
        Me.InputLabel14.Width = 100
        '
        'num_ETp_Eingabe
        '
        Me.num_ETp_Eingabe.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "Verdunstung_mm_pot", True))
        Me.num_ETp_Eingabe.DecimalPlaces = 0
        Me.num_ETp_Eingabe.Format = "n"
        Me.num_ETp_Eingabe.Increment = New Decimal(New Integer() {25, 0, 0, 0})
        Me.num_ETp_Eingabe.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.num_ETp_Eingabe.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.num_ETp_Eingabe.Name = "num_ETp_Eingabe"
        Me.num_ETp_Eingabe.Value = New Decimal(New Integer() {550, 0, 0, 0})
        '
        'grpBerechnung
        '
        Me.grpBerechnung.Name = "grpBerechnung"
        Me.grpBerechnung.Text = "Berechnungsverfahren"
        '
        'rbtnEingabe
        '
        Me.rbtnEingabe.Checked = True
        Me.rbtnEingabe.Name = "rbtnEingabe"
        Me.rbtnEingabe.Text = "Eingabe"
        '
        'rbtnGWNeu
        '
        Me.rbtnGWNeu.Name = "rbtnGWNeu"
        Me.rbtnGWNeu.Text = "Berechnung mit GWNeu nach Meßer"
        '
        'rbtnFläche
        '
        Me.rbtnFläche.Name = "rbtnFläche"
        Me.rbtnFläche.Text = "mehrere Flächen"
        '
        'grpGWNEU
        '
        Me.grpGWNEU.Collapsible = True
        Me.grpGWNEU.Name = "grpGWNEU"
        Me.grpGWNEU.Text = "Eingangsdaten GWNeu"
        '
        'InputLabel1
        '
        Me.InputLabel1.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "ETp Klasse (mm/a)"
        Me.InputLabel1.Width = 150
        '
        'cmbETpClass
        '
        Me.cmbETpClass.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource_GWNEU, "KlimaBeschreibung", True))
        Me.cmbETpClass.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbETpClass.Enabled = False
        Me.cmbETpClass.Name = "cmbETpClass"
        Me.cmbETpClass.ReadOnly = True
        Me.cmbETpClass.Width = 200
        '
        'BindingSource_GWNEU
        '
        '
        'InputLabel3
        '
        Me.InputLabel3.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Text = "Boden"
        Me.InputLabel3.Width = 150
        '
        'cmbBoden
        '
        Me.cmbBoden.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource_GWNEU, "BodenBeschreibung", True))
        Me.cmbBoden.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbBoden.Name = "cmbBoden"
        Me.cmbBoden.Width = 200
        '
        'InputLabel4
        '
        Me.InputLabel4.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel4.Name = "InputLabel4"
        Me.InputLabel4.Text = "Nutzung"
        Me.InputLabel4.Width = 150
        '
        'cmbNutzung
        '
        Me.cmbNutzung.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource_GWNEU, "NutzungBeschreibung", True))
        Me.cmbNutzung.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbNutzung.Name = "cmbNutzung"
        Me.cmbNutzung.Width = 200
        '
        'InputLabel5
        '
        Me.InputLabel5.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel5.Name = "InputLabel5"
        Me.InputLabel5.Text = "Reliefenergie (m/km²)"
        Me.InputLabel5.Width = 150
        '
        'cmbRelief
        '
        Me.cmbRelief.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource_GWNEU, "ReliefBeschreibung", True))
        Me.cmbRelief.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbRelief.Name = "cmbRelief"
        Me.cmbRelief.Width = 200
        '
        'InputLabel6
        '
        Me.InputLabel6.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel6.Name = "InputLabel6"
        Me.InputLabel6.Text = "GW-Flurabstand (m)"
        Me.InputLabel6.Width = 150
        '
        'cmbGWFlur
        '
        Me.cmbGWFlur.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource_GWNEU, "GWFlurBeschreibung", True))
        Me.cmbGWFlur.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbGWFlur.Name = "cmbGWFlur"
        Me.cmbGWFlur.Width = 200
        '
        'grpAufteilungswerte
        '
        Me.grpAufteilungswerte.Name = "grpAufteilungswerte"
        Me.grpAufteilungswerte.Text = "Aufteilungswerte"
        '
        'InputLabel7
        '
        Me.InputLabel7.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel7.Name = "InputLabel7"
        Me.InputLabel7.Text = "RD (mm/a)"
        Me.InputLabel7.Width = 100
        '
        'num_a_mm
        '
        Me.num_a_mm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_a_mm.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "Abfluss_mm", True))
        Me.num_a_mm.DecimalPlaces = 0
        Me.num_a_mm.Format = "n"
        Me.num_a_mm.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_a_mm.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_a_mm.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_a_mm.Name = "num_a_mm"
        Me.num_a_mm.ShowSpinButtons = False
        Me.num_a_mm.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel10
        '
        Me.InputLabel10.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel10.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel10.Name = "InputLabel10"
        Me.InputLabel10.Text = "a (-)"
        Me.InputLabel10.Width = 50
        '
        'num_a
        '
        Me.num_a.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "aAbfluss", True))
        Me.num_a.DecimalPlaces = 3
        Me.num_a.Enabled = False
        Me.num_a.Format = "n"
        Me.num_a.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_a.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_a.Name = "num_a"
        Me.num_a.ReadOnly = True
        Me.num_a.ShowSpinButtons = False
        '
        'InputLabel8
        '
        Me.InputLabel8.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel8.Name = "InputLabel8"
        Me.InputLabel8.Text = "GWN (mm/a)"
        Me.InputLabel8.Width = 100
        '
        'num_g_mm
        '
        Me.num_g_mm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_g_mm.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "GWN_mm", True))
        Me.num_g_mm.DecimalPlaces = 0
        Me.num_g_mm.Format = "n"
        Me.num_g_mm.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_g_mm.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_g_mm.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_g_mm.Name = "num_g_mm"
        Me.num_g_mm.ShowSpinButtons = False
        Me.num_g_mm.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel11
        '
        Me.InputLabel11.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel11.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel11.Name = "InputLabel11"
        Me.InputLabel11.Text = "g (-)"
        Me.InputLabel11.Width = 50
        '
        'num_g
        '
        Me.num_g.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "aGWN", True))
        Me.num_g.DecimalPlaces = 3
        Me.num_g.Enabled = False
        Me.num_g.Format = "n"
        Me.num_g.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_g.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_g.Name = "num_g"
        Me.num_g.ReadOnly = True
        Me.num_g.ShowSpinButtons = False
        '
        'InputLabel9
        '
        Me.InputLabel9.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel9.Name = "InputLabel9"
        Me.InputLabel9.Text = "ETa (mm/a)"
        Me.InputLabel9.Width = 100
        '
        'num_v_mm
        '
        Me.num_v_mm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_v_mm.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "Verdunstung_mm", True))
        Me.num_v_mm.DecimalPlaces = 0
        Me.num_v_mm.Format = "n"
        Me.num_v_mm.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_v_mm.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_v_mm.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_v_mm.Name = "num_v_mm"
        Me.num_v_mm.ShowSpinButtons = False
        Me.num_v_mm.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel12
        '
        Me.InputLabel12.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel12.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel12.Name = "InputLabel12"
        Me.InputLabel12.Text = "v (-)"
        Me.InputLabel12.Width = 50
        '
        'num_v
        '
        Me.num_v.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSource_unbebauterZustand, "aVerdunstung", True))
        Me.num_v.DecimalPlaces = 3
        Me.num_v.Enabled = False
        Me.num_v.Format = "n"
        Me.num_v.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_v.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_v.Name = "num_v"
        Me.num_v.ReadOnly = True
        Me.num_v.ShowSpinButtons = False
        '
        'C1DockingTabPage_EingabeFlächen
        '
        Me.C1DockingTabPage_EingabeFlächen.Controls.Add(Me.C1Sizer1)
        Me.C1DockingTabPage_EingabeFlächen.Location = New System.Drawing.Point(0, 24)
        Me.C1DockingTabPage_EingabeFlächen.Name = "C1DockingTabPage_EingabeFlächen"
        Me.C1DockingTabPage_EingabeFlächen.Size = New System.Drawing.Size(803, 577)
        Me.C1DockingTabPage_EingabeFlächen.TabIndex = 1
        Me.C1DockingTabPage_EingabeFlächen.Text = "Eingabe Flächen"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.C1Sizer1.Controls.Add(Me.C1InputPanel_Flächen)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = "98.6135181975737:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "99.0037359900374:False:False;"
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 0)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Size = New System.Drawing.Size(803, 577)
        Me.C1Sizer1.TabIndex = 0
        Me.C1Sizer1.Text = "C1Sizer1"
        '
        'C1InputPanel_Flächen
        '
        Me.C1InputPanel_Flächen.AutoSizeElement = C1.Framework.AutoSizeElement.[Both]
        Me.C1InputPanel_Flächen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1InputPanel_Flächen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputGroupHeader6)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputDataNavigator1)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputGroupHeader7)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel22)
        Me.C1InputPanel_Flächen.Items.Add(Me.txt_2Name)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel29)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2ID)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel30)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2Groesse)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel2)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2kf)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel15)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2P)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel16)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2ETp)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputGroupHeader3)
        Me.C1InputPanel_Flächen.Items.Add(Me.rbtn_2Eingabe)
        Me.C1InputPanel_Flächen.Items.Add(Me.rbtn2_GWNeu)
        Me.C1InputPanel_Flächen.Items.Add(Me.grp_2GWNEU)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel17)
        Me.C1InputPanel_Flächen.Items.Add(Me.cmb_2ETp)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel18)
        Me.C1InputPanel_Flächen.Items.Add(Me.cmb_2boden)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel19)
        Me.C1InputPanel_Flächen.Items.Add(Me.cmb_2Nutzung)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel20)
        Me.C1InputPanel_Flächen.Items.Add(Me.cmb_2Gefälle)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel21)
        Me.C1InputPanel_Flächen.Items.Add(Me.cmb_2GW)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputGroupHeader5)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel23)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2RD)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel24)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2a)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel25)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2GWN)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel26)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2g)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel27)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2ETa)
        Me.C1InputPanel_Flächen.Items.Add(Me.InputLabel28)
        Me.C1InputPanel_Flächen.Items.Add(Me.num_2v)
        Me.C1InputPanel_Flächen.Location = New System.Drawing.Point(0, 0)
        Me.C1InputPanel_Flächen.Name = "C1InputPanel_Flächen"
        Me.C1InputPanel_Flächen.Size = New System.Drawing.Size(803, 577)
        Me.C1InputPanel_Flächen.TabIndex = 2
        Me.C1InputPanel_Flächen.VisualStyle = C1.Win.C1InputPanel.VisualStyle.Office2010Black
        '
        'InputGroupHeader6
        '
        Me.InputGroupHeader6.Name = "InputGroupHeader6"
        Me.InputGroupHeader6.Text = "unbebaute Zustände"
        '
        'InputDataNavigator1
        '
        Me.InputDataNavigator1.AddNewImage = CType(resources.GetObject("InputDataNavigator1.AddNewImage"), System.Drawing.Image)
        Me.InputDataNavigator1.AddNewToolTip = "Add New"
        Me.InputDataNavigator1.ApplyImage = CType(resources.GetObject("InputDataNavigator1.ApplyImage"), System.Drawing.Image)
        Me.InputDataNavigator1.ApplyToolTip = "Apply Changes"
        Me.InputDataNavigator1.CancelImage = CType(resources.GetObject("InputDataNavigator1.CancelImage"), System.Drawing.Image)
        Me.InputDataNavigator1.CancelToolTip = "Cancel Changes"
        Me.InputDataNavigator1.DeleteImage = CType(resources.GetObject("InputDataNavigator1.DeleteImage"), System.Drawing.Image)
        Me.InputDataNavigator1.DeleteToolTip = "Delete"
        Me.InputDataNavigator1.EditImage = CType(resources.GetObject("InputDataNavigator1.EditImage"), System.Drawing.Image)
        Me.InputDataNavigator1.EditToolTip = "Edit"
        Me.InputDataNavigator1.MoveFirstImage = CType(resources.GetObject("InputDataNavigator1.MoveFirstImage"), System.Drawing.Image)
        Me.InputDataNavigator1.MoveFirstToolTip = "Move First"
        Me.InputDataNavigator1.MoveLastImage = CType(resources.GetObject("InputDataNavigator1.MoveLastImage"), System.Drawing.Image)
        Me.InputDataNavigator1.MoveLastToolTip = "Move Last"
        Me.InputDataNavigator1.MoveNextImage = CType(resources.GetObject("InputDataNavigator1.MoveNextImage"), System.Drawing.Image)
        Me.InputDataNavigator1.MoveNextToolTip = "Move Next"
        Me.InputDataNavigator1.MovePreviousImage = CType(resources.GetObject("InputDataNavigator1.MovePreviousImage"), System.Drawing.Image)
        Me.InputDataNavigator1.MovePreviousToolTip = "Move Previous"
        Me.InputDataNavigator1.Name = "InputDataNavigator1"
        Me.InputDataNavigator1.ReloadImage = CType(resources.GetObject("InputDataNavigator1.ReloadImage"), System.Drawing.Image)
        Me.InputDataNavigator1.ReloadToolTip = "Reload Data"
        Me.InputDataNavigator1.SaveImage = CType(resources.GetObject("InputDataNavigator1.SaveImage"), System.Drawing.Image)
        Me.InputDataNavigator1.SaveToolTip = "Save Data"
        '
        'InputGroupHeader7
        '
        Me.InputGroupHeader7.Name = "InputGroupHeader7"
        Me.InputGroupHeader7.Text = "Basisdaten"
        '
        'InputLabel22
        '
        Me.InputLabel22.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel22.Name = "InputLabel22"
        Me.InputLabel22.Text = "Name"
        Me.InputLabel22.Width = 100
        '
        'txt_2Name
        '
        Me.txt_2Name.Break = C1.Win.C1InputPanel.BreakType.None
        Me.txt_2Name.Name = "txt_2Name"
        Me.txt_2Name.Width = 200
        '
        'InputLabel29
        '
        Me.InputLabel29.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel29.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel29.Name = "InputLabel29"
        Me.InputLabel29.Text = "ID"
        Me.InputLabel29.Width = 100
        '
        'num_2ID
        '
        Me.num_2ID.Enabled = False
        Me.num_2ID.Name = "num_2ID"
        Me.num_2ID.ShowSpinButtons = False
        '
        'InputLabel30
        '
        Me.InputLabel30.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel30.Name = "InputLabel30"
        Me.InputLabel30.Text = "Größe (m²)"
        Me.InputLabel30.Width = 100
        '
        'num_2Groesse
        '
        Me.num_2Groesse.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_2Groesse.DecimalPlaces = 0
        Me.num_2Groesse.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.num_2Groesse.Name = "num_2Groesse"
        Me.num_2Groesse.ShowSpinButtons = False
        Me.num_2Groesse.Width = 200
        '
        'InputLabel2
        '
        Me.InputLabel2.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel2.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Text = "kf-Wert (mm/h)"
        Me.InputLabel2.Width = 100
        '
        'num_2kf
        '
        Me.num_2kf.DecimalPlaces = 3
        Me.num_2kf.Format = "n"
        Me.num_2kf.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.num_2kf.Name = "num_2kf"
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Klimadaten"
        '
        'InputLabel15
        '
        Me.InputLabel15.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel15.Name = "InputLabel15"
        Me.InputLabel15.Text = "P (mm/a)"
        Me.InputLabel15.Width = 100
        '
        'num_2P
        '
        Me.num_2P.DecimalPlaces = 0
        Me.num_2P.Format = "n"
        Me.num_2P.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_2P.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.num_2P.Minimum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.num_2P.Name = "num_2P"
        Me.num_2P.Value = New Decimal(New Integer() {800, 0, 0, 0})
        '
        'InputLabel16
        '
        Me.InputLabel16.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel16.Name = "InputLabel16"
        Me.InputLabel16.Text = "ETp (mm/a)"
        Me.InputLabel16.Width = 100
        '
        'num_2ETp
        '
        Me.num_2ETp.DecimalPlaces = 0
        Me.num_2ETp.Format = "n"
        Me.num_2ETp.Increment = New Decimal(New Integer() {25, 0, 0, 0})
        Me.num_2ETp.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.num_2ETp.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.num_2ETp.Name = "num_2ETp"
        Me.num_2ETp.Value = New Decimal(New Integer() {550, 0, 0, 0})
        '
        'InputGroupHeader3
        '
        Me.InputGroupHeader3.Name = "InputGroupHeader3"
        Me.InputGroupHeader3.Text = "Berechnungsverfahren"
        '
        'rbtn_2Eingabe
        '
        Me.rbtn_2Eingabe.Checked = True
        Me.rbtn_2Eingabe.Name = "rbtn_2Eingabe"
        Me.rbtn_2Eingabe.Text = "Eingabe"
        '
        'rbtn2_GWNeu
        '
        Me.rbtn2_GWNeu.Name = "rbtn2_GWNeu"
        Me.rbtn2_GWNeu.Text = "Berechnung mit GWNeu nach Meßer"
        '
        'grp_2GWNEU
        '
        Me.grp_2GWNEU.Collapsible = True
        Me.grp_2GWNEU.Name = "grp_2GWNEU"
        Me.grp_2GWNEU.Text = "Eingangsdaten GWNeu"
        '
        'InputLabel17
        '
        Me.InputLabel17.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel17.Name = "InputLabel17"
        Me.InputLabel17.Text = "ETp Klasse (mm/a)"
        Me.InputLabel17.Width = 150
        '
        'cmb_2ETp
        '
        Me.cmb_2ETp.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmb_2ETp.Enabled = False
        Me.cmb_2ETp.Name = "cmb_2ETp"
        Me.cmb_2ETp.ReadOnly = True
        Me.cmb_2ETp.Width = 200
        '
        'InputLabel18
        '
        Me.InputLabel18.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel18.Name = "InputLabel18"
        Me.InputLabel18.Text = "Boden"
        Me.InputLabel18.Width = 150
        '
        'cmb_2boden
        '
        Me.cmb_2boden.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmb_2boden.Name = "cmb_2boden"
        Me.cmb_2boden.Width = 200
        '
        'InputLabel19
        '
        Me.InputLabel19.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel19.Name = "InputLabel19"
        Me.InputLabel19.Text = "Nutzung"
        Me.InputLabel19.Width = 150
        '
        'cmb_2Nutzung
        '
        Me.cmb_2Nutzung.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmb_2Nutzung.Name = "cmb_2Nutzung"
        Me.cmb_2Nutzung.Width = 200
        '
        'InputLabel20
        '
        Me.InputLabel20.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel20.Name = "InputLabel20"
        Me.InputLabel20.Text = "Reliefenergie (m/km²)"
        Me.InputLabel20.Width = 150
        '
        'cmb_2Gefälle
        '
        Me.cmb_2Gefälle.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmb_2Gefälle.Name = "cmb_2Gefälle"
        Me.cmb_2Gefälle.Width = 200
        '
        'InputLabel21
        '
        Me.InputLabel21.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel21.Name = "InputLabel21"
        Me.InputLabel21.Text = "GW-Flurabstand (m)"
        Me.InputLabel21.Width = 150
        '
        'cmb_2GW
        '
        Me.cmb_2GW.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmb_2GW.Name = "cmb_2GW"
        Me.cmb_2GW.Width = 200
        '
        'InputGroupHeader5
        '
        Me.InputGroupHeader5.Name = "InputGroupHeader5"
        Me.InputGroupHeader5.Text = "Aufteilungswerte"
        '
        'InputLabel23
        '
        Me.InputLabel23.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel23.Name = "InputLabel23"
        Me.InputLabel23.Text = "RD (mm/a)"
        Me.InputLabel23.Width = 100
        '
        'num_2RD
        '
        Me.num_2RD.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_2RD.DecimalPlaces = 0
        Me.num_2RD.Enabled = False
        Me.num_2RD.Format = "n"
        Me.num_2RD.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_2RD.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_2RD.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_2RD.Name = "num_2RD"
        Me.num_2RD.ReadOnly = True
        Me.num_2RD.ShowSpinButtons = False
        Me.num_2RD.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel24
        '
        Me.InputLabel24.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel24.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel24.Name = "InputLabel24"
        Me.InputLabel24.Text = "a (-)"
        Me.InputLabel24.Width = 50
        '
        'num_2a
        '
        Me.num_2a.DecimalPlaces = 3
        Me.num_2a.Enabled = False
        Me.num_2a.Format = "n"
        Me.num_2a.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_2a.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_2a.Name = "num_2a"
        Me.num_2a.ReadOnly = True
        Me.num_2a.ShowSpinButtons = False
        '
        'InputLabel25
        '
        Me.InputLabel25.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel25.Name = "InputLabel25"
        Me.InputLabel25.Text = "GWN (mm/a)"
        Me.InputLabel25.Width = 100
        '
        'num_2GWN
        '
        Me.num_2GWN.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_2GWN.DecimalPlaces = 0
        Me.num_2GWN.Enabled = False
        Me.num_2GWN.Format = "n"
        Me.num_2GWN.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_2GWN.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_2GWN.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_2GWN.Name = "num_2GWN"
        Me.num_2GWN.ReadOnly = True
        Me.num_2GWN.ShowSpinButtons = False
        Me.num_2GWN.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel26
        '
        Me.InputLabel26.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel26.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel26.Name = "InputLabel26"
        Me.InputLabel26.Text = "g (-)"
        Me.InputLabel26.Width = 50
        '
        'num_2g
        '
        Me.num_2g.DecimalPlaces = 3
        Me.num_2g.Enabled = False
        Me.num_2g.Format = "n"
        Me.num_2g.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_2g.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_2g.Name = "num_2g"
        Me.num_2g.ReadOnly = True
        Me.num_2g.ShowSpinButtons = False
        '
        'InputLabel27
        '
        Me.InputLabel27.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel27.Name = "InputLabel27"
        Me.InputLabel27.Text = "ETa (mm/a)"
        Me.InputLabel27.Width = 100
        '
        'num_2ETa
        '
        Me.num_2ETa.Break = C1.Win.C1InputPanel.BreakType.None
        Me.num_2ETa.DecimalPlaces = 0
        Me.num_2ETa.Enabled = False
        Me.num_2ETa.Format = "n"
        Me.num_2ETa.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_2ETa.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.num_2ETa.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.num_2ETa.Name = "num_2ETa"
        Me.num_2ETa.ReadOnly = True
        Me.num_2ETa.ShowSpinButtons = False
        Me.num_2ETa.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'InputLabel28
        '
        Me.InputLabel28.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel28.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel28.Name = "InputLabel28"
        Me.InputLabel28.Text = "v (-)"
        Me.InputLabel28.Width = 50
        '
        'num_2v
        '
        Me.num_2v.DecimalPlaces = 3
        Me.num_2v.Enabled = False
        Me.num_2v.Format = "n"
        Me.num_2v.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.num_2v.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.num_2v.Name = "num_2v"
        Me.num_2v.ReadOnly = True
        Me.num_2v.ShowSpinButtons = False
        '
        'Form_unbebauterZustand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(803, 601)
        Me.Controls.Add(Me.C1DockingTab_Allgemein)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_unbebauterZustand"
        Me.ShowInTaskbar = False
        Me.Text = "Unbebauter Zustand"
        Me.TopMost = True
        CType(Me.C1DockingTab_Allgemein, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab_Allgemein.ResumeLayout(False)
        Me.C1DockingTabPageWB.ResumeLayout(False)
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_GWNEU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage_EingabeFlächen.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.C1InputPanel_Flächen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BindingSource_GWNEU As BindingSource
    Friend WithEvents BindingSource_unbebauterZustand As BindingSource

    ''' <summary>
    ''' TabControl
    ''' </summary>
    Friend WithEvents C1DockingTab_Allgemein As C1.Win.C1Command.C1DockingTab


    ''' <summary>
    ''' Tab Wasserbilanz
    ''' </summary>
    Friend WithEvents C1DockingTabPageWB As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel

    ''' <summary>
    ''' GroupHeader Klimadaten
    ''' </summary>
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel13 As C1.Win.C1InputPanel.InputLabel
    ''' <summary>
    ''' NumBox Niederschlag in mm/a
    ''' </summary>
    Friend WithEvents num_PEingabe As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel14 As C1.Win.C1InputPanel.InputLabel
    ''' <summary>
    ''' NumBox ETp-Eingabe in mm/a
    ''' </summary>
    Friend WithEvents num_ETp_Eingabe As C1.Win.C1InputPanel.InputNumericBox

    ''' <summary>
    ''' GroupHeader Radiobuttons
    ''' </summary>
    Friend WithEvents grpBerechnung As C1.Win.C1InputPanel.InputGroupHeader
    ''' <summary>
    '''Radiobutton unbebauterZustand gesamte Bilanz aus Eingabe
    ''' </summary>
    Friend WithEvents rbtnEingabe As C1.Win.C1InputPanel.InputRadioButton
    ''' <summary>
    '''Radiobutton unbebauterZustand gesamte Bilanz aus GWNeu
    ''' </summary>
    Friend WithEvents rbtnGWNeu As C1.Win.C1InputPanel.InputRadioButton
    ''' <summary>
    '''Radiobutton unbebauterZustand Bilanz pro Fläche
    ''' </summary>
    Friend WithEvents rbtnFläche As C1.Win.C1InputPanel.InputRadioButton

    ''' <summary>
    ''' Groupheader Input GW-Neu
    ''' </summary>
    Friend WithEvents grpGWNEU As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmbETpClass As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmbBoden As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel4 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmbNutzung As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmbRelief As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmbGWFlur As C1.Win.C1InputPanel.InputComboBox

    ''' <summary>
    ''' GroupHeader Aufteilungswerte
    ''' </summary>
    Friend WithEvents grpAufteilungswerte As C1.Win.C1InputPanel.InputGroupHeader
    ''' <summary>
    ''' Abfluss in mm
    ''' </summary>
    Friend WithEvents InputLabel7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_a_mm As C1.Win.C1InputPanel.InputNumericBox
    ''' <summary>
    ''' Abflusskoeffizient
    ''' </summary>
    Friend WithEvents InputLabel10 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_a As C1.Win.C1InputPanel.InputNumericBox
    ''' <summary>
    '''GW-Neubildung in mm
    ''' </summary>
    Friend WithEvents InputLabel8 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_g_mm As C1.Win.C1InputPanel.InputNumericBox
    ''' <summary>
    ''' GW-Neubildungskoeffizient
    ''' </summary>
    Friend WithEvents InputLabel11 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_g As C1.Win.C1InputPanel.InputNumericBox
    ''' <summary>
    ''' Verdunstung in mm
    ''' </summary>
    Friend WithEvents InputLabel9 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_v_mm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel12 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_v As C1.Win.C1InputPanel.InputNumericBox

    ''' <summary>
    '''Tab Eingabe Flächen
    ''' </summary>
    Friend WithEvents C1DockingTabPage_EingabeFlächen As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents C1InputPanel_Flächen As C1.Win.C1InputPanel.C1InputPanel
    '''<summary>
    ''' Groupheader Unbebaute Zustände
    ''' </summary>
    Friend WithEvents InputGroupHeader6 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputDataNavigator1 As C1.Win.C1InputPanel.InputDataNavigator
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel15 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2P As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel16 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2ETp As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader3 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents rbtn_2Eingabe As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents rbtn2_GWNeu As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents grp_2GWNEU As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel17 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmb_2ETp As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel18 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmb_2boden As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel19 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmb_2Nutzung As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel20 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmb_2Gefälle As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel21 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents cmb_2GW As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputGroupHeader5 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel23 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2RD As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel24 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2a As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel25 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2GWN As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel26 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2g As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel27 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2ETa As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel28 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2v As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader7 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel22 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents txt_2Name As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputLabel29 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2ID As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel30 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2Groesse As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_2kf As C1.Win.C1InputPanel.InputNumericBox
End Class
