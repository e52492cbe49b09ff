// Editing with the mouse: moving (with snapping), Ctrl+drag copies, resizing fields and bands,
// drawing a new field.
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.FlexReport;
using Xunit;
using static FlexReport.Tests.Host;

namespace FlexReport.Tests
{
    /// <summary>
    /// Drives the designer with simulated drags and clicks, then checks the field and band sizes in
    /// twips that the drags produce.
    /// </summary>
    public class MouseEditTests
    {
        /// <summary>
        /// Finds the single toolbox item that has the given text.
        /// </summary>
        static ToolStripItem Tool(ToolStrip toolbox, string text) => toolbox.Items.Cast<ToolStripItem>().Single(i => i.Text == text);

        [Fact]
        public void DraggingMovesTheFieldAndSnapsToOtherFields()
        {
            using (var h = new Host())
            {
                // Counts ValuesChanged so the test can check that each drag raises it exactly
                // once.
                int changes = 0;
                h.D.ValuesChanged += (s, e) => changes++;
                // PriceLabel goes down 40 px (600 twips); NameLabel dragged 38 px snaps to its top.
                var r = h.Rect("PriceLabel");
                h.Drag(new Point(r.X + 12, r.Y + 2), new Point(r.X + 12, r.Y + 42));
                // PriceLabel's top starts at 100, so 100 + 600 gives 700. The precision argument
                // of 0 rounds before comparing.
                Assert.Equal(700, h.Field("PriceLabel").Top, 0);
                r = h.Rect("NameLabel");
                // NameLabel is dragged 2 px less than PriceLabel was, and snapping still puts its
                // top at 700.
                h.Drag(new Point(r.X + 12, r.Y + 2), new Point(r.X + 12, r.Y + 40));
                Assert.Equal(700, h.Field("NameLabel").Top, 0);
                Assert.Equal(2, changes);
                // The release after a drag is no click: no in-place editing starts.
                Assert.False(h.D.IsInplaceEditing);
            }
        }

        [Fact]
        public void CtrlDragCopiesTheSelectedField()
        {
            using (var h = new Host())
            {
                var r = h.Rect("Price");
                int count = h.Report.Fields.Count;
                // Ctrl is held in the keyboard state table that Control.ModifierKeys reads, and
                // released straight after the drag. Dispose also releases it.
                Ctrl(true);
                h.Drag(new Point(r.X + 12, r.Y + 2), new Point(r.X + 12, r.Y + 42));
                Ctrl(false);
                // The copy is the last field in the detail subsection. Price stays at top 100, the
                // copy lands about 600 twips lower, and only the copy is selected.
                var copy = h.Report.Sections[SectionTypeEnum.Detail].SubSections[0].Fields.Last();
                Assert.Equal(count + 1, h.Report.Fields.Count);
                Assert.Equal(100, h.Field("Price").Top);
                Assert.NotEqual("Price", copy.Name);
                Assert.InRange(copy.Top, 600, 800);
                Assert.Equal(new[] { copy.Name }, h.Selected);
            }
        }

        [Fact]
        public void HandlesResizeFieldsAndBandEdgesResizeBands()
        {
            using (var h = new Host())
            {
                var r = h.Rect("Price");
                // The bottom-right handle moves 30 px right and 20 px down. At 15 twips per pixel
                // that adds 450 and 300, so a width of 1400 becomes 1850 and a height of 300
                // becomes 600, each allowed 120 twips of snap.
                h.Drag(new Point(r.Right, r.Bottom), new Point(r.Right + 30, r.Bottom + 20));
                // 30 and 20 px more, give or take a snap.
                Assert.InRange(h.Field("Price").Width, 1850 - 120, 1850 + 120);
                Assert.InRange(h.Field("Price").Height, 600 - 120, 600 + 120);
                var detail = h.Report.Sections[SectionTypeEnum.Detail].SubSections[0];
                h.D.SelectSubSection(detail, true, true);
                var band = h.D.PrimarySelectionToClient();
                // The band's bottom edge is grabbed 1 px inside it and pulled 30 px, or 450 twips,
                // down. That makes the detail height about 1890.
                h.Drag(new Point(band.X + 300, band.Bottom - 1), new Point(band.X + 300, band.Bottom + 29));
                Assert.InRange(detail.Height, 1890 - 120, 1890 + 120);
            }
        }

        [Fact]
        public void DrawingANewFieldLetsTheHostCreateIt()
        {
            using (var h = new Host())
            {
                CreateFieldEventArgs args = null;
                h.D.CreateField += (s, e) => args = e;
                // The toolbox is the ToolStrip docked on the form's left.
                var toolbox = h.Form.Controls.OfType<ToolStrip>().Single(t => t.Dock == DockStyle.Left);
                Tool(toolbox, "Text").PerformClick();
                var r = h.Rect("Discontinued");
                h.D.SelectNone();
                // The drawn box starts 40 px right of Discontinued at its top and spans 100 by 30
                // px. CreateField reports the GroupHeader1 subsection and a width of 1500 twips.
                h.Drag(new Point(r.Right + 40, r.Top), new Point(r.Right + 140, r.Top + 30));
                Assert.Same(h.Report.Sections[SectionTypeEnum.GroupHeader1].SubSections[0], args.SubSection);
                Assert.Equal(100 * 15, args.FieldBounds.Width, 0);
                var f = (TextField)args.SubSection.Fields.Last();
                // The created field is the last in that subsection, sits at the reported left, and
                // is the only selected field.
                Assert.Equal(args.FieldBounds.X, f.Left);
                Assert.Equal(new[] { f.Name }, h.Selected);
                // Escape while drawing drops the field being drawn.
                int count = h.Report.Fields.Count;
                Tool(toolbox, "Shape").PerformClick();
                h.Mouse("Move", new Point(r.Right + 40, r.Bottom + 20), MouseButtons.None);
                h.Mouse("Down", new Point(r.Right + 40, r.Bottom + 20));
                h.Mouse("Move", new Point(r.Right + 90, r.Bottom + 40));
                h.Key(Keys.Escape);
                // Both the report's fields and the bands' items are counted, so no drawn item is
                // left behind in a band.
                Assert.Equal(count, h.Report.Fields.Count);
                Assert.Equal(count, h.D.Bands.Sum(b => b.Items.Count));
            }
        }
    }
}
