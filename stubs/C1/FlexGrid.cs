// Stand-in for the outside UI library (C1.Win.C1FlexGrid): see README.md. Written from its callers.
using System;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public class C1FlexGrid : Control
    {
        public event RowColEventHandler CellButtonClick;
        public event RowColEventHandler AfterAddRow;
    }
    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public class DragRowColEventArgs : EventArgs { }
    public class CellStyle { }
    public class RowColEventArgs : EventArgs { }
    public class RangeEventArgs : EventArgs { }
}
