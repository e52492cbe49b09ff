/*
 * Drop-down dialog for choosing a chart fill: an Opaque check box, Simple, Gradient or Pattern
 * mode, two colors with a swap, and a multi-column list of preview swatches. UpdateImageList
 * rebuilds a 64×64 bitmap for each gradient or hatch style except None, drawn from Color1 (or
 * _defColor when Color1 is transparent) and Color2. Callers set colors and styles before showing
 * it; Load picks the mode from the current styles. Clicking a swatch stores its style and closes
 * the form, and ShowDialog clears both styles when Simple is checked. Color button clicks copy the
 * current values into an owning FillEditorControl.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using C1.Win.FlexReport.Chart;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
    internal class FillPickerForm : DropDownDialog
    {
        #region ** fields

        /// <summary>
        /// ChartGradientStyle.None means no gradient; a swatch choice leaves at most one of the two
        /// styles different from None.
        /// </summary>
        private ChartGradientStyle _gradientStyle;
        /// <summary>
        /// Raised while the list is rebuilt and its selection restored, so
        /// lbFills_SelectedIndexChanged ignores those changes and does not close the form.
        /// </summary>
        private bool _updating;
        /// <summary>
        /// Stored only when an owner was passed; btnColor1_Click updates it only if it is a
        /// FillEditorControl.
        /// </summary>
        private readonly Control _owner;
        private ColorButton btnColor1;
        private ColorButton btnColor2;
        private ImageListBox lbFills;
        private RadioButton rbSimple;
        private RadioButton rbGradient;
        private RadioButton rbPattern;
        private ImageList ilFills;
        private IContainer components;
        private Button btnSwap;
        private CheckBox cbOpaque;
        private ChartHatchStyle _hatchStyle = ChartHatchStyle.None;
        /// <summary>
        /// Used in previews in place of Color1 when Color1 is transparent.
        /// </summary>
        private Color _defColor = Color.Black;

        internal FillPickerForm()
        {
            InitializeComponent();
        }

        internal FillPickerForm(Control owner)
            : base(owner)
        {
            InitializeComponent();
            C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(FillPickerForm));
            Size = new Size(Size.Width, Size.Height - FontHeight);

            if (owner != null)
            {
                PopupForm.AlignFormToControl(owner, this);
                _owner = owner;
            }
            ApplyBorderStyle();
            btnSwap.FlatStyle = FlatStyle.System;
        }

        public void HideOpaqueControl()
        {
            cbOpaque.Visible = false;
        }

        /// <summary>
        /// With no mode checked, UpdateImageList returns at once and leaves the list and buttons as
        /// they were.
        /// </summary>
        public void UncheckColorsControl()
        {
            rbGradient.Checked = false;
            rbPattern.Checked = false;
            rbSimple.Checked = false;
        }

        #endregion ** fields

        #region ** object model
        internal Color DefColor
        {
            set { _defColor = value; }
        }

        public Color Color1
        {
            get { return btnColor1.SelectedColor; }
            set { btnColor1.SelectedColor = value; }
        }
        public Color Color2
        {
            get { return btnColor2.SelectedColor; }
            set { btnColor2.SelectedColor = value; }
        }
        public ChartGradientStyle GradientStyle
        {
            get { return _gradientStyle; }
            set { _gradientStyle = value; }
        }
        public ChartHatchStyle HathcStyle
        {
            get { return _hatchStyle; }
            set { _hatchStyle = value; }
        }
        public bool Opaque
        {
            get { return cbOpaque.Checked; }
            set { cbOpaque.Checked = value; }
        }
        #endregion ** object model

        #region ** implementation
        private void UpdateImageList()
        {
            // Nothing to rebuild until a mode is chosen.
            if (!(rbSimple.Checked || rbGradient.Checked || rbPattern.Checked))
                return;
            _updating = true;
            if (rbSimple.Checked)
            {
                lbFills.Visible = false;
                btnColor2.Visible = false;
                btnSwap.Visible = false;
                // Reset before the early return, since Simple mode shows no swatches.
                _updating = false;
                return;
            }
            lbFills.Visible = true;
            btnColor2.Visible = true;
            btnSwap.Visible = true;

            ilFills.Images.Clear();
            lbFills.BeginUpdate();
            lbFills.Items.Clear();
            Color color = Color1 == Color.Transparent ? _defColor : Color1;

            if (rbGradient.Checked)
            {
                // Each style adds one bitmap and one list item in the same order; None is skipped.
                foreach (ChartGradientStyle style in Enum.GetValues(new ChartGradientStyle().GetType()))
                {
                    if (style == ChartGradientStyle.None)
                        continue;
                    Bitmap bmp = new Bitmap(ilFills.ImageSize.Width, ilFills.ImageSize.Height);
                    Rectangle rc = new Rectangle(Point.Empty, bmp.Size);
                    Brush gradientBrush = FillBrushFactory.CreateGradientBrush(color, Color2, rc, style);
                    // A null brush from the factory falls back to a solid fill of the first color.
                    if (gradientBrush == null)
                        gradientBrush = new SolidBrush(color);
                    Graphics g = Graphics.FromImage(bmp);
                    g.FillRectangle(gradientBrush, rc);
                    g.Dispose();
                    gradientBrush.Dispose();
                    ilFills.Images.Add(bmp);
                    lbFills.Items.Add(style);
                }
                // Restoring the selection while _updating is true does not close the form.
                if (_gradientStyle != ChartGradientStyle.None)
                    lbFills.SelectedItem = _gradientStyle;
            }
            else
            {
                foreach (ChartHatchStyle style in Enum.GetValues(new ChartHatchStyle().GetType()))
                {
                    if (style == ChartHatchStyle.None)
                        continue;
                    Bitmap bmp = new Bitmap(ilFills.ImageSize.Width, ilFills.ImageSize.Height);
                    Rectangle rc = new Rectangle(Point.Empty, bmp.Size);
                    // ChartHatchStyle values are cast directly to GDI+ HatchStyle; Color2 is the
                    // hatch foreground and the first color the background.
                    HatchBrush hatchBrush = new HatchBrush((HatchStyle)style, Color2, color);
                    Graphics g = Graphics.FromImage(bmp);
                    g.FillRectangle(hatchBrush, rc);
                    g.Dispose();
                    hatchBrush.Dispose();
                    ilFills.Images.Add(bmp);
                    lbFills.Items.Add(style);
                }
                if (_hatchStyle != ChartHatchStyle.None)
                    lbFills.SelectedItem = _hatchStyle;
            }
            lbFills.EndUpdate();
            _updating = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new Container();
            rbSimple = new RadioButton();
            rbGradient = new RadioButton();
            rbPattern = new RadioButton();
            lbFills = new ImageListBox();
            ilFills = new ImageList(components);
            btnColor1 = new ColorButton();
            btnColor2 = new ColorButton();
            btnSwap = new Button();
            cbOpaque = new CheckBox();
            SuspendLayout();
            //
            // rbSimple
            //
            rbSimple.FlatStyle = FlatStyle.Popup;
            rbSimple.Location = new Point(72, 4);
            rbSimple.Name = "rbSimple";
            rbSimple.Size = new Size(64, 20);
            rbSimple.TabIndex = 1;
            rbSimple.Text = "Simple";
            rbSimple.CheckedChanged += rbSimple_CheckedChanged;
            //
            // rbGradient
            //
            rbGradient.FlatStyle = FlatStyle.Popup;
            rbGradient.Location = new Point(136, 4);
            rbGradient.Name = "rbGradient";
            rbGradient.Size = new Size(90, 20);
            rbGradient.TabIndex = 2;
            rbGradient.Text = "Gradient";
            rbGradient.CheckedChanged += rbSimple_CheckedChanged;
            //
            // rbPattern
            //
            rbPattern.FlatStyle = FlatStyle.Popup;
            rbPattern.Location = new Point(226, 4);
            rbPattern.Name = "rbPattern";
            rbPattern.Size = new Size(64, 20);
            rbPattern.TabIndex = 3;
            rbPattern.Text = "Pattern";
            rbPattern.CheckedChanged += rbSimple_CheckedChanged;
            //
            // lbFills
            //
            lbFills.BorderStyle = BorderStyle.FixedSingle;
            lbFills.ColumnWidth = 72;
            lbFills.DrawMode = DrawMode.OwnerDrawFixed;
            lbFills.Images = ilFills;
            lbFills.IntegralHeight = false;
            lbFills.ItemHeight = 72;
            lbFills.Location = new Point(8, 64);
            lbFills.MultiColumn = true;
            lbFills.Name = "lbFills";
            lbFills.Size = new Size(272, 168);
            lbFills.TabIndex = 7;
            lbFills.SelectedIndexChanged += lbFills_SelectedIndexChanged;
            //
            // ilFills
            //
            ilFills.ColorDepth = ColorDepth.Depth24Bit;
            ilFills.ImageSize = new Size(64, 64);
            ilFills.TransparentColor = Color.Transparent;
            //
            // btnColor1
            //
            btnColor1.Location = new Point(8, 34);
            btnColor1.Name = "btnColor1";
            btnColor1.Size = new Size(100, 22);
            btnColor1.TabIndex = 4;
            btnColor1.Text = "Color1";
            btnColor1.TextAlign = ContentAlignment.MiddleLeft;
            btnColor1.Click += btnColor1_Click;
            //
            // btnColor2
            //
            btnColor2.Location = new Point(180, 34);
            btnColor2.Name = "btnColor2";
            btnColor2.Size = new Size(100, 22);
            btnColor2.TabIndex = 6;
            btnColor2.Text = "Color2";
            btnColor2.TextAlign = ContentAlignment.MiddleLeft;
            btnColor2.Click += btnColor1_Click;
            //
            // btnSwap
            //
            btnSwap.FlatStyle = FlatStyle.Flat;
            btnSwap.Location = new Point(115, 34);
            btnSwap.Name = "btnSwap";
            btnSwap.Size = new Size(58, 22);
            btnSwap.TabIndex = 5;
            btnSwap.Text = "Swap";
            btnSwap.Click += btnSwap_Click;
            //
            // cbOpaque
            //
            cbOpaque.Location = new Point(8, 4);
            cbOpaque.Name = "cbOpaque";
            cbOpaque.Size = new Size(64, 20);
            cbOpaque.TabIndex = 0;
            cbOpaque.Text = "Opaque";
            cbOpaque.CheckedChanged += cbOpaque_CheckedChanged;
            //
            // FillPickerForm
            //
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(294, 242);
            Controls.Add(cbOpaque);
            Controls.Add(btnSwap);
            Controls.Add(btnColor2);
            Controls.Add(btnColor1);
            Controls.Add(lbFills);
            Controls.Add(rbPattern);
            Controls.Add(rbGradient);
            Controls.Add(rbSimple);
            Font = new Font("Tahoma", 8f);
            MinimumSize = new Size(300, 248);
            Name = "FillPickerForm";
            ShowIcon = false;
            Load += FillPickerForm_Load;
            ResumeLayout(false);
        }

        public new DialogResult ShowDialog()
        {
            // Hides the base ShowDialog; after waiting, Simple mode clears both styles even if the
            // caller had set them.
            ShowAndWait();
            if (rbSimple.Checked)
            {
                _hatchStyle = ChartHatchStyle.None;
                _gradientStyle = ChartGradientStyle.None;
            }
            return DialogResult;
        }

        protected override bool CanClose
        {
            get
            {
                // The form cannot close while either color button reports it is pressed.
                return !btnColor1.IsPressed && !btnColor2.IsPressed;
            }
        }
        #endregion ** implementation

        #region ** event handlers
        void btnColor1_Click(object sender, EventArgs e)
        {
            // Shared by both color buttons: previews are rebuilt for the new colors before the
            // values are copied to the owner.
            UpdateImageList();
            FillEditorControl colorPicker = _owner as FillEditorControl;
            if (colorPicker == null)
                return;
            colorPicker.SolidColor = Color1;
            colorPicker.GradientColor = Color2;
            colorPicker.Opaque = Opaque;
            colorPicker.GradientStyle = GradientStyle;
            colorPicker.HatchStyle = HathcStyle;
            colorPicker.Invalidate();
        }

        void lbFills_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (_updating)
                return;
            // Ignores changes when the list is empty or the selection is cleared.
            if (lbFills.Items.Count <= 0 || lbFills.SelectedIndex < 0)
                return;
            // Only the style of the checked mode is kept; the other is reset to None.
            if (rbGradient.Checked)
            {
                _gradientStyle = (ChartGradientStyle)lbFills.SelectedItem;
            }
            else
            {
                _gradientStyle = ChartGradientStyle.None;
            }
            if (rbPattern.Checked)
            {
                _hatchStyle = (ChartHatchStyle)lbFills.SelectedItem;
            }
            else
            {
                _hatchStyle = ChartHatchStyle.None;
            }
            // Choosing a swatch closes the form at once.
            Close();
        }

        void FillPickerForm_Load(object sender, System.EventArgs e)
        {
            // Opaque state is applied first so the mode controls are enabled or disabled before a
            // mode is checked.
            cbOpaque_CheckedChanged(this, new System.EventArgs());
            // A gradient style takes precedence when both styles are set.
            if (_gradientStyle != ChartGradientStyle.None)
                rbGradient.Checked = true;
            else if (_hatchStyle != ChartHatchStyle.None)
                rbPattern.Checked = true;
            else
                rbSimple.Checked = true;
            UpdateImageList();
        }

        void rbSimple_CheckedChanged(object sender, System.EventArgs e)
        {
            RadioButton rb = sender as RadioButton;
            // Shared by all three radio buttons; the button being unchecked also raises the event
            // and is ignored.
            if (rb != null && rb.Checked)
            {
                // Simple is identified by its control name, so renaming rbSimple changes this
                // branch.
                if (rb.Name == "rbSimple")
                {
                    _gradientStyle = ChartGradientStyle.None;
                    _hatchStyle = ChartHatchStyle.None;
                }
                UpdateImageList();
            }
        }

        void btnSwap_Click(object sender, System.EventArgs e)
        {
            // Equal colors need no swap and no rebuild.
            if (Color1 == Color2)
                return;
            var color = Color1;
            Color1 = Color2;
            Color2 = color;
            UpdateImageList();
        }

        void cbOpaque_CheckedChanged(object sender, System.EventArgs e)
        {
            // Not opaque disables every fill control and hides the list; opaque re-enables them
            // and shows the list unless Simple is checked.
            if (cbOpaque.Checked)
            {
                rbSimple.Enabled = true;
                rbGradient.Enabled = true;
                rbPattern.Enabled = true;
                btnColor1.Enabled = true;
                if (!rbSimple.Checked) lbFills.Visible = true;
                btnColor2.Enabled = true;
                btnSwap.Enabled = true;
            }
            else
            {
                rbSimple.Enabled = false;
                rbGradient.Enabled = false;
                rbPattern.Enabled = false;
                btnColor1.Enabled = false;
                lbFills.Visible = false;
                btnColor2.Enabled = false;
                btnSwap.Enabled = false;
            }
        }
        #endregion ** event handlers
    }
}
