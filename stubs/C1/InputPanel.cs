// Stand-in for the outside UI library (C1.Win.C1InputPanel): see README.md. Written from its callers.
// The panel lays its items out in rows; every item is a real Windows Forms control, so data
// bindings, focus and validation work as on any control.
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using C1.Framework;

namespace C1.Win.C1InputPanel
{
    public enum BreakType { None = 0, Row = 1, Column = 2, Group = 3 }
    public enum InputContentAlignment { Default = 0, Near = 1, Center = 2, Top = 3, Middle = 4, Bottom = 5, Far = 6 }
    public enum VisualStyle { Custom = 0, Office2010Blue = 1, Office2010Black = 2 }
    /// <summary>Hidden keeps the item's place in its row; Collapsed gives it up.</summary>
    public enum Visibility { Visible = 0, Hidden = 1, Collapsed = 2 }

    /// <summary>
    /// An item of the input panel: a control placed by the panel's layout. Width and Height are the
    /// item's own sizes (0 = its natural size); Break ends the row after the item (Row, Group) or
    /// leaves a column gap (Column). Labels flow on by default, the other items end their row.
    /// </summary>
    public partial class InputComponent : Control
    {
        private int width, height;
        private BreakType? breakType;
        private Visibility visibility;
        private string toolTipText;
        internal C1InputPanel Panel;
        internal bool GroupEnabled = true;

        public InputComponent()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Margin = Padding.Empty;
        }

        public new int Width { get => width > 0 ? width : NaturalWidth; set { width = value; Relayout(); } }
        public new int Height { get => height > 0 ? height : NaturalHeight; set { height = value; Relayout(); } }
        protected virtual int NaturalWidth => 100;
        protected virtual int NaturalHeight => 22;
        public BreakType Break { get => breakType ?? DefaultBreak; set { breakType = value; Relayout(); } }
        protected virtual BreakType DefaultBreak => BreakType.Row;
        public Visibility Visibility { get => visibility; set { visibility = value; Relayout(); } }
        public InputContentAlignment VerticalAlign { get; set; }
        public InputContentAlignment HorizontalAlign { get; set; }

        public string ToolTipText
        {
            get => toolTipText;
            set { toolTipText = value; foreach (Control c in TipTargets()) Tips.Set(c, value); }
        }

        internal virtual IEnumerable<Control> TipTargets() { yield return this; foreach (Control c in Controls) yield return c; }

        // Note: Width and Height here are the item's own sizes; drawing code uses ClientSize.

        /// <summary>The width of a text in this item's font, with some room around it.</summary>
        protected int TextWidth(string s, int extra) => TextRenderer.MeasureText(s ?? "", Font).Width + extra;

        protected void Relayout() => Panel?.PerformLayout();

        /// <summary>A disabled group header disables the items under it.</summary>
        internal void SetGroupEnabled(bool on)
        {
            if (GroupEnabled == on) return;
            GroupEnabled = on;
            foreach (Control c in Controls) c.Enabled = on;
            Invalidate();
        }

        protected Color TextColor => Enabled && GroupEnabled ? ForeColor : SystemColors.GrayText;

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); Relayout(); }
    }

    /// <summary>An item that shows a standard control filling its area.</summary>
    public partial class InputHost<T> : InputComponent where T : Control, new()
    {
        protected readonly T Inner = new T();

        public InputHost()
        {
            Inner.Dock = DockStyle.Fill;
            Controls.Add(Inner);
            Inner.TextChanged += (s, e) => OnTextChanged(e);
            Inner.Validating += (s, e) => OnValidating(e);
            Inner.Validated += (s, e) => OnValidated(e);
        }

        public override string Text { get => Inner.Text; set => Inner.Text = value; }
    }

    public partial class InputComponentCollection : Collection<InputComponent>
    {
        private readonly C1InputPanel panel;
        internal InputComponentCollection(C1InputPanel panel) { this.panel = panel; }
        protected override void InsertItem(int index, InputComponent item)
        {
            base.InsertItem(index, item);
            item.Panel = panel;
            panel.Controls.Add(item);
            panel.PerformLayout();
        }
        protected override void RemoveItem(int index)
        {
            panel.Controls.Remove(this[index]);
            base.RemoveItem(index);
            panel.PerformLayout();
        }
    }

    /// <summary>
    /// A panel that lays its items out left to right in rows. A group header takes a row of its own,
    /// and the items after it, up to the next header, belong to its group: they are hidden while the
    /// group is collapsed or hidden, and disabled while the header is disabled.
    /// </summary>
    public partial class C1InputPanel : XView, ISupportInitialize
    {
        private const int Pad = 4, Gap = 4, ColumnGap = 12;

        public C1InputPanel()
        {
            Items = new InputComponentCollection(this);
            AutoScroll = true;
        }

        public InputComponentCollection Items { get; }
        public VisualStyle VisualStyle { get; set; }
        public float DesignScaleFactor { get; set; } = 1f;
        public void BeginInit() { }
        public void EndInit() { PerformLayout(); }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            Point scroll = AutoScrollPosition;
            int right = ClientSize.Width - Pad, x = Pad, y = Pad, rowHeight = 0, maxX = 0;
            var row = new List<InputComponent>();
            var fullWidth = new List<InputComponent>();
            InputGroupHeader group = null;

            void EndRow()
            {
                foreach (InputComponent c in row)
                {
                    int free = rowHeight - c.Height;
                    int dy = c.VerticalAlign == InputContentAlignment.Top ? 0 : c.VerticalAlign == InputContentAlignment.Bottom ? free : free / 2;
                    c.Top += dy;
                }
                if (row.Count > 0) y += rowHeight + Gap;
                row.Clear();
                x = Pad;
                rowHeight = 0;
            }

            foreach (InputComponent item in Items)
            {
                if (item is InputGroupHeader header)
                {
                    EndRow();
                    group = header;
                    header.Visible = header.Visibility == Visibility.Visible;
                    if (header.Visibility == Visibility.Collapsed) continue;
                    header.SetBounds(Pad + scroll.X, y + scroll.Y, header.Width, header.Height);
                    fullWidth.Add(header);
                    y += header.Height + Gap;
                    continue;
                }
                bool inGroup = group == null || (!group.Collapsed && group.Visibility == Visibility.Visible);
                item.SetGroupEnabled(group == null || group.Enabled);
                item.Visible = inGroup && item.Visibility == Visibility.Visible;
                if (!inGroup || item.Visibility == Visibility.Collapsed) continue;

                int w = item is InputSeparator && item.Width <= 0 ? right - Pad : item.Width, h = item.Height;
                if (item is InputSeparator && item.Width <= 0) fullWidth.Add(item);
                if (item is InputSeparator || (row.Count > 0 && x + w > right && right > 4 * Pad)) EndRow();
                item.SetBounds(x + scroll.X, y + scroll.Y, w, h);
                row.Add(item);
                maxX = Math.Max(maxX, x + w);
                x += w + Gap;
                rowHeight = Math.Max(rowHeight, h);
                if (item.Break == BreakType.Column) x += ColumnGap;
                else if (item.Break != BreakType.None || item is InputSeparator) EndRow();
            }
            EndRow();
            // Headers and plain separators span the panel, less a vertical scroll bar if the rows need one.
            int full = Width - 2 * Pad - (y + Pad > Height ? SystemInformation.VerticalScrollBarWidth : 0);
            foreach (InputComponent c in fullWidth) ((Control)c).Width = Math.Max(c.Width, full);
            AutoScrollMinSize = new Size(maxX + Pad, y + Pad);
        }
    }

    public partial class InputLabel : InputComponent
    {
        private int elementWidth;
        public int ElementWidth { get => elementWidth; set { elementWidth = value; Relayout(); } }
        protected override int NaturalWidth => ElementWidth > 0 ? ElementWidth : TextWidth(Text, 6);
        /// <summary>One line, or as many as the text needs when it wraps in the label's width.</summary>
        protected override int NaturalHeight =>
            Math.Max(20, TextRenderer.MeasureText(Text ?? "", Font, new Size(Width, 0), TextFormatFlags.WordBreak).Height + 4);
        protected override BreakType DefaultBreak => BreakType.None;

        protected override void OnPaint(PaintEventArgs e)
        {
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak;
            if (HorizontalAlign == InputContentAlignment.Center) flags |= TextFormatFlags.HorizontalCenter;
            else if (HorizontalAlign == InputContentAlignment.Far) flags |= TextFormatFlags.Right;
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, TextColor, flags);
        }
    }

    public partial class InputSeparator : InputComponent
    {
        protected override int NaturalWidth => 0;
        protected override int NaturalHeight => 8;
        protected override void OnPaint(PaintEventArgs e)
        {
            Size size = ClientSize;
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, size.Height / 2, size.Width, size.Height / 2);
        }
    }

    /// <summary>A bold caption over its group; a click folds a collapsible group in or out.</summary>
    public partial class InputGroupHeader : InputComponent
    {
        private bool collapsed;

        public bool Collapsible { get; set; }
        public bool Collapsed { get => collapsed; set { collapsed = value; Invalidate(); Relayout(); } }
        protected override int NaturalWidth => 0;
        protected override int NaturalHeight => 24;

        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); Relayout(); }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (Collapsible) Collapsed = !Collapsed;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            string glyph = Collapsible ? (collapsed ? "▸ " : "▾ ") : "";
            Size size = ClientSize;
            using (var bold = new Font(Font, FontStyle.Bold))
                TextRenderer.DrawText(e.Graphics, glyph + Text, bold, new Rectangle(0, 0, size.Width, size.Height - 3), TextColor, TextFormatFlags.VerticalCenter);
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, size.Height - 2, size.Width, size.Height - 2);
        }
    }
}
