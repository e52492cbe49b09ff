// Stand-in for the outside UI library (C1.Framework): see README.md. Written from its callers.
using System.Windows.Forms;

namespace C1.Framework
{
    public enum AutoSizeElement { None = 0, Width = 1, Height = 2, Both = 3 }

    /// <summary>Base control of the library's views (the input panel derives from it).</summary>
    public class XView : ScrollableControl
    {
        public AutoSizeElement AutoSizeElement { get; set; }
    }
}
