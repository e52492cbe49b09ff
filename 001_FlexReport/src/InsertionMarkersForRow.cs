/*
 * Supplies the designer behaviour for a report Section: a description that flags hidden sections,
 * a context menu, and drawing. GetContextActions finds the ReportBand whose layout context handler
 * is this object and builds four commands from it. Each command's enabled state is decided when
 * the menu is built, but the click handlers query the bands again when they run. DrawSection
 * renders the section as a strip starting at the given y.
 */
using System;
using System.Linq;
using C1.Win.C1Command;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win.Interop;

internal class InsertionMarkersForRow : VisualObjectDesigner2
{
    public InsertionMarkersForRow(C1FlexReportDesigner r, Section s)
        : base(r, s)
    {
    }

    /// <summary>
    /// Typed view of VisualObject, which the constructor received as a Section.
    /// </summary>
    private Section Section
    {
        get { return (Section)this.VisualObject; }
    }

    public override string Description
    {
        get
        {
            // A visible section's description ends with "."; a hidden one gets ", " plus the
            // hidden label in the same slot of the format string.
            if (Section.Visible)
                return string.Format(Strings.SectionDesigner.DescriptionFmt, Section.Type, ".");
            return string.Format(Strings.SectionDesigner.DescriptionFmt, Section.Type, ", " + Strings.SubSectionDesigner.Hidden);
        }
    }

    public override Thickness GetContentPadding()
    {
        return Thickness.Empty;
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection list = new ContextActionCollection();

        // The band is matched by its layout context handler, not by its layout designer, and every
        // expand and collapse command below works from this band.
        ReportBand band = this.Designer.Bands.Find(b_ => b_.Layout.Context.Handler == this);

        C1Command cmdAddSubSection = new C1Command();
        cmdAddSubSection.Text = Strings.SectionDesigner.AddSubSection;
        // A disabled command gets no Click handler, so it does nothing even if triggered.
        if (this.Designer.CanAddSubSection)
            cmdAddSubSection.Click += (s_, e_) => this.Designer.DoAddSubSection(1440);
        else
            cmdAddSubSection.Enabled = false;

        C1Command cmdExpandAll = new C1Command();
        cmdExpandAll.Text = Strings.VisualObjectDesigner.Expand;
        // Expand is enabled only if some sub-band is collapsed (IsCollapsed true). Clicking clears
        // the flag on every sub-band.
        if (band.GetSectionBands(this.Designer).Any(b_ => b_.IsCollapsed))
            cmdExpandAll.Click += (s_, e_) => band.GetSectionBands(this.Designer).ToList().ForEach(b_ => b_.IsCollapsed = false);
        else
            cmdExpandAll.Enabled = false;

        C1Command cmdCollapseAll = new C1Command();
        cmdCollapseAll.Text = Strings.VisualObjectDesigner.Collapse;
        // Collapse is enabled only if some sub-band is open. Clicking sets IsCollapsed on every
        // sub-band.
        if (band.GetSectionBands(this.Designer).Any(b_ => !b_.IsCollapsed))
            cmdCollapseAll.Click += (s_, e_) => band.GetSectionBands(this.Designer).ToList().ForEach(b_ => b_.IsCollapsed = true);
        else
            cmdCollapseAll.Enabled = false;

        // Enabled only when this band is open and at least one other band is still open, since
        // otherwise there is nothing to collapse. Clicking collapses every band whose handler is
        // not this object, then scrolls so the selection stays in view.
        C1Command cmdCollapseAllButThis = new C1Command();
        cmdCollapseAllButThis.Text = Strings.VisualObjectDesigner.CollapseAllButThis;
        if (!band.IsCollapsed && this.Designer.Bands.Where(b_ => b_.Layout.Context.Handler != this)
            .Any(b__ => !b__.IsCollapsed))
        {
            cmdCollapseAllButThis.Click += (s_, e_) =>
            {
                this.Designer.Bands.Where(b_ => b_.Layout.Context.Handler != this)
                    .ToList().ForEach(b__ => b__.IsCollapsed = true);
                this.Designer.ScrollToSelection();
            };
        }
        else
            cmdCollapseAllButThis.Enabled = false;

        // The menu order is add sub-section, expand all, collapse all, collapse all but this.
        list.Items.Add(cmdAddSubSection);
        list.Items.Add(cmdExpandAll);
        list.Items.Add(cmdCollapseAll);
        list.Items.Add(cmdCollapseAllButThis);
        return list;
    }

    public void DrawSection(DeviceContext graphics, float y, IRenderResourcesProvider provider)
    {
        // The section height is kept in twips and converted to DIPs before it is combined with y
        // into the rectangle passed to Render.
        RectF r = new RectF(y, DesignerUtil.TwipsToDips(this.Section.Height));
        this.Render(graphics, r, provider);
    }
}
