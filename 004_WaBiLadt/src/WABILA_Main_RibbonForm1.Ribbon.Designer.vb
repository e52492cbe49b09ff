Imports C1.Win.Ribbon

Partial Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController

    Friend WithEvents C1Ribbon1 As C1.Win.Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu_Datei As C1.Win.Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.Ribbon.RibbonQat
    Friend WithEvents RibbonTab_Grunddaten As C1.Win.Ribbon.RibbonTab
    Friend WithEvents RibbonGroup_Klima As C1.Win.Ribbon.RibbonGroup
    Friend WithEvents RibbonTopToolBar1 As C1.Win.Ribbon.RibbonTopToolBar
    Friend WithEvents C1StatusBar1 As C1.Win.Ribbon.C1StatusBar
    Friend WithEvents RibbonButton_open As RibbonButton
    Friend WithEvents RibbonButton_close As RibbonButton
    Friend WithEvents RibbonGroup_EZG As RibbonGroup
    Friend WithEvents RibbonTab_Varianten As RibbonTab
    Friend WithEvents RibbonGroup3 As RibbonGroup
    Friend WithEvents RibbonNumericBox_Flaeche As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_kf As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_Niederschlag As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_ETp As RibbonNumericBox
    Friend WithEvents RibbonGroup_unbebauterZustand As RibbonGroup
    Friend WithEvents RibbonNumericBox_amm As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_gmm As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_vmm As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_a As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_g As RibbonNumericBox
    Friend WithEvents RibbonNumericBox_v As RibbonNumericBox
    Friend WithEvents RibbonSeparator1 As RibbonSeparator
    Friend WithEvents RibbonComboBox_Variante As RibbonComboBox
    Friend WithEvents RibbonButton_VariAdd As RibbonButton
    Friend WithEvents RibbonButton_VariDelete As RibbonButton
    Friend WithEvents RibbonButton_VariRename As RibbonButton
    Friend WithEvents RibbonTab_Einstellungen As RibbonTab
    Friend WithEvents RibbonGroup_Report As RibbonGroup
    Friend WithEvents RibbonGroup2 As RibbonGroup
    Friend WithEvents RibbonButton_VariCopy As RibbonButton
    Friend WithEvents RibbonSeparator2 As RibbonSeparator
    Friend WithEvents RibbonSeparator3 As RibbonSeparator
    Friend WithEvents RibbonButton_ElementAdd As RibbonButton
    Friend WithEvents RibbonButton_ElementDelete As RibbonButton
    Friend WithEvents RibbonButton_elementEdit As RibbonButton
    Friend WithEvents RibbonSeparator4 As RibbonSeparator
    Friend WithEvents RibbonSeparator5 As RibbonSeparator
    Friend WithEvents C1DockingManager1 As C1.Win.C1Command.C1DockingManager
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents RibbonButton_EIN_Report As RibbonButton
    Friend WithEvents RibbonButton_Ein_Fehler As RibbonButton
    Friend WithEvents RibbonGroup_Parameter As RibbonGroup
    Friend WithEvents RibbonButton_EIN_Parameter_group_modify As RibbonButton
    Friend WithEvents RibbonGroup_Optionen As RibbonGroup
    Friend WithEvents RibbonGroup4 As RibbonGroup
    Friend WithEvents RibbonButton11 As RibbonButton
    Friend WithEvents RibbonButton_EIN_File_import As RibbonButton
    Friend WithEvents RibbonButton_EIN_options As RibbonButton
    Friend WithEvents RibbonButton_EIN_Handbuch As RibbonButton
    Friend WithEvents RibbonButton_EIN_A1022 As RibbonButton
    Friend WithEvents RibbonButton_EIN_A1024 As RibbonButton
End Class
