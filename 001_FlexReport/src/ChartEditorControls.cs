/*
 * Editor controls for the report designer's chart pages. They cover a list view that paints its
 * selected row itself, twip and pixel conversion, gradient and border sample painting, drop-down
 * buttons for line, symbol and fill styles, and two property pages for chart data. The style
 * buttons share one pattern: mark the button pressed, open a modal picker seeded from the current
 * values, copy the picker's values back, then raise Click. The two pages follow their base page's
 * cycle. InternalUpdateUI copies the model into the controls, and each editor's change event leads
 * to InternalApplyChanges, which writes values back into the chart objects.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;

/// <summary>
/// A flat list of nodes (a tree without levels) with a selected index; the selected node is drawn
/// in SelectedNodeColor with a SelectedNodeBorderColor frame.
/// </summary>
internal class ChartTreeView : TreeView
{
	public ChartTreeView()
	{
		// Only the text part is owner drawn, and OnDrawNode hands every unselected node back to
		// default drawing.
		DrawMode = TreeViewDrawMode.OwnerDrawText;
	}

	public Color SelectedNodeColor { get; set; } = SystemColors.Highlight;
	public Color SelectedNodeBorderColor { get; set; } = SystemColors.Highlight;

	/// <summary>Index of the selected node, -1 when none; the node a panel shows first.</summary>
	[DefaultValue(-1)]
	public int DefaultNode
	{
		get { return SelectedNode == null ? -1 : SelectedNode.Index; }
		// An index outside 0..Count-1, including -1, clears the selection instead of throwing.
		set { SelectedNode = value >= 0 && value < Nodes.Count ? Nodes[value] : null; }
	}

	public int Count
	{
		get { return Nodes.Count; }
	}

	protected override void OnDrawNode(DrawTreeNodeEventArgs e)
	{
		if ((e.State & TreeNodeStates.Selected) == 0)
		{
			e.DrawDefault = true;
			return;
		}
		// The highlight runs to the right edge of the client area even for short captions, and the
		// height is one pixel less so the frame's bottom line stays inside the node's bounds.
		var rc = new Rectangle(e.Bounds.X, e.Bounds.Y, Math.Max(e.Bounds.Width, ClientSize.Width - e.Bounds.X - 1), e.Bounds.Height - 1);
		using (var b = new SolidBrush(SelectedNodeColor))
			e.Graphics.FillRectangle(b, rc);
		using (var p = new Pen(SelectedNodeBorderColor))
			e.Graphics.DrawRectangle(p, rc);
		// Selected text is always drawn in the system highlight text colour, whatever
		// SelectedNodeColor is, so a light custom colour can make it hard to read.
		TextRenderer.DrawText(e.Graphics, e.Node.Text, Font, rc, SystemColors.HighlightText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
	}
}

/// <summary>Conversions and brushes for the chart style editors. Chart widths are in twips, editors show pixels.</summary>
internal static class FillBrushFactory
{
	/// <summary>
	/// Fixed at 15 twips per pixel, which is 1440 twips per inch at 96 pixels per inch, whatever
	/// the screen's real DPI.
	/// </summary>
	private const float TwipsPerPixel = 15f;

	/// <summary>A width in twips as whole pixels.</summary>
	public static int ToUnitInfo(float twips)
	{
		// Math.Round rounds halves to even, so 22.5 twips (1.5 px) gives 2 but 37.5 twips (2.5 px)
		// also gives 2; 20 twips gives 1.
		return (int)Math.Round(twips / TwipsPerPixel);
	}

	/// <summary>A width in pixels as twips.</summary>
	public static float ToFloat(int pixels)
	{
		// The reverse of ToUnitInfo, but a round trip only restores twip values that are multiples
		// of 15: 20 twips becomes 1 pixel and then 15 twips.
		return pixels * TwipsPerPixel;
	}

	/// <summary>A gradient brush over rc from c1 to c2, or null for ChartGradientStyle.None.</summary>
	public static Brush CreateGradientBrush(Color c1, Color c2, Rectangle rc, ChartGradientStyle style)
	{
		// A zero or negative size returns null before any gradient brush is built on an empty
		// rectangle. Callers then fall back to another brush, as FillEditorControl.OnPaint does.
		if (rc.Width <= 0 || rc.Height <= 0)
			return null;
		switch (style)
		{
			case ChartGradientStyle.Horizontal:
				return new LinearGradientBrush(rc, c1, c2, LinearGradientMode.Horizontal);
			case ChartGradientStyle.Vertical:
				return new LinearGradientBrush(rc, c1, c2, LinearGradientMode.Vertical);
			case ChartGradientStyle.DiagonalForward:
				return new LinearGradientBrush(rc, c1, c2, LinearGradientMode.ForwardDiagonal);
			case ChartGradientStyle.DiagonalBackward:
				return new LinearGradientBrush(rc, c1, c2, LinearGradientMode.BackwardDiagonal);
			case ChartGradientStyle.Radial:
				// The radial brush fills an ellipse inscribed in rc, with c1 at the centre fading
				// to c2 at the edge. Corners outside the ellipse are not painted by it.
				var path = new GraphicsPath();
				path.AddEllipse(rc);
				return new PathGradientBrush(path) { CenterColor = c1, SurroundColors = new[] { c2 } };
			// ChartGradientStyle.None and any other value give null, which callers read as "no
			// gradient". Any brush returned belongs to the caller, who must dispose it.
			default:
				return null;
		}
	}
}

/// <summary>Draws a chart border sample.</summary>
internal class BorderPainter : IDisposable
{
	/// <summary>
	/// Fixed at construction; Draw switches on it to choose between no border, a 3D system border
	/// and a pen-drawn outline.
	/// </summary>
	private readonly ChartBorderStyle _style;
	private readonly Pen _pen;
	/// <summary>
	/// Four corner radii in pixels, clockwise from the top left; null means square corners.
	/// </summary>
	private readonly int[] _radii;

	public BorderPainter(ChartBorderStyle style, Color color, int thickness, int[] radii)
	{
		_style = style;
		_radii = radii;
		// Thickness is raised to at least 1, so 0 still draws a one-pixel line for the pen-drawn
		// styles.
		_pen = new Pen(color, Math.Max(1, thickness));
		// For Double, the compound array splits the pen width into two bands (0 to 0.35 and 0.65
		// to 1) with a gap between them.
		if (style == ChartBorderStyle.Dashed) _pen.DashStyle = DashStyle.Dash;
		else if (style == ChartBorderStyle.Dotted) _pen.DashStyle = DashStyle.Dot;
		else if (style == ChartBorderStyle.Double) _pen.CompoundArray = new[] { 0f, 0.35f, 0.65f, 1f };
	}

	public void Draw(Graphics g, Rectangle rc)
	{
		switch (_style)
		{
			// These styles draw nothing, and the 3D styles below ignore the pen, thickness and
			// radii.
			case ChartBorderStyle.Empty:
			case ChartBorderStyle.None:
				return;
			case ChartBorderStyle.RaisedOut:
				ControlPaint.DrawBorder3D(g, rc, Border3DStyle.Raised);
				return;
			case ChartBorderStyle.SunkenIn:
				ControlPaint.DrawBorder3D(g, rc, Border3DStyle.Sunken);
				return;
		}
		if (_radii == null)
		{
			g.DrawRectangle(_pen, rc);
			return;
		}
		using (var path = new GraphicsPath())
		{
			// Each corner adds a 90-degree arc in a 2r by 2r box anchored at that corner. A zero
			// radius adds a single-point line instead, so the figure still passes through the
			// square corner.
			Action<int, int, int, float> arc = (x, y, r, start) =>
			{
				if (r > 0) path.AddArc(x, y, 2 * r, 2 * r, start, 90);
				else path.AddLine(x, y, x, y);
			};
			arc(rc.Left, rc.Top, _radii[0], 180);
			// Example: rc = (0, 0, 100, 50) with radius 10 puts the top-right arc box at x = 80, y
			// = 0, size 20. It sweeps from 270 to 360 degrees, and AddArc joins it to the top-left
			// arc with a straight edge.
			arc(rc.Right - 2 * _radii[1], rc.Top, _radii[1], 270);
			arc(rc.Right - 2 * _radii[2], rc.Bottom - 2 * _radii[2], _radii[2], 0);
			arc(rc.Left, rc.Bottom - 2 * _radii[3], _radii[3], 90);
			// Closing the figure draws the left edge back from the bottom-left arc to the first
			// arc.
			path.CloseFigure();
			g.DrawPath(_pen, path);
		}
	}

	/// <summary>
	/// Only the pen is owned here; the Graphics passed to Draw stays the caller's.
	/// </summary>
	public void Dispose()
	{
		_pen.Dispose();
	}
}

internal static class BorderPainterFactory
{
	/// <summary>
	/// With no radii, Draw outlines a plain rectangle. The caller owns the painter and must dispose
	/// it.
	/// </summary>
	public static BorderPainter Create(ChartBorderStyle style, Color color, int thickness)
	{
		return new BorderPainter(style, color, thickness, null);
	}

	/// <summary>Corners clockwise from the top left.</summary>
	public static BorderPainter CreateRounded(ChartBorderStyle style, Color color, int thickness, int r0, int r1, int r2, int r3)
	{
		return new BorderPainter(style, color, thickness, new[] { r0, r1, r2, r3 });
	}
}

/// <summary>
/// A small drop-down with a colour, a choice from a list and a width, used by the line and symbol
/// buttons. The values are read back after it closes.
/// </summary>
internal class StylePickerForm : DropDownDialog
{
	/// <summary>
	/// The three editors are added to Controls in the reverse of this field order, and each docks
	/// to the top.
	/// </summary>
	private readonly ColorButton _color = new ColorButton { Text = "Color", Dock = DockStyle.Top, Height = 30 };
	private readonly ComboBox _choice = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
	private readonly NumericUpDown _width = new NumericUpDown { Minimum = 0, Maximum = 50, Dock = DockStyle.Top };

	public StylePickerForm(Control owner, Array choices) : base(owner)
	{
		foreach (var c in choices)
			_choice.Items.Add(c);
		Controls.Add(_width);
		Controls.Add(_choice);
		Controls.Add(_color);
		// The pop-up is at least 160 pixels wide, or as wide as the owning button if that is
		// wider; the height is fixed at 80.
		ClientSize = new Size(Math.Max(160, owner.Width), 80);
		PopupForm.AlignFormToControl(owner, this);
	}

	public Color Color { get { return _color.SelectedColor; } set { _color.SelectedColor = value; } }
	public object Choice { get { return _choice.SelectedItem; } set { _choice.SelectedItem = value; } }
	/// <summary>
	/// The setter clamps to the spinner's 0 to 50 range, so 70 becomes 50 instead of throwing; the
	/// getter casts the decimal value to int.
	/// </summary>
	public int Value { get { return (int)_width.Value; } set { _width.Value = Math.Max(_width.Minimum, Math.Min(_width.Maximum, value)); } }

	/// <summary>Stays open while the colour picker is open.</summary>
	protected override bool CanClose
	{
		get { return !_color.IsPressed; }
	}

	/// <summary>
	/// Declared with new, so it hides the base method. A call through a DropDownDialog reference
	/// does not reach it.
	/// </summary>
	public new DialogResult ShowDialog()
	{
		return ShowAndWait();
	}
}

/// <summary>A button that shows a line style (pattern, colour, width) and edits it in a drop-down.</summary>
internal class LineStyleButton : ComboButton
{
	/// <summary>
	/// _color is the fallback colour; _lineColor starts empty, so the fallback is drawn until a
	/// colour is picked.
	/// </summary>
	private Color _color = Color.Black, _lineColor;
	private C1.Win.C1Chart.LinePatternEnum _dashStyle = C1.Win.C1Chart.LinePatternEnum.Solid;
	private int _lineWidth = 1;

	/// <summary>The colour used while the line has none of its own.</summary>
	public Color Color { get { return _color; } set { _color = value; Invalidate(); } }
	public C1.Win.C1Chart.LinePatternEnum DashStyle { get { return _dashStyle; } set { _dashStyle = value; Invalidate(); } }
	public Color LineColor { get { return _lineColor; } set { _lineColor = value; Invalidate(); } }
	/// <summary>Width in pixels.</summary>
	public int LineWidth { get { return _lineWidth; } set { _lineWidth = value; Invalidate(); } }

	/// <summary>The colour drawn: the line's own, or the default colour.</summary>
	public Color CurrentLineColor
	{
		// A fully transparent colour counts as unset, the same as Color.Empty.
		get { return LineColor.IsEmpty || LineColor.A == 0 ? Color : LineColor; }
	}

	protected override void OnPaint(PaintEventArgs e)
	{
		base.OnPaint(e);
		// A pattern of None draws only the base button, with no sample line.
		if (DashStyle == C1.Win.C1Chart.LinePatternEnum.None)
			return;
		int y = ClientRectangle.Height / 2;
		using (var pen = new Pen(CurrentLineColor, Math.Max(1, LineWidth)))
		{
			if (DashStyle != C1.Win.C1Chart.LinePatternEnum.Solid)
				pen.DashStyle = (DashStyle)Math.Min((int)DashStyle - 1, 4);
			// The sample sits at mid-height in a band from 90 to 25 pixels from the right edge; a
			// button 200 wide draws it from x = 110 to x = 175.
			e.Graphics.DrawLine(pen, ClientRectangle.Right - 90, y, ClientRectangle.Right - 25, y);
		}
	}

	protected override void OnClick(EventArgs e)
	{
		// IsPressed stays set while the modal picker is open, so the button draws pressed until
		// the values are copied back.
		IsPressed = true;
		// The picker starts from CurrentLineColor, not LineColor. After any edit the fallback
		// colour becomes the line's own colour.
		var picker = new StylePickerForm(this, Enum.GetValues(typeof(C1.Win.C1Chart.LinePatternEnum))) { Color = CurrentLineColor, Choice = DashStyle, Value = LineWidth };
		picker.ShowDialog();
		LineColor = picker.Color;
		// A null choice, meaning nothing selected in the list, keeps the current pattern.
		if (picker.Choice != null)
			DashStyle = (C1.Win.C1Chart.LinePatternEnum)picker.Choice;
		LineWidth = picker.Value;
		// Click is raised only after all three values are written, so handlers read the edited
		// style.
		base.OnClick(e);
		IsPressed = false;
	}
}

/// <summary>A button that shows a symbol style (shape, colour, size, outline) and edits it in a drop-down.</summary>
internal class SymbolStyleButton : ComboButton
{
	private Color _color = Color.Black, _symbolColor, _lineColor;
	/// <summary>
	/// The outline width defaults to 0, so no outline is drawn until one is chosen.
	/// </summary>
	private int _symbolSize = 5, _lineWidth;
	private ChartSymbolShape _shape;

	/// <summary>The colour used while the symbol has none of its own.</summary>
	public Color Color { get { return _color; } set { _color = value; Invalidate(); } }
	public Color SymbolColor { get { return _symbolColor; } set { _symbolColor = value; Invalidate(); } }
	/// <summary>Size in pixels.</summary>
	public int SymbolSize { get { return _symbolSize; } set { _symbolSize = value; Invalidate(); } }
	/// <summary>The shape; the caption names it.</summary>
	public ChartSymbolShape SymbolShape
	{
		get { return _shape; }
		// Only the caption changes here; None is shown as a fixed caption rather than its enum
		// name.
		set { _shape = value; Text = value == ChartSymbolShape.None ? "No symbol" : value.ToString(); }
	}
	/// <summary>Outline colour.</summary>
	public Color LineColor { get { return _lineColor; } set { _lineColor = value; Invalidate(); } }
	/// <summary>Outline width in pixels.</summary>
	public int LineWidth { get { return _lineWidth; } set { _lineWidth = value; Invalidate(); } }

	protected override void OnPaint(PaintEventArgs e)
	{
		base.OnPaint(e);
		if (SymbolShape == ChartSymbolShape.None)
			return;
		// The sample is always at least 3 pixels and at most the button height minus 8: a 24-pixel
		// button with size 20 draws a 16-pixel square.
		int s = Math.Max(3, Math.Min(SymbolSize, ClientRectangle.Height - 8));
		// Every shape is shown as a filled square 60 pixels from the right edge, centred
		// vertically.
		var rc = new Rectangle(ClientRectangle.Right - 60, (ClientRectangle.Height - s) / 2, s, s);
		var fill = SymbolColor.IsEmpty || SymbolColor.A == 0 ? Color : SymbolColor;
		using (var b = new SolidBrush(fill))
			e.Graphics.FillRectangle(b, rc);
		// The outline is drawn only for a positive width, because a Pen needs a width above zero
		// to show.
		if (LineWidth > 0)
			using (var p = new Pen(LineColor, LineWidth))
				e.Graphics.DrawRectangle(p, rc);
	}

	protected override void OnClick(EventArgs e)
	{
		IsPressed = true;
		// The picker's spinner is limited to 0 to 50, so a larger SymbolSize comes back as 50
		// after the picker closes.
		var picker = new StylePickerForm(this, Enum.GetValues(typeof(ChartSymbolShape))) { Color = SymbolColor, Choice = SymbolShape, Value = SymbolSize };
		picker.ShowDialog();
		SymbolColor = picker.Color;
		if (picker.Choice != null)
			SymbolShape = (ChartSymbolShape)picker.Choice;
		SymbolSize = picker.Value;
		base.OnClick(e);
		IsPressed = false;
	}
}

/// <summary>
/// A button that shows a fill (solid colour, gradient or hatch) and edits it with the
/// <see cref="FillPickerForm"/>; Style loads a chart style's fill and Update writes it back.
/// </summary>
internal class FillEditorControl : ComboButton
{
	/// <summary>The colour used while the fill has none of its own.</summary>
	public Color Color { get; set; } = Color.Black;
	/// <summary>The fill being edited, when it is a series fill.</summary>
	public ChartFillStyle FillStyle { get; set; }
	/// <summary>
	/// SolidColor to Opaque are auto-properties, so setting them does not repaint; OnClick and the
	/// Style setter call Invalidate themselves.
	/// </summary>
	public Color SolidColor { get; set; }
	public Color GradientColor { get; set; }
	public ChartGradientStyle GradientStyle { get; set; }
	public ChartHatchStyle HatchStyle { get; set; } = ChartHatchStyle.None;
	public bool Opaque { get; set; } = true;

	/// <summary>Loads the fill of a chart style.</summary>
	public ChartStyle Style
	{
		set
		{
			SolidColor = value.BackColor;
			GradientColor = value.BackColor2;
			GradientStyle = value.GradientStyle;
			HatchStyle = value.HatchStyle;
			Opaque = value.Opaque;
			Invalidate();
		}
	}

	/// <summary>Writes the fill into a chart style.</summary>
	public void Update(ChartStyle style)
	{
		// Copies the same five values the Style setter reads, so loading and writing back a style
		// round-trips the fill.
		style.BackColor = SolidColor;
		style.BackColor2 = GradientColor;
		style.GradientStyle = GradientStyle;
		style.HatchStyle = HatchStyle;
		style.Opaque = Opaque;
	}

	protected override void OnPaint(PaintEventArgs e)
	{
		base.OnPaint(e);
		// The sample swatch is 55 pixels wide, starts 80 pixels from the right, and is inset 5
		// pixels top and bottom.
		var rc = new Rectangle(ClientRectangle.Right - 80, ClientRectangle.Top + 5, 55, ClientRectangle.Height - 10);
		var c1 = SolidColor.IsEmpty || SolidColor.A == 0 ? Color : SolidColor;
		// A gradient comes first, a hatch only when there is no gradient brush, and a solid fill
		// otherwise. An empty or fully transparent SolidColor falls back to Color.
		Brush b = FillBrushFactory.CreateGradientBrush(c1, GradientColor, rc, GradientStyle);
		if (b == null && HatchStyle != ChartHatchStyle.None)
			b = new HatchBrush((HatchStyle)HatchStyle, GradientColor, c1);
		if (b == null)
			b = new SolidBrush(c1);
		// Whichever brush was chosen is disposed here, including the ones from FillBrushFactory.
		using (b)
			e.Graphics.FillRectangle(b, rc);
	}

	protected override void OnClick(EventArgs e)
	{
		IsPressed = true;
		// DefColor passes the fallback colour, so the picker can show what an unset colour looks
		// like.
		var picker = new FillPickerForm(this)
		{
			DefColor = Color,
			Color1 = SolidColor,
			Color2 = GradientColor,
			GradientStyle = GradientStyle,
			HathcStyle = HatchStyle,
			Opaque = Opaque,
		};
		picker.ShowDialog();
		SolidColor = picker.Color1;
		GradientColor = picker.Color2;
		GradientStyle = picker.GradientStyle;
		HatchStyle = picker.HathcStyle;
		Opaque = picker.Opaque;
		// Needed because the property setters above do not repaint.
		Invalidate();
		base.OnClick(e);
		IsPressed = false;
	}
}

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
	/// <summary>Edits one data group: name, group, sort and label expressions and the sort order.</summary>
	internal class ChartDataGroupEditorControl : ChartPageBase
	{
		private ChartDataGroup _group;
		private readonly TextBox txtName = new TextBox();
		private readonly ExpressionEditorControl expGroupBy = new ExpressionEditorControl();
		private readonly ExpressionEditorControl expSortBy = new ExpressionEditorControl();
		private readonly ExpressionEditorControl expLabelBy = new ExpressionEditorControl();
		private readonly ComboBox cmbSortType = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };

		public ChartDataGroupEditorControl()
		{
			// The rows are anchored to this width (10 pixels spare on the right) before the page sizes the editor.
			Size = new Size(420, 260);
			// Captured by the row lambda: each call puts its label at y and the editor 15 pixels
			// lower, then moves down 50. The five rows start at 10, 60, 110, 160 and 210, so the
			// last editor sits at 225 inside the 260-pixel height.
			int y = 10;
			Action<string, Control> row = (caption, editor) =>
			{
				Controls.Add(new Label { Text = caption, Location = new Point(8, y), AutoSize = true });
				editor.Location = new Point(10, y + 15);
				editor.Width = 400;
				editor.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
				Controls.Add(editor);
				y += 50;
			};
			row("Name:", txtName);
			row("Group By:", expGroupBy);
			row("Sort By:", expSortBy);
			row("Sort Type:", cmbSortType);
			row("Label By:", expLabelBy);
			// The item index is cast straight to ChartSortType, so these four items must stay in
			// that enum's value order.
			cmbSortType.Items.AddRange(new object[]
			{
				Strings.FieldDesigners.ChartField.DataGroupEditor.Combobox_InAscendingOrder,
				Strings.FieldDesigners.ChartField.DataGroupEditor.Combobox_InDescendingOrder,
				Strings.FieldDesigners.ChartField.DataGroupEditor.Combobox_InOriginalOrder,
				Strings.FieldDesigners.ChartField.DataGroupEditor.Combobox_DoesNotSort,
			});
			// Text and expression editors apply on Validating, when focus leaves them; the sort
			// combo applies on every selection change. InternalApplyChanges tells them apart by
			// sender.
			txtName.Validating += OnEditorChanged;
			expGroupBy.Validating += OnEditorChanged;
			expSortBy.Validating += OnEditorChanged;
			expLabelBy.Validating += OnEditorChanged;
			cmbSortType.SelectedIndexChanged += OnEditorChanged;
		}

		/// <summary>Raised when the group's name changes (the list shows names).</summary>
		public event EventHandler GroupNameChanged;

		public override void Init(IServiceProvider provider)
		{
			base.Init(provider);
			expGroupBy.Init(provider);
			expSortBy.Init(provider);
			expLabelBy.Init(provider);
			// Tooltips are set only when the base page supplies a tooltip component.
			if (Tooltips != null)
			{
				Tooltips.SetToolTip(txtName, Strings.FieldDesigners.ChartField.DataGroupEditor.ToolTip_TextName);
				Tooltips.SetToolTip(expGroupBy, Strings.FieldDesigners.ChartField.DataGroupEditor.ToolTip_ExpressionGroupBy);
				Tooltips.SetToolTip(expSortBy, Strings.FieldDesigners.ChartField.DataGroupEditor.ToolTip_ExpressionSortBy);
				Tooltips.SetToolTip(expLabelBy, Strings.FieldDesigners.ChartField.DataGroupEditor.ToolTip_ExpressionLabelBy);
				Tooltips.SetToolTip(cmbSortType, Strings.FieldDesigners.ChartField.DataGroupEditor.ToolTip_ComboboxSortType);
			}
		}

		/// <summary>Shows a group; null disables the editor.</summary>
		public void SetGroup(ChartDataGroup group)
		{
			_group = group;
			// Refreshes the controls without reloading data, so switching groups in the list only
			// repaints this editor.
			RefreshUI(false);
		}

		protected override void InternalUpdateUI(bool refreshData)
		{
			base.InternalUpdateUI(refreshData);
			Enabled = _group != null;
			// With no group, every field is cleared and the combo shows no selection, besides
			// disabling the whole editor.
			txtName.Text = _group == null ? string.Empty : _group.Name;
			expGroupBy.Expression = _group == null ? string.Empty : _group.GroupExpression;
			expSortBy.Expression = _group == null ? string.Empty : _group.SortExpression;
			expLabelBy.Expression = _group == null ? string.Empty : _group.LabelExpression;
			cmbSortType.SelectedIndex = _group == null ? -1 : (int)_group.SortType;
		}

		protected override void InternalApplyChanges(object sender)
		{
			base.InternalApplyChanges(sender);
			if (_group == null)
				return;
			// Only the field that raised the change is written. The name is written only when it
			// differs, so leaving the box unchanged raises no event.
			if (sender == txtName && _group.Name != txtName.Text)
			{
				_group.Name = txtName.Text;
				// Raised after the assignment, so listeners read the new name.
				GroupNameChanged?.Invoke(this, EventArgs.Empty);
			}
			else if (sender == expGroupBy)
				_group.GroupExpression = expGroupBy.Expression;
			else if (sender == expSortBy)
				_group.SortExpression = expSortBy.Expression;
			else if (sender == expLabelBy)
				_group.LabelExpression = expLabelBy.Expression;
			else if (sender == cmbSortType && cmbSortType.SelectedIndex >= 0)
				_group.SortType = (ChartSortType)cmbSortType.SelectedIndex;
		}
	}

	/// <summary>
	/// General data settings of one chart group: 0 and 1 are the 2D groups (one point per record,
	/// colours by category, stacked, 100%), 2 is the 3D group (its data layout).
	/// </summary>
	internal class ChartDataGeneralPage : ChartPageBase
	{
		/// <summary>
		/// 0 and 1 select the 2D groups; any other value makes Group2D null and shows the 3D layout
		/// combo.
		/// </summary>
		private readonly int _groupID;
		private readonly CheckBox chkForEach = new CheckBox { Text = "One point for each record", AutoSize = true };
		private readonly CheckBox chkColorByCategory = new CheckBox { Text = "Color by category", AutoSize = true };
		private readonly CheckBox chkStacked = new CheckBox { Text = "Stacked", AutoSize = true };
		private readonly CheckBox chk100Percent = new CheckBox { Text = "100%", AutoSize = true };
		private readonly ComboBox cmbLayout = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 200 };

		public ChartDataGeneralPage(int groupID)
		{
			_groupID = groupID;
			int y = 10;
			foreach (Control c in new Control[] { chkForEach, chkColorByCategory, chkStacked, chk100Percent, cmbLayout })
			{
				c.Location = new Point(10, y);
				Controls.Add(c);
				// The five controls sit 26 pixels apart from y = 10. The layout combo lands at 114
				// and is shown only when the check boxes are hidden.
				y += 26;
			}
			// The combo index is later cast to Chart3DDataLayout, so each position must equal the
			// enum value of the name shown there.
			foreach (var l in Enum.GetNames(typeof(Chart3DDataLayout)))
				cmbLayout.Items.Add(l);
			chkForEach.CheckedChanged += OnEditorChanged;
			chkColorByCategory.CheckedChanged += OnEditorChanged;
			chkStacked.CheckedChanged += OnEditorChanged;
			chk100Percent.CheckedChanged += OnEditorChanged;
			cmbLayout.SelectedIndexChanged += OnEditorChanged;
		}

		private Chart2DGroup Group2D
		{
			// Read on every update and apply, so the page always works on the chart's current
			// group objects.
			get { return _groupID == 0 ? TargetChart.ChartGroups2D.Group0 : _groupID == 1 ? TargetChart.ChartGroups2D.Group1 : null; }
		}

		public override void Init(IServiceProvider provider)
		{
			base.Init(provider);
			if (Tooltips != null)
			{
				Tooltips.SetToolTip(chkForEach, Strings.FieldDesigners.ChartField.DataGeneralPage.ToolTip_CheckboxForEach);
				Tooltips.SetToolTip(chkColorByCategory, Strings.FieldDesigners.ChartField.DataGeneralPage.ToolTip_CheckboxColorByCategory);
				Tooltips.SetToolTip(chkStacked, Strings.FieldDesigners.ChartField.DataGeneralPage.ToolTip_CheckboxStacked);
				Tooltips.SetToolTip(chk100Percent, Strings.FieldDesigners.ChartField.DataGeneralPage.ToolTip_Checkbox100Percentage);
			}
		}

		protected override void InternalUpdateUI(bool refreshData)
		{
			base.InternalUpdateUI(refreshData);
			var g = Group2D;
			chkForEach.Visible = chkColorByCategory.Visible = chkStacked.Visible = chk100Percent.Visible = g != null;
			cmbLayout.Visible = g == null;
			if (g != null)
			{
				chkForEach.Checked = g.ChartData.IsForEachRecord;
				chkColorByCategory.Checked = g.ChartData.ColorByCategory;
				chkStacked.Checked = g.Stacked;
				chk100Percent.Checked = g.Is100Percent;
				// 100% is offered only for a stacked group.
				chk100Percent.Enabled = g.Stacked;
			}
			else
				cmbLayout.SelectedIndex = (int)TargetChart.ChartGroups3D.Group0.ChartData.Layout;
		}

		protected override void InternalApplyChanges(object sender)
		{
			base.InternalApplyChanges(sender);
			var g = Group2D;
			if (g != null)
			{
				// All four settings are written on every change, whichever control raised it.
				g.ChartData.IsForEachRecord = chkForEach.Checked;
				g.ChartData.ColorByCategory = chkColorByCategory.Checked;
				g.Stacked = chkStacked.Checked;
				// Percentage stacking is stored only while Stacked is on. Unchecking Stacked with
				// 100% ticked stores false but keeps the box ticked, so ticking Stacked again
				// brings 100% back.
				g.Is100Percent = chkStacked.Checked && chk100Percent.Checked;
				chk100Percent.Enabled = g.Stacked;
			}
			else if (cmbLayout.SelectedIndex >= 0)
				TargetChart.ChartGroups3D.Group0.ChartData.Layout = (Chart3DDataLayout)cmbLayout.SelectedIndex;
		}
	}
}
