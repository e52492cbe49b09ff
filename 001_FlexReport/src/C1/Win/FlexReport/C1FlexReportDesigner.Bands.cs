/*
 * Manages the designer's list of report bands and maps screen positions onto them. RebuildBands
 * turns each sub-section layout of a SectionMap into a ReportBand, with one DesignItemPainter per
 * layout item, and keeps the selection across the rebuild. Add, remove and move operations keep
 * band.Items and band.Layout.Items in step, raise suspendDepth around nested calls, and end with
 * InvalidateRT(true) and NotifyValuesChanged. Every screen position is ContentRect origin plus
 * scrollOffset plus the zoomed heights of earlier bands (GetBandsOffset), then caption height and
 * zoomed item bounds. Hit testing, keyboard navigation, scrolling and the Direct2D resource
 * getters all read the shared bands list, selectionManager and scrollOffset.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Linq;
using System.Security.Permissions;
using System.Windows.Forms;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Util.DX.DirectWrite;
using C1.Util.DX.WIC;
using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport
{
    public partial class C1FlexReportDesigner : DxControlBase, IRenderResourcesProvider
    {
        #region utils

        /// <summary>
        /// Replaces every band with a fresh one built from the report's sections, in section order
        /// and then sub-section order, so band index order is the top-to-bottom order that the
        /// offset sums rely on. The selection survives in two ways: selected bands are recorded by
        /// key and re-flagged, and a selection memento is reapplied at the end.
        /// </summary>
        private void RebuildBands(C1FlexReport report)
        {
            // The cached hit holds band and item indices into the old list, which become
            // meaningless once the list is rebuilt.
            this.currentHit.Reset();
            this.lastHitTest = null;

            // Bands are keyed by their section's type and sub-section index, because the band
            // objects themselves are discarded. For example, the second sub-section of a section
            // is recorded as (that section's type, 1).
            var lst = new List<Tuple<SectionTypeEnum, int>>();
            foreach (ReportBand band in this.bands.Where(n => n.Selected))
            {
                lst.Add(Tuple.Create(band.Layout.Context.ReportSection.Type, band.Layout.Section.Index));
            }

            // Taken before the clear so that RestoreMemento can reapply the previous selection to
            // the targets of the new bands.
            object memento = this.selectionManager.CreateMemento();

            this.bands.Clear();
            // The clearing and the later restore happen inside one BeginUpdate/EndUpdate pair, so
            // they are grouped as a single selection update.
            this.selectionManager.BeginUpdate();
            this.selectionManager.ClearSelection();

            // This is the dictionary exposed as VisualObjectViews; it is emptied together with the
            // bands.
            this.descriptors.Clear();

            this.geometryTracker = new SectionMap(this, report);
            if (this.geometryTracker != null)
            {
                for (int si = 0; si < this.geometryTracker.Sections.Count; si++)
                {
                    SectionDesigner section = this.geometryTracker.Sections[si];
                    for (int bi = 0; bi < section.SubSections.Count; bi++)
                    {
                        SectionLayout layout = section.SubSections[bi];

                        var band = new ReportBand(this, layout);
                        // Tuple equality compares values, so a newly created tuple matches a
                        // recorded one with the same type and index.
                        if (lst.Contains(Tuple.Create(section.ReportSection.Type, layout.Section.Index)))
                        {
                            band.Selected = true;
                        }
                        // bi is the band's position within its section. UpdateCaption treats 0 as
                        // the first sub-section, which carries the section name and the group
                        // text.
                        this.UpdateCaption(band, section, layout, bi);
                        for (int i = 0; i < layout.Items.Count; i++)
                        {
                            // Painters are added in layout order, so painter i in band.Items wraps
                            // layout.Items[i].
                            band.Items.Add(new DesignItemPainter(layout.Items[i]));
                        }
                        bands.Add(band);
                    }
                }
            }

            // With a null report the selection stays cleared instead of being restored.
            if (report != null)
            {
                this.selectionManager.RestoreMemento(memento);
            }

            this.selectionManager.EndUpdate();

            InvalidateRT(true);

            // OnReportRefresh raises suspendDepth around this whole rebuild and raises
            // ValuesChanged itself afterwards.
            this.NotifyValuesChanged();
        }

        /// <summary>
        /// Sets a band caption's visibility, text and group text from the captionVisibility mode
        /// and the band's position i in its section. Example: a section with group "G" grouped by
        /// "Region" and two sub-sections, in Section mode. i=0 becomes Visible with the section
        /// name and "G (Region)". i=1 becomes a Hairline with empty texts.
        /// </summary>
        private void UpdateCaption(ReportBand band, SectionDesigner section, SectionLayout layout, int i)
        {
            var caption = band.Caption;
            // A result of -1 means the section has no group, so group is null and the group text
            // ends up empty.
            int groupIdx = GetGroupIdx(section.ReportSection);
            Group group = groupIdx == -1 ? null : this.Report.Groups[groupIdx];

            switch (this.captionVisibility)
            {
                case CaptionsVisibility.All:

                    caption.Visibility = TopCaptionVisibility.Visible;

                    // A section with a single sub-section shows the section name, with null turned
                    // into an empty string. Sections with several sub-sections show one display
                    // name per sub-section.
                    if (section.SubSections.Count == 1)
                    {
                        caption.Text = section.ReportSection.Name ?? string.Empty;
                    }
                    else
                    {
                        caption.Text = GetSubSectionDisplayName(layout.Section);
                    }

                    // In All mode the group text goes on the first sub-section only, so a group is
                    // labelled once per section.
                    if (i == 0 && group != null)
                    {
                        caption.GroupText = string.Format("{0} ({1})", group.Name, group.GroupBy);
                    }
                    else
                    {
                        caption.GroupText = string.Empty;
                    }
                    break;

                case CaptionsVisibility.Section:

                    if (i == 0)
                    {
                        caption.Visibility = TopCaptionVisibility.Visible;
                        caption.Text = section.ReportSection.Name ?? string.Empty;
                        if (group != null)
                        {
                            caption.GroupText = string.Format("{0} ({1})", group.Name, group.GroupBy);
                        }
                        else
                        {
                            caption.GroupText = string.Empty;
                        }
                    }
                    else
                    {
                        caption.Visibility = TopCaptionVisibility.Hairline;
                        caption.Text = string.Empty;
                        caption.GroupText = string.Empty;
                    }
                    break;

                case CaptionsVisibility.Hairline:

                    // Hairline and Hidden change only Visibility; Text and GroupText keep whatever
                    // they held before.
                    caption.Visibility = TopCaptionVisibility.Hairline;
                    break;

                case CaptionsVisibility.Hidden:

                    caption.Visibility = TopCaptionVisibility.Hidden;
                    break;
            }
        }

        #endregion

        #region Modification report

        /// <summary>
        /// Detaches one item from its band: the field is removed from the section's Fields, the
        /// layout item from the layout, and the painter from the band. Both indices must be valid,
        /// because the list indexers throw otherwise. Inside MoveItem and RemoveBand the caller's
        /// own increment of suspendDepth is still in effect when this method calls
        /// NotifyValuesChanged.
        /// </summary>
        private void RemoveItem(int bandIdx, int itemIdx)
        {
            this.suspendDepth++;

            ReportBand band = this.bands[bandIdx];
            DesignItemPainter painter = this.bands[bandIdx].Items[itemIdx];

            band.Layout.Section.Fields.Remove(painter.Item.Field);
            band.Layout.Items.Remove(painter.Item);

            // Removing by index drops exactly the painter read above, so band.Items and
            // band.Layout.Items each lose the same item.
            band.Items.RemoveAt(itemIdx);

            this.suspendDepth--;

            InvalidateRT(true);

            this.NotifyValuesChanged();
        }

        /// <summary>
        /// Moves an item to the end of another band. The painter, the item and the field are
        /// captured first, because RemoveItem unlinks them from the old band. Removing an item
        /// never removes a band, so newBandIdx is still valid afterwards. The only redraw and
        /// notification come from RemoveItem, at a point where the item belongs to neither band.
        /// </summary>
        private void MoveItem(int bandIdx, int itemIdx, int newBandIdx)
        {
            this.suspendDepth++;

            DesignItemPainter painter = this.bands[bandIdx].Items[itemIdx];
            LayoutItem item = painter.Item;
            FieldBase oldField = item.Field;

            this.RemoveItem(bandIdx, itemIdx);

            ReportBand newBand = this.bands[newBandIdx];
            // Re-parents the item onto the target band's layout before it is added to that
            // layout's list.
            item.SetSection(newBand.Layout);

            newBand.Layout.Items.Add(item);
            newBand.Items.Add(painter);

            // Items without a field are still moved, but nothing is added to the new section's
            // Fields.
            if (oldField != null)
            {
                newBand.Layout.Section.Fields.Add(oldField);
            }

            this.suspendDepth--;
        }

        /// <summary>
        /// Returns false and changes nothing when the band is the only sub-section of its section,
        /// so every section keeps at least one band. Otherwise it removes the band's items, then
        /// the sub-section from the report section, the layout from the section designer, and
        /// finally the band itself.
        /// </summary>
        private bool RemoveBand(int bandIdx)
        {
            ReportBand band = this.bands[bandIdx];
            if (band.Layout.Section.ParentSection.SubSections.Count == 1)
            {
                return false;
            }
            this.suspendDepth++;
            // Items are removed from last to first, so the indices still to be visited stay valid.
            // With three items the loop removes 2, then 1, then 0.
            for (int i = band.Items.Count - 1; i >= 0; i--)
            {
                this.RemoveItem(bandIdx, i);
            }

            band.Layout.Section.ParentSection.SubSections.Remove(band.Layout.Section);
            band.Layout.Context.SubSections.Remove(band.Layout);

            this.bands.RemoveAt(bandIdx);

            int capIndex = 0;
            // The removed band is used only to reach its section. Caption positions restart at 0,
            // so whichever sub-section is now first receives the first-position caption.
            foreach (var otherBand in band.GetSectionBands(this))
            {
                this.UpdateCaption(otherBand, band.Layout.Context, otherBand.Layout, capIndex++);
            }

            this.suspendDepth--;

            InvalidateRT(true);

            this.NotifyValuesChanged();
            return true;
        }

        /// <summary>
        /// Adds a band for subSection right after the last existing band of the same section.
        /// Example: with bands [A0, A1, B0], a new sub-section of A is inserted at index 2, giving
        /// [A0, A1, new, B0]. If the section has no band yet, FindLastIndex returns -1 and the band
        /// goes to index 0. The new band starts with no items.
        /// </summary>
        private ReportBand AddBand(SubSection subSection)
        {
            this.suspendDepth++;

            SectionDesigner section = this.geometryTracker.FindSection(subSection.ParentSection);
            SectionLayout layout = new SectionLayout(subSection, section);
            section.SubSections.Add(layout);

            int lastIndexOfSameBand = this.bands.FindLastIndex(b => b.Layout.Context == section);

            ReportBand band = new ReportBand(this, layout);

            this.bands.Insert(lastIndexOfSameBand + 1, band);

            int capIndex = 0;
            // Every band of the section gets its caption renumbered from 0, because the band count
            // of the section changed.
            foreach (var otherBand in band.GetSectionBands(this))
            {
                this.UpdateCaption(otherBand, section, otherBand.Layout, capIndex++);
            }

            this.suspendDepth--;

            InvalidateRT(true);

            this.NotifyValuesChanged();
            return band;
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Outside design mode this resets the designer for a refreshed report: the undo queue, the
        /// selection and the band flags are cleared, the view scrolls to the origin, and the bands
        /// are rebuilt. ValuesChanged is raised with the default arguments in both modes.
        /// </summary>
        private void OnReportRefresh(object sender, EventArgs e)
        {
            if (!this.DesignMode)
            {
                this.undoQueue.Clear();
                this.selectionManager.ClearSelection();
                // With every Selected flag cleared beforehand, RebuildBands records no selected
                // band and re-flags none.
                this.bands.ForEach(band => band.Selected = false);

                // Zero is the upper bound of both clamp ranges, so this always scrolls to the
                // top-left corner.
                this.ClampScrollOffset(0, 0);

                // As for a new report, the rebuild raises no ValuesChanged of its own.
                this.suspendDepth++;
                this.RebuildBands(this.Report);
                this.suspendDepth--;
            }

            this.OnValuesChanged(ValuesChangedEventArgs.Default);
        }

        /// <summary>
        /// Clamps the scroll offset to the allowed range and applies it.
        /// Returns true if the offset was changed, otherwise false.
        /// </summary>
        private bool ClampScrollOffset(float horzOffset, float vertOffset)
        {
            // Any in-place edit is ended with false before the comparison, so even a call that
            // leaves the offset unchanged ends editing.
            EndInplaceEditing(false);

            // Each offset is clamped to [10 − content extent, 0], which keeps at least 10 units of
            // content on screen. Example: a layout width of 500 allows [−490, 0], so a request of
            // −600 becomes −490. Content narrower than 10 makes the lower bound positive, and the
            // result is then 0.
            horzOffset = Math.Min(Math.Max(horzOffset, 10 - this.GetLayoutWidth()), 0);
            vertOffset = Math.Min(Math.Max(vertOffset, 10 - this.GetBandsOffset(-1)), 0);

            if (horzOffset == this.scrollOffset.X && vertOffset == this.scrollOffset.Y)
            {
                return false;
            }

            this.scrollOffset.X = horzOffset;
            this.scrollOffset.Y = vertOffset;
            // The cached hit was computed for the old offset and would point at the wrong spot.
            this.currentHit.Reset();
            return true;
        }

        /// <summary>
        /// Returns an empty rectangle for field targets and for targets that no longer resolve to a
        /// band.
        /// </summary>
        private RectF GetTargetBandRect(DesignTarget target)
        {
            if (!target.IsBand)
            {
                return RectF.Empty;
            }

            int bandIdx, itemIdx;
            if (target.GetBandAndModelIndices(this, out bandIdx, out itemIdx))
            {
                return this.GetBandRect(bandIdx, true);
            }
            return RectF.Empty;
        }

        /// <summary>
        /// The top is ContentRect.Y plus scroll Y plus the zoomed heights of all earlier bands. The
        /// width is the section width times the zoom, and the height includes the caption. Example
        /// at zoom 1: ContentRect.Y 20, scroll Y −30 and earlier bands of 100 and 50 give top = 20
        /// − 30 + 150 = 140. Passing addOffset false moves the top edge down past the caption.
        /// </summary>
        private RectF GetBandRect(int bandIdx, bool addOffset = true)
        {
            if (bandIdx < 0 || bandIdx >= this.bands.Count)
            {
                return RectF.Empty;
            }

            float vertOffset = this.GetBandsOffset(bandIdx);
            float top = ContentRect.Y + this.scrollOffset.Y + vertOffset;

            var band = this.bands[bandIdx];
            float width = band.Layout.Context.Width * this.ZoomFactor;

            RectF rect = new RectF(ContentRect.X + this.scrollOffset.X, top, width, band.GetHeight(this.ZoomFactor));

            if (!addOffset)
            {
                rect.Top += band.CaptionHeight;
            }

            return rect;
        }

        private RectF GetTargetItemRect(DesignTarget target)
        {
            int bandIdx, itemIdx;
            if (!target.GetBandAndModelIndices(this, out bandIdx, out itemIdx))
            {
                return RectF.Empty;
            }

            return this.GetItemRect(bandIdx, itemIdx);
        }

        /// <summary>
        /// Item bounds are unzoomed and measured from below the band caption; the caption height
        /// itself is added unscaled. Example at zoom 2: item (10, 5, 40×20) in band 0 with caption
        /// 16, ContentRect origin (30, 20) and no scroll gives (50, 46, 80×40).
        /// </summary>
        private RectF GetItemRect(int bandIdx, int itemIdx)
        {
            if (bandIdx < 0 || bandIdx >= this.bands.Count)
            {
                return RectF.Empty;
            }
            var band = this.bands[bandIdx];
            if (itemIdx < 0 || itemIdx >= band.Items.Count)
            {
                return RectF.Empty;
            }

            var item = band.Items[itemIdx];

            float horzOffset = ContentRect.X + this.scrollOffset.X + item.Bounds.Left * ZoomFactor;
            float vertOffset = GetBandsOffset(bandIdx);
            float sideOffset = ContentRect.Y + this.scrollOffset.Y + vertOffset + band.CaptionHeight + item.Bounds.Top * ZoomFactor;

            return new RectF(horzOffset, sideOffset, item.Bounds.Width * ZoomFactor, item.Bounds.Height * ZoomFactor);
        }

        /// <summary>
        /// Scans from the first band and returns −1 when nothing is on screen. Each visibility
        /// check sums the heights of the preceding bands again.
        /// </summary>
        private int FindFirstVisibleBand()
        {
            for (int i = 0; i < bands.Count; i++)
            {
                if (this.IsBandVisible(i))
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Classifies a point. Inside a band body it yields a field when an item is hit, otherwise
        /// Spacer. Inside a caption it yields a collapse button or the caption itself. Outside all
        /// bands it yields Background inside ContentRect, and otherwise the corner, top ruler, left
        /// ruler or indicator margin of the client area. Both band points are returned; at most one
        /// of them is set.
        /// </summary>
        private HitTestResult HitTest2(int xPos, int yPos, bool checkX, int inflate)
        {
            int bandIdx;
            int itemIdx = -1;

            Point2F? bandStartPoint;
            Point2F? bandOffsetPoint;

            bool isInBand = this.FindBandAt(xPos, yPos, checkX, out bandIdx,
                out bandStartPoint,
                out bandOffsetPoint);

            HitTestKind hitTestKind = HitTestKind.None2;
            DesignTarget target = DesignTarget.None;

            if (isInBand)
            {
                if (bandOffsetPoint.HasValue)
                {
                    // Items are searched only when the point lies in the band body, never in its
                    // caption.
                    itemIdx = this.FindItemAt(bandIdx, bandOffsetPoint.Value, inflate);
                }

                if (itemIdx >= 0)
                {
                    hitTestKind = HitTestKind.Field2;
                    target = this.bands[bandIdx].Items[itemIdx].Content;
                }
                else if (bandIdx >= 0)
                {
                    target = this.bands[bandIdx].Target;

                    if (bandStartPoint.HasValue)
                    {
                        // bandStartPoint.X has scroll X subtracted, so adding it back gives the
                        // distance from ContentRect's left edge, and the buttons do not move with
                        // horizontal scrolling. Example: a distance of 10 on a collapsible band is
                        // a section collapse button, 25 is a band collapse button, and 40 is the
                        // caption.
                        if ((bandStartPoint.Value.X + this.scrollOffset.X) < 20 && this.bands[bandIdx].IsCollapsible)
                        {
                            hitTestKind = HitTestKind.SectionCollapseButton2;
                        }
                        else if ((bandStartPoint.Value.X + this.scrollOffset.X) < 36)
                        {
                            hitTestKind = HitTestKind.BandCollapseButton2;
                        }
                        else
                        {
                            hitTestKind = HitTestKind.BandCaption;
                        }
                    }
                    else
                    {
                        hitTestKind = HitTestKind.Spacer;
                    }
                }
                else
                {
                    hitTestKind = HitTestKind.Background;
                }
            }
            else if (this.ContentRect.Contains(xPos, yPos))
            {
                hitTestKind = HitTestKind.Background;
            }
            else if (ClientRectangle.Contains(xPos, yPos))
            {
                // Only the margins outside ContentRect reach these checks; the indicator margin
                // counts only while captions are shown.
                if (this.Geometry.CornerRect.Contains(xPos, yPos))
                {
                    hitTestKind = HitTestKind.ReportSelector2;
                }
                else if (this.Geometry.TopRect.Contains(xPos, yPos))
                {
                    hitTestKind = HitTestKind.TopRuler;
                }
                else if (this.Geometry.LeftRect.Contains(xPos, yPos))
                {
                    hitTestKind = HitTestKind.LeftRuler;
                }
                else if (this.Geometry.ShowCaptions && this.Geometry.IndicatorRect.Contains(xPos, yPos))
                {
                    hitTestKind = HitTestKind.LeftIndicatorMargin2;
                }
            }

            return new HitTestResult(hitTestKind, bandIdx, itemIdx, target, bandStartPoint, bandOffsetPoint);
        }

        /// <summary>
        /// Walks the bands top to bottom. A point above a band's top plus its caption height is a
        /// caption hit, returned with bandStartPoint. A point above its top plus full height is a
        /// body hit, returned with bandOffsetPoint measured from the body's top-left corner.
        /// Example: ContentRect.Top 20, no scroll, band 0 with caption 16 and height 100, yPos 130.
        /// That misses band 0 and becomes a caption hit on band 1 at y = 10. Any point above the
        /// first band counts as its caption.
        /// </summary>
        private bool FindBandAt(
            int xPos, int yPos,
            bool checkX, out int bandIdx, out Point2F? bandStartPoint, out Point2F? bandOffsetPoint)
        {
            bandIdx = -1;
            bandStartPoint = null;
            bandOffsetPoint = null;

            // When checkX is true no containment test is made, so a point outside ContentRect
            // still maps to a band.
            if (!checkX)
            {
                if (!ContentRect.Contains(xPos, yPos))
                {
                    return false;
                }
            }

            float y = 0;
            for (int i = 0; i < this.bands.Count; i++)
            {
                var currentBand = this.bands[i];

                float maxY = y + this.scrollOffset.Y + ContentRect.Top;
                if (yPos < maxY + currentBand.CaptionHeight)
                {
                    bandIdx = i;
                    bandStartPoint = new Point2F(xPos - this.scrollOffset.X - ContentRect.Left, yPos - maxY);
                    return true;
                }

                if (yPos < maxY + currentBand.GetHeight(this.ZoomFactor))
                {
                    bandIdx = i;
                    bandOffsetPoint = new Point2F(xPos - this.scrollOffset.X - ContentRect.Left, yPos - maxY - currentBand.CaptionHeight);
                    return true;
                }

                // An item crossing the bottom of the last band is still hit.
                if (i == this.bands.Count - 1)
                {
                    bandIdx = i;
                    bandOffsetPoint = new Point2F(xPos - this.scrollOffset.X - ContentRect.Left, yPos - maxY - currentBand.CaptionHeight);
                    return true;
                }

                // y stays in unscrolled content space, and maxY converts it to the band's top in
                // control coordinates.
                y += currentBand.GetHeight(this.ZoomFactor);
            }

            // Reached only when there are no bands.
            return false;
        }

        /// <summary>
        /// The offset is divided by the zoom to match the unzoomed item bounds, which are widened
        /// by inflate on each side. For the primary selection, a hit in the border ring is returned
        /// at once. So is a hit in the 14×14 square at the top-left of its inflated bounds, even
        /// outside the item. Otherwise the result is −1 for no match, the single match, or the
        /// smallest matching area; ties go to the earlier item.
        /// </summary>
        private int FindItemAt(int bandIdx, Point2F offsetPoint, int inflate)
        {
            if (bandIdx < 0 || bandIdx >= this.bands.Count)
            {
                return -1;
            }

            offsetPoint.Scale(1 / this.ZoomFactor);
            ReportBand foundBand = this.bands[bandIdx];
            DesignTarget primary = this.selectionManager.PrimarySelection;

            var validRects = new List<Tuple<int, RectF>>();
            int i;
            for (i = 0; i < foundBand.Items.Count; i++)
            {
                DesignItemPainter item = foundBand.Items[i];
                RectF designRect = item.Bounds;
                designRect.Inflate(inflate, inflate);
                if (designRect.Contains(offsetPoint.X, offsetPoint.Y))
                {
                    validRects.Add(Tuple.Create(i, designRect));
                    if (primary == item.Content)
                    {
                        var insetRect = designRect;
                        // Shrinking the inflated rectangle by twice inflate leaves the bounds
                        // minus inflate. Example with inflate 3: the ring runs from 3 units
                        // outside each edge to 3 units inside.
                        insetRect.Inflate(-2 * inflate, -2 * inflate);
                        if (!insetRect.Contains(offsetPoint.X, offsetPoint.Y))
                        {
                            return i;
                        }
                    }
                }
                if (primary == item.Content)
                {
                    var selectRect = new RectF(designRect.X + 5, designRect.Y + -6, 14, 14);
                    if (selectRect.Contains(offsetPoint.X, offsetPoint.Y))
                    {
                        return i;
                    }
                }
            }

            switch (validRects.Count)
            {
                case 0:
                    return -1;
                case 1:
                    return validRects[0].Item1;
                // Example: a point inside both a 200×100 and a 50×20 item resolves to the 50×20
                // one, so smaller items lying on top of larger ones stay reachable.
                default:
                    double minSquare = double.MaxValue;
                    int minSquareResult = 0;
                    foreach (var tuple in validRects)
                    {
                        var square = tuple.Item2.Width * tuple.Item2.Height;
                        if (square < minSquare)
                        {
                            minSquare = square;
                            minSquareResult = tuple.Item1;
                        }
                    }
                    return minSquareResult;
            }
        }

        /// <summary>
        /// Collects (band, item) index pairs for the selected field targets, in SelectionManager
        /// order. If the first resolvable one is a placeholder, the result is empty. Placeholders
        /// found later are skipped.
        /// </summary>
        private List<Tuple<int, int>> GetSelectedItems()
        {
            var result = new List<Tuple<int, int>>();
            bool first = true;
            foreach (var target in this.selectionManager.SelectedBands.Where(so => so.IsField))
            {
                int bandIdx, itemIdx;
                if (target.GetBandAndModelIndices(this, out bandIdx, out itemIdx) && itemIdx >= 0)
                {
                    var item = this.bands[bandIdx].Items[itemIdx];
                    if (first && item.Item.IsPlaceholder)
                    {
                        return result; // return empty
                    }
                    first = false;
                    if (!item.Item.IsPlaceholder)
                    {
                        result.Add(Tuple.Create(bandIdx, itemIdx));
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Maps each pair from GetSelectedItems to the Designer of its layout item, so placeholder
        /// selections yield nothing.
        /// </summary>
        private List<DesignSourceItem> GetSelectedObjects()
        {
            var result = new List<DesignSourceItem>();
            foreach (var tuple in this.GetSelectedItems())
            {
                var model = this.bands[tuple.Item1].Items[tuple.Item2].Item.Designer;
                result.Add(model);
            }
            return result;
        }

        /// <summary>
        /// Highlighted bands contribute their section's Handler first. Then selected bands add
        /// their sub-section Designer, and selected non-placeholder fields add their item Designer.
        /// Each value is cast to VisualObjectDesigner2, so any other type throws.
        /// </summary>
        private List<VisualObjectDesigner2> GetSelectedViews()
        {
            var result = new List<VisualObjectDesigner2>();
            foreach (var target in this.selectionManager.HighlightedBands)
            {
                var band = target.GetBand(this);
                if (band != null)
                {
                    result.Add((VisualObjectDesigner2)band.Layout.Context.Handler);
                }
            }
            foreach (var target in this.selectionManager.SelectedBands)
            {
                if (target.IsBand)
                {
                    var band = target.GetBand(this);
                    if (band != null)
                    {
                        result.Add((VisualObjectDesigner2)band.Layout.Designer);
                    }
                }
                else if (target.IsField)
                {
                    var item = target.GetItem(this);
                    if (item != null && !item.Item.IsPlaceholder)
                    {
                        result.Add((VisualObjectDesigner2)item.Item.Designer);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Forward step through a tree of sections, bands and items. The flag marks the
        /// section-level stop that comes before a section's first band. Example: section S1 holds
        /// band 0 (two items) and band 1 (none), and S2 holds band 2. From an invalid start the
        /// steps run (0,−1,T) (0,−1,F) (0,0,F) (0,1,F) (1,−1,F) (2,−1,T) (2,−1,F) (−1,−1,F).
        /// </summary>
        private void MoveNext(ref int nextBandIndex, ref int nextItemIndex, ref bool isIntoContent)
        {
            if (this.bands.Count == 0)
            {
                nextBandIndex = nextItemIndex = -1;
                isIntoContent = false;
                return;
            }
            // Leaving the section-level stop only clears the flag; the band itself is the next
            // stop.
            if (isIntoContent)
            {
                isIntoContent = false;
                return;
            }

            if (nextBandIndex < 0 || nextBandIndex >= this.bands.Count)
            {
                nextBandIndex = 0;
                nextItemIndex = -1;
                isIntoContent = true;
                return;
            }

            if (nextItemIndex + 1 < this.bands[nextBandIndex].Items.Count)
            {
                nextItemIndex++;
                isIntoContent = false;
                return;
            }

            if (nextBandIndex + 1 < this.bands.Count)
            {
                nextBandIndex++;
                nextItemIndex = -1;
                // The flag is set only when the new band is the first band of its section.
                isIntoContent = nextBandIndex == this.bands[nextBandIndex].GetSectionStartIndex(this);
                return;
            }

            nextBandIndex = nextItemIndex = -1;
            isIntoContent = false;
        }

        /// <summary>
        /// Reverse of MoveNext over the same stops. With the example from MoveNext, starting at
        /// (2,−1,F), the steps run (2,−1,T) (1,−1,F) (0,1,F) (0,0,F) (0,−1,F) (0,−1,T) (−1,−1,F).
        /// An invalid start jumps to the last item of the last band, or to that band itself when it
        /// has no items.
        /// </summary>
        private void MovePrevious(ref int nextBandIndex, ref int nextItemIndex, ref bool isIntoContent)
        {
            if (this.bands.Count == 0)
            {
                nextBandIndex = nextItemIndex = -1;
                isIntoContent = false;
                return;
            }

            if (nextBandIndex < 0 || nextBandIndex >= this.bands.Count)
            {
                nextBandIndex = this.bands.Count - 1;
                nextItemIndex = this.bands[this.bands.Count - 1].Items.Count - 1;
                isIntoContent = false;
                return;
            }

            if (nextItemIndex >= 0)
            {
                nextItemIndex--;
                isIntoContent = false;
                return;
            }

            // A band that starts a section passes through its section-level stop before moving to
            // the previous band.
            if (!isIntoContent && nextBandIndex == this.bands[nextBandIndex].GetSectionStartIndex(this))
            {
                isIntoContent = true;
                return;
            }

            if (nextBandIndex - 1 >= 0)
            {
                nextBandIndex--;
                nextItemIndex = this.bands[nextBandIndex].Items.Count - 1;
                isIntoContent = false;
                return;
            }

            nextBandIndex = nextItemIndex = -1;
            isIntoContent = false;
        }

        /// <summary>
        /// Repeats StepSelection inside a single selection update. It returns true at the first
        /// step that lands on a section-level stop, or on a target whose band is not flagged
        /// Selected. When the band is flagged and selectContentBand is false, the flag is cleared
        /// and the method returns true. When selectContentBand is true, stepping continues. It
        /// returns false once a step leaves the indices unchanged.
        /// </summary>
        private bool NavigateSelection(bool next, bool selectContentBand)
        {
            this.selectionManager.BeginUpdate();
            try
            {
                bool isIntoContent;
                int bandIdx;
                while (this.StepSelection(next, out bandIdx, out isIntoContent))
                {
                    if (!isIntoContent)
                    {
                        return true;
                    }
                    if (!selectContentBand)
                    {
                        this.bands[bandIdx].Selected = false;
                        return true;
                    }
                }
                return false;
            }
            finally
            {
                this.selectionManager.EndUpdate();
            }
        }

        /// <summary>
        /// Reads the current position from the primary selection. The section-level state holds
        /// when bands are highlighted and the primary has no band or its band is highlighted. The
        /// method then steps, applies the new selection and reports whether the indices changed.
        /// The short-circuit in the next line indexes bands only when bandIdx is at least 0.
        /// </summary>
        private bool StepSelection(bool next, out int bandIdx, out bool isIntoContent)
        {
            isIntoContent = false;

            int itemIdx;

            this.selectionManager.PrimarySelection.GetBandAndModelIndices(this, out bandIdx, out itemIdx);

            var isIntoContentStart = this.selectionManager.HighlightedCount > 0 && (bandIdx < 0 || this.selectionManager.IsHighlighted(this.bands[bandIdx].Target));

            // Without a primary band, the first highlighted band's indices become the starting
            // point.
            if (bandIdx < 0 && isIntoContentStart)
            {
                this.selectionManager.HighlightedBands.First().GetBandAndModelIndices(this, out bandIdx, out itemIdx);
            }

            int idx = bandIdx;
            int item = itemIdx;

            if (next)
            {
                this.MoveNext(ref bandIdx, ref itemIdx, ref isIntoContentStart);
            }
            else
            {
                this.MovePrevious(ref bandIdx, ref itemIdx, ref isIntoContentStart);
            }

            DesignTarget nextTarget = DesignTarget.Create(this, bandIdx, itemIdx);

            if (nextTarget.IsInvalid)
            {
                this.selectionManager.ClearSelection();
            }
            else if (isIntoContentStart)
            {
                this.selectionManager.SelectBandGroup(nextTarget, true, true);
            }
            else
            {
                this.selectionManager.SelectBand(DesignTarget.Create(this, bandIdx, itemIdx), true, true);
                isIntoContent = this.bands[bandIdx].Selected;
            }

            // Only the indices are compared, so a step that changes just the flag, such as
            // (0,−1,T) to (0,−1,F), returns false although the selection changed.
            return idx != bandIdx || item != itemIdx;
        }

        /// <summary>
        /// Has no effect when there are no bands; otherwise it replaces the selection with the
        /// first band.
        /// </summary>
        private void SelectFirstBand()
        {
            if (this.bands.Count > 0)
            {
                this.selectionManager.SelectBand(this.bands[0].Target, true, true);
            }
        }

        private void SelectLastBand()
        {
            if (this.bands.Count > 0)
            {
                this.selectionManager.SelectBand(this.bands.Last().Target, true, true);
            }
        }

        #endregion

        #region Renderer helpers

        internal Dictionary<VisualReportObject, VisualObjectDesigner2> VisualObjectViews
        {
            get
            {
                return this.descriptors;
            }
        }

        /// <summary>
        /// Searches the bands in order and returns the first painter whose item's Field equals the
        /// argument, or null. A null argument matches the first item that has no field.
        /// </summary>
        internal DesignItemPainter FindItemForField(FieldBase field)
        {
            var field1 = field;

            foreach (var band in this.bands)
            {
                var item = band.Items.Find(b => b.Item.Field == field1);
                if (item != null)
                {
                    return item;
                }
            }
            return null;
        }

        public Grid GridControl
        {
            get
            {
                return this.grid;
            }
        }

        #region Tooltip Service

        /// <summary>
        /// Sends the '\0' character, so the editor starts without inserting any typed character.
        /// </summary>
        internal void HandleEmptyKey()
        {
            HandleKeyPress('\0');
        }

        private bool IsPictureTarget(DesignTarget target)
        {
            int bandIdx, itemIdx;
            if (!target.GetBandAndModelIndices(this, out bandIdx, out itemIdx))
            {
                return false;
            }
            // The cast assumes the target is a field layout item, which HandleKeyPress ensures by
            // checking IsField first.
            return ((FieldLayoutItem)this.Bands[bandIdx].Items[itemIdx].Item).Designer is PictureObject;
        }

        /// <summary>
        /// Acts only when the primary selection is a field. The tooltip is cleared first, then
        /// picture targets open the paragraph editor and all other fields start the text editor
        /// with the key.
        /// </summary>
        internal void HandleKeyPress(char key)
        {
            if (this.selectionManager.PrimarySelection.IsField)
            {
                if (this.tooltipService != null)
                {
                    this.tooltipService.ClearToolTip(this);
                }
                if (this.IsPictureTarget(this.selectionManager.PrimarySelection))
                {
                    this.paragraphEditor.ShowInPlaceEditor(this.selectionManager.PrimarySelection, key);
                    return;
                }
                this.textEditor.BeginEdit(this.selectionManager.PrimarySelection, key);
            }
        }

        #endregion

        #region units

        internal float GetLayoutWidth()
        {
            if (this.Report != null)
            {
                Layout layout = this.Report.Layout;
                // Width times column count, converted by DesignerUtil.TwipsToDips and then zoomed;
                // the result is 0 without a report.
                return DesignerUtil.TwipsToDips(layout.Width * layout.Columns) * this.ZoomFactor;
            }

            return 0f;
        }

        /// <summary>
        /// Sums the zoomed heights, captions included, of the bands before bandIdx; −1 means all
        /// bands, which gives the total height. Example with heights 100, 50 and 80: index 2 gives
        /// 150 and −1 gives 230. Take stops at the list end and returns nothing for a negative
        /// count.
        /// </summary>
        internal float GetBandsOffset(int bandIdx = -1)
        {
            if (bandIdx == -1)
            {
                bandIdx = this.bands.Count;
            }
            return this.bands.Take(bandIdx).Aggregate(0f, (s, b) => s += b.GetHeight(this.ZoomFactor));
        }

        internal float GetUnscaledBandsHeight(int bandIdx = -1)
        {
            if (bandIdx == -1)
            {
                bandIdx = this.bands.Count;
            }
            // Unlike GetBandsOffset, this sums UnscaledHeight times ZoomFactor instead of
            // GetHeight.
            return this.bands.Take(bandIdx).Aggregate(0f, (s, b) => s += b.UnscaledHeight * this.ZoomFactor);
        }

        // Returns whether the band is at least partially inside the visible area.
        internal bool IsBandVisible(int index)
        {
            if (index < 0 || index >= this.bands.Count)
            {
                return false;
            }

            // The visible band-space range is [−scroll Y, ContentRect.Height − scroll Y]. Example:
            // height 300 and scroll Y −200 give [200, 500]. A band spanning 450–510 is visible,
            // one spanning 100–200 is hidden because it only touches the top, and one starting at
            // 500 is visible.
            float startHeight = this.GetBandsOffset(index);
            if (startHeight > this.ContentRect.Height - this.scrollOffset.Y)
            {
                return false;
            }

            if (startHeight + this.bands[index].GetHeight(this.ZoomFactor) <= -this.scrollOffset.Y)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Gets the vertical ruler measurement at the start of the specified band.
        /// </summary>
        /// <param name="bandIdx">The index of the band.</param>
        /// <returns>The ruler measurement.</returns>
        public float GetBandStartVertRulerMeasurement(int bandIdx)
        {
            // None measures from the report top, Section from the section's first band, and
            // SubSection always returns 0. Example in Section mode, with heights 30, 40 and 50 and
            // a section starting at band 1: band 2 gives 70 − 30 = 40, and band 1 gives 0. Section
            // mode indexes bands directly, so an out-of-range index throws.
            switch (this.RulerResetMode)
            {
                case VerticalRulerResetMode.None:
                    return this.GetUnscaledBandsHeight(bandIdx);
                case VerticalRulerResetMode.Section:
                    int parentBandIdx = this.bands[bandIdx].GetSectionStartIndex(this);
                    if (parentBandIdx == bandIdx)
                    {
                        return 0;
                    }
                    return this.GetUnscaledBandsHeight(bandIdx) - this.GetUnscaledBandsHeight(parentBandIdx);
                case VerticalRulerResetMode.SubSection:
                    return 0;
                default:
                    return 0;
            }
        }

        internal Point2F ToContentPoint(int frameControlHorzOffset, int frameControlVerOffset)
        {
            // Only the scroll offset is removed; the ContentRect origin stays in the result.
            float realX = frameControlHorzOffset - this.scrollOffset.X;
            float realY = frameControlVerOffset - this.scrollOffset.Y;

            return new Point2F(realX, realY);
        }

        internal BandSelection Selection
        {
            get
            {
                return this.selectionManager;
            }
        }

        internal List<ReportBand> Bands
        {
            get
            {
                return this.bands;
            }
        }

        /// <summary>
        /// Uses the same mapping as GetItemRect, applied to a drag location in unzoomed band-body
        /// coordinates; an invalid band gives Point2F.Empty.
        /// </summary>
        internal Point2F GetLocationPoint(DragOffset offset)
        {
            if (offset.BandIndex < 0 || offset.BandIndex >= this.bands.Count)
            {
                return Point2F.Empty;
            }

            float x = ContentRect.X + this.scrollOffset.X + offset.Location.X * ZoomFactor;
            float vertOffset = this.GetBandsOffset(offset.BandIndex);
            float y = ContentRect.Y + this.scrollOffset.Y + vertOffset + this.bands[offset.BandIndex].CaptionHeight + offset.Location.Y * ZoomFactor;
            return new Point2F(x, y);
        }

        #endregion

        #endregion

        #region Other

        /// <summary>
        /// Scrolls when the point is within 8 units of a ContentRect edge, or beyond it, by the
        /// distance past that 8-unit line. Example: Left 30 and x 32 give a horizontal offset of 6.
        /// Scroll is called only for a non-zero offset, and its result is returned.
        /// </summary>
        internal bool AutoScrollToPoint(int x, int y)
        {
            int horzOffset = 0;
            int vertOffset = 0;
            if (x < ContentRect.Left + 8)
            {
                horzOffset = ContentRect.Left + 8 - x;
            }
            else if (x > ContentRect.Right - 8)
            {
                horzOffset = ContentRect.Right - 8 - x;
            }
            if (y < ContentRect.Top + 8)
            {
                vertOffset = ContentRect.Top + 8 - y;
            }
            else if (y > ContentRect.Bottom - 8)
            {
                vertOffset = ContentRect.Bottom - 8 - y;
            }
            return (horzOffset != 0 || vertOffset != 0) && Scroll(horzOffset, vertOffset);
        }

        /// <summary>
        /// A field already inside ContentRect, after rounding, causes no scroll. Otherwise each
        /// overrunning axis is shifted so the item sits 32 units (horizontal) or 16 units
        /// (vertical) inside the view. Example: ContentRect.Top 20 and item top 5 give 15 + 16 =
        /// 31. A band is narrowed to width 1, so its left edge is aligned with ContentRect.Left.
        /// The method returns true whenever it scrolls.
        /// </summary>
        internal bool ScrollIntoView(DesignTarget target)
        {
            int bandIdx, itemIdx;
            if (!target.GetBandAndModelIndices(this, out bandIdx, out itemIdx))
            {
                return false;
            }

            // && binds tighter than ||, so a rectangle overrunning only the right or bottom edge
            // triggers a shift only when it is smaller than the view.
            Func<RectF, bool> hasOverlappingAreaHoriz = (r) =>
                r.Left < ContentRect.Left || r.Right > ContentRect.Right && r.Width < ContentRect.Width;
            Func<RectF, bool> hasOverlappingAreaVert = (r) =>
                r.Top < ContentRect.Top || r.Bottom > ContentRect.Bottom && r.Height < ContentRect.Height;

            Func<RectF, float> calcHoriz = (r) =>
                r.Left < ContentRect.Left ? (ContentRect.Left - r.Left) + 32 : (ContentRect.Right - r.Left - r.Width) - 32;
            Func<RectF, float> calcVert = (r) =>
                r.Top < ContentRect.Top ? (ContentRect.Top - r.Top) + 16 : (ContentRect.Bottom - r.Top - r.Height) - 16;

            float horzOffset = 0;
            float vertOffset = 0;

            RectF rect;
            if (target.IsField)
            {
                rect = this.GetItemRect(bandIdx, itemIdx);
                if (ContentRect.Contains(rect.Round()))
                {
                    return false;
                }

                if (hasOverlappingAreaHoriz(rect))
                {
                    horzOffset = calcHoriz(rect);
                }

                if (hasOverlappingAreaVert(rect))
                {
                    vertOffset = calcVert(rect);
                }
            }
            else
            {
                rect = this.GetBandRect(bandIdx, true);
                rect.Width = 1;
                if (ContentRect.Contains(rect.Round()))
                {
                    return false;
                }

                horzOffset = ContentRect.Left - rect.Left;

                if (hasOverlappingAreaVert(rect))
                {
                    vertOffset = calcVert(rect);
                }
            }
            this.Scroll(horzOffset, vertOffset);
            return true;
        }

        /// <summary>
        /// Maps a pointer position to a drag action. For a field, the 14×14 handle above its
        /// top-left corner means Move. Beyond 4 units outside the rectangle the result is None. The
        /// inner area shrunk by 4 means Move, and 8×8 corner squares come before the edge strips.
        /// Example: for field (100, 100, 50×20) the point (148, 118) gives ResizeBottomRight. Bands
        /// resize only at their bottom and right edges.
        /// </summary>
        internal MouseMoveAction GetMouseMoveAction(int frmCntrlX, int frmCntrlY, DesignTarget target, bool showResize = false)
        {
            int bandIdx, itemIdx;
            if (!target.GetBandAndModelIndices(this, out bandIdx, out itemIdx))
            {
                return MouseMoveAction.None;
            }

            RectF rect;
            if (target.IsBand)
            {
                rect = this.GetBandRect(bandIdx, true);
            }
            else
            {
                rect = this.GetItemRect(bandIdx, itemIdx);
                RectF rootRect = new RectF(rect.X + 5, rect.Y + -6, 14, 14);
                if (rootRect.Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.Move;
                }
            }

            RectF expandedRect = rect;
            expandedRect.Inflate(4, 4);
            if (!expandedRect.Contains(frmCntrlX, frmCntrlY))
            {
                return MouseMoveAction.None;
            }

            RectF reducedRect = rect;
            reducedRect.Inflate(-4, -4);

            if (target.IsField)
            {
                // For text-editable fields, when resize cues are requested, the area inset 12
                // horizontally and 8 vertically returns None instead of Move.
                if (showResize)
                {
                    LayoutItem item = this.bands[bandIdx].Items[itemIdx].Item;
                    if (item != null && item.Designer != null && item.Designer.CanEditText)
                    {
                        var insetRect = rect;
                        insetRect.Inflate(-12, -8);
                        if (insetRect.Contains(frmCntrlX, frmCntrlY))
                        {
                            return MouseMoveAction.None;
                        }
                    }
                }

                if (reducedRect.Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.Move;
                }
                if (RectF.FromLTRB(rect.Right - 4, rect.Bottom - 4, rect.Right + 4, rect.Bottom + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeBottomRight;
                }
                if (RectF.FromLTRB(rect.Left - 4, rect.Bottom - 4, rect.Left + 4, rect.Bottom + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeBottomLeft;
                }
                if (RectF.FromLTRB(rect.Right - 4, rect.Top - 4, rect.Right + 4, rect.Top + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeTopRight;
                }
                if (RectF.FromLTRB(rect.Left - 4, rect.Top - 4, rect.Left + 4, rect.Top + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeTopLeft;
                }
                if (RectF.FromLTRB(rect.Left, rect.Bottom - 4, rect.Right, rect.Bottom + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeBottom;
                }
                if (RectF.FromLTRB(rect.Right - 4, rect.Top, rect.Right + 4, rect.Bottom).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeRight;
                }
                if (RectF.FromLTRB(rect.Left, rect.Top - 4, rect.Right, rect.Top + 4).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeTop;
                }
                if (RectF.FromLTRB(rect.Left - 4, rect.Top, rect.Left + 4, rect.Bottom).Contains(frmCntrlX, frmCntrlY))
                {
                    return MouseMoveAction.ResizeLeft;
                }
                return MouseMoveAction.None;
            }

            if (RectF.FromLTRB(rect.Left, rect.Bottom - 4, rect.Right, rect.Bottom + 4).Contains(frmCntrlX, frmCntrlY))
            {
                return MouseMoveAction.ResizeBottom;
            }
            if (RectF.FromLTRB(rect.Right - 4, rect.Top, rect.Right + 4, rect.Bottom).Contains(frmCntrlX, frmCntrlY))
            {
                return MouseMoveAction.ResizeRight;
            }
            return MouseMoveAction.None;
        }

        #region field manipulate

        /// <summary>
        /// Adds a placeholder built from rect and source to both the painter list and the layout,
        /// without touching suspendDepth or raising notifications. Placeholders are left out of
        /// GetSelectedItems and GetSelectedViews and are removed by RemoveSelectedFields.
        /// </summary>
        internal DesignItemPainter AddField(int bandIdx, RectF rect, FieldLayoutItem source)
        {
            var band = this.bands[bandIdx];
            var placeholder = new PlaceholderItem(band.Layout, rect, source);
            var painter = new DesignItemPainter(placeholder);
            band.Items.Add(painter);
            band.Layout.Items.Add(placeholder);
            return painter;
        }

        /// <summary>
        /// Deselects the painter before unlinking it, so the selection never holds a removed item.
        /// Unlike RemoveItem, this does not touch the section's Fields and raises no notification.
        /// </summary>
        internal void RemoveField(int bandIdx, int itemIdx)
        {
            var painter = this.bands[bandIdx].Items[itemIdx];
            var band = this.bands[bandIdx];

            var item = painter.Item;

            this.selectionManager.DeselectBand(painter.Content);
            band.Layout.Items.Remove(item);
            band.Items.Remove(painter);
        }

        /// <summary>
        /// Removes every placeholder item from every band, whether or not it is selected. Each band
        /// is walked backwards so the remaining indices stay valid, and all the deselections fall
        /// inside one selection update.
        /// </summary>
        internal void RemoveSelectedFields()
        {
            this.selectionManager.BeginUpdate();
            for (int i = 0; i < this.bands.Count; i++)
            {
                for (int j = this.bands[i].Items.Count - 1; j >= 0; j--)
                {
                    if (this.bands[i].Items[j].Item.IsPlaceholder)
                    {
                        this.RemoveField(i, j);
                    }
                }
            }
            this.selectionManager.EndUpdate();
        }

        #endregion

        #endregion

        #region IRenderResourcesProvider

        /// <summary>
        /// Gets the Direct2D device.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new C1.Util.DX.Direct2D.Device D2DDevice
        {
            get
            {
                // The new modifier republishes the base control's device as a public member of
                // this class.
                return base.D2DDevice;
            }
        }

        /// <summary>
        /// Gets the DirectWrite factory.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new C1.Util.DX.DirectWrite.Factory DWFactory
        {
            get
            {
                return base.DWFactory;
            }
        }

        /// <summary>
        /// Gets the Direct2D factory.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public new C1.Util.DX.Direct2D.Factory D2DFactory
        {
            get
            {
                return base.D2DFactory;
            }
        }

        /// <summary>
        /// Gets the WIC imaging factory.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public C1.Util.DX.WIC.ImagingFactory2 ImagingFactory
        {
            get
            {
                // Returns the control's WICImagingFactory2 instance.
                return this.WICImagingFactory2;
            }
        }

        /// <summary>
        /// Gets the solid brush used for drawing.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public SolidColorBrush SolidBrush
        {
            get
            {
                // Returns the shared brush field itself, so any change a consumer makes to it
                // affects every later use.
                return this.brush;
            }
        }

        /// <summary>
        /// Gets the stroke style properties used for drawing.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public StrokeStyleProperties D2DStrokeStyleProperties
        {
            get
            {
                return this.strokeProperties;
            }
        }

        #endregion
    }
}
