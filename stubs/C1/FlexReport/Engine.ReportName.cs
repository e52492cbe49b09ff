// Stand-in for the outside report engine (C1.Win.FlexReport): see README.md. Written from its callers.
namespace C1.Win.FlexReport
{
    public partial class C1FlexReport
    {
        /// <summary>The report's name (a subreport shows it).</summary>
        public string ReportName { get; set; }
    }
}
