// Stand-in for the outside UI library (C1.Win.C1Command): see README.md. Written from its callers.
using System.Windows.Forms;

namespace C1.Win.C1Command
{
    public class C1CommandDock : Panel { }
    public class C1DockingManager : System.ComponentModel.Component { }
    public class C1DockingTab : TabControl { }
    public class C1DockingTabPage : TabPage { }
}
