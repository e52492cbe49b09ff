<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ParameterEingabe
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterEingabe))
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.C1FlexGrid_Parameter = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ClsSystemelementBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.txtName = New C1.Win.C1InputPanel.InputTextBox()
        Me.lbElementTyp = New C1.Win.C1InputPanel.InputLabel()
        Me.txt_ElementTyp = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel()
        Me.num_Groesse = New C1.Win.C1InputPanel.InputNumericBox()
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader()
        Me.ParameterBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.C1FlexGrid_Parameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClsSystemelementBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParameterBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Sizer1
        '
        Me.C1Sizer1.Controls.Add(Me.C1FlexGrid_Parameter)
        Me.C1Sizer1.Controls.Add(Me.C1InputPanel1)
        Me.C1Sizer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Sizer1.GridDefinition = "31.2354312354312:False:True;65.967365967366:False:False;" & vbTab & "99.0825688073395:False:Fa" &
    "lse;"
        Me.C1Sizer1.Location = New System.Drawing.Point(0, 0)
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.Size = New System.Drawing.Size(872, 429)
        Me.C1Sizer1.TabIndex = 0
        Me.C1Sizer1.Text = "C1Sizer1"
        '
        'C1FlexGrid_Parameter
        '
        Me.C1FlexGrid_Parameter.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.C1FlexGrid_Parameter.AutoResize = True
        Me.C1FlexGrid_Parameter.ColumnInfo = resources.GetString("C1FlexGrid_Parameter.ColumnInfo")
        Me.C1FlexGrid_Parameter.DataMember = "Parameter"
        Me.C1FlexGrid_Parameter.DataSource = Me.ClsSystemelementBindingSource
        Me.C1FlexGrid_Parameter.Location = New System.Drawing.Point(4, 142)
        Me.C1FlexGrid_Parameter.Name = "C1FlexGrid_Parameter"
        Me.C1FlexGrid_Parameter.Rows.Count = 1
        Me.C1FlexGrid_Parameter.Rows.DefaultSize = 19
        Me.C1FlexGrid_Parameter.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.C1FlexGrid_Parameter.Size = New System.Drawing.Size(864, 283)
        Me.C1FlexGrid_Parameter.TabIndex = 1
        '
        'C1InputPanel1
        '
        Me.C1InputPanel1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel1)
        Me.C1InputPanel1.Items.Add(Me.txtName)
        Me.C1InputPanel1.Items.Add(Me.lbElementTyp)
        Me.C1InputPanel1.Items.Add(Me.txt_ElementTyp)
        Me.C1InputPanel1.Items.Add(Me.InputLabel3)
        Me.C1InputPanel1.Items.Add(Me.num_Groesse)
        Me.C1InputPanel1.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel1.Location = New System.Drawing.Point(4, 4)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(864, 134)
        Me.C1InputPanel1.TabIndex = 0
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Einstellungen"
        '
        'InputLabel1
        '
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "Name"
        Me.InputLabel1.Width = 60
        '
        'txtName
        '
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.ClsSystemelementBindingSource, "NameElement", True))
        Me.txtName.Name = "txtName"
        Me.txtName.Width = 150
        '
        'lbElementTyp
        '
        Me.lbElementTyp.Name = "lbElementTyp"
        Me.lbElementTyp.Text = "Typ"
        Me.lbElementTyp.Width = 60
        '
        'txt_ElementTyp
        '
        Me.txt_ElementTyp.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.ClsSystemelementBindingSource, "ElementTypCaption", True))
        Me.txt_ElementTyp.Name = "txt_ElementTyp"
        Me.txt_ElementTyp.ReadOnly = True
        Me.txt_ElementTyp.Width = 150
        '
        'InputLabel3
        '
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Text = "Fläche (m²)"
        Me.InputLabel3.Width = 60
        '
        'num_Groesse
        '
        Me.num_Groesse.DataBindings.Add(New System.Windows.Forms.Binding("BoundValue", Me.ClsSystemelementBindingSource, "Groesse_m2", True))
        Me.num_Groesse.DecimalPlaces = 0
        Me.num_Groesse.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.num_Groesse.Name = "num_Groesse"
        Me.num_Groesse.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.num_Groesse.Width = 150
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Parameter"
        '
        'ParameterBindingSource
        '
        Me.ParameterBindingSource.DataSource = Me.ClsSystemelementBindingSource
        '
        'ParameterEingabe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 429)
        Me.Controls.Add(Me.C1Sizer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ParameterEingabe"
        Me.ShowInTaskbar = False
        Me.Text = "ParameterEingabe"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.C1FlexGrid_Parameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClsSystemelementBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParameterBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Friend WithEvents C1FlexGrid_Parameter As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents txtName As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents lbElementTyp As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents num_Groesse As C1.Win.C1InputPanel.InputNumericBox
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents ClsSystemelementBindingSource As BindingSource
    Friend WithEvents txt_ElementTyp As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents ParameterBindingSource As BindingSource
End Class
