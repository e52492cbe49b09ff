<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Einstellungen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Einstellungen))
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.C1Label1 = New C1.Win.C1Input.C1Label()
        Me.C1InputPanel_Optionen = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.tb_Unternehmen = New C1.Win.C1InputPanel.InputTextBox()
        Me.BindingSource_Options = New System.Windows.Forms.BindingSource(Me.components)
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputButton1 = New C1.Win.C1InputPanel.InputButton()
        Me.Image_Logo = New C1.Win.C1InputPanel.InputImage()
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputCheckBox1 = New C1.Win.C1InputPanel.InputCheckBox()
        Me.InputLabel4 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Projects = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader3 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel5 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_P = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel6 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox_ETP = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputLabel7 = New C1.Win.C1InputPanel.InputLabel()
        Me.InputNumericBox3 = New C1.Win.C1InputPanel.InputNumericBox()
        Me.C1Button_Cancel = New C1.Win.C1Input.C1Button()
        Me.C1Button_OK = New C1.Win.C1Input.C1Button()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.C1Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1InputPanel_Optionen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Options, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Button_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Button_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.C1Label1)
        Me.C1Sizer1.Controls.Add(Me.C1InputPanel_Optionen)
        Me.C1Sizer1.Controls.Add(Me.C1Button_Cancel)
        Me.C1Sizer1.Controls.Add(Me.C1Button_OK)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = resources.GetString("C1Sizer1.GridDefinition")
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 0)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Size = New System.Drawing.Size(664, 324)
        Me.C1Sizer1.TabIndex = 0
        Me.C1Sizer1.Text = "C1Sizer1"
        '
        'C1Label1
        '
        Me.C1Label1.AutoSize = True
        Me.C1Label1.BorderColor = System.Drawing.Color.Empty
        Me.C1Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1Label1.Location = New System.Drawing.Point(12, 283)
        Me.C1Label1.Name = "C1Label1"
        Me.C1Label1.Size = New System.Drawing.Size(52, 13)
        Me.C1Label1.TabIndex = 3
        Me.C1Label1.Tag = Nothing
        '
        'C1InputPanel_Optionen
        '
        Me.C1InputPanel_Optionen.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1InputPanel_Optionen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel1)
        Me.C1InputPanel_Optionen.Items.Add(Me.tb_Unternehmen)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel2)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputButton1)
        Me.C1InputPanel_Optionen.Items.Add(Me.Image_Logo)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel3)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputCheckBox1)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel4)
        Me.C1InputPanel_Optionen.Items.Add(Me.num_Projects)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputGroupHeader3)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel5)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputNumericBox_P)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel6)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputNumericBox_ETP)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputLabel7)
        Me.C1InputPanel_Optionen.Items.Add(Me.InputNumericBox3)
        Me.C1InputPanel_Optionen.Location = New System.Drawing.Point(4, 4)
        Me.C1InputPanel_Optionen.Name = "C1InputPanel_Optionen"
        Me.C1InputPanel_Optionen.Size = New System.Drawing.Size(656, 275)
        Me.C1InputPanel_Optionen.TabIndex = 2
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Bericht"
        '
        'InputLabel1
        '
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "Unternehmen"
        Me.InputLabel1.Width = 200
        '
        'tb_Unternehmen
        '
        Me.tb_Unternehmen.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "company", True))
        Me.tb_Unternehmen.MaxLength = 100
        Me.tb_Unternehmen.Name = "tb_Unternehmen"
        Me.tb_Unternehmen.Text = "Beispiel-Akademie, Abteilung Musterplanung"
        Me.tb_Unternehmen.Width = 417
        '
        'InputLabel2
        '
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Text = "Logo"
        Me.InputLabel2.Width = 200
        '
        'InputButton1
        '
        Me.InputButton1.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputButton1.Name = "InputButton1"
        Me.InputButton1.Text = "..."
        '
        'Image_Logo
        '
        Me.Image_Logo.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "company_logo", True))
        Me.Image_Logo.Height = 40
        Me.Image_Logo.Image = CType(resources.GetObject("Image_Logo.Image"), System.Drawing.Image)
        Me.Image_Logo.Name = "Image_Logo"
        Me.Image_Logo.Width = 150
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Oberfläche"
        '
        'InputLabel3
        '
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Text = "Anzeige Fehler"
        Me.InputLabel3.Visibility = C1.Win.C1InputPanel.Visibility.Hidden
        Me.InputLabel3.Width = 200
        '
        'InputCheckBox1
        '
        Me.InputCheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "show_errors", True))
        Me.InputCheckBox1.Name = "InputCheckBox1"
        Me.InputCheckBox1.Visibility = C1.Win.C1InputPanel.Visibility.Hidden
        '
        'InputLabel4
        '
        Me.InputLabel4.Name = "InputLabel4"
        Me.InputLabel4.Text = "Anzahl zuletzt geöffneter Projekte"
        Me.InputLabel4.Width = 200
        '
        'num_Projects
        '
        Me.num_Projects.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "last_projects_number", True))
        Me.num_Projects.DecimalPlaces = 0
        Me.num_Projects.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.num_Projects.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_Projects.Name = "num_Projects"
        Me.num_Projects.Value = New Decimal(New Integer() {5, 0, 0, 0})
        Me.num_Projects.VerticalAlign = C1.Win.C1InputPanel.InputContentAlignment.Middle
        Me.num_Projects.Width = 50
        '
        'InputGroupHeader3
        '
        Me.InputGroupHeader3.Name = "InputGroupHeader3"
        Me.InputGroupHeader3.Text = "Standardwerte"
        '
        'InputLabel5
        '
        Me.InputLabel5.Name = "InputLabel5"
        Me.InputLabel5.Text = "Niederschlag (mm/a)"
        Me.InputLabel5.Width = 200
        '
        'InputNumericBox_P
        '
        Me.InputNumericBox_P.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "precipitation", True))
        Me.InputNumericBox_P.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.InputNumericBox_P.Maximum = New Decimal(New Integer() {1700, 0, 0, 0})
        Me.InputNumericBox_P.Minimum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.InputNumericBox_P.Name = "InputNumericBox_P"
        Me.InputNumericBox_P.Value = New Decimal(New Integer() {800, 0, 0, 0})
        Me.InputNumericBox_P.Width = 50
        '
        'InputLabel6
        '
        Me.InputLabel6.Name = "InputLabel6"
        Me.InputLabel6.Text = "potentielle Verdunstung (mm/a)"
        Me.InputLabel6.Width = 200
        '
        'InputNumericBox_ETP
        '
        Me.InputNumericBox_ETP.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "pot_evaporation", True))
        Me.InputNumericBox_ETP.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.InputNumericBox_ETP.Maximum = New Decimal(New Integer() {700, 0, 0, 0})
        Me.InputNumericBox_ETP.Minimum = New Decimal(New Integer() {450, 0, 0, 0})
        Me.InputNumericBox_ETP.Name = "InputNumericBox_ETP"
        Me.InputNumericBox_ETP.Value = New Decimal(New Integer() {500, 0, 0, 0})
        Me.InputNumericBox_ETP.Width = 50
        '
        'InputLabel7
        '
        Me.InputLabel7.Name = "InputLabel7"
        Me.InputLabel7.Text = "kf-Wert (mm/h)"
        Me.InputLabel7.Width = 200
        '
        'InputNumericBox3
        '
        Me.InputNumericBox3.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.BindingSource_Options, "kf_value", True))
        Me.InputNumericBox3.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.InputNumericBox3.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.InputNumericBox3.Name = "InputNumericBox3"
        Me.InputNumericBox3.Value = New Decimal(New Integer() {18, 0, 0, 0})
        Me.InputNumericBox3.Width = 50
        '
        'C1Button_Cancel
        '
        Me.C1Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.C1Button_Cancel.Location = New System.Drawing.Point(496, 283)
        Me.C1Button_Cancel.Name = "C1Button_Cancel"
        Me.C1Button_Cancel.Size = New System.Drawing.Size(75, 22)
        Me.C1Button_Cancel.TabIndex = 1
        Me.C1Button_Cancel.Text = "Abbrechen"
        Me.C1Button_Cancel.UseVisualStyleBackColor = True
        Me.C1Button_Cancel.UseVisualStyleForeColor = True
        Me.C1Button_Cancel.Visible = False
        '
        'C1Button_OK
        '
        Me.C1Button_OK.Location = New System.Drawing.Point(575, 283)
        Me.C1Button_OK.Name = "C1Button_OK"
        Me.C1Button_OK.Size = New System.Drawing.Size(79, 22)
        Me.C1Button_OK.TabIndex = 0
        Me.C1Button_OK.Text = "OK"
        Me.C1Button_OK.UseVisualStyleBackColor = True
        Me.C1Button_OK.UseVisualStyleForeColor = True
        '
        'Form_Einstellungen
        '
        Me.AcceptButton = Me.C1Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.C1Button_Cancel
        Me.ClientSize = New System.Drawing.Size(664, 324)
        Me.Controls.Add(Me.C1Sizer1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Einstellungen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.C1Sizer1.PerformLayout()
        CType(Me.C1Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1InputPanel_Optionen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Options, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Button_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Button_OK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents C1Button_Cancel As C1.Win.C1Input.C1Button
    Friend WithEvents C1Button_OK As C1.Win.C1Input.C1Button
    Friend WithEvents C1InputPanel_Optionen As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents tb_Unternehmen As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Image_Logo As C1.Win.C1InputPanel.InputImage
    Friend WithEvents InputButton1 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputCheckBox1 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputLabel4 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Projects As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader3 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_P As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox_ETP As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputLabel7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputNumericBox3 As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents C1Label1 As C1.Win.C1Input.C1Label
    Friend WithEvents BindingSource_Options As System.Windows.Forms.BindingSource

End Class
