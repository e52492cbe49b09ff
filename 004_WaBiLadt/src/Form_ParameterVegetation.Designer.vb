<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ParameterVegetation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ParameterVegetation))
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader_basedata = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputTextBox_Name = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Groesse = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputTextBox_Vegetationstyp = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputGroupHeader_klima = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel12 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Niederschlag = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel13 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_ETp = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputGroupHeader_Boden = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel4 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_Bodenklasse = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel6 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_Gefälle = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputLabel5 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputComboBox_GWFA = New C1.Win.C1InputPanel.InputComboBox()
        Me.InputGroupHeader_Lage = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputRadioButton_LageSolitaer = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputRadioButton_LageSchattig = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputRadioButton_LageSonnig = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputRadioButton_halbschattig = New C1.Win.C1InputPanel.InputRadioButton()
        Me.InputGroupHeader_Bewaesserung = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputCheckBox_Bewaesserung = New C1.Win.C1InputPanel.InputCheckBox()
        Me.InputGroupHeader_Flaechenanteile = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel7 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_vegetaionsloseFlaeche = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel8 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Gruenland = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel9 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Acker = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel10 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Laub = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel11 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_Nadel = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader_Wasserbilanz = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel14 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_a = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel15 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_g = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel16 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_v = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputSeparator1 = New C1.Win.C1InputPanel.InputSeparator()
        Me.InputLabel_error = New C1.Win.C1InputPanel.InputLabel()
        Me.BindingSource_Vegflaeche = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Vegflaeche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1InputPanel1
        '
        CType(Me.C1InputPanel1, C1.Framework.XView).AutoSizeElement = CType(3, C1.Framework.AutoSizeElement)
        Me.C1InputPanel1.DesignScaleFactor = 1.00016!
        Me.C1InputPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_basedata)
        Me.C1InputPanel1.Items.Add(Me.InputLabel1)
        Me.C1InputPanel1.Items.Add(Me.InputTextBox_Name)
        Me.C1InputPanel1.Items.Add(Me.InputLabel2)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Groesse)
        Me.C1InputPanel1.Items.Add(Me.InputLabel3)
        Me.C1InputPanel1.Items.Add(Me.InputTextBox_Vegetationstyp)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_klima)
        Me.C1InputPanel1.Items.Add(Me.InputLabel12)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Niederschlag)
        Me.C1InputPanel1.Items.Add(Me.InputLabel13)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_ETp)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_Boden)
        Me.C1InputPanel1.Items.Add(Me.InputLabel4)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_Bodenklasse)
        Me.C1InputPanel1.Items.Add(Me.InputLabel6)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_Gefälle)
        Me.C1InputPanel1.Items.Add(Me.InputLabel5)
        Me.C1InputPanel1.Items.Add(Me.InputComboBox_GWFA)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_Lage)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_LageSolitaer)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_LageSchattig)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_LageSonnig)
        Me.C1InputPanel1.Items.Add(Me.InputRadioButton_halbschattig)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_Bewaesserung)
        Me.C1InputPanel1.Items.Add(Me.InputCheckBox_Bewaesserung)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_Flaechenanteile)
        Me.C1InputPanel1.Items.Add(Me.InputLabel7)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_vegetaionsloseFlaeche)
        Me.C1InputPanel1.Items.Add(Me.InputLabel8)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Gruenland)
        Me.C1InputPanel1.Items.Add(Me.InputLabel9)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Acker)
        Me.C1InputPanel1.Items.Add(Me.InputLabel10)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Laub)
        Me.C1InputPanel1.Items.Add(Me.InputLabel11)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_Nadel)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader_Wasserbilanz)
        Me.C1InputPanel1.Items.Add(Me.InputLabel14)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_a)
        Me.C1InputPanel1.Items.Add(Me.InputLabel15)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_g)
        Me.C1InputPanel1.Items.Add(Me.InputLabel16)
        Me.C1InputPanel1.Items.Add(Me.InputNumericBox_v)
        Me.C1InputPanel1.Items.Add(Me.InputSeparator1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel_error)
        Me.C1InputPanel1.Location = New System.Drawing.Point(0, 0)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(458, 598)
        Me.C1InputPanel1.TabIndex = 0
        Me.C1InputPanel1.VisualStyle = C1.Win.C1InputPanel.VisualStyle.Custom
        '
        'InputGroupHeader_basedata
        '
        Me.InputGroupHeader_basedata.Name = "InputGroupHeader_basedata"
        Me.InputGroupHeader_basedata.Text = "Grunddaten"
        '
        'InputLabel1
        '
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "Name"
        Me.InputLabel1.Width = 150
        '
        'InputTextBox_Name
        '
        Me.InputTextBox_Name.Name = "InputTextBox_Name"
        Me.InputTextBox_Name.Width = 250
        '
        'InputLabel2
        '
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Text = "Fläche (m²)"
        Me.InputLabel2.Width = 150
        '
        'InputNumericBox_Groesse
        '
        Me.InputNumericBox_Groesse.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.InputNumericBox_Groesse.Name = "InputNumericBox_Groesse"
        Me.InputNumericBox_Groesse.Width = 250
        '
        'InputLabel3
        '
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Text = "Vegetation"
        Me.InputLabel3.Width = 150
        '
        'InputTextBox_Vegetationstyp
        '
        Me.InputTextBox_Vegetationstyp.Enabled = False
        Me.InputTextBox_Vegetationstyp.ForeColor = System.Drawing.Color.Black
        Me.InputTextBox_Vegetationstyp.Name = "InputTextBox_Vegetationstyp"
        Me.InputTextBox_Vegetationstyp.ReadOnly = True
        Me.InputTextBox_Vegetationstyp.Width = 250
        '
        'InputGroupHeader_klima
        '
        Me.InputGroupHeader_klima.Collapsed = True
        Me.InputGroupHeader_klima.Name = "InputGroupHeader_klima"
        Me.InputGroupHeader_klima.Text = "Klimadaten"
        Me.InputGroupHeader_klima.Visibility = CType(1, C1.Win.C1InputPanel.Visibility)
        '
        'InputLabel12
        '
        Me.InputLabel12.Name = "InputLabel12"
        Me.InputLabel12.Text = "Niederschlag (mm/a)"
        Me.InputLabel12.Width = 180
        '
        'InputNumericBox_Niederschlag
        '
        Me.InputNumericBox_Niederschlag.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.InputNumericBox_Niederschlag.Name = "InputNumericBox_Niederschlag"
        '
        'InputLabel13
        '
        Me.InputLabel13.Name = "InputLabel13"
        Me.InputLabel13.Text = "potetielle Verdunstung (mm/a)"
        Me.InputLabel13.Width = 180
        '
        'InputComboBox_ETp
        '
        Me.InputComboBox_ETp.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_ETp.Name = "InputComboBox_ETp"
        Me.InputComboBox_ETp.Width = 200
        '
        'InputGroupHeader_Boden
        '
        Me.InputGroupHeader_Boden.Name = "InputGroupHeader_Boden"
        Me.InputGroupHeader_Boden.Text = "Bodendaten"
        '
        'InputLabel4
        '
        Me.InputLabel4.Name = "InputLabel4"
        Me.InputLabel4.Text = "Bodenklasse"
        Me.InputLabel4.Width = 180
        '
        'InputComboBox_Bodenklasse
        '
        Me.InputComboBox_Bodenklasse.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_Bodenklasse.Name = "InputComboBox_Bodenklasse"
        Me.InputComboBox_Bodenklasse.Width = 220
        '
        'InputLabel6
        '
        Me.InputLabel6.Name = "InputLabel6"
        Me.InputLabel6.Text = "mittleres Geländegefälle (%)"
        Me.InputLabel6.Width = 180
        '
        'InputComboBox_Gefälle
        '
        Me.InputComboBox_Gefälle.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_Gefälle.Name = "InputComboBox_Gefälle"
        Me.InputComboBox_Gefälle.Width = 220
        '
        'InputLabel5
        '
        Me.InputLabel5.Name = "InputLabel5"
        Me.InputLabel5.Text = "Grundwasserflurabstand (m)"
        Me.InputLabel5.Width = 180
        '
        'InputComboBox_GWFA
        '
        Me.InputComboBox_GWFA.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox_GWFA.Name = "InputComboBox_GWFA"
        Me.InputComboBox_GWFA.Width = 220
        '
        'InputGroupHeader_Lage
        '
        Me.InputGroupHeader_Lage.Name = "InputGroupHeader_Lage"
        Me.InputGroupHeader_Lage.Text = "Standortbedingungen Lage"
        '
        'InputRadioButton_LageSolitaer
        '
        Me.InputRadioButton_LageSolitaer.Break = C1.Win.C1InputPanel.BreakType.Column
        Me.InputRadioButton_LageSolitaer.GroupName = "Lage"
        Me.InputRadioButton_LageSolitaer.Name = "InputRadioButton_LageSolitaer"
        Me.InputRadioButton_LageSolitaer.Text = "solitär"
        '
        'InputRadioButton_LageSchattig
        '
        Me.InputRadioButton_LageSchattig.Break = C1.Win.C1InputPanel.BreakType.Column
        Me.InputRadioButton_LageSchattig.GroupName = "Lage"
        Me.InputRadioButton_LageSchattig.Name = "InputRadioButton_LageSchattig"
        Me.InputRadioButton_LageSchattig.Text = "schattig"
        '
        'InputRadioButton_LageSonnig
        '
        Me.InputRadioButton_LageSonnig.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputRadioButton_LageSonnig.GroupName = "Lage"
        Me.InputRadioButton_LageSonnig.Name = "InputRadioButton_LageSonnig"
        Me.InputRadioButton_LageSonnig.Text = "sonnig"
        '
        'InputRadioButton_halbschattig
        '
        Me.InputRadioButton_halbschattig.GroupName = "Lage"
        Me.InputRadioButton_halbschattig.Name = "InputRadioButton_halbschattig"
        Me.InputRadioButton_halbschattig.Text = "halbschattig"
        '
        'InputGroupHeader_Bewaesserung
        '
        Me.InputGroupHeader_Bewaesserung.Name = "InputGroupHeader_Bewaesserung"
        Me.InputGroupHeader_Bewaesserung.Text = "Standortbedingungen Bewässerung"
        '
        'InputCheckBox_Bewaesserung
        '
        Me.InputCheckBox_Bewaesserung.Name = "InputCheckBox_Bewaesserung"
        Me.InputCheckBox_Bewaesserung.Text = "Bewässerung"
        '
        'InputGroupHeader_Flaechenanteile
        '
        Me.InputGroupHeader_Flaechenanteile.Name = "InputGroupHeader_Flaechenanteile"
        Me.InputGroupHeader_Flaechenanteile.Text = "Flächenanteile der Landnutzungseinheit"
        '
        'InputLabel7
        '
        Me.InputLabel7.Name = "InputLabel7"
        Me.InputLabel7.Text = "Vegetationslose Fläche (%)"
        Me.InputLabel7.Width = 150
        '
        'InputNumericBox_vegetaionsloseFlaeche
        '
        Me.InputNumericBox_vegetaionsloseFlaeche.Name = "InputNumericBox_vegetaionsloseFlaeche"
        '
        'InputLabel8
        '
        Me.InputLabel8.Name = "InputLabel8"
        Me.InputLabel8.Text = "Gras, Rasen (%)"
        Me.InputLabel8.Width = 150
        '
        'InputNumericBox_Gruenland
        '
        Me.InputNumericBox_Gruenland.Name = "InputNumericBox_Gruenland"
        '
        'InputLabel9
        '
        Me.InputLabel9.Name = "InputLabel9"
        Me.InputLabel9.Text = "Stauden, kleine Büsche (%)"
        Me.InputLabel9.Width = 150
        '
        'InputNumericBox_Acker
        '
        Me.InputNumericBox_Acker.Name = "InputNumericBox_Acker"
        '
        'InputLabel10
        '
        Me.InputLabel10.Name = "InputLabel10"
        Me.InputLabel10.Text = "große Laubgehölze (%)"
        Me.InputLabel10.Width = 150
        '
        'InputNumericBox_Laub
        '
        Me.InputNumericBox_Laub.Name = "InputNumericBox_Laub"
        '
        'InputLabel11
        '
        Me.InputLabel11.Name = "InputLabel11"
        Me.InputLabel11.Text = "große Nadelgehölze (%)"
        Me.InputLabel11.Width = 150
        '
        'InputNumericBox_Nadel
        '
        Me.InputNumericBox_Nadel.Name = "InputNumericBox_Nadel"
        '
        'InputGroupHeader_Wasserbilanz
        '
        Me.InputGroupHeader_Wasserbilanz.Name = "InputGroupHeader_Wasserbilanz"
        Me.InputGroupHeader_Wasserbilanz.Text = "Wasserbilanz"
        '
        'InputLabel14
        '
        Me.InputLabel14.Name = "InputLabel14"
        Me.InputLabel14.Text = "a"
        '
        'InputNumericBox_a
        '
        Me.InputNumericBox_a.Break = C1.Win.C1InputPanel.BreakType.Column
        Me.InputNumericBox_a.DecimalPlaces = 3
        Me.InputNumericBox_a.Enabled = False
        Me.InputNumericBox_a.Name = "InputNumericBox_a"
        Me.InputNumericBox_a.ReadOnly = True
        Me.InputNumericBox_a.ShowSpinButtons = False
        Me.InputNumericBox_a.Width = 50
        '
        'InputLabel15
        '
        Me.InputLabel15.Name = "InputLabel15"
        Me.InputLabel15.Text = "g"
        '
        'InputNumericBox_g
        '
        Me.InputNumericBox_g.Break = C1.Win.C1InputPanel.BreakType.Column
        Me.InputNumericBox_g.DecimalPlaces = 3
        Me.InputNumericBox_g.Enabled = False
        Me.InputNumericBox_g.Name = "InputNumericBox_g"
        Me.InputNumericBox_g.ReadOnly = True
        Me.InputNumericBox_g.ShowSpinButtons = False
        Me.InputNumericBox_g.Width = 50
        '
        'InputLabel16
        '
        Me.InputLabel16.Name = "InputLabel16"
        Me.InputLabel16.Text = "v"
        '
        'InputNumericBox_v
        '
        Me.InputNumericBox_v.Break = C1.Win.C1InputPanel.BreakType.Group
        Me.InputNumericBox_v.DecimalPlaces = 3
        Me.InputNumericBox_v.Enabled = False
        Me.InputNumericBox_v.Name = "InputNumericBox_v"
        Me.InputNumericBox_v.ReadOnly = True
        Me.InputNumericBox_v.ShowSpinButtons = False
        Me.InputNumericBox_v.Width = 50
        '
        'InputSeparator1
        '
        Me.InputSeparator1.Name = "InputSeparator1"
        '
        'InputLabel_error
        '
        Me.InputLabel_error.Name = "InputLabel_error"
        Me.InputLabel_error.Text = "Fehler"
        '
        'Form_ParameterVegetation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 598)
        Me.Controls.Add(Me.C1InputPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_ParameterVegetation"
        Me.Text = "Parametereinstellungen Vegetationsflächen"
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Vegflaeche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader_basedata As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTextBox_Name As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Groesse As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputGroupHeader_Boden As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel4 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputComboBox_Bodenklasse As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputComboBox_GWFA As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputComboBox_Gefälle As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputGroupHeader_Lage As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputRadioButton_LageSolitaer As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputRadioButton_LageSchattig As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputRadioButton_LageSonnig As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputGroupHeader_Bewaesserung As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputCheckBox_Bewaesserung As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputGroupHeader_Flaechenanteile As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_vegetaionsloseFlaeche As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel8 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Gruenland As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel9 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Acker As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel10 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Laub As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel11 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_Nadel As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader_klima As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel12 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel13 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputComboBox_ETp As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputGroupHeader_Wasserbilanz As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputNumericBox_a As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_g As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputNumericBox_v As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel14 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel15 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel16 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents BindingSource_Vegflaeche As BindingSource
    Friend WithEvents InputTextBox_Vegetationstyp As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputNumericBox_Niederschlag As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputSeparator1 As C1.Win.C1InputPanel.InputSeparator
    Friend WithEvents InputLabel_error As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputRadioButton_halbschattig As C1.Win.C1InputPanel.InputRadioButton
End Class
