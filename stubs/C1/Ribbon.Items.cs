// Stand-in for the outside UI library (C1.Win.Ribbon): see README.md. Written from its callers.
// Ribbon items hold their values; every place that shows an item (a group, the quick-access
// toolbar, the status bar) asks it for a view control, and the item keeps all its views in step.
// Menus are built from the items each time they open.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using C1.Framework;

namespace C1.Win.Ribbon
{
    /// <summary>
    /// Item values live in fields, and each setter that calls Update pushes them through Sync to
    /// the view controls registered for that item. Container items rebuild their child views
    /// through Refill whenever their RibbonItemCollection reports a change. Register tags a view
    /// with its item, hooks right-click to the owning ribbon's layout menu, and drops the view from
    /// the item's list once it is disposed. Because Fill disposes a host's old children before
    /// adding the new views, rebuilt views leave their items' lists. Combo entries point back to
    /// their combo through Parent, so a changed entry refreshes the combo's views too. Strip and
    /// ItemArea lay out views by hand and skip controls whose item is hidden, and each menu is a
    /// new ContextMenuStrip built from MenuItem, which replaces and disposes the previous one on
    /// that thread.
    /// </summary>
    public enum RibbonComboBoxStyle { DropDown = 0, DropDownList = 1 }

    public partial class RibbonItem : Component
    {
        private readonly List<Control> views = new List<Control>();
        private string text = "", toolTip;
        private bool enabled = true, visible = true;
        private Image picture;
        private bool pictureMade;
        /// <summary>The combo box whose list holds this item, if any.</summary>
        internal RibbonItem Parent;
        [ThreadStatic] private static ContextMenuStrip menu;

        public RibbonItem()
        {
            IconSet.Changed = () => { pictureMade = false; Update(); };
        }

        public string Name { get; set; }
        public virtual string Text { get => text; set { text = value ?? ""; Update(); } }
        public bool Enabled { get => enabled; set { enabled = value; Update(); } }
        public bool Visible { get => visible; set { visible = value; Update(); } }
        public string ToolTip { get => toolTip; set { toolTip = value; Update(); } }
        public object Tag { get; set; }
        public C1IconSet IconSet { get; } = new C1IconSet();
        public event EventHandler Click;

        protected internal virtual void OnClick(EventArgs e) => Click?.Invoke(this, e);
        public override string ToString() => Text;

        internal Image Picture
        {
            get { if (!pictureMade) { picture = IconSet.SmallPicture(); pictureMade = true; } return picture; }
        }

        /// <summary>A new view of this item, kept in step with it until the view is disposed.</summary>
        internal Control View() => Register(CreateView());

        internal Control Register(Control v)
        {
            v.Tag = this;
            v.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right) C1Ribbon.Of(v)?.ShowLayoutMenu(v, e.Location, this); };
            views.Add(v);
            v.Disposed += (s, e) => views.Remove(v);
            Sync(v);
            Refill(v);
            return v;
        }

        protected virtual Control CreateView() => new Label { AutoSize = true, Margin = new Padding(2), Padding = new Padding(0, 4, 0, 0) };

        /// <summary>Shows the item's values on one of its views.</summary>
        internal virtual void Sync(Control v)
        {
            v.Text = Text;
            v.Enabled = Enabled;
            v.Visible = Visible;
            if (ToolTip != null) Tips.Set(v, ToolTip);
        }

        /// <summary>Rebuilds the child views of a container's view.</summary>
        internal virtual void Refill(Control v) { }

        protected void Update()
        {
            foreach (Control v in views.ToArray()) Sync(v);
            if (Parent is RibbonComboBox combo) combo.Update();
        }

        protected void RefillViews()
        {
            foreach (Control v in views.ToArray()) Refill(v);
        }

        internal virtual IEnumerable<RibbonItem> Children => Enumerable.Empty<RibbonItem>();
        internal IEnumerable<RibbonItem> Descendants() => new[] { this }.Concat(Children.SelectMany(c => c.Descendants()));

        /// <summary>The entry for this item in a drop-down menu.</summary>
        internal virtual ToolStripItem MenuItem() => new ToolStripLabel(Text) { Available = Visible };

        /// <summary>Replaces the host's child controls with these views.</summary>
        internal static void Fill(Control host, IEnumerable<Control> newViews)
        {
            foreach (Control c in host.Controls.Cast<Control>().ToList()) c.Dispose();
            foreach (Control v in newViews.ToList()) host.Controls.Add(v);
            host.PerformLayout();
        }

        /// <summary>Opens a drop-down menu of these items below the control.</summary>
        internal static void ShowMenu(Control at, IEnumerable<RibbonItem> items)
        {
            menu?.Dispose();
            menu = new ContextMenuStrip();
            foreach (RibbonItem item in items) menu.Items.Add(item.MenuItem());
            menu.Show(at, new Point(0, at.Height));
        }
    }

    public partial class RibbonButton : RibbonItem
    {
        public Keys ShortcutKeys { get; set; }

        protected override Control CreateView()
        {
            Button b = NewButton();
            b.Click += (s, e) => OnClick(EventArgs.Empty);
            return b;
        }

        internal static Button NewButton()
        {
            var b = new Button
            {
                AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, FlatStyle = FlatStyle.Flat,
                TextImageRelation = TextImageRelation.ImageBeforeText, Margin = new Padding(1)
            };
            b.FlatAppearance.BorderSize = 0;
            return b;
        }

        internal override void Sync(Control v)
        {
            base.Sync(v);
            ((Button)v).Image = Picture;
        }

        internal override ToolStripItem MenuItem()
        {
            var m = new ToolStripMenuItem(Text, Picture) { Enabled = Enabled, Available = Visible, ToolTipText = ToolTip };
            if (ShortcutKeys != Keys.None) m.ShortcutKeyDisplayString = new KeysConverter().ConvertToString(ShortcutKeys);
            m.Click += (s, e) => OnClick(EventArgs.Empty);
            return m;
        }
    }

    public partial class RibbonLabel : RibbonItem { }

    public partial class RibbonSeparator : RibbonItem
    {
        protected override Control CreateView() => new SeparatorView();
        internal override void Sync(Control v) => v.Visible = Visible;
        internal override ToolStripItem MenuItem() => new ToolStripSeparator { Available = Visible };
    }

    /// <summary>A drop-down button; its menu lists the items.</summary>
    public partial class RibbonMenu : RibbonItem
    {
        public RibbonMenu() { Items = new RibbonItemCollection(() => { }); }
        public RibbonItemCollection Items { get; }
        internal override IEnumerable<RibbonItem> Children => Items;

        protected override Control CreateView()
        {
            Button b = RibbonButton.NewButton();
            b.Click += (s, e) => ShowMenu(b, Items);
            return b;
        }

        internal override void Sync(Control v)
        {
            base.Sync(v);
            v.Text = Text + " ▾";
            ((Button)v).Image = Picture;
        }

        internal override ToolStripItem MenuItem()
        {
            var m = new ToolStripMenuItem(Text, Picture) { Enabled = Enabled, Available = Visible };
            foreach (RibbonItem item in Items) m.DropDownItems.Add(item.MenuItem());
            return m;
        }
    }

    /// <summary>The "file" button in front of the tabs; its menu shows the left, then the right pane.</summary>
    public partial class RibbonApplicationMenu : RibbonItem
    {
        public RibbonApplicationMenu()
        {
            LeftPaneItems = new RibbonItemCollection(() => { });
            RightPaneItems = new RibbonItemCollection(() => { });
        }
        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        internal override IEnumerable<RibbonItem> Children => LeftPaneItems.Concat(RightPaneItems);

        protected override Control CreateView()
        {
            var b = new Button { FlatStyle = FlatStyle.Flat, BackColor = Color.FromArgb(43, 87, 154), ForeColor = Color.White };
            b.Click += (s, e) =>
            {
                var items = LeftPaneItems.AsEnumerable();
                if (RightPaneItems.Count > 0) items = items.Append(new RibbonSeparator()).Concat(RightPaneItems);
                ShowMenu(b, items);
            };
            return b;
        }
    }

    public partial class RibbonGroup : RibbonItem
    {
        public RibbonGroup() { Items = new RibbonItemCollection(RefillViews); }
        public RibbonItemCollection Items { get; }
        internal override IEnumerable<RibbonItem> Children => Items;
        protected override Control CreateView() => new GroupView();
        internal override void Refill(Control v) => Fill(((GroupView)v).Area, Items.Select(i => i.View()));
    }

    /// <summary>A ribbon tab: a header button and a strip of its groups.</summary>
    public partial class RibbonTab : RibbonItem
    {
        public RibbonTab() { Groups = new RibbonItemCollection(RefillViews); }
        public RibbonItemCollection Groups { get; }
        internal override IEnumerable<RibbonItem> Children => Groups;
        protected override Control CreateView() => new Strip(false) { Visible = false };

        internal Control HeadView()
        {
            var r = new RadioButton { Appearance = Appearance.Button, FlatStyle = FlatStyle.Flat, TextAlign = ContentAlignment.MiddleCenter };
            r.FlatAppearance.BorderSize = 0;
            r.FlatAppearance.CheckedBackColor = Color.FromArgb(245, 246, 248);
            r.CheckedChanged += (s, e) => { if (r.Checked) C1Ribbon.Of(r)?.ShowTab(this); };
            return Register(r);
        }

        internal override void Sync(Control v)
        {
            if (v is RadioButton) { v.Text = Text; v.Visible = Visible; v.Size = new Size(TextRenderer.MeasureText(Text, v.Font).Width + 26, 24); }
        }

        internal override void Refill(Control v)
        {
            if (!(v is RadioButton)) Fill(v, Groups.Select(g => g.View()));
        }
    }

    public partial class RibbonQat : RibbonItem
    {
        private bool belowRibbon;
        public RibbonQat() { ItemLinks = new RibbonItemCollection(RefillViews); }
        public RibbonItemCollection ItemLinks { get; }
        public bool BelowRibbon { get => belowRibbon; set { belowRibbon = value; Update(); } }
        internal override IEnumerable<RibbonItem> Children => ItemLinks;
        protected override Control CreateView() => new Strip(true) { BackColor = Color.FromArgb(232, 236, 242) };
        internal override void Sync(Control v) => v.Parent?.PerformLayout();
        internal override void Refill(Control v) => Fill(v, ItemLinks.Select(i => i.View()));
    }

    public partial class RibbonBottomToolBar : RibbonItem { }
    public partial class RibbonConfigToolBar : RibbonItem { }
    public partial class RibbonTopToolBar : RibbonItem { }

    /// <summary>
    /// A combo box with a caption. SelectedIndexChanged is raised whenever another entry becomes
    /// the selected one, by the user or by code (SelectedIndex, SelectedItem, Text); clearing the
    /// selection (no match, the entry removed) raises nothing, so the handler always finds a SelectedItem.
    /// </summary>
    public partial class RibbonComboBox : RibbonItem
    {
        private RibbonItem selected;
        private string text = "";
        private bool syncing;

        public RibbonComboBox()
        {
            Items = new RibbonItemCollection(() => { if (!Items.Contains(selected)) selected = null; Update(); }, this);
        }

        public RibbonItemCollection Items { get; }
        public event EventHandler SelectedIndexChanged;
        private RibbonComboBoxStyle dropDownStyle;
        private string label;
        private int labelWidth, textAreaWidth, maxLength;
        private bool readOnly;
        public RibbonComboBoxStyle DropDownStyle { get => dropDownStyle; set { dropDownStyle = value; Update(); } }
        public string Label { get => label; set { label = value; Update(); } }
        public int LabelWidth { get => labelWidth; set { labelWidth = value; Update(); } }
        public int TextAreaWidth { get => textAreaWidth; set { textAreaWidth = value; Update(); } }
        public int MaxLength { get => maxLength; set { maxLength = value; Update(); } }
        public bool ReadOnly { get => readOnly; set { readOnly = value; Update(); } }

        public int SelectedIndex
        {
            get => selected == null ? -1 : Items.IndexOf(selected);
            set => Select(value >= 0 && value < Items.Count ? Items[value] : null);
        }

        public RibbonItem SelectedItem
        {
            get => selected;
            set => Select(value != null && Items.Contains(value) ? value : null);
        }

        /// <summary>The selected entry's text; setting it selects the entry with that text, or keeps the text with no selection.</summary>
        public override string Text
        {
            get => selected?.Text ?? text;
            set
            {
                text = value ?? "";
                RibbonItem match = Items.FirstOrDefault(i => i.Text == text);
                if (match != null) Select(match);
                else { selected = null; Update(); }
            }
        }

        private void Select(RibbonItem item)
        {
            if (item == selected) return;
            selected = item;
            if (item != null) text = item.Text;
            Update();
            if (item != null) SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override Control CreateView()
        {
            var cb = new ComboBox();
            var tb = new TextBox { ReadOnly = true };
            cb.SelectedIndexChanged += (s, e) => { if (!syncing) SelectedIndex = cb.SelectedIndex; };
            return new LabeledView(cb, tb);
        }

        internal override void Sync(Control v)
        {
            base.Sync(v);
            var lv = (LabeledView)v;
            var cb = (ComboBox)lv.Editors[0];
            var tb = (TextBox)lv.Editors[1];
            syncing = true;
            try
            {
                cb.DropDownStyle = DropDownStyle == RibbonComboBoxStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
                cb.MaxLength = MaxLength;
                string[] texts = Items.Select(i => i.Text).ToArray();
                if (!cb.Items.Cast<object>().Select(o => o.ToString()).SequenceEqual(texts)) { cb.Items.Clear(); cb.Items.AddRange(texts); }
                cb.SelectedIndex = SelectedIndex;
                if (SelectedIndex < 0 && cb.DropDownStyle == ComboBoxStyle.DropDown) cb.Text = Text;
                tb.Text = Text;
                cb.Visible = !ReadOnly;
                tb.Visible = ReadOnly;
                lv.Arrange(Label, LabelWidth, TextAreaWidth > 0 ? TextAreaWidth : 120);
            }
            finally { syncing = false; }
        }
    }

    /// <summary>A number box with a caption. ValueChanged is raised whenever Value changes, by code or by the user.</summary>
    public partial class RibbonNumericBox : RibbonItem
    {
        private double value;

        public double Value
        {
            get => value;
            set { if (this.value == value) return; this.value = value; Update(); ValueChanged?.Invoke(this, EventArgs.Empty); }
        }
        public event EventHandler ValueChanged;
        public double Minimum { get; set; }
        public double Maximum { get; set; } = 100;
        private int decimalPlaces = 2, labelWidth;
        private string label;
        private bool readOnly;
        public int DecimalPlaces { get => decimalPlaces; set { decimalPlaces = value; Update(); } }
        public string Label { get => label; set { label = value; Update(); } }
        public int LabelWidth { get => labelWidth; set { labelWidth = value; Update(); } }
        public bool ReadOnly { get => readOnly; set { readOnly = value; Update(); } }
        public bool CanBeAddedToQat { get; set; } = true;

        protected override Control CreateView()
        {
            var tb = new TextBox { TextAlign = HorizontalAlignment.Right };
            tb.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) Commit(tb); };
            tb.Leave += (s, e) => Commit(tb);
            return new LabeledView(tb);
        }

        /// <summary>Takes the typed number, kept within Minimum and Maximum; anything else shows the old value again.</summary>
        private void Commit(TextBox tb)
        {
            if (!ReadOnly && double.TryParse(tb.Text, NumberStyles.Number, CultureInfo.CurrentCulture, out double d))
                Value = Math.Max(Minimum, Math.Min(Maximum, d));
            Update();
        }

        internal override void Sync(Control v)
        {
            base.Sync(v);
            var lv = (LabeledView)v;
            var tb = (TextBox)lv.Editors[0];
            tb.Text = value.ToString("N" + Math.Max(0, DecimalPlaces), CultureInfo.CurrentCulture);
            tb.ReadOnly = ReadOnly;
            lv.Arrange(Label, LabelWidth, 90);
        }
    }

    /// <summary>A row of views side by side (tab strips, toolbars, status panes), skipping hidden items.</summary>
    internal sealed class Strip : Panel
    {
        private readonly bool center;
        internal bool FitWidth;
        internal Strip(bool center) { this.center = center; }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            int x = 2;
            foreach (Control c in Controls)
            {
                if (c.Tag is RibbonItem item && !item.Visible) continue;
                if (c.AutoSize) c.Size = c.GetPreferredSize(Size.Empty); // Mono sizes an AutoSize button only in a layout engine
                c.Location = new Point(x, center ? Math.Max(0, (Height - c.Height) / 2) : 0);
                x += c.Width + 2;
            }
            if (FitWidth && Width != x) Width = x;
        }
    }

    /// <summary>A ribbon group: its items in columns of up to three rows, the caption below.</summary>
    internal sealed class GroupView : Control
    {
        internal readonly ItemArea Area = new ItemArea();
        private readonly Label caption = new Label { TextAlign = ContentAlignment.MiddleCenter, ForeColor = SystemColors.GrayText };

        internal GroupView()
        {
            Controls.Add(Area);
            Controls.Add(caption);
            Area.Resize += (s, e) => PerformLayout();
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); caption.Text = Text; PerformLayout(); }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            int w = Math.Max(Area.Width, TextRenderer.MeasureText(Text, Font).Width + 10);
            Area.Location = new Point(0, 2);
            caption.SetBounds(0, ItemArea.Rows + 4, w, 18);
            Size = new Size(w + 4, ItemArea.Rows + 24);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.DrawLine(SystemPens.ControlDark, Width - 2, 4, Width - 2, Height - 4);
        }
    }

    internal sealed class ItemArea : Panel
    {
        internal const int Rows = 72;

        protected override void OnLayout(LayoutEventArgs levent)
        {
            int x = 3, y = 0, col = 0;
            foreach (Control c in Controls)
            {
                if (c.Tag is RibbonItem item && !item.Visible) continue;
                if (c.AutoSize) c.Size = c.GetPreferredSize(Size.Empty);
                int h = c is SeparatorView ? Rows : c.Height;
                if (y > 0 && y + h > Rows) { x += col + 3; y = 0; col = 0; }
                c.SetBounds(x, y, c.Width, h);
                y += h;
                col = Math.Max(col, c.Width);
            }
            Size = new Size(x + col + 3, Rows);
        }
    }

    internal sealed class SeparatorView : Control
    {
        internal SeparatorView() { Size = new Size(7, 20); }
        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.DrawLine(SystemPens.ControlDark, Width / 2, 2, Width / 2, Height - 2);
        }
    }

    /// <summary>A caption followed by an editor; of several editors only the visible one shows.</summary>
    internal sealed class LabeledView : Panel
    {
        private readonly Label caption = new Label { TextAlign = ContentAlignment.MiddleLeft };
        internal readonly Control[] Editors;

        internal LabeledView(params Control[] editors)
        {
            Editors = editors;
            Controls.Add(caption);
            Controls.AddRange(editors);
            Margin = new Padding(1);
        }

        internal void Arrange(string label, int labelWidth, int editorWidth)
        {
            int x = 0;
            bool hasLabel = !string.IsNullOrEmpty(label);
            caption.Text = label ?? "";
            caption.Visible = hasLabel;
            if (hasLabel)
            {
                x = labelWidth > 0 ? labelWidth : TextRenderer.MeasureText(label, Font).Width + 4;
                caption.SetBounds(0, 0, x, 23);
            }
            foreach (Control c in Editors) c.SetBounds(x, 1, editorWidth, 21);
            Size = new Size(x + editorWidth, 24);
        }
    }
}
