Imports C1.Framework
Imports C1.Win.C1Command
Imports C1.Win.C1Sizer
Imports C1.Win.C1Themes
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1InputPanel
Imports C1.Win.C1Input
Imports C1.Win

Partial Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WABILA_Main_RibbonForm1))
        Dim CentralTabMinimumSize1 As C1.Win.C1Command.CentralTabMinimumSize = New C1.Win.C1Command.CentralTabMinimumSize()
        Me.C1ThemeController1 = New C1.Win.C1Themes.C1ThemeController()
        Me.C1Ribbon1 = New C1.Win.Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu_Datei = New C1.Win.Ribbon.RibbonApplicationMenu()
        Me.RibbonButton_New = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_open = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonMenu_openlast = New C1.Win.Ribbon.RibbonMenu()
        Me.RibbonSeparator7 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_save = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_saveAs = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_close = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonBottomToolBar1 = New C1.Win.Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.Ribbon.RibbonQat()
        Me.RibbonSeparator2 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_basedata_modify = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_VariAdd = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_VariDelete = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonComboBox_Variante = New C1.Win.Ribbon.RibbonComboBox()
        Me.RibbonSeparator3 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_ElementAdd = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_ElementDelete = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_EIN_Report = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonTab_Grunddaten = New C1.Win.Ribbon.RibbonTab()
        Me.RibbonGroup_modify = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonGroup_EZG = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonNumericBox_Flaeche = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_kf = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonGroup_Boden = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonComboBox_Boden = New C1.Win.Ribbon.RibbonComboBox()
        Me.RibbonComboBox_Gefaelle = New C1.Win.Ribbon.RibbonComboBox()
        Me.RibbonComboBox_Grundwasserflurabstand = New C1.Win.Ribbon.RibbonComboBox()
        Me.RibbonGroup_Klima = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonNumericBox_Niederschlag = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_ETp = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonGroup_unbebauterZustand = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonNumericBox_a = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_g = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_v = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonSeparator1 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonNumericBox_amm = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_gmm = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonNumericBox_vmm = New C1.Win.Ribbon.RibbonNumericBox()
        Me.RibbonTab_Varianten = New C1.Win.Ribbon.RibbonTab()
        Me.RibbonGroup3 = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonButton_VariRename = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_VariCopy = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonLabel1 = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonGroup2 = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonSeparator4 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonButton_elementEdit = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonTab_Einstellungen = New C1.Win.Ribbon.RibbonTab()
        Me.RibbonGroup_Report = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonButton_Ein_Fehler = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonGroup_Parameter = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonButton_EIN_Parameter_group_modify = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton11 = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_EIN_File_import = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonGroup_Optionen = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonButton_EIN_options = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_Ein_Registry = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonButton_EIN_Handbuch = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_EIN_A1022 = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonButton_EIN_A1024 = New C1.Win.Ribbon.RibbonButton()
        Me.RibbonGroup_Theme = New C1.Win.Ribbon.RibbonGroup()
        Me.RibbonTopToolBar1 = New C1.Win.Ribbon.RibbonTopToolBar()
        Me.C1StatusBar1 = New C1.Win.Ribbon.C1StatusBar()
        Me.RibbonLabel_VolError_lbl = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_VolError_Val = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonSeparator8 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonLabel_Bauland_lbl = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_Bauland_Val = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonSeparator9 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonLabel_CalcErr_lbl = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_CalcErr_Val = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonSeparator10 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonLabel_Sum_agv_lbl = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_Sum_agv_Val = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonSeparator11 = New C1.Win.Ribbon.RibbonSeparator()
        Me.RibbonLabel_Entnahme_lbl = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_Entnahme_Val = New C1.Win.Ribbon.RibbonLabel()
        Me.RibbonLabel_Version = New C1.Win.Ribbon.RibbonLabel()
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock()
        Me.C1DockingTab2 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage3 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fg_Ausgabe = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1Chart_Abweichung = New C1.Win.C1Chart.C1Chart()
        Me.C1DockingTabPage4 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1Chart_Bars = New C1.Win.C1Chart.C1Chart()
        Me.C1DockingTabPage_Dreiecke = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.fg_eingabe_summe = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.fg_eingabe = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ContextMenuStrip_Eingabe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem_FlächeAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_insert = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_FlächeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.C1DockingManager1 = New C1.Win.C1Command.C1DockingManager(Me.components)
        Me.BindingSource_System = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingSource_unbebauterZustand = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingSource_Bilanz_Bebaut = New System.Windows.Forms.BindingSource(Me.components)
        Me.C1FlexReport1 = New C1.Win.FlexReport.C1FlexReport()
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1DockingTab2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab2.SuspendLayout()
        Me.C1DockingTabPage3.SuspendLayout()
        CType(Me.fg_Ausgabe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.C1Chart_Abweichung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage4.SuspendLayout()
        CType(Me.C1Chart_Bars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.fg_eingabe_summe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fg_eingabe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_Eingabe.SuspendLayout()
        CType(Me.C1DockingManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_System, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Bilanz_Bebaut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu_Datei
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1938, 286)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab_Grunddaten)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab_Varianten)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab_Einstellungen)
        Me.C1ThemeController1.SetTheme(Me.C1Ribbon1, "(default)")
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu_Datei
        '
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonButton_New)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonButton_open)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonMenu_openlast)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonSeparator7)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonButton_save)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonButton_saveAs)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonSeparator6)
        Me.RibbonApplicationMenu_Datei.LeftPaneItems.Add(Me.RibbonButton_close)
        Me.RibbonApplicationMenu_Datei.Name = "RibbonApplicationMenu_Datei"
        Me.RibbonApplicationMenu_Datei.Text = "Datei"
        '
        'RibbonButton_New
        '
        Me.RibbonButton_New.IconSet.Add(New C1.Framework.C1BitmapIcon("New", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, "Preset_LargeImages", 173))
        Me.RibbonButton_New.IconSet.Add(New C1.Framework.C1BitmapIcon("New", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_New.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_New.Name = "RibbonButton_New"
        Me.RibbonButton_New.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.RibbonButton_New.Text = "Neu"
        '
        'RibbonButton_open
        '
        Me.RibbonButton_open.IconSet.Add(New C1.Framework.C1BitmapIcon("Open", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, "Preset_LargeImages", 185))
        Me.RibbonButton_open.Name = "RibbonButton_open"
        Me.RibbonButton_open.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.RibbonButton_open.Text = "Öffnen"
        '
        'RibbonMenu_openlast
        '
        Me.RibbonMenu_openlast.IconSet.Add(New C1.Framework.C1BitmapIcon("Clock", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, "Preset_SmallImages", 73))
        Me.RibbonMenu_openlast.Name = "RibbonMenu_openlast"
        Me.RibbonMenu_openlast.Text = "zuletzt geöffnet"
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        'RibbonButton_save
        '
        Me.RibbonButton_save.IconSet.Add(New C1.Framework.C1BitmapIcon("Save", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, "Preset_LargeImages", 244))
        Me.RibbonButton_save.Name = "RibbonButton_save"
        Me.RibbonButton_save.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.RibbonButton_save.Text = "Speichern"
        '
        'RibbonButton_saveAs
        '
        Me.RibbonButton_saveAs.IconSet.Add(New C1.Framework.C1BitmapIcon("SaveAs", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, "Preset_LargeImages", 245))
        Me.RibbonButton_saveAs.Name = "RibbonButton_saveAs"
        Me.RibbonButton_saveAs.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.RibbonButton_saveAs.Text = "Speichern unter"
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        'RibbonButton_close
        '
        Me.RibbonButton_close.IconSet.Add(New C1.Framework.C1BitmapIcon("Close1", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, "Preset_LargeImages", 38))
        Me.RibbonButton_close.Name = "RibbonButton_close"
        Me.RibbonButton_close.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.RibbonButton_close.Text = "Schließen"
        Me.RibbonButton_close.ToolTip = "Beenden"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.BelowRibbon = True
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_New)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_open)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_save)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonSeparator2)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_basedata_modify)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonSeparator6)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_VariAdd)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_VariDelete)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonComboBox_Variante)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonSeparator3)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_ElementAdd)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_ElementDelete)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonSeparator5)
        Me.RibbonQat1.ItemLinks.Add(Me.RibbonButton_EIN_Report)
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'RibbonButton_basedata_modify
        '
        Me.RibbonButton_basedata_modify.IconSet.Add(New C1.Framework.C1BitmapIcon("Edit", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_basedata_modify.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_basedata_modify.IconSet.Add(New C1.Framework.C1BitmapIcon("Edit", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_basedata_modify.IconSet1"), System.Drawing.Image)))
        Me.RibbonButton_basedata_modify.IconSet.Add(New C1.Framework.C1BitmapIcon("Edit", New System.Drawing.Size(20, 20), System.Drawing.Color.Transparent, "Preset_MediumImages", 131))
        Me.RibbonButton_basedata_modify.Name = "RibbonButton_basedata_modify"
        Me.RibbonButton_basedata_modify.Text = "Ändern"
        Me.RibbonButton_basedata_modify.ToolTip = "Grunddaten ändern"
        '
        'RibbonButton_VariAdd
        '
        Me.RibbonButton_VariAdd.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, My.Resources.Resources.add))
        Me.RibbonButton_VariAdd.Name = "RibbonButton_VariAdd"
        Me.RibbonButton_VariAdd.Text = "hinzufügen"
        Me.RibbonButton_VariAdd.ToolTip = "Variante hinzufügen"
        '
        'RibbonButton_VariDelete
        '
        Me.RibbonButton_VariDelete.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, My.Resources.Resources.delete))
        Me.RibbonButton_VariDelete.Name = "RibbonButton_VariDelete"
        Me.RibbonButton_VariDelete.Text = "entfernen"
        Me.RibbonButton_VariDelete.ToolTip = "Variante löschen"
        '
        'RibbonComboBox_Variante
        '
        Me.RibbonComboBox_Variante.DropDownStyle = C1.Win.Ribbon.RibbonComboBoxStyle.DropDownList
        Me.RibbonComboBox_Variante.Name = "RibbonComboBox_Variante"
        Me.RibbonComboBox_Variante.TextAreaWidth = 150
        Me.RibbonComboBox_Variante.ToolTip = "aktuelle Variante"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        'RibbonButton_ElementAdd
        '
        Me.RibbonButton_ElementAdd.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, My.Resources.Resources.brick_add))
        Me.RibbonButton_ElementAdd.Name = "RibbonButton_ElementAdd"
        Me.RibbonButton_ElementAdd.Text = "hinzufügen"
        Me.RibbonButton_ElementAdd.ToolTip = "Fläche/Anlage hinzufügen"
        '
        'RibbonButton_ElementDelete
        '
        Me.RibbonButton_ElementDelete.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, My.Resources.Resources.brick_delete))
        Me.RibbonButton_ElementDelete.Name = "RibbonButton_ElementDelete"
        Me.RibbonButton_ElementDelete.Text = "entfernen"
        Me.RibbonButton_ElementDelete.ToolTip = "Fläche/Analge löschen"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'RibbonButton_EIN_Report
        '
        Me.RibbonButton_EIN_Report.IconSet.Add(New C1.Framework.C1BitmapIcon("Report", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_EIN_Report.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_EIN_Report.Name = "RibbonButton_EIN_Report"
        Me.RibbonButton_EIN_Report.Text = "Bericht"
        '
        'RibbonTab_Grunddaten
        '
        Me.RibbonTab_Grunddaten.Groups.Add(Me.RibbonGroup_modify)
        Me.RibbonTab_Grunddaten.Groups.Add(Me.RibbonGroup_EZG)
        Me.RibbonTab_Grunddaten.Groups.Add(Me.RibbonGroup_Boden)
        Me.RibbonTab_Grunddaten.Groups.Add(Me.RibbonGroup_Klima)
        Me.RibbonTab_Grunddaten.Groups.Add(Me.RibbonGroup_unbebauterZustand)
        Me.RibbonTab_Grunddaten.Name = "RibbonTab_Grunddaten"
        Me.RibbonTab_Grunddaten.Text = "Grunddaten"
        '
        'RibbonGroup_modify
        '
        Me.RibbonGroup_modify.Items.Add(Me.RibbonButton_basedata_modify)
        Me.RibbonGroup_modify.Name = "RibbonGroup_modify"
        Me.RibbonGroup_modify.Text = "Daten"
        '
        'RibbonGroup_EZG
        '
        Me.RibbonGroup_EZG.Items.Add(Me.RibbonNumericBox_Flaeche)
        Me.RibbonGroup_EZG.Items.Add(Me.RibbonNumericBox_kf)
        Me.RibbonGroup_EZG.Name = "RibbonGroup_EZG"
        Me.RibbonGroup_EZG.Text = "Einzugsgebiet"
        '
        'RibbonNumericBox_Flaeche
        '
        Me.RibbonNumericBox_Flaeche.CanBeAddedToQat = False
        Me.RibbonNumericBox_Flaeche.DecimalPlaces = 0
        Me.RibbonNumericBox_Flaeche.Label = "Gebietsfläche (m²)"
        Me.RibbonNumericBox_Flaeche.LabelWidth = 120
        Me.RibbonNumericBox_Flaeche.Name = "RibbonNumericBox_Flaeche"
        Me.RibbonNumericBox_Flaeche.ReadOnly = True
        '
        'RibbonNumericBox_kf
        '
        Me.RibbonNumericBox_kf.CanBeAddedToQat = False
        Me.RibbonNumericBox_kf.Label = "kf-Wert (mm/h)"
        Me.RibbonNumericBox_kf.LabelWidth = 120
        Me.RibbonNumericBox_kf.Name = "RibbonNumericBox_kf"
        Me.RibbonNumericBox_kf.ReadOnly = True
        '
        'RibbonGroup_Boden
        '
        Me.RibbonGroup_Boden.Items.Add(Me.RibbonComboBox_Boden)
        Me.RibbonGroup_Boden.Items.Add(Me.RibbonComboBox_Gefaelle)
        Me.RibbonGroup_Boden.Items.Add(Me.RibbonComboBox_Grundwasserflurabstand)
        Me.RibbonGroup_Boden.Name = "RibbonGroup_Boden"
        Me.RibbonGroup_Boden.Text = "Boden"
        '
        'RibbonComboBox_Boden
        '
        Me.RibbonComboBox_Boden.Label = "Boden"
        Me.RibbonComboBox_Boden.LabelWidth = 160
        Me.RibbonComboBox_Boden.Name = "RibbonComboBox_Boden"
        Me.RibbonComboBox_Boden.ReadOnly = True
        Me.RibbonComboBox_Boden.TextAreaWidth = 150
        '
        'RibbonComboBox_Gefaelle
        '
        Me.RibbonComboBox_Gefaelle.Label = "mittlere Geländeneigung (%)"
        Me.RibbonComboBox_Gefaelle.LabelWidth = 160
        Me.RibbonComboBox_Gefaelle.Name = "RibbonComboBox_Gefaelle"
        Me.RibbonComboBox_Gefaelle.ReadOnly = True
        Me.RibbonComboBox_Gefaelle.TextAreaWidth = 150
        '
        'RibbonComboBox_Grundwasserflurabstand
        '
        Me.RibbonComboBox_Grundwasserflurabstand.Label = "Grundwasserflurabstand (m)"
        Me.RibbonComboBox_Grundwasserflurabstand.LabelWidth = 160
        Me.RibbonComboBox_Grundwasserflurabstand.MaxLength = 270
        Me.RibbonComboBox_Grundwasserflurabstand.Name = "RibbonComboBox_Grundwasserflurabstand"
        Me.RibbonComboBox_Grundwasserflurabstand.ReadOnly = True
        Me.RibbonComboBox_Grundwasserflurabstand.TextAreaWidth = 150
        '
        'RibbonGroup_Klima
        '
        Me.RibbonGroup_Klima.Items.Add(Me.RibbonNumericBox_Niederschlag)
        Me.RibbonGroup_Klima.Items.Add(Me.RibbonNumericBox_ETp)
        Me.RibbonGroup_Klima.Name = "RibbonGroup_Klima"
        Me.RibbonGroup_Klima.Text = "Klima"
        '
        'RibbonNumericBox_Niederschlag
        '
        Me.RibbonNumericBox_Niederschlag.CanBeAddedToQat = False
        Me.RibbonNumericBox_Niederschlag.DecimalPlaces = 0
        Me.RibbonNumericBox_Niederschlag.Label = "Niederschlag (mm/a)"
        Me.RibbonNumericBox_Niederschlag.LabelWidth = 140
        Me.RibbonNumericBox_Niederschlag.Name = "RibbonNumericBox_Niederschlag"
        Me.RibbonNumericBox_Niederschlag.ReadOnly = True
        '
        'RibbonNumericBox_ETp
        '
        Me.RibbonNumericBox_ETp.CanBeAddedToQat = False
        Me.RibbonNumericBox_ETp.DecimalPlaces = 0
        Me.RibbonNumericBox_ETp.Label = "pot. Verdunstung (mm/a)"
        Me.RibbonNumericBox_ETp.LabelWidth = 140
        Me.RibbonNumericBox_ETp.Name = "RibbonNumericBox_ETp"
        Me.RibbonNumericBox_ETp.ReadOnly = True
        '
        'RibbonGroup_unbebauterZustand
        '
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_a)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_g)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_v)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_amm)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_gmm)
        Me.RibbonGroup_unbebauterZustand.Items.Add(Me.RibbonNumericBox_vmm)
        Me.RibbonGroup_unbebauterZustand.Name = "RibbonGroup_unbebauterZustand"
        Me.RibbonGroup_unbebauterZustand.Text = "Wasserbilanz Referenzzustand"
        '
        'RibbonNumericBox_a
        '
        Me.RibbonNumericBox_a.CanBeAddedToQat = False
        Me.RibbonNumericBox_a.DecimalPlaces = 3
        Me.RibbonNumericBox_a.Label = "a (-)"
        Me.RibbonNumericBox_a.LabelWidth = 30
        Me.RibbonNumericBox_a.Name = "RibbonNumericBox_a"
        Me.RibbonNumericBox_a.ReadOnly = True
        '
        'RibbonNumericBox_g
        '
        Me.RibbonNumericBox_g.CanBeAddedToQat = False
        Me.RibbonNumericBox_g.DecimalPlaces = 3
        Me.RibbonNumericBox_g.Label = "g (-)"
        Me.RibbonNumericBox_g.LabelWidth = 30
        Me.RibbonNumericBox_g.Name = "RibbonNumericBox_g"
        Me.RibbonNumericBox_g.ReadOnly = True
        '
        'RibbonNumericBox_v
        '
        Me.RibbonNumericBox_v.CanBeAddedToQat = False
        Me.RibbonNumericBox_v.DecimalPlaces = 3
        Me.RibbonNumericBox_v.Label = "v (-)"
        Me.RibbonNumericBox_v.LabelWidth = 30
        Me.RibbonNumericBox_v.Name = "RibbonNumericBox_v"
        Me.RibbonNumericBox_v.ReadOnly = True
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'RibbonNumericBox_amm
        '
        Me.RibbonNumericBox_amm.CanBeAddedToQat = False
        Me.RibbonNumericBox_amm.DecimalPlaces = 0
        Me.RibbonNumericBox_amm.Label = "Abfluss (mm/a)"
        Me.RibbonNumericBox_amm.LabelWidth = 180
        Me.RibbonNumericBox_amm.Name = "RibbonNumericBox_amm"
        Me.RibbonNumericBox_amm.ReadOnly = True
        '
        'RibbonNumericBox_gmm
        '
        Me.RibbonNumericBox_gmm.CanBeAddedToQat = False
        Me.RibbonNumericBox_gmm.DecimalPlaces = 0
        Me.RibbonNumericBox_gmm.Label = "Grundwasserneubildung (mm/a)"
        Me.RibbonNumericBox_gmm.LabelWidth = 180
        Me.RibbonNumericBox_gmm.Name = "RibbonNumericBox_gmm"
        Me.RibbonNumericBox_gmm.ReadOnly = True
        '
        'RibbonNumericBox_vmm
        '
        Me.RibbonNumericBox_vmm.CanBeAddedToQat = False
        Me.RibbonNumericBox_vmm.DecimalPlaces = 0
        Me.RibbonNumericBox_vmm.Label = "Verdunstung (mm/a)"
        Me.RibbonNumericBox_vmm.LabelWidth = 180
        Me.RibbonNumericBox_vmm.Name = "RibbonNumericBox_vmm"
        Me.RibbonNumericBox_vmm.ReadOnly = True
        '
        'RibbonTab_Varianten
        '
        Me.RibbonTab_Varianten.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab_Varianten.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab_Varianten.Name = "RibbonTab_Varianten"
        Me.RibbonTab_Varianten.Text = "Varianten"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.RibbonButton_VariAdd)
        Me.RibbonGroup3.Items.Add(Me.RibbonButton_VariDelete)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup3.Items.Add(Me.RibbonButton_VariRename)
        Me.RibbonGroup3.Items.Add(Me.RibbonButton_VariCopy)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator3)
        Me.RibbonGroup3.Items.Add(Me.RibbonLabel1)
        Me.RibbonGroup3.Items.Add(Me.RibbonComboBox_Variante)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "Varianten verwalten"
        '
        'RibbonButton_VariRename
        '
        Me.RibbonButton_VariRename.IconSet.Add(New C1.Framework.C1PathIcon("Edit", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, resources.GetString("RibbonButton_VariRename.IconSet"), System.Drawing.Color.Transparent))
        Me.RibbonButton_VariRename.Name = "RibbonButton_VariRename"
        Me.RibbonButton_VariRename.Text = "umbenennen"
        Me.RibbonButton_VariRename.ToolTip = "Variante umbenennen"
        '
        'RibbonButton_VariCopy
        '
        Me.RibbonButton_VariCopy.IconSet.Add(New C1.Framework.C1BitmapIcon("Copy", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_VariCopy.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_VariCopy.Name = "RibbonButton_VariCopy"
        Me.RibbonButton_VariCopy.Text = "kopieren"
        Me.RibbonButton_VariCopy.ToolTip = "Variante kopieren"
        '
        'RibbonLabel1
        '
        Me.RibbonLabel1.Name = "RibbonLabel1"
        Me.RibbonLabel1.Text = "aktuelle Variante"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.RibbonButton_ElementAdd)
        Me.RibbonGroup2.Items.Add(Me.RibbonSeparator4)
        Me.RibbonGroup2.Items.Add(Me.RibbonButton_ElementDelete)
        Me.RibbonGroup2.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup2.Items.Add(Me.RibbonButton_elementEdit)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "Flächen und Anlagen der Variante"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        'RibbonButton_elementEdit
        '
        Me.RibbonButton_elementEdit.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, My.Resources.Resources.brick_edit))
        Me.RibbonButton_elementEdit.Name = "RibbonButton_elementEdit"
        Me.RibbonButton_elementEdit.Text = "bearbeiten"
        Me.RibbonButton_elementEdit.ToolTip = "Parameter bearbeiten"
        '
        'RibbonTab_Einstellungen
        '
        Me.RibbonTab_Einstellungen.Groups.Add(Me.RibbonGroup_Report)
        Me.RibbonTab_Einstellungen.Groups.Add(Me.RibbonGroup_Parameter)
        Me.RibbonTab_Einstellungen.Groups.Add(Me.RibbonGroup_Optionen)
        Me.RibbonTab_Einstellungen.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab_Einstellungen.Groups.Add(Me.RibbonGroup_Theme)
        Me.RibbonTab_Einstellungen.Name = "RibbonTab_Einstellungen"
        Me.RibbonTab_Einstellungen.Text = "Einstellungen"
        '
        'RibbonGroup_Report
        '
        Me.RibbonGroup_Report.Items.Add(Me.RibbonButton_EIN_Report)
        Me.RibbonGroup_Report.Items.Add(Me.RibbonButton_Ein_Fehler)
        Me.RibbonGroup_Report.Name = "RibbonGroup_Report"
        Me.RibbonGroup_Report.Text = "Bericht"
        '
        'RibbonButton_Ein_Fehler
        '
        Me.RibbonButton_Ein_Fehler.IconSet.Add(New C1.Framework.C1BitmapIcon("TraceError", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_Ein_Fehler.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_Ein_Fehler.Name = "RibbonButton_Ein_Fehler"
        Me.RibbonButton_Ein_Fehler.Text = "Fehlermeldungen"
        '
        'RibbonGroup_Parameter
        '
        Me.RibbonGroup_Parameter.Items.Add(Me.RibbonButton_EIN_Parameter_group_modify)
        Me.RibbonGroup_Parameter.Items.Add(Me.RibbonButton11)
        Me.RibbonGroup_Parameter.Items.Add(Me.RibbonButton_EIN_File_import)
        Me.RibbonGroup_Parameter.Name = "RibbonGroup_Parameter"
        Me.RibbonGroup_Parameter.Text = "Parameter"
        '
        'RibbonButton_EIN_Parameter_group_modify
        '
        Me.RibbonButton_EIN_Parameter_group_modify.IconSet.Add(New C1.Framework.C1BitmapIcon("Edit", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_EIN_Parameter_group_modify.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_EIN_Parameter_group_modify.Name = "RibbonButton_EIN_Parameter_group_modify"
        Me.RibbonButton_EIN_Parameter_group_modify.Text = "Parameterwerte ändern"
        '
        'RibbonButton11
        '
        Me.RibbonButton11.IconSet.Add(New C1.Framework.C1BitmapIcon("Import", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton11.IconSet"), System.Drawing.Image)))
        Me.RibbonButton11.Name = "RibbonButton11"
        Me.RibbonButton11.Text = "Parameter importieren"
        Me.RibbonButton11.Visible = False
        '
        'RibbonButton_EIN_File_import
        '
        Me.RibbonButton_EIN_File_import.IconSet.Add(New C1.Framework.C1BitmapIcon("TextFile", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_EIN_File_import.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_EIN_File_import.Name = "RibbonButton_EIN_File_import"
        Me.RibbonButton_EIN_File_import.Text = "Textdatei importieren"
        '
        'RibbonGroup_Optionen
        '
        Me.RibbonGroup_Optionen.Items.Add(Me.RibbonButton_EIN_options)
        Me.RibbonGroup_Optionen.Items.Add(Me.RibbonButton_Ein_Registry)
        Me.RibbonGroup_Optionen.Name = "RibbonGroup_Optionen"
        Me.RibbonGroup_Optionen.Text = "Optionen"
        '
        'RibbonButton_EIN_options
        '
        Me.RibbonButton_EIN_options.IconSet.Add(New C1.Framework.C1BitmapIcon("OtherOptions", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_EIN_options.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_EIN_options.Name = "RibbonButton_EIN_options"
        Me.RibbonButton_EIN_options.Text = "Optionen"
        '
        'RibbonButton_Ein_Registry
        '
        Me.RibbonButton_Ein_Registry.IconSet.Add(New C1.Framework.C1BitmapIcon("Keys", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_Ein_Registry.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_Ein_Registry.Name = "RibbonButton_Ein_Registry"
        Me.RibbonButton_Ein_Registry.Text = "Registrierung"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.RibbonButton_EIN_Handbuch)
        Me.RibbonGroup4.Items.Add(Me.RibbonButton_EIN_A1022)
        Me.RibbonGroup4.Items.Add(Me.RibbonButton_EIN_A1024)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "Hilfe"
        '
        'RibbonButton_EIN_Handbuch
        '
        Me.RibbonButton_EIN_Handbuch.IconSet.Add(New C1.Framework.C1BitmapIcon("Keys", New System.Drawing.Size(16, 16), System.Drawing.Color.Transparent, "Preset_SmallImages", 243))
        Me.RibbonButton_EIN_Handbuch.IconSet.Add(New C1.Framework.C1BitmapIcon("NotePad1", New System.Drawing.Size(32, 32), System.Drawing.Color.Transparent, CType(resources.GetObject("RibbonButton_EIN_Handbuch.IconSet"), System.Drawing.Image)))
        Me.RibbonButton_EIN_Handbuch.Name = "RibbonButton_EIN_Handbuch"
        Me.RibbonButton_EIN_Handbuch.Text = "Handbuch"
        '
        'RibbonButton_EIN_A1022
        '
        Me.RibbonButton_EIN_A1022.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(2362, 945), System.Drawing.Color.Transparent, My.Resources.Resources.Logo_DWA_4c))
        Me.RibbonButton_EIN_A1022.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(748, 747), System.Drawing.Color.Transparent, My.Resources.Resources.Logo_DWA_4c1))
        Me.RibbonButton_EIN_A1022.Name = "RibbonButton_EIN_A1022"
        Me.RibbonButton_EIN_A1022.Text = "DWA-A 102-2"
        '
        'RibbonButton_EIN_A1024
        '
        Me.RibbonButton_EIN_A1024.IconSet.Add(New C1.Framework.C1BitmapIcon(Nothing, New System.Drawing.Size(748, 747), System.Drawing.Color.Transparent, My.Resources.Resources.Logo_DWA_4c1))
        Me.RibbonButton_EIN_A1024.Name = "RibbonButton_EIN_A1024"
        Me.RibbonButton_EIN_A1024.Text = "DWA-M 102-4"
        '
        'RibbonGroup_Theme
        '
        Me.RibbonGroup_Theme.Name = "RibbonGroup_Theme"
        Me.RibbonGroup_Theme.Text = "Gruppe"
        Me.RibbonGroup_Theme.Visible = False
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_VolError_lbl)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_VolError_Val)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonSeparator8)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Bauland_lbl)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Bauland_Val)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonSeparator9)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_CalcErr_lbl)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_CalcErr_Val)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonSeparator10)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Sum_agv_lbl)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Sum_agv_Val)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonSeparator11)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Entnahme_lbl)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.RibbonLabel_Entnahme_Val)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 981)
        Me.C1StatusBar1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.RightPaneItems.Add(Me.RibbonLabel_Version)
        Me.C1StatusBar1.Size = New System.Drawing.Size(1938, 33)
        Me.C1ThemeController1.SetTheme(Me.C1StatusBar1, "(default)")
        '
        'RibbonLabel_VolError_lbl
        '
        Me.RibbonLabel_VolError_lbl.Name = "RibbonLabel_VolError_lbl"
        Me.RibbonLabel_VolError_lbl.Text = "Volumenfehler:"
        '
        'RibbonLabel_VolError_Val
        '
        Me.RibbonLabel_VolError_Val.Name = "RibbonLabel_VolError_Val"
        Me.RibbonLabel_VolError_Val.Text = "0 %"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        'RibbonLabel_Bauland_lbl
        '
        Me.RibbonLabel_Bauland_lbl.Name = "RibbonLabel_Bauland_lbl"
        Me.RibbonLabel_Bauland_lbl.Text = "|  verbleibende Gebietsfläche (m²):"
        '
        'RibbonLabel_Bauland_Val
        '
        Me.RibbonLabel_Bauland_Val.Name = "RibbonLabel_Bauland_Val"
        Me.RibbonLabel_Bauland_Val.Text = "0"
        '
        'RibbonSeparator9
        '
        Me.RibbonSeparator9.Name = "RibbonSeparator9"
        '
        'RibbonLabel_CalcErr_lbl
        '
        Me.RibbonLabel_CalcErr_lbl.Name = "RibbonLabel_CalcErr_lbl"
        Me.RibbonLabel_CalcErr_lbl.Text = "|  "
        '
        'RibbonLabel_CalcErr_Val
        '
        Me.RibbonLabel_CalcErr_Val.Name = "RibbonLabel_CalcErr_Val"
        Me.RibbonLabel_CalcErr_Val.Text = "keine Fehler"
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        'RibbonLabel_Sum_agv_lbl
        '
        Me.RibbonLabel_Sum_agv_lbl.Name = "RibbonLabel_Sum_agv_lbl"
        Me.RibbonLabel_Sum_agv_lbl.Text = "|  Summe Aufteilungswerte:"
        '
        'RibbonLabel_Sum_agv_Val
        '
        Me.RibbonLabel_Sum_agv_Val.Name = "RibbonLabel_Sum_agv_Val"
        Me.RibbonLabel_Sum_agv_Val.Text = "1"
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        'RibbonLabel_Entnahme_lbl
        '
        Me.RibbonLabel_Entnahme_lbl.Name = "RibbonLabel_Entnahme_lbl"
        Me.RibbonLabel_Entnahme_lbl.Text = "|  Entnahme:"
        '
        'RibbonLabel_Entnahme_Val
        '
        Me.RibbonLabel_Entnahme_Val.Name = "RibbonLabel_Entnahme_Val"
        Me.RibbonLabel_Entnahme_Val.Text = "0"
        '
        'RibbonLabel_Version
        '
        Me.RibbonLabel_Version.Name = "RibbonLabel_Version"
        Me.RibbonLabel_Version.Text = "Version 2.0.0.0"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer))
        CentralTabMinimumSize1.Width = 20
        CentralTabMinimumSize1.WidthType = System.Windows.Forms.SizeType.AutoSize
        Me.C1CommandDock1.CentralTabMinimumSize = CentralTabMinimumSize1
        Me.C1CommandDock1.Controls.Add(Me.C1DockingTab2)
        Me.C1CommandDock1.Controls.Add(Me.C1DockingTab1)
        Me.C1CommandDock1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1CommandDock1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.C1CommandDock1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 286)
        Me.C1CommandDock1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(1938, 695)
        Me.C1ThemeController1.SetTheme(Me.C1CommandDock1, "(default)")
        '
        'C1DockingTab2
        '
        Me.C1DockingTab2.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.C1DockingTab2.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.C1DockingTab2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1DockingTab2.CanAutoHide = True
        Me.C1DockingTab2.CanMoveTabs = True
        Me.C1DockingTab2.Controls.Add(Me.C1DockingTabPage3)
        Me.C1DockingTab2.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab2.Controls.Add(Me.C1DockingTabPage4)
        Me.C1DockingTab2.Controls.Add(Me.C1DockingTabPage_Dreiecke)
        Me.C1DockingTab2.HotTrack = True
        Me.C1DockingTab2.Location = New System.Drawing.Point(1128, 0)
        Me.C1DockingTab2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.C1DockingTab2.Name = "C1DockingTab2"
        Me.C1DockingTab2.SelectedIndex = 3
        Me.C1DockingTab2.ShowCaption = True
        Me.C1DockingTab2.Size = New System.Drawing.Size(1128, 549)
        Me.C1DockingTab2.TabIndex = 1
        Me.C1DockingTab2.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.Equal
        Me.C1DockingTab2.TabsShowFocusCues = False
        Me.C1DockingTab2.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2003
        Me.C1ThemeController1.SetTheme(Me.C1DockingTab2, "(default)")
        '
        'C1DockingTabPage3
        '
        Me.C1DockingTabPage3.CaptionVisible = True
        Me.C1DockingTabPage3.Controls.Add(Me.fg_Ausgabe)
        Me.C1DockingTabPage3.Location = New System.Drawing.Point(4, 1)
        Me.C1DockingTabPage3.Name = "C1DockingTabPage3"
        Me.C1DockingTabPage3.Size = New System.Drawing.Size(1120, 507)
        Me.C1DockingTabPage3.TabIndex = 0
        Me.C1DockingTabPage3.Text = "Ergebnisse"
        '
        'fg_Ausgabe
        '
        Me.fg_Ausgabe.AllowEditing = False
        Me.fg_Ausgabe.BackColor = System.Drawing.Color.White
        Me.fg_Ausgabe.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.fg_Ausgabe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fg_Ausgabe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.fg_Ausgabe.Location = New System.Drawing.Point(0, 36)
        Me.fg_Ausgabe.Name = "fg_Ausgabe"
        Me.fg_Ausgabe.Size = New System.Drawing.Size(1120, 471)
        Me.fg_Ausgabe.StyleInfo = resources.GetString("fg_Ausgabe.StyleInfo")
        Me.fg_Ausgabe.TabIndex = 11
        Me.C1ThemeController1.SetTheme(Me.fg_Ausgabe, "(default)")
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.CaptionVisible = True
        Me.C1DockingTabPage2.Controls.Add(Me.C1Chart_Abweichung)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(4, 1)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(1120, 507)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "Abweichungen"
        '
        'C1Chart_Abweichung
        '
        Me.C1Chart_Abweichung.BackColor = System.Drawing.Color.Transparent
        Me.C1Chart_Abweichung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart_Abweichung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.C1Chart_Abweichung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.C1Chart_Abweichung.Location = New System.Drawing.Point(0, 38)
        Me.C1Chart_Abweichung.Name = "C1Chart_Abweichung"
        Me.C1Chart_Abweichung.PropBag = resources.GetString("C1Chart_Abweichung.PropBag")
        Me.C1Chart_Abweichung.Size = New System.Drawing.Size(1120, 469)
        Me.C1Chart_Abweichung.TabIndex = 13
        Me.C1ThemeController1.SetTheme(Me.C1Chart_Abweichung, "(default)")
        '
        'C1DockingTabPage4
        '
        Me.C1DockingTabPage4.CaptionVisible = True
        Me.C1DockingTabPage4.Controls.Add(Me.C1Chart_Bars)
        Me.C1DockingTabPage4.Location = New System.Drawing.Point(4, 1)
        Me.C1DockingTabPage4.Name = "C1DockingTabPage4"
        Me.C1DockingTabPage4.Size = New System.Drawing.Size(1120, 507)
        Me.C1DockingTabPage4.TabIndex = 2
        Me.C1DockingTabPage4.Text = "Wasserbilanz"
        '
        'C1Chart_Bars
        '
        Me.C1Chart_Bars.BackColor = System.Drawing.Color.Transparent
        Me.C1Chart_Bars.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart_Bars.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.C1Chart_Bars.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.C1Chart_Bars.Location = New System.Drawing.Point(0, 38)
        Me.C1Chart_Bars.Name = "C1Chart_Bars"
        Me.C1Chart_Bars.PropBag = resources.GetString("C1Chart_Bars.PropBag")
        Me.C1Chart_Bars.Size = New System.Drawing.Size(1120, 469)
        Me.C1Chart_Bars.TabIndex = 12
        Me.C1ThemeController1.SetTheme(Me.C1Chart_Bars, "(default)")
        '
        'C1DockingTabPage_Dreiecke
        '
        Me.C1DockingTabPage_Dreiecke.CaptionVisible = True
        Me.C1DockingTabPage_Dreiecke.Location = New System.Drawing.Point(4, 1)
        Me.C1DockingTabPage_Dreiecke.Name = "C1DockingTabPage_Dreiecke"
        Me.C1DockingTabPage_Dreiecke.Size = New System.Drawing.Size(1120, 507)
        Me.C1DockingTabPage_Dreiecke.TabIndex = 3
        Me.C1DockingTabPage_Dreiecke.Text = "Wasserbilanz Dreieck"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.C1DockingTab1.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.C1DockingTab1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1DockingTab1.CanAutoHide = True
        Me.C1DockingTab1.CanMoveTabs = True
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.HotTrack = True
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTab1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.SelectedIndex = 1
        Me.C1DockingTab1.ShowCaption = True
        Me.C1DockingTab1.Size = New System.Drawing.Size(1128, 549)
        Me.C1DockingTab1.TabIndex = 0
        Me.C1DockingTab1.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.Equal
        Me.C1DockingTab1.TabsShowFocusCues = False
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2003
        Me.C1ThemeController1.SetTheme(Me.C1DockingTab1, "(default)")
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.CaptionVisible = True
        Me.C1DockingTabPage1.Controls.Add(Me.C1Sizer1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 1)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1123, 507)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "Eingabe Flächen und Anlagen"
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.fg_eingabe_summe)
        Me.C1Sizer1.Controls.Add(Me.fg_eingabe)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = "79.7441364605544:True:False;16.8443496801706:False:False;" & vbTab & "98.9314336598397:False:Fal" &
    "se;"
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 38)
        Me.C1Sizer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Padding = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1Sizer1.Size = New System.Drawing.Size(1123, 469)
        Me.C1Sizer1.TabIndex = 1
        Me.C1Sizer1.Text = "C1Sizer1"
        '
        'fg_eingabe_summe
        '
        Me.fg_eingabe_summe.BackColor = System.Drawing.Color.White
        Me.fg_eingabe_summe.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.fg_eingabe_summe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.fg_eingabe_summe.Location = New System.Drawing.Point(6, 384)
        Me.fg_eingabe_summe.Name = "fg_eingabe_summe"
        Me.fg_eingabe_summe.Size = New System.Drawing.Size(1111, 79)
        Me.fg_eingabe_summe.StyleInfo = resources.GetString("fg_eingabe_summe.StyleInfo")
        Me.fg_eingabe_summe.TabIndex = 1
        Me.C1ThemeController1.SetTheme(Me.fg_eingabe_summe, "(default)")
        '
        'fg_eingabe
        '
        Me.fg_eingabe.AllowAddNew = True
        Me.fg_eingabe.BackColor = System.Drawing.Color.White
        Me.fg_eingabe.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me.fg_eingabe.ContextMenuStrip = Me.ContextMenuStrip_Eingabe
        Me.fg_eingabe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.fg_eingabe.Location = New System.Drawing.Point(6, 6)
        Me.fg_eingabe.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.fg_eingabe.Name = "fg_eingabe"
        Me.fg_eingabe.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.fg_eingabe.Size = New System.Drawing.Size(1111, 374)
        Me.fg_eingabe.StyleInfo = resources.GetString("fg_eingabe.StyleInfo")
        Me.fg_eingabe.TabIndex = 0
        Me.C1ThemeController1.SetTheme(Me.fg_eingabe, "(default)")
        '
        'ContextMenuStrip_Eingabe
        '
        Me.ContextMenuStrip_Eingabe.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(246, Byte), Integer))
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
        'C1DockingManager1
        '
        Me.C1DockingManager1.ParentContainer = Me
        '
        'BindingSource_System
        '
        Me.BindingSource_System.DataMember = "SystemelementeListe"
        '
        'C1FlexReport1
        '
        Me.C1FlexReport1.ReportDefinition = resources.GetString("C1FlexReport1.ReportDefinition")
        Me.C1FlexReport1.ReportName = "C1FlexReport1"
        '
        'WABILA_Main_RibbonForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1938, 1014)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Name = "WABILA_Main_RibbonForm1"
        Me.Text = "Wasserbilanzexpert (WABILA)"
        Me.C1ThemeController1.SetTheme(Me, "(default)")
        CType(Me.C1ThemeController1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1DockingTab2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab2.ResumeLayout(False)
        Me.C1DockingTabPage3.ResumeLayout(False)
        CType(Me.fg_Ausgabe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage2.ResumeLayout(False)
        CType(Me.C1Chart_Abweichung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage4.ResumeLayout(False)
        CType(Me.C1Chart_Bars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.fg_eingabe_summe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fg_eingabe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_Eingabe.ResumeLayout(False)
        CType(Me.C1DockingManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_System, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_unbebauterZustand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Bilanz_Bebaut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
