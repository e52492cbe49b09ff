// The chart field's dialogs from its context menu: the data editor and its pages, the chart
// property and visual-effects dialogs, and the pickers the pages open.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using C1.Win.FlexReport;
using static FlexReport.Tests.Host;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;
using C1.Win.FlexReport.FlexObjectDesigners.Common;
using Xunit;

namespace FlexReport.Tests
{
    /// <summary>
    /// Drives the report chart's context-menu dialogs the way a user would and checks what reaches
    /// the chart afterwards. Each test opens a dialog through Command, which selects the chart
    /// field and runs the named context action; the answer callback is queued with OnNext before
    /// that, works the dialog's controls and closes it. Private controls are reached by field name
    /// through Get, clicks and typing go through the protected mouse handlers and focus changes,
    /// and Edit stands in for a property grid edit. Results are then checked on the chart, and undo
    /// or Cancel is shown to restore its earlier state.
    /// </summary>
    public class ChartDialogTests
    {
        /// <summary>A field of o or of its base classes.</summary>
        static T Get<T>(object o, string name)
        {
            // GetField with NonPublic does not return private fields declared on a base class, so
            // each type up the chain is searched in turn, most derived first.
            for (var t = o.GetType(); t != null; t = t.BaseType)
            {
                var f = t.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
                if (f != null) return (T)f.GetValue(o);
            }
            // Reached only when no type in the chain has the field, so a renamed control fails the
            // test with its name.
            throw new MissingFieldException(o.GetType().Name, name);
        }

        /// <summary>
        /// Every test works on the report field named PriceChart; it is looked up again on each
        /// call, so later reads see whatever object the host holds after an OK or an undo.
        /// </summary>
        static ChartField Chart(Host h) => (ChartField)h.Field("PriceChart");

        /// <summary>
        /// The chart's context command, as the example's menu runs it; answer works the dialog it opens.
        /// An error in the dialog's handlers (Application.ThreadException) fails the test once the dialog is closed.
        /// </summary>
        static void Command(Host h, string text, Action<Form> answer)
        {
            Exception error = null;
            // Only the first exception is kept; later ones, often caused by the first, are
            // dropped.
            ThreadExceptionEventHandler record = (s, e) => error = error ?? e.Exception;
            Application.ThreadException += record;
            try
            {
                // The field must be selected first, because the context actions come from the
                // current selection.
                h.D.SelectField(h.Field("PriceChart"), true, true);
                // The answer is queued before the action runs, so it is waiting when the action
                // opens its dialog.
                OnNext<Form>(answer);
                // First throws if no action has this text, so a misspelt command fails at once.
                h.D.GetContextActions().Items.First(c => c.Text == text).Invoke();
            }
            finally
            {
                // Unhooked in finally so a failed command leaves no handler that would record
                // errors for later tests.
                Application.ThreadException -= record;
            }
            // Rethrown through ExceptionDispatchInfo so the failure keeps the stack trace of the
            // handler that threw.
            if (error != null) ExceptionDispatchInfo.Capture(error).Throw();
        }

        /// <summary>
        /// Depth first: each child comes before its own children, so controls nested in panels and
        /// tab pages are found too.
        /// </summary>
        static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k)));

        /// <summary>Presses the dialog's button with that text.</summary>
        static void Press(Form f, string text) => All(f).OfType<Button>().First(b => b.Text == text).PerformClick();

        /// <summary>Clicks a node of a panel of the data editor's navigation bar; gives the page shown.</summary>
        static T Page<T>(Form editor, int panel, int node)
        {
            // The navigation bar's selected button picks the panel; its tree must be chosen before
            // a node is selected on it.
            Get<C1.Win.C1Command.C1NavBar>(editor, "c1NavBar1").SelectedButtonIndex = panel;
            // _ltvs holds one tree per panel, in the same order as the navigation bar's buttons.
            var tree = Get<IList>(editor, "_ltvs")[panel] as TreeView;
            tree.SelectedNode = tree.Nodes[node];
            // _pages is a list per panel of page objects, indexed like the tree's nodes; for
            // example Page(f, 1, 3) selects the fourth node of the second panel and returns the
            // fourth page of that panel.
            return (T)((IList)Get<IList>(editor, "_pages")[panel])[node];
        }

        /// <summary>Types text into a box and tabs on (its Validating applies it).</summary>
        static void Type(Control box, string text)
        {
            box.Focus();
            box.Text = text;
            // Moving focus on, forward and wrapping through nested controls, is what raises
            // Validating on the box; without it the typed text would not be applied.
            box.FindForm().SelectNextControl(box, true, true, true, true);
        }

        /// <summary>Moves the mouse to p in c and presses and releases it there.</summary>
        static void Click(Control c, Point p)
        {
            // A move with no button, then a left down and up with one click, all at p, in that
            // order.
            foreach (var what in new[] { "OnMouseMove", "OnMouseDown", "OnMouseUp" })
                typeof(Control).GetMethod(what, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(c, new object[] { new MouseEventArgs(what == "OnMouseMove" ? MouseButtons.None : MouseButtons.Left, 1, p.X, p.Y, 0) });
        }

        /// <summary>
        /// Five pixels in from the item's top left corner, in the owner strip's coordinates, lands
        /// inside the item.
        /// </summary>
        static void Click(ToolStripItem item) => Click(item.Owner, new Point(item.Bounds.X + 5, item.Bounds.Y + 5));

        [Fact]
        public void DataEditorEditsACopyThatOkWritesBackAsOneUndoStep()
        {
            using (var h = new Host())
            {
                // The live collection is kept from before the dialog, so the checks inside the
                // dialog see the chart's own series, not the editor's copy.
                var series = Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues;
                Action<Form, bool> addSeries = (f, ok) =>
                {
                    // Choosing the data source on the first panel's first page gives the new
                    // series' fields something to refer to.
                    Get<ComboBox>(Page<ChartFieldDataGeneralPage>(f, 0, 0).Controls["dataSourceEditor"], "cmbDataSourceNames").SelectedItem = "Products";
                    var page = Page<ChartDataSeriesPage>(f, 1, 3);
                    int paints = 0;
                    // Counting paints of the preview checks that edits in the dialog redraw it.
                    Get<Control>(f, "panelPreview").Paint += (s, e) => paints++;
                    Click(Get<ToolStripButton>(Get<object>(page, "collectionView1"), "toolAdd"));
                    var general = Get<object>(Get<object>(page, "chartDataSeriesEditor1"), "chartSeriesGeneralEditorControl1");
                    Type(Get<TextBox>(general, "txtLabel"), "Cost");
                    Type(Get<Control>(general, "expValue2").Controls[0], "UnitCost");
                    // Lets queued messages, among them the preview's repaint, run before the count
                    // is checked.
                    Application.DoEvents();
                    Assert.True(paints > 0);
                    // While the dialog is open the chart still has its single series, as the new
                    // one lives only in the copy.
                    Assert.Single(series);
                    Press(f, ok ? "OK" : "Cancel");
                };
                Command(h, "Chart Data Source...", f => addSeries(f, false));
                // After Cancel the chart has its one series, no data source and no undo step.
                Assert.Single(series);
                Assert.Null(Chart(h).DataSource);
                Assert.False(h.D.CanUndo);
                Command(h, "Chart Data Source...", f => addSeries(f, true));
                // UnitPrice is the chart's one series from before; Cost is the one added in the
                // dialog.
                Assert.Equal(new[] { "UnitPrice", "Cost" }, Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues.Select(s => s.Label));
                // DataValues[1] is the value typed into the expValue2 box.
                Assert.Equal("UnitCost", Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues[1].DataValues[1].ValueExpression);
                Assert.Equal("Products", Chart(h).DataSource);
                // One undo takes back the whole OK, data source and new series together, leaving
                // the one series.
                h.D.UndoUndo();
                Assert.Single(Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues);
            }
        }

        [Fact]
        public void PickersSetTheColourFillBorderAndFontOfThePointLabels()
        {
            using (var h = new Host())
            {
                Command(h, "Chart Data Source...", f =>
                {
                    var editor = Get<object>(Page<ChartDataSeriesPage>(f, 1, 3), "chartDataSeriesEditor1");
                    Get<TabControl>(editor, "tabControl1").SelectedTab = Get<TabPage>(editor, "tabDataLabel");
                    var label = Get<object>(editor, "chartSeriesDataLabelEditorControl1");
                    Get<CheckBox>(label, "chkShowDataLabel").Checked = true;
                    // Each picker's answer is queued just before the button that opens it is
                    // pressed.
                    OnNext<ColorPickerForm>(p => Get<ListBox>(p, "lbWebColors").SelectedItem = Color.Red);
                    Get<Button>(label, "btnColor").PerformClick();
                    OnNext<FillPickerForm>(p =>
                    {
                        Get<CheckBox>(p, "cbOpaque").Checked = true;
                        Get<RadioButton>(p, "rbPattern").Checked = true;
                        Get<ListBox>(p, "lbFills").SelectedItem = ChartHatchStyle.Cross;
                    });
                    Get<Button>(label, "btnFill").PerformClick();
                    OnNext<BorderPickerForm>(p =>
                    {
                        // The type is chosen from the drop-down list with a click on the item.
                        OnNext<Form>(list =>
                        {
                            // The drop-down list is a form whose first control is the list box.
                            var items = (ListBox)list.Controls[0];
                            items.SelectedItem = ChartBorderStyle.Dashed;
                            Click(items, items.GetItemRectangle(items.SelectedIndex).Location + new Size(3, 3));
                        });
                        Get<Button>(p, "btnType").PerformClick();
                        Get<NumericUpDown>(p, "udThickness").Value = 2;
                        p.Close();
                    });
                    Get<Button>(label, "btnBorder").PerformClick();
                    OnNext<Form>(d =>
                    {
                        // The font dialog is recognised by the list box offering Bold among its
                        // styles.
                        d.Controls.OfType<ListBox>().First(l => l.Items.Contains("Bold")).SelectedItem = "Bold";
                        Press(d, "OK");
                    });
                    Get<Button>(label, "btnFont").PerformClick();
                    Press(f, "OK");
                });
                var style = Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues[0].DataLabel.Style;
                Assert.Equal(Color.Red, style.ForeColor);
                Assert.Equal(ChartHatchStyle.Cross, style.HatchStyle);
                Assert.True(style.Opaque);
                Assert.Equal(ChartBorderStyle.Dashed, style.Border.BorderStyle);
                Assert.Equal(30, style.Border.Thickness);
                Assert.True(style.Font.Bold);
            }
        }

        /// <summary>Changes the object on a page of a chart property dialog, as its property grid does.</summary>
        static void Edit<T>(Form dialog, string page, Action<T> edit)
        {
            // Each page of the dialog is a control named tab plus the page name whose first child
            // is a property grid.
            var grid = (PropertyGrid)dialog.Controls.Find("tab" + page, true)[0].Controls[0];
            edit((T)grid.SelectedObject);
            // The object is changed in place, so the grid's change event is raised by hand, with
            // empty arguments, as the grid would after its own edit.
            typeof(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { new PropertyValueChangedEventArgs(null, null) });
        }

        [Fact]
        public void PropertyDialogsChangeTheChartAndKeepTheirWindowBounds()
        {
            using (var h = new Host())
            {
                // These bounds are set on the first dialog and compared against the size of the
                // next one.
                var bounds = new Rectangle(60, 50, 520, 430);
                Command(h, "Chart Properties...", f =>
                {
                    Edit<C1.Win.C1Chart.ChartGroup>(f, "Group0", g => g.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar);
                    Edit<C1.Win.C1Chart.Title>(f, "Header", t => t.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid);
                    f.Bounds = bounds;
                    Press(f, "OK");
                });
                Assert.Equal(Chart2DType.Bar, Chart(h).ChartGroups2D.Group0.ChartType);
                Assert.Equal(ChartBorderStyle.Solid, Chart(h).Header.Style.Border.BorderStyle);
                Assert.True(h.D.CanUndo);
                var shown = Rectangle.Empty;
                Command(h, "Chart Properties...", f => { shown = f.Bounds; Press(f, "Cancel"); });
                // Only the size is compared; the location the dialog reopens at is not checked.
                Assert.Equal(bounds.Size, shown.Size);
                // With the 3D visualization the dialog shows a View page holding the 3D view
                // settings.
                Chart(h).VisualizationType = ChartVisualizationType.Chart3D;
                Command(h, "Chart Properties...", f => { Edit<C1.Win.C1Chart3D.Chart3DView>(f, "View", v => v.RotationX = 30); Press(f, "OK"); });
                Assert.Equal(30, Chart(h).ChartArea3D.View.RotationX);
            }
        }

        [Fact]
        public void CancelInThePropertyDialogsLeavesTheChartAsItWas()
        {
            using (var h = new Host())
            {
                Command(h, "Chart Properties...", f => { Edit<C1.Win.C1Chart.ChartGroup>(f, "Group0", g => g.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Pie); Press(f, "Cancel"); });
                // Cancel leaves the chart with the XYPlot type it had before the dialog.
                Assert.Equal(Chart2DType.XYPlot, Chart(h).ChartGroups2D.Group0.ChartType);
                Chart(h).VisualizationType = ChartVisualizationType.Chart3D;
                Command(h, "Chart Properties...", f => { Edit<C1.Win.C1Chart3D.Chart3DView>(f, "View", v => v.RotationX = 30); Press(f, "Cancel"); });
                Assert.Equal(45, Chart(h).ChartArea3D.View.RotationX);
            }
        }

        [Fact]
        public void VisualEffectsReachTheChartOnOkAndOpenWithTheChartsEffects()
        {
            using (var h = new Host())
            {
                Func<ChartVisualEffectsStyle> effects = () => Chart(h).VisualEffects["Default"];
                Action<Form> brighter = f => Edit<C1.Win.C1Chart.VisualEffectsStyle>(f, "Default", e => { e.Enabled = true; e.Brightness = 30; });
                // After Cancel the brightness stays at its earlier 0.
                Command(h, "Chart Visual Effects...", f => { brighter(f); Press(f, "Cancel"); });
                Assert.Equal(0, effects().Colors.Brightness);
                Command(h, "Chart Visual Effects...", f => { brighter(f); Press(f, "OK"); });
                Assert.True(effects().Enabled);
                Assert.Equal(30, effects().Colors.Brightness);
                // Opened again and closed with OK, the effects stay.
                Command(h, "Chart Visual Effects...", f => Press(f, "OK"));
                // The dialog opened with the chart's effects, so OK with no edits writes back 30
                // and not a default.
                Assert.Equal(30, effects().Colors.Brightness);
            }
        }

        [Fact]
        public void UndoTakesBackAVisualEffectsChange()
        {
            using (var h = new Host())
            {
                // Each call opens the dialog, sets the Default style's angle and closes with OK,
                // so two calls give two undo steps.
                Action<float> angle = a => Command(h, "Chart Visual Effects...", f => { Edit<C1.Win.C1Chart.VisualEffectsStyle>(f, "Default", e => e.Angle = a); Press(f, "OK"); });
                angle(30);
                angle(60);
                // Undoes only the second change, 60, leaving the first, 30.
                h.D.UndoUndo();
                Assert.Equal(30, Chart(h).VisualEffects["Default"].Angle);
                float shown = 0;
                // Reads the angle the dialog offers, to check it opens with the chart's state
                // after the undo; Cancel keeps the chart unchanged.
                Command(h, "Chart Visual Effects...", f => { Edit<C1.Win.C1Chart.VisualEffectsStyle>(f, "Default", e => shown = e.Angle); Press(f, "Cancel"); });
                Assert.Equal(30, shown);
            }
        }

        [Fact]
        public void ASimpleFillChosenInEitherFillEditorEndsTheHatch()
        {
            using (var h = new Host())
            {
                Func<ChartFillStyle> fill = () => Chart(h).ChartGroups2D.Group0.ChartData.SeriesValues[0].FillStyle;
                Chart(h).ChartGroups2D.Group0.ChartType = Chart2DType.Bar;
                Action<Button> simple = b =>
                {
                    OnNext<FillPickerForm>(p => Get<RadioButton>(p, "rbSimple").Checked = true);
                    b.PerformClick();
                };
                // Sets the hatch on the chart directly, before each dialog, so each fill editor
                // starts from a hatched fill.
                Action hatch = () => { fill().FillType = ChartFillType.Hatch; fill().HatchStyle = ChartHatchStyle.Cross; };
                hatch();
                Command(h, "Chart Data Source...", f =>
                {
                    var editor = Get<object>(Page<ChartDataSeriesPage>(f, 1, 3), "chartDataSeriesEditor1");
                    Get<TabControl>(editor, "tabControl1").SelectedTab = Get<TabPage>(editor, "tabStyle");
                    // The first fill editor is the fill button on the series editor's Style tab.
                    simple(Get<Button>(Get<object>(editor, "chartSeriesStyleEditorControl1"), "btnFill"));
                    Press(f, "OK");
                });
                Assert.NotEqual(ChartFillType.Hatch, fill().FillType);
                hatch();
                Command(h, "Chart Data Source...", f =>
                {
                    // The second fill editor is on the first panel's second page, the simple 2D
                    // chart page.
                    var page = Page<ChartGeneralSimple2DPage>(f, 0, 1);
                    // The page's fill button is used with the simple 2D chart box checked.
                    Get<CheckBox>(page, "chkSimple2DChart").Checked = true;
                    simple(Get<Button>(page, "btnFill"));
                    Press(f, "OK");
                });
                Assert.NotEqual(ChartFillType.Hatch, fill().FillType);
            }
        }

        [Fact]
        public void ClosingTheDataEditorLeavesTheSimpleChartPageOfAChartThatIsNotSimple()
        {
            using (var h = new Host())
            {
                // Closing validates the hidden pages too (Mono): the simple page's X and Y must not act.
                Chart(h).ChartGroups2D.Group0.ChartType = Chart2DType.Bar;
                // The simple page is opened only so that it exists when the dialog closes with OK.
                Command(h, "Chart Data Source...", f => { Page<ChartGeneralSimple2DPage>(f, 0, 1); Press(f, "OK"); });
                // OK adds no category groups from the simple page, yet still records an undo step.
                Assert.Empty(Chart(h).ChartGroups2D.Group0.ChartData.CategoryGroups);
                Assert.True(h.D.CanUndo);
            }
        }
    }
}
