// Stand-in for the outside UI library (C1.Win.C1Chart): see README.md. Written from its callers.
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public class C1Chart : Control { }
}
