// The designer's view: the report as bands with captions and rulers, zoom, scrolling, collapsing
// bands and the grid.
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using Xunit;
using static FlexReport.Tests.Host;

namespace FlexReport.Tests
{
    /// <summary>
    /// Each test checks what the designer shows through hit tests, rendered bitmaps, zoom and
    /// scroll values, and band states.
    /// </summary>
    public class ViewTests
    {
        /// <summary>Colours in an empty piece of the page header's paper.</summary>
        static int PaperColours(Host h)
        {
            // Renders the whole control, then reads the block from x 400 to 549 and y 200 to 249
            // and counts its distinct colours.
            using (var bmp = new Bitmap(h.D.Width, h.D.Height))
            {
                h.D.DrawToBitmap(bmp, new Rectangle(Point.Empty, h.D.Size));
                return (from x in Enumerable.Range(400, 150) from y in Enumerable.Range(200, 50) select bmp.GetPixel(x, y)).Distinct().Count();
            }
        }

        [Fact]
        public void ReportShowsEachSubsectionAsABandWithCaptionAndRulers()
        {
            using (var h = new Host())
            {
                // There is one band per subsection, in the sample's section order. Each band's
                // name is read from the parent section of its layout's subsection.
                Assert.Equal(new[] { "Header", "PageHeader", "GroupHeader1", "Detail", "GroupFooter1", "PageFooter", "Footer" },
                    h.D.Bands.Select(b => b.Layout.Section.ParentSection.Name));
                var r = h.Rect("Price");
                // The field at Price's centre is the Price object itself. Ten pixels above it,
                // HitTest returns true with the Detail section and a null field.
                Assert.Same(h.Field("Price"), h.D.GetFieldAtPoint(Center(r).X, Center(r).Y));
                Assert.True(h.D.HitTest(300, r.Top - 10, out var section, out var sub, out var field, out var x, out var y));
                Assert.Equal(SectionTypeEnum.Detail, section.Type);
                Assert.Null(field);
                // The rulers and side bar take the space left and above the content, and are drawn.
                Assert.True(h.D.ContentRect.Left > 0 && h.D.ContentRect.Top > 0);
                using (var bmp = new Bitmap(h.D.Width, h.D.Height))
                {
                    h.D.DrawToBitmap(bmp, new Rectangle(Point.Empty, h.D.Size));
                    // Samples 300 px along the middle of the ruler strip above the content. More
                    // than two colours means something was drawn over the ruler's background.
                    var ruler = Enumerable.Range(h.D.ContentRect.Left, 300).Select(i => bmp.GetPixel(i, h.D.ContentRect.Top / 2)).Distinct();
                    Assert.True(ruler.Count() > 2);
                }
            }
        }

        [Fact]
        public void ZoomScalesTheViewBetween01And10()
        {
            using (var h = new Host())
            {
                int changed = 0;
                // Each of the three sets raises ZoomFactorChanged, including the two that are
                // clamped.
                h.D.ZoomFactorChanged += (s, e) => changed++;
                var w = h.Rect("Price").Width;
                h.D.ZoomFactor = 2f;
                // At zoom 2, Price's width doubles, give or take 2 px of rounding.
                Assert.InRange(h.Rect("Price").Width, 2 * w - 2, 2 * w + 2);
                // 50 is clamped to 10, and 0.01 to 0.1.
                h.D.ZoomFactor = 50f;
                Assert.Equal(10f, h.D.ZoomFactor);
                h.D.ZoomFactor = 0.01f;
                Assert.Equal(0.1f, h.D.ZoomFactor);
                Assert.Equal(3, changed);
            }
        }

        [Fact]
        public void ScrollBarsAndScrollCallsMoveTheView()
        {
            using (var h = new Host())
            {
                var top = h.Rect("Price").Top;
                // At the top, a small scroll with false returns false. A page scroll with true
                // returns true and moves Price up.
                Assert.False(h.D.ScrollVSmall(false));
                Assert.True(h.D.ScrollVPage(true));
                Assert.True(h.Rect("Price").Top < top);
                // Setting the vertical scroll bar next to the designer back to 0 puts Price back
                // where it started.
                var bar = h.D.Parent.Controls.OfType<VScrollBar>().Single();
                bar.Value = 0;
                Assert.Equal(top, h.Rect("Price").Top);
                h.D.SelectField(h.Field("Suppliers"), true, true);
                // ScrollToSelection scrolls down until Suppliers lies inside the content
                // rectangle.
                h.D.ScrollToSelection();
                Assert.True(h.D.ContentRect.ToRectangle().Contains(h.D.PrimarySelectionToClient()));
                Assert.True(bar.Value > 0);
            }
        }

        [Fact]
        public void CaptionButtonsCollapseAndExpandBands()
        {
            using (var h = new Host())
            {
                var price = Center(h.Rect("Price"));
                var caption = h.Rect("Price").Top - 10;
                // The caption row is 10 px above Price, and the point 28 px in from the content's
                // left edge toggles the Detail band. While it is collapsed, Price's centre hits no
                // field.
                h.Click(new Point(h.D.ContentRect.Left + 28, caption));
                Assert.True(h.D.Bands[3].IsCollapsed);
                Assert.Null(h.D.GetFieldAtPoint(price.X, price.Y));
                h.Click(new Point(h.D.ContentRect.Left + 28, caption));
                Assert.False(h.D.Bands[3].IsCollapsed);
                h.D.CollapseAllBands();
                Assert.True(h.D.Bands.All(b => b.IsCollapsed));
                h.D.ExpandAllBands();
                Assert.Same(h.Field("Price"), h.D.GetFieldAtPoint(price.X, price.Y));
            }
        }

        [Fact]
        public void GridSettingsSnapMovedFieldsToTheGridUnits()
        {
            using (var h = new Host())
            {
                // Only the grid (and the band's edges) pull: the other fields' edges don't.
                UserPrefs.ShowSnappingMarkers = UserPrefs.ShowAlignsToBands = false;
                // UserPrefs is static, so the finally block restores it even when the drag throws,
                // and later tests are unaffected.
                try
                {
                    h.D.GridControl.Units = GridUnits.English;
                    h.D.GridControl.Snap = true;
                    var r = h.Rect("Price");
                    // The drag is 37 by 23 px, 555 by 345 twips. Neither is a multiple of 180, so
                    // the edges land on ticks only through snapping.
                    h.Drag(new Point(r.X + 12, r.Y + 2), new Point(r.X + 12 + 37, r.Y + 2 + 23));
                }
                finally
                {
                    UserPrefs.ShowSnappingMarkers = UserPrefs.ShowAlignsToBands = true;
                }
                // English units tick every 1/8 inch (180 twips): the nearer edge lands on a tick.
                var f = h.Field("Price");
                // Price started at left 2600, which is not a multiple of 180, so the checks rule
                // out a field that did not move.
                Assert.True(f.Left % 180 == 0 || f.Right % 180 == 0);
                Assert.True(f.Top % 180 == 0 || f.Bottom % 180 == 0);
                Assert.NotEqual(2600, f.Left);
                // A hidden grid leaves the empty paper plain.
                Assert.True(PaperColours(h) > 1);
                h.D.GridControl.Visible = false;
                // With the grid hidden, the block shows a single colour.
                Assert.Equal(1, PaperColours(h));
            }
        }

        [Fact]
        public void AFlexChartPreviewsEveryCombinationOfItsCategoryGroups()
        {
            using (var h = new Host())
            {
                // A chart with one series and three category groups is added straight to the
                // detail subsection. UpdateFromReport makes the designer create a band item for
                // it.
                var f = new FlexChartField { Name = "Grouped", Left = 0, Top = 500, Width = 4000, Height = 1200 };
                f.Series.Add(new C1.Win.FlexReport.FlexChart.Series());
                for (int i = 0; i < 3; i++) f.CategoryGroups.Add(new C1.Win.FlexReport.FlexChart.ChartGroup());
                h.Report.Sections[SectionTypeEnum.Detail].SubSections[0].Fields.Add(f);
                h.D.UpdateFromReport();
                // Drawing the view builds the field's preview chart.
                PaperColours(h);
                // Finds the designer of the field's band item and reads its non-public Chart field
                // declared on ChartFieldDesignerBase.
                var item = h.D.Bands.SelectMany(b => b.Items).Single(p => p.Item.Field == f).Item.Designer;
                var chart = (C1.Win.C1Document.FlexChart.Chart)typeof(ChartFieldDesignerBase).GetField("Chart", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(item);
                // 4 top values, then 2 for each deeper group: 16 labels, none repeated.
                Assert.Equal(16, chart.XItems.Distinct().Count());
            }
        }
    }
}
