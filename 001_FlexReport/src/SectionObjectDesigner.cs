/*
 * Supplies the designer behaviour for a SubSection: a description, a context menu, and drawing.
 * Unlike InsertionMarkersForRow, it finds its ReportBand by comparing the band's layout designer
 * with this object. Its menu adds moving the sub-section up or down, and a single toggle that
 * expands or collapses only this band. Each command's label and enabled state are fixed when the
 * menu is built. DrawSubSection renders the sub-section as a strip starting at the given y.
 */
using System.Linq;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Drawing2D;
using C1.Win.C1Command;
using C1.Win.C1Document;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win.Interop;

internal class SectionObjectDesigner : VisualObjectDesigner2
{
	public SectionObjectDesigner(C1FlexReportDesigner r, SubSection b)
        : base(r, b)
	{
	}

    /// <summary>
    /// Typed view of VisualObject, which the constructor received as a SubSection.
    /// </summary>
    private SubSection SubSection
    {
        get { return (SubSection)this.VisualObject; }
    }

    public override string Description
    {
        get 
        {
            // The hidden label appears when either the sub-section or its parent section is
            // hidden; otherwise the description is empty.
            if (!SubSection.Visible || !SubSection.ParentSection.Visible) return Strings.SubSectionDesigner.Hidden;
            return string.Empty;
        }
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection list = new ContextActionCollection();

        C1Command cmdAddSubSection = new C1Command();
        cmdAddSubSection.Text = Strings.SubSectionDesigner.AddSubSection;
        // A disabled command gets no Click handler, so it does nothing even if triggered.
        if (this.Designer.CanAddSubSection)
            cmdAddSubSection.Click += (s_, e_) => this.Designer.DoAddSubSection(1440);
        else
            cmdAddSubSection.Enabled = false;

        C1Command cmdMoveSubSectionUp = new C1Command();
        cmdMoveSubSectionUp.Text = Strings.SubSectionDesigner.MoveSubSectionUp;
        // CanMoveSubSection and DoMoveSubSection take false for up and true for down, matching the
        // command texts.
        if (this.Designer.CanMoveSubSection(false))
            cmdMoveSubSectionUp.Click += (s_, e_) => this.Designer.DoMoveSubSection(false);
        else
            cmdMoveSubSectionUp.Enabled = false;

        C1Command cmdMoveSubSectionDown = new C1Command();
        cmdMoveSubSectionDown.Text = Strings.SubSectionDesigner.MoveSubSectionDown;
        if (this.Designer.CanMoveSubSection(true))
            cmdMoveSubSectionDown.Click += (s_, e_) => this.Designer.DoMoveSubSection(true);
        else
            cmdMoveSubSectionDown.Enabled = false;

        C1Command cmdExpand = new C1Command();

        // Unlike InsertionMarkersForRow, the band is matched by its layout designer rather than
        // its layout context handler.
        ReportBand band = this.Designer.Bands.Find(b_ => b_.Layout.Designer == this);
        // Here Expand clears IsCollapsed and Collapse sets it, throughout these menus.
        if (band.IsCollapsed)
        {
            cmdExpand.Text = Strings.VisualObjectDesigner.Expand;
            cmdExpand.Click += (s_, e_) => { band.IsCollapsed = false; };
        }
        else
        {
            cmdExpand.Text = Strings.VisualObjectDesigner.Collapse;
            cmdExpand.Click += (s_, e_) => { band.IsCollapsed = true; };
        }

        C1Command cmdCollapseAllButThis = new C1Command();
        cmdCollapseAllButThis.Text = Strings.VisualObjectDesigner.CollapseAllButThis;
        // Enabled only when this band is open and another band is still open. Clicking collapses
        // every band whose layout designer is not this object, then scrolls to the selection.
        if (!band.IsCollapsed && this.Designer.Bands.Where(b_ => b_.Layout.Designer != this)
            .Any(b__ => !b__.IsCollapsed))
        {
            cmdCollapseAllButThis.Click += (s_, e_) =>
            {
                this.Designer.Bands.Where(b_ => b_.Layout.Designer != this)
                    .ToList().ForEach(b__ => b__.IsCollapsed = true);
                this.Designer.ScrollToSelection();
            };
        }
        else
            cmdCollapseAllButThis.Enabled = false;

        // The menu order is add, move up, move down, the expand or collapse toggle, collapse all
        // but this.
        list.Items.Add(cmdAddSubSection);
        list.Items.Add(cmdMoveSubSectionUp);
        list.Items.Add(cmdMoveSubSectionDown);
        list.Items.Add(cmdExpand);
        list.Items.Add(cmdCollapseAllButThis);
        return list;
    }

    public override Thickness GetContentPadding()
    {
        return Thickness.Empty;
    }

    public void DrawSubSection(DeviceContext graphics, float y, IRenderResourcesProvider provider)
    {
        // The height is converted from twips to DIPs for the rectangle passed to Render.
        RectF r = new RectF(y, DesignerUtil.TwipsToDips(this.SubSection.Height));
        this.Render(graphics, r, provider);
    }
}
