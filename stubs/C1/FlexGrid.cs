// Stand-in for the outside UI library (C1.Win.C1FlexGrid): see README.md. Written from its callers.
// The grid control: properties, data binding, cell values and events. Drawing and input: FlexGrid.View.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// A grid of cells. Row 0 is the header row (column captions), column 0 the fixed column.
    /// Unbound: Rows.Count/Cols.Count and grid(r, c) hold the cells. Bound (DataSource/DataMember):
    /// one column per browsable property of the items, data row n shows item n-1, and with
    /// AllowAddNew the last row is the new-row, where typing adds an item.
    /// </summary>
    public partial class C1FlexGrid : Control, ISupportInitialize
    {
        object dataSource;
        string dataMember = "";
        IList list;
        IBindingList watchedList;
        readonly List<BindingSource> watchedSources = new List<BindingSource>();
        bool allowAddNew;

        public C1FlexGrid()
        {
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Styles = new CellStyleCollection(this);
            InitView();
        }

        public RowCollection Rows { get; }
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }

        public event RowColEventHandler CellChanged;
        /// <summary>Raised before an editor opens; Cancel keeps the cell closed.</summary>
        public event RowColEventHandler BeforeEdit;
        /// <summary>Raised by a click on a cell's ellipsis button (ComboList "...").</summary>
        public event RowColEventHandler CellButtonClick;
        /// <summary>Raised after typing in the new-row added an item to the bound list.</summary>
        public event RowColEventHandler AfterAddRow;
        public event RowColEventHandler AfterResizeColumn;
        public event RangeEventHandler AfterScroll;
        /// <summary>Raised when the user starts dragging a row (by its fixed cell); Cancel stops the drag.</summary>
        public event DragRowColEventHandler BeforeDragRow;
        /// <summary>Raised while dragging, with the row the dragged row would move to.</summary>
        public event DragRowColEventHandler DraggingRow;
        /// <summary>Raised after the dragged row (and its item in the bound list) moved to Row.</summary>
        public event DragRowColEventHandler AfterDragRow;

        public bool AllowEditing { get; set; } = true;
        public AllowDraggingEnum AllowDragging { get; set; }
        public AllowResizingEnum AllowResizing { get; set; } = AllowResizingEnum.Columns;
        public AllowSortingEnum AllowSorting { get; set; }
        public AllowMergingEnum AllowMerging { get => merging; set { merging = value; Invalidate(); } }
        AllowMergingEnum merging;
        public SelectionModeEnum SelectionMode { get => selMode; set { selMode = value; Invalidate(); } }
        SelectionModeEnum selMode;
        public ClipboardCopyModeEnum ClipboardCopyMode { get; set; }
        /// <summary>Sizes the columns to their contents whenever the binding is set.</summary>
        public bool AutoResize { get; set; }
        /// <summary>Designer layout strings; stored only.</summary>
        public string ColumnInfo { get; set; } = "";
        public string StyleInfo { get; set; } = "";

        public bool AllowAddNew { get => allowAddNew; set { allowAddNew = value; SyncRows(); } }

        public object DataSource { get => dataSource; set { dataSource = value; Rebind(); } }
        public string DataMember { get => dataMember; set { dataMember = value ?? ""; Rebind(); } }
        public void SetDataBinding(object dataSource, string dataMember)
        {
            this.dataSource = dataSource;
            this.dataMember = dataMember ?? "";
            Rebind();
        }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>The value of a cell; row 0 (when fixed) holds the column captions.</summary>
        public object this[int row, int col]
        {
            get => GetValue(row, col);
            set
            {
                SetValue(row, col, value);
                Invalidate();
                CellChanged?.Invoke(this, new RowColEventArgs(row, col));
            }
        }

        public void SetCellStyle(int row, int col, CellStyle style)
        {
            Rows.List[row].CellStyles[Cols.List[col]] = style;
            Invalidate();
        }

        public void SetCellCheck(int row, int col, CheckEnum check) => Rows.List[row].Checks[Cols.List[col]] = check;

        internal bool IsBound => dataSource != null;
        bool NewRowShown => allowAddNew && list is IBindingList;
        internal bool IsNewRow(int r) => NewRowShown && r == Rows.List.Count - 1;
        int DataCount => IsBound ? list?.Count ?? 0 : Rows.List.Count - Rows.Fixed;

        /// <summary>The bound item shown in row r, or Nothing.</summary>
        object ItemAt(int r)
        {
            int i = r - Rows.Fixed;
            return IsBound && list != null && i >= 0 && i < list.Count ? list[i] : null;
        }

        internal object GetValue(int r, int c)
        {
            var col = Cols.List[c];
            var row = Rows.List[r];
            if (r == 0 && Rows.Fixed > 0) return col.Caption;
            if (col.Prop != null && r >= Rows.Fixed)
            {
                var item = ItemAt(r);
                return item == null ? null : col.Prop.GetValue(item);
            }
            return row.Data.TryGetValue(col, out var v) ? v : null;
        }

        void SetValue(int r, int c, object value)
        {
            var col = Cols.List[c];
            var row = Rows.List[r];
            if (r == 0 && Rows.Fixed > 0) col.Caption = Convert.ToString(value, CultureInfo.CurrentCulture);
            else if (col.Prop != null && r >= Rows.Fixed)
            {
                var item = ItemAt(r);
                if (item != null) col.Prop.SetValue(item, ConvertTo(value, col.Prop));
            }
            else row.Data[col] = value;
        }

        static object ConvertTo(object v, PropertyDescriptor p)
        {
            var t = p.PropertyType;
            if (v == null) return t.IsValueType ? Activator.CreateInstance(t) : null;
            if (t.IsInstanceOfType(v)) return v;
            var u = Nullable.GetUnderlyingType(t) ?? t;
            if (u.IsEnum) return v is string s ? Enum.Parse(u, s) : Enum.ToObject(u, v);
            if (v is string str) return p.Converter.ConvertFromString(null, CultureInfo.CurrentCulture, str);
            return Convert.ChangeType(v, u, CultureInfo.CurrentCulture);
        }

        // ---- binding ----

        void Rebind()
        {
            CancelEdit();
            Unwatch();
            object v = Resolve(dataSource, dataMember, watchedSources);
            if (v is IListSource ls) v = ls.GetList();
            list = v as IList ?? (v != null ? new[] { v } : null);
            foreach (var bs in watchedSources)
            {
                bs.DataSourceChanged += SourceChanged;
                bs.DataMemberChanged += SourceChanged;
                bs.ListChanged += SourceListChanged;
            }
            watchedList = list as IBindingList;
            if (watchedList != null) watchedList.ListChanged += OnListChanged;

            var props = ItemProperties(list);
            if (props != null && !SameColumns(props)) BuildColumns(props);
            SyncRows();
            if (AutoResize && IsBound) AutoSizeCols();
        }

        void Unwatch()
        {
            foreach (var bs in watchedSources)
            {
                bs.DataSourceChanged -= SourceChanged;
                bs.DataMemberChanged -= SourceChanged;
                bs.ListChanged -= SourceListChanged;
            }
            watchedSources.Clear();
            if (watchedList != null) watchedList.ListChanged -= OnListChanged;
            watchedList = null;
        }

        /// <summary>What src.member stands for: a list or a single object. BindingSources are followed to their source.</summary>
        static object Resolve(object src, string member, List<BindingSource> watch)
        {
            int pos = 0;
            if (src is BindingSource bs)
            {
                watch.Add(bs);
                pos = bs.Position;
                src = Resolve(bs.DataSource, bs.DataMember, watch);
            }
            if (src is IListSource ls) src = ls.GetList();
            if (src == null || string.IsNullOrEmpty(member)) return src;
            object cur = src;
            if (src is IList l) cur = l.Count > 0 ? l[Math.Max(0, Math.Min(pos, l.Count - 1))] : null;
            if (cur == null) return null;
            return TypeDescriptor.GetProperties(cur).Find(member, false)?.GetValue(cur);
        }

        /// <summary>Browsable, non-list properties of the list's item type.</summary>
        static List<PropertyDescriptor> ItemProperties(IList l)
        {
            if (l == null) return null;
            PropertyDescriptorCollection pdc = null;
            if (l is ITypedList tl) pdc = tl.GetItemProperties(null);
            else
            {
                var t = l.GetType().GetProperty("Item", new[] { typeof(int) })?.PropertyType;
                if (t != null && t != typeof(object)) pdc = TypeDescriptor.GetProperties(t);
                else if (l.Count > 0 && l[0] != null) pdc = TypeDescriptor.GetProperties(l[0]);
            }
            return pdc?.Cast<PropertyDescriptor>()
                .Where(p => p.IsBrowsable && (p.PropertyType == typeof(string) || !typeof(IList).IsAssignableFrom(p.PropertyType)))
                .ToList();
        }

        /// <summary>True when the bound columns are these properties (in any order); then the columns stay as they are.</summary>
        bool SameColumns(List<PropertyDescriptor> props)
        {
            var bound = Cols.List.Where(c => c.Prop != null).ToList();
            if (bound.Count != props.Count) return false;
            foreach (var c in bound)
            {
                var p = props.Find(x => x.Name == c.Prop.Name);
                if (p == null) return false;
                c.Prop = p;
            }
            return true;
        }

        void BuildColumns(List<PropertyDescriptor> props)
        {
            int keep = Math.Min(Cols.Fixed, Cols.List.Count);
            Cols.List.RemoveRange(keep, Cols.List.Count - keep);
            foreach (var c in Cols.List) c.Prop = null;
            foreach (var p in props) Cols.List.Add(new Column(this, p));
            LayoutChanged();
        }

        /// <summary>Bound: fixed rows + one row per item + the new-row. Existing rows keep their place.</summary>
        internal void SyncRows()
        {
            if (IsBound)
            {
                var rows = Rows.List;
                int n = Rows.Fixed + (list?.Count ?? 0) + (NewRowShown ? 1 : 0);
                while (rows.Count < n) rows.Add(new Row(this));
                if (rows.Count > n) rows.RemoveRange(n, rows.Count - n);
            }
            LayoutChanged();
        }

        void SourceChanged(object sender, EventArgs e) => Rebind();

        void SourceListChanged(object sender, ListChangedEventArgs e)
        {
            // The bound list reports its own changes; a BindingSource's reset means a new source.
            if (e.ListChangedType == ListChangedType.Reset) Rebind();
            else if (watchedList == null) SyncRows();
            else Invalidate();
        }

        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            var rows = Rows.List;
            int f = Rows.Fixed, n = f + list.Count + (NewRowShown ? 1 : 0);
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    if (rows.Count < n) rows.Insert(Math.Min(f + e.NewIndex, rows.Count), new Row(this));
                    break;
                case ListChangedType.ItemDeleted:
                    if (rows.Count > n && f + e.NewIndex < rows.Count) rows.RemoveAt(f + e.NewIndex);
                    break;
                case ListChangedType.ItemMoved:
                    if (f + e.OldIndex < rows.Count && f + e.NewIndex < rows.Count)
                    {
                        var row = rows[f + e.OldIndex];
                        rows.RemoveAt(f + e.OldIndex);
                        rows.Insert(f + e.NewIndex, row);
                    }
                    break;
                case ListChangedType.ItemChanged:
                    Invalidate();
                    return;
            }
            if (e.ListChangedType != ListChangedType.ItemChanged) CancelEdit();
            SyncRows();
        }

        /// <summary>Typing in the new-row: adds an item through the list's AddNew and writes the value to it.</summary>
        void AddRowWith(Column col, object value)
        {
            object item;
            try { item = ((IBindingList)list).AddNew(); }
            catch (Exception ex) { System.Diagnostics.Trace.WriteLine("C1FlexGrid AddNew: " + ex.Message); return; }
            if (item == null) return;
            (list as ICancelAddNew)?.EndNew(list.IndexOf(item));
            try { col.Prop?.SetValue(item, ConvertTo(value, col.Prop)); }
            catch (Exception ex) { System.Diagnostics.Trace.WriteLine("C1FlexGrid: " + ex.Message); }
            int r = RowOfItem(item);
            Select(r, Cols.List.IndexOf(col), false);
            AfterAddRow?.Invoke(this, new RowColEventArgs(r, Cols.List.IndexOf(col)));
            r = RowOfItem(item);
            int c = Cols.List.IndexOf(col);
            if (r >= 0 && c >= 0) CellChanged?.Invoke(this, new RowColEventArgs(r, c));
        }

        int RowOfItem(object item)
        {
            int i = list?.IndexOf(item) ?? -1;
            return i < 0 ? -1 : i + Rows.Fixed;
        }

        /// <summary>Moves row 'from' to 'to' and returns where it went; bound, its item moves in the list.</summary>
        int MoveRow(int from, int to)
        {
            var rows = Rows.List;
            if (from == to || from < 0 || to < 0 || from >= rows.Count || to >= rows.Count) return from;
            var row = rows[from];
            if (!IsBound)
            {
                rows.RemoveAt(from);
                rows.Insert(to, row);
                LayoutChanged();
                return to;
            }
            var item = ItemAt(from);
            if (item == null || list.IsFixedSize || list.IsReadOnly) return from;
            int f = Rows.Fixed;
            to = Math.Min(to, f + list.Count - 1);
            list.RemoveAt(from - f);
            list.Insert(to - f, item);
            // the row (its style and unbound cells) goes with the item
            int at = RowOfItem(item), k = rows.IndexOf(row);
            if (k >= 0) rows.RemoveAt(k);
            else if (at >= 0 && at < rows.Count) rows.RemoveAt(at);
            if (at >= 0) rows.Insert(Math.Min(at, rows.Count), row);
            LayoutChanged();
            return at;
        }

        internal void RaiseAfterResizeColumn(int col) => AfterResizeColumn?.Invoke(this, new RowColEventArgs(-1, col));
    }
}
