// Editing in place, tooltips, context menus and double-click, as the host joins them.
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.FlexReport;
using Xunit;
using static FlexReport.Tests.Host;

namespace FlexReport.Tests
{
    /// <summary>
    /// Each test opens a fresh Host and drives in-place editing, tooltips, context menus and
    /// double-click through its simulated input.
    /// </summary>
    public class EditTests
    {
        /// <summary>
        /// Reads the first item of the form's single status strip, where the go-to-subreport action
        /// reports what it did.
        /// </summary>
        static string Status(Host h) => h.Form.Controls.OfType<StatusStrip>().Single().Items[0].Text;

        [Fact]
        public void F2ClickOrTypingEditsTheSelectedFieldsText()
        {
            using (var h = new Host())
            {
                // Rect also selects PriceLabel. F2 therefore acts on it, and the later click lands
                // on a field that is already selected.
                var r = h.Rect("PriceLabel");
                h.Key(Keys.F2);
                Assert.Equal("Price", h.D.ActiveInplaceEditor.Text);
                h.D.ActiveInplaceEditor.Text = "Preis";
                // Ending with false keeps the edit, so the label's text becomes Preis.
                h.D.EndInplaceEditing(false);
                Assert.Equal("Preis", (string)((TextField)h.Field("PriceLabel")).Text);
                // A click on the selected field edits it; a typed character replaces the text.
                h.Click(Center(r));
                Assert.Equal("Preis", h.D.ActiveInplaceEditor.Text);
                h.D.EndInplaceEditing(true);
                h.Type('\u001a');
                Assert.False(h.D.IsInplaceEditing);
                h.Type('E');
                Assert.Equal("E", h.D.ActiveInplaceEditor.Text);
                h.D.EndInplaceEditing(false);
                // One undo takes back the typed E and restores Preis, so the typed edit and the
                // earlier F2 edit are separate steps.
                h.D.UndoUndo();
                Assert.Equal("Preis", (string)((TextField)h.Field("PriceLabel")).Text);
            }
        }

        [Fact]
        public void ParagraphIsEditedInItsOwnEditor()
        {
            using (var h = new Host())
            {
                var r = h.Rect("Description");
                // Rect left Description selected, so this click opens the paragraph editor, which
                // is a TextBoxBase.
                h.Click(Center(r));
                Assert.True(h.D.IsInplaceParagraphEditing);
                ((TextBoxBase)h.D.ActiveInplaceEditor).AppendText(" today");
                h.D.EndInplaceEditing(false);
                var p = (ParagraphField)h.Field("Description");
                // The appended text lands in the last ParagraphText run. After undo, the second
                // run's expression is ProductName again.
                Assert.EndsWith(" today", (string)((ParagraphText)p.Content.Last()).Text);
                h.D.UndoUndo();
                Assert.Equal("ProductName", ((ParagraphText)((ParagraphField)h.Field("Description")).Content[1]).Text.Expression);
            }
        }

        [Fact]
        public void AnExpressionInsertedWhileEditingAParagraphLandsInIt()
        {
            using (var h = new Host())
            {
                // Rect is called here only to select Description, so that F2 opens its paragraph
                // editor.
                h.Rect("Description");
                h.Key(Keys.F2);
                var editor = h.D.ActiveInplaceEditor;
                // OnNext arms a timer before the dialog exists. When the next new form opens, the
                // timer types the expression into its only text box and clicks its only button.
                OnNext<Form>(f =>
                {
                    f.Controls.OfType<TextBox>().Single().Text = "UnitPrice*2";
                    f.Controls.OfType<Button>().Single().PerformClick();
                });
                // Ctrl+N is sent to the paragraph editor itself, not to the designer as Host.Key
                // would send it. The dialog it opens gets the answer armed above.
                typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(editor, new object[] { new KeyEventArgs(Keys.Control | Keys.N) });
                h.D.EndInplaceEditing(false);
                var p = (ParagraphField)h.Field("Description");
                // The text runs are joined before the check, so it passes whether the expression
                // became its own run or sits inside another.
                Assert.Contains("UnitPrice*2", string.Concat(p.Content.OfType<ParagraphText>().Select(t => (string)t.Text)));
            }
        }

        [Fact]
        public void HoveringShowsTooltipsThroughTheHostsService()
        {
            using (var h = new Host())
            {
                var tips = h.D.HostServices.GetTooltipService();
                var p = Center(h.Rect("Price"));
                h.D.SelectNone();
                // With nothing selected, the point is hovered twice before the tooltip is read.
                // Its text names the field in bold markup.
                h.Mouse("Move", p, MouseButtons.None);
                h.Mouse("Move", p, MouseButtons.None);
                Assert.Contains("Name: <b>Price</b>", tips.GetToolTip(h.D));
                // Thirty pixels up, above Price, the first move leaves no tooltip, and the second
                // shows one naming the Detail band.
                p.Y -= 30;
                h.Mouse("Move", p, MouseButtons.None);
                Assert.Null(tips.GetToolTip(h.D));
                h.Mouse("Move", p, MouseButtons.None);
                Assert.Contains("Detail", tips.GetToolTip(h.D));
            }
        }

        [Fact]
        public void ContextMenusOfEachKindRunTheirCommands()
        {
            using (var h = new Host())
            {
                // Makes the field the only selection and returns the texts of its context actions,
                // or null when the designer offers none.
                string[] Menu(string field)
                {
                    h.D.SelectField(h.Field(field), true, true);
                    return h.D.GetContextActions()?.Items.Select(c => c.Text).ToArray();
                }
                // Price, Discontinued and Code get only the expression action. The paragraph,
                // picture and chart fields each get their own actions.
                Assert.Equal(new[] { "Edit Expression..." }, Menu("Price"));
                Assert.Equal(new[] { "Edit Expression..." }, Menu("Discontinued"));
                Assert.Equal(new[] { "Edit Expression..." }, Menu("Code"));
                Assert.Equal(new[] { "Edit Text (F2)" }, Menu("Description"));
                Assert.Equal(new[] { "Edit Picture...", "Clear Picture" }, Menu("Logo"));
                Assert.Equal(new[] { "Chart Data Source...", "Chart Properties...", "Chart Visual Effects..." }, Menu("PriceChart"));
                // Mark gets no actions at all. Suppliers gets two, and it stays selected, so the
                // second action below goes to its subreport.
                Assert.Null(Menu("Mark"));
                Assert.Equal(2, Menu("Suppliers").Length);
                h.D.GetContextActions().Items[1].Invoke();
                Assert.Equal("Go to subreport Suppliers", Status(h));
                // The band's menu: collapse it.
                h.D.SelectSubSection(h.Report.Sections[SectionTypeEnum.Detail].SubSections[0], true, true);
                h.D.GetContextActions().Items.Single(c => c.Text == "Collapse").Invoke();
                // Band 3 is the Detail band, the fourth in the order Header, PageHeader,
                // GroupHeader1, Detail.
                Assert.True(h.D.Bands[3].IsCollapsed);
            }
        }

        [Fact]
        public void EditExpressionOpensTheHostsScriptEditor()
        {
            using (var h = new Host())
            {
                // The dialog's answer is armed before the first action, Edit Expression, opens it.
                // Its change is then undone in a single step.
                h.D.SelectField(h.Field("Price"), true, true);
                OnNext<Form>(f =>
                {
                    f.Controls.OfType<TextBox>().Single().Text = "UnitPrice * 2";
                    f.Controls.OfType<Button>().Single().PerformClick();
                });
                h.D.GetContextActions().Items[0].Invoke();
                Assert.Equal("UnitPrice * 2", ((TextField)h.Field("Price")).Text.Expression);
                h.D.UndoUndo();
                Assert.Equal("UnitPrice", ((TextField)h.Field("Price")).Text.Expression);
            }
        }

        [Fact]
        public void AnUndoKeepsTheSubreport()
        {
            using (var h = new Host())
            {
                h.D.SelectField(h.Field("PageNo"), true, true);
                // After a font change and its undo, the Suppliers field must still hold its
                // subreport by name, and the go-to action must still work.
                h.D.DoSetFontStyle(true, null, null);
                h.Key(Keys.Control | Keys.Z);
                Assert.Equal("Suppliers", ((SubreportField)h.Field("Suppliers")).Subreport?.ReportName);
                h.D.SelectField(h.Field("Suppliers"), true, true);
                h.D.GetContextActions().Items[1].Invoke();
                Assert.Equal("Go to subreport Suppliers", Status(h));
            }
        }

        [Fact]
        public void DoubleClickGoesToTheSubreport()
        {
            using (var h = new Host())
            {
                h.D.SelectField(h.Field("Suppliers"), true, true);
                // Raising OnDoubleClick on the selected subreport field has the same effect as its
                // context action.
                h.Raise("OnDoubleClick");
                Assert.Equal("Go to subreport Suppliers", Status(h));
            }
        }
    }
}
