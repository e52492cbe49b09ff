// Stand-in for the outside UI library (C1.Win.Ribbon): see README.md. Written from its callers.
// The ribbon is a strip of tab headers over the selected tab's groups, with the application menu
// button in front and the quick-access toolbar above or below. Ribbon items are components; each
// place that shows an item gets its own view control (see Ribbon.Items.cs).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.Ribbon
{
    /// <summary>
    /// A form that hosts a ribbon: the ribbon buttons' ShortcutKeys work anywhere on it. The keys are
    /// taken in ProcessCmdKey (message loop) and, where a loop skips that step, in the previewed KeyDown.
    /// </summary>
    public partial class C1RibbonForm : Form
    {
        public C1RibbonForm() { KeyPreview = true; }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            return Shortcut(keyData) || base.ProcessCmdKey(ref msg, keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (Shortcut(e.KeyData)) e.Handled = e.SuppressKeyPress = true;
            else base.OnKeyDown(e);
        }

        private bool Shortcut(Keys keys)
        {
            foreach (Control c in Controls)
                if (c is C1Ribbon ribbon && ribbon.ProcessShortcut(keys)) return true;
            return false;
        }
    }

    /// <summary>The items of a ribbon container; every change calls the container back.</summary>
    public partial class RibbonItemCollection : Collection<RibbonItem>
    {
        private readonly Action changed;
        private readonly RibbonItem owner;
        internal RibbonItemCollection(Action changed, RibbonItem owner = null) { this.changed = changed; this.owner = owner; }

        /// <summary>Adds a plain entry with this text (combo box lists).</summary>
        public RibbonItem Add(string text)
        {
            var item = new RibbonButton { Text = text };
            Add(item);
            return item;
        }

        protected override void InsertItem(int index, RibbonItem item)
        {
            base.InsertItem(index, item);
            if (owner != null) item.Parent = owner;
            changed();
        }
        protected override void SetItem(int index, RibbonItem item) { base.SetItem(index, item); changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); changed(); }
        protected override void ClearItems() { base.ClearItems(); changed(); }
    }

    public partial class C1Ribbon : Control, ISupportInitialize
    {
        private const int HeaderHeight = 26, BodyHeight = 100, QatHeight = 28;
        private readonly Panel header = new Panel();
        private readonly Strip tabHeads = new Strip(true);
        private readonly Panel body = new Panel { BackColor = Color.FromArgb(245, 246, 248) };
        private RibbonApplicationMenu appMenu;
        private Control appView;
        private RibbonQat qat;
        private Control qatView;
        private bool minimized;
        private readonly Dictionary<string, RibbonItem> knownItems = new Dictionary<string, RibbonItem>();
        internal RibbonTab SelectedTab;

        public C1Ribbon()
        {
            Tabs = new RibbonItemCollection(RefillTabs);
            Dock = DockStyle.Top;
            header.Controls.Add(tabHeads);
            Controls.Add(header);
            Controls.Add(body);
            Height = PreferredRibbonHeight;
            MouseUp += (s, e) => { if (e.Button == MouseButtons.Right) ShowLayoutMenu(this, e.Location, null); };
            foreach (Control c in new Control[] { header, tabHeads, body })
                c.MouseUp += (s, e) => { if (e.Button == MouseButtons.Right) ShowLayoutMenu(c, e.Location, null); };
        }

        internal static C1Ribbon Of(Control c)
        {
            while (c != null && !(c is C1Ribbon)) c = c.Parent;
            return (C1Ribbon)c;
        }

        /// <summary>The ribbon's right-click menu: the item to or from the quick-access toolbar, the toolbar above or below, minimized.</summary>
        internal void ShowLayoutMenu(Control at, Point p, RibbonItem item)
        {
            var m = new ContextMenuStrip();
            if (qat != null && item is RibbonButton && !string.IsNullOrEmpty(item.Name))
            {
                bool linked = qat.ItemLinks.Contains(item);
                m.Items.Add(linked ? "Aus Schnellzugriff entfernen" : "Zum Schnellzugriff hinzufügen", null,
                    (s, e) => { if (linked) qat.ItemLinks.Remove(item); else qat.ItemLinks.Add(item); });
            }
            if (qat != null)
                m.Items.Add(qat.BelowRibbon ? "Schnellzugriff über dem Menüband" : "Schnellzugriff unter dem Menüband", null,
                    (s, e) => qat.BelowRibbon = !qat.BelowRibbon);
            m.Items.Add(new ToolStripMenuItem("Menüband minimieren", null, (s, e) => Minimized = !Minimized) { Checked = minimized });
            m.Show(at, p);
        }

        public RibbonItemCollection Tabs { get; }

        public RibbonApplicationMenu ApplicationMenuHolder
        {
            get => appMenu;
            set { appView?.Dispose(); appMenu = value; appView = value?.View(); if (appView != null) header.Controls.Add(appView); PerformLayout(); }
        }

        public RibbonQat QatHolder
        {
            get => qat;
            set { qatView?.Dispose(); qat = value; qatView = value?.View(); if (qatView != null) Controls.Add(qatView); Height = PreferredRibbonHeight; PerformLayout(); }
        }

        /// <summary>The quick-access toolbar (the same object as QatHolder).</summary>
        public RibbonQat Qat => qat;
        public RibbonBottomToolBar BottomToolBarHolder { get; set; }
        public RibbonConfigToolBar ConfigToolBarHolder { get; set; }
        public RibbonTopToolBar TopToolBarHolder { get; set; }

        /// <summary>When True only the tab headers show, not the groups.</summary>
        public bool Minimized
        {
            get => minimized;
            set { minimized = value; Height = PreferredRibbonHeight; PerformLayout(); }
        }

        /// <summary>The names of the quick-access items, comma separated; setting it links the named items of this ribbon.</summary>
        public string QatItemNames
        {
            get => qat == null ? "" : string.Join(",", qat.ItemLinks.Select(i => i.Name));
            set
            {
                if (qat == null) return;
                // Items once linked stay known by name, so a later setting can link them again.
                foreach (RibbonItem item in AllItems())
                    if (!string.IsNullOrEmpty(item.Name) && !knownItems.ContainsKey(item.Name)) knownItems[item.Name] = item;
                var links = new List<RibbonItem>();
                foreach (string name in (value ?? "").Split(','))
                    if (knownItems.TryGetValue(name.Trim(), out RibbonItem item)) links.Add(item);
                qat.ItemLinks.Clear();
                foreach (RibbonItem item in links) qat.ItemLinks.Add(item);
            }
        }

        public void BeginInit() { }
        public void EndInit() { PerformLayout(); }

        /// <summary>Every item the ribbon holds: tabs, groups, their items, menus, the application menu and the toolbar links.</summary>
        internal IEnumerable<RibbonItem> AllItems()
        {
            var roots = Tabs.AsEnumerable();
            if (appMenu != null) roots = roots.Append(appMenu);
            if (qat != null) roots = roots.Append(qat);
            return roots.SelectMany(r => r.Descendants()).Distinct();
        }

        /// <summary>Clicks the visible, enabled button whose ShortcutKeys are these keys.</summary>
        internal bool ProcessShortcut(Keys keys)
        {
            if (keys == Keys.None) return false;
            RibbonButton button = AllItems().OfType<RibbonButton>().FirstOrDefault(b => b.ShortcutKeys == keys && b.Enabled && b.Visible);
            button?.OnClick(EventArgs.Empty);
            return button != null;
        }

        private int PreferredRibbonHeight => (qat != null ? QatHeight : 0) + HeaderHeight + (minimized ? 0 : BodyHeight);

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, PreferredRibbonHeight, specified);
        }

        private void RefillTabs()
        {
            RibbonItem.Fill(tabHeads, Tabs.OfType<RibbonTab>().Select(t => t.HeadView()));
            RibbonItem.Fill(body, Tabs.OfType<RibbonTab>().Select(t => t.View()));
            if (!Tabs.Contains(SelectedTab)) SelectedTab = Tabs.OfType<RibbonTab>().FirstOrDefault();
            if (SelectedTab != null) ShowTab(SelectedTab);
        }

        /// <summary>Shows this tab's groups and marks its header.</summary>
        internal void ShowTab(RibbonTab tab)
        {
            SelectedTab = tab;
            foreach (Control c in body.Controls) c.Visible = c.Tag == tab;
            foreach (Control c in tabHeads.Controls) if (c is RadioButton r) r.Checked = c.Tag == tab;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            int y = 0, w = ClientSize.Width;
            bool below = qat != null && qat.BelowRibbon;
            if (qatView != null && !below) { qatView.SetBounds(0, 0, w, QatHeight); y = QatHeight; }
            header.SetBounds(0, y, w, HeaderHeight);
            int x = 0;
            if (appView != null) { appView.SetBounds(2, 2, TextRenderer.MeasureText(appView.Text, appView.Font).Width + 24, HeaderHeight - 2); x = appView.Right + 4; }
            tabHeads.SetBounds(x, 0, Math.Max(0, w - x), HeaderHeight);
            y += HeaderHeight;
            body.Visible = !minimized;
            body.SetBounds(0, y, w, BodyHeight);
            foreach (Control c in body.Controls) c.SetBounds(0, 0, w, BodyHeight);
            if (!minimized) y += BodyHeight;
            if (qatView != null && below) qatView.SetBounds(0, y, w, QatHeight);
        }
    }

    /// <summary>A status strip with a left and a right pane of ribbon items.</summary>
    public partial class C1StatusBar : Control, ISupportInitialize
    {
        private readonly Strip left = new Strip(true) { Dock = DockStyle.Fill };
        private readonly Strip right = new Strip(true) { Dock = DockStyle.Right, FitWidth = true };

        public C1StatusBar()
        {
            LeftPaneItems = new RibbonItemCollection(() => RibbonItem.Fill(left, LeftPaneItems.Select(i => i.View())));
            RightPaneItems = new RibbonItemCollection(() => RibbonItem.Fill(right, RightPaneItems.Select(i => i.View())));
            Controls.Add(left);
            Controls.Add(right);
            Dock = DockStyle.Bottom;
            Height = 26;
            BackColor = Color.FromArgb(235, 237, 240);
        }

        public RibbonItemCollection LeftPaneItems { get; }
        public RibbonItemCollection RightPaneItems { get; }
        public void BeginInit() { }
        public void EndInit() { }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, 26, specified);
        }
    }
}
