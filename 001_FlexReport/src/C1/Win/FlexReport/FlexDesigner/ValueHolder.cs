namespace C1.Win.FlexReport.FlexDesigner
{
    /// <summary>
    /// Simple value holder
    /// </summary>
    public class ValueHolder
    {
        /// <summary>
        /// Value
        /// </summary>
        public string Value { get; set; }
    }
}
