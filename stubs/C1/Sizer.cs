// Stand-in for the outside UI library (C1.Win.C1Sizer): see README.md. Written from its callers.
using System.Windows.Forms;

namespace C1.Win.C1Sizer
{
    public class C1Sizer : Panel { }
}
