// Stand-in for the outside UI library (C1.Win.Ribbon): see README.md. Written from its callers.
using System.ComponentModel;
using System.Windows.Forms;

namespace C1.Win.Ribbon
{
    public class C1RibbonForm : Form { }
    public class C1Ribbon : Control { }
    public class C1StatusBar : Control { }
    public class RibbonItem : Component { public event System.EventHandler Click; }
    public class RibbonApplicationMenu : RibbonItem { }
    public class RibbonBottomToolBar : RibbonItem { }
    public class RibbonConfigToolBar : RibbonItem { }
    public class RibbonTopToolBar : RibbonItem { }
    public class RibbonQat : RibbonItem { }
    public class RibbonTab : RibbonItem { }
    public class RibbonGroup : RibbonItem { }
    public class RibbonButton : RibbonItem { }
    public class RibbonComboBox : RibbonItem { public event System.EventHandler SelectedIndexChanged; }
    public class RibbonNumericBox : RibbonItem { }
    public class RibbonLabel : RibbonItem { }
    public class RibbonMenu : RibbonItem { }
    public class RibbonSeparator : RibbonItem { }
}
