using System;

namespace C1.Win.FlexReport
{
    /// <summary>
    /// Provides data for events when creating a new field
    /// </summary>
    public class CreateFieldEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the sub-section in which the field is being created
        /// </summary>
        public SubSection SubSection { get;private set; }

        /// <summary>
        /// Gets the bounds of the field being created, in document view coordinates.
        /// </summary>
        public C1.Win.Interop.Rect FieldBounds { get; private set; }

        /// <summary>
        /// Contains the report element's type depended info, passed to field for initialization
        /// </summary>
        public object CreateFieldInfo { get; private set; }

        /// <summary>
        /// The values are only stored; null sub-section or info is not checked, so handlers must
        /// allow for it.
        /// </summary>
        public CreateFieldEventArgs(SubSection subSection, C1.Win.Interop.Rect fieldBounds, object createFieldInfo)
        {
            this.SubSection = subSection;
            this.FieldBounds = fieldBounds;
            // Passed through unchanged to the new field, whose type decides how to read it.
            this.CreateFieldInfo = createFieldInfo;
        }
    }

}
