<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class info_über_WABILA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(info_über_WABILA))
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.C1Button_OK = New C1.Win.C1Input.C1Button()
        Me.C1Button_Register = New C1.Win.C1Input.C1Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Button_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1Button_Register, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Label10.Location = New System.Drawing.Point(442, 649)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 12)
        Me.Label10.TabIndex = 14
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabel5.Location = New System.Drawing.Point(80, 693)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(99, 13)
        Me.LinkLabel5.TabIndex = 17
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "Max Beispiel (Icons)"
        '
        'lbVersion
        '
        Me.lbVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbVersion.BackColor = System.Drawing.Color.Transparent
        Me.lbVersion.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbVersion.Location = New System.Drawing.Point(12, 566)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(552, 21)
        Me.lbVersion.TabIndex = 18
        Me.lbVersion.Text = "Version x.x.x.x"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Label13.Location = New System.Drawing.Point(14, 670)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(266, 36)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "copyright (c) Hochschule Beispielstadt  2026, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "developed by Anna, Bernd, Carla, David" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Thanks to:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.bravelio_Logo_CMYK_30mm
        Me.PictureBox1.Location = New System.Drawing.Point(16, 599)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(241, 68)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 21
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Wasserbilanz_Expert_Cover
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(552, 551)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 22
        Me.PictureBox2.TabStop = False
        '
        'C1Button_OK
        '
        Me.C1Button_OK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.C1Button_OK.Location = New System.Drawing.Point(484, 682)
        Me.C1Button_OK.Name = "C1Button_OK"
        Me.C1Button_OK.Size = New System.Drawing.Size(80, 29)
        Me.C1Button_OK.TabIndex = 23
        Me.C1Button_OK.Text = "OK"
        Me.C1Button_OK.UseVisualStyleBackColor = True
        Me.C1Button_OK.UseVisualStyleForeColor = True
        '
        'C1Button_Register
        '
        Me.C1Button_Register.Location = New System.Drawing.Point(398, 682)
        Me.C1Button_Register.Name = "C1Button_Register"
        Me.C1Button_Register.Size = New System.Drawing.Size(80, 29)
        Me.C1Button_Register.TabIndex = 23
        Me.C1Button_Register.Text = "Registrierung"
        Me.C1Button_Register.UseVisualStyleBackColor = True
        Me.C1Button_Register.UseVisualStyleForeColor = True
        '
        'info_über_WABILA
        '
        Me.AcceptButton = Me.C1Button_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.C1Button_OK
        Me.ClientSize = New System.Drawing.Size(571, 718)
        Me.Controls.Add(Me.C1Button_Register)
        Me.Controls.Add(Me.C1Button_OK)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LinkLabel5)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lbVersion)
        Me.Controls.Add(Me.Label10)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "info_über_WABILA"
        Me.Padding = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wasserbilanzexpert"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Button_OK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1Button_Register, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents C1Button_OK As C1.Win.C1Input.C1Button
    Friend WithEvents C1Button_Register As C1.Win.C1Input.C1Button
End Class
