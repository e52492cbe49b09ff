<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaBiLaMainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WaBiLaMainForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_lastfiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernUnterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BerichtMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.BerichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FehlermeldungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GründachAufbaustärkeÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportiereTextdateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_Optionen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnbebauterZustandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.FlächeHinzufügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FlächeLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MaßnahmeHinzufügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaßnahmeLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegelwerkDWAA102ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegelwerkDWAM1024ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RegistrierungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_volumen = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Meldung = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_GroesseVerbleibend = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_sumA = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_summe_agv = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Entnahme = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelVERSION = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.NeuToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ÖffnenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SpeichernToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton_Report = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.HilfeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage_Eingabe = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.C1InputPanel2 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader4 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.cmbVariante2 = New C1.Win.C1InputPanel.InputComboBox()
        Me.btn_RenameVariante2 = New C1.Win.C1InputPanel.InputButton()
        Me.btn_addVari2 = New C1.Win.C1InputPanel.InputButton()
        Me.btn_deleteVari2 = New C1.Win.C1InputPanel.InputButton()
        Me.btn_copyVari2 = New C1.Win.C1InputPanel.InputButton()
        Me.InputGroupHeader_FuA = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputDataNavigator1 = New C1.Win.C1InputPanel.InputDataNavigator()
        Me.BindingSource_System = New System.Windows.Forms.BindingSource(Me.components)
        Me.fg_Eingabe = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ContextMenuStrip_Eingabe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem_FlächeAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_insert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_FlächeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.C1DockingTabPage_Ausgabe = New C1.Win.C1Command.C1DockingTabPage()
        Me.fg_Ausgabe = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1Chart_Bars = New C1.Win.C1Chart.C1Chart()
        Me.C1Chart_Abweichung = New C1.Win.C1Chart.C1Chart()
        Me.C1DockingTab2 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel()
        Me.btn_unbebauterZustand = New C1.Win.C1InputPanel.InputButton()
        Me.num_Ages = New C1.Win.C1InputPanel.InputNumericBox()
        Me.BindingSource_unbebauterZustand = New System.Windows.Forms.BindingSource(Me.components)
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel4 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Nmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel13 = New C1.Win.C1InputPanel.InputLabel()
        Me.numETp = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel12 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_kf = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader3 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel5 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox3 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel6 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox4 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel7 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox5 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel16 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Amm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel17 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Gmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel18 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Vmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel8 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox8 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.BindingSource_Bilanz_Bebaut = New System.Windows.Forms.BindingSource(Me.components)
        Me.InputLabel9 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox9 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel10 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox10 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel11 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox11 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel14 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox12 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel15 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox13 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputSeparator1 = New C1.Win.C1InputPanel.InputSeparator()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.btn_RenameVariante = New C1.Win.C1InputPanel.InputButton()
        Me.btn_addVari = New C1.Win.C1InputPanel.InputButton()
        Me.btn_deleteVari = New C1.Win.C1InputPanel.InputButton()
        Me.btn_copyVari = New C1.Win.C1InputPanel.InputButton()
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel()
        Me.idnbebaut = New C1.Win.C1InputPanel.InputDataNavigator()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage_Eingabe.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.C1InputPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_System, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg_Eingabe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_Eingabe.SuspendLayout()
        Me.C1DockingTabPage_Ausgabe.SuspendLayout()
        CType(Me.fg_Ausgabe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Chart_Bars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Chart_Abweichung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab2.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Bilanz_Bebaut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.MenuStrip1.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.BerichtMenu, Me.ExtrasToolStripMenuItem, Me.ToolStripMenuItem2, Me.HilfeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(9, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1950, 33)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.C1ThemeController1.SetTheme(Me.MenuStrip1, "(default)")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuToolStripMenuItem, Me.ÖffnenToolStripMenuItem, Me.ToolStripMenuItem_lastfiles, Me.ToolStripSeparator1, Me.SpeichernToolStripMenuItem, Me.SpeichernUnterToolStripMenuItem, Me.ToolStripSeparator2, Me.BeendenToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(69, 29)
        Me.ToolStripMenuItem1.Text = "Datei"
        '
        'NeuToolStripMenuItem
        '
        Me.NeuToolStripMenuItem.Image = My.Resources.Resources.VSO_NewFile_16x
        Me.NeuToolStripMenuItem.Name = "NeuToolStripMenuItem"
        Me.NeuToolStripMenuItem.Size = New System.Drawing.Size(252, 34)
        Me.NeuToolStripMenuItem.Text = "Neu"
        '
        'ÖffnenToolStripMenuItem
        '
        Me.ÖffnenToolStripMenuItem.Image = My.Resources.Resources.VSO_Open_16x
        Me.ÖffnenToolStripMenuItem.Name = "ÖffnenToolStripMenuItem"
        Me.ÖffnenToolStripMenuItem.Size = New System.Drawing.Size(252, 34)
        Me.ÖffnenToolStripMenuItem.Text = "Öffnen"
        '
        'ToolStripMenuItem_lastfiles
        '
        Me.ToolStripMenuItem_lastfiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5})
        Me.ToolStripMenuItem_lastfiles.Name = "ToolStripMenuItem_lastfiles"
        Me.ToolStripMenuItem_lastfiles.Size = New System.Drawing.Size(252, 34)
        Me.ToolStripMenuItem_lastfiles.Text = "zuletzt verwendet"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(142, 34)
        Me.ToolStripMenuItem5.Text = "leer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(249, 6)
        '
        'SpeichernToolStripMenuItem
        '
        Me.SpeichernToolStripMenuItem.Image = My.Resources.Resources.VSO_Save_16x
        Me.SpeichernToolStripMenuItem.Name = "SpeichernToolStripMenuItem"
        Me.SpeichernToolStripMenuItem.Size = New System.Drawing.Size(252, 34)
        Me.SpeichernToolStripMenuItem.Text = "Speichern"
        '
        'SpeichernUnterToolStripMenuItem
        '
        Me.SpeichernUnterToolStripMenuItem.Image = My.Resources.Resources.VSO_SaveAs_16x
        Me.SpeichernUnterToolStripMenuItem.Name = "SpeichernUnterToolStripMenuItem"
        Me.SpeichernUnterToolStripMenuItem.Size = New System.Drawing.Size(252, 34)
        Me.SpeichernUnterToolStripMenuItem.Text = "Speichern unter"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(249, 6)
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Image = My.Resources.Resources.VSO_Close_16x
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(252, 34)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'BerichtMenu
        '
        Me.BerichtMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BerichtToolStripMenuItem, Me.FehlermeldungenToolStripMenuItem})
        Me.BerichtMenu.Name = "BerichtMenu"
        Me.BerichtMenu.Size = New System.Drawing.Size(81, 29)
        Me.BerichtMenu.Text = "Bericht"
        '
        'BerichtToolStripMenuItem
        '
        Me.BerichtToolStripMenuItem.Image = My.Resources.Resources.VSO_Report_16x
        Me.BerichtToolStripMenuItem.Name = "BerichtToolStripMenuItem"
        Me.BerichtToolStripMenuItem.Size = New System.Drawing.Size(251, 34)
        Me.BerichtToolStripMenuItem.Text = "Bericht"
        '
        'FehlermeldungenToolStripMenuItem
        '
        Me.FehlermeldungenToolStripMenuItem.Image = My.Resources.Resources.VSO_Bug_16x
        Me.FehlermeldungenToolStripMenuItem.Name = "FehlermeldungenToolStripMenuItem"
        Me.FehlermeldungenToolStripMenuItem.Size = New System.Drawing.Size(251, 34)
        Me.FehlermeldungenToolStripMenuItem.Text = "Fehlermeldungen"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GründachAufbaustärkeÄndernToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripSeparator8, Me.ImportiereTextdateiToolStripMenuItem, Me.ToolStripSeparator5, Me.ToolStripMenuItem_Optionen})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(74, 29)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'GründachAufbaustärkeÄndernToolStripMenuItem
        '
        Me.GründachAufbaustärkeÄndernToolStripMenuItem.Image = My.Resources.Resources.MethodModify_16x
        Me.GründachAufbaustärkeÄndernToolStripMenuItem.Name = "GründachAufbaustärkeÄndernToolStripMenuItem"
        Me.GründachAufbaustärkeÄndernToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.GründachAufbaustärkeÄndernToolStripMenuItem.Text = "Parameterwerte ändern"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = My.Resources.Resources.MethodAdded_16x
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(296, 34)
        Me.ToolStripMenuItem4.Text = "Parameter importieren"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(293, 6)
        '
        'ImportiereTextdateiToolStripMenuItem
        '
        Me.ImportiereTextdateiToolStripMenuItem.Image = My.Resources.Resources.ImportFile_16x
        Me.ImportiereTextdateiToolStripMenuItem.Name = "ImportiereTextdateiToolStripMenuItem"
        Me.ImportiereTextdateiToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.ImportiereTextdateiToolStripMenuItem.Text = "Textdatei importieren"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(293, 6)
        '
        'ToolStripMenuItem_Optionen
        '
        Me.ToolStripMenuItem_Optionen.Image = My.Resources.Resources.Settings_16x
        Me.ToolStripMenuItem_Optionen.Name = "ToolStripMenuItem_Optionen"
        Me.ToolStripMenuItem_Optionen.Size = New System.Drawing.Size(296, 34)
        Me.ToolStripMenuItem_Optionen.Text = "Optionen"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UnbebauterZustandToolStripMenuItem, Me.ToolStripSeparator7, Me.FlächeHinzufügenToolStripMenuItem, Me.FlächeLöschenToolStripMenuItem, Me.ToolStripSeparator3, Me.MaßnahmeHinzufügenToolStripMenuItem, Me.MaßnahmeLöschenToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(100, 29)
        Me.ToolStripMenuItem2.Text = "Elemente"
        Me.ToolStripMenuItem2.Visible = False
        '
        'UnbebauterZustandToolStripMenuItem
        '
        Me.UnbebauterZustandToolStripMenuItem.Name = "UnbebauterZustandToolStripMenuItem"
        Me.UnbebauterZustandToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.UnbebauterZustandToolStripMenuItem.Text = "unbebauter Zustand"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(293, 6)
        '
        'FlächeHinzufügenToolStripMenuItem
        '
        Me.FlächeHinzufügenToolStripMenuItem.Name = "FlächeHinzufügenToolStripMenuItem"
        Me.FlächeHinzufügenToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.FlächeHinzufügenToolStripMenuItem.Text = "Fläche hinzufügen"
        '
        'FlächeLöschenToolStripMenuItem
        '
        Me.FlächeLöschenToolStripMenuItem.Name = "FlächeLöschenToolStripMenuItem"
        Me.FlächeLöschenToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.FlächeLöschenToolStripMenuItem.Text = "Fläche löschen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(293, 6)
        '
        'MaßnahmeHinzufügenToolStripMenuItem
        '
        Me.MaßnahmeHinzufügenToolStripMenuItem.Name = "MaßnahmeHinzufügenToolStripMenuItem"
        Me.MaßnahmeHinzufügenToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.MaßnahmeHinzufügenToolStripMenuItem.Text = "Maßnahme hinzufügen"
        '
        'MaßnahmeLöschenToolStripMenuItem
        '
        Me.MaßnahmeLöschenToolStripMenuItem.Name = "MaßnahmeLöschenToolStripMenuItem"
        Me.MaßnahmeLöschenToolStripMenuItem.Size = New System.Drawing.Size(296, 34)
        Me.MaßnahmeLöschenToolStripMenuItem.Text = "Maßnahme löschen"
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManualToolStripMenuItem, Me.RegelwerkDWAA102ToolStripMenuItem, Me.RegelwerkDWAM1024ToolStripMenuItem, Me.ToolStripSeparator4, Me.RegistrierungToolStripMenuItem})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(64, 29)
        Me.HilfeToolStripMenuItem.Text = "Hilfe"
        '
        'ManualToolStripMenuItem
        '
        Me.ManualToolStripMenuItem.Image = My.Resources.Resources.HelpApplication_16x
        Me.ManualToolStripMenuItem.Name = "ManualToolStripMenuItem"
        Me.ManualToolStripMenuItem.Size = New System.Drawing.Size(311, 34)
        Me.ManualToolStripMenuItem.Text = "Manual"
        '
        'RegelwerkDWAA102ToolStripMenuItem
        '
        Me.RegelwerkDWAA102ToolStripMenuItem.Image = My.Resources.Resources.Logo_DWA_4c1
        Me.RegelwerkDWAA102ToolStripMenuItem.Name = "RegelwerkDWAA102ToolStripMenuItem"
        Me.RegelwerkDWAA102ToolStripMenuItem.Size = New System.Drawing.Size(311, 34)
        Me.RegelwerkDWAA102ToolStripMenuItem.Text = "Regelwerk DWA A102-2"
        '
        'RegelwerkDWAM1024ToolStripMenuItem
        '
        Me.RegelwerkDWAM1024ToolStripMenuItem.Image = My.Resources.Resources.Logo_DWA_4c1
        Me.RegelwerkDWAM1024ToolStripMenuItem.Name = "RegelwerkDWAM1024ToolStripMenuItem"
        Me.RegelwerkDWAM1024ToolStripMenuItem.Size = New System.Drawing.Size(311, 34)
        Me.RegelwerkDWAM1024ToolStripMenuItem.Text = "Regelwerk DWA M102-4"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(308, 6)
        '
        'RegistrierungToolStripMenuItem
        '
        Me.RegistrierungToolStripMenuItem.Image = My.Resources.Resources.Wasserbilanz_Expert_ICONKreis_jpg
        Me.RegistrierungToolStripMenuItem.Name = "RegistrierungToolStripMenuItem"
        Me.RegistrierungToolStripMenuItem.Size = New System.Drawing.Size(311, 34)
        Me.RegistrierungToolStripMenuItem.Text = "Info/Lizenz/Registrierung"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lbl_volumen, Me.lbl_Meldung, Me.ToolStripStatusLabel2, Me.lbl_GroesseVerbleibend, Me.lbl_sumA, Me.lbl_summe_agv, Me.ToolStripStatusLabel3, Me.lbl_Entnahme, Me.ToolStripStatusLabelVERSION})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 1203)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1950, 32)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        Me.C1ThemeController1.SetTheme(Me.StatusStrip1, "(default)")
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(126, 25)
        Me.ToolStripStatusLabel1.Text = "Volumenfehler"
        '
        'lbl_volumen
        '
        Me.lbl_volumen.Name = "lbl_volumen"
        Me.lbl_volumen.Size = New System.Drawing.Size(42, 25)
        Me.lbl_volumen.Text = "0 %"
        '
        'lbl_Meldung
        '
        Me.lbl_Meldung.Name = "lbl_Meldung"
        Me.lbl_Meldung.Size = New System.Drawing.Size(16, 25)
        Me.lbl_Meldung.Text = "|"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(230, 25)
        Me.ToolStripStatusLabel2.Text = "|  Bruttobauland (unbebaut)"
        '
        'lbl_GroesseVerbleibend
        '
        Me.lbl_GroesseVerbleibend.Name = "lbl_GroesseVerbleibend"
        Me.lbl_GroesseVerbleibend.Size = New System.Drawing.Size(50, 25)
        Me.lbl_GroesseVerbleibend.Text = "0 m²"
        '
        'lbl_sumA
        '
        Me.lbl_sumA.Name = "lbl_sumA"
        Me.lbl_sumA.Size = New System.Drawing.Size(270, 25)
        Me.lbl_sumA.Text = "|  Aufteilungsfaktoren Summe (-)"
        '
        'lbl_summe_agv
        '
        Me.lbl_summe_agv.Name = "lbl_summe_agv"
        Me.lbl_summe_agv.Size = New System.Drawing.Size(22, 25)
        Me.lbl_summe_agv.Text = "1"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(105, 25)
        Me.ToolStripStatusLabel3.Text = "|  Entnahme"
        '
        'lbl_Entnahme
        '
        Me.lbl_Entnahme.Name = "lbl_Entnahme"
        Me.lbl_Entnahme.Size = New System.Drawing.Size(22, 25)
        Me.lbl_Entnahme.Text = "0"
        '
        'ToolStripStatusLabelVERSION
        '
        Me.ToolStripStatusLabelVERSION.Name = "ToolStripStatusLabelVERSION"
        Me.ToolStripStatusLabelVERSION.Size = New System.Drawing.Size(79, 25)
        Me.ToolStripStatusLabelVERSION.Text = "| Version"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuToolStripButton, Me.ÖffnenToolStripButton, Me.SpeichernToolStripButton, Me.ToolStripButton_Report, Me.toolStripSeparator, Me.HilfeToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(4, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(194, 29)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        Me.C1ThemeController1.SetTheme(Me.ToolStrip1, "(default)")
        '
        'NeuToolStripButton
        '
        Me.NeuToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NeuToolStripButton.Image = My.Resources.Resources.VSO_NewFile_16x
        Me.NeuToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NeuToolStripButton.Name = "NeuToolStripButton"
        Me.NeuToolStripButton.Size = New System.Drawing.Size(34, 24)
        Me.NeuToolStripButton.Text = "&Neu"
        '
        'ÖffnenToolStripButton
        '
        Me.ÖffnenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ÖffnenToolStripButton.Image = My.Resources.Resources.VSO_Open_16x
        Me.ÖffnenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ÖffnenToolStripButton.Name = "ÖffnenToolStripButton"
        Me.ÖffnenToolStripButton.Size = New System.Drawing.Size(34, 24)
        Me.ÖffnenToolStripButton.Text = "Ö&ffnen"
        '
        'SpeichernToolStripButton
        '
        Me.SpeichernToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SpeichernToolStripButton.Image = My.Resources.Resources.VSO_Save_16x
        Me.SpeichernToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SpeichernToolStripButton.Name = "SpeichernToolStripButton"
        Me.SpeichernToolStripButton.Size = New System.Drawing.Size(34, 24)
        Me.SpeichernToolStripButton.Text = "&Speichern"
        '
        'ToolStripButton_Report
        '
        Me.ToolStripButton_Report.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton_Report.Image = My.Resources.Resources.VSO_Report_16x
        Me.ToolStripButton_Report.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Report.Name = "ToolStripButton_Report"
        Me.ToolStripButton_Report.Size = New System.Drawing.Size(34, 24)
        Me.ToolStripButton_Report.Text = "ToolStripButton1"
        Me.ToolStripButton_Report.ToolTipText = "Bericht erstellen"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 29)
        '
        'HilfeToolStripButton
        '
        Me.HilfeToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HilfeToolStripButton.Image = My.Resources.Resources.HelpApplication_16x
        Me.HilfeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HilfeToolStripButton.Name = "HilfeToolStripButton"
        Me.HilfeToolStripButton.Size = New System.Drawing.Size(34, 24)
        Me.HilfeToolStripButton.Text = "Hi&lfe"
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = False
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.C1CommandDock1)
        Me.ToolStripContainer1.ContentPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(1950, 1141)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 33)
        Me.ToolStripContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(1950, 1170)
        Me.ToolStripContainer1.TabIndex = 2
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.C1CommandDock1.Controls.Add(Me.C1DockingTab1)
        Me.C1CommandDock1.Controls.Add(Me.C1DockingTab2)
        Me.C1CommandDock1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1CommandDock1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(1950, 1141)
        Me.C1ThemeController1.SetTheme(Me.C1CommandDock1, "(default)")
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.C1DockingTab1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1DockingTab1.CanAutoHide = True
        Me.C1DockingTab1.CanCloseTabs = True
        Me.C1DockingTab1.CanMoveTabs = True
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage_Eingabe)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage_Ausgabe)
        Me.C1DockingTab1.HotTrack = True
        Me.C1DockingTab1.Location = New System.Drawing.Point(366, 0)
        Me.C1DockingTab1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.ShowCaption = True
        Me.C1DockingTab1.Size = New System.Drawing.Size(1584, 1141)
        Me.C1DockingTab1.TabIndex = 6
        Me.C1DockingTab1.TabSizeMode = CType(2, C1.Win.C1Command.TabSizeModeEnum)
        Me.C1DockingTab1.TabsShowFocusCues = False
        Me.C1DockingTab1.TabStyle = CType(4, C1.Win.C1Command.TabStyleEnum)
        Me.C1ThemeController1.SetTheme(Me.C1DockingTab1, "(default)")
        '
        'C1DockingTabPage_Eingabe
        '
        Me.C1DockingTabPage_Eingabe.CaptionVisible = True
        Me.C1DockingTabPage_Eingabe.Controls.Add(Me.C1Sizer1)
        Me.C1DockingTabPage_Eingabe.Location = New System.Drawing.Point(4, 30)
        Me.C1DockingTabPage_Eingabe.Name = "C1DockingTabPage_Eingabe"
        Me.C1DockingTabPage_Eingabe.Size = New System.Drawing.Size(1579, 1110)
        Me.C1DockingTabPage_Eingabe.TabIndex = 0
        Me.C1DockingTabPage_Eingabe.Text = "Eingabe"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.C1InputPanel2)
        Me.C1Sizer1.Controls.Add(Me.fg_Eingabe)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = "21.1645101663586:False:False;77.3567467652495:False:False;" & vbTab & "99.2400253324889:False:Fa" &
    "lse;"
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 28)
        Me.C1Sizer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Padding = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1Sizer1.Size = New System.Drawing.Size(1579, 1082)
        Me.C1Sizer1.TabIndex = 0
        Me.C1Sizer1.Text = "C1Sizer1"
        '
        'C1InputPanel2
        '
        Me.C1InputPanel2.AutoSizeElement = CType(3, C1.Framework.AutoSizeElement)
        Me.C1InputPanel2.DesignScaleFactor = 1.286507!
        Me.C1InputPanel2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader4)
        Me.C1InputPanel2.Items.Add(Me.cmbVariante2)
        Me.C1InputPanel2.Items.Add(Me.btn_RenameVariante2)
        Me.C1InputPanel2.Items.Add(Me.btn_addVari2)
        Me.C1InputPanel2.Items.Add(Me.btn_deleteVari2)
        Me.C1InputPanel2.Items.Add(Me.btn_copyVari2)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader_FuA)
        Me.C1InputPanel2.Items.Add(Me.InputDataNavigator1)
        Me.C1InputPanel2.Location = New System.Drawing.Point(6, 6)
        Me.C1InputPanel2.Margin = New System.Windows.Forms.Padding(4)
        Me.C1InputPanel2.Name = "C1InputPanel2"
        Me.C1InputPanel2.Size = New System.Drawing.Size(1567, 229)
        Me.C1InputPanel2.TabIndex = 8
        Me.C1ThemeController1.SetTheme(Me.C1InputPanel2, "(default)")
        '
        'InputGroupHeader4
        '
        Me.InputGroupHeader4.Name = "InputGroupHeader4"
        Me.InputGroupHeader4.Text = "Variante"
        '
        'cmbVariante2
        '
        Me.cmbVariante2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.cmbVariante2.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.cmbVariante2.Name = "cmbVariante2"
        Me.cmbVariante2.Width = 200
        '
        'btn_RenameVariante2
        '
        Me.btn_RenameVariante2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_RenameVariante2.Image = CType(resources.GetObject("btn_RenameVariante2.Image"), System.Drawing.Image)
        Me.btn_RenameVariante2.Name = "btn_RenameVariante2"
        Me.btn_RenameVariante2.ToolTipText = "Variante umbenennen"
        '
        'btn_addVari2
        '
        Me.btn_addVari2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_addVari2.Image = My.Resources.Resources.add
        Me.btn_addVari2.Name = "btn_addVari2"
        '
        'btn_deleteVari2
        '
        Me.btn_deleteVari2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_deleteVari2.Image = My.Resources.Resources.delete
        Me.btn_deleteVari2.Name = "btn_deleteVari2"
        '
        'btn_copyVari2
        '
        Me.btn_copyVari2.Image = My.Resources.Resources.CopyHS
        Me.btn_copyVari2.Name = "btn_copyVari2"
        '
        'InputGroupHeader_FuA
        '
        Me.InputGroupHeader_FuA.Name = "InputGroupHeader_FuA"
        Me.InputGroupHeader_FuA.Text = "Flächen und Anlagen"
        '
        'InputDataNavigator1
        '
        Me.InputDataNavigator1.AddNewImage = My.Resources.Resources.brick_add
        Me.InputDataNavigator1.AddNewToolTip = "Add New"
        Me.InputDataNavigator1.ApplyImage = CType(resources.GetObject("InputDataNavigator1.ApplyImage"), System.Drawing.Image)
        Me.InputDataNavigator1.ApplyToolTip = "Apply Changes"
        Me.InputDataNavigator1.CancelImage = CType(resources.GetObject("InputDataNavigator1.CancelImage"), System.Drawing.Image)
        Me.InputDataNavigator1.CancelToolTip = "Cancel Changes"
        Me.InputDataNavigator1.DataSource = Me.BindingSource_System
        Me.InputDataNavigator1.DeleteImage = My.Resources.Resources.brick_delete
        Me.InputDataNavigator1.DeleteToolTip = "Delete"
        Me.InputDataNavigator1.EditImage = My.Resources.Resources.brick_edit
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
        Me.InputDataNavigator1.NavigatorItems = CType(255, C1.Win.C1InputPanel.InputNavigatorItems)
        Me.InputDataNavigator1.ReloadImage = CType(resources.GetObject("InputDataNavigator1.ReloadImage"), System.Drawing.Image)
        Me.InputDataNavigator1.ReloadToolTip = "Reload Data"
        Me.InputDataNavigator1.SaveImage = CType(resources.GetObject("InputDataNavigator1.SaveImage"), System.Drawing.Image)
        Me.InputDataNavigator1.SaveToolTip = "Save Data"
        Me.InputDataNavigator1.ShowEditButton = True
        '
        'BindingSource_System
        '
        Me.BindingSource_System.DataMember = "SystemelementeListe"
        '
        'fg_Eingabe
        '
        Me.fg_Eingabe.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
        Me.fg_Eingabe.BackColor = System.Drawing.Color.White
        Me.fg_Eingabe.ClipboardCopyMode = CType(4, C1.Win.C1FlexGrid.ClipboardCopyModeEnum)
        Me.fg_Eingabe.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.fg_Eingabe.ContextMenuStrip = Me.ContextMenuStrip_Eingabe
        Me.fg_Eingabe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.fg_Eingabe.ForeColor = System.Drawing.Color.Black
        Me.fg_Eingabe.Location = New System.Drawing.Point(6, 239)
        Me.fg_Eingabe.Name = "fg_Eingabe"
        Me.fg_Eingabe.Size = New System.Drawing.Size(1567, 837)
        Me.fg_Eingabe.StyleInfo = resources.GetString("fg_Eingabe.StyleInfo")
        Me.fg_Eingabe.TabIndex = 6
        Me.C1ThemeController1.SetTheme(Me.fg_Eingabe, "(default)")
        '
        'ContextMenuStrip_Eingabe
        '
        Me.ContextMenuStrip_Eingabe.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.ContextMenuStrip_Eingabe.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip_Eingabe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_FlächeAdd, Me.ToolStripMenuItem_insert, Me.ToolStripSeparator6, Me.ToolStripMenuItem_FlächeDelete})
        Me.ContextMenuStrip_Eingabe.Name = "ContextMenuStrip_Eingabe"
        Me.ContextMenuStrip_Eingabe.Size = New System.Drawing.Size(177, 106)
        Me.C1ThemeController1.SetTheme(Me.ContextMenuStrip_Eingabe, "(default)")
        '
        'ToolStripMenuItem_FlächeAdd
        '
        Me.ToolStripMenuItem_FlächeAdd.Image = My.Resources.Resources.brick_add
        Me.ToolStripMenuItem_FlächeAdd.Name = "ToolStripMenuItem_FlächeAdd"
        Me.ToolStripMenuItem_FlächeAdd.Size = New System.Drawing.Size(176, 32)
        Me.ToolStripMenuItem_FlächeAdd.Text = "hinzufügen"
        '
        'ToolStripMenuItem_insert
        '
        Me.ToolStripMenuItem_insert.Image = My.Resources.Resources.brick_go
        Me.ToolStripMenuItem_insert.Name = "ToolStripMenuItem_insert"
        Me.ToolStripMenuItem_insert.Size = New System.Drawing.Size(176, 32)
        Me.ToolStripMenuItem_insert.Text = "einfügen"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(173, 6)
        '
        'ToolStripMenuItem_FlächeDelete
        '
        Me.ToolStripMenuItem_FlächeDelete.Image = My.Resources.Resources.brick_delete
        Me.ToolStripMenuItem_FlächeDelete.Name = "ToolStripMenuItem_FlächeDelete"
        Me.ToolStripMenuItem_FlächeDelete.Size = New System.Drawing.Size(176, 32)
        Me.ToolStripMenuItem_FlächeDelete.Text = "löschen"
        '
        'C1DockingTabPage_Ausgabe
        '
        Me.C1DockingTabPage_Ausgabe.CaptionVisible = True
        Me.C1DockingTabPage_Ausgabe.Controls.Add(Me.fg_Ausgabe)
        Me.C1DockingTabPage_Ausgabe.Controls.Add(Me.C1Chart_Bars)
        Me.C1DockingTabPage_Ausgabe.Controls.Add(Me.C1Chart_Abweichung)
        Me.C1DockingTabPage_Ausgabe.Location = New System.Drawing.Point(4, 30)
        Me.C1DockingTabPage_Ausgabe.Name = "C1DockingTabPage_Ausgabe"
        Me.C1DockingTabPage_Ausgabe.Size = New System.Drawing.Size(1579, 1110)
        Me.C1DockingTabPage_Ausgabe.TabIndex = 1
        Me.C1DockingTabPage_Ausgabe.Text = "Ergebnisse"
        '
        'fg_Ausgabe
        '
        Me.fg_Ausgabe.BackColor = System.Drawing.Color.White
        Me.fg_Ausgabe.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.fg_Ausgabe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.fg_Ausgabe.ForeColor = System.Drawing.Color.Black
        Me.fg_Ausgabe.Location = New System.Drawing.Point(84, 143)
        Me.fg_Ausgabe.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.fg_Ausgabe.Name = "fg_Ausgabe"
        Me.fg_Ausgabe.Size = New System.Drawing.Size(1006, 282)
        Me.fg_Ausgabe.StyleInfo = resources.GetString("fg_Ausgabe.StyleInfo")
        Me.fg_Ausgabe.TabIndex = 7
        Me.C1ThemeController1.SetTheme(Me.fg_Ausgabe, "(default)")
        '
        'C1Chart_Bars
        '
        Me.C1Chart_Bars.BackColor = System.Drawing.Color.Transparent
        Me.C1Chart_Bars.ForeColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.C1Chart_Bars.Location = New System.Drawing.Point(84, 438)
        Me.C1Chart_Bars.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1Chart_Bars.Name = "C1Chart_Bars"
        Me.C1Chart_Bars.PropBag = resources.GetString("C1Chart_Bars.PropBag")
        Me.C1Chart_Bars.Size = New System.Drawing.Size(620, 446)
        Me.C1Chart_Bars.TabIndex = 6
        Me.C1ThemeController1.SetTheme(Me.C1Chart_Bars, "(default)")
        '
        'C1Chart_Abweichung
        '
        Me.C1Chart_Abweichung.BackColor = System.Drawing.Color.Transparent
        Me.C1Chart_Abweichung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.C1Chart_Abweichung.Location = New System.Drawing.Point(729, 438)
        Me.C1Chart_Abweichung.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1Chart_Abweichung.Name = "C1Chart_Abweichung"
        Me.C1Chart_Abweichung.PropBag = resources.GetString("C1Chart_Abweichung.PropBag")
        Me.C1Chart_Abweichung.Size = New System.Drawing.Size(622, 428)
        Me.C1Chart_Abweichung.TabIndex = 5
        Me.C1ThemeController1.SetTheme(Me.C1Chart_Abweichung, "(default)")
        '
        'C1DockingTab2
        '
        Me.C1DockingTab2.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.C1DockingTab2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1DockingTab2.CanAutoHide = True
        Me.C1DockingTab2.CanCloseTabs = True
        Me.C1DockingTab2.CanMoveTabs = True
        Me.C1DockingTab2.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab2.HotTrack = True
        Me.C1DockingTab2.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTab2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1DockingTab2.Name = "C1DockingTab2"
        Me.C1DockingTab2.SelectedIndex = 1
        Me.C1DockingTab2.ShowCaption = True
        Me.C1DockingTab2.Size = New System.Drawing.Size(366, 1141)
        Me.C1DockingTab2.TabIndex = 7
        Me.C1DockingTab2.TabSizeMode = CType(2, C1.Win.C1Command.TabSizeModeEnum)
        Me.C1DockingTab2.TabsShowFocusCues = False
        Me.C1DockingTab2.TabStyle = CType(4, C1.Win.C1Command.TabStyleEnum)
        Me.C1ThemeController1.SetTheme(Me.C1DockingTab2, "(default)")
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.CaptionVisible = True
        Me.C1DockingTabPage1.Controls.Add(Me.C1InputPanel1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 30)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(361, 1110)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Grunddaten"
        '
        'C1InputPanel1
        '
        Me.C1InputPanel1.AutoSizeElement = CType(3, C1.Framework.AutoSizeElement)
        Me.C1InputPanel1.DesignScaleFactor = 1.955738!
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputLabel3)
        Me.C1InputPanel1.Items.Add(Me.btn_unbebauterZustand)
        Me.C1InputPanel1.Items.Add(Me.num_Ages)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel4)
        Me.C1InputPanel1.Items.Add(Me.num_Nmm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel13)
        Me.C1InputPanel1.Items.Add(Me.numETp)
        Me.C1InputPanel1.Items.Add(Me.InputLabel12)
        Me.C1InputPanel1.Items.Add(Me.num_kf)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader3)
        Me.C1InputPanel1.Items.Add(Me.InputLabel5)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox3)
        Me.C1InputPanel1.Items.Add(Me.InputLabel6)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox4)
        Me.C1InputPanel1.Items.Add(Me.InputLabel7)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox5)
        Me.C1InputPanel1.Items.Add(Me.InputLabel16)
        Me.C1InputPanel1.Items.Add(Me.num_Amm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel17)
        Me.C1InputPanel1.Items.Add(Me.num_Gmm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel18)
        Me.C1InputPanel1.Items.Add(Me.num_Vmm)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel1.Items.Add(Me.InputLabel8)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox8)
        Me.C1InputPanel1.Items.Add(Me.InputLabel9)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox9)
        Me.C1InputPanel1.Items.Add(Me.InputLabel10)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox10)
        Me.C1InputPanel1.Items.Add(Me.InputLabel11)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox11)
        Me.C1InputPanel1.Items.Add(Me.InputLabel14)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox12)
        Me.C1InputPanel1.Items.Add(Me.InputLabel15)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox13)
        Me.C1InputPanel1.Items.Add(Me.InputSeparator1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel1)
        Me.C1InputPanel1.Items.Add(Me.btn_RenameVariante)
        Me.C1InputPanel1.Items.Add(Me.btn_addVari)
        Me.C1InputPanel1.Items.Add(Me.btn_deleteVari)
        Me.C1InputPanel1.Items.Add(Me.btn_copyVari)
        Me.C1InputPanel1.Items.Add(Me.InputLabel2)
        Me.C1InputPanel1.Items.Add(Me.idnbebaut)
        Me.C1InputPanel1.Location = New System.Drawing.Point(2, 0)
        Me.C1InputPanel1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(352, 952)
        Me.C1InputPanel1.TabIndex = 8
        Me.C1ThemeController1.SetTheme(Me.C1InputPanel1, "(default)")
        '
        'InputLabel3
        '
        Me.InputLabel3.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Text = "Bruttobauland (m²)"
        '
        'btn_unbebauterZustand
        '
        Me.btn_unbebauterZustand.Image = My.Resources.Resources.world
        Me.btn_unbebauterZustand.Name = "btn_unbebauterZustand"
        Me.btn_unbebauterZustand.ToolTipText = "unbebauten Zustand eingeben"
        '
        'num_Ages
        '
        Me.num_Ages.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "Groesse_m2", True))
        Me.num_Ages.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.num_Ages.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.num_Ages.Name = "num_Ages"
        Me.num_Ages.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'BindingSource_unbebauterZustand
        '
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Basisdaten"
        '
        'InputLabel4
        '
        Me.InputLabel4.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel4.Name = "InputLabel4"
        Me.InputLabel4.Text = "P (mm/a)"
        '
        'num_Nmm
        '
        Me.num_Nmm.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "Niederschlag_mm", True))
        Me.num_Nmm.DecimalPlaces = 0
        Me.num_Nmm.Format = "n"
        Me.num_Nmm.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_Nmm.Maximum = New Decimal(New Integer() {1700, 0, 0, 0})
        Me.num_Nmm.Minimum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.num_Nmm.Name = "num_Nmm"
        Me.num_Nmm.Value = New Decimal(New Integer() {800, 0, 0, 0})
        '
        'InputLabel13
        '
        Me.InputLabel13.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel13.Name = "InputLabel13"
        Me.InputLabel13.Text = "ETp (mm/a)"
        '
        'numETp
        '
        Me.numETp.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "Verdunstung_mm_pot", True))
        Me.numETp.DecimalPlaces = 0
        Me.numETp.Format = "n"
        Me.numETp.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numETp.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.numETp.Minimum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.numETp.Name = "numETp"
        Me.numETp.Value = New Decimal(New Integer() {550, 0, 0, 0})
        '
        'InputLabel12
        '
        Me.InputLabel12.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel12.Name = "InputLabel12"
        Me.InputLabel12.Text = "kf-Wert (mm/h)"
        Me.InputLabel12.Visibility = CType(1, C1.Win.C1InputPanel.Visibility)
        '
        'num_kf
        '
        Me.num_kf.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "kfWert_mmh", True))
        Me.num_kf.DecimalPlaces = 3
        Me.num_kf.Format = "n"
        Me.num_kf.HorizontalAlign = CType(2, C1.Win.C1InputPanel.InputContentAlignment)
        Me.num_kf.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_kf.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.num_kf.Minimum = New Decimal(New Integer() {36, 0, 0, 327680})
        Me.num_kf.Name = "num_kf"
        Me.num_kf.Value = New Decimal(New Integer() {36, 0, 0, 0})
        Me.num_kf.Visibility = CType(1, C1.Win.C1InputPanel.Visibility)
        '
        'InputGroupHeader3
        '
        Me.InputGroupHeader3.Name = "InputGroupHeader3"
        Me.InputGroupHeader3.Text = "Unbebauter Zustand"
        '
        'InputLabel5
        '
        Me.InputLabel5.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel5.Name = "InputLabel5"
        Me.InputLabel5.Text = "a (-)"
        '
        'InputNumericBox3
        '
        Me.InputNumericBox3.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox3.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "aAbfluss", True))
        Me.InputNumericBox3.DecimalPlaces = 3
        Me.InputNumericBox3.Enabled = False
        Me.InputNumericBox3.Format = "0.000"
        Me.InputNumericBox3.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.InputNumericBox3.Name = "InputNumericBox3"
        Me.InputNumericBox3.ReadOnly = True
        Me.InputNumericBox3.ShowSpinButtons = False
        '
        'InputLabel6
        '
        Me.InputLabel6.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel6.Name = "InputLabel6"
        Me.InputLabel6.Text = "g (-)"
        '
        'InputNumericBox4
        '
        Me.InputNumericBox4.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "aGWN", True))
        Me.InputNumericBox4.DecimalPlaces = 3
        Me.InputNumericBox4.Enabled = False
        Me.InputNumericBox4.Format = "0.000"
        Me.InputNumericBox4.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.InputNumericBox4.Name = "InputNumericBox4"
        Me.InputNumericBox4.ReadOnly = True
        Me.InputNumericBox4.ShowSpinButtons = False
        '
        'InputLabel7
        '
        Me.InputLabel7.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel7.Name = "InputLabel7"
        Me.InputLabel7.Text = "v (-)"
        '
        'InputNumericBox5
        '
        Me.InputNumericBox5.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "aVerdunstung", True))
        Me.InputNumericBox5.DecimalPlaces = 3
        Me.InputNumericBox5.Enabled = False
        Me.InputNumericBox5.Format = "0.000"
        Me.InputNumericBox5.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.InputNumericBox5.Name = "InputNumericBox5"
        Me.InputNumericBox5.ReadOnly = True
        Me.InputNumericBox5.ShowSpinButtons = False
        '
        'InputLabel16
        '
        Me.InputLabel16.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel16.Name = "InputLabel16"
        Me.InputLabel16.Text = "RD (mm/a)"
        '
        'num_Amm
        '
        Me.num_Amm.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "Abfluss_mm", True))
        Me.num_Amm.DecimalPlaces = 0
        Me.num_Amm.Enabled = False
        Me.num_Amm.Format = "n"
        Me.num_Amm.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_Amm.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.num_Amm.Name = "num_Amm"
        '
        'InputLabel17
        '
        Me.InputLabel17.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel17.Name = "InputLabel17"
        Me.InputLabel17.Text = "GWN (mm/a)"
        '
        'num_Gmm
        '
        Me.num_Gmm.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "GWN_mm", True))
        Me.num_Gmm.DecimalPlaces = 0
        Me.num_Gmm.Enabled = False
        Me.num_Gmm.Format = "n"
        Me.num_Gmm.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_Gmm.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.num_Gmm.Name = "num_Gmm"
        '
        'InputLabel18
        '
        Me.InputLabel18.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel18.Name = "InputLabel18"
        Me.InputLabel18.Text = "ETa (mm/a)"
        '
        'num_Vmm
        '
        Me.num_Vmm.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_unbebauterZustand, "Verdunstung_mm", True))
        Me.num_Vmm.DecimalPlaces = 0
        Me.num_Vmm.Enabled = False
        Me.num_Vmm.Format = "n"
        Me.num_Vmm.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.num_Vmm.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.num_Vmm.Name = "num_Vmm"
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Bebauter Zustand"
        '
        'InputLabel8
        '
        Me.InputLabel8.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel8.Name = "InputLabel8"
        Me.InputLabel8.Text = "a (-)"
        '
        'InputNumericBox8
        '
        Me.InputNumericBox8.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox8.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "aAbfluss", True))
        Me.InputNumericBox8.DecimalPlaces = 3
        Me.InputNumericBox8.Enabled = False
        Me.InputNumericBox8.Format = "0.000"
        Me.InputNumericBox8.Name = "InputNumericBox8"
        Me.InputNumericBox8.ReadOnly = True
        Me.InputNumericBox8.ShowSpinButtons = False
        '
        'BindingSource_Bilanz_Bebaut
        '
        '
        'InputLabel9
        '
        Me.InputLabel9.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel9.Name = "InputLabel9"
        Me.InputLabel9.Text = "g (-)"
        '
        'InputNumericBox9
        '
        Me.InputNumericBox9.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox9.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "aGWN", True))
        Me.InputNumericBox9.DecimalPlaces = 3
        Me.InputNumericBox9.Enabled = False
        Me.InputNumericBox9.Format = "0.000"
        Me.InputNumericBox9.Name = "InputNumericBox9"
        Me.InputNumericBox9.ReadOnly = True
        Me.InputNumericBox9.ShowSpinButtons = False
        '
        'InputLabel10
        '
        Me.InputLabel10.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel10.Name = "InputLabel10"
        Me.InputLabel10.Text = "v (-)"
        '
        'InputNumericBox10
        '
        Me.InputNumericBox10.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox10.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "aVerdunstung", True))
        Me.InputNumericBox10.DecimalPlaces = 3
        Me.InputNumericBox10.Enabled = False
        Me.InputNumericBox10.Format = "0.000"
        Me.InputNumericBox10.Name = "InputNumericBox10"
        Me.InputNumericBox10.ReadOnly = True
        Me.InputNumericBox10.ShowSpinButtons = False
        '
        'InputLabel11
        '
        Me.InputLabel11.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel11.Name = "InputLabel11"
        Me.InputLabel11.Text = "RD (mm/a)"
        '
        'InputNumericBox11
        '
        Me.InputNumericBox11.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox11.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "Abfluss_mm", True))
        Me.InputNumericBox11.DecimalPlaces = 0
        Me.InputNumericBox11.Enabled = False
        Me.InputNumericBox11.Format = "n"
        Me.InputNumericBox11.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.InputNumericBox11.Name = "InputNumericBox11"
        Me.InputNumericBox11.ReadOnly = True
        Me.InputNumericBox11.ShowSpinButtons = False
        '
        'InputLabel14
        '
        Me.InputLabel14.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel14.Name = "InputLabel14"
        Me.InputLabel14.Text = "GWN (mm/a)"
        '
        'InputNumericBox12
        '
        Me.InputNumericBox12.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox12.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "GWN_mm", True))
        Me.InputNumericBox12.DecimalPlaces = 0
        Me.InputNumericBox12.Enabled = False
        Me.InputNumericBox12.Format = "n"
        Me.InputNumericBox12.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.InputNumericBox12.Name = "InputNumericBox12"
        Me.InputNumericBox12.ReadOnly = True
        Me.InputNumericBox12.ShowSpinButtons = False
        '
        'InputLabel15
        '
        Me.InputLabel15.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel15.Name = "InputLabel15"
        Me.InputLabel15.Text = "ETa (mm/a)"
        '
        'InputNumericBox13
        '
        Me.InputNumericBox13.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Bilanz_Bebaut, "Verdunstung_mm", True))
        Me.InputNumericBox13.DecimalPlaces = 0
        Me.InputNumericBox13.Enabled = False
        Me.InputNumericBox13.Format = "n"
        Me.InputNumericBox13.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.InputNumericBox13.Name = "InputNumericBox13"
        Me.InputNumericBox13.ReadOnly = True
        Me.InputNumericBox13.ShowSpinButtons = False
        '
        'InputSeparator1
        '
        Me.InputSeparator1.Name = "InputSeparator1"
        Me.InputSeparator1.Width = 500
        '
        'InputLabel1
        '
        Me.InputLabel1.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "Variante"
        '
        'btn_RenameVariante
        '
        Me.btn_RenameVariante.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_RenameVariante.Image = CType(resources.GetObject("btn_RenameVariante.Image"), System.Drawing.Image)
        Me.btn_RenameVariante.Name = "btn_RenameVariante"
        Me.btn_RenameVariante.ToolTipText = "Variante umbenennen"
        '
        'btn_addVari
        '
        Me.btn_addVari.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_addVari.Image = My.Resources.Resources.add
        Me.btn_addVari.Name = "btn_addVari"
        '
        'btn_deleteVari
        '
        Me.btn_deleteVari.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_deleteVari.Image = My.Resources.Resources.delete
        Me.btn_deleteVari.Name = "btn_deleteVari"
        '
        'btn_copyVari
        '
        Me.btn_copyVari.Break = C1.Win.C1InputPanel.BreakType.None
        Me.btn_copyVari.Image = My.Resources.Resources.CopyHS
        Me.btn_copyVari.Name = "btn_copyVari"
        '
        'InputLabel2
        '
        Me.InputLabel2.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel2.HorizontalAlign = CType(2, C1.Win.C1InputPanel.InputContentAlignment)
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Text = "Elemente"
        Me.InputLabel2.Width = 100
        '
        'idnbebaut
        '
        Me.idnbebaut.AddNewImage = My.Resources.Resources.brick_add
        Me.idnbebaut.AddNewToolTip = "Add New"
        Me.idnbebaut.ApplyImage = CType(resources.GetObject("idnbebaut.ApplyImage"), System.Drawing.Image)
        Me.idnbebaut.ApplyToolTip = "Apply Changes"
        Me.idnbebaut.CancelImage = CType(resources.GetObject("idnbebaut.CancelImage"), System.Drawing.Image)
        Me.idnbebaut.CancelToolTip = "Cancel Changes"
        Me.idnbebaut.DataSource = Me.BindingSource_System
        Me.idnbebaut.DeleteImage = My.Resources.Resources.brick_delete
        Me.idnbebaut.DeleteToolTip = "Delete"
        Me.idnbebaut.EditImage = My.Resources.Resources.brick_edit
        Me.idnbebaut.EditToolTip = "Edit"
        Me.idnbebaut.MoveFirstImage = CType(resources.GetObject("idnbebaut.MoveFirstImage"), System.Drawing.Image)
        Me.idnbebaut.MoveFirstToolTip = "Move First"
        Me.idnbebaut.MoveLastImage = CType(resources.GetObject("idnbebaut.MoveLastImage"), System.Drawing.Image)
        Me.idnbebaut.MoveLastToolTip = "Move Last"
        Me.idnbebaut.MoveNextImage = CType(resources.GetObject("idnbebaut.MoveNextImage"), System.Drawing.Image)
        Me.idnbebaut.MoveNextToolTip = "Move Next"
        Me.idnbebaut.MovePreviousImage = CType(resources.GetObject("idnbebaut.MovePreviousImage"), System.Drawing.Image)
        Me.idnbebaut.MovePreviousToolTip = "Move Previous"
        Me.idnbebaut.Name = "idnbebaut"
        Me.idnbebaut.NavigatorItems = CType(255, C1.Win.C1InputPanel.InputNavigatorItems)
        Me.idnbebaut.ReloadImage = CType(resources.GetObject("idnbebaut.ReloadImage"), System.Drawing.Image)
        Me.idnbebaut.ReloadToolTip = "Reload Data"
        Me.idnbebaut.SaveImage = CType(resources.GetObject("idnbebaut.SaveImage"), System.Drawing.Image)
        Me.idnbebaut.SaveToolTip = "Save Data"
        Me.idnbebaut.ShowEditButton = True
        '
        'C1ThemeController1
        '
        Me.C1ThemeController1.Theme = "Office2010Black"
        '
        'WaBiLaMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1950, 1235)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "WaBiLaMainForm"
        Me.Text = "WABILA"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage_Eingabe.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.C1InputPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_System, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg_Eingabe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_Eingabe.ResumeLayout(False)
        Me.C1DockingTabPage_Ausgabe.ResumeLayout(False)
        CType(Me.fg_Ausgabe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Chart_Bars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Chart_Abweichung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab2.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Bilanz_Bebaut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeichernUnterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlächeHinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FlächeLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MaßnahmeHinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaßnahmeLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NeuToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ÖffnenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SpeichernToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HilfeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents UnbebauterZustandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStrip_Eingabe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem_FlächeAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_FlächeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingSource_System As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSource_unbebauterZustand As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSource_Bilanz_Bebaut As System.Windows.Forms.BindingSource
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_volumen As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem_insert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_GroesseVerbleibend As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_sumA As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_summe_agv As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelVERSION As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents C1Report1 As C1.Win.FlexReport.C1FlexReport
    Friend WithEvents doc As C1.Win.FlexReport.C1FlexReport
    Friend WithEvents BerichtMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton_Report As System.Windows.Forms.ToolStripButton
    Friend WithEvents BerichtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FehlermeldungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Entnahme As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegistrierungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GründachAufbaustärkeÄndernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportiereTextdateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_Meldung As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents RegelwerkDWAA102ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem_Optionen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_lastfiles As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents RegelwerkDWAM1024ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage_Eingabe As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage_Ausgabe As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fg_Eingabe As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fg_Ausgabe As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1Chart_Bars As C1.Win.C1Chart.C1Chart
    Friend WithEvents C1Chart_Abweichung As C1.Win.C1Chart.C1Chart
    Friend WithEvents C1InputPanel2 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents cmbVariante2 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents btn_RenameVariante2 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_addVari2 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_deleteVari2 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_copyVari2 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents InputDataNavigator1 As C1.Win.C1InputPanel.InputDataNavigator
    Friend WithEvents InputGroupHeader4 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputGroupHeader_FuA As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents C1DockingTab2 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents btn_unbebauterZustand As C1.Win.C1InputPanel.InputButton
    Friend WithEvents num_Ages As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel4 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Nmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel13 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents numETp As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel12 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_kf As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader3 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox3 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox4 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox5 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel16 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Amm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel17 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Gmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel18 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Vmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel8 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox8 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel9 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox9 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel10 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox10 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel11 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox11 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel14 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox12 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel15 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox13 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputSeparator1 As C1.Win.C1InputPanel.InputSeparator
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents btn_RenameVariante As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_addVari As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_deleteVari As C1.Win.C1InputPanel.InputButton
    Friend WithEvents btn_copyVari As C1.Win.C1InputPanel.InputButton
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents idnbebaut As C1.Win.C1InputPanel.InputDataNavigator
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
End Class
