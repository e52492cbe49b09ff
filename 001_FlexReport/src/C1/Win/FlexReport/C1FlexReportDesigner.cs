/*
 * Implements a Direct2D-drawn report design surface that holds the report's bands, a zoom factor
 * and a scroll offset, and turns mouse and keyboard input into selection, resizing, moving and
 * field creation. Mouse input is staged: OnMouseMove hit-tests the pointer and chooses a pending
 * mouse action and cursor, OnMouseDown turns that action into an active tool, later moves are fed
 * to that tool, and OnMouseUp or a capture loss ends it through EndTrackSelection. The two
 * scrollbars are siblings placed in this control's parent, so their bounds, visibility and parent
 * are updated by hand whenever size, content rectangle or parent changes. Change events are held
 * back while a tool is active, and ValuesChanged also while suspendDepth is positive; most state
 * changes end by requesting a redraw through InvalidateRT. Brushes, stroke styles and the image
 * store are created and discarded together with the Direct2D device.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;
using C1.Util.DX.Direct2D;

namespace C1.Win.FlexReport
{
	/// <summary>
	/// A WYSIWYG designer for reports.
	/// </summary>
	[ToolboxItem(true)]
	[ToolboxBitmap(typeof(C1FlexReportDesigner), "C1FlexReportDesigner.png")]
	[Designer(typeof(DesignerRegistration))]
	public partial class C1FlexReportDesigner : DxControlBase, IRenderResourcesProvider
	{
		#region Fields

		/// <summary>
		/// Preference, persistent-state and transient-state helpers, each built in the constructor
		/// with a back-reference to this designer.
		/// </summary>
		UserPrefs userPrefs;
		UserState userState;
		TransientState transientData;
		/// <summary>
		/// Starts as the shared default layout and is replaced in the constructor by one bound to
		/// this designer; UpdateLayout is run on it after every size or content-rectangle change.
		/// </summary>
		internal CaptionLayout Geometry = CaptionLayout.Default;
		bool hasPendingChanges;
		SectionMap geometryTracker;
		/// <summary>
		/// Nesting counter: while above zero, OnValuesChanged raises no ValuesChanged event;
		/// EndTrackSelection raises it around geometry validation.
		/// </summary>
		int suspendDepth;
		Dictionary<VisualReportObject, VisualObjectDesigner2> descriptors = new Dictionary<VisualReportObject, VisualObjectDesigner2>();
		/// <summary>
		/// Ordered visual bands; hit-test results index into this list with BandIndex and into a
		/// band's Items with SubItemIndex.
		/// </summary>
		List<ReportBand> bands = new List<ReportBand>();
		/// <summary>
		/// Holds the negated scroll position, so scrolling the vertical bar to 50 gives Y = -50.
		/// </summary>
		Point2F scrollOffset = Point2F.Empty;
		float currentZoom = 1f;
		const float SnapDistance = 10f;
		const float MinZoomStep = 0.1f;
		SolidColorBrush brush;
		StrokeStyleProperties strokeProperties;
		StrokeStyle dashStrokeStyle;
		ImageStore imageStore;
		C1.Win.C1ScrollBar.C1VScrollBar verticalScrollBar;
		C1.Win.C1ScrollBar.C1HScrollBar horizontalScrollBar;
		DesignerCommandQueue undoQueue;
		bool isLoaded;
		CaptionsVisibility captionVisibility = CaptionsVisibility.All;
		/// <summary>
		/// Latest hit test, refreshed on every move, press and click.
		/// </summary>
		HitTestResult currentHit = new HitTestResult();
		/// <summary>
		/// Clone of the hit taken at mouse press; OnMouseClick acts only when the release hit
		/// equals it, and OnMouseLeave clears it.
		/// </summary>
		HitTestResult lastHitTest;
		BandSelection selectionManager;
		InplaceTextEditor textEditor;
		ParagraphEditor paragraphEditor;
		/// <summary>
		/// Tool running between a press and its release; null when idle, which is also the
		/// condition for raising selection and value events.
		/// </summary>
		MouseTool activeAction;
		/// <summary>
		/// What a left press would start at the current pointer position, as decided by the last
		/// mouse move.
		/// </summary>
		MouseMoveAction mouseAction;
		/// <summary>
		/// Band under the pointer when it is not the primary selection; OnMouseDown selects it
		/// before a resize starts.
		/// </summary>
		DesignTarget hoverInsertTarget = DesignTarget.Empty;
		object pendingFieldInfo;
		ClipboardHandler clipboard;
		Grid grid;
		FlexDesignerHostServices designerHost;
		ITooltipService tooltipService;
		IDirtyStateService dirtyState;
		bool isInplaceEditing;
		bool isDirectEditing;
		bool showRulers;
		bool isFieldDragging;
		VerticalRulerResetMode rulerResetMode;
		/// <summary>
		/// Anchor of the tooltip hover box: the pointer must stay within hoverSize of this point
		/// for a tooltip to be shown.
		/// </summary>
		Point lastHoverPoint = Point.Empty;
		Size hoverSize = SystemInformation.MouseHoverSize;

		#endregion

		#region Internal properties
		internal bool IsInplaceEditing2
		{
			get { return this.isInplaceEditing; }
			set { this.isInplaceEditing = value; }
		}

		internal bool IsDirectEditing
		{
			get { return this.isDirectEditing; }
			set { this.isDirectEditing = value; }
		}

		internal bool ShowRulers
		{
			get { return this.showRulers; }
			set { this.showRulers = value; }
		}

		internal bool IsFieldDragging
		{
			get { return this.isFieldDragging; }
			set { this.isFieldDragging = value; }
		}

		internal VerticalRulerResetMode RulerResetMode
		{
			get { return this.rulerResetMode; }
			set { this.rulerResetMode = value; }
		}

		#endregion

		#region Public properties

		/// <summary>
		/// Fired when a new report is assigned to the control.
		/// </summary>
		/// <seelso cref="Report"/>
		[Description("Fired when a new report is assigned to the control.")]
		public event EventHandler ReportChanged;

		/// <summary>
		/// Raises the <see cref="ReportChanged"/> event
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected internal virtual void OnReportChanged(EventArgs e)
		{
			// Handlers run first, then the surface is redrawn for the new report.
			if (ReportChanged != null)
			{
				ReportChanged(this, e);
			}

			InvalidateRT(true);
		}

		/// <summary>
		/// Fired when the report definition changes (e.g. fields are added or removed, their properties changed and so on).
		/// </summary>
		/// <seelso cref="Report"/>
		/// <seelso cref="SelectionChanged"/>
		[Description("Fired when the report definition changes (e.g. fields are added or removed, their properties changed and so on).")]
		public event ValuesChangedEventHandler ValuesChanged;

		/// <summary>
		/// Raises the <see cref="ValuesChanged"/> event
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnValuesChanged(ValuesChangedEventArgs e)
		{
			// Suppressed while a tool is active or suspendDepth is positive, so a drag or the
			// validation after it raises no ValuesChanged; the redraw is requested either way.
			if ((activeAction == null) && (suspendDepth == 0) && (ValuesChanged != null))
			{
				ValuesChanged(this, e);
			}

			InvalidateRT(true);
		}

		/// <summary>
		/// Fired when the user fields are selected or de-selected.
		/// </summary>
		/// <seelso cref="ValuesChanged"/>
		[Description("Fired when the user fields are selected or de-selected.")]
		public event EventHandler SelectionChanged;

		/// <summary>
		/// Raises the SelectionChanged event
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected internal virtual void OnSelectionChanged(EventArgs e)
		{
			// Suppressed while a tool is active, but the redraw still happens.
			if (activeAction == null && (SelectionChanged != null))
			{
				SelectionChanged(this, e);
			}

			InvalidateRT(true);
		}

		/// <summary>
		/// Forwards the paragraph editor's selection change as this control's SelectionChanged;
		/// unlike OnSelectionChanged it neither checks for an active tool nor redraws.
		/// </summary>
		private void FieldSelector_ParagraphSelectionChanged(object sender, EventArgs e)
		{
			//Bounce the event
			if (SelectionChanged != null)
			{
				SelectionChanged(this, e);
			}
		}

		private void FieldSelector_SelectionChanged(object sender, EventArgs e)
		{
			//Bounce the event
			if (SelectionChanged != null)
			{
				SelectionChanged(this, e);
			}
		}

		/// <summary>
		/// Fired when the designer's ZoomFactor property has changed.
		/// </summary>
		[Description("Fired when the designer's ZoomFactor property has changed.")]
		public event EventHandler ZoomFactorChanged;

		/// <summary>
		/// Raises the ZoomFactorChanged event
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnZoomFactorChanged(EventArgs e)
		{
			// No redraw here; callers that change the zoom handle repainting themselves.
			if (ZoomFactorChanged != null)
			{
				ZoomFactorChanged(this, e);
			}
		}

		#endregion

		#region Events

		/// <summary>
		/// Fired when the user drops a new report field on the design surface.
		/// </summary>
		[Description("Fired when the user drops a new report field on the design surface.")]
		public event CreateFieldEventHandler CreateField;

		/// <summary>
		/// Raises the <see cref="CreateField"/> event
		/// </summary>
		/// <param name="e">A <see cref="CreateFieldEventArgs"/> that contains the event data.</param>
		protected internal virtual void OnCreateField(CreateFieldEventArgs e)
		{
			if (CreateField != null)
			{
				CreateField(this, e);
			}

			InvalidateRT(true);
		}

		/// <summary>
		/// Fired when paragraph editor loses focus.
		/// </summary>
		[Description("Fired when paragraph editor loses focus.")]
		public event System.ComponentModel.CancelEventHandler ParagraphEditorLostFocus;

		/// <summary>
		/// Raises the <see cref="ParagraphEditorLostFocus"/> event
		/// </summary>
		/// <param name="e">A <see cref="CancelEventArgs"/> that contains the event data.</param>
		protected internal void OnParagraphEditorLostFocus(System.ComponentModel.CancelEventArgs e)
		{
			if (ParagraphEditorLostFocus != null)
			{
				ParagraphEditorLostFocus(this, e);
			}
		}

		/// <summary>
		/// Fired when inplace editing (either plain field or paragraph) starts or ends.
		/// </summary>
		[Description("Fired when inplace editing (either plain field or paragraph) starts or ends.")]
		public event EventHandler InplaceEditingChanged;

		/// <summary>
		/// Raises the <see cref="InplaceEditingChanged"/> event
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected internal void OnInplaceEditingChanged(EventArgs e)
		{
			if (InplaceEditingChanged != null)
			{
				InplaceEditingChanged(this, e);
			}
		}

		#endregion

		#region Constructors

		/// <summary>
		/// Creates an instance of C1FlexReportDesigner class.
		/// </summary>
		public C1FlexReportDesigner()
		{
			C1.Util.Licensing.ProviderInfo.Validate(typeof(C1FlexReportDesigner), this);

			// Helpers are constructed first, each holding this designer, and the paragraph
			// editor's selection events are wired so they surface as SelectionChanged.
			userPrefs = new UserPrefs(this);
			userState = new UserState(this);
			transientData = new TransientState(this);
			Geometry = new CaptionLayout(this);
			undoQueue = new DesignerCommandQueue(this);
			selectionManager = new BandSelection(this);
			clipboard = new ClipboardHandler(this);
			grid = new Grid(this);
			textEditor = new InplaceTextEditor(this);
			paragraphEditor = new ParagraphEditor(this);
			paragraphEditor.ParagraphSelectionChanged += FieldSelector_ParagraphSelectionChanged;
			paragraphEditor.SelectionChanged += FieldSelector_SelectionChanged;
			// Layout is updated before CreateScrollBars, whose final UpdateScrollBars call sizes
			// the bars from the band offsets and the content rectangle.
			Geometry.UpdateLayout();

			CreateScrollBars();

			IsInplaceEditing2 = false;
			IsDirectEditing = false;
			ShowRulers = true;
			IsFieldDragging = true;
			RulerResetMode = VerticalRulerResetMode.Section;
		}

		/// <inheritdoc />
		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
		}

		#endregion

		#region Scrolling

		/// <summary>
		/// The bars are created without a parent; OnParentChanged attaches them to this control's
		/// parent. Both share one ValueChanged handler that tells the axes apart by sender.
		/// </summary>
		private void CreateScrollBars()
		{
			//vertical scrollbar
			verticalScrollBar = new C1.Win.C1ScrollBar.C1VScrollBar();
			verticalScrollBar.Cursor = Cursors.Default;
			verticalScrollBar.SmallChange = 4;
			verticalScrollBar.ValueChanged += ScrollBar_ValueChanged;

			//horizontal scrollbar
			horizontalScrollBar = new C1.Win.C1ScrollBar.C1HScrollBar();
			horizontalScrollBar.Cursor = Cursors.Default;
			horizontalScrollBar.SmallChange = 4;
			horizontalScrollBar.ValueChanged += ScrollBar_ValueChanged;

			UpdateScrollBars();
		}

		/// <summary>
		/// The scroll range is the layout length plus half the viewport, so the end of the layout
		/// can be scrolled to mid-view. Example: layout height 800 and content height 600 give
		/// Maximum 1100 and LargeChange min(300, 1100) = 300; a layout height of 250 with no
		/// current scroll disables the bar.
		/// </summary>
		private void UpdateScrollBars()
		{
			if (verticalScrollBar != null)
			{
				// The value GetBandsOffset returns for -1 is used as the total layout height.
				var layoutHeight = GetBandsOffset(-1);

				// Negated because scrollOffset stores the content shift, not the scroll position.
				var yoffset = (int)System.Math.Round(-scrollOffset.Y);

				if ((layoutHeight <= ContentRect.Height/2) && (yoffset <= 0))
				{
					verticalScrollBar.Enabled = false;
				}
				else
				{
					verticalScrollBar.Maximum = (int)System.Math.Round(layoutHeight + ContentRect.Height / 2f);
					verticalScrollBar.LargeChange = System.Math.Min(ContentRect.Height / 2, verticalScrollBar.Maximum);
					verticalScrollBar.Enabled = true;
				}
				// The value is clamped to the current Maximum; when the bar is disabled, Maximum
				// keeps whatever it held before.
				verticalScrollBar.Value = yoffset > verticalScrollBar.Maximum ? verticalScrollBar.Maximum : yoffset;
			}

			if (horizontalScrollBar != null)
			{
				// Same rules as the vertical axis, using the layout width.
				var layoutWidth = GetLayoutWidth();

				var xoffset = (int)System.Math.Round(-scrollOffset.X);

				if ((layoutWidth <= ContentRect.Width/2) && (xoffset <= 0))
				{
					horizontalScrollBar.Enabled = false;
				}
				else
				{
					horizontalScrollBar.Maximum = (int)System.Math.Round(layoutWidth + ContentRect.Width/2f);
					horizontalScrollBar.LargeChange = System.Math.Min(ContentRect.Width / 2, horizontalScrollBar.Maximum);
					horizontalScrollBar.Enabled = true;
				}
				horizontalScrollBar.Value = xoffset > horizontalScrollBar.Maximum ? horizontalScrollBar.Maximum : xoffset;
			}
		}

		/// <summary>
		/// Only the axis of the bar that moved takes its new value; the other keeps its current
		/// offset. ClampScrollOffset's result decides whether a redraw is needed.
		/// </summary>
		private void ScrollBar_ValueChanged(object sender, EventArgs e)
		{
			var sx = sender == horizontalScrollBar ? -horizontalScrollBar.Value : scrollOffset.X;
			var sy = sender == verticalScrollBar ? -verticalScrollBar.Value : scrollOffset.Y;
			if (ClampScrollOffset(sx, sy))
			{
				InvalidateRT(true);
			}
		}

		/// <summary>
		/// Bounds are in parent coordinates because the bars are siblings: the vertical bar sits 4
		/// px right of the content rectangle and is 16 px wide, so Left 10 and ContentRect.Right
		/// 500 put it at x = 514. A collapsed content rectangle still leaves each bar at least 1
		/// px.
		/// </summary>
		private void UpdateScrollBounds()
		{
			if (verticalScrollBar != null)
			{
				verticalScrollBar.Bounds = new Rectangle(Left + ContentRect.Right + 4, Top + ContentRect.Top, 16, ContentRect.Height);
				if (verticalScrollBar.Height <= 0)
				{
					verticalScrollBar.Height = 1;
				}

				// Keeps the bar above this control in the parent's z-order.
				verticalScrollBar.BringToFront();
			}

			if (horizontalScrollBar != null)
			{
				horizontalScrollBar.Bounds = new Rectangle(Left + ContentRect.Left, Top + ContentRect.Bottom + 4, ContentRect.Width, 16);
				if (horizontalScrollBar.Width <= 0)
				{
					horizontalScrollBar.Width = 1;
				}

				horizontalScrollBar.BringToFront();
			}
		}

		#endregion

		/// <summary>
		/// Overridden to handle the <see cref="Control.Invalidated"/> event.
		/// </summary>
		/// <param name="e">The <see cref="InvalidateEventArgs"/> instance containing the event data.</param>
		protected override void OnInvalidated(InvalidateEventArgs e)
		{
			// Routes ordinary control invalidation into a render-target redraw.
			InvalidateRT(true);
			base.OnInvalidated(e);
		}

		/// <summary>
		/// Overridden to forward <see cref="Control.VisibleChanged"/> to scrollbars.
		/// </summary>
		/// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			// Visibility is mirrored by hand since sibling controls do not follow this control's
			// Visible.
			if (verticalScrollBar != null)
			{
				verticalScrollBar.Visible = Visible;
			}

			if (horizontalScrollBar != null)
			{
				horizontalScrollBar.Visible = Visible;
			}
		}

		/// <summary>
		/// Gets the control background color.
		/// </summary>
		protected override ColorF ControlBackColor
		{
			// Background color comes from the selection theme.
			get { return SelectionTheme.ControlMuted; }
		}

		/// <summary>
		/// Overridden to notify child components (such as scrollbars) about changes and to perform layout upkeeping.
		/// </summary>
		/// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
		protected override void OnContentRectChanged(EventArgs e)
		{
			base.OnContentRectChanged(e);

			// Any in-place edit is ended before the layout and scrollbars are recomputed for the
			// new content rectangle.
			EndInplaceEditing(false);

			Geometry.UpdateLayout();

			UpdateScrollBounds();
			UpdateScrollBars();
		}

		/// <summary>
		/// Overridden to forward <see cref="Control.ParentChanged"/> events to scrollbars.
		/// </summary>
		/// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);

			// The bars move with this control into its new parent; the constructor has already
			// created both.
			verticalScrollBar.Parent = Parent;
			horizontalScrollBar.Parent = Parent;

			UpdateScrollBounds();
		}

		/// <summary>
		/// Overridden to perform layout upkeeping.
		/// </summary>
		/// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);

			// Unlike OnContentRectChanged, a size change leaves in-place editing running.
			Geometry.UpdateLayout();

			UpdateScrollBounds();
			UpdateScrollBars();
		}

		#region Focus

		/// <summary>
		/// Overridden to force repaint.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnLostFocus(EventArgs e)
		{
			// Redraws on losing focus before the base handler runs; on gaining focus the redraw
			// comes after it.
			InvalidateRT(true);
			base.OnLostFocus(e);
		}

		/// <summary>
		/// Overridden to force repaint.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			InvalidateRT(true);
		}

		#endregion

		#region Hot-tracking & Mouse interaction

		/// <summary>
		/// Maps a hit to tooltip text; null means no tooltip for that spot.
		/// </summary>
		private string GetHotSpotToolTip(HitTestResult hs)
		{
			switch (hs.Type)
			{
				case HitTestKind.ReportSelector2:
					return FlexDesigner.Strings.Tooltips.ReportSelector;
				case HitTestKind.LeftRuler:
				case HitTestKind.TopRuler:
					return null;
				case HitTestKind.LeftIndicatorMargin2:
					return FlexDesigner.Strings.Tooltips.LeftIndicatorMargin;
				case HitTestKind.SectionCollapseButton2:
					return FlexDesigner.Strings.Tooltips.SectionCollapseButton;
				case HitTestKind.BandCollapseButton2:
					return FlexDesigner.Strings.Tooltips.BandCollapseButton;
				case HitTestKind.BandCaption:
					// For band captions the section, its type and its group are looked up to
					// choose between group, main-section and sub-section texts.
					var bl = bands[hs.BandIndex];
					var bp = bands[hs.BandIndex].Layout;
					var sec = bp.Context.ReportSection;
					var secType = sec.Type;
					var gi = GetGroupIdx(sec);
					var gr = gi == -1 ? null : Report.Groups[gi];
					if (gr != null)
					{
						// The low bit of the section type picks the header or footer format; gi +
						// 1 gives a 1-based group number, so group index 0 shows as 1. The
						// arguments follow as section name, section index, group name, GroupBy,
						// KeepTogether and Sort.
						return string.Format((((int)secType) & 1) != 0 ? FlexDesigner.Strings.Tooltips.BandCaption_GroupHeaderFmt : FlexDesigner.Strings.Tooltips.BandCaption_GroupFooterFmt, gi + 1, sec.Name, bp.Section.Index, gr.Name, gr.GroupBy, gr.KeepTogether, gr.Sort);
					}
					// Main band parts of non-group sections get a fixed text per section type; any
					// other type gets no tooltip.
					if (bl.IsMainBandPart)
					{
						switch (secType)
						{
							case SectionTypeEnum.Detail:
								return FlexDesigner.Strings.Tooltips.BandCaption_Detail;
							case SectionTypeEnum.Header:
								return FlexDesigner.Strings.Tooltips.BandCaption_Header;
							case SectionTypeEnum.Footer:
								return FlexDesigner.Strings.Tooltips.BandCaption_Footer;
							case SectionTypeEnum.PageHeader:
								return FlexDesigner.Strings.Tooltips.BandCaption_PageHeader;
							case SectionTypeEnum.PageFooter:
								return FlexDesigner.Strings.Tooltips.BandCaption_PageFooter;
						}
						return null;
					}
					// Sub-sections are described by section index and section type.
					return string.Format(FlexDesigner.Strings.Tooltips.BandCaption_SubSectionFmt, bp.Section.Index, secType);
				case HitTestKind.Spacer:
					return null;
				case HitTestKind.Field2:
					var fo = bands[hs.BandIndex].Items[hs.SubItemIndex];
					// Placeholders get no tooltip; real fields show name, runtime type name and
					// their Left, Top, Width and Height.
					if (fo.Item.IsPlaceholder)
					{
						return null;
					}
					var fld = fo.Item.Field;
					return string.Format(FlexDesigner.Strings.Tooltips.FieldInfoFmt, fld.Name, fld.GetType().Name, fld.Left, fld.Top, fld.Width, fld.Height);
				case HitTestKind.None2:
				case HitTestKind.Background:
					return null;
				default:
					return null;
			}
		}

		/// <summary>
		/// Raises the <see cref="Control.MouseEnter"/> event.
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnMouseEnter(EventArgs e)
		{
			base.OnMouseEnter(e);
		}

		/// <summary>
		/// Overridden to reset the hot-tracking state.
		/// </summary>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			
			// Clears hover and press state so a later click cannot match a hit recorded before the
			// pointer left.
			currentHit.Reset();
			lastHitTest = null;
			
			InvalidateRT(true);
		}

		/// <summary>
		/// Overridden to implement custom mouse move central handler.
		/// </summary>
		/// <param name="e">A <see cref="MouseEventArgs" /> that contains the event data.</param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			// The previous target is captured before the new hit test so a change of hovered
			// target triggers a redraw; while IsFieldDragging is set, prev is Empty and every move
			// redraws.
			var prev = IsFieldDragging ? DesignTarget.Empty : DesignTarget.Create(this, currentHit.BandIndex, currentHit.SubItemIndex);
			hoverInsertTarget = DesignTarget.Empty;

			// Hit-tests with the current capture state.
			currentHit = HitTest2(e.X, e.Y, Capture, 4);

			var curr = DesignTarget.Create(this, currentHit.BandIndex, currentHit.SubItemIndex);

			var redraw = IsFieldDragging || curr != prev;

			if (activeAction == null)
			{
				if (!Locked)
				{
					// In field-creation mode the cursor stays a cross and target analysis is
					// skipped.
					if (mouseAction == MouseMoveAction.CreateField)
					{
						Cursor = Cursors.Cross;
					}
					else if (!curr.IsLocked && !bands[currentHit.BandIndex].IsCollapsed)
					{
						var currBand = DesignTarget.Create(this, currentHit.BandIndex, -1);

						var hotFld = selectionManager.PrimarySelection;
						// The pending action is computed against the primary selection when the
						// pointer is over it or over its band; isSingleField lets
						// GetMouseMoveAction tell a lone selected field from a multi-selection.
						if ((hotFld == curr) || (hotFld == currBand))
						{
							//Tell user what can be done with hot field or hot band
							var isSingleField = hotFld.IsField && selectionManager.SelectedCount == 1;
							mouseAction = GetMouseMoveAction(e.X, e.Y, hotFld, isSingleField);
							Cursor = DesignerUtil.GetCursorForAction(mouseAction);
						}
						else if (currBand.IsValid)
						{
							mouseAction = GetMouseMoveAction(e.X, e.Y, currBand, false);
							hoverInsertTarget = currBand;
							Cursor = DesignerUtil.GetCursorForAction(mouseAction);
						}
						else
						{
							mouseAction = MouseMoveAction.None;
							Cursor = Cursors.Default;
						}
					}
					else
					{
						mouseAction = MouseMoveAction.None;
						Cursor = Cursors.Default;
					}
				}

				// Tooltips appear only when no action is pending. With a 4x4 hover size and anchor
				// (100,100), a move to (102,101) shows the tip; a move to (105,100) re-anchors
				// there and clears it.
				if (mouseAction == MouseMoveAction.None)
				{
					if (this.tooltipService != null)
					{
						if (Math.Abs(lastHoverPoint.X - e.X) < hoverSize.Width
							&& Math.Abs(lastHoverPoint.Y - e.Y) < hoverSize.Height)
						{
							var s = GetHotSpotToolTip(currentHit);
							this.tooltipService.SetToolTip(this, s);
						}
						else
						{
							lastHoverPoint = new Point(e.X, e.Y);
							this.tooltipService.ClearToolTip(this);
						}
					}
				}
			}
			else
			{
				// With a tool active the move is handed to it, and its return value decides the
				// redraw; the third argument is false only when Alt alone is held.
				mouseAction = MouseMoveAction.None;
				redraw = activeAction.UpdateMouse(e, currentHit, !(ModifierKeys == Keys.Alt));
			}

			if(redraw)
			{
				InvalidateRT(true);
			}

			base.OnMouseMove(e);
		}

		/// <inheritdoc />
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			// Any button takes focus, but only the left button goes on to start a tool.
			Focus();

			if (e.Button != MouseButtons.Left)
			{
				return;
			}

			// A fresh hit test without capture, since the pending action came from the last move.
			currentHit = HitTest2(e.X, e.Y, false, 4);

			if (activeAction == null)
			{
				switch (mouseAction)
				{
					case MouseMoveAction.None:
					{
						//Start rubber band selecting here
						if (currentHit.ClientPoint != null)
						{
							// Rubber-band selection starts only when the hit carries a client
							// point.
							activeAction = new SelectionTool(this, currentHit);
							Cursor = Cursors.Cross;
						}
					}
						break;
					case MouseMoveAction.ResizeTopLeft:
					case MouseMoveAction.ResizeTop:
					case MouseMoveAction.ResizeTopRight:
					case MouseMoveAction.ResizeRight:
					case MouseMoveAction.ResizeBottomRight:
					case MouseMoveAction.ResizeBottom:
					case MouseMoveAction.ResizeBottomLeft:
					case MouseMoveAction.ResizeLeft:
					{
						if (!Locked)
						{
							//Select the band under the mouse before resizing it.
							if (hoverInsertTarget.IsValid)
							{
								// The hovered band is selected first so the resize tool acts on
								// it.
								selectionManager.SelectBand(hoverInsertTarget, true, true);
								hoverInsertTarget = DesignTarget.Empty;
							}

							activeAction = new ResizeTool(this, currentHit, mouseAction, false);
						}
					}
						break;
					case MouseMoveAction.Move:
					{
						if (!Locked)
						{
							var addBand = false;
							// Ctrl+drag duplicates: each selected field is copied at its own
							// bounds, the copies replace the selection, and the primary
							// selection's object index is put into the hit so the drag tool moves
							// the copies.
							if (ModifierKeys == Keys.Control)
							{
								var selectedFields = Selection.SelectedBands.Where(s => s.IsField).ToList();
								selectionManager.ClearSelection();
								int foundSectionIdx;
								int foundObjectIdx;
								foreach (var f in selectedFields)
								{
									if (f.GetBandAndModelIndices(this, out foundSectionIdx, out foundObjectIdx))
									{
										var foundBand = bands[foundSectionIdx];
										var findItem = foundBand.Items[foundObjectIdx].Item;
										var copy = AddField(foundSectionIdx, findItem.Bounds, (FieldLayoutItem)findItem);
										selectionManager.SelectBand(copy.Content, false, false);
									}
								}

								selectionManager.PrimarySelection.GetBandAndModelIndices(this, out foundSectionIdx, out foundObjectIdx);
								currentHit.HotObject(foundObjectIdx, selectionManager.PrimarySelection);

								addBand = true;
							}

							activeAction = new FieldDragTool(this, currentHit, e, addBand);
						}
					}
						break;
					case MouseMoveAction.CreateField:
					{
						if (currentHit.ClientPoint != null)
						{
							//Start default field creation here.
							var logi = currentHit.ClientPoint.Value;
							logi.Scale(1 / ZoomFactor);
							var dt = AddField(currentHit.BandIndex, new RectF(logi.X, logi.Y, 1, 1), null);
							selectionManager.SelectBand(dt.Content, true, true);
							int newSectionIdx;
							int newObjectIdx;
							selectionManager.PrimarySelection.GetBandAndModelIndices(this, out newSectionIdx, out newObjectIdx);
							currentHit.HotObject(newObjectIdx, selectionManager.PrimarySelection);
							activeAction = new ResizeTool(this, currentHit, MouseMoveAction.ResizeBottomRight, true);
							Cursor = Cursors.Cross;
						}
					}
						break;
				}

				if (activeAction != null)
				{
					// Only tools reporting IsPersistent snapshot undo state, and the snapshot is
					// taken before the tool changes anything.
					if (activeAction.IsPersistent)
					{
						UndoSaveState();
					}
					if (this.tooltipService != null)
					{
						this.tooltipService.ClearToolTip(this);
					}
				}
			}

			// Stored for OnMouseClick, which compares it with the hit at release.
			lastHitTest = currentHit.Clone();
			InvalidateRT(true);
		}

		/// <inheritdoc />
		protected override void OnMouseClick(MouseEventArgs e)
		{
			base.OnMouseClick(e);
			currentHit = HitTest2(e.X, e.Y, false, 4);

			// A click acts only when press and release hit the same result, by HitTestResult
			// equality.
			if (lastHitTest == currentHit)
			{
				switch (currentHit.Type)
				{
					case HitTestKind.LeftRuler:
					case HitTestKind.TopRuler:
					case HitTestKind.LeftIndicatorMargin2:
						break;
					case HitTestKind.Field2:
						// Ctrl or Shift held alone means extend the selection rather than replace
						// it.
						var cs = (Control.ModifierKeys == Keys.Control) || (Control.ModifierKeys == Keys.Shift);

						var selectSectionEx = false;
						// A plain click on the only selected field, when its designer can edit
						// text, ends tracking and starts editing through HandleEmptyKey instead of
						// reselecting.
						if (!cs && selectionManager.SelectedCount == 1 && selectionManager.PrimarySelection == currentHit.Target)
						{
							var fl = bands[currentHit.BandIndex].Items[currentHit.SubItemIndex].Item;
							if ((fl != null) && (fl.Designer != null) && fl.Designer.CanEditText)
							{
								selectSectionEx = true;

								EndTrackSelection(false);
								HandleEmptyKey();
							}
						}
						if (!selectSectionEx)
						{
							selectionManager.SelectBand(currentHit.Target, !cs, false);
						}
						break;
					case HitTestKind.SectionCollapseButton2:
						// If every band of the section is expanded, all collapse; otherwise all
						// expand. With three bands and one collapsed, all three expand.
						var collapseSection = bands[currentHit.BandIndex].GetSectionBands(this).All(band => !band.IsCollapsed);
						bands[currentHit.BandIndex].GetSectionBands(this).ToList().ForEach(band => band.IsCollapsed = collapseSection);
						// Collapsing changes the layout height, so the scroll range is recomputed.
						UpdateScrollBars();
						break;
					case HitTestKind.BandCollapseButton2:
						var bl = bands[currentHit.BandIndex];
						bl.IsCollapsed = !bl.IsCollapsed;
						UpdateScrollBars();
						break;
					case HitTestKind.BandCaption:
						// With all captions shown, clicking an already selected main band caption
						// selects its group; otherwise only that band. Other caption modes always
						// select the group.
						if (captionVisibility == CaptionsVisibility.All)
						{
							if (selectionManager.SelectedBands.Contains(currentHit.Target) && bands[currentHit.BandIndex].IsMainBandPart)
							{
								selectionManager.SelectBandGroup(
									currentHit.Target,
									!(ModifierKeys == Keys.Control),
									false
								);
							}
							else
							{
								selectionManager.SelectBand(
									currentHit.Target,
									!(ModifierKeys == Keys.Control),
									false
								);
							}
						}
						else
						{
							selectionManager.SelectBandGroup(
								currentHit.Target,
								!(ModifierKeys == Keys.Control),
								false
							);
						}
						break;
					case HitTestKind.Spacer:
						selectionManager.SelectBand(
							currentHit.Target,
							!(ModifierKeys == Keys.Control),
							false
						);
						break;
					// Clicking the background or the report selector empties the selection.
					case HitTestKind.Background:
						selectionManager.ClearSelection();
						break;
					case HitTestKind.ReportSelector2:
						selectionManager.ClearSelection();
						break;
				}
			}
		}

		/// <inheritdoc />
		protected override void OnMouseUp(MouseEventArgs e)
		{
			// Releasing the mouse completes the active tool rather than cancelling it.
			EndTrackSelection(false);

			base.OnMouseUp(e);
		}

		/// <inheritdoc />
		protected override void OnMouseCaptureChanged(EventArgs e)
		{
			// Losing capture also completes the tool, so a drag interrupted elsewhere keeps its
			// result.
			if (!Capture)
			{
				EndTrackSelection(false);
			}

			base.OnMouseCaptureChanged(e);
		}

		/// <summary>
		/// Clears the pending action, finishes any tool and resets the cursor, even when no tool
		/// was running.
		/// </summary>
		private void EndTrackSelection(bool cancel)
		{
			mouseAction = MouseMoveAction.None;
			if (activeAction != null)
			{
				var ip = activeAction;
				// activeAction is cleared before Complete or Cancel, so selection and value events
				// raised during completion are no longer suppressed.
				activeAction = null;

				if (cancel)
				{
					ip.Cancel();
				}
				else
				{
					ip.Complete();
				}

				pendingFieldInfo = null;

				// Geometry validation runs with suspendDepth raised, so its changes raise no
				// ValuesChanged.
				suspendDepth++;
				ValidateReportGeometry();
				suspendDepth--;
			}
			Cursor = Cursors.Default;
		}

		/// <inheritdoc />
		protected override bool IsInputKey(Keys keyData)
		{
			// These combinations count as input keys, so arrows, Tab, Return and the undo, redo
			// and zoom chords reach the key handlers instead of dialog navigation.
			switch (keyData)
			{
				case Keys.Tab:
				case Keys.Return:
				case Keys.Left:
				case Keys.Up:
				case Keys.Right:
				case Keys.Down:
				case Keys.Tab | Keys.Shift:
				case Keys.Left | Keys.Shift:
				case Keys.Up | Keys.Shift:
				case Keys.Right | Keys.Shift:
				case Keys.Down | Keys.Shift:
				case Keys.Left | Keys.Control:
				case Keys.Up | Keys.Control:
				case Keys.Right | Keys.Control:
				case Keys.Down | Keys.Control:
				case Keys.Control | Keys.Y:
				case Keys.Control | Keys.Z:
				case Keys.Control | Keys.Add:
				case Keys.Control | Keys.Subtract:
				case Keys.Left | Keys.Alt:
				case Keys.Up | Keys.Alt:
				case Keys.Right | Keys.Alt:
				case Keys.Down | Keys.Alt:
				case Keys.Left | Keys.Shift | Keys.Alt:
				case Keys.Up | Keys.Shift | Keys.Alt:
				case Keys.Right | Keys.Shift | Keys.Alt:
				case Keys.Down | Keys.Shift | Keys.Alt:
					return true;
			}

			return base.IsInputKey(keyData);
		}

		/// <summary>
		/// Overridden to implement {F2} key.
		/// </summary>
		/// <param name="e">A <see cref="KeyEventArgs" /> that contains the event data.</param>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			// F2 starts editing through HandleEmptyKey and skips the base handler, so KeyDown is
			// not raised for it.
			if (e.KeyCode == Keys.F2)
			{
				HandleEmptyKey();
			}
			else
			{
				base.OnKeyDown(e);
			}
		}

		/// <summary>
		/// A character typed on the designer starts editing the selected field with that character.
		/// </summary>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			// Printable characters left unhandled by KeyPress subscribers go to HandleKeyPress.
			if (!e.Handled && !char.IsControl(e.KeyChar))
				HandleKeyPress(e.KeyChar);
		}

		#endregion

		#region Rendering

		/// <inheritdoc />
		protected override void CreateDeviceResources()
		{
			base.CreateDeviceResources();

			// One shared brush is created per device; callers set its color as they draw.
			brush = SolidColorBrush.Create(D2DDeviceContext, ColorF.Black);
			strokeProperties = new C1.Util.DX.Direct2D.StrokeStyleProperties();
			strokeProperties.LineJoin = LineJoin.Miter;
			// A maximal miter limit keeps sharp corners from being beveled.
			strokeProperties.MiterLimit = float.MaxValue;
			strokeProperties.DashCap = CapStyle.Square;
			strokeProperties.DashStyle = DashStyle.Custom;
			const float dw = 0.5f;
			const float dmult = 6;
			// Direct2D custom dashes are in multiples of the stroke width: 6 * 0.55 / 0.5 = 6.6 on
			// and 6 * 0.51 / 0.5 = 6.12 off.
			var dashes = new[] { dmult * 0.55f / dw, dmult * 0.51f / dw };
			dashStrokeStyle = StrokeStyle.Create(D2DFactory, ref strokeProperties, dashes);

			// The image store is tied to the device and is rebuilt whenever device resources are
			// recreated.
			imageStore = new ImageStore(this);
		}

		/// <inheritdoc />
		protected override void DiscardDeviceResources()
		{
			// Released in reverse of creation before the base class drops the device itself.
			DXUtil.Dispose(ref brush);
			DXUtil.Dispose(ref dashStrokeStyle);

			imageStore.Dispose();
			imageStore = null;

			base.DiscardDeviceResources();
		}

		/// <inheritdoc />
		protected override void ContentRectChanged()
		{
			base.ContentRectChanged();
		}

		/// <inheritdoc />
		protected override void PrepareContentForRender()
		{
			base.PrepareContentForRender();
		}

		#endregion

	}
}
