<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Registrierung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Registrierung))
        Me.C1InputPanel1 = New C1.Win.C1InputPanel.C1InputPanel()
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel()
        Me.tbSecString = New C1.Win.C1InputPanel.InputTextBox()
        Me.InputSeparator1 = New C1.Win.C1InputPanel.InputSeparator()
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel()
        Me.tbPassword = New C1.Win.C1InputPanel.InputTextBox()
        Me.btnRemoveReg = New C1.Win.C1Input.C1Button()
        Me.btnMailToKalimod = New C1.Win.C1Input.C1Button()
        Me.btnRegister = New C1.Win.C1Input.C1Button()
        Me.C1Button1 = New C1.Win.C1Input.C1Button()
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRemoveReg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnMailToKalimod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Button1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1InputPanel1
        '
        Me.C1InputPanel1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1InputPanel1.DesignScaleFactor = 1.962292!
        Me.C1InputPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel1.Items.Add(Me.InputLabel1)
        Me.C1InputPanel1.Items.Add(Me.tbSecString)
        Me.C1InputPanel1.Items.Add(Me.InputSeparator1)
        Me.C1InputPanel1.Items.Add(Me.InputLabel2)
        Me.C1InputPanel1.Items.Add(Me.tbPassword)
        Me.C1InputPanel1.Location = New System.Drawing.Point(6, 6)
        Me.C1InputPanel1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1InputPanel1.Name = "C1InputPanel1"
        Me.C1InputPanel1.Size = New System.Drawing.Size(1362, 387)
        Me.C1InputPanel1.TabIndex = 7
        Me.C1InputPanel1.VisualStyle = C1.Win.C1InputPanel.VisualStyle.Office2010Blue
        '
        'InputLabel1
        '
        Me.InputLabel1.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Text = "Security String:"
        Me.InputLabel1.Width = 100
        '
        'tbSecString
        '
        Me.tbSecString.Name = "tbSecString"
        Me.tbSecString.Width = 558
        '
        'InputSeparator1
        '
        Me.InputSeparator1.Name = "InputSeparator1"
        Me.InputSeparator1.Width = 660
        '
        'InputLabel2
        '
        Me.InputLabel2.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel2.Height = 33
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Text = "Passwort-String (von der GARRAVAN):"
        Me.InputLabel2.Width = 100
        '
        'tbPassword
        '
        Me.tbPassword.Height = 99
        Me.tbPassword.MaxLength = 10000
        Me.tbPassword.Multiline = True
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.VerticalAlign = C1.Win.C1InputPanel.InputContentAlignment.Top
        Me.tbPassword.Width = 558
        '
        'btnRemoveReg
        '
        Me.btnRemoveReg.Location = New System.Drawing.Point(6, 404)
        Me.btnRemoveReg.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnRemoveReg.Name = "btnRemoveReg"
        Me.btnRemoveReg.Size = New System.Drawing.Size(286, 44)
        Me.btnRemoveReg.TabIndex = 8
        Me.btnRemoveReg.Text = "Registrierung entfernen"
        Me.btnRemoveReg.UseVisualStyleBackColor = True
        Me.btnRemoveReg.UseVisualStyleForeColor = True
        Me.btnRemoveReg.VisualStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        Me.btnRemoveReg.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        '
        'btnMailToKalimod
        '
        Me.btnMailToKalimod.Location = New System.Drawing.Point(304, 404)
        Me.btnMailToKalimod.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnMailToKalimod.Name = "btnMailToKalimod"
        Me.btnMailToKalimod.Size = New System.Drawing.Size(338, 44)
        Me.btnMailToKalimod.TabIndex = 9
        Me.btnMailToKalimod.Text = "Mail Passwort (an GARRAVAN)"
        Me.btnMailToKalimod.UseVisualStyleBackColor = True
        Me.btnMailToKalimod.UseVisualStyleForeColor = True
        Me.btnMailToKalimod.VisualStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        Me.btnMailToKalimod.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(654, 404)
        Me.btnRegister.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(204, 44)
        Me.btnRegister.TabIndex = 10
        Me.btnRegister.Text = "Registrieren"
        Me.btnRegister.UseVisualStyleBackColor = True
        Me.btnRegister.UseVisualStyleForeColor = True
        Me.btnRegister.VisualStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        Me.btnRegister.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        '
        'C1Button1
        '
        Me.C1Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.C1Button1.Location = New System.Drawing.Point(1218, 404)
        Me.C1Button1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.C1Button1.Name = "C1Button1"
        Me.C1Button1.Size = New System.Drawing.Size(150, 44)
        Me.C1Button1.TabIndex = 11
        Me.C1Button1.Text = "Schließen"
        Me.C1Button1.UseVisualStyleBackColor = True
        Me.C1Button1.UseVisualStyleForeColor = True
        Me.C1Button1.VisualStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        Me.C1Button1.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2016Colorful
        '
        'Registrierung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.CancelButton = Me.C1Button1
        Me.ClientSize = New System.Drawing.Size(1374, 456)
        Me.Controls.Add(Me.C1Button1)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnMailToKalimod)
        Me.Controls.Add(Me.btnRemoveReg)
        Me.Controls.Add(Me.C1InputPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Name = "Registrierung"
        Me.Text = "Registrierung"
        Me.TopMost = True
        CType(Me.C1InputPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRemoveReg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnMailToKalimod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRegister, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Button1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents C1InputPanel1 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents tbSecString As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputSeparator1 As C1.Win.C1InputPanel.InputSeparator
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents tbPassword As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents btnRemoveReg As C1.Win.C1Input.C1Button
    Friend WithEvents btnMailToKalimod As C1.Win.C1Input.C1Button
    Friend WithEvents btnRegister As C1.Win.C1Input.C1Button
    Friend WithEvents C1Button1 As C1.Win.C1Input.C1Button
End Class
