namespace C1.Win.FlexReport
{
    /// <summary>
    /// Provides data for events indicating objects whose property values have changed.
    /// </summary>
    public class ValuesChangedEventArgs:System.EventArgs
    {
        /// <summary>
        /// An empty ValuesChangedEventArgs.
        /// </summary>
        public static readonly ValuesChangedEventArgs Default = new ValuesChangedEventArgs(ChangeCause.Default);

        /// <summary>
        /// Initializes a new instance of theValuesChangedEventArgs class.
        /// </summary>
        public ValuesChangedEventArgs(ChangeCause cause, bool dirty = true)
        {
            // One shared Default instance exists, so handlers must not expect a new object for
            // each event.
            Cause = cause;
            // Dirty defaults to true; pass false when the change should not mark the document as
            // modified.
            Dirty = dirty;
        }

        /// <summary>
        /// Gets value indicating objects whose property values have changed.
        /// </summary>
        public ChangeCause Cause { get; private set; }

        /// <summary>
        /// Gets the Boolean value indicating whether the document has been modified.
        /// </summary>
        public bool Dirty { get; private set; }

        /// <summary>
        /// Cause of change.
        /// </summary>
        public enum ChangeCause
        {
            /// <summary>
            /// Default status.
            /// </summary>
            Default,
            /// <summary>
            /// Undo operation.
            /// </summary>
            Undo, 
            /// <summary>
            /// Redo operation.
            /// </summary>
            Redo 
        };
    }
}
