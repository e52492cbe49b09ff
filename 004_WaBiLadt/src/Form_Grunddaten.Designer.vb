<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_Grunddaten
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Grunddaten))
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader5 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel_Name = New C1.Win.C1InputPanel.InputLabel()
        Me.InputTextBox_Projekt = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel_EZG = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Flaeche = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_kfWert = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_kf = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader4 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel_boden = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_Boden = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel_gelaendeneigung = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_Gefaelle = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel_GWFlurabstand = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_GWFlurabstand = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel_P = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Pmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_ETP = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_ETpmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader3 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel_Eingabe = New C1.Win.C1InputPanel.InputLabel()
        Me.InputRadioButton_mm = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputRadioButton_agv = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputLabel_RD = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_RDmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_a = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_a = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_GWN = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_GWNmm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_g = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_g = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_ETa = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_ETamm = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel_v = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_v = New C1.Win.C1InputPanel.InputNumericBox()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1InputPanel1
        '
        CType(Me.C1InputPanel1, C1.Framework.XView).AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1InputPanel1.DesignScaleFactor = 1.521508!
        Me.C1InputPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader5)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_Name)
        Me.C1InputPanel1.Items.Add(Me.InputTextBox_Projekt)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_EZG)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Flaeche)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_kfWert)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_kf)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader4)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_boden)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_Boden)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_gelaendeneigung)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_Gefaelle)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_GWFlurabstand)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_GWFlurabstand)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_P)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Pmm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_ETP)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_ETpmm)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader3)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_Eingabe)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_mm)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_agv)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_RD)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_RDmm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_a)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_a)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_GWN)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_GWNmm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_g)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_g)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_ETa)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_ETamm)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_v)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_v)
        Me.C1InputPanel1.Location = New System.Drawing.Point(0, 0)
        Me.C1InputPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(758, 683)
        Me.C1InputPanel1.TabIndex = 0
        Me.C1InputPanel1.VisualStyle = C1.Win.C1InputPanel.VisualStyle.Custom
        '
        'InputGroupHeader5
        '
        Me.InputGroupHeader5.Name = "InputGroupHeader5"
        Me.InputGroupHeader5.Text = "Projekt"
        '
        'InputLabel_Name
        '
        Me.InputLabel_Name.Name = "InputLabel_Name"
        Me.InputLabel_Name.Text = "Name: "
        Me.InputLabel_Name.Width = 100
        '
        'InputTextBox_Projekt
        '
        Me.InputTextBox_Projekt.MaxLength = 50
        Me.InputTextBox_Projekt.Name = "InputTextBox_Projekt"
        Me.InputTextBox_Projekt.Width = 300
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Einzugsgebiet"
        '
        'InputLabel_EZG
        '
        Me.InputLabel_EZG.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_EZG.Name = "InputLabel_EZG"
        Me.InputLabel_EZG.Text = "Gebietsfläche (m²)"
        Me.InputLabel_EZG.Width = 210
        '
        'InputNumericBox_Flaeche
        '
        Me.InputNumericBox_Flaeche.Name = "InputNumericBox_Flaeche"
        '
        'InputLabel_kfWert
        '
        Me.InputLabel_kfWert.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_kfWert.Name = "InputLabel_kfWert"
        Me.InputLabel_kfWert.Text = "kf-Wert (mm/h)"
        Me.InputLabel_kfWert.Width = 210
        '
        'InputNumericBox_kf
        '
        Me.InputNumericBox_kf.Name = "InputNumericBox_kf"
        '
        'InputGroupHeader4
        '
        Me.InputGroupHeader4.Name = "InputGroupHeader4"
        Me.InputGroupHeader4.Text = "Boden"
        '
        'InputLabel_boden
        '
        Me.InputLabel_boden.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_boden.ElementWidth = 210
        Me.InputLabel_boden.Name = "InputLabel_boden"
        Me.InputLabel_boden.Text = "Boden"
        '
        'InputComboBox_Boden
        '
        Me.InputComboBox_Boden.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_Boden.Name = "InputComboBox_Boden"
        Me.InputComboBox_Boden.Width = 200
        '
        'InputLabel_gelaendeneigung
        '
        Me.InputLabel_gelaendeneigung.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_gelaendeneigung.ElementWidth = 210
        Me.InputLabel_gelaendeneigung.Name = "InputLabel_gelaendeneigung"
        Me.InputLabel_gelaendeneigung.Text = "mittlere Geländeneigung (%)"
        '
        'InputComboBox_Gefaelle
        '
        Me.InputComboBox_Gefaelle.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_Gefaelle.Name = "InputComboBox_Gefaelle"
        Me.InputComboBox_Gefaelle.Width = 200
        '
        'InputLabel_GWFlurabstand
        '
        Me.InputLabel_GWFlurabstand.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_GWFlurabstand.ElementWidth = 210
        Me.InputLabel_GWFlurabstand.Name = "InputLabel_GWFlurabstand"
        Me.InputLabel_GWFlurabstand.Text = "Grundwasserflurabstand (m)"
        '
        'InputComboBox_GWFlurabstand
        '
        Me.InputComboBox_GWFlurabstand.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_GWFlurabstand.Name = "InputComboBox_GWFlurabstand"
        Me.InputComboBox_GWFlurabstand.Width = 200
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Klimadaten"
        '
        'InputLabel_P
        '
        Me.InputLabel_P.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_P.Name = "InputLabel_P"
        Me.InputLabel_P.Text = "Niederschlag P (mm/a)"
        Me.InputLabel_P.Width = 210
        '
        'InputNumericBox_Pmm
        '
        Me.InputNumericBox_Pmm.Name = "InputNumericBox_Pmm"
        '
        'InputLabel_ETP
        '
        Me.InputLabel_ETP.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_ETP.Name = "InputLabel_ETP"
        Me.InputLabel_ETP.Text = "potentielle Verdunstung ETp (mm/a)"
        Me.InputLabel_ETP.Width = 210
        '
        'InputNumericBox_ETpmm
        '
        Me.InputNumericBox_ETpmm.Name = "InputNumericBox_ETpmm"
        '
        'InputGroupHeader3
        '
        Me.InputGroupHeader3.Name = "InputGroupHeader3"
        Me.InputGroupHeader3.Text = "Wasserbilanz unbebauter Zustand"
        '
        'InputLabel_Eingabe
        '
        Me.InputLabel_Eingabe.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_Eingabe.Name = "InputLabel_Eingabe"
        Me.InputLabel_Eingabe.Text = "Eingabe"
        '
        'InputRadioButton_mm
        '
        Me.InputRadioButton_mm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputRadioButton_mm.Checked = True
        Me.InputRadioButton_mm.GroupName = "Eingabe_agv"
        Me.InputRadioButton_mm.Name = "InputRadioButton_mm"
        Me.InputRadioButton_mm.Text = "mm"
        '
        'InputRadioButton_agv
        '
        Me.InputRadioButton_agv.GroupName = "Eingabe_agv"
        Me.InputRadioButton_agv.Name = "InputRadioButton_agv"
        Me.InputRadioButton_agv.Text = "Aufteilungswert"
        '
        'InputLabel_RD
        '
        Me.InputLabel_RD.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_RD.Name = "InputLabel_RD"
        Me.InputLabel_RD.Text = "Abfluss RD (mm/a)"
        Me.InputLabel_RD.Width = 210
        '
        'InputNumericBox_RDmm
        '
        Me.InputNumericBox_RDmm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox_RDmm.Name = "InputNumericBox_RDmm"
        '
        'InputLabel_a
        '
        Me.InputLabel_a.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_a.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel_a.Name = "InputLabel_a"
        Me.InputLabel_a.Text = "a (-)"
        Me.InputLabel_a.Width = 30
        '
        'InputNumericBox_a
        '
        Me.InputNumericBox_a.DecimalPlaces = 3
        Me.InputNumericBox_a.Name = "InputNumericBox_a"
        '
        'InputLabel_GWN
        '
        Me.InputLabel_GWN.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_GWN.Name = "InputLabel_GWN"
        Me.InputLabel_GWN.Text = "Grundwasserneubildung GWN (mm/a)"
        Me.InputLabel_GWN.Width = 210
        '
        'InputNumericBox_GWNmm
        '
        Me.InputNumericBox_GWNmm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox_GWNmm.Name = "InputNumericBox_GWNmm"
        '
        'InputLabel_g
        '
        Me.InputLabel_g.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_g.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel_g.Name = "InputLabel_g"
        Me.InputLabel_g.Text = "g (-)"
        Me.InputLabel_g.Width = 30
        '
        'InputNumericBox_g
        '
        Me.InputNumericBox_g.DecimalPlaces = 3
        Me.InputNumericBox_g.Name = "InputNumericBox_g"
        '
        'InputLabel_ETa
        '
        Me.InputLabel_ETa.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_ETa.Name = "InputLabel_ETa"
        Me.InputLabel_ETa.Text = "Verdunstung ETa (mm/a)"
        Me.InputLabel_ETa.Width = 210
        '
        'InputNumericBox_ETamm
        '
        Me.InputNumericBox_ETamm.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputNumericBox_ETamm.Name = "InputNumericBox_ETamm"
        '
        'InputLabel_v
        '
        Me.InputLabel_v.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel_v.HorizontalAlign = C1.Win.C1InputPanel.InputContentAlignment.Center
        Me.InputLabel_v.Name = "InputLabel_v"
        Me.InputLabel_v.Text = "v (-)"
        Me.InputLabel_v.Width = 30
        '
        'InputNumericBox_v
        '
        Me.InputNumericBox_v.DecimalPlaces = 3
        Me.InputNumericBox_v.Name = "InputNumericBox_v"
        '
        'Form_Grunddaten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 683)
        Me.Controls.Add(Me.C1InputPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "Form_Grunddaten"
        Me.Text = "Grunddaten"
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel_EZG As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Flaeche As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel_kfWert As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_kf As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputNumericBox_Pmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_ETpmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader3 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputNumericBox_RDmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_a As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_GWNmm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_g As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_ETamm As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_v As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel_P As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_ETP As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_RD As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_a As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_GWN As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_g As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_ETa As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_v As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_Eingabe As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputRadioButton_mm As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputRadioButton_agv As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputGroupHeader4 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputComboBox_Boden As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputComboBox_Gefaelle As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputComboBox_GWFlurabstand As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel_boden As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_gelaendeneigung As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel_GWFlurabstand As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputGroupHeader5 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputTextBox_Projekt As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputLabel_Name As C1.Win.C1InputPanel.InputLabel
End Class
