' Declares the controls and per-form state of a ribbon main window, split from its logic as a
' designer-maintained partial class. The controls are ribbon buttons, groups and combo boxes, an
' input grid with a context menu, paired caption and value labels, and docking tabs holding an
' output grid and two charts. Because they are declared WithEvents, the other parts of the class
' can handle their events with Handles clauses. After the controls come a shared project object,
' licence fields, grid cell styles and drag row indices.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.Serialization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports C1.Win
Imports C1.Win.C1Chart

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RibbonButton_Ein_Registry As C1.Win.Ribbon.RibbonButton
    Friend WithEvents RibbonLabel1 As C1.Win.Ribbon.RibbonLabel
    ''' <summary>
    ''' The menu items and separator below are separate fields, so each item can be handled or
    ''' enabled on its own rather than through the strip's item collection.
    ''' </summary>
    Friend WithEvents ContextMenuStrip_Eingabe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem_FlächeAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_insert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem_FlächeDelete As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Each data area has its own BindingSource, so several controls bound to one source stay on
    ''' the same current item.
    ''' </summary>
    Friend WithEvents BindingSource_System As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSource_unbebauterZustand As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSource_Bilanz_Bebaut As System.Windows.Forms.BindingSource
    Friend WithEvents RibbonButton_New As C1.Win.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_save As C1.Win.Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator6 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents RibbonButton_saveAs As C1.Win.Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator7 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents RibbonGroup_modify As C1.Win.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_basedata_modify As C1.Win.Ribbon.RibbonButton
    Friend WithEvents C1DockingTab2 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fg_eingabe As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonLabel_Version As C1.Win.Ribbon.RibbonLabel
    ''' <summary>
    ''' The labels come in _lbl and _Val pairs, so a caption stays fixed while code rewrites only
    ''' the matching value label.
    ''' </summary>
    Friend WithEvents RibbonLabel_VolError_lbl As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_VolError_Val As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Bauland_lbl As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Bauland_Val As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_CalcErr_lbl As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_CalcErr_Val As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Sum_agv_lbl As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Sum_agv_Val As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Entnahme_lbl As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonLabel_Entnahme_Val As C1.Win.Ribbon.RibbonLabel
    Friend WithEvents RibbonSeparator8 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator9 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator10 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator11 As C1.Win.Ribbon.RibbonSeparator
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1Chart_Abweichung As C1.Win.C1Chart.C1Chart
    Friend WithEvents C1DockingTabPage4 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1Chart_Bars As C1.Win.C1Chart.C1Chart
    Friend WithEvents fg_Ausgabe As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup_Boden As C1.Win.Ribbon.RibbonGroup
    Friend WithEvents RibbonComboBox_Boden As C1.Win.Ribbon.RibbonComboBox
    Friend WithEvents RibbonComboBox_Gefaelle As C1.Win.Ribbon.RibbonComboBox
    Friend WithEvents RibbonComboBox_Grundwasserflurabstand As C1.Win.Ribbon.RibbonComboBox
    Friend WithEvents C1DockingTabPage_Dreiecke As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1FlexReport1 As C1.Win.FlexReport.C1FlexReport
    Friend WithEvents RibbonMenu_openlast As C1.Win.Ribbon.RibbonMenu
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    ''' <summary>
    ''' This second grid is separate from fg_eingabe, so sums live apart from the editable input
    ''' rows.
    ''' </summary>
    Friend WithEvents fg_eingabe_summe As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup_Theme As C1.Win.Ribbon.RibbonGroup

    ''' <summary>
    ''' Shared means every instance of this form sees the same project object, and replacing it
    ''' affects them all.
    ''' </summary>
    Public Shared project As WaBiLa_cr.clsSystem
    '--lizenz ====================================
    Private BoLicTimeBased As Boolean
    ''' <summary>
    ''' As a Const this string is fixed when compiled, while FinalDate below is an ordinary DateTime
    ''' that starts at DateTime.MinValue until code assigns it.
    ''' </summary>
    Private Const FINAL_DATE As String = "2027-01-01"
    Private FinalDate As DateTime

    ''' <summary>
    ''' A Boolean field starts False, so code can test it before it is ever set.
    ''' </summary>
    Private BoMeOnclosing As Boolean

    ''' <summary>
    ''' Both fields start at zero until assigned, so zero is what is read if nothing has been
    ''' selected yet.
    ''' </summary>
    Private CurrentVarianteID As Integer
    Private CurrentkfWert As Double

    ''' <summary>
    ''' CellStyle fields are Nothing until created, so applying one to a grid row before creation
    ''' gives no styling.
    ''' </summary>
    Private CSMassnahmeItems As C1.Win.C1FlexGrid.CellStyle
    Private CSFlaecheItems As C1.Win.C1FlexGrid.CellStyle

    Private CSMassnahmeRow As C1.Win.C1FlexGrid.CellStyle
    Private CSFlaecheRow As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' This array is Nothing until code sizes or assigns it, so indexing it earlier throws a
    ''' NullReferenceException.
    ''' </summary>
    Private CSEntInItem() As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' The flag starts False, so cell-change handling that checks it is off until code sets it.
    ''' </summary>
    Private AllowCellChanges As Boolean
    Private _isLayoutInitialized As Boolean
    ''' <summary>
    ''' Both row indices start at zero, which is also a valid grid row number, so zero alone does
    ''' not mean no drag is in progress.
    ''' </summary>
    Private dragSourceRow As Integer
    Private dragTargetRow As Integer
    Private ternaryBox As TernaryPictureBox
End Class
