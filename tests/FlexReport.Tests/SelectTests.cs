// Selecting: by click, by rubber band and by the navigation calls.
using System.Drawing;
using System.Linq;
using C1.Win.FlexReport;
using Xunit;
using static FlexReport.Tests.Host;

namespace FlexReport.Tests
{
    /// <summary>
    /// Each test checks the selection with Host.Selected, which lists the names of the selected
    /// fields.
    /// </summary>
    public class SelectTests
    {
        [Fact]
        public void ClickSelectsFieldBandOrNothing()
        {
            using (var h = new Host())
            {
                var price = h.Rect("Price");
                h.D.SelectNone();
                h.Click(Center(price));
                Assert.Equal(new[] { "Price" }, h.Selected);
                // A point at x 400, 10 px above Price, is in the Detail band but on no field. The
                // click empties the selection and Detail stays current.
                h.Click(new Point(400, price.Top - 10));
                Assert.Empty(h.Selected);
                Assert.Equal(SectionTypeEnum.Detail, h.D.GetCurrentSection().Type);
                // A click near the control's top-left corner leaves no current section.
                h.Click(new Point(5, 5));
                Assert.Null(h.D.GetCurrentSection());
            }
        }

        [Fact]
        public void RubberBandSelectsTheFieldsItTouches()
        {
            using (var h = new Host())
            {
                var price = h.Rect("Price");
                h.D.SelectNone();
                // The drag runs from below and left of Price up to 5 px inside its bottom-right
                // corner. The names are sorted because the selection's order is not checked.
                h.Drag(new Point(600, price.Bottom + 40), new Point(price.Right - 5, price.Bottom - 5));
                Assert.Equal(new[] { "Code", "Mark", "Price" }, h.Selected.OrderBy(n => n));
            }
        }

        [Fact]
        public void NavigationCallsStepThroughTheReport()
        {
            using (var h = new Host())
            {
                h.D.SelectField(h.Field("Price"), true, true);
                // SelectNext returns true when it moves. The default direction goes on to Code,
                // and false goes back to Price.
                Assert.True(h.D.SelectNext());
                Assert.Equal(new[] { "Code" }, h.Selected);
                h.D.SelectNext(false);
                Assert.Equal(new[] { "Price" }, h.Selected);
                // Select all takes the band's fields, and once more the whole report's.
                h.D.SelectAllFields();
                // The Detail band holds four fields.
                Assert.Equal(4, h.Selected.Count());
                h.D.SelectAllFields();
                Assert.Equal(h.Report.Fields.Count, h.Selected.Count());
                h.D.SelectFirst();
                // SelectFirst and SelectLast land on the first and last bands, Header and Footer.
                Assert.Equal(SectionTypeEnum.Header, h.D.GetCurrentSection().Type);
                h.D.SelectLast();
                Assert.Equal(SectionTypeEnum.Footer, h.D.GetCurrentSection().Type);
                h.D.SelectSection(h.Report.Sections[SectionTypeEnum.PageFooter], true, true);
                Assert.Equal(SectionTypeEnum.PageFooter, h.D.GetCurrentSection().Type);
                Assert.True(h.D.SelectSubSection(h.Report.Sections[SectionTypeEnum.Header].SubSections[0], true, true));
                Assert.Equal(SectionTypeEnum.Header, h.D.GetCurrentSection().Type);
            }
        }

        [Fact]
        public void EscapeWidensTheSelectionStepByStep()
        {
            using (var h = new Host())
            {
                h.D.SelectField(h.Field("Price"), true, true);
                h.D.SelectField(h.Field("Code"), false, false);
                h.Key(System.Windows.Forms.Keys.Escape);
                // Escape with two fields selected keeps only the primary one, Price. Each DoEscape
                // then widens one step: to the band, then to no selection with Detail still
                // current, then to no current section.
                Assert.Equal(new[] { "Price" }, h.Selected);
                h.D.DoEscape();
                Assert.True(h.D.Selection.PrimarySelection.IsBand);
                h.D.DoEscape();
                Assert.Equal(0, h.D.Selection.SelectedCount);
                Assert.Equal(SectionTypeEnum.Detail, h.D.GetCurrentSection().Type);
                h.D.DoEscape();
                Assert.Null(h.D.GetCurrentSection());
            }
        }
    }
}
