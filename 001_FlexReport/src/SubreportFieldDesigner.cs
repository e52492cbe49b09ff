/*
 * Designer for a SubreportField. It exposes the subreport the field holds and offers link and
 * go-to commands through a subreport design service obtained from the host. GetReport and
 * AssignReport read and replace the field's Subreport, and ResetState navigates to it. Drawing
 * hands the subreport, its filter expression and its parameter values to DrawSubreport.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using C1.Win.C1Command;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX.Direct2D;

internal class SubreportFieldDesigner : DesignSourceItem
{
    public SubreportFieldDesigner(C1FlexReportDesigner r, SubreportField f)
        : base(r, f)
    {
    }

    public new SubreportField Field
    {
        get { return (SubreportField)base.Field; }
    }

    public override ContextActionCollection GetContextActions()
    {
        // Returning null instead of an empty collection means there is no menu at all when the
        // host services or the subreport service are missing.
        if (this.Designer.HostServices == null)
            return null;
        
        ISubreportDesignService subreportService = this.Designer.HostServices.GetSubreportDesignService();
        if (subreportService == null)
            return null;

        ContextActionCollection list = new ContextActionCollection();

        // Both commands need an assigned subreport, so when there is none they are disabled and
        // get no handlers.
        bool link = this.Field.Subreport != null;
        C1Command cmdLink = CreateLinkCommand();
        C1Command cmdGoto = CreateGoToCommand();

        if (link)
        {
            cmdLink.Click += (s, e) => {
                subreportService.LinkSubreport(this.Field);
            };

            cmdGoto.Click += (s, e) => {
                subreportService.GoToSubreport(this.Field.Subreport);
            };
        }
        else
            cmdLink.Enabled = cmdGoto.Enabled = false;

        list.Items.Add(cmdLink);
        list.Items.Add(cmdGoto);

        return list;
    }

    public override string Description
    {
        get
        {
            // A missing subreport and an empty report name both produce the empty-in-parentheses
            // placeholder.
            string s = this.Field.Subreport != null ? this.Field.Subreport.ReportName : string.Empty;
            if (string.IsNullOrEmpty(s))
                s = Strings.FieldDesigners.Common.EmptyInParens;
            return string.Format(Strings.FieldDesigners.SubreportField.DescriptionFmt, s);
        }
    }

    public override bool IsDatabound
    {
        get
        {
            return false;
        }
    }

    public override void ResetState()
    {
        // Passes the current Subreport to GoToSubreport, which receives null when no subreport is
        // assigned.
        this.GoToSubreport(this.Field.Subreport);
    }

    public override C1FlexReport GetReport()
    {
        return this.Field.Subreport;
    }

    public override void AssignReport(C1FlexReport sub)
    {
        this.Field.Subreport = sub;
    }

    protected override void OnDrawContent(C1DXGraphics canvas, ref DrawArgs renderInfo)
    {
        this.DrawSubreport(canvas, ref renderInfo, 
            this.Field.Subreport,
            this.Field.SubreportFilter.Expression, 
            this.Field.ParameterValues);
    }
}
