// Stand-in for the outside UI library (C1.Win.C1Command): see README.md. Written from its callers.
// Docking tabs are tab controls; the command dock lays its docking tabs out side by side.
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Command
{
    public enum TabSizeModeEnum { Equal = 2 }
    public enum TabStyleEnum { Office2003 = 4 }
    public enum VisualStyle { Office2010Black = 1 }

    public partial class CentralTabMinimumSize
    {
        public int Width { get; set; }
        public SizeType WidthType { get; set; }
    }

    /// <summary>A container that shows its docking tabs side by side, each as wide (in share) as the designer made it.</summary>
    public partial class C1CommandDock : Panel, ISupportInitialize
    {
        private Control[] order;
        private int[] shares;

        public int Id { get; set; }
        public CentralTabMinimumSize CentralTabMinimumSize { get; set; }
        public void BeginInit() { }
        public void EndInit() { NoteDesign(); PerformLayout(); }

        /// <summary>Notes the children's left-to-right order and widths as the designer placed them.</summary>
        private void NoteDesign()
        {
            order = Controls.Cast<Control>().OrderBy(c => c.Left).ToArray();
            shares = order.Select(c => Math.Max(1, c.Width)).ToArray();
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            if (order == null || order.Length != Controls.Count || order.Any(c => c.Parent != this)) NoteDesign();
            int total = shares.Sum(), x = 0, w = ClientSize.Width;
            for (int i = 0; i < order.Length; i++)
            {
                int width = i == order.Length - 1 ? w - x : w * shares[i] / total;
                order[i].SetBounds(x, 0, width, ClientSize.Height);
                x += width;
            }
        }
    }

    /// <summary>A tab control; SelectedIndex is kept within the pages it has.</summary>
    public partial class C1DockingTab : TabControl, ISupportInitialize
    {
        public new int SelectedIndex
        {
            get => base.SelectedIndex;
            set => base.SelectedIndex = Math.Max(-1, Math.Min(value, TabCount - 1));
        }
        public BorderStyle BorderStyle { get; set; }
        public bool CanAutoHide { get; set; }
        public bool CanCloseTabs { get; set; }
        public bool CanMoveTabs { get; set; }
        public bool ShowCaption { get; set; }
        public bool ShowSingleTab { get; set; } = true;
        public TabSizeModeEnum TabSizeMode { get; set; }
        public TabStyleEnum TabStyle { get; set; }
        public bool TabsShowFocusCues { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBase { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public partial class C1DockingTabPage : TabPage
    {
        private bool tabVisible = true;
        private TabControl owner;
        private int ownerIndex;

        public bool CaptionVisible { get; set; }

        /// <summary>False takes the page out of its tab control; True puts it back where it was.</summary>
        public bool TabVisible
        {
            get => tabVisible;
            set
            {
                if (value == tabVisible) return;
                tabVisible = value;
                if (!value && Parent is TabControl tabs)
                {
                    owner = tabs;
                    ownerIndex = tabs.TabPages.IndexOf(this);
                    tabs.TabPages.Remove(this);
                }
                else if (value && owner != null)
                    owner.TabPages.Insert(Math.Min(ownerIndex, owner.TabPages.Count), this);
            }
        }

        /// <summary>Brings the page to the front of its tab control.</summary>
        public new void Show()
        {
            if (Parent is TabControl tabs) tabs.SelectedTab = this;
            base.Show();
        }
    }

    public partial class C1DockingManager : Component, ISupportInitialize
    {
        public C1DockingManager() { }
        public C1DockingManager(IContainer container) { container?.Add(this); }
        public Control ParentContainer { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
