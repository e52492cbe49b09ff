/*
 * Edits the data label of one chart series: whether it is shown, its text template, its compass
 * position, and its color, fill, border and font. SetSeries stores the series and then asks the
 * base page to refresh. InternalUpdateUI copies the label's current values into the controls.
 * InternalApplyChanges writes back only the property that belongs to the control passed as sender.
 * The constructor hooks each editor control to OnEditorChanged, and InternalApplyChanges compares
 * sender against those same controls, so a new editor control must be added in both places.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport.Chart;
using C1.Win.Localization;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
    internal class ChartSeriesDataLabelEditorControl : ChartPageBase
    {
        private object _group;
        /// <summary>
        /// This is the series whose DataLabel is edited. When it is null, the update path disables
        /// and clears the page, and the apply path does nothing.
        /// </summary>
        private ChartDataSeries _series;

        public ChartSeriesDataLabelEditorControl()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            StringsManager.LocalizeControl(typeof(FlexReport.FlexDesigner.Strings), this, typeof(ChartSeriesDataLabelEditorControl));

            // Add any initialization after the InitializeComponent() call.
            InitCombos();
            btnFill.Color = Color.Transparent;

            // add event handlers
            chkShowDataLabel.CheckedChanged += OnEditorChanged;
            // The text combo is applied on Validating, not on each keystroke or selection, so a
            // typed template reaches the label only when the box is validated.
            cmbText.Validating += OnEditorChanged;
            cmbCompass.SelectedIndexChanged += OnEditorChanged;
            btnColor.Click += OnEditorChanged;
            btnFill.Click += OnEditorChanged;
            btnFont.Click += OnEditorChanged;
            btnBorder.Click += OnEditorChanged;
        }

        private void InitCombos()
        {
            // Each item pairs the template stored in the label with a readable description.
            // ToString returns the template, so picking an item puts the template into the combo's
            // Text, while the owner-draw handler lists only descriptions.
            cmbText.Items.Add(new DataLabelTextItem("{#TEXT}", "Series Label"));
            cmbText.Items.Add(new DataLabelTextItem("{#XVAL}", "Value of X"));
            cmbText.Items.Add(new DataLabelTextItem("{#YVAL}", "Value of Y"));
            cmbText.Items.Add(new DataLabelTextItem("{%YVAL:0%}", "Percentage of Y"));
            cmbText.Items.Add(new DataLabelTextItem("{#Y1VAL}", "Value of Y1"));
            cmbText.Items.Add(new DataLabelTextItem("{#Y2VAL}", "Value of Y2"));
            cmbText.Items.Add(new DataLabelTextItem("{#Y3VAL}", "Value of Y3"));
            cmbText.DrawMode = DrawMode.OwnerDrawFixed;
            cmbText.DrawItem += cmbText_DrawItem;

            // The names are added in order of their underlying value, and update and apply cast
            // the selected index to the enum. This works only while each compass value equals its
            // position: 0, 1, 2 and so on with no gaps.
            foreach (string compass in Enum.GetNames(typeof(ChartLabelCompass)))
                cmbCompass.Items.Add(compass);
        }

        /// <summary>
        /// Paints each list entry with its description instead of its ToString template. An index
        /// of -1, or an entry that is not a DataLabelTextItem, gets only the background.
        /// </summary>
        void cmbText_DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            DataLabelTextItem item = e.Index < 0 ? null : cmbText.Items[e.Index] as DataLabelTextItem;
            if (item == null)
                return;

            e.Graphics.DrawString(item.Description, e.Font, new SolidBrush(e.ForeColor), e.Bounds);
        }

        private class DataLabelTextItem
        {
            public DataLabelTextItem(string text, string description)
            {
                this.Text = text;
                this.Description = description;
            }

            /// <summary>
            /// The template is private, so the combo sees it only through ToString.
            /// </summary>
            private string Text { get; set; }

            public string Description { get; private set; }

            public override string ToString()
            {
                return Text;
            }
        }

        public void SetSeries(object group, ChartDataSeries series)
        {
            _group = group;
            _series = series;

            RefreshUI(false);
        }

        /// <summary>
        /// With no series, the whole page is disabled and cleared. Otherwise the group box is
        /// enabled only while the label is visible, matching what the apply path does when the
        /// checkbox changes.
        /// </summary>
        protected override void InternalUpdateUI(bool refreshData)
        {
            base.InternalUpdateUI(refreshData);
            if (_series == null)
            {
                Enabled = false;
                chkShowDataLabel.Checked = false;
                cmbText.Text = "";
                cmbCompass.SelectedIndex = -1;
                return;
            }

            Enabled = true;
            ChartDataLabel label = _series.DataLabel;
            chkShowDataLabel.Checked = label.Visible;
            grpDataLabel.Enabled = label.Visible;
            // The selection is cleared before the free text is set, so an item chosen earlier does
            // not stand in for it. A label text that matches no item is still shown as typed.
            cmbText.SelectedIndex = -1;
            cmbText.Text = label.Text;
            // This cast relies on the compass names sitting at indices equal to their enum values,
            // as filled in by InitCombos.
            cmbCompass.SelectedIndex = (int)label.Compass;
            ChartStyle style = label.Style;
            btnColor.SelectedColor = style.ForeColor;
            btnFill.Style = style;
            btnBorder.Style = style;
            btnFont.SelectedFont = style.Font;
        }

        /// <summary>
        /// Only the property tied to the sender is written, so one edit never overwrites the
        /// label's other settings with control values that may be stale.
        /// </summary>
        protected override void InternalApplyChanges(object sender)
        {
            base.InternalApplyChanges(sender);
            if (_series == null)
                return;

            ChartDataLabel label = _series.DataLabel;
            ChartStyle style = label.Style;
            if (sender == chkShowDataLabel)
            {
                label.Visible = chkShowDataLabel.Checked;
                grpDataLabel.Enabled = chkShowDataLabel.Checked;
            }
            else if (sender == cmbText)
            {
                label.Text = cmbText.Text;
            }
            else if (sender == cmbCompass)
            {
                label.Compass = (ChartLabelCompass)cmbCompass.SelectedIndex;
            }
            else if (sender == btnColor)
            {
                // The color is assigned only when it differs, so clicking the button and keeping
                // the same color leaves the style untouched.
                if (style.ForeColor != btnColor.SelectedColor)
                    style.ForeColor = btnColor.SelectedColor;
            }
            else if (sender == btnFill)
            {
                btnFill.Update(style);
            }
            else if (sender == btnBorder)
            {
                btnBorder.ApplyStyle(style);
            }
            else if (sender == btnFont)
            {
                // The style's font is compared through its Font property with the button's
                // selected font, and is replaced only when they differ.
                if (style.Font.Font != btnFont.SelectedFont)
                    style.Font = btnFont.SelectedFont;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.chkShowDataLabel = new System.Windows.Forms.CheckBox();
            this.lblText = new System.Windows.Forms.Label();
            this.cmbCompass = new System.Windows.Forms.ComboBox();
            this.lblCompass = new System.Windows.Forms.Label();
            this.cmbText = new System.Windows.Forms.ComboBox();
            this.lblStyle = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.btnColor = new ColorButton();
            this.btnFill = new FillEditorControl();
            this.btnBorder = new ChartBorderEditor();
            this.btnFont = new FontButton();
            this.grpDataLabel = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel1.SuspendLayout();
            this.grpDataLabel.SuspendLayout();
            this.SuspendLayout();
            // 
            // chkShowDataLabel
            // 
            this.chkShowDataLabel.AutoSize = true;
            this.chkShowDataLabel.Location = new System.Drawing.Point(10, 10);
            this.chkShowDataLabel.Name = "chkShowDataLabel";
            this.chkShowDataLabel.Size = new System.Drawing.Size(126, 16);
            this.chkShowDataLabel.TabIndex = 0;
            this.chkShowDataLabel.Text = "Show point labels";
            this.chkShowDataLabel.UseVisualStyleBackColor = true;
            // 
            // lblText
            // 
            this.lblText.AutoSize = true;
            this.lblText.Location = new System.Drawing.Point(8, 17);
            this.lblText.Name = "lblText";
            this.lblText.Size = new System.Drawing.Size(35, 12);
            this.lblText.TabIndex = 0;
            this.lblText.Text = "Text:";
            // 
            // cmbCompass
            // 
            this.cmbCompass.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbCompass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCompass.FormattingEnabled = true;
            this.cmbCompass.Location = new System.Drawing.Point(10, 79);
            this.cmbCompass.Name = "cmbCompass";
            this.cmbCompass.Size = new System.Drawing.Size(525, 20);
            this.cmbCompass.TabIndex = 3;
            // 
            // lblCompass
            // 
            this.lblCompass.AutoSize = true;
            this.lblCompass.Location = new System.Drawing.Point(8, 64);
            this.lblCompass.Name = "lblCompass";
            this.lblCompass.Size = new System.Drawing.Size(53, 12);
            this.lblCompass.TabIndex = 2;
            this.lblCompass.Text = "Compass:";
            // 
            // cmbText
            // 
            this.cmbText.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbText.FormattingEnabled = true;
            this.cmbText.Location = new System.Drawing.Point(10, 32);
            this.cmbText.Name = "cmbText";
            this.cmbText.Size = new System.Drawing.Size(525, 20);
            this.cmbText.TabIndex = 1;
            // 
            // lblStyle
            // 
            this.lblStyle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblStyle.BackColor = System.Drawing.SystemColors.Highlight;
            this.lblStyle.Font = new System.Drawing.Font("SimSun", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lblStyle.Location = new System.Drawing.Point(10, 111);
            this.lblStyle.Name = "lblStyle";
            this.lblStyle.Size = new System.Drawing.Size(525, 25);
            this.lblStyle.TabIndex = 4;
            this.lblStyle.Text = "Style:";
            this.lblStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Controls.Add(this.btnColor, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnFill, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.btnBorder, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.btnFont, 0, 1);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(10, 139);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 2;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(525, 95);
            this.tableLayoutPanel1.TabIndex = 5;
            // 
            // btnColor
            // 
            this.btnColor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnColor.Location = new System.Drawing.Point(0, 0);
            this.btnColor.Margin = new System.Windows.Forms.Padding(0, 0, 3, 3);
            this.btnColor.Name = "btnColor";
            this.btnColor.Size = new System.Drawing.Size(259, 44);
            this.btnColor.TabIndex = 0;
            this.btnColor.Text = "Fore Color";
            this.btnColor.UseVisualStyleBackColor = true;
            // 
            // btnFill
            // 
            this.btnFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnFill.Image = null;
            this.btnFill.Location = new System.Drawing.Point(265, 0);
            this.btnFill.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
            this.btnFill.Name = "btnFill";
            this.btnFill.Size = new System.Drawing.Size(260, 44);
            this.btnFill.TabIndex = 1;
            this.btnFill.Text = "Fill";
            this.btnFill.UseVisualStyleBackColor = true;
            // 
            // btnBorder
            // 
            this.btnBorder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnBorder.Location = new System.Drawing.Point(265, 50);
            this.btnBorder.Margin = new System.Windows.Forms.Padding(3, 3, 0, 0);
            this.btnBorder.Name = "btnBorder";
            this.btnBorder.Size = new System.Drawing.Size(260, 45);
            this.btnBorder.TabIndex = 3;
            this.btnBorder.Text = "Border";
            this.btnBorder.UseVisualStyleBackColor = true;
            // 
            // btnFont
            // 
            this.btnFont.Dock = System.Windows.Forms.DockStyle.Fill;
            this.btnFont.Location = new System.Drawing.Point(0, 50);
            this.btnFont.Margin = new System.Windows.Forms.Padding(0, 3, 3, 0);
            this.btnFont.Name = "btnFont";
            this.btnFont.Size = new System.Drawing.Size(259, 45);
            this.btnFont.TabIndex = 2;
            this.btnFont.Text = "Font";
            this.btnFont.UseVisualStyleBackColor = true;
            this.btnFont.SelectedFont = null;
            // 
            // grpDataLabel
            // 
            this.grpDataLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpDataLabel.Controls.Add(this.lblText);
            this.grpDataLabel.Controls.Add(this.tableLayoutPanel1);
            this.grpDataLabel.Controls.Add(this.cmbCompass);
            this.grpDataLabel.Controls.Add(this.lblStyle);
            this.grpDataLabel.Controls.Add(this.cmbText);
            this.grpDataLabel.Controls.Add(this.lblCompass);
            this.grpDataLabel.Location = new System.Drawing.Point(10, 32);
            this.grpDataLabel.Name = "grpDataLabel";
            this.grpDataLabel.Size = new System.Drawing.Size(546, 242);
            this.grpDataLabel.TabIndex = 1;
            this.grpDataLabel.TabStop = false;
            // 
            // ChartSeriesDataLabelEditorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpDataLabel);
            this.Controls.Add(this.chkShowDataLabel);
            this.Name = "ChartSeriesDataLabelEditorControl";
            this.Size = new System.Drawing.Size(566, 287);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.grpDataLabel.ResumeLayout(false);
            this.grpDataLabel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private CheckBox chkShowDataLabel;
        private FillEditorControl btnFill;
        private ChartBorderEditor btnBorder;
        private ColorButton btnColor;
        private Label lblText;
        private ComboBox cmbCompass;
        private Label lblCompass;
        private ComboBox cmbText;
        private Label lblStyle;
        private TableLayoutPanel tableLayoutPanel1;
        private FontButton btnFont;
        private GroupBox grpDataLabel;

        #endregion
    }
}
