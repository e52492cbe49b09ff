// Stand-in for the outside report engine (C1.Win.FlexReport): see README.md. Written from its callers.
// The program's main form declares this component; nothing renders through it.
namespace C1.Win.FlexReport
{
    public partial class C1FlexReport : System.ComponentModel.Component
    {
        /// <summary>The report layout as the designer stored it (kept as given).</summary>
        public string ReportDefinition { get; set; }
        public string ReportName { get; set; }
    }
}
