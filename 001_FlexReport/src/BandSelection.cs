/*
 * Tracks which report targets are selected in the designer and draws the selection on each band
 * with Direct2D. Fields and bands go in one ordered list whose first entry is the primary
 * selection. Whole sections go in a second list of section-start targets. Every public mutator
 * changes the lists and then calls OnCheckSelection, which notifies the designer only while no
 * BeginUpdate lock is open, so BeginUpdate/EndUpdate pairs merge a batch of changes into one
 * event. A nested memento saves the selection as section types, subsection indices and field
 * names, and rebuilds it through the designer's Select methods; SelectionTheme derives the colours
 * the drawing code reads from user preferences.
 */
using System;
using System.Collections.Generic;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

/// <summary>
/// Manages selection in <see cref="C1.Win.FlexReport.C1FlexReportDesigner"/>.
/// </summary>
internal class BandSelection
{
    #region ** fields

    /// <summary>
    /// Owner used to look up bands and sections, to raise the change event, and to read the Locked
    /// and IsInplaceEditing states during drawing.
    /// </summary>
    C1FlexReportDesigner _designer;
    /// <summary>
    /// Nesting depth of BeginUpdate calls. The change event is raised only when the count is
    /// exactly zero, so each BeginUpdate must be matched by one EndUpdate.
    /// </summary>
    int _lockCount = 0;

    /// <summary>
    /// Selected field or band targets in order; index 0 is PrimarySelection. When SelectBand adds a
    /// target without clearing, it restarts the list rather than mix band and non-band targets.
    /// </summary>
    List<DesignTarget> _selbands = new List<DesignTarget>();
    /// <summary>
    /// Highlighted sections, stored as the target of each section's start band as returned by
    /// GetSection.
    /// </summary>
    List<DesignTarget> _selsections = new List<DesignTarget>();

    #endregion

    /// <summary>
    /// Initializes a new instance of the <see cref="BandSelection"/> class.
    /// </summary>
    /// <param name="designer">The designer.</param>
    public BandSelection(C1FlexReportDesigner designer)
    {
        _designer = designer;
    }

    /// <summary>
    /// Locks the selection. Prevents from raising <c>SelectionChanged</c> events.
    /// </summary>
    public void BeginUpdate()
    {
        // Nested calls simply stack; only the matching outermost EndUpdate brings the count back
        // to zero.
        _lockCount++;
    }

    /// <summary>
    /// Unlocks the selection. Raises <c>SelectionChanged</c> when no lock remains.
    /// </summary>
    public void EndUpdate()
    {
        _lockCount--;

        // Called even if nothing changed inside the block, so closing the outermost lock always
        // raises exactly one event.
        this.OnCheckSelection();
    }

    // Raises event OnSelectionChanged
    private void OnCheckSelection()
    {
        if(_lockCount == 0)
            _designer.OnSelectionChanged(EventArgs.Empty);
    }

    // get state:
    public object CreateMemento()
    {
        // The snapshot keeps section types, subsection indices and field names instead of targets;
        // Restore looks each one up again by those keys.
        return new SelectionMemento(this);
    }

    // set state:
    public void RestoreMemento(object state)
    {
        ((SelectionMemento)state).Restore(this);
    }

    /// <summary>
    /// With clear, bandId becomes the only selection and section highlights are dropped. If it is
    /// already the primary, it is toggled off. If it is selected but not primary, it moves to the
    /// front whatever addToBegin says. Example: list [A,B], SelectBand(B,false,false) gives [B,A];
    /// then SelectBand(B,false,false) gives [A].
    /// </summary>
    public void SelectBand(DesignTarget bandId, bool clear, bool addToBegin)
    {
        // Selecting a field always drops every section highlight, so fields and highlighted
        // sections are not shown together.
        if (bandId.IsField)
            _selsections.Clear();

        if (clear)
        {
            _selbands.Clear();
            _selsections.Clear();
            _selbands.Add(bandId);
        }
        else if (_selbands.Contains(bandId))
        {
            if (bandId == this.PrimarySelection)
            {
                _selbands.Remove(bandId);
            }
            else
            {
                _selbands.Remove(bandId);
                _selbands.Insert(0, bandId);
            }
        }
        else
        {
            // Adding a band while a field is primary, or a field while a band is primary, empties
            // the list first.
            if (bandId.IsBand != this.PrimarySelection.IsBand)
                _selbands.Clear();

            // A band inside a highlighted section loses that section's highlight, so it is not
            // shown both as selected and as part of a highlighted section.
            if (bandId.IsBand && IsHighlighted(bandId))
                RemoveHighlight(bandId);

            // addToBegin makes the new target the primary selection.
            if (addToBegin)
                _selbands.Insert(0, bandId);
            else
                _selbands.Add(bandId);
        }

        this.OnCheckSelection();
    }

    // Removes a band from the selection. Returns true if the band was selected.
    public bool DeselectBand(DesignTarget bandId)
    {
        // An unknown target returns false and raises no event.
        int index = _selbands.IndexOf(bandId);
        if (index < 0)
            return false;
        else
        {
            _selbands.RemoveAt(index);
            this.OnCheckSelection();
            return true;
        }
    }

    // Add Section to selection. If clear == true, clear the selection before.
    public bool SelectBandGroup(DesignTarget bandId, bool clear, bool addToBegin)
    {
        // The target must match one of the designer's bands; otherwise the method returns false
        // and changes nothing.
        int sectionIndex = _designer.Bands.FindIndex(band => band.Target == bandId);

        if (sectionIndex < 0)
            return false;

        // Field selections are dropped when a section is added, mirroring SelectBand, which drops
        // sections when a field is chosen.
        if (clear || (_selbands.Count > 0 && _selbands[0].IsField))
            _selbands.Clear();

        if (clear)
            _selsections.Clear();

        // remove bands of added section
        foreach (var band in _designer.Bands[sectionIndex].GetSectionBands(_designer))
            _selbands.Remove(band.Target);

        // get the newly added section.
        var addedSection = _designer.Bands[sectionIndex].GetSection(_designer);

        if (addToBegin)
            _selsections.Insert(0, addedSection.Target);
        else
            _selsections.Add(addedSection.Target);

        this.OnCheckSelection();

        return true;
    }

    // Remove section from the selection and raise the event.
    public bool UnhighlightBand(DesignTarget bandId)
    {
        // Unlike RemoveHighlight, this raises the change event when something was removed.
        if (RemoveHighlight(bandId))
        {
            this.OnCheckSelection();
            return true;
        }

        return false;
    }

    // Remove Section from selection, without raising the event.
    internal bool RemoveHighlight(DesignTarget bandId)
    {
        // Accepts either a stored section target or any band target, which is resolved to its
        // section's start band before removal.
        if (_selsections.Count == 0)
            return false;

        if (_selsections.Contains(bandId))
        {
            _selsections.Remove(bandId);
            return true;
        }

        int sectionIndex = _designer.Bands.FindIndex(band => band.Target == bandId);

        if (sectionIndex < 0)
            return false;

        var section = _designer.Bands[sectionIndex].GetSection(_designer);

        _selsections.Remove(section.Target);
        return true;
    }

    // Clear selection. Returns true if the selection was really cleared.
    public bool ClearSelection()
    {
        // Measured before clearing, so an already empty selection returns false and raises no
        // event.
        var result = _selbands.Count > 0 || _selsections.Count > 0;

        _selbands.Clear();
        _selsections.Clear();

        // raise the event
        if (result)
            this.OnCheckSelection();

        return result;
    }

    public bool IsSelected(DesignTarget bandId)
    {
        // Checks only the field/band list; use IsHighlighted for sections.
        return _selbands.Contains(bandId);
    }

    public bool IsHighlighted(DesignTarget bandId)
    {
        // Same lookup as RemoveHighlight: a direct match, or the section that owns the band.
        if (_selsections.Count == 0)
            return false;

        if (_selsections.Contains(bandId))
            return true;

        int sectionIndex = _designer.Bands.FindIndex(band => band.Target == bandId);

        if (sectionIndex < 0)
            return false;

        var section = _designer.Bands[sectionIndex].GetSection(_designer);

        return _selsections.Contains(section.Target);
    }

    // Properties ====================================================

    // Selection is empty
    public bool HasNoSelection
    {
        // Highlighted sections do not count; with only a section highlighted this is still true.
        get { return _selbands.Count == 0; }
    }

    // First item of selected bands
    public DesignTarget PrimarySelection
    {
        // Returns DesignTarget.Empty instead of throwing when nothing is selected.
        get { return _selbands.Count == 0 ? DesignTarget.Empty : _selbands[0]; }
    }

    // Number of selected bands
    public int SelectedCount
    {
        get { return _selbands.Count; }
    }

    // All selected bands
    public IEnumerable<DesignTarget> SelectedBands
    {
        // Returns the live list, so changing the selection while enumerating it makes the List
        // enumerator throw.
        get { return _selbands; }
    }

    // All selected sections
    public IEnumerable<DesignTarget> HighlightedBands
    {
        get { return _selsections; }
    }

    // Number of selected sections
    public int HighlightedCount
    {
        get { return _selsections.Count; }
    }

    // Select fields by rectangle selection
    public bool SelectInRectangle(List<ReportBand> bands, DragOffset lp0, DragOffset lp1)
    {
        // The previous primary is remembered so that, if the rectangle hits it again, it is
        // prepended and stays primary.
        DesignTarget oldBand = _selbands.Count > 0 ? _selbands[0] : DesignTarget.Empty;

        // Section highlights are kept; only the field/band list is rebuilt.
        _selbands.Clear();

        DragOffset lp_min, lp_max;

        // Orders the two drag points so lp_min comes first in band order, or is higher within the
        // same band. Example: lp0 in band 3 and lp1 in band 1 give lp_min = lp1.
        if (lp0.BandIndex < lp1.BandIndex)
        {
            lp_min = lp0;
            lp_max = lp1;
        }
        else if (lp0.BandIndex > lp1.BandIndex)
        {
            lp_min = lp1;
            lp_max = lp0;
        }
        else if (lp0.Location.Y <= lp1.Location.Y)
        {
            lp_min = lp0;
            lp_max = lp1;
        }
        else
        {
            lp_min = lp1;
            lp_max = lp0;
        }

        // estimate indexes of selected bands
        int band_min = Math.Max(0, lp_min.BandIndex);
        // Clamps to existing bands; with an empty list band_max is -1 and the loop does not run.
        int band_max = Math.Min(bands.Count - 1, lp_max.BandIndex);

        // consider the strip
        float x_left = Math.Min(lp_min.Location.X, lp_max.Location.X);
        // The horizontal span is the same in every band, whichever point is lp_min.
        float x_right = Math.Max(lp_min.Location.X, lp_max.Location.X);

        // The first band's strip starts at lp_min's Y, the last band's strip ends at lp_max's Y,
        // and bands in between are covered in full. Example: lp_min at band 1, Y=20 and lp_max at
        // band 3, Y=40 give strips 20..Height, 0..Height and 0..40.
        for (int iband = band_min; iband <= band_max; iband++)
        {
            var band = bands[iband];

            // vertical start and end of the strip
            float y_top = iband == band_min ? lp_min.Location.Y : 0;
            float y_bottom = iband == band_max ? lp_max.Location.Y : band.Height;

            var rcstrip = new RectF()
            {
                X = x_left,
                Y = y_top,
                Width = x_right - x_left,
                Height = y_bottom - y_top,
            };

            // enumerate fields
            foreach (var fi in band.Items)
            {
                // Each hit goes through SelectBand without clearing, so every hit raises its own
                // event unless the caller holds a lock.
                if (fi.Bounds.IntersectsWith(rcstrip))
                    this.SelectBand(fi.Content, false, fi.Content == oldBand);
            }

        }

        // True when a selection existed before or exists now, meaning the selection may have
        // changed; nothing before and no hits gives false.
        return !oldBand.IsEmpty || this._selbands.Count > 0;
    }

    #region ** INTERNAL: drawing

    public void DrawBandFrame(C1.Util.DX.Direct2D.DeviceContext deviceContext, RectF rcBands, IRenderResourcesProvider rrp)
    {
        // Shrinks the rectangle by one unit on each side so the 1-wide outline stays inside the
        // band area.
        rcBands.Inflate(-1, -1);

        // no selected items.
        if(_selbands.Count == 0 && _selsections.Count == 0)
        {
            // Empty selection uses the secondary palette; any selected or highlighted item
            // switches to the Selection colours below.
            rrp.SolidBrush.SetColor(SelectionTheme.SecondaryDarkest);
            deviceContext.FillRectangle(rcBands, rrp.SolidBrush);

            rrp.SolidBrush.SetColor(SelectionTheme.SecondaryDark);
            deviceContext.DrawRectangle(rcBands, rrp.SolidBrush, 1, null);
            return;
        }

        rrp.SolidBrush.SetColor(SelectionTheme.Selection);
        deviceContext.FillRectangle(rcBands, rrp.SolidBrush);

        rrp.SolidBrush.SetColor(SelectionTheme.SelectionLight);
        deviceContext.DrawRectangle(rcBands, rrp.SolidBrush, 1, null);
    }

    // Draw selection
    public void DrawSelectionOverlay(C1.Util.DX.Direct2D.DeviceContext graphics, int bandIndex, List<ReportBand> bands, IRenderResourcesProvider rrp)
    {
        // Nothing to draw for any band when both lists are empty.
        if (_selbands.Count == 0 && _selsections.Count == 0)
            return;

        var band = bands[bandIndex];

        // active item in inplace editing
        DesignTarget activeItem = this.PrimarySelection;

        var done = false;

        // Width comes from the layout context, not the band, and is used for every section line
        // below.
        var width = band.Layout.Context.Width;

        // Width of bands is scaled during zoom. Width of selection is not.
        // This is an attempt to draw selection border as constant while zooming.
        var zoomFac = rrp.ZoomFactor;

        // One shared brush is recoloured for each stroke, so any opacity change is reset to 1
        // after use.
        SolidColorBrush brush = rrp.SolidBrush;

        // draw selected items
        foreach (var bandId in _selbands)
        {
            int bandIndex_, itemIndex;
            // Only targets whose band index equals the band being drawn are painted in this call.
            bandId.GetBandAndModelIndices(_designer, out bandIndex_, out itemIndex);

            // Field targets get a frame and handles; a band target only sets done, so its
            // indicator is drawn once after the loop.
            if (bandIndex_ == bandIndex)
            {
                if (bandId.IsField)
                {
                    var fieldRect = band.Items[itemIndex].Bounds;

                    // draw special border for active item in inplace editing
                    if (_designer.IsInplaceEditing && bandId == activeItem)
                    {
                        brush.SetColor(SelectionTheme.HandleBorderDark);
                        graphics.DrawRectangle(fieldRect, brush, 8 / zoomFac, null);

                        brush.SetColor(SelectionTheme.HandleBorder);
                        graphics.DrawRectangle(fieldRect, brush, 4 / zoomFac, null);

                        brush.SetColor(SelectionTheme.SelectionHandle);
                        graphics.DrawRectangle(fieldRect, brush, 1.6f / zoomFac, null);
                    }

                    // handle regular selection
                    else
                    {
                        // draw selection border
                        this.DrawSelectionIndicator(graphics, fieldRect, indicatorpt_8, bandId == activeItem, rrp);

                        // draw move handler.
                        if (bandId == activeItem && _designer.Locked == false)
                        {
                            var handler = rrp.ImageStore.GetIcon(ImageStore.Icons.MoveHandle);

                            // Placed 5 units right of and 6 units above the field's top-left
                            // corner; its size divided by zoom keeps the icon's screen size fixed.
                            var rcHandler = new RectF(
                                fieldRect.X + 5 / zoomFac,
                                fieldRect.Y - 6 / zoomFac,
                                handler.Width / zoomFac,
                                handler.Height / zoomFac);

                            graphics.DrawBitmap(handler.Bitmap, rcHandler, 1, BitmapInterpolationMode.Linear);
                        }

                    }
                }
                else
                    done = true;
            }

        }

        // draw section indicator
        if (done)
        {
            // Band-local coordinates starting at the origin, covering the full layout width and
            // band height.
            RectF rcSection = new RectF(width, band.Height);

            brush.SetColor(SelectionTheme.SecondaryDarkest);
            // A 5-wide translucent line along the bottom edge; opacity returns to 1 before the
            // outline is drawn.
            brush.SetOpacity(0.3f);

            graphics.DrawLine(
                new Point2F(rcSection.Left, rcSection.Bottom),
                new Point2F(rcSection.Right, rcSection.Bottom),
                brush, 5 / zoomFac, null);

            brush.SetOpacity(1);

            brush.SetColor(SelectionTheme.SecondaryLight);

            // Section indicators use only the three bottom-edge points, drawn active when this
            // band's target is the primary selection.
            graphics.DrawRectangle(rcSection, brush, 1 / zoomFac, null);

            // draw indicators of the section
            DrawSelectionIndicator(graphics, rcSection, indicatorpt_2, band.Target == activeItem, rrp);
        }

        // draw selected sections
        if (_selsections.Count > 0)
        {
            // A highlight is stored on the section's start band, so every band of the section
            // checks that start band's target.
            int sectionIndex = band.GetSectionStartIndex(_designer);
            if (_selsections.Contains(bands[sectionIndex].Target))
            {
                brush.SetColor(SelectionTheme.SecondaryLight);

                var rcb = new RectF(width, band.Height);

                brush.SetOpacity(0.1f);
                graphics.FillRectangle(rcb, brush);
                brush.SetOpacity(1f);

                // The top line is drawn only on the section's first band.
                if (bandIndex == sectionIndex)
                {
                    graphics.DrawLine(new Point2F(0, 0), new Point2F(width, 0), brush, 2 / zoomFac, null);
                }

                // The left edge is 5 wide and the right edge 2 wide, both scaled by zoom.
                graphics.DrawLine(new Point2F(0, 0), new Point2F(0, band.Height), brush, 5 / zoomFac, null);
                graphics.DrawLine(new Point2F(width, 0), new Point2F(width, band.Height), brush, 2 / zoomFac, null);

                // The bottom line is drawn only on the section's last band, so the section's bands
                // together show one closed outline.
                if (bandIndex == bands.Count - 1 || !band.SharesSection(bands[bandIndex + 1]))
                {
                    graphics.DrawLine(new Point2F(0, band.Height), new Point2F(width, band.Height), brush, 2 / zoomFac, null);
                }
            }
        }
    }

    // draw indicators at the set of points
    void DrawSelectionIndicator(C1.Util.DX.Direct2D.DeviceContext deviceContext, RectF rect, C1.Util.DX.Point2F[] pts, bool active, IRenderResourcesProvider rrp)
    {
        // Draws the outline, then either the lock icon, when the designer is locked and no handles
        // are shown, or one square handle per point.
        float zoomFac = rrp.ZoomFactor;
        SolidColorBrush brush = rrp.SolidBrush;

        brush.SetColor(SelectionTheme.SecondaryLight);
        deviceContext.DrawRectangle(rect, brush, 2 / zoomFac, null);

        // lock symbol
        if (_designer.Locked)
        {
            var imglock = _designer.ImageStore.GetIcon(ImageStore.Icons.ItemLocked);

            var rcPt = new RectF()
            {
                X = rect.Right - (imglock.Width / zoomFac),
                Y = rect.Bottom - (imglock.Height / zoomFac),
                Width = imglock.Width / zoomFac,
                Height = imglock.Height / zoomFac
            };

            // Shifts the icon 3 units right and 4 units down, past the rectangle's bottom-right
            // corner, scaled by zoom.
            rcPt.Offset(3 / zoomFac, 4 / zoomFac);

            deviceContext.DrawBitmap(imglock.Bitmap, rcPt, SelectionTheme.HandleIconOpacity, BitmapInterpolationMode.Linear);

            return;
        }

        // draw indicator points
        var sizePt = 5 / (zoomFac);
        // Points are fractions of the rectangle and each square is centred on one. Example: rect
        // X=10, Y=20, W=100, H=40, point (0.5,1), zoom 1 gives a 5-unit square at 57.5,57.5,
        // centred on (60,60).
        for (var i = 0; i < pts.Length; i++)
        {
            var pt = pts[i];
            var rcPt = new RectF()
            {
                X = rect.Width * pt.X,
                Y = rect.Height * pt.Y,
                Width = sizePt,
                Height = sizePt
            };

            rcPt.Offset(rect.Location.X - sizePt / 2, rect.Location.Y - sizePt / 2);

            // The active item's handles are filled with the darkest colour and outlined; other
            // handles are filled only.
            if (active)
            {
                brush.SetColor(SelectionTheme.SecondaryDarkest);
                deviceContext.FillRectangle(rcPt, brush);

                brush.SetColor(SelectionTheme.SecondaryDark);
                deviceContext.DrawRectangle(rcPt, brush, 1 / zoomFac, null);

                continue;
            }

            brush.SetColor(SelectionTheme.SecondaryDark);
            deviceContext.FillRectangle(rcPt, brush);
        }
    }

    /// <summary>
    /// Eight handle points running clockwise from the top-left corner, with the midpoint of each
    /// edge in between.
    /// </summary>
    static readonly C1.Util.DX.Point2F[] indicatorpt_8 = new C1.Util.DX.Point2F[] {
        new C1.Util.DX.Point2F(0f, 0f), new C1.Util.DX.Point2F(0.5f, 0f), new C1.Util.DX.Point2F(1f, 0f),
        new C1.Util.DX.Point2F(1f, 0.5f),
        new C1.Util.DX.Point2F(1f, 1f), new C1.Util.DX.Point2F(0.5f, 1f), new C1.Util.DX.Point2F(0f, 1f),
        new C1.Util.DX.Point2F(0f, 0.5f)
    };

    /// <summary>
    /// Three points along the bottom edge, from right to left.
    /// </summary>
    static readonly C1.Util.DX.Point2F[] indicatorpt_2 = new C1.Util.DX.Point2F[] {
        new C1.Util.DX.Point2F(1f, 1f), new C1.Util.DX.Point2F(0.5f, 1f), new C1.Util.DX.Point2F(0f, 1f)
    };

    #endregion

    #region Internal Classes

    class SelectionMemento
    {
        /// <summary>
        /// Item1 is a section type; Item2 is a subsection index, or -1 when the whole section was
        /// highlighted.
        /// </summary>
        private List<Tuple<SectionTypeEnum, int>> sectionsInfo;
        /// <summary>
        /// Names of selected non-placeholder fields, found again by name on restore.
        /// </summary>
        private List<string> fieldNames;

        public SelectionMemento(BandSelection selection)
        {
            sectionsInfo = new List<Tuple<SectionTypeEnum, int>>();
            fieldNames = new List<string>();

            var designer = selection._designer;

            foreach (var item in selection._selsections)
            {
                // Highlighted sections whose band cannot be resolved are left out of the snapshot.
                ReportBand info = item.GetBand(designer);
                if (info != null)
                    sectionsInfo.Add(Tuple.Create(info.Layout.Context.ReportSection.Type, -1));
            }

            foreach (var item in selection._selbands)
            {
                int bandIndex, itemIndex;
                // Targets whose indices cannot be resolved are skipped.
                if (item.GetBandAndModelIndices(selection._designer, out bandIndex, out itemIndex))
                {
                    var band = designer.Bands[bandIndex];
                    if (item.IsBand)
                    {
                        sectionsInfo.Add(Tuple.Create(band.Layout.Context.ReportSection.Type, band.Layout.Section.Index));
                    }
                    else if (!band.Items[itemIndex].Item.IsPlaceholder)
                    {
                        fieldNames.Add(band.Items[itemIndex].Item.Field.Name);
                    }
                }
            }
        }

        public void Restore(BandSelection selection)
        {
            // The lock also holds back ClearSelection's event, so the whole restore raises a
            // single event at EndUpdate.
            selection.BeginUpdate();
            selection.ClearSelection();

            var designer = selection._designer;

            var report = designer.Report;

            // Passed true only for the first restored entry. In the section loop it flips once a
            // section is found; in the field loop it flips after the first name even if that name
            // is not found.
            var firstSelectionKind = true;

            // Sections are replayed first, whole-section highlights before band entries, and
            // fields after, in the order they were saved.
            foreach (var item in sectionsInfo)
            {
                var section = report.Sections.FindSection(item.Item1);

                if (section != null)
                {
                    int subSectionIndex = item.Item2;
                    // -1 restores a whole section. Otherwise the subsection is restored only if
                    // its index still exists.
                    if (subSectionIndex == -1)
                        designer.SelectSection(section, false, firstSelectionKind);
                    else if (subSectionIndex < section.SubSections.Count)
                        designer.SelectSubSection(section.SubSections[subSectionIndex], false, firstSelectionKind);

                    firstSelectionKind = false;
                }
            }

            foreach (var item in fieldNames)
            {
                // Fields no longer in the report are skipped.
                var field = report.Fields.FindByName(item);
                if (field != null)
                    designer.SelectField(field, false, firstSelectionKind, false);

                firstSelectionKind = false;
            }

            // Closes the lock opened above and raises the one change event.
            selection.EndUpdate();
        }
    }

    #endregion
}

/// <summary>
/// Static palette and font settings for drawing the designer. The static constructor sets the fixed
/// fonts and metrics, then derives the colours from default preferences.
/// </summary>
internal static class SelectionTheme
{
    static SelectionTheme()
    {
        DefaultFontFamily = "Calibri";
        DefaultFontSize = 11f;
        ShadowColor = new ColorF(0x40333322u);

        LabelFontFamily = "Calibri";
        LabelFontSize = 12.5f;
        LabelFontWeight = C1.Util.DX.DirectWrite.FontWeight.DemiBold;
        LabelFontStyle = C1.Util.DX.DirectWrite.FontStyle.Normal;
        LabelFontStretch = C1.Util.DX.DirectWrite.FontStretch.Normal;
        DefaultPanelWidth = 200f;
        DefaultPanelGap = 20f;

        HeaderFontFamily = "Calibri";
        HeaderFontSize = 12.5f;
        HeaderFontWeight = C1.Util.DX.DirectWrite.FontWeight.Normal;
        HeaderFontStyle = C1.Util.DX.DirectWrite.FontStyle.Italic;
        HeaderFontStretch = C1.Util.DX.DirectWrite.FontStretch.Normal;

        HandleIconOpacity = 0.9f;
        FullOpacity = 1f;
        MutedBackground = new ColorF(0x1400FF00u);
        MutedShadow = new ColorF(0xC8000000u);
        DimColor = ColorF.DimGray;

        // Runs last so the derived colours start from the defaults; calling ApplyUserPrefs again
        // later recomputes them.
        ApplyUserPrefs(UserPrefs.Default);
    }

    /// <summary>
    /// Several colours build on ones assigned earlier in this method, for example SecondaryDark
    /// from SecondaryLight and SecondaryDarkest from SecondaryDark. Reordering these lines would
    /// feed them the previous call's values instead.
    /// </summary>
    public static void ApplyUserPrefs(UserPrefs prefs)
    {
        PanelShadow = ColorMath.ScaleLightness(ColorMath.ScaleSaturation(prefs.PrimaryColor, 1.5), 0.8);
        PrimaryLight = ColorMath.WithAlpha(prefs.PrimaryColor, 0.25f);
        SecondaryLight = ColorMath.WithAlpha(prefs.SecondaryColor, 0.5f);
        SecondaryDark = ColorMath.ScaleSaturation(SecondaryLight, 1.5);
        SecondaryDarkest = ColorMath.ShiftLightness(ColorMath.ScaleLightness(SecondaryDark, 2d), -0.02);
        SecondaryDeep = ColorMath.WithAlpha(SecondaryDarkest, 0.15f);
        AccentBase = ColorMath.WithAlpha(prefs.AccentColor, 0.2f);
        AccentLight = ColorMath.WithAlpha(AccentBase, 0.7f);
        AccentLighter = ColorMath.WithAlpha(AccentLight, 0.3f);
        AccentDark = ColorMath.ShiftLightness(AccentLight, -0.12f);
        AccentDarker = ColorMath.WithAlpha(AccentDark, 0.3f);
        AccentFull = ColorMath.WithAlpha(AccentDark, 1f);
        TextMuted = ColorMath.WithAlpha(prefs.FrameColor, 0.7f);
        TextMutedLight = ColorMath.WithAlpha(TextMuted, 0.3f);
        Foreground = prefs.ForegroundColor;
        ForegroundLight = ColorMath.WithAlpha(prefs.ForegroundColor, 0.25f);
        Frame = prefs.FrameColor;
        FrameLight = ColorMath.WithAlpha(prefs.FrameColor, 0.4f);

        Surface = prefs.SurfaceColor;
        SurfaceShade = ColorMath.ScaleLightness(ColorMath.ScaleSaturation(prefs.SurfaceColor, 0.3), 0.9);
        SurfaceDim = ColorMath.ScaleSaturation(ColorMath.ScaleLightness(prefs.SurfaceColor, 0.6), 0.2f);
        // These three share values with other members here and are assigned again on each call.
        SurfaceAlt = SurfaceDim;
        SurfaceBase = Surface;
        SurfaceAccent = SurfaceDim;
        GridLine = ColorMath.WithAlpha(ColorMath.ScaleLightness(ColorMath.ScaleSaturation(ColorMath.ShiftLightness(Surface, -0.25), 100d), 0.25), 0.2f);
        GridLineLight = ColorMath.WithAlpha(ColorMath.ScaleLightness(GridLine, 0.25), 0.9f);
        HighlightBase = ColorMath.ScaleSaturation(ColorMath.ScaleLightness(prefs.HandleColor, 1.4f), 1.2f);
        HighlightDark = ColorMath.ScaleLightness(HighlightBase, 0.3);
        SurfaceShadow = ColorMath.ScaleLightness(Surface, 0.1);
        SurfaceDeep = ColorMath.ScaleLightness(Surface, 0.4);
        SurfaceDeeper = ColorMath.ScaleLightness(Surface, 0.25);

        ControlBase = prefs.ControlColor;
        ControlShade = ColorMath.ScaleLightness(ControlBase, 0.2);
        ControlMuted = ColorMath.ScaleSaturation(ControlBase, 0d);

        Selection = prefs.SelectionColor;
        // Selection and SelectionLight fill and outline DrawBandFrame's rectangle once anything is
        // selected.
        SelectionLight = ColorMath.ScaleSaturation(ColorMath.ScaleLightness(Selection, 0.75), 0.05);
        SelectionLighter = ColorMath.ScaleLightness(SelectionLight, 0.75);
        SelectionMuted = ColorMath.ScaleSaturation(ColorMath.ScaleLightness(Selection, 0.3), 0d);
        FocusAccent = ColorMath.WithAlpha(prefs.HandleColor, 0.2f);
        FocusLight = ColorMath.WithAlpha(ColorMath.ScaleLightness(SelectionLight, 0.25), 0.25f);

        HandleBase = ColorMath.ScaleLightness(prefs.HandleColor, 0.8f);
        Hover = prefs.HoverColor;
        HandleHover = ColorMath.WithAlpha(prefs.HandleColor, 0.7f);
        // Together with HandleBorder and HandleBorderDark, used for the three nested in-place
        // editing strokes.
        SelectionHandle = ColorMath.WithAlpha(ColorMath.ScaleSaturation(ColorMath.ScaleLightness(prefs.HandleColor, 0.75), 0.5), 1f);
        HandleBorder = ColorMath.WithAlpha(prefs.HandleColor, 0.2f);
        HandleBorderDark = ColorMath.WithAlpha(HandleBorder, 0.2f);
    }

    // ***********************************************************
    #region ** colors

    public static ColorF PanelShadow;
    /// <summary>
    /// Mutable statics that every call to ApplyUserPrefs writes. The drawing code reads them at
    /// draw time, so new preferences take effect on the next repaint.
    /// </summary>
    public static ColorF PrimaryLight;
    public static ColorF SecondaryLight;
    public static ColorF SecondaryDark;
    public static ColorF SecondaryDarkest;
    public static ColorF SecondaryDeep;
    public static ColorF AccentBase;
    public static ColorF AccentLight;
    public static ColorF AccentLighter;
    public static ColorF AccentDark;
    public static ColorF AccentDarker;
    public static ColorF AccentFull;
    public static ColorF TextMuted;
    public static ColorF TextMutedLight;

    /// <summary>
    /// Constants that user preferences do not change.
    /// </summary>
    public const float GuideWidth = 4f;
    public const float UnitStroke = 1f;

    public static ColorF Foreground;
    public static ColorF ForegroundLight;
    public static ColorF Frame;
    public static ColorF FrameLight;

    public static string DefaultFontFamily;
    public static float DefaultFontSize;

    public static ColorF Surface;
    public static ColorF SurfaceShade;
    public static ColorF SurfaceDim;
    public static ColorF SurfaceAlt;
    public static ColorF SurfaceBase;
    public static ColorF SurfaceAccent;
    public static ColorF GridLine;
    public static ColorF GridLineLight;
    public static ColorF HighlightBase;
    public static ColorF HighlightDark;
    public static ColorF SurfaceShadow;
    public static ColorF SurfaceDeep;
    public static ColorF SurfaceDeeper;
    public static ColorF ControlBase;
    public static ColorF ControlShade;
    public static ColorF ControlMuted;
    public static ColorF Selection;
    public static ColorF SelectionLighter;
    public static ColorF SelectionLight;
    public static ColorF SelectionMuted;
    public static ColorF FocusAccent;
    public static ColorF FocusLight;
    public static ColorF HandleBase;
    public static ColorF Hover;
    public static ColorF ShadowColor;
    public static ColorF HandleHover;
    public static ColorF SelectionHandle;
    public static ColorF HandleBorder;
    public static ColorF HandleBorderDark;

    #endregion

    #region ** fonts and metrics

    /// <summary>
    /// Font and panel metrics are set once in the static constructor; ApplyUserPrefs does not touch
    /// them.
    /// </summary>
    public static string LabelFontFamily;
    public static float LabelFontSize;
    public static C1.Util.DX.DirectWrite.FontWeight LabelFontWeight;
    public static C1.Util.DX.DirectWrite.FontStyle LabelFontStyle;
    public static C1.Util.DX.DirectWrite.FontStretch LabelFontStretch;
    public static float DefaultPanelWidth;
    public static float DefaultPanelGap;

    public static string HeaderFontFamily;
    public static float HeaderFontSize;
    public static C1.Util.DX.DirectWrite.FontWeight HeaderFontWeight;
    public static C1.Util.DX.DirectWrite.FontStyle HeaderFontStyle;
    public static C1.Util.DX.DirectWrite.FontStretch HeaderFontStretch;

    /// <summary>
    /// Opacity used when drawing the lock icon over locked selections.
    /// </summary>
    public static float HandleIconOpacity;
    public static float FullOpacity;
    public static ColorF MutedBackground;
    public static ColorF MutedShadow;
    public static ColorF DimColor;

    #endregion
}
