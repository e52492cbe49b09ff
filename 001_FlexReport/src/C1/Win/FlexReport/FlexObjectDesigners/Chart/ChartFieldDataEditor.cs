/*
 * Edits a chart field's data settings on a working copy and writes that copy back to the field
 * only when OK is pressed. InitPages builds four nav-bar tabs, each holding a tree view, and a
 * matching jagged list of editor pages, so the selected tab index and tree node index pick one
 * page as _pages[tab][node]. Init is called after construction: it clones the field into
 * _fieldSample and gives every page one shared service container holding a change notifier and a
 * color generator. Each change reported through that notifier repaints the preview panel, which
 * draws the sample chart.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

using C1.Win.C1Command;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Localization;
using C1.Win.C1Themes;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
    internal partial class ChartFieldDataEditor : Form
    {
        /// <summary>
        /// Row i holds the pages for tab i, and column j holds the page for node j of that tab's
        /// tree view, so rows and tree nodes must keep the same counts (2 for General, 4 for each
        /// group tab).
        /// </summary>
        private List<ChartPageBase[]> _pages;
        /// <summary>
        /// Tree views in tab order; the index matches c1NavBar1.SelectedButtonIndex.
        /// </summary>
        private List<ChartTreeView> _ltvs;
        private ChartField _field;
        /// <summary>
        /// Working copy that all pages edit and the preview draws; _field itself only changes in
        /// btnOK_Click.
        /// </summary>
        private ChartField _fieldSample;
        private ChartPageBase _activePage;
        /// <summary>
        /// Used as image keys, so these must match the key names set on imageList16.
        /// </summary>
        private const string CategoryGroupsTag = "CategoryGroups";
        private const string SeriesGroupsTag = "SeriesGroups";
        private const string SeriesValuesTag = "SeriesValues";

        public ChartFieldDataEditor()
        {
            InitializeComponent();
            StringsManager.LocalizeControl(typeof(Strings), this, typeof(ChartFieldDataEditor));
            // Needs the image lists and nav bar that InitializeComponent creates.
            InitPages();
        }

        private void InitPages()
        {
            // Create Navtabs
            // ---------------------------------------------
            _ltvs = new List<ChartTreeView>();

            // captions and icons are parallel arrays; each icon key looks up an image in both
            // imageList32 and imageList16.
            string[] captions = new string[] { "General", "Group0 (2D)", "Group1 (2D)", "Group0 (3D)" };
            string[] icons = new string[] { "General", "ChartData", "ChartData", "ChartData" };

            for (int tabIndex = 0; tabIndex < captions.Length; tabIndex++)
            {
                string caption = captions[tabIndex];
                string iconKey = icons[tabIndex];

                // Create nav-bar panel
                C1NavBarPanel panel = new C1NavBarPanel()
                {
                    Button = { PanelHeader = caption, Text = caption}
                };
                panel.Button.Image = imageList32.Images[iconKey];
                panel.Button.SmallImage = imageList16.Images[iconKey];
                c1NavBar1.Controls.Add(panel);

                // Create TreeView
                ChartTreeView ltv = new ChartTreeView() {Dock = DockStyle.Fill};
                panel.Controls.Add(ltv);
                _ltvs.Add(ltv);
                ltv.ImageList = imageList16;
                ltv.ItemHeight = 24;
                // The General tab gets two nodes for its two pages; every other tab gets four
                // nodes, in the same order as its General, category groups, series groups and
                // series values pages.
                if (caption == "General")
                {
                    ltv.Nodes.Add("Data Source").ImageKey = "General";
                    ltv.Nodes.Add("Create Simple Charts").ImageKey = "General";
                }
                else
                {
                    ltv.Nodes.Add("General").ImageKey = "General";
                    var node = ltv.Nodes.Add("Category Groups");
                    node.ImageKey = node.SelectedImageKey = CategoryGroupsTag;
                    node = ltv.Nodes.Add("Series Groups");
                    node.ImageKey = node.SelectedImageKey = SeriesGroupsTag;
                    node = ltv.Nodes.Add("Series Values");
                    node.ImageKey = node.SelectedImageKey = "Values";
                }
                // ShowEditor(int) opens this node when the tab is selected.
                ltv.DefaultNode = 0;
                ltv.AfterSelect += ltv_AfterSelect;
            }
            // Set before SelectedPanelChanged is hooked at the end of this method, so it cannot
            // call ShowEditor while _pages is still null.
            this.c1NavBar1.SelectedButtonIndex = 0;

            // Create Editors
            // ---------------------------------------------
            _pages = new List<ChartPageBase[]>
                {
                    new ChartPageBase[]{new ChartFieldDataGeneralPage(), new ChartGeneralSimple2DPage()},
                    new ChartPageBase[]{new ChartDataGeneralPage(0), new ChartDataGroupsPage(0, true), new ChartDataGroupsPage(0,false), new ChartDataSeriesPage(0)},
                    new ChartPageBase[]{new ChartDataGeneralPage(1), new ChartDataGroupsPage(1, true), new ChartDataGroupsPage(1,false), new ChartDataSeriesPage(1)},
                    new ChartPageBase[]{new ChartDataGeneralPage(2), new ChartDataGroupsPage(2, true), new ChartDataGroupsPage(2,false), new ChartDataSeriesPage(2)},
                };

            // Keeps the tallest preferred page height, so the minimum form size fits whichever
            // page is shown.
            int height = 0;
            foreach (var items in _pages)
            {
                foreach (ChartPageBase item in items)
                {
                    item.Dock = DockStyle.Fill;
                    panelEditorsContainer.Controls.Add(item);
                    height = Math.Max(height, item.GetPreferredSize(System.Drawing.Size.Empty).Height);
                }
            }

            // The difference between window and client size is the border and caption, so adding
            // it turns a client-area minimum into a window minimum; with a 200-pixel nav bar the
            // client area is at least 600 wide.
            var extraSize = this.Size - this.ClientSize;
            this.MinimumSize = new System.Drawing.Size(c1NavBar1.Width + 400,
                height + panelCommandContainer.Height) + extraSize;

            c1NavBar1.SelectedPanelChanged += c1NavBar1_SelectedPanelChanged;

        }

        public void Init(ChartField field, FlexDesignerHostServices hostServices)
        {
            var themeService = hostServices.GetThemeService();
            if (themeService != null)
                C1ThemeController.ApplyThemeToControlTree(this, themeService.CachedTheme);

            // Pages edit only _fieldSample; ParentReport is set on it so the copy refers to the
            // same report as the field.
            _field = field;
            _fieldSample = new ChartField();
            _fieldSample.AssignFrom(_field, true);
            _fieldSample.ParentReport = _field.ParentReport;

            // Lookups that miss this container go on to hostServices, so pages see host services
            // plus the notifier and color generator.
            var serviceContainer = new ServiceContainer(hostServices);
            var handler = new FieldChangeNotifier(_fieldSample);
            serviceContainer.AddService(typeof(DesignerService), handler);
            serviceContainer.AddService(typeof(ColorGenerator),
                new ColorGenerator(_fieldSample.ColorGeneration, _field.ParentReport.ActualCulture, _fieldSample.DataColor, _fieldSample.Palette));

            foreach (var items in _pages)
            {
                foreach (ChartPageBase item in items)
                {
                    // Every page gets the same container, so they share one notifier and one color
                    // generator.
                    item.Init(serviceContainer);
                }
            }
            ShowEditor(0);
            // Subscribed last, after every page has its services and the first page is shown.
            handler.ValueChanged += OnValueChanged;
        }

        private void ltv_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // The current tab and the clicked node index pick the page.
            ShowEditor(this.c1NavBar1.SelectedButtonIndex, e.Node.Index);
        }

        private void c1NavBar1_SelectedPanelChanged(object sender, EventArgs e)
        {
            ShowEditor(this.c1NavBar1.SelectedButtonIndex);
        }

        private void ShowEditor(int navIndex)
        {
            var ltv = _ltvs[navIndex];
            // A DefaultNode of -1 falls back to the first node.
            if (ltv.DefaultNode == -1)
            {
                ltv.DefaultNode = 0;
            }
            ShowEditor(this.c1NavBar1.SelectedButtonIndex, ltv.DefaultNode);
        }

        private void ShowEditor(int navIndex, int listIndex)
        {
            // All pages fill the same container, so all are hidden before the chosen one is shown.
            foreach (Control c in panelEditorsContainer.Controls) c.Visible = false;
            ChartPageBase page = _pages[navIndex][listIndex];
            // The page is refreshed with refreshData set before it becomes visible.
            page.RefreshUI(true);
            page.Visible = true;
            _activePage = page;
        }

        private void OnValueChanged(object sender, EventArgs e)
        {
            panelPreview.Invalidate();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // The sample is copied back between BeginUpdate and EndUpdate, so the field takes all
            // changes as one update.
            _field.BeginUpdate();
            _field.AssignFrom(_fieldSample);
            _field.EndUpdate(true);
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnPreviewResize_Click(object sender, EventArgs e)
        {
            UpdatePreviewSize();
        }

        private void UpdatePreviewSize()
        {
            // Switches the preview between filling the form and its small bottom-left slot under
            // the nav bar; image 0 is the maximize icon and image 1 the restore icon.
            if (panelPreview.Dock == DockStyle.Fill)
            {
                panelPreview.Dock = DockStyle.None;
                panelPreview.Top = c1NavBar1.Bottom;
                panelPreview.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
                btnPreviewResize.ImageIndex = 0;
            }
            else
            {
                panelPreview.Dock = DockStyle.Fill;
                btnPreviewResize.ImageIndex = 1;
            }

        }

        private void panelPreview_Paint(object sender, PaintEventArgs e)
        {
            // Converts pixels to twips at 1440 per inch; a 200-pixel-wide panel at 96 DPI gives
            // 3000 twips.
            double width = panelPreview.Width * 1440.0 / e.Graphics.DpiX;
            double height = panelPreview.Height * 1440.0 / e.Graphics.DpiY;
            Image img = ChartRenderer.RenderDesignTimeImage(_fieldSample, width, height);
            // The image is drawn at its own size from the panel's top-left corner.
            e.Graphics.DrawImageUnscaled(img, Point.Empty);
        }

    }
}
