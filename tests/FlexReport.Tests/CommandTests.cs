// The host's commands on the selection: layout, format, subsections, delete, clipboard, undo.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.C1Document;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using Xunit;

namespace FlexReport.Tests
{
    /// <summary>
    /// Each test builds its own Host inside a using block, so it starts from an unchanged copy of
    /// the example's sample report and leaves nothing selected, changed or held down for the next
    /// test.
    /// </summary>
    public class CommandTests
    {
        /// <summary>
        /// Clears the selection and then adds each named field without dropping the ones before it.
        /// The last argument is true only for the first name, and the tests treat that field as the
        /// reference the layout commands follow.
        /// </summary>
        static void Select(Host h, params string[] names)
        {
            h.D.SelectNone();
            foreach (var n in names) h.D.SelectField(h.Field(n), false, n == names[0]);
        }

        [Fact]
        public void AlignSizeSpaceAndZOrderFollowTheFirstSelectedField()
        {
            using (var h = new Host())
            {
                // Price is the reference field. After AlignTop, Code and Mark take its top of 100.
                // After HeightToTallest, all three are 600 high, the tallest height among them.
                Select(h, "Price", "Code", "Mark");
                h.D.DoAlignSelectedFields(FieldAlignOperation.AlignTop);
                Assert.True(new[] { "Code", "Mark" }.All(n => h.Field(n).Top == 100));
                h.D.DoAlignSelectedFields(FieldAlignOperation.HeightToTallest);
                Assert.True(new[] { "Price", "Code", "Mark" }.All(n => h.Field(n).Height == 600));
                h.D.DoAlignSelectedFields(FieldAlignOperation.EqualHorizontalSpacing);
                // Equal horizontal spacing makes the gap from Price to Code the same as the gap
                // from Code to Mark. The precision argument of 0 rounds both gaps to whole numbers
                // before comparing them.
                Assert.Equal(h.Field("Code").Left - h.Field("Price").Right, h.Field("Mark").Left - h.Field("Code").Right, 0);
                Select(h, "Description");
                // BringToFront moves Description to the end of its subsection's Fields collection,
                // which is the place the assertion reads.
                h.D.DoAlignSelectedFields(FieldAlignOperation.BringToFront);
                Assert.Equal("Description", h.Report.Sections[SectionTypeEnum.Detail].SubSections[0].Fields.Last().Name);
                // One step undoes one operation.
                h.D.UndoUndo();
                // The three undos take back BringToFront, the equal spacing and HeightToTallest,
                // in that order. Price returns to its height of 300. AlignTop is not undone, so
                // Code stays at top 100.
                h.D.UndoUndo();
                h.D.UndoUndo();
                Assert.Equal(300, h.Field("Price").Height);
                Assert.Equal(100, h.Field("Code").Top);
            }
        }

        [Fact]
        public void FormatCommandsSetAndReadTheSelection()
        {
            using (var h = new Host())
            {
                // Price and PageNo are selected together, so each setter writes to both fields and
                // each getter reads the value they share.
                Select(h, "Price", "PageNo");
                h.D.DoSetFontName("Courier New");
                h.D.DoSetFontSize(14, true);
                // Italic is passed as null, and the read below gives false for it rather than
                // null, so both fields still agree on it.
                h.D.DoSetFontStyle(true, null, true);
                h.D.DoSetForeColor(Color.Red);
                // The assertion below expects RightTop on Price, so with these two flags only the
                // horizontal part of RightBottom takes effect.
                h.D.DoSetTextAlign(FieldAlignEnum.RightBottom, true, false);
                h.D.DoSetBackground(new C1SolidBrush(Color.Yellow), true);
                // The border is first set whole (width 20, solid), then its colour and width are
                // changed one at a time. The reads expect the later values, Blue and 40, with the
                // dash style kept from the first call.
                h.D.DoSetBorder(new Border(20, Color.Black, DashStyle.Solid));
                h.D.DoSetBorderColor(Color.Blue);
                h.D.DoSetBorderWidth(40);
                Assert.Equal("Courier New", h.D.GetFontName());
                Assert.Equal(14f, h.D.GetFontSize());
                h.D.GetFontStyle(out var bold, out var italic, out var underline);
                Assert.Equal(new bool?[] { true, false, true }, new[] { bold, italic, underline });
                Assert.Equal(Color.Red, h.D.GetForeColor());
                Assert.Equal(FieldAlignEnum.RightTop, ((TextField)h.Field("Price")).Align);
                Assert.Equal(Color.Yellow, ((C1SolidBrush)h.D.GetBackground()).Color);
                Assert.Equal(Color.Blue, h.D.GetBorderColor());
                Assert.Equal(40, h.D.GetBorderWidth());
                Assert.Equal(DashStyle.Solid, h.D.GetBorderStyle());
                // Mixed values read as none.
                Select(h, "Price", "Description");
                // Price and Description have different font names, so the getter returns null
                // instead of either name.
                Assert.Null(h.D.GetFontName());
            }
        }

        [Fact]
        public void SubsectionsAreAddedMovedAndDeleted()
        {
            using (var h = new Host())
            {
                var detail = h.Report.Sections[SectionTypeEnum.Detail];
                h.D.SelectSubSection(detail.SubSections[0], true, true);
                // At the start the detail section has a single subsection, and that one cannot be
                // deleted.
                Assert.False(h.D.CanDeleteSubSection);
                // Adding a subsection 720 high gives the detail section two subsections and the
                // designer one more band: 7 bands become 8, one per subsection.
                h.D.DoAddSubSection(720);
                Assert.Equal(2, detail.SubSections.Count);
                Assert.Equal(8, h.D.Bands.Count);
                var first = detail.SubSections[0];
                h.D.SelectSubSection(first, true, true);
                // At index 0 the subsection cannot move with false. DoMoveSubSection(true) moves
                // it one place to index 1, where the same object is then found.
                Assert.False(h.D.CanMoveSubSection(false));
                h.D.DoMoveSubSection(true);
                Assert.Same(first, detail.SubSections[1]);
                h.D.SelectSubSection(detail.SubSections[0], true, true);
                // Deleting the added subsection, now at index 0, leaves only the original one and
                // brings the band count back to 7.
                h.D.DoDeleteSubSection();
                Assert.Equal(new[] { first }, detail.SubSections);
                Assert.Equal(7, h.D.Bands.Count);
                // The footer's only subsection stays and keeps the selection when a band before it goes.
                h.D.SelectSubSection(first, true, true);
                h.D.DoAddSubSection(720);
                // The footer's subsection becomes the primary selection. The new detail subsection
                // is then added with false, false, so the Delete key below acts on both.
                h.D.SelectSubSection(h.Report.Sections[SectionTypeEnum.Footer].SubSections[0], true, true);
                h.D.SelectSubSection(detail.SubSections[1], false, false);
                // The key goes through the designer's OnKeyDown, the same path a real key press
                // takes.
                h.Key(Keys.Delete);
                Assert.Equal(new[] { first }, detail.SubSections);
                Assert.Equal(SectionTypeEnum.Footer, h.D.GetCurrentSection().Type);
            }
        }

        [Fact]
        public void DeleteKeyRemovesTheSelectedFields()
        {
            using (var h = new Host())
            {
                // With both fields selected, Delete removes them from the report's Fields, so
                // looking them up by name gives null. The current section stays Detail.
                Select(h, "Price", "Code");
                h.Key(Keys.Delete);
                Assert.Null(h.Field("Price"));
                Assert.Null(h.Field("Code"));
                Assert.Equal(SectionTypeEnum.Detail, h.D.GetCurrentSection().Type);
                // A single Ctrl+Z brings Code back.
                h.Key(Keys.Control | Keys.Z);
                Assert.NotNull(h.Field("Code"));
            }
        }

        [Fact]
        public void CutCopyAndPasteFieldsThroughTheClipboard()
        {
            using (var h = new Host())
            {
                // Emptying the clipboard means the first paste finds nothing: the field count
                // stays the same and no undo step is recorded.
                Clipboard.Clear();
                Select(h, "Price");
                int count = h.Report.Fields.Count;
                h.Key(Keys.Control | Keys.V);
                Assert.Equal(count, h.Report.Fields.Count);
                Assert.False(h.D.CanUndo);
                h.Key(Keys.Control | Keys.C);
                // After Ctrl+C on Price, the page footer's subsection becomes the paste target.
                // The pasted field is the last in its Fields, gets a name other than Price, and
                // keeps the UnitPrice expression.
                h.D.SelectSubSection(h.Report.Sections[SectionTypeEnum.PageFooter].SubSections[0], true, true);
                h.Key(Keys.Control | Keys.V);
                var pasted = h.Report.Sections[SectionTypeEnum.PageFooter].SubSections[0].Fields.Last();
                Assert.NotEqual("Price", pasted.Name);
                Assert.Equal("UnitPrice", ((TextField)pasted).Text.Expression);
                Select(h, "Code");
                // Cut removes Code from the report. Pasting with Mark selected brings it back
                // under its old name, in the detail section.
                h.Key(Keys.Control | Keys.X);
                Assert.Null(h.Field("Code"));
                Select(h, "Mark");
                h.Key(Keys.Control | Keys.V);
                Assert.Equal("Detail", h.Field("Code")?.SubSection.ParentSection.Name);
            }
        }

        [Fact]
        public void UndoAndRedoWalkTheHistory()
        {
            using (var h = new Host())
            {
                // Nothing to undo or redo: nothing happens.
                Assert.False(h.D.CanUndo);
                // With an empty history, Ctrl+Z and Ctrl+Y change nothing, and Price stays at left
                // 2600.
                h.Key(Keys.Control | Keys.Z);
                h.Key(Keys.Control | Keys.Y);
                Assert.Equal(2600, h.Field("Price").Left);
                Select(h, "Price");
                h.D.DoSetFontName("Courier New");
                h.D.DoSetFontSize(20, true);
                // The first undo takes back the size, giving the sample's 10. The second takes
                // back the name, giving Arial. One redo restores Courier New, and the size step
                // can still be redone.
                h.Key(Keys.Control | Keys.Z);
                Assert.Equal(10f, h.D.GetFontSize());
                h.Key(Keys.Control | Keys.Z);
                Assert.Equal("Arial", h.D.GetFontName());
                h.Key(Keys.Control | Keys.Y);
                Assert.Equal("Courier New", h.D.GetFontName());
                Assert.True(h.D.CanRedo);
                // With the history full (40 steps), undo still takes back the last change.
                for (float size = 11; size <= 51; size++)
                    h.D.DoSetFontSize(size, true);
                // The loop makes 41 size changes, from 11 through 51. One undo gives 50, the value
                // before the last change.
                h.Key(Keys.Control | Keys.Z);
                Assert.Equal(50f, h.D.GetFontSize());
            }
        }

        [Fact]
        public void SavedUndoStatesMustComeInPairs()
        {
            using (var h = new Host())
            {
                // A second saved state while one is still open throws. After the first is
                // discarded, pushing it throws too, and nothing reaches the undo history.
                var state = h.D.Undo_CreateSavedState();
                Assert.Throws<InvalidOperationException>(() => h.D.Undo_CreateSavedState());
                h.D.Undo_DiscardSavedState(state);
                Assert.Throws<InvalidOperationException>(() => h.D.Undo_PushSavedState(state));
                Assert.False(h.D.CanUndo);
            }
        }

        [Fact]
        public void ClearingTheReportTellsTheHost()
        {
            using (var h = new Host())
            {
                int changes = 0;
                // The count shows that Clear raises ValuesChanged exactly once for the whole
                // report.
                h.D.ValuesChanged += (s, e) => changes++;
                h.Report.Clear();
                Assert.Equal(1, changes);
                // The bands are rebuilt for the cleared report: no band keeps a removed field.
                Assert.Equal(h.Report.Sections.Sum(s => s.SubSections.Count), h.D.Bands.Count);
                // The band count matches the total number of subsections, and every band has zero
                // items.
                Assert.Equal(0, h.D.Bands.Sum(b => b.Items.Count));
            }
        }
    }
}
