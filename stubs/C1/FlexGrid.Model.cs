// Stand-in for the outside UI library (C1.Win.C1FlexGrid): see README.md. Written from its callers.
// Columns, rows, styles, ranges and event arguments of the grid.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
    public enum AllowDraggingEnum { None, Rows, Both }
    public enum AllowResizingEnum { None, Columns }
    public enum AllowSortingEnum { None }
    public enum AllowMergingEnum { None, Free }
    public enum SelectionModeEnum { Default, Row }
    public enum TextAlignEnum { General, LeftCenter, RightCenter }
    public enum CheckEnum { None }
    public enum ClipboardCopyModeEnum { None }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public delegate void RangeEventHandler(object sender, RangeEventArgs e);
    public delegate void DragRowColEventHandler(object sender, DragRowColEventArgs e);

    public partial class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public partial class RangeEventArgs : EventArgs { }

    public partial class DragRowColEventArgs : EventArgs
    {
        public DragRowColEventArgs(int row) { Row = row; }
        public int Row { get; }
        public bool Cancel { get; set; }
    }

    /// <summary>Rows r1..r2 and columns c1..c2 (r1 &lt;= r2, c1 &lt;= c2).</summary>
    public partial struct CellRange
    {
        public int r1, c1, r2, c2;
        public CellRange(int row1, int col1, int row2, int col2)
        {
            r1 = Math.Min(row1, row2); r2 = Math.Max(row1, row2);
            c1 = Math.Min(col1, col2); c2 = Math.Max(col1, col2);
        }
        public bool IsSingleRow => r1 == r2;
    }

    /// <summary>Look of cells; members left unset (Color.Empty, Nothing) fall back to the row, column and grid.</summary>
    public partial class CellStyle
    {
        readonly C1FlexGrid grid;
        Color back, fore;
        Font font;
        string combo = "";
        internal CellStyle(C1FlexGrid g) { grid = g; }
        public Color BackColor { get => back; set { back = value; grid.Invalidate(); } }
        public Color ForeColor { get => fore; set { fore = value; grid.Invalidate(); } }
        public Font Font { get => font; set { font = value; grid.Invalidate(); } }
        /// <summary>"A|B|C" gives the cell a drop-down list; "..." an ellipsis button.</summary>
        public string ComboList { get => combo; set { combo = value ?? ""; grid.Invalidate(); } }
    }

    public partial class CellStyleCollection
    {
        readonly C1FlexGrid grid;
        readonly Dictionary<string, CellStyle> map = new Dictionary<string, CellStyle>();
        internal CellStyleCollection(C1FlexGrid g) { grid = g; }
        public CellStyle Add(string name) { var s = new CellStyle(grid); map[name] = s; return s; }
        public bool Contains(string name) => map.ContainsKey(name);
        public CellStyle this[string name] => map.TryGetValue(name, out var s) ? s : null;
    }

    public partial class Column
    {
        readonly C1FlexGrid grid;
        internal PropertyDescriptor Prop;   // Nothing for an unbound column
        string caption = "", format = "", combo = "";
        int width = 75;
        bool visible = true;
        TextAlignEnum align;
        CellStyle styleFixed;

        internal Column(C1FlexGrid g, PropertyDescriptor p)
        {
            grid = g; Prop = p;
            if (p != null) { Name = p.Name; caption = p.DisplayName; }
        }
        public string Name { get; set; } = "";
        /// <summary>Text of the column in header row 0.</summary>
        public string Caption { get => caption; set { caption = value ?? ""; grid.Invalidate(); } }
        public int Index => grid.Cols.List.IndexOf(this);
        public bool AllowEditing { get; set; } = true;
        public bool AllowMerging { get => merging; set { merging = value; grid.Invalidate(); } }
        bool merging;
        public bool Visible { get => visible; set { visible = value; grid.LayoutChanged(); } }
        public int Width { get => width; set => SetWidth(value, true); }
        public string Format { get => format; set { format = value ?? ""; grid.Invalidate(); } }
        public TextAlignEnum TextAlign { get => align; set { align = value; grid.Invalidate(); } }
        /// <summary>"A|B|C" gives a drop-down list; "..." or "|..." an ellipsis button raising CellButtonClick.</summary>
        public string ComboList { get => combo; set { combo = value ?? ""; grid.Invalidate(); } }
        /// <summary>Style of this column's fixed cells; Nothing until set.</summary>
        public CellStyle StyleFixed { get => styleFixed; set { styleFixed = value; grid.Invalidate(); } }

        internal void SetWidth(int value, bool raise)
        {
            value = Math.Max(0, value);
            if (value == width) return;
            width = value;
            grid.LayoutChanged();
            if (raise) grid.RaiseAfterResizeColumn(Index);
        }
    }

    public partial class ColumnCollection
    {
        readonly C1FlexGrid grid;
        internal readonly List<Column> List = new List<Column>();
        int fixedCount = 1;
        internal ColumnCollection(C1FlexGrid g) { grid = g; List.Add(new Column(g, null)); }

        public int Count
        {
            get => List.Count;
            set
            {
                while (List.Count < value) List.Add(new Column(grid, null));
                if (value >= 0 && List.Count > value) List.RemoveRange(value, List.Count - value);
                grid.LayoutChanged();
            }
        }
        /// <summary>Number of leading fixed (grey, not scrolled, not editable) columns.</summary>
        public int Fixed { get => fixedCount; set { fixedCount = Math.Max(0, value); grid.LayoutChanged(); } }
        public Column this[int index] => List[index];
        /// <summary>The column with this name, or Nothing.</summary>
        public Column this[string name] => List.Find(c => c.Name == name);
        public Column Insert(int index)
        {
            var c = new Column(grid, null);
            List.Insert(index, c);
            grid.LayoutChanged();
            return c;
        }
        public void Move(int from, int to)
        {
            var c = List[from];
            List.RemoveAt(from);
            List.Insert(to, c);
            grid.LayoutChanged();
        }
    }

    public partial class Row
    {
        readonly C1FlexGrid grid;
        internal readonly Dictionary<Column, object> Data = new Dictionary<Column, object>();
        internal readonly Dictionary<Column, CellStyle> CellStyles = new Dictionary<Column, CellStyle>();
        internal readonly Dictionary<Column, CheckEnum> Checks = new Dictionary<Column, CheckEnum>();
        CellStyle style;
        bool merging;
        internal Row(C1FlexGrid g) { grid = g; }
        public int Index => grid.Rows.List.IndexOf(this);
        public CellStyle Style { get => style; set { style = value; grid.Invalidate(); } }
        /// <summary>Neighbouring cells with equal text in merging columns show as one cell.</summary>
        public bool AllowMerging { get => merging; set { merging = value; grid.Invalidate(); } }
    }

    public partial class RowCollection
    {
        readonly C1FlexGrid grid;
        internal readonly List<Row> List = new List<Row>();
        int fixedCount = 1, size;
        internal RowCollection(C1FlexGrid g) { grid = g; List.Add(new Row(g)); }

        /// <summary>Settable in unbound use; a bound grid has its fixed rows, one row per item and the new-row.</summary>
        public int Count
        {
            get => List.Count;
            set
            {
                if (grid.IsBound) return;
                while (List.Count < value) List.Add(new Row(grid));
                if (value >= 0 && List.Count > value) List.RemoveRange(value, List.Count - value);
                grid.LayoutChanged();
            }
        }
        /// <summary>Number of leading fixed rows; row 0 of them shows the column captions.</summary>
        public int Fixed { get => fixedCount; set { fixedCount = Math.Max(0, value); grid.SyncRows(); } }
        /// <summary>Row height in pixels.</summary>
        public int DefaultSize { get => size > 0 ? size : grid.Font.Height + 5; set { size = value; grid.LayoutChanged(); } }
        public Row Add()
        {
            var r = new Row(grid);
            List.Add(r);
            grid.LayoutChanged();
            return r;
        }
        public Row this[int index] => List[index];
    }
}
