/*
 * Supplies layout numbers, icons and localization hooks for the report designer. CaptionLayout
 * reads the user's side-line preference and the owner's ContentRect, then sets the caption bar
 * height, the ruler and indicator rectangles and the owner's Padding. ImageStore decodes embedded
 * PNG resources into Direct2D bitmaps once, in its constructor, and hands them out by enum key
 * until Dispose releases them. The two attribute classes and DesignStrings pass
 * typeof(DesignStrings) to their base attributes. UpdateLayout must run after the owner's
 * ContentRect is current, because every rectangle it builds depends on it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using C1.Util.DX;
using C1.Util.DX.WIC;
using C1.Win.FlexReport.FlexDesigner;

internal class CaptionLayout
{
	/// <summary>
	/// Null only for Default, in which case UpdateLayout returns without touching any field.
	/// </summary>
	private C1.Win.FlexReport.C1FlexReportDesigner _owner;
	public bool ShowCaptions;
	public const int MarkerSize = 18;
	public const int BandMarkerSize = 20;
	public const int SectionMarkerSize = 16;
	public const int ItemIndent = 6;
	public const int ColumnMarkerSize = 16;
	public const int PaddingSmall = 4;
	public const int PaddingMedium = 4;
	public const int PaddingLarge = 4;
	public const int GripSize = 12;
	public const int GripOffset = 8;
	public const int GripSpacing = 5;
	public const int GripShift = -6;
	public const int TextInset = 14;
	public const int MinBorderGap = 8;
	public const int MinTrackSize = 32;
	public const int HandleSize = 16;
	public const int HandleGap = 8;
	private const int VtSpacer = 26;
	public const int TopPadding = 26;
	public const int BottomPadding = 24;
	public const int FooterPadding = 24;
	public const float RulerScale = 8f;
	public const float RulerSize = 14f;
	public const int MarkerCount = 7;
	private const int ContentShadowSize = 8;
	public const int TrackGap = 8;
	/// <summary>
	/// Recomputed by UpdateLayout. The initial 26 equals the value it gets when side lines are
	/// hidden.
	/// </summary>
	public int CaptionBarHeight = 26;
	public RectF TopRect = RectF.Empty;
	public RectF LeftRect = RectF.Empty;
	public RectF CornerRect = RectF.Empty;
	public RectF IndicatorRect = RectF.Empty;
	public int SideBarWidth = 8;

	public CaptionLayout(C1.Win.FlexReport.C1FlexReportDesigner view)
	{
		_owner = view;
	}

	public void UpdateLayout()
	{
		if (_owner == null)
			return;

		int padding;

		// Auto shows side lines only when the owner's captions are Hairline or Hidden. On always
		// shows them, and any other value hides them.
		switch (UserPrefs.SideLinesVisibility)
		{
			case AutoOnOff.Auto:
				ShowCaptions = _owner.CaptionsVisibility == CaptionsVisibility.Hairline || _owner.CaptionsVisibility == CaptionsVisibility.Hidden;
				if (ShowCaptions)
				{
					SideBarWidth = ContentShadowSize;
					padding = ContentShadowSize;
				}
				else
				{
					SideBarWidth = 0;
					padding = 0;
				}
				break;
			case AutoOnOff.On:
				SideBarWidth = ContentShadowSize;
				padding = ContentShadowSize;
				ShowCaptions = true;
				break;
			default:
				SideBarWidth = 0;
				padding = 0;
				ShowCaptions = false;
				break;
		}

		// Side lines shown gives 26 + 8 + 8 = 42; hidden gives 26 + 0 + 0 = 26.
		CaptionBarHeight = VtSpacer + padding + SideBarWidth;

		//Layout rulers
		TopRect = new RectF(_owner.ContentRect.X, _owner.ContentRect.Y - RulerSize - ContentShadowSize, (float)_owner.ContentRect.Width, RulerSize);
		// Both rulers sit outside the content, separated from it by ContentShadowSize. For a
		// content origin of (100, 100), TopRect.Y = 100 - 14 - 8 = 78 and LeftRect.X = 78.
		LeftRect = new RectF(_owner.ContentRect.X - ContentShadowSize - RulerSize, _owner.ContentRect.Y, RulerSize, (float)_owner.ContentRect.Height);
		// Fills the square where the top and left rulers meet.
		CornerRect = new RectF(LeftRect.X, TopRect.Y, RulerSize, RulerSize);

		//Side lines layout
		if (ShowCaptions)
		{
			// X is fixed at ContentShadowSize from the control's left edge, not measured from the
			// content.
			IndicatorRect = new RectF(ContentShadowSize, _owner.ContentRect.Top, SideBarWidth, (float)_owner.ContentRect.Height);
		}
		else
		{
			IndicatorRect = RectF.Empty;
		}

		// Left padding follows CaptionBarHeight, so the owner's left margin widens by 16 when side
		// lines appear.
		_owner.Padding = new Padding(CaptionBarHeight, VtSpacer, BottomPadding, FooterPadding);
	}

	/// <summary>
	/// Has no owner, so calling UpdateLayout on it changes nothing and its fields keep their
	/// initial values.
	/// </summary>
	public static readonly CaptionLayout Default = new CaptionLayout(null);
}

namespace C1.Win.FlexReport.FlexDesigner
{
	public class ImageStore : IDisposable
	{
		private IRenderResourcesProvider _provider;
		/// <summary>
		/// Filled only by the constructor and emptied by Dispose. The store owns every bitmap in
		/// it.
		/// </summary>
		private Dictionary<Icons, Icon> _icons = new Dictionary<Icons, Icon>();

		public ImageStore(IRenderResourcesProvider irrp)
		{
			_provider = irrp;
			Assembly assembly = Assembly.GetExecutingAssembly();
			// Width and height are stored with each bitmap as given here; they are not read from
			// the image.
			AddIcon(Icons.ItemLocked, assembly, "ItemLocked.png", 12, 12);
			AddIcon(Icons.ItemDataBound, assembly, "ItemDataBound.png", 16, 16);
			AddIcon(Icons.BandExpanded, assembly, "BandExpanded.png", 14, 14);
			AddIcon(Icons.BandCollapsed, assembly, "BandCollapsed.png", 14, 14);
			AddIcon(Icons.SectionExpanded, assembly, "SectionExpanded.png", 14, 14);
			AddIcon(Icons.SectionCollapsed, assembly, "SectionCollapsed.png", 14, 14);
			AddIcon(Icons.SectionSemiExpanded, assembly, "SectionSemiExpanded.png", 14, 14);
			AddIcon(Icons.PageSideMarker, assembly, "PageSideMarker.png", 14, 14);
			AddIcon(Icons.ColumnDivMarker, assembly, "ColumnDivMarker.png", 13, 14);
			AddIcon(Icons.MoveHandle, assembly, "MoveHandle.png", 14, 14);
			AddIcon(Icons.RenderError, assembly, "RenderError.png", 14, 14);
			AddIcon(Icons.ExpandSection, assembly, "ExpandSection.png", 14, 14);
			AddIcon(Icons.CollapseSection, assembly, "CollapseSection.png", 14, 14);
		}

		public void Dispose()
		{
			// After this loop and Clear, GetIcon throws KeyNotFoundException for every key.
			foreach (KeyValuePair<Icons, Icon> pair in _icons)
				pair.Value.Bitmap.Dispose();
			_icons.Clear();
		}

		public Icon GetIcon(Icons icon)
		{
			// Throws KeyNotFoundException for a key that was never added, including Icons.None.
			return _icons[icon];
		}

		private void AddIcon(Icons icon, Assembly assembly, string fileName, int width, int height)
		{
			// Every resource is decoded as PNG. Adding the same key twice makes Dictionary.Add
			// throw ArgumentException.
			_icons.Add(icon, new Icon(LoadBitmap(assembly.GetManifestResourceStream("C1.Win.FlexReport.Images." + fileName), ContainerFormatGuids.Png), width, height));
		}

		private C1.Util.DX.Direct2D.Bitmap LoadBitmap(Stream stream, Guid containerFormat)
		{
			// Only frame 0 is read.
			BitmapDecoder decoder = BitmapDecoder.Create((ImagingFactory)_provider.ImagingFactory, stream, containerFormat, DecodeOptions.CacheOnDemand);
			BitmapFrameDecode frame = decoder.GetFrame(0);
			FormatConverter converter = FormatConverter.Create((ImagingFactory)_provider.ImagingFactory);
			// Converts the frame to premultiplied 32-bit BGRA before the Direct2D bitmap is
			// created from it.
			converter.Initialize(frame, PixelFormat.Format32bppPBGRA, BitmapDitherType.None, null, 0d, BitmapPaletteType.Custom);
			C1.Util.DX.Direct2D.Bitmap bitmap = ((C1.Util.DX.Direct2D.RenderTarget)_provider.D2DDeviceContext).CreateBitmapFromWicBitmap(converter, null);
			// The WIC objects and the resource stream are released once the bitmap exists, so only
			// the bitmap outlives this call.
			converter.Dispose();
			frame.Dispose();
			decoder.Dispose();
			stream.Dispose();
			return bitmap;
		}

		public class Icon
		{
			public Icon(C1.Util.DX.Direct2D.Bitmap bmp, int width, int height)
			{
				Bitmap = bmp;
				Width = width;
				Height = height;
			}

			public C1.Util.DX.Direct2D.Bitmap Bitmap { get; private set; }

			public int Width { get; private set; }

			public int Height { get; private set; }
		}

		public enum Icons
		{
			None = 0,
			ItemLocked = 1,
			ItemDataBound = 2,
			BandExpanded = 3,
			BandCollapsed = 4,
			SectionExpanded = 5,
			SectionCollapsed = 6,
			SectionSemiExpanded = 7,
			PageSideMarker = 8,
			ColumnDivMarker = 9,
			MoveHandle = 10,
			RenderError = 11,
			ExpandSection = 12,
			CollapseSection = 13,
		}
	}

	[AttributeUsage(AttributeTargets.All)]
	internal class C1DescriptionAttribute : C1.Win.Localization.C1DescriptionAttribute
	{
		public C1DescriptionAttribute(string key, string description)
			: base(typeof(DesignStrings), key, description)
		{
		}
	}

	[AttributeUsage(AttributeTargets.All)]
	internal class C1CategoryAttribute : C1.Win.Localization.C1CategoryAttribute
	{
		public C1CategoryAttribute(string categoryName)
			: base(typeof(DesignStrings), categoryName)
		{
		}
	}

	[EditorBrowsable(EditorBrowsableState.Never)]
	public static class DesignStrings
	{
		private static ResourceManager _rm;
		private static CultureInfo _ci;

		public static ResourceManager ResourceManager
		{
			get { return _rm; }
			// Nothing in this code assigns it, so it stays null until outside code sets it.
			set { _rm = value; }
		}

		public static CultureInfo UICulture
		{
			get
			{
				// Caches the thread's UI culture on first read and keeps returning it, even if the
				// thread culture changes later.
				if (_ci == null)
					_ci = CultureInfo.CurrentUICulture;
				return _ci;
			}
		}
	}
}
