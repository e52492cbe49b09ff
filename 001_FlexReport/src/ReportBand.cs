using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;

/// <summary>
/// Identity of a band (subsection) or of an item on the design surface. Targets are compared by
/// identity; the indices of a target are looked up in the designer's current bands.
/// </summary>
internal struct DesignTarget
{
	private static int _lastId;
	private readonly int _id;
	private readonly bool _isBand;

	private DesignTarget(int id, bool isBand)
	{
		_id = id;
		_isBand = isBand;
	}

	/// <summary>No target.</summary>
	public static readonly DesignTarget Empty = new DesignTarget();
	public static readonly DesignTarget None = Empty;

	/// <summary>A new item target.</summary>
	public static DesignTarget Create() => new DesignTarget(++_lastId, false);

	/// <summary>A new band target.</summary>
	public static DesignTarget CreateBand() => new DesignTarget(++_lastId, true);

	/// <summary>The target of band bandIdx, or of its item itemIdx when that is not negative; Empty when out of range.</summary>
	public static DesignTarget Create(C1FlexReportDesigner designer, int bandIdx, int itemIdx)
	{
		var bands = designer.Bands;
		if (bandIdx < 0 || bandIdx >= bands.Count)
			return Empty;
		if (itemIdx < 0)
			return bands[bandIdx].Target;
		return itemIdx < bands[bandIdx].Items.Count ? bands[bandIdx].Items[itemIdx].Content : Empty;
	}

	public bool IsEmpty => _id == 0;
	public bool IsValid => !IsEmpty;
	public bool IsInvalid => IsEmpty;
	public bool IsBand => !IsEmpty && _isBand;
	public bool IsField => !IsEmpty && !_isBand;
	/// <summary>An item the mouse tools act on.</summary>
	public bool IsActive => IsField;
	/// <summary>A field isolated in its band (tools work on the field, not on the band).</summary>
	public bool IsIsolatedSection => IsField;
	/// <summary>Nothing can be done with a target that is not there.</summary>
	public bool IsLocked => IsEmpty;
	/// <summary>Subsections are never table layouts in this report model.</summary>
	public bool IsTable => false;

	/// <summary>Finds the band index and item index (-1 for a band) of the target.</summary>
	public bool GetBandAndModelIndices(C1FlexReportDesigner designer, out int bandIdx, out int itemIdx)
	{
		bandIdx = itemIdx = -1;
		if (IsEmpty)
			return false;
		var bands = designer.Bands;
		for (int b = 0; b < bands.Count; b++)
		{
			if (bands[b].Target == this)
			{
				bandIdx = b;
				return true;
			}
			var items = bands[b].Items;
			for (int i = 0; i < items.Count; i++)
			{
				if (items[i].Content == this)
				{
					bandIdx = b;
					itemIdx = i;
					return true;
				}
			}
		}
		return false;
	}

	/// <summary>The indices as a pair, or null when the target is not found.</summary>
	public Tuple<int, int> GetBandAndModelIndices(C1FlexReportDesigner designer)
	{
		return GetBandAndModelIndices(designer, out int b, out int i) ? Tuple.Create(b, i) : null;
	}

	/// <summary>The band that is, or holds, the target.</summary>
	public ReportBand GetBand(C1FlexReportDesigner designer)
	{
		return GetBandAndModelIndices(designer, out int b, out int i) ? designer.Bands[b] : null;
	}

	/// <summary>The item painter of an item target.</summary>
	public DesignItemPainter GetItem(C1FlexReportDesigner designer)
	{
		return GetBandAndModelIndices(designer, out int b, out int i) && i >= 0 ? designer.Bands[b].Items[i] : null;
	}

	public static bool operator ==(DesignTarget a, DesignTarget b) => a._id == b._id;
	public static bool operator !=(DesignTarget a, DesignTarget b) => a._id != b._id;
	public override bool Equals(object obj) => obj is DesignTarget t && t._id == _id;
	public override int GetHashCode() => _id;
}

/// <summary>What a point of the designer hits.</summary>
internal enum HitTestKind
{
	None2,
	Background,
	ReportSelector2,
	LeftRuler,
	TopRuler,
	LeftIndicatorMargin2,
	SectionCollapseButton2,
	BandCollapseButton2,
	BandCaption,
	/// <summary>Band content without an item.</summary>
	Spacer,
	/// <summary>An item.</summary>
	Field2,
}

/// <summary>The result of a hit test: kind, band and item indices, target and the hit points.</summary>
internal class HitTestResult
{
	public HitTestResult()
	{
		Reset();
	}

	public HitTestResult(HitTestKind kind, int bandIndex, int itemIndex, DesignTarget target, Point2F? captionPoint, Point2F? clientPoint)
	{
		Type = kind;
		BandIndex = bandIndex;
		SubItemIndex = itemIndex;
		Target = target;
		CaptionPoint = captionPoint;
		ClientPoint = clientPoint;
	}

	public HitTestKind Type { get; private set; }
	public int BandIndex { get; private set; }
	/// <summary>Index of the item in the band, -1 when no item is hit.</summary>
	public int SubItemIndex { get; private set; }
	public DesignTarget Target { get; private set; }
	/// <summary>The point in the band's caption (zoomed DIPs from the band's top left), when hit.</summary>
	public Point2F? CaptionPoint { get; private set; }
	/// <summary>The point in the band's content (zoomed DIPs from the content's top left), when hit.</summary>
	public Point2F? ClientPoint { get; private set; }

	public HitTestResult Clone() => (HitTestResult)MemberwiseClone();

	/// <summary>Back to "nothing hit".</summary>
	public void Reset()
	{
		Type = HitTestKind.None2;
		BandIndex = SubItemIndex = -1;
		Target = DesignTarget.Empty;
		CaptionPoint = ClientPoint = null;
	}

	/// <summary>Points the result at item itemIndex of the same band.</summary>
	public void HotObject(int itemIndex, DesignTarget target)
	{
		Type = HitTestKind.Field2;
		SubItemIndex = itemIndex;
		Target = target;
	}

	/// <summary>
	/// Two results are equal when they hit the same kind, band, item and target at the same point,
	/// so the release after a drag is no click.
	/// </summary>
	public static bool operator ==(HitTestResult a, HitTestResult b)
	{
		if (ReferenceEquals(a, b)) return true;
		if (a is null || b is null) return false;
		return a.Type == b.Type && a.BandIndex == b.BandIndex && a.SubItemIndex == b.SubItemIndex && a.Target == b.Target
			&& Nullable.Equals(a.CaptionPoint, b.CaptionPoint) && Nullable.Equals(a.ClientPoint, b.ClientPoint);
	}

	public static bool operator !=(HitTestResult a, HitTestResult b) => !(a == b);
	public override bool Equals(object obj) => this == obj as HitTestResult;
	public override int GetHashCode() => (int)Type ^ (BandIndex << 8) ^ (SubItemIndex << 16);
}

/// <summary>A position in a band: band index and location in unzoomed DIPs from the band's content top left.</summary>
internal struct DragOffset
{
	public int BandIndex;
	public Point2F Location;

	public static readonly DragOffset Default = new DragOffset { BandIndex = -1 };
}

/// <summary>Bounds and border of an object being drawn, in DIPs.</summary>
internal struct DrawArgs
{
	public Rect VisualBounds;
	public Rect? ClipBounds;
	public C1.Win.C1Document.ActualBorder ActualBorder;
	public Rect VisualBoundsDeflated;
	/// <summary>The area for the object's content: inside the border and the padding.</summary>
	public Rect ContentBounds;
}

/// <summary>
/// The caption strip at the top of a band: section and band collapse buttons, the name and the
/// group text. Hidden captions take no space, hairlines a few DIPs.
/// </summary>
internal class BandCaption
{
	public TopCaptionVisibility Visibility;
	public string Text = string.Empty;
	/// <summary>The group text ("Name (GroupBy)") shown after the name.</summary>
	public string GroupText = string.Empty;

	public float Height
	{
		get
		{
			switch (Visibility)
			{
				case TopCaptionVisibility.Visible: return CaptionLayout.BandMarkerSize;
				case TopCaptionVisibility.Hairline: return 3f;
				default: return 0f;
			}
		}
	}

	/// <summary>Draws the caption of band at the band's top left (not zoomed, not scrolled sideways).</summary>
	public void Paint(DeviceContext dc, C1FlexReportDesigner designer, ReportBand band, bool highlighted)
	{
		float h = Height;
		if (h <= 0)
			return;
		var brush = designer.SolidBrush;
		var rc = new RectF(0, 0, designer.ContentWidth, h);
		brush.SetColor(highlighted || band.Selected ? SelectionTheme.Selection : SelectionTheme.ControlBase);
		dc.FillRectangle(rc, brush);
		brush.SetColor(SelectionTheme.ControlShade);
		dc.DrawLine(new Point2F(0, h), new Point2F(rc.Width, h), brush, 1, null);
		if (Visibility != TopCaptionVisibility.Visible || designer.ImageStore == null)
			return;

		float iy = (h - 14) / 2;
		if (band.IsCollapsible)
		{
			bool all = band.GetSectionBands(designer).All(b_ => b_.IsCollapsed);
			bool any = band.GetSectionBands(designer).Any(b_ => b_.IsCollapsed);
			var si = designer.ImageStore.GetIcon(all ? ImageStore.Icons.SectionCollapsed : any ? ImageStore.Icons.SectionSemiExpanded : ImageStore.Icons.SectionExpanded);
			dc.DrawBitmap(si.Bitmap, new RectF(3, iy, si.Width, si.Height), 1, BitmapInterpolationMode.Linear);
		}
		var bi = designer.ImageStore.GetIcon(band.IsCollapsed ? ImageStore.Icons.BandCollapsed : ImageStore.Icons.BandExpanded);
		dc.DrawBitmap(bi.Bitmap, new RectF(20, iy, bi.Width, bi.Height), 1, BitmapInterpolationMode.Linear);

		var text = string.IsNullOrEmpty(GroupText) ? Text : Text + "   " + GroupText;
		using (var tf = C1.Util.DX.DirectWrite.TextFormat.Create(null, SelectionTheme.LabelFontFamily, null, SelectionTheme.LabelFontWeight, SelectionTheme.LabelFontStyle, SelectionTheme.LabelFontStretch, SelectionTheme.DefaultFontSize, System.Globalization.CultureInfo.CurrentUICulture.Name))
		using (var tl = C1.Util.DX.DirectWrite.TextLayout1.Create(null, text ?? string.Empty, tf, float.PositiveInfinity, h))
		{
			brush.SetColor(SelectionTheme.Foreground);
			dc.DrawTextLayout(new Point2F(40, 1), tl, brush);
		}
	}
}

/// <summary>
/// One band of the design surface: a subsection with its caption and the painters of its items.
/// Heights are in DIPs; Height is the content height at zoom 1, the caption does not zoom.
/// </summary>
internal class ReportBand
{
	private readonly C1FlexReportDesigner _designer;

	public ReportBand(C1FlexReportDesigner designer, SectionLayout layout)
	{
		_designer = designer;
		Layout = layout;
		Target = DesignTarget.CreateBand();
	}

	public SectionLayout Layout { get; }
	public List<DesignItemPainter> Items { get; } = new List<DesignItemPainter>();
	public DesignTarget Target { get; }
	public BandCaption Caption { get; } = new BandCaption();
	public bool Selected { get; set; }

	private bool _collapsed;
	/// <summary>A collapsed band shows only its caption.</summary>
	public bool IsCollapsed
	{
		get { return _collapsed; }
		set
		{
			if (_collapsed == value) return;
			_collapsed = value;
			_designer.InvalidateRT(true);
		}
	}

	/// <summary>The first band of a section carries the section's collapse button.</summary>
	public bool IsCollapsible => IsMainBandPart;
	/// <summary>The band of the section's first subsection.</summary>
	public bool IsMainBandPart => Layout.Section.Index == 0;
	/// <summary>Subsections are never table layouts in this report model.</summary>
	public bool IsTable => false;

	public float CaptionHeight => Caption.Height;
	/// <summary>Content height at zoom 1.</summary>
	public float Height => Layout.HeightDips;
	/// <summary>The content height the rulers measure: none while collapsed.</summary>
	public float UnscaledHeight => IsCollapsed ? 0f : Height;
	/// <summary>Caption plus the zoomed content (caption only while collapsed).</summary>
	public float GetHeight(float zoom) => CaptionHeight + (IsCollapsed ? 0f : Height * zoom);
	/// <summary>The y of the band's bottom edge below its top, at the zoom.</summary>
	public float GetSplitterY(float zoom) => GetHeight(zoom);

	/// <summary>The bands of the same section, in designer order.</summary>
	public IEnumerable<ReportBand> GetSectionBands(C1FlexReportDesigner designer)
	{
		return designer.Bands.Where(b_ => b_.Layout.Context == Layout.Context);
	}

	public bool SharesSection(ReportBand other) => other != null && other.Layout.Context == Layout.Context;

	/// <summary>Index of the first band of the section.</summary>
	public int GetSectionStartIndex(C1FlexReportDesigner designer)
	{
		return designer.Bands.FindIndex(b_ => b_.Layout.Context == Layout.Context);
	}

	/// <summary>The first band of the section (it stands for the whole section).</summary>
	public ReportBand GetSection(C1FlexReportDesigner designer)
	{
		return designer.Bands[GetSectionStartIndex(designer)];
	}

	/// <summary>The band to select when this one is deleted: the start of its section.</summary>
	public int GetFallbackIndex(C1FlexReportDesigner designer)
	{
		return GetSectionStartIndex(designer);
	}

	/// <summary>Where the band starts on the vertical ruler, at zoom 1.</summary>
	public float GetEffectiveHeight(C1FlexReportDesigner designer)
	{
		return designer.GetBandStartVertRulerMeasurement(designer.Bands.IndexOf(this)) / designer.ZoomFactor;
	}

	/// <summary>Fills the band's content area (the report width) as paper, in the zoomed band transform.</summary>
	public void DrawMarginRect(DeviceContext dc, C1FlexReportDesigner designer)
	{
		if (IsCollapsed)
			return;
		var rc = new RectF(0, 0, Layout.Context.Width, Height);
		designer.SolidBrush.SetColor(SelectionTheme.Surface);
		dc.FillRectangle(rc, designer.SolidBrush);
	}
}

/// <summary>
/// Cut, copy and paste of the selected fields. The clipboard holds the fields as XML written by
/// <see cref="FieldsHolder"/>; pasted fields go to the selected band (or the band of the selected
/// field) with unique names and are selected.
/// </summary>
internal class ClipboardHandler
{
	private const string Format = "C1FlexReportDesigner.FieldsHolder";
	private readonly C1FlexReportDesigner _designer;

	public ClipboardHandler(C1FlexReportDesigner designer)
	{
		_designer = designer;
	}

	private List<FieldBase> SelectedFields()
	{
		var list = new List<FieldBase>();
		foreach (var t in _designer.Selection.SelectedBands.Where(t_ => t_.IsField))
		{
			var item = t.GetItem(_designer);
			if (item != null && !item.Item.IsPlaceholder)
				list.Add(item.Item.Field);
		}
		return list;
	}

	private SubSection TargetSubSection()
	{
		var band = _designer.Selection.PrimarySelection.GetBand(_designer);
		if (band == null && _designer.Selection.HighlightedCount > 0)
			band = _designer.Selection.HighlightedBands.First().GetBand(_designer);
		return band?.Layout.Section;
	}

	public bool CanCopy => _designer.Report != null && SelectedFields().Count > 0;
	public bool CanCut => !_designer.Locked && CanCopy;
	public bool CanDelete => !_designer.Locked && _designer.Report != null && (_designer.Selection.SelectedCount > 0);

	public bool CanPaste
	{
		get
		{
			if (_designer.Locked || _designer.Report == null || TargetSubSection() == null)
				return false;
			try { return Clipboard.ContainsData(Format); }
			catch (Exception) { return false; }
		}
	}

	public void Copy()
	{
		if (!CanCopy)
			return;
		var holder = new FieldsHolder { Fields = SelectedFields() };
		var ms = new MemoryStream();
		holder.Serialize(ms);
		Clipboard.SetData(Format, System.Text.Encoding.UTF8.GetString(ms.ToArray()));
	}

	public void Cut()
	{
		if (!CanCut)
			return;
		Copy();
		_designer.DeleteSelection();
	}

	public void Paste()
	{
		if (!CanPaste)
			return;
		var xml = Clipboard.GetData(Format) as string;
		if (string.IsNullOrEmpty(xml))
			return;
		var holder = new FieldsHolder();
		holder.Deserialize(new MemoryStream(System.Text.Encoding.UTF8.GetBytes(xml)));
		var target = TargetSubSection();
		var report = _designer.Report;
		foreach (var f in holder.Fields)
		{
			f.Name = DesignerUtil.MakeUniqueFieldName(report, f.Name, true);
			target.Fields.Add(f);
		}
		_designer.UpdateFromReport();
		_designer.Selection.ClearSelection();
		foreach (var f in holder.Fields)
			_designer.SelectField(f, false, false, false);
		_designer.OnValuesChanged(ValuesChangedEventArgs.Default);
	}
}
