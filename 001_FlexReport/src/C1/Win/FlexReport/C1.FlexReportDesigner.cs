/*
 * Provides the report designer's public surface for zoom, host services, state access and the
 * toolbar-style actions and queries that act on the current selection. Selected items are
 * addressed by band and item index into the bands list. Every mutating action follows the same
 * order: return early on an empty or too small selection, call UndoSaveState, raise suspendDepth
 * for the batch and lower it in finally, then raise OnValuesChanged once. While the inline
 * paragraph editor is active, the font, colour and background actions and queries go to the
 * editor's text selection and skip the undo and notification steps. Each query returns the value
 * that all selected items share, or null when they differ.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using C1.Win.C1Document;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;

namespace C1.Win.FlexReport
{
    /// <summary>
    /// Interactive report designer control.
    /// </summary>
    public partial class C1FlexReportDesigner : DxControlBase, IRenderResourcesProvider
    {
        #region State

        /// <summary>
        /// Gets the user preferences.
        /// </summary>
        [Browsable(false)]
        public UserPrefs Preferences
        {
            get { return userPrefs; }
        }

        /// <summary>
        /// Gets the user state.
        /// </summary>
        [Browsable(false)]
        public UserState State
        {
            get { return userState; }
        }

        /// <summary>
        /// Gets the transient state (which is not written anywhere).
        /// </summary>
        [Browsable(false)]
        public TransientState TransientState
        {
            get { return transientData; }
        }

        #endregion State

        #region Host services

        /// <summary>
        /// Gets or sets host-supplied services.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public FlexDesignerHostServices HostServices
        {
            get
            {
                return designerHost;
            }
            set
            {
                // The tooltip and dirty-state services are fetched from the host only when the
                // assigned host is non-null, and they are cached in fields. DirtyStateService
                // returns the cached instance, so it is only useful after a host has been
                // assigned.
                designerHost = value;
                if (designerHost != null)
                {
                    tooltipService = designerHost.GetTooltipService();
                    dirtyState = designerHost.GetDirtyStateService();
                }
            }
        }

        /// <summary>
        /// Gets the IDirtyStateService instance provided by the host environment.
        /// May be null if the host does not provide an implementation of IDirtyStateService.
        /// </summary>
        [Browsable(false)]
        public IDirtyStateService DirtyStateService
        {
            get { return dirtyState; }
        }

        #endregion Host services

        #region Layout

        /// <summary>
        /// Gets the minimum allowed zoom factor.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public float MinZoomFactor
        {
            // Lower bound for the clamp in the ZoomFactor setter; 0.1 means one tenth of actual
            // size.
            get { return 0.1f; }
        }

        /// <summary>
        /// Gets the maximum allowed zoom factor.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public float MaxZoomFactor
        {
            // Upper bound for the same clamp; 10 means ten times actual size.
            get { return 10f; }
        }

        /// <summary>
        /// Gets or sets the zoom factor (1 is actual size).
        /// </summary>
        [DefaultValue(1f)]
        [C1Description("C1FlexReportDesigner.ZoomFactor", "Gets or sets the zoom factor (1 is actual size).")]
        public float ZoomFactor
        {
            get
            {
                return currentZoom;
            }
            set
            {
                // The equality test sees the raw value before clamping. A request of 20 while
                // already at 10 is therefore not stopped here: it clamps to 10 and the rest of the
                // setter still runs.
                if (value == currentZoom) return;
                // Clamps the request to the allowed range, so 15 becomes 10 and 0.05 becomes 0.1.
                value = Math.Max(MinZoomFactor, Math.Min(MaxZoomFactor, value));

                // determine topOffset using pre-zoom layout.
                float topOffset = -scrollOffset.Y;
                // Keeps the band at the top of the view anchored. If a band is found under the
                // content rectangle's top-left corner, topOffset is rebuilt from the new-zoom
                // layout. Otherwise it keeps the current vertical scroll distance unscaled.
                int bIndex;
                Point2F? bandStartPoint, bandOffsetPoint;
                if (FindBandAt(ContentRect.Left, ContentRect.Top, false, out bIndex, out bandStartPoint, out bandOffsetPoint))
                {
                    // Sums the heights of all bands above the found one, measured at the new zoom.
                    // Two bands of 40 and 60 at the new zoom give 100.
                    topOffset = bands.Take(bIndex).Aggregate(0f, (s, b) => s + b.GetHeight(value));
                    // When FindBandAt reports a start point, its Y is added as given. Otherwise
                    // the band's caption height is added, followed by the scaled distance into the
                    // band.
                    if (bandStartPoint.HasValue)
                        topOffset += bandStartPoint.Value.Y;
                    else
                    {
                        topOffset += bands[bIndex].CaptionHeight;
                        // With no caption at the view top, the distance into the band is scaled by
                        // the zoom ratio. Going from 1 to 2 with 15 units into the band gives 30,
                        // rounded to a whole unit.
                        topOffset += (int)Math.Round(bandOffsetPoint.Value.Y * (value / currentZoom));
                    }
                }


                // changing zoom factor will mess up scrollposition, so compute the new one and change it
                int leftOffset = (int)Math.Round(-scrollOffset.X * (value / currentZoom));
                // currentZoom is updated only after both offsets are computed, because each of
                // them uses the old zoom as the denominator of the ratio.
                currentZoom = value;
                // Both offsets are passed negated, matching the sign convention of scrollOffset
                // (topOffset started as -scrollOffset.Y). For X, a scrollOffset.X of -100 going
                // from zoom 1 to 1.5 gives a leftOffset of 150, which is passed as -150.
                ClampScrollOffset(-leftOffset, -topOffset);
                // Layout is recomputed after the new scroll offset is set and before the repaint
                // request, so drawing uses the geometry of the new zoom.
                ComputeLayout();
                InvalidateRT(true);
                OnZoomFactorChanged(EventArgs.Empty);
            }
        }

        #endregion Layout


        #region complex design-time action


        /// <summary>
        /// Performs an alignment operation to all selected fields.
        /// </summary>
        /// <param name="ao">The requested alignment.</param>
        public void DoAlignSelectedFields(FieldAlignOperation ao)
        {
            // A locked designer ignores alignment requests completely and saves no undo state.
            if (Locked)
            {
                return;
            }
            // Each entry is a pair of indices: Item1 selects the band in bands and Item2 the item
            // in that band's Items.
            var selectedItems = GetSelectedItems();
            if (selectedItems.Count == 0) 
                return;

            // Operations that relate items to one another need at least two selected. Only z-order
            // changes and the two grid-snap operations work on a single item. This check also
            // guarantees that Count - 1 is at least 1 in the spacing divisions below.
            if (selectedItems.Count < 2 && ao != FieldAlignOperation.SendToBack && ao != FieldAlignOperation.BringToFront
                && ao != FieldAlignOperation.AlignToGrid && ao != FieldAlignOperation.SizeToGrid)
                return;
            // The reference item is the first selected entry, captured before any sorting below.
            // The align and table-row operations use its bounds as the target.
            var src = bands[selectedItems[0].Item1].Items[selectedItems[0].Item2].Item;

            // Undo state is saved before any change, so one undo step restores every item the
            // operation touches.
            UndoSaveState();
            var refreshZOrder = false;

            // suspendDepth stays raised for the whole batch and is lowered in finally, so an
            // exception in any case cannot leave it raised. Listeners then get a single
            // OnValuesChanged after the batch.
            suspendDepth++;
            try
            {
                switch (ao)
                {
                    case FieldAlignOperation.FormatAsTableRow:
                        // Orders the selection left to right by current Left before the items are
                        // packed.
                        selectedItems.Sort((t1_, t2_) => (int)(bands[t1_.Item1].Items[t1_.Item2].Bounds.Left - bands[t2_.Item1].Items[t2_.Item2].Bounds.Left));
                        float left = 0f;
                        // Only items in the same band as the leftmost item are formatted; selected
                        // items in other bands are left as they are.
                        foreach (var pair in selectedItems.Where(t_ => t_.Item1 == selectedItems[0].Item1))
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Packs the cells edge to edge starting from x = 0. Each cell takes
                            // the reference item's top and height but keeps its own width, so
                            // widths 100 and 50 give lefts 0 and 100.
                            item.Item.ApplyBounds(new RectF(left, src.Bounds.Top, item.Item.Bounds.Width, src.Bounds.Height));
                            left += item.Item.Bounds.Width;
                            // Each cell also gets top-left anchoring, left and right margins of
                            // 60, and a 1-unit solid black border.
                            item.Item.Field.Anchor = AnchorEnum.TopLeft;
                            item.Item.Field.MarginLeft = 60;
                            item.Item.Field.MarginRight = 60;
                            item.Item.Field.Border = new Border(1, Color.Black, DashStyle.Solid);
                        }
                        break;
                    case FieldAlignOperation.BringToFront:
                    case FieldAlignOperation.SendToBack:
                        bool front = ao == FieldAlignOperation.BringToFront;
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Each selected field is moved to the front or the back of the z-order
                            // in turn, in selection order.
                            item.Item.Field.SetZOrder(front);
                        }
                        // The new z-order is shown only after the bands are rebuilt from Report,
                        // which happens once the batch is finished.
                        refreshZOrder = true;
                        break;

                    case FieldAlignOperation.AlignToGrid:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Snapping is resolved per band, since the band index is passed along
                            // with the bounds. Only the snapped location is applied and the size
                            // is kept.
                            var destination = GridControl.SnapRectToGrid(item.Bounds, pair.Item1);
                            item.Item.SetLocation(destination.Left, destination.Top);
                        }
                        break;

                    case FieldAlignOperation.AlignCenter:
                        // Uses the reference item's horizontal centre. Each item's left becomes
                        // that centre minus half its own width, so an item 40 wide against a
                        // centre of 100 moves to left 60.
                        float center = src.Bounds.Center.X;
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(center - item.Bounds.Width / 2, item.Bounds.Top);
                        }
                        break;

                    case FieldAlignOperation.AlignMiddle:
                        // Vertical counterpart: each item's top becomes the reference middle minus
                        // half its own height, and its left is kept.
                        float middle = src.Bounds.Center.Y;
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(item.Bounds.Left, middle - item.Bounds.Height / 2);
                        }
                        break;

                    case FieldAlignOperation.AlignLeft:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(src.Bounds.Left, item.Bounds.Top);
                        }
                        break;

                    case FieldAlignOperation.AlignRight:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Lines up right edges: left is set to the reference item's right edge
                            // minus the item's own width.
                            item.Item.SetLocation(src.Bounds.Right - item.Bounds.Width, item.Bounds.Top);
                        }
                        break;

                    case FieldAlignOperation.AlignTop:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(item.Bounds.Left, src.Bounds.Top);
                        }
                        break;
                    case FieldAlignOperation.AlignBottom:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Lines up bottom edges: top is set to the reference item's bottom
                            // minus the item's own height.
                            item.Item.SetLocation(item.Bounds.Left, src.Bounds.Bottom - item.Bounds.Height);
                        }
                        break;

                    case FieldAlignOperation.SizeToGrid:
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            // Unlike AlignToGrid, this applies the whole snapped rectangle, so the
                            // size changes as well.
                            var destination = GridControl.SnapRectToGrid(item.Bounds, pair.Item1);
                            item.Item.ApplyBounds(destination);
                        }
                        break;

                    case FieldAlignOperation.HeightToTallest:
                        // Takes the tallest height across the whole selection, including the
                        // reference item. Widths are kept.
                        float maxHeight = selectedItems.Select(t_ => bands[t_.Item1].Items[t_.Item2].Bounds.Height).Max();
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetSize(item.Bounds.Width, maxHeight);
                        }
                        break;
                    case FieldAlignOperation.HeightToShortest:
                        // Takes the shortest height across the selection; widths are kept.
                        float minHeight = selectedItems.Select(t_ => bands[t_.Item1].Items[t_.Item2].Bounds.Height).Min();
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetSize(item.Bounds.Width, minHeight);
                        }
                        break;
                    case FieldAlignOperation.WidthToWidest:
                        // Takes the widest width across the selection; heights are kept.
                        float maxWidth = selectedItems.Select(t_ => bands[t_.Item1].Items[t_.Item2].Bounds.Width).Max();
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetSize(maxWidth, item.Bounds.Height);
                        }
                        break;
                    case FieldAlignOperation.WidthToNarrowest:
                        // Takes the narrowest width across the selection; heights are kept.
                        float minWidth = selectedItems.Select(t_ => bands[t_.Item1].Items[t_.Item2].Bounds.Width).Min();
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetSize(minWidth, item.Bounds.Height);
                        }
                        break;
                    case FieldAlignOperation.EqualHorizontalSpacing:
                    case FieldAlignOperation.IncreaseHorizontalSpacing:
                    case FieldAlignOperation.DecreaseHorizontalSpacing:
                        // Orders the items by Left, so each one can be placed after its left
                        // neighbour.
                        selectedItems.Sort((t1_, t2_) => (int)(bands[t1_.Item1].Items[t1_.Item2].Bounds.Left - bands[t2_.Item1].Items[t2_.Item2].Bounds.Left));
                        float totalWidth = 0;
                        // The extent starts from the reference item's edges and is widened to
                        // cover the left and right edges of every selected item.
                        float completeMinCoord = src.Bounds.Left;
                        float completeMaxCoord = src.Bounds.Right;
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            totalWidth += item.Bounds.Width;
                            completeMinCoord = Math.Min(completeMinCoord, item.Bounds.Left);
                            completeMaxCoord = Math.Max(completeMaxCoord, item.Bounds.Right);
                        }
                        // The gap is the free space inside the extent, shared among Count - 1
                        // spaces. Lefts 0, 50 and 200 with widths of 20 each give an extent of 0
                        // to 220 and a total width of 60. The gap is (220 - 0 - 60) / 2 = 80;
                        // Increase makes it 83 and Decrease 77.
                        float gap = (completeMaxCoord - completeMinCoord - totalWidth) / (selectedItems.Count - 1);
                        if (ao == FieldAlignOperation.IncreaseHorizontalSpacing)
                            gap += 3;
                        else if (ao == FieldAlignOperation.DecreaseHorizontalSpacing)
                            gap -= 3;
                        // Overlapping items leave negative free space. It is clamped to 0, so the
                        // items end up edge to edge instead of overlapping.
                        if (gap < 0)
                            gap = 0;
                        // The leftmost item stays where it is. Each later item's left is set to
                        // its predecessor's right edge plus the gap, and it keeps its own top.
                        // With the example above, the lefts become 0, 100 and 200.
                        for (var i = 1; i < selectedItems.Count; i++)
                        {
                            var pair = selectedItems[i];
                            var prevPair = selectedItems[i - 1];
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(bands[prevPair.Item1].Items[prevPair.Item2].Bounds.Right + gap, item.Bounds.Top);
                        }
                        break;
                    case FieldAlignOperation.EqualVerticalSpacing:
                    case FieldAlignOperation.IncreaseVerticalSpacing:
                    case FieldAlignOperation.DecreaseVerticalSpacing:
                        // The vertical variants mirror the horizontal ones, using Top, Bottom and
                        // heights in place of Left, Right and widths.
                        selectedItems.Sort((t1_, t2_) => (int)(bands[t1_.Item1].Items[t1_.Item2].Bounds.Top - bands[t2_.Item1].Items[t2_.Item2].Bounds.Top));
                        float totalHeight = 0;
                        float completeMinCoordTop = src.Bounds.Top;
                        float completeMaxCoordBottom = src.Bounds.Bottom;
                        foreach (var pair in selectedItems)
                        {
                            var item = bands[pair.Item1].Items[pair.Item2];
                            totalHeight += item.Bounds.Height;
                            completeMinCoordTop = Math.Min(completeMinCoordTop, item.Bounds.Top);
                            completeMaxCoordBottom = Math.Max(completeMaxCoordBottom, item.Bounds.Bottom);
                        }
                        // Tops 0 and 100 with heights of 30 give an extent of 0 to 130 and a total
                        // height of 60, so two items get a gap of 70. Increase adds 3 and Decrease
                        // subtracts 3 before the clamp at 0.
                        float gapVert = (completeMaxCoordBottom - completeMinCoordTop - totalHeight) / (selectedItems.Count - 1);
                        if (ao == FieldAlignOperation.IncreaseVerticalSpacing)
                            gapVert += 3;
                        if (ao == FieldAlignOperation.DecreaseVerticalSpacing)
                            gapVert -= 3;
                        if (gapVert < 0)
                            gapVert = 0;
                        // The topmost item stays in place; each later item's top is set to its
                        // predecessor's bottom edge plus the gap.
                        for (var i = 1; i < selectedItems.Count; i++)
                        {
                            var pair = selectedItems[i];
                            var prevPair = selectedItems[i - 1];
                            var item = bands[pair.Item1].Items[pair.Item2];
                            item.Item.SetLocation(item.Bounds.Left, bands[prevPair.Item1].Items[prevPair.Item2].Bounds.Bottom + gapVert);
                        }
                        break;
                }
            }
            finally
            {
                suspendDepth--;
            }
            // A z-order change triggers a rebuild of all bands from Report, done only after
            // suspendDepth is back down.
            if (refreshZOrder)
                RebuildBands(Report);

            // Sends one notification for the whole batch, even when no item actually moved.
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }
        #endregion

        #region Simple actions / queries (UI Actions)

        /// <summary>
        /// Applies the selected tile's style to all selected fields.
        /// </summary>
        public void DoApplyStyleToSelectedFields()
        {
            // Needs at least two objects: the first is the source, and every other one copies its
            // properties from that field.
            var fields = GetSelectedObjects();
            if (fields.Count < 2) return;

            var src = fields[0].Field;
            UndoSaveState();
            suspendDepth++;
            try
            {
                // The loop starts at index 1, which skips the source itself.
                for (var i = 1; i < fields.Count; i++) fields[i].CopyPropertiesFrom(src);
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the font name of the designated field.
        /// </summary>
        public void DoSetFontName(string fontName)
        {
            // While the inline paragraph editor is active, the font goes only to its text
            // selection. No undo state is saved and no field changes.
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.SelectionFontName = fontName;
                return;
            }
            // Otherwise the font goes to every selected object. An empty selection does nothing
            // and saves no undo state.
            var fields = GetSelectedObjects();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.SetFontName(fontName));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }
        
        /// <summary>
        /// Sets the font size of the designated field.
        /// </summary>
        public void DoSetFontSize(float size, bool absolute)
        {
            if (paragraphEditor.IsEditing)
            {
                // When absolute is set, size is applied directly; otherwise it is a delta added to
                // the size of the current selection.
                if (absolute) paragraphEditor.SelectionFontSize = size;
                else
                {
                    // A selection with no single size is treated as 9. The new size is applied
                    // only while it stays positive: 9 + (-2) gives 7, while 9 + (-10) is ignored.
                    var oldSize = paragraphEditor.SelectionFontSize ?? 9f;
                    if (oldSize + size > 0) paragraphEditor.SelectionFontSize = oldSize + size;
                }
                return;
            }
            var fields = GetSelectedObjects();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                // Each object receives the size together with the absolute flag and applies it
                // itself.
                fields.ForEach(d_ => d_.ApplyFontSize(size, absolute));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the style of the designated field font.
        /// </summary>
        public void DoSetFontStyle(bool? bold, bool? italic, bool? underline)
        {
            // In the editor, a null argument leaves that attribute unchanged. Outside the editor,
            // the same nullable values are passed on to every selected object.
            if (paragraphEditor.IsEditing)
            {
                if (bold.HasValue) paragraphEditor.IsBold = bold.Value;
                if (italic.HasValue) paragraphEditor.IsItalic = italic.Value;
                if (underline.HasValue) paragraphEditor.IsUnderlined = underline.Value;
                return;
            }
            var fields = GetSelectedObjects();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.ApplyFontStyle(bold, italic, underline));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the color of the designated field font.
        /// </summary>
        public void DoSetForeColor(Color color)
        {
            // While editing, the colour goes to the editor's text selection only; otherwise it
            // goes to every selected object.
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.SelectionTextColor = color;
                return;
            }
            var fields = GetSelectedObjects();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.SetForeColor(color));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }


        /// <summary>
        /// Sets horizontal and/or horizontal text alignment for the designated field.
        /// </summary>
        public void DoSetTextAlign(FieldAlignEnum align, bool horizontal, bool vertical)
        {
            // There is no paragraph-editor branch here, so alignment always goes to the selected
            // objects. The two flags choose which axes MergeAlign takes from align.
            var fields = GetSelectedObjects();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.MergeAlign(align, horizontal, vertical));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the background for the designated fields.
        /// </summary>
        public void DoSetBackground(C1Brush background, bool clone)
        {
            if (paragraphEditor.IsEditing)
            {
                // The editor only has a highlight colour, so only solid brushes carry over. Any
                // other brush type is ignored while editing.
                var sb = background as C1SolidBrush;
                if (sb != null) paragraphEditor.SelectionHighlightColor = sb.Color;
                return;
            }
            // This setter and the border setters act on selected views, while the font setters use
            // selected objects.
            var fields = GetSelectedViews();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                // When clone is set, each view gets its own copy of the brush; otherwise every
                // view gets the same instance that was passed in.
                fields.ForEach(d_ => d_.SetBackground(clone ? (C1Brush)background.Clone() : background));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the border for the designated fields.
        /// </summary>
        public void DoSetBorder(Border border)
        {
            var fields = GetSelectedViews();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.SetBorder(border));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the border style for the designated fields.
        /// </summary>
        public void DoSetBorderStyle(DashStyle dashStyle)
        {
            var fields = GetSelectedViews();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                // The second argument is true for any style except None.
                fields.ForEach(d_ => d_.SetBorderStyle(dashStyle, dashStyle != DashStyle.None));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the border width for the designated fields.
        /// </summary>
        public void DoSetBorderWidth(double width)
        {
            var fields = GetSelectedViews();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.SetBorderWidth(width));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Sets the border color for the designated fields.
        /// </summary>
        public void DoSetBorderColor(Color color)
        {
            var fields = GetSelectedViews();
            if (fields.Count == 0) return;
            UndoSaveState();
            suspendDepth++;
            try
            {
                fields.ForEach(d_ => d_.SetBorderColor(color));
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
        }


        /// <summary>
        /// To be called by the host when the user clicks on the field already selected in the preview.
        /// </summary>
        public void DoDoubleClick()
        {
            var fields = GetSelectedViews();
            // Acts only when exactly one view is selected; with none or several selected it does
            // nothing.
            if (fields.Count != 1) return;
            fields[0].ResetState();
        }

        #endregion Simple action methods

        #region queries (UI Queries)

        /// <summary>
        /// True if at least one of the selected field support text styling.
        /// Use this to decide whether to display text styling in host's UI.
        /// </summary>
        public bool CanSetTextStyles()
        {
            // Uses Any rather than All, so a single object with an editable font in a mixed
            // selection is enough.
            return GetSelectedObjects().Any(d_ => d_.CanEditFont);
        }

        /// <summary>
        /// Gets the font name of the selected field.
        /// </summary>
        public string GetFontName()
        {
            // During inline editing, the editor's selection answers instead of the fields.
            if (paragraphEditor.IsEditing) return paragraphEditor.SelectionFontName;
            // Objects that report null are skipped. The first non-null name is kept, and any
            // different later name returns null, meaning mixed. Names A, null, A give A; A, B give
            // null; no names at all give null.
            string fontName = null;
            foreach (var d in GetSelectedObjects())
            {
                string fn = d.GetFontName();
                if (fn != null)
                {
                    if (fontName != null)
                    {
                        if (fontName != fn) return null;
                    }
                    else fontName = fn;
                }
            }
            return fontName;
        }
        
        /// <summary>
        /// Gets the font size of the selected field.
        /// </summary>
        public float? GetFontSize()
        {
            if (paragraphEditor.IsEditing) return paragraphEditor.SelectionFontSize;
            float? fontSize = null;
            foreach (var d in GetSelectedObjects())
            {
                float? fs = d.GetFontSize();
                if (fs.HasValue)
                {
                    // Follows the same shared-value rule as GetFontName, comparing nullable sizes.
                    if (fontSize.HasValue) { if (fontSize != fs) return null; }
                    else fontSize = fs;
                }
            }
            return fontSize;
        }

        /// <summary>
        /// Gets the style of the selected field font.
        /// </summary>
        public void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
        {
            if (paragraphEditor.IsEditing)
            {
                bold = paragraphEditor.IsBold;
                italic = paragraphEditor.IsItalic;
                underline = paragraphEditor.IsUnderlined;
                return;
            }
            // Unlike the other queries, a mismatch does not return early, because the other two
            // attributes may still agree. Once an attribute is found mixed, it is set to null and
            // its flag is cleared so later items cannot set it again. Bold values true, false,
            // true therefore end as null, not true.
            bool bAllBold = true, bAllItalic = true, bAllUnderline = true;
            // The outputs start as null, which is also the result for any attribute that no object
            // reports.
            bold = italic = underline = null;
            foreach (var d in GetSelectedObjects())
            {
                bool? b, i, u;
                d.GetFontStyle(out b, out i, out u);
                if (bAllBold && b.HasValue)
                {
                    if (bold.HasValue) { if (bold != b) { bold = null; bAllBold = false; } }
                    else bold = b;
                }
                if (bAllItalic && i.HasValue)
                {
                    if (italic.HasValue) { if (italic != i) { italic = null; bAllItalic = false; } }
                    else italic = i;
                }
                if (bAllUnderline && u.HasValue)
                {
                    if (underline.HasValue) { if (underline != u) { underline = null; bAllUnderline = false; } }
                    else underline = u;
                }
            }
        }

        /// <summary>
        /// Gets the color of the selected field font.
        /// </summary>
        public Color? GetForeColor()
        {
            // While editing, the editor's selection colour is returned; otherwise the shared-value
            // rule applies across the selected objects.
            if (paragraphEditor.IsEditing) return paragraphEditor.SelectionTextColor;
            Color? foreColor = null;
            foreach (var d in GetSelectedObjects())
            {
                Color? fc = d.GetForeColor();
                if (fc.HasValue)
                {
                    if (foreColor.HasValue) { if (foreColor != fc) return null; }
                    else foreColor = fc;
                }
            }
            return foreColor;
        }

        /// <summary>
        /// Gets the horizontal text alignment for the selected field.
        /// </summary>
        public DesignerUtil.TextAlignHorz? GetTextAlignHorz()
        {
            // There is no paragraph-editor check here, so the answer always comes from the
            // selected objects, using the same shared-value rule.
            DesignerUtil.TextAlignHorz? align = null;
            foreach (var d in GetSelectedObjects())
            {
                var al = d.GetHorizontalAlign();
                if (al.HasValue)
                {
                    if (align.HasValue) { if (align != al) return null; }
                    else align = al;
                }
            }
            return align;
        }

        /// <summary>
        /// Gets the background for the selected field.
        /// </summary>
        public C1Brush GetBackground()
        {
            if (paragraphEditor.IsEditing)
            {
                Color? bg = paragraphEditor.SelectionHighlightColor;
                // Wraps the editor's highlight colour in a new solid brush, or returns null when
                // the editor reports none.
                return bg == null ? null : new C1SolidBrush(bg.Value);
            }
            C1Brush background = null;
            foreach (var d in GetSelectedViews())
            {
                C1Brush bg = d.GetBackground();
                if (bg != null)
                {
                    // Brushes are compared with Compare rather than by reference, so distinct
                    // brush instances that compare equal still count as shared.
                    if (background != null) { if (!background.Compare(bg)) return null; }
                    else background = bg;
                }
            }
            return background;
        }

        /// <summary>
        /// Gets the border for the selected field.
        /// </summary>
        public Border GetBorder()
        {
            Border border = null;
            foreach (var d in GetSelectedViews())
            {
                Border b = d.GetBorder();
                // Unlike the other queries, null results are not filtered out. While no border has
                // been kept yet, each result becomes the candidate. Once one is kept, the first
                // border that Compare reports as different returns null.
                if (border != null) { if (!border.Compare(b)) return null; }
                else border = b;
            }
            return border;
        }

        /// <summary>
        /// Gets the border style for the selected field.
        /// </summary>
        public DashStyle? GetBorderStyle()
        {
            DashStyle? style = null;
            foreach (var d in GetSelectedViews())
            {
                var s = d.GetBorderStyle();
                if (s.HasValue)
                {
                    // Follows the shared-value rule over the views' dash styles; views that report
                    // none are skipped.
                    if (style.HasValue) { if (style != s) return null; }
                    else style = s;
                }
            }
            return style;
        }

        /// <summary>
        /// Gets the border width for the selected field.
        /// </summary>
        public double? GetBorderWidth()
        {
            double? width = null;
            foreach (var d in GetSelectedViews())
            {
                var w = d.GetBorderWidth();
                if (w.HasValue)
                {
                    // Follows the shared-value rule over border widths; a single differing width
                    // returns null.
                    if (width.HasValue) { if (width != w) return null; }
                    else width = w;
                }
            }
            return width;
        }

        /// <summary>
        /// Gets the border color for the selected field.
        /// </summary>
        public Color? GetBorderColor()
        {
            Color? color = null;
            foreach (var d in GetSelectedViews())
            {
                var c = d.GetBorderColor();
                if (c.HasValue)
                {
                    // Follows the shared-value rule over border colours.
                    if (color.HasValue) { if (color != c) return null; }
                    else color = c;
                }
            }
            return color;
        }

        /// <summary>
        /// Gets subreport instance associated with a subreport field.
        /// </summary>
        /// <param name="field">The subreport field.</param>
        /// <returns>A subreport instance.</returns>
        public C1FlexReport GetSubreport(FieldBase field)
        {
            // Resolves the field to its item in this designer's bands. Returns null when the field
            // has no item or the item has no Designer.
            var item = FindItemForField(field);
            return item != null && item.Item.Designer != null ? item.Item.Designer.GetReport() : null;
        }

        public static C1FlexReport MetaGetSubreport(FieldBase field)
        {
            // Static variant that needs no designer instance: it takes designer info directly from
            // the field and returns null when there is none.
            DesignSourceItem dField = DesignSourceItem.GetDesignerInfo(null, field);
            if (dField == null) return null;
            return dField.GetReport();
        }
        public static void MetaSetSubreport(FieldBase field, C1FlexReport subreport)
        {
            // Does nothing when the field has no designer info.
            DesignSourceItem dField = DesignSourceItem.GetDesignerInfo(null, field);
            if (dField == null) return;
            dField.AssignReport(subreport);
        }

        #endregion Queries

        #region about
        /// <summary>
        /// Shows Control Help About box.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ShowAboutBox()
        {
            C1.Util.Licensing.ProviderInfo.ShowAboutBox(this);
        }
        #endregion
    }
}
