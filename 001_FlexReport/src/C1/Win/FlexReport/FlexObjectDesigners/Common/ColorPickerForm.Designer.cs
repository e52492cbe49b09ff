using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.FlexReport.FlexObjectDesigners.Common
{
    internal partial class ColorPickerForm
    {
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.ListBox lbWebColors;
        private System.ComponentModel.Container components;
        private System.Windows.Forms.TabPage tpWeb;
        private System.Windows.Forms.TabPage tpSystem;
        private System.Windows.Forms.ListBox lbSysColors;
        private System.Windows.Forms.TabPage tpCustom;
        private System.Windows.Forms.Label lblSelectedColor;
        private System.Windows.Forms.NumericUpDown udR;
        private System.Windows.Forms.Label lblR;
        private System.Windows.Forms.Label lblB;
        private System.Windows.Forms.NumericUpDown udB;
        private System.Windows.Forms.Label lblG;
        private System.Windows.Forms.NumericUpDown udG;
        private System.Windows.Forms.Label lblA;
        private System.Windows.Forms.NumericUpDown udA;
        private System.Windows.Forms.Button btnCustColor;
        private System.Windows.Forms.Panel pnlPal;

        private bool _doEvents = true;

        public ColorPickerForm()
        {
            InitializeComponent();

            C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(ColorPickerForm));
        }

        public ColorPickerForm(Control owner)
            : this()
        {
            Size = new Size(Size.Width, Size.Height - FontHeight);

            if (owner != null)
            {
                PopupForm.AlignFormToControl(owner, this);
            }
            InitWebColors();
            InitCustomColors();
            ApplyBorderStyle();
            if (owner != null)
            {
                SetCaptionText(owner.Text);
            }

            this.tabControl1.Dock = DockStyle.None;
            this.tabControl1.Left = 1;
            this.tabControl1.Height = ClientSize.Height - this.tabControl1.Top - 1;
            this.tabControl1.Width = ClientSize.Width - 2;
            this.tabControl1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        }

        public bool DoEvents { get => _doEvents; set => _doEvents = value; }

        public Color Color
        {
            get => _color;
            set => _color = value;
        }

        private void InitializeComponent()
        {
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tpWeb = new System.Windows.Forms.TabPage();
            this.lbWebColors = new System.Windows.Forms.ListBox();
            this.tpSystem = new System.Windows.Forms.TabPage();
            this.lbSysColors = new System.Windows.Forms.ListBox();
            this.tpCustom = new System.Windows.Forms.TabPage();
            this.pnlPal = new System.Windows.Forms.Panel();
            this.btnCustColor = new System.Windows.Forms.Button();
            this.lblA = new System.Windows.Forms.Label();
            this.udA = new System.Windows.Forms.NumericUpDown();
            this.lblG = new System.Windows.Forms.Label();
            this.udG = new System.Windows.Forms.NumericUpDown();
            this.lblB = new System.Windows.Forms.Label();
            this.udB = new System.Windows.Forms.NumericUpDown();
            this.lblR = new System.Windows.Forms.Label();
            this.udR = new System.Windows.Forms.NumericUpDown();
            this.lblSelectedColor = new System.Windows.Forms.Label();
            this.tabControl1.SuspendLayout();
            this.tpWeb.SuspendLayout();
            this.tpSystem.SuspendLayout();
            this.tpCustom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udG)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udB)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udR)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tpWeb);
            this.tabControl1.Controls.Add(this.tpSystem);
            this.tabControl1.Controls.Add(this.tpCustom);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Location = new System.Drawing.Point(0, 0);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(234, 252);
            this.tabControl1.TabIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            this.tabControl1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ColorPickerForm_KeyDown);
            // 
            // tpWeb
            // 
            this.tpWeb.Controls.Add(this.lbWebColors);
            this.tpWeb.Location = new System.Drawing.Point(4, 22);
            this.tpWeb.Name = "tpWeb";
            this.tpWeb.Size = new System.Drawing.Size(226, 226);
            this.tpWeb.TabIndex = 0;
            this.tpWeb.Text = "Web";
            // 
            // lbWebColors
            // 
            this.lbWebColors.BackColor = System.Drawing.SystemColors.Control;
            this.lbWebColors.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lbWebColors.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbWebColors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.lbWebColors.IntegralHeight = false;
            this.lbWebColors.Location = new System.Drawing.Point(0, 0);
            this.lbWebColors.Name = "lbWebColors";
            this.lbWebColors.Size = new System.Drawing.Size(226, 226);
            this.lbWebColors.TabIndex = 0;
            this.lbWebColors.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.lbWebColors_DrawItem);
            this.lbWebColors.SelectedIndexChanged += new System.EventHandler(this.lbWebColors_SelectedIndexChanged);
            this.lbWebColors.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lbWebColors_KeyDown);
            // 
            // tpSystem
            // 
            this.tpSystem.Controls.Add(this.lbSysColors);
            this.tpSystem.Location = new System.Drawing.Point(4, 22);
            this.tpSystem.Name = "tpSystem";
            this.tpSystem.Size = new System.Drawing.Size(226, 226);
            this.tpSystem.TabIndex = 1;
            this.tpSystem.Text = "System";
            // 
            // lbSysColors
            // 
            this.lbSysColors.BackColor = System.Drawing.SystemColors.Control;
            this.lbSysColors.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lbSysColors.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbSysColors.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.lbSysColors.IntegralHeight = false;
            this.lbSysColors.Location = new System.Drawing.Point(0, 0);
            this.lbSysColors.Name = "lbSysColors";
            this.lbSysColors.Size = new System.Drawing.Size(226, 226);
            this.lbSysColors.TabIndex = 1;
            this.lbSysColors.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.lbWebColors_DrawItem);
            this.lbSysColors.SelectedIndexChanged += new System.EventHandler(this.lbWebColors_SelectedIndexChanged);
            // 
            // tpCustom
            // 
            this.tpCustom.Controls.Add(this.pnlPal);
            this.tpCustom.Controls.Add(this.btnCustColor);
            this.tpCustom.Controls.Add(this.lblA);
            this.tpCustom.Controls.Add(this.udA);
            this.tpCustom.Controls.Add(this.lblG);
            this.tpCustom.Controls.Add(this.udG);
            this.tpCustom.Controls.Add(this.lblB);
            this.tpCustom.Controls.Add(this.udB);
            this.tpCustom.Controls.Add(this.lblR);
            this.tpCustom.Controls.Add(this.udR);
            this.tpCustom.Controls.Add(this.lblSelectedColor);
            this.tpCustom.Location = new System.Drawing.Point(4, 22);
            this.tpCustom.Name = "tpCustom";
            this.tpCustom.Size = new System.Drawing.Size(226, 226);
            this.tpCustom.TabIndex = 2;
            this.tpCustom.Text = "Custom";
            // 
            // pnlPal
            // 
            this.pnlPal.Location = new System.Drawing.Point(5, 78);
            this.pnlPal.Name = "pnlPal";
            this.pnlPal.Size = new System.Drawing.Size(221, 146);
            this.pnlPal.TabIndex = 10;
            // 
            // btnCustColor
            // 
            this.btnCustColor.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.btnCustColor.Location = new System.Drawing.Point(120, 9);
            this.btnCustColor.Name = "btnCustColor";
            this.btnCustColor.Size = new System.Drawing.Size(101, 25);
            this.btnCustColor.TabIndex = 1;
            this.btnCustColor.BackColorChanged += new System.EventHandler(this.btnCustColor_BackColorChanged);
            this.btnCustColor.Click += new System.EventHandler(this.btnCustColor_Click);
            // 
            // lblA
            // 
            this.lblA.Location = new System.Drawing.Point(178, 34);
            this.lblA.Name = "lblA";
            this.lblA.Size = new System.Drawing.Size(19, 18);
            this.lblA.TabIndex = 8;
            this.lblA.Text = "A:";
            // 
            // udA
            // 
            this.udA.Location = new System.Drawing.Point(178, 52);
            this.udA.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this.udA.Name = "udA";
            this.udA.Size = new System.Drawing.Size(48, 21);
            this.udA.TabIndex = 9;
            this.udA.ValueChanged += new System.EventHandler(this.udR_ValueChanged);
            // 
            // lblG
            // 
            this.lblG.ForeColor = System.Drawing.Color.Green;
            this.lblG.Location = new System.Drawing.Point(62, 34);
            this.lblG.Name = "lblG";
            this.lblG.Size = new System.Drawing.Size(20, 18);
            this.lblG.TabIndex = 4;
            this.lblG.Text = "G:";
            // 
            // udG
            // 
            this.udG.Location = new System.Drawing.Point(62, 52);
            this.udG.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this.udG.Name = "udG";
            this.udG.Size = new System.Drawing.Size(48, 21);
            this.udG.TabIndex = 5;
            this.udG.ValueChanged += new System.EventHandler(this.udR_ValueChanged);
            // 
            // lblB
            // 
            this.lblB.ForeColor = System.Drawing.Color.Blue;
            this.lblB.Location = new System.Drawing.Point(120, 34);
            this.lblB.Name = "lblB";
            this.lblB.Size = new System.Drawing.Size(19, 18);
            this.lblB.TabIndex = 6;
            this.lblB.Text = "B:";
            // 
            // udB
            // 
            this.udB.Location = new System.Drawing.Point(120, 52);
            this.udB.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this.udB.Name = "udB";
            this.udB.Size = new System.Drawing.Size(48, 21);
            this.udB.TabIndex = 7;
            this.udB.ValueChanged += new System.EventHandler(this.udR_ValueChanged);
            // 
            // lblR
            // 
            this.lblR.ForeColor = System.Drawing.Color.Red;
            this.lblR.Location = new System.Drawing.Point(5, 34);
            this.lblR.Name = "lblR";
            this.lblR.Size = new System.Drawing.Size(19, 18);
            this.lblR.TabIndex = 2;
            this.lblR.Text = "R:";
            // 
            // udR
            // 
            this.udR.Location = new System.Drawing.Point(5, 52);
            this.udR.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this.udR.Name = "udR";
            this.udR.Size = new System.Drawing.Size(48, 21);
            this.udR.TabIndex = 3;
            this.udR.ValueChanged += new System.EventHandler(this.udR_ValueChanged);
            // 
            // lblSelectedColor
            // 
            this.lblSelectedColor.Location = new System.Drawing.Point(5, 9);
            this.lblSelectedColor.Name = "lblSelectedColor";
            this.lblSelectedColor.Size = new System.Drawing.Size(96, 25);
            this.lblSelectedColor.TabIndex = 0;
            this.lblSelectedColor.Text = "Selected color:";
            this.lblSelectedColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ColorPickerForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 14);
            this.ClientSize = new System.Drawing.Size(234, 252);
            this.ControlBox = false;
            this.Controls.Add(this.tabControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(240, 258);
            this.Name = "ColorPickerForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Deactivate += new System.EventHandler(this.ColorPickerForm_Deactivate);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ColorPickerForm_KeyDown);
            this.tabControl1.ResumeLayout(false);
            this.tpWeb.ResumeLayout(false);
            this.tpSystem.ResumeLayout(false);
            this.tpCustom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udG)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udB)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udR)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
