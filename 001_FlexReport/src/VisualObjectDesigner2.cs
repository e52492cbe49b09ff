/*
 * Base class for designers that draw one VisualReportObject with Direct2D. Render wraps the device
 * context in C1DXGraphics and calls DrawObject. DrawObject builds a DrawArgs and lets
 * ApplyClipRegion fill in border sides, deflated bounds, content bounds and an optional
 * rounded-corner path, or skip the object entirely. It then draws the background, the subclass
 * content from OnDrawContent and the borders, in that order, under clipping. Subclasses supply
 * content padding in twips and choose render flags. They also get helpers that configure
 * C1TextLayout and C1TextFormat. The border and background accessors read and write the wrapped
 * object directly.
 */
using System;
using C1.Win.Interop;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

#region VisualObjectDesigner2
internal abstract class VisualObjectDesigner2
{
	protected C1.Win.FlexReport.C1FlexReportDesigner Designer;
	protected VisualReportObject VisualObject;

	/// <summary>
	/// Returned in twips; ApplyClipRegion converts it to DIPs.
	/// </summary>
	public abstract Thickness GetContentPadding();

	public VisualObjectDesigner2(C1.Win.FlexReport.C1FlexReportDesigner designer, VisualReportObject reportObject)
	{
		Designer = designer;
		VisualObject = reportObject;
	}

	/// <summary>
	/// Returns description string. Overridden in derived classes.
	/// </summary>
	public virtual string Description
	{
		get { return C1.Win.FlexReport.FlexDesigner.Strings.VisualObjectDesigner.Description; }
	}

	/// <summary>
	/// Gets collection of context actions associated with the object.
	/// </summary>
	public virtual ContextActionCollection GetContextActions()
	{
		return null;
	}

	public virtual void ResetState()
	{

	}

	#region C1Document.Edit
	public C1.Win.C1Document.C1Brush GetBackground()
	{
		return VisualObject.Background;
	}

	public C1.Win.C1Document.Border GetBorder()
	{
		return VisualObject.Border;
	}

	public DashStyle? GetBorderStyle()
	{
		return VisualObject.Border.Style;
	}

	public double? GetBorderWidth()
	{
		return VisualObject.Border.Width;
	}

	public System.Drawing.Color? GetBorderColor()
	{
		return VisualObject.Border.Color;
	}

	public void SetBackground(C1.Win.C1Document.C1Brush brush)
	{
		VisualObject.Background = brush;
	}

	public void SetBorder(C1.Win.C1Document.Border border)
	{
		VisualObject.Border = border;
	}

	public void SetBorderStyle(DashStyle style, bool setDefaultWidth)
	{
		VisualObject.Border.Style = style;
	    if (!setDefaultWidth)
            return;
	    // The width becomes 10 only when it has a value and that value is zero. A null width is
	    // left unchanged.
	    if (VisualObject.Border.Width.HasValue)
	        if (VisualObject.Border.Width.Value == 0)
	            VisualObject.Border.Width = 10;
	}

	public void SetBorderWidth(double width)
	{
		VisualObject.Border.Width = width;
	}

    public void SetBorderColor(System.Drawing.Color color)
    {
        VisualObject.Border.Color = color;
	}
	#endregion

	[Flags]
	public enum RenderFlags
	{
		None = 0,
		/// <summary>
		/// Default is Borders | Background = 3, so RoundedCorners must be requested explicitly.
		/// </summary>
		Default = Background | Borders,
		Borders = 1,
		Background = 2,
		RoundedCorners = 4,
	}

	protected virtual RenderFlags GetRenderFlags()
	{
		return RenderFlags.Default;
	}

	/// <summary>
	/// Returns false when clip bounds exist and miss the object's bounds inflated by half of each
	/// border line; DrawObject then draws nothing. Otherwise it fills ctx with the geometry that
	/// drawing needs.
	/// </summary>
	private bool ApplyClipRegion(C1DXGraphics g, ref DrawArgs ctx)
	{
		Rect borderBounds = C1.Win.C1Document.Utils.InflateHalfLine(ctx.VisualBounds,
					ctx.ActualBorder.Left.WidthPx, ctx.ActualBorder.Top.WidthPx,
					ctx.ActualBorder.Right.WidthPx, ctx.ActualBorder.Bottom.WidthPx);

		if (ctx.ClipBounds != null)
		{
			if (!ctx.ClipBounds.Value.IntersectsWith(borderBounds))
				return false;
		}

		Thickness margin = GetContentPadding();
		Thickness marginp = new Thickness(DesignerUtil.TwipsToDips(margin.Left),
				DesignerUtil.TwipsToDips(margin.Top),
				DesignerUtil.TwipsToDips(margin.Right),
				DesignerUtil.TwipsToDips(margin.Bottom));

		Border border = GetBorder();

		// Each border side is converted at 96 DPI with pixel units.
		ctx.ActualBorder.Left = BorderSide.Create(border.Left, 96, UnitTypeEnum.Pixels);
		ctx.ActualBorder.Top = BorderSide.Create(border.Top, 96, UnitTypeEnum.Pixels);
		ctx.ActualBorder.Right = BorderSide.Create(border.Right, 96, UnitTypeEnum.Pixels);
		ctx.ActualBorder.Bottom = BorderSide.Create(border.Bottom, 96, UnitTypeEnum.Pixels);

		ctx.ActualBorder.BoundsPx = ctx.VisualBounds;

		// Deflating by half of each line width gives the area inside the border stroke, which is
		// where the background is painted.
		ctx.VisualBoundsDeflated = C1.Win.C1Document.Utils.DeflateHalfLine(ctx.ActualBorder.BoundsPx,
			ctx.ActualBorder.Left.WidthPx, ctx.ActualBorder.Top.WidthPx,
			ctx.ActualBorder.Right.WidthPx, ctx.ActualBorder.Bottom.WidthPx);

		// Example: deflated X 10 and width 100 with 2-DIP left and right padding gives X 12 and
		// width 96.
		ctx.ContentBounds = new Rect(
				ctx.VisualBoundsDeflated.X + marginp.Left,
				ctx.VisualBoundsDeflated.Y + marginp.Top,
				ctx.VisualBoundsDeflated.Width - marginp.Left - marginp.Right,
				ctx.VisualBoundsDeflated.Height - marginp.Top - marginp.Bottom);

		// Radii are clamped to half the bounds so that opposite corners cannot overlap. A
		// 40-pixel-wide object with a radius of 30 gets 20.
		double maxWidth = ctx.ActualBorder.BoundsPx.Width / 2;
		double maxHeight = ctx.ActualBorder.BoundsPx.Height / 2;

		RenderFlags opts = GetRenderFlags();
		if ((opts & RenderFlags.RoundedCorners) != 0)
		{
			ctx.ActualBorder.CornerRadiusPx.TopLeftX = Math.Min(g.ToPixelsX(border.CornerRadius.TopLeftX, UnitTypeEnum.Pixels), maxWidth);
			ctx.ActualBorder.CornerRadiusPx.TopLeftY = Math.Min(g.ToPixelsX(border.CornerRadius.TopLeftY, UnitTypeEnum.Pixels), maxHeight);

			ctx.ActualBorder.CornerRadiusPx.TopRightX = Math.Min(g.ToPixelsX(border.CornerRadius.TopRightX, UnitTypeEnum.Pixels), maxWidth);
			ctx.ActualBorder.CornerRadiusPx.TopRightY = Math.Min(g.ToPixelsX(border.CornerRadius.TopRightY, UnitTypeEnum.Pixels), maxHeight);

			ctx.ActualBorder.CornerRadiusPx.BottomLeftX = Math.Min(g.ToPixelsX(border.CornerRadius.BottomLeftX, UnitTypeEnum.Pixels), maxWidth);
			ctx.ActualBorder.CornerRadiusPx.BottomLeftY = Math.Min(g.ToPixelsX(border.CornerRadius.BottomLeftY, UnitTypeEnum.Pixels), maxHeight);

			ctx.ActualBorder.CornerRadiusPx.BottomRightX = Math.Min(g.ToPixelsX(border.CornerRadius.BottomRightX, UnitTypeEnum.Pixels), maxWidth);
			ctx.ActualBorder.CornerRadiusPx.BottomRightY = Math.Min(g.ToPixelsX(border.CornerRadius.BottomRightY, UnitTypeEnum.Pixels), maxHeight);
		}

		// A corner counts as rounded only when both its X and Y radii are positive.
		ctx.ActualBorder.RoundTopLeft = ctx.ActualBorder.CornerRadiusPx.TopLeftX > 00 &&
										ctx.ActualBorder.CornerRadiusPx.TopLeftY > 0;

		ctx.ActualBorder.RoundTopRight = ctx.ActualBorder.CornerRadiusPx.TopRightX > 0 &&
										ctx.ActualBorder.CornerRadiusPx.TopRightY > 0;

		ctx.ActualBorder.RoundBottomRight = ctx.ActualBorder.CornerRadiusPx.BottomRightX > 0 &&
										ctx.ActualBorder.CornerRadiusPx.BottomRightY > 0;

		ctx.ActualBorder.RoundBottomLeft = ctx.ActualBorder.CornerRadiusPx.BottomLeftX > 0 &&
										ctx.ActualBorder.CornerRadiusPx.BottomLeftY > 0;

		if (ctx.ActualBorder.RoundTopLeft ||
			ctx.ActualBorder.RoundTopRight ||
			ctx.ActualBorder.RoundBottomRight ||
			ctx.ActualBorder.RoundBottomLeft)
		{
            // DrawObject disposes this path in its finally block.
            ctx.ActualBorder.RoundBordersPath = g.CreateRoundBordersPath(ctx.ActualBorder);
		}

		return true;
	}

	protected void ApplyTextLayout(IC1TextMeasurementContext ctx, C1TextLayout layout,
		double width, double height,
		AlignHorzEnum textAlign, AlignVertEnum linesAlign,
		WritingMode writingMode, bool rtl,
		bool wordWrap, double lineSpacing, float textAngle)
	{
		layout.Clear();
		layout.GdiCompatible = false;
		layout.TextAlign = textAlign;
		layout.LinesAlign = linesAlign;
		layout.WritingMode = writingMode;
		layout.WordWrap = wordWrap;
		layout.RightToLeft = rtl;
		layout.MaxWidth = width;
		layout.MaxHeight = height;
		// Spacing is given as a percentage, so 100 becomes 1.0.
		layout.LineSpacing = lineSpacing / 100.0;
		layout.TextAngle = textAngle;
	}

	protected void ApplyFieldTextLayout(IC1TextMeasurementContext ctx, C1TextLayout layout,
		double width, double height,
		FieldAlignEnum align, object value,
		WritingMode writingMode, bool rtl,
		bool wordWrap, double lineSpacing, float textAngle)
	{
		AlignHorzEnum textAlign;
		AlignVertEnum linesAlign;
		// Converts the field alignment, with the value, into separate horizontal and vertical
		// alignments.
		C1.Win.FlexReport.Utils.FieldAlignEnumToDocAlign(align, value, out textAlign, out linesAlign);

		ApplyTextLayout(ctx, layout, width, height, 
			textAlign, linesAlign, writingMode, rtl, wordWrap, lineSpacing, textAngle);
	}

    protected C1TextFormat CreateTextFormat(FontHolder fh, System.Drawing.Color foreColor)
    {
        var font = fh.Font;
        var result = new C1TextFormat
                         {
                             FontName = font.Name,
                             FontSize = font.Size,
                             FontStyle = font.Italic ? C1FontStyle.Italic : C1FontStyle.Normal,
                             FontWeight = font.Bold ? C1FontWeight.Bold : C1FontWeight.Normal,
                             TextDecoration = C1TextDecoration.None,
                             FontStretch = C1FontStretch.Normal,
                         };
        // Strikeout and underline are OR-ed into the decoration, so both can apply at once.
        if ((font.Style & System.Drawing.FontStyle.Strikeout) != 0)
            result.TextDecoration |= C1TextDecoration.LineThrough;
        if ((font.Style & System.Drawing.FontStyle.Underline) != 0)
            result.TextDecoration |= C1TextDecoration.Underline;
        result.Culture = VisualObject.ParentReport.ActualCulture;
        result.ForeColor = foreColor;
        // A transparent back color leaves the object's own background visible behind the text.
        result.BackColor = C1Colors.Transparent;
        return result;
    }

    protected void DrawObject(C1DXGraphics g, C1.Util.DX.RectF bounds, C1.Util.DX.RectF? clipBounds)
	{
		DrawArgs ctx = new DrawArgs();
		ctx.VisualBounds = new Rect(bounds.X, bounds.Y, bounds.Width, bounds.Height);
		if (clipBounds != null)
			ctx.ClipBounds = new Rect(clipBounds.Value.X, clipBounds.Value.Y, clipBounds.Value.Width, clipBounds.Value.Height);
		else
			ctx.ClipBounds = null;

		// Stops early when ApplyClipRegion culls the object.
		if (!ApplyClipRegion(g, ref ctx))
			return;
		try
		{
			Rect? textureClip = null;
			if (ctx.ClipBounds != null)
			{
				Rect bounds1 = ctx.ClipBounds.Value;

				// Growing the clip by 1 pixel on each side avoids clipping an object that is only
				// fractionally outside. Clipping is used only when even the grown rectangle does
				// not contain the whole object.
				bounds1.Inflate(1, 1);

				if (!bounds1.Contains(ctx.VisualBounds))
					textureClip = Rect.Intersect(ctx.VisualBounds, ctx.ClipBounds.Value);
			}

			//Cache rendering configuration
			RenderFlags renderFlags = GetRenderFlags();
			using (g.SetClip(textureClip))
			{
				// Background and content are clipped to the rounded path. Borders are drawn
				// outside this block so their stroke is not cut.
				using (g.SetClip(ctx.ActualBorder.RoundBordersPath))
				{
					if ((renderFlags & RenderFlags.Background) != 0)							
						g.DrawBackground(ctx.VisualBoundsDeflated, ctx.ClipBounds, (IC1Background)GetBackground());							

					OnDrawContent(g, ref ctx);
				}

				if ((renderFlags & RenderFlags.Borders) != 0)
                    g.DrawBorders(ctx.ActualBorder);							
			}
		}
		finally
		{
			// Runs even if drawing throws, so the path is always released.
			if (ctx.ActualBorder.RoundBordersPath != null)
			{
				ctx.ActualBorder.RoundBordersPath.Dispose();
				ctx.ActualBorder.RoundBordersPath = null;
			}
		}
	}

	protected virtual void OnDrawContent(C1DXGraphics g, ref DrawArgs ctx)
	{
	}

    public virtual void Render(C1.Util.DX.Direct2D.DeviceContext gc, C1.Util.DX.RectF bounds,
        C1.Win.FlexReport.FlexDesigner.IRenderResourcesProvider provider)			
    {
        using (var g = new C1.Win.C1Document.Util.C1DXGraphics(gc, provider.D2DDevice,
            (C1.Util.DX.Direct2D.Factory1)provider.D2DFactory, provider.ImagingFactory, provider.DWFactory))
		{
			if (!C1.Win.Touch.TouchProcessor.IsWindows8)
			g.GdiCompatibleContext = true;
            // With no clip bounds, the intersection test and the texture clip are both skipped, so
            // the whole object is drawn.
            DrawObject(g, bounds, (C1.Util.DX.RectF?)null);
		}
	}
}
#endregion
