using System;
using System.ComponentModel;
using System.Drawing;
using C1.Util.DX;
using C1.Util.DX.Direct2D;

namespace C1.Win.FlexReport
{
	/// <summary>Handles <see cref="C1FlexReportDesigner.ValuesChanged"/>.</summary>
	public delegate void ValuesChangedEventHandler(object sender, ValuesChangedEventArgs e);

	/// <summary>Handles <see cref="C1FlexReportDesigner.CreateField"/>.</summary>
	public delegate void CreateFieldEventHandler(object sender, CreateFieldEventArgs e);

	/// <summary>
	/// The chart editor pages' link to the chart being edited: pages report their edits through
	/// OnSelectionChanged, and a change of data source through ResetData.
	/// </summary>
	public class DesignerService
	{
		public DesignerService(ChartField chartField) { ChartField = chartField; }

		/// <summary>The chart the pages edit.</summary>
		public ChartField ChartField { get; }

		/// <summary>Raised when the chart's data source changes, so field lists are read again.</summary>
		public event EventHandler DataSourceChanged;

		/// <summary>Called by a page after it changed the chart.</summary>
		public virtual void OnSelectionChanged(EventArgs e) { }

		/// <summary>Drops data read for the old data source.</summary>
		public void ResetData()
		{
			DataSourceChanged?.Invoke(this, EventArgs.Empty);
		}
	}

	/// <summary>A designer service that raises ValueChanged for every edit (the preview listens).</summary>
	public class FieldChangeNotifier : DesignerService
	{
		public FieldChangeNotifier(ChartField chartField) : base(chartField) { }

		public event EventHandler ValueChanged;

		public override void OnSelectionChanged(EventArgs e)
		{
			ValueChanged?.Invoke(this, e ?? EventArgs.Empty);
		}
	}
}

namespace C1.Win.FlexReport.FlexDesigner
{
	/// <summary>Drawing resources the designer hands to the painters of bands and fields.</summary>
	public interface IRenderResourcesProvider
	{
		Device D2DDevice { get; }
		C1.Util.DX.Direct2D.Factory D2DFactory { get; }
		C1.Util.DX.DirectWrite.Factory DWFactory { get; }
		C1.Util.DX.WIC.ImagingFactory2 ImagingFactory { get; }
		DeviceContext D2DDeviceContext { get; }
		SolidColorBrush SolidBrush { get; }
		StrokeStyle D2DStrokeStyle { get; }
		float ZoomFactor { get; }
		ImageStore ImageStore { get; }
		Point2F TopLeftOffset { get; }
		float ContentWidth { get; }
	}

	/// <summary>Auto, or forced on or off.</summary>
	public enum AutoOnOff { Auto, On, Off }

	/// <summary>How band captions are shown.</summary>
	public enum CaptionsVisibility
	{
		/// <summary>Every band has a caption with its name.</summary>
		All,
		/// <summary>The first band of a section has a caption, the others a hairline.</summary>
		Section,
		/// <summary>Every band has a hairline.</summary>
		Hairline,
		/// <summary>No captions.</summary>
		Hidden,
		/// <summary>No captions; bands of the hot section are highlighted together.</summary>
		None,
	}

	/// <summary>Grid measurement units.</summary>
	public enum GridUnits { Auto, Metric, English, Custom }

	/// <summary>A side of a rectangle.</summary>
	public enum EdgeSide { Left, Top, Right, Bottom }

	/// <summary>Alignment, sizing, spacing and z-order operations on the selected fields.</summary>
	public enum FieldAlignOperation
	{
		AlignLeft, AlignCenter, AlignRight, AlignTop, AlignMiddle, AlignBottom,
		AlignToGrid, SizeToGrid,
		HeightToTallest, HeightToShortest, WidthToWidest, WidthToNarrowest,
		EqualHorizontalSpacing, IncreaseHorizontalSpacing, DecreaseHorizontalSpacing,
		EqualVerticalSpacing, IncreaseVerticalSpacing, DecreaseVerticalSpacing,
		BringToFront, SendToBack, FormatAsTableRow,
	}

	/// <summary>
	/// User preferences of the designer: colours, snapping and in-place editing. The static members
	/// apply to every designer; the colours of Default are the ones drawn.
	/// </summary>
	public class UserPrefs
	{
		public UserPrefs(C1FlexReportDesigner designer) { }

		/// <summary>The preferences the designer's colours are made from.</summary>
		public static readonly UserPrefs Default = new UserPrefs(null);

		/// <summary>Side lines beside the bands: Auto shows them while captions are hairline or hidden.</summary>
		public static AutoOnOff SideLinesVisibility = AutoOnOff.Auto;
		/// <summary>Whether edges of other fields are snap targets.</summary>
		public static bool ShowSnappingMarkers = true;
		/// <summary>Whether band edges, inset by the values below, are snap targets.</summary>
		public static bool ShowAlignsToBands = true;
		/// <summary>Inset from the band's left and right edges, in DIPs.</summary>
		public static float AlignsToBandsOpposite = 8f;
		/// <summary>Inset from the band's top and bottom edges, in DIPs.</summary>
		public static float AlignsToBandsPerpendicular = 4f;
		/// <summary>Whether the in-place editor uses InplaceFont instead of the field's font.</summary>
		public static bool UseCustomInplaceFont;
		public static Font InplaceFont;

		/// <summary>Whether the in-place editor ignores the field's margins (a fixed font is used).</summary>
		public bool UseInPlaceFixedFont { get; set; }

		public ColorF PrimaryColor { get; set; } = new ColorF(0xFF3399FFu);
		public ColorF SecondaryColor { get; set; } = new ColorF(0xFF1E5AA8u);
		public ColorF AccentColor { get; set; } = new ColorF(0xFFE8731Cu);
		public ColorF FrameColor { get; set; } = new ColorF(0xFF8FA3BFu);
		public ColorF ForegroundColor { get; set; } = new ColorF(0xFF404040u);
		public ColorF SurfaceColor { get; set; } = new ColorF(0xFFFFFFFFu);
		public ColorF HandleColor { get; set; } = new ColorF(0xFF2B79D0u);
		public ColorF ControlColor { get; set; } = new ColorF(0xFFD8DEE6u);
		public ColorF SelectionColor { get; set; } = new ColorF(0xFF9CC3EEu);
		public ColorF HoverColor { get; set; } = new ColorF(0xFF6A8CB5u);
	}

	/// <summary>The designer's state that a host may keep between sessions.</summary>
	public class UserState
	{
		public UserState(C1FlexReportDesigner designer) { }
	}

	/// <summary>The designer's state that is kept only while it runs.</summary>
	public class TransientState
	{
		public TransientState(C1FlexReportDesigner designer) { }
	}

	/// <summary>The commands a selected object offers (e.g. for a context menu).</summary>
	public class ContextActionCollection
	{
		/// <summary>The commands, in menu order.</summary>
		public System.Collections.Generic.List<C1.Win.C1Command.C1Command> Items { get; } = new System.Collections.Generic.List<C1.Win.C1Command.C1Command>();
	}

	/// <summary>The script expression bound to a field's property.</summary>
	public class ScriptEditorExpressionInfo
	{
		public string PropertyName { get; set; }
		public string Text { get; set; }
		public bool IsExpression { get; set; }
	}

	/// <summary>A host's script editor.</summary>
	public interface IScriptEditorService
	{
		/// <summary>
		/// Edits the script in property propertyName of owner; returns true when the user accepted
		/// a change, which is then written to the property and handed back in result.
		/// </summary>
		bool EditScript(C1FlexReport report, string dataSourceName, ScriptEditorContextKind contextKind, object owner, string propertyName, string scriptName, bool allowEmpty, out object result);
	}

	/// <summary>A host's source of reports (e.g. for subreports).</summary>
	public interface IGetReportsService
	{
	}

	/// <summary>A host's picture editor.</summary>
	public interface IPictureHolderEditorService
	{
		/// <summary>Edits a picture; returns true when the user accepted a new value (in result).</summary>
		bool EditPictureHolder(object owner, string propertyName, object value, bool allowEmpty, out object result);
	}

	/// <summary>A host's modified flag of the document being designed.</summary>
	public interface IDirtyStateService
	{
		bool IsDirty { get; }
	}

	/// <summary>A window's saved placement.</summary>
	public class UiWindowState
	{
		public Rectangle Bounds { get; set; }
	}

	/// <summary>Design-time support of the control in a forms designer.</summary>
	internal class DesignerRegistration : System.Windows.Forms.Design.ControlDesigner
	{
	}

	/// <summary>Colour arithmetic on lightness (HSL), saturation and alpha.</summary>
	public static class ColorMath
	{
		public static ColorF WithAlpha(ColorF c, float alpha) { c.A = alpha; return c; }

		private static void ToHsl(ColorF c, out double h, out double s, out double l)
		{
			double max = Math.Max(c.R, Math.Max(c.G, c.B)), min = Math.Min(c.R, Math.Min(c.G, c.B));
			l = (max + min) / 2;
			double d = max - min;
			if (d == 0) { h = s = 0; return; }
			s = l > 0.5 ? d / (2 - max - min) : d / (max + min);
			if (max == c.R) h = (c.G - c.B) / d + (c.G < c.B ? 6 : 0);
			else if (max == c.G) h = (c.B - c.R) / d + 2;
			else h = (c.R - c.G) / d + 4;
			h /= 6;
		}

		private static ColorF FromHsl(double h, double s, double l, float a)
		{
			s = Math.Max(0, Math.Min(1, s));
			l = Math.Max(0, Math.Min(1, l));
			if (s == 0) return new ColorF((float)l, (float)l, (float)l, a);
			double q = l < 0.5 ? l * (1 + s) : l + s - l * s, p = 2 * l - q;
			Func<double, double> f = t =>
			{
				if (t < 0) t += 1;
				if (t > 1) t -= 1;
				return t < 1 / 6d ? p + (q - p) * 6 * t : t < 0.5 ? q : t < 2 / 3d ? p + (q - p) * (2 / 3d - t) * 6 : p;
			};
			return new ColorF((float)f(h + 1 / 3d), (float)f(h), (float)f(h - 1 / 3d), a);
		}

		/// <summary>Multiplies the lightness.</summary>
		public static ColorF ScaleLightness(ColorF c, double k)
		{
			ToHsl(c, out var h, out var s, out var l);
			return FromHsl(h, s, l * k, c.A);
		}

		/// <summary>Multiplies the saturation.</summary>
		public static ColorF ScaleSaturation(ColorF c, double k)
		{
			ToHsl(c, out var h, out var s, out var l);
			return FromHsl(h, s * k, l, c.A);
		}

		/// <summary>Adds to the lightness.</summary>
		public static ColorF ShiftLightness(ColorF c, double d)
		{
			ToHsl(c, out var h, out var s, out var l);
			return FromHsl(h, s, l + d, c.A);
		}

		/// <summary>Moves the colour towards white by the fraction k.</summary>
		public static ColorF Blend(ColorF c, double k)
		{
			float f = (float)Math.Max(0, Math.Min(1, k));
			return new ColorF(c.R + (1 - c.R) * f, c.G + (1 - c.G) * f, c.B + (1 - c.B) * f, c.A);
		}

		/// <summary>Multiplies the colour channels (clamped).</summary>
		public static ColorF Multiply(ColorF c, float k)
			=> new ColorF(Math.Min(1, c.R * k), Math.Min(1, c.G * k), Math.Min(1, c.B * k), c.A);

		/// <summary>The colour halfway between a and b.</summary>
		public static Color Blend(Color a, Color b)
			=> Color.FromArgb((a.A + b.A) / 2, (a.R + b.R) / 2, (a.G + b.G) / 2, (a.B + b.B) / 2);

		public static Color ToOpaque(Color c) => Color.FromArgb(255, c);

		/// <summary>True when the brightness of the two colours differs by less than a quarter.</summary>
		public static bool IsLowContrast(Color a, Color b) => Math.Abs(a.GetBrightness() - b.GetBrightness()) < 0.25f;
	}
}
