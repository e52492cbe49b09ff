/*
 * Edits a chart border's style, color, thickness and four corner radii in a drop-down dialog. The
 * constructor fills the style list; on load and after each style pick, UpdateVisibility sets which
 * controls are enabled and how the two rounding boxes are ticked, based on the style and the
 * current radii. Every value change invalidates btnSample, whose Paint handler builds a border
 * painter from the controls and draws the preview. Callers set the public properties, call
 * ShowDialog, then read them back.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using C1.Win.FlexReport.Chart;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
	internal class BorderPickerForm : DropDownDialog
	{
		private bool	_updating = false;
		private ColorButton btnColor;
		private DropDownEditor btnType;
		private System.Windows.Forms.NumericUpDown udThickness;
		private System.Windows.Forms.Label lblThickness;
		private System.Windows.Forms.NumericUpDown udR2;
		private System.Windows.Forms.NumericUpDown udR0;
		private System.Windows.Forms.NumericUpDown udR1;
		private System.Windows.Forms.NumericUpDown udR3;
		private System.Windows.Forms.Button btnSample;
		private System.Windows.Forms.CheckBox cbSameRounding;
		private System.Windows.Forms.CheckBox cbRounding;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		internal BorderPickerForm() : base()
		{
			InitializeComponent();
		}

		internal BorderPickerForm(System.Windows.Forms.Control owner) : base (owner)
		{
			InitializeComponent();
			C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(BorderPickerForm));
			Version ver = System.Environment.Version;
			// When running on runtime version 1.0, the form is made one font height shorter.
			if (ver.Major == 1 && ver.Minor == 0)
			{
				Size = new Size(Size.Width, Size.Height - this.FontHeight);
			}
			if (owner != null) PopupForm.AlignFormToControl(owner, this);

			// Every style except the enum's zero default is offered.
			foreach (ChartBorderStyle s in Enum.GetValues(typeof(ChartBorderStyle)))
			{
				if (s != default(ChartBorderStyle)) btnType.Items.Add(s);
			}

			ApplyBorderStyle();
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.udR2 = new System.Windows.Forms.NumericUpDown();
			this.btnColor = new ColorButton();
			this.btnType = new DropDownEditor();
			this.udThickness = new System.Windows.Forms.NumericUpDown();
			this.lblThickness = new System.Windows.Forms.Label();
			this.udR0 = new System.Windows.Forms.NumericUpDown();
			this.udR1 = new System.Windows.Forms.NumericUpDown();
			this.udR3 = new System.Windows.Forms.NumericUpDown();
			this.btnSample = new System.Windows.Forms.Button();
			this.cbSameRounding = new System.Windows.Forms.CheckBox();
			this.cbRounding = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.udR2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.udThickness)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.udR0)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.udR1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.udR3)).BeginInit();
			this.SuspendLayout();
			// 
			// udR2
			// 
			this.udR2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.udR2.Location = new System.Drawing.Point(173, 224);
			this.udR2.Maximum = new System.Decimal(new int[] {
																 20,
																 0,
																 0,
																 0});
			this.udR2.Name = "udR2";
			this.udR2.Size = new System.Drawing.Size(48, 21);
			this.udR2.TabIndex = 9;
			this.udR2.ValueChanged += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// btnColor
			// 
			this.btnColor.Location = new System.Drawing.Point(115, 121);
			this.btnColor.Name = "btnColor";
			this.btnColor.Size = new System.Drawing.Size(106, 24);
			this.btnColor.TabIndex = 2;
			this.btnColor.Text = "Color";
			this.btnColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btnColor.Click += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// btnType
			// 
			this.btnType.Location = new System.Drawing.Point(10, 121);
			this.btnType.Name = "btnType";
			this.btnType.Size = new System.Drawing.Size(96, 24);
			this.btnType.TabIndex = 1;
			this.btnType.Text = "Type";
			this.btnType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btnType.Value = null;
			this.btnType.Click += new System.EventHandler(this.btnType_Click);
			// 
			// udThickness
			// 
			this.udThickness.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.udThickness.Location = new System.Drawing.Point(115, 155);
			this.udThickness.Minimum = new System.Decimal(new int[] {
																			1,
																			0,
																			0,
																			0});
			this.udThickness.Name = "udThickness";
			this.udThickness.Size = new System.Drawing.Size(48, 21);
			this.udThickness.TabIndex = 4;
			this.udThickness.Value = new System.Decimal(new int[] {
																	  1,
																	  0,
																	  0,
																	  0});
			this.udThickness.ValueChanged += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// lblThickness
			// 
			this.lblThickness.Location = new System.Drawing.Point(10, 155);
			this.lblThickness.Name = "lblThickness";
			this.lblThickness.Size = new System.Drawing.Size(67, 22);
			this.lblThickness.TabIndex = 3;
			this.lblThickness.Text = "Thickness";
			this.lblThickness.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// udR0
			// 
			this.udR0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.udR0.Location = new System.Drawing.Point(115, 190);
			this.udR0.Maximum = new System.Decimal(new int[] {
																 20,
																 0,
																 0,
																 0});
			this.udR0.Name = "udR0";
			this.udR0.Size = new System.Drawing.Size(48, 21);
			this.udR0.TabIndex = 6;
			this.udR0.ValueChanged += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// udR1
			// 
			this.udR1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.udR1.Location = new System.Drawing.Point(173, 190);
			this.udR1.Maximum = new System.Decimal(new int[] {
																 20,
																 0,
																 0,
																 0});
			this.udR1.Name = "udR1";
			this.udR1.Size = new System.Drawing.Size(48, 21);
			this.udR1.TabIndex = 7;
			this.udR1.ValueChanged += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// udR3
			// 
			this.udR3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.udR3.Location = new System.Drawing.Point(115, 224);
			this.udR3.Maximum = new System.Decimal(new int[] {
																 20,
																 0,
																 0,
																 0});
			this.udR3.Name = "udR3";
			this.udR3.Size = new System.Drawing.Size(48, 21);
			this.udR3.TabIndex = 8;
			this.udR3.ValueChanged += new System.EventHandler(this.udThickness_ValueChanged);
			// 
			// btnSample
			// 
			this.btnSample.Location = new System.Drawing.Point(10, 9);
			this.btnSample.Name = "btnSample";
			this.btnSample.Size = new System.Drawing.Size(211, 103);
			this.btnSample.TabIndex = 0;
			this.btnSample.Text = "Sample border";
			this.btnSample.Click += new System.EventHandler(this.btnSample_Click);
			this.btnSample.Paint += new System.Windows.Forms.PaintEventHandler(this.btnSample_Paint);
			// 
			// cbSameRounding
			// 
			this.cbSameRounding.Location = new System.Drawing.Point(10, 250);
			this.cbSameRounding.Name = "cbSameRounding";
			this.cbSameRounding.Size = new System.Drawing.Size(216, 21);
			this.cbSameRounding.TabIndex = 10;
			this.cbSameRounding.Text = "Same rounding for all corners";
			this.cbSameRounding.CheckedChanged += new System.EventHandler(this.cbSameRounding_CheckedChanged);
			// 
			// cbRounding
			// 
			this.cbRounding.Location = new System.Drawing.Point(10, 190);
			this.cbRounding.Name = "cbRounding";
			this.cbRounding.Size = new System.Drawing.Size(96, 21);
			this.cbRounding.TabIndex = 5;
			this.cbRounding.Text = "Rounding";
			this.cbRounding.CheckedChanged += new System.EventHandler(this.cbRounding_CheckedChanged);
			// 
			// BorderPickerForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 14);
			this.ClientSize = new System.Drawing.Size(229, 276);
			this.Controls.Add(this.cbRounding);
			this.Controls.Add(this.cbSameRounding);
			this.Controls.Add(this.btnSample);
			this.Controls.Add(this.udR3);
			this.Controls.Add(this.udR1);
			this.Controls.Add(this.udR0);
			this.Controls.Add(this.lblThickness);
			this.Controls.Add(this.udThickness);
			this.Controls.Add(this.btnType);
			this.Controls.Add(this.btnColor);
			this.Controls.Add(this.udR2);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "BorderPickerForm";
			this.ShowIcon = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.Load += new System.EventHandler(this.BorderPickerForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.udR2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.udThickness)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.udR0)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.udR1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.udR3)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// A limit of zero or less keeps the existing maximum; for example SetLimits(0, 10) caps
		/// only the four radii, at 10, and leaves thickness alone.
		/// </summary>
		internal void SetLimits(double thicknessLimit, double roundingLimit)
		{
			if (thicknessLimit > 0)
				udThickness.Maximum = (decimal)thicknessLimit;
			if (roundingLimit > 0)
			{
				udR0.Maximum = (decimal)roundingLimit;
				udR1.Maximum = (decimal)roundingLimit;
				udR2.Maximum = (decimal)roundingLimit;
				udR3.Maximum = (decimal)roundingLimit;
			}
		}

		/// <summary>
		/// Clamps the value so assigning NumericUpDown.Value cannot throw for being out of range;
		/// with the radii's range of 0 to 20, 35 becomes 20 and -3 becomes 0.
		/// </summary>
		private int LimitUpDown(NumericUpDown udc, int value)
		{
			if (value < udc.Minimum)
				value = (int)udc.Minimum;
			else if (value > udc.Maximum)
				value = (int)udc.Maximum;
			return value;
		}

		public ChartBorderStyle BorderStyle
		{
			// btnType.Value starts null, so BorderStyle must be assigned before this is read or
			// the form loads.
			get { return (ChartBorderStyle)btnType.Value; }
			set { btnType.Value = value; }
		}

		public Color Color
		{
			get { return btnColor.SelectedColor; }
			set { btnColor.SelectedColor = value; }
		}

		public int Thickness
		{
			get { return (int)udThickness.Value; }
			set { udThickness.Value = LimitUpDown(udThickness, value); }
		}

		public int R0
		{
			get { return (int)udR0.Value; }
			set { udR0.Value = LimitUpDown(udR0, value); }
		}

		public int R1
		{
			// While same rounding is checked, R0 is reported for every corner, whatever the hidden
			// up-downs hold.
			get { return cbSameRounding.Checked ? (int)udR0.Value : (int)udR1.Value; }
			set { udR1.Value = LimitUpDown(udR1, value); }
		}

		public int R2
		{
			get { return cbSameRounding.Checked ? (int)udR0.Value : (int)udR2.Value; }
			set { udR2.Value = LimitUpDown(udR2, value); }
		}

		public int R3
		{
			get { return cbSameRounding.Checked ? (int)udR0.Value : (int)udR3.Value; }
			set { udR3.Value = LimitUpDown(udR3, value); }
		}

		new public DialogResult ShowDialog()
		{
			// Hides the Form method so the dialog runs through the base class's ShowAndWait.
			return ShowAndWait();
		}

		private void BorderPickerForm_Load(object sender, System.EventArgs e)
		{
			btnType.Text = btnType.Value.ToString();
			UpdateSampleText();

			UpdateVisibility();
		}

		protected override bool CanClose
		{
			// Reports that the dialog cannot close while the color or type drop-down button is
			// pressed.
			get { return !(btnColor.IsPressed || ((ComboButton)btnType).IsPressed); }
		}

		private void UpdateVisibility()
		{
			ChartBorderStyle bs = (ChartBorderStyle)btnType.Value;
			// Raised, sunken, no and empty borders take no color.
			if (bs == ChartBorderStyle.SunkenIn || bs == ChartBorderStyle.RaisedOut || 
				bs == ChartBorderStyle.None || bs == ChartBorderStyle.Empty)
				btnColor.Enabled = false;
			else btnColor.Enabled = true;

			udThickness.Enabled = (bs != ChartBorderStyle.None);
			lblThickness.Enabled = udThickness.Enabled;

			if (bs != ChartBorderStyle.None)
			{
				cbRounding.Enabled = true;
				cbSameRounding.Enabled = true;

				// Equal radii mean either no rounding (all zero) or uniform rounding with only
				// udR0 editable. For example, 4,4,4,4 ticks both boxes and enables udR0 alone,
				// while 4,0,4,4 enables all four.
				if (udR0.Value == udR1.Value && udR1.Value == udR2.Value && udR2.Value == udR3.Value)
				{
					if (udR0.Value == 0)
					{
						cbRounding.Checked = false;
						cbSameRounding.Checked = true;
						cbSameRounding.Enabled = false;
						udR0.Enabled = false;
						udR1.Enabled = false;
						udR2.Enabled = false;
						udR3.Enabled = false;
					}
					else
					{
						cbRounding.Checked = true;
						cbSameRounding.Checked = true;
						udR0.Enabled = true;
						udR1.Enabled = false;
						udR2.Enabled = false;
						udR3.Enabled = false;
					}
				}
				else
				{
					cbSameRounding.Checked = false;
					cbRounding.Checked = true;
					udR0.Enabled = true;
					udR1.Enabled = true;
					udR2.Enabled = true;
					udR3.Enabled = true;
				}
			}
			else
			{
				cbRounding.Enabled = false;
				cbSameRounding.Enabled = false;
				udR0.Enabled = false;
				udR1.Enabled = false;
				udR2.Enabled = false;
				udR3.Enabled = false;
			}
		}

		private void btnType_Click(object sender, EventArgs e)
		{
			btnType.Text = btnType.Value.ToString();
			UpdateVisibility();
			UpdateSampleText();
			btnSample.Invalidate();
		}

		private void udThickness_ValueChanged(object sender, System.EventArgs e)
		{
			// Writing udR1 to udR3 raises this handler again; the flag stops that re-entry.
			// btnColor.Click is also routed here so a color change repaints the sample.
			if (_updating) return;
			_updating = true;

			btnSample.Invalidate();
			if (cbSameRounding.Checked)
			{
				// Copies udR0 into the other radii so the hidden corners match the one editable
				// radius.
				udR3.Value = udR2.Value = udR1.Value = udR0.Value;
			}

			_updating = false;
		}

		private void btnSample_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Nothing is drawn until a style has been assigned.
			if (btnType.Value is ChartBorderStyle)
			{
				BorderPainter ca;
				if (cbRounding.Checked)
				{
					int r0,r1,r2,r3;
					if (cbSameRounding.Checked)
					{
						int rr = (int)udR0.Value;
						r0 = r1 = r2 = r3 = rr;
					}
					else
					{
						r0 = (int)udR0.Value;
						r1 = (int)udR1.Value;
						r2 = (int)udR2.Value;
						r3 = (int)udR3.Value;
					}

					ca = BorderPainterFactory.CreateRounded((ChartBorderStyle)btnType.Value, btnColor.SelectedColor, (int)udThickness.Value, r0, r1, r2, r3);
				}
				else
				{
					ca = BorderPainterFactory.Create((ChartBorderStyle)btnType.Value, btnColor.SelectedColor, (int)udThickness.Value);
				}

				Rectangle rc = btnSample.ClientRectangle;
				// Leaves an 8-pixel margin inside the button so the border is not drawn over its
				// edge.
				rc.Inflate(-8, -8);
				ca.Draw(e.Graphics, rc);
				// A new painter is built for each paint and disposed right after drawing.
				ca.Dispose();
			}
		}

		private void btnSample_Click(object sender, EventArgs e)
		{
			// Clicking the preview closes the picker.
			Close();
		}

		private void cbRounding_CheckedChanged(object sender, EventArgs e)
		{
			if (!cbRounding.Checked)
			{
				// Unticking rounding zeroes all radii, so UpdateVisibility later sees them as
				// equal at zero and keeps rounding off.
				udR0.Value = udR1.Value = udR2.Value = udR3.Value = 0;
			}

			cbSameRounding.Enabled = cbRounding.Checked;
			udR0.Enabled = cbRounding.Checked;
			// The three extra radii are editable only with rounding on and same rounding off.
			bool enableFour = cbRounding.Checked && !cbSameRounding.Checked;
			udR1.Enabled = enableFour;
			udR2.Enabled = enableFour;
			udR3.Enabled = enableFour;

			btnSample.Invalidate();
		}

		private void cbSameRounding_CheckedChanged(object sender, EventArgs e)
		{
			bool enableFour = cbRounding.Checked && !cbSameRounding.Checked;
			udR1.Enabled = enableFour;
			udR2.Enabled = enableFour;
			udR3.Enabled = enableFour;

			if (cbSameRounding.Checked)
			{
				// Ticking same rounding makes the stored radii match R0, so R1 to R3 agree whether
				// or not the box stays ticked.
				udR1.Value = udR0.Value;
				udR2.Value = udR0.Value;
				udR3.Value = udR0.Value;
			}
		}

		private void UpdateSampleText()
		{
			// The preview caption names the no-border and empty-border cases, which have no
			// visible frame.
			if (BorderStyle == ChartBorderStyle.None)
				btnSample.Text = "No border";
			else if (BorderStyle == ChartBorderStyle.Empty)
				btnSample.Text = "Empty border";
			else
				btnSample.Text = "Sample border";
		}
	}
}
