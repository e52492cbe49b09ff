// The report designer's example: a window that does the host's part for C1FlexReportDesigner.
// It builds a sample report on the report engine, places the designer with a menu and a field
// toolbox, hands it the host services it asks for, and runs. Start: see README.md.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Regex = System.Text.RegularExpressions.Regex;
using System.Windows.Forms;
using C1.Win.C1Document;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;

namespace FlexReportDesignerExample
{
    /// <summary>
    /// Entry point of the example: it only shows the designer window and runs until that window
    /// closes.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// Windows Forms and the Clipboard calls behind the designer's cut, copy and paste need a
        /// single-threaded apartment, which this attribute gives the main thread.
        /// </summary>
        [STAThread]
        static void Main()
        {
            // Visual styles have to be enabled before the first control is created, so this call
            // comes before DesignerForm is constructed.
            Application.EnableVisualStyles();
            Application.Run(new DesignerForm());
        }
    }

    /// <summary>The sample report: a title, page header and footer, one group and fields of each kind.</summary>
    public static class SampleReport
    {
        /// <summary>
        /// Every position and size below is in twips, the unit FieldLayoutItem converts to DIPs at
        /// 1440 twips to 96 DIPs; the title's 5000 by 500 twips shows as about 333 by 33 DIPs at
        /// zoom 1.
        /// </summary>
        public static C1FlexReport Build()
        {
            var r = new C1FlexReport { ReportName = "Products" };
            r.Groups.Add(new Group { Name = "CategoryGroup", GroupBy = "CategoryName" });
            r.DataSources.Add(new DataSource { Name = "Products" });
            Add(r, SectionTypeEnum.Header, new TextField { Name = "Title", Text = "Product list", Font = new FontHolder("Arial", 18f) { Bold = true } }, 0, 0, 5000, 500);
            Add(r, SectionTypeEnum.Header, new ImageField { Name = "Logo", Picture = new PictureHolder { Image = Logo() } }, 7000, 0, 1400, 1000);
            Add(r, SectionTypeEnum.PageHeader, new TextField { Name = "NameLabel", Text = "Name" }, 0, 100, 2400, 300);
            Add(r, SectionTypeEnum.PageHeader, new TextField { Name = "PriceLabel", Text = "Price" }, 2600, 100, 1400, 300);
            // The text is an expression on CategoryName, the same column the group above is
            // grouped by.
            Add(r, SectionTypeEnum.GroupHeader1, new TextField { Name = "CategoryName", Text = new ScriptObjectValue { Expression = "CategoryName" } }, 0, 100, 3000, 300);
            // Value is a constant ScriptObjectValue, not an expression, so the box shows the same
            // state on every record.
            Add(r, SectionTypeEnum.GroupHeader1, new CheckBoxField { Name = "Discontinued", Text = "Discontinued", Value = new ScriptObjectValue(true) }, 3400, 100, 2000, 300);
            var p = new ParagraphField { Name = "Description" };
            // A paragraph mixes runs: this one is literal text, the next is an expression, and
            // they print one after the other.
            p.Content.Add(new ParagraphText { Text = "Product " });
            p.Content.Add(new ParagraphText { Text = new ScriptObjectValue { Expression = "ProductName" } });
            Add(r, SectionTypeEnum.Detail, p, 0, 100, 2400, 300);
            Add(r, SectionTypeEnum.Detail, new TextField { Name = "Price", Text = new ScriptObjectValue { Expression = "UnitPrice" } }, 2600, 100, 1400, 300);
            Add(r, SectionTypeEnum.Detail, new BarCodeField { Name = "Code", Text = "4711" }, 4200, 50, 2000, 600);
            Add(r, SectionTypeEnum.Detail, new ShapeField { Name = "Mark", Shape = new ShapeBase { Type = ShapeType.Ellipse } }, 6400, 100, 400, 400);
            // The chart gets a single series whose label names the UnitPrice column; its header is
            // turned on so the title shows.
            var chart = new ChartField { Name = "PriceChart", Header = { Text = "Prices", Visible = true } };
            chart.ChartGroups2D.Group0.ChartData.SeriesValues.Add(new ChartDataSeries { Label = "UnitPrice" });
            Add(r, SectionTypeEnum.GroupFooter1, chart, 0, 100, 4000, 1200);
            // The subreport is a new empty report; SubreportService only writes its name to the
            // status line.
            Add(r, SectionTypeEnum.Footer, new SubreportField { Name = "Suppliers", Subreport = new C1FlexReport { ReportName = "Suppliers" } }, 0, 100, 5000, 800);
            // The expression joins the literal "Page " with the page number, so page 3 prints
            // "Page 3".
            Add(r, SectionTypeEnum.PageFooter, new TextField { Name = "PageNo", Text = new ScriptObjectValue { Expression = "\"Page \" & [Page]" } }, 6000, 100, 2000, 300);
            return r;
        }

        /// <summary>
        /// Each field goes into subsection 0 of the given section, so that section must already
        /// have at least one subsection. Geometry is set on the field before it is added.
        /// </summary>
        static void Add(C1FlexReport r, SectionTypeEnum section, FieldBase f, double left, double top, double width, double height)
        {
            f.Left = left; f.Top = top; f.Width = width; f.Height = height;
            r.Sections[section].SubSections[0].Fields.Add(f);
        }

        /// <summary>
        /// The logo is drawn in memory, so the sample needs no picture file; the Graphics is
        /// disposed here while the bitmap itself is returned to the PictureHolder.
        /// </summary>
        static Image Logo()
        {
            var bmp = new Bitmap(64, 48);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.LightSteelBlue);
                g.FillEllipse(Brushes.SteelBlue, 8, 8, 48, 32);
            }
            return bmp;
        }
    }

    /// <summary>The host's window: a menu, a field toolbox, the designer and a status line.</summary>
    public class DesignerForm : Form
    {
        /// <summary>
        /// Docked to fill the panel it is placed in; the menu and toolbox handlers all call into
        /// this one instance.
        /// </summary>
        public readonly C1FlexReportDesigner Designer = new C1FlexReportDesigner { Dock = DockStyle.Fill };
        /// <summary>
        /// Shared by the event handlers below and by SubreportService, which writes to it directly.
        /// </summary>
        readonly ToolStripStatusLabel status = new ToolStripStatusLabel("Ready");
        /// <summary>
        /// One menu reused for every right click; its items are rebuilt each time.
        /// </summary>
        readonly ContextMenuStrip contextMenu = new ContextMenuStrip();

        /// <summary>What the toolbox draws: a caption and the field it makes.</summary>
        public static readonly Dictionary<string, Func<FieldBase>> FieldKinds = new Dictionary<string, Func<FieldBase>>
        {
            { "Text", () => new TextField { Text = "Text" } },
            { "Paragraph", () => { var p = new ParagraphField(); p.Content.Add(new ParagraphText { Text = "Paragraph" }); return p; } },
            { "Image", () => new ImageField() },
            { "Shape", () => new ShapeField() },
            { "Check box", () => new CheckBoxField { Text = "Check" } },
            { "Bar code", () => new BarCodeField { Text = "123" } },
            { "Subreport", () => new SubreportField() },
            { "Chart", () => new ChartField() },
        };

        /// <summary>
        /// The services are all registered and handed to the designer before the report is
        /// assigned.
        /// </summary>
        public DesignerForm()
        {
            Text = "Report designer example";
            Size = new Size(1000, 720);
            var services = new FlexDesignerHostServices();
            services.AddService(typeof(ITooltipService), new TooltipService());
            services.AddService(typeof(IScriptValueListService), new ValueListService());
            // Kept in a local because the ParagraphEditorLostFocus handler below reads its IsOpen.
            var scriptEditor = new ScriptEditor();
            services.AddService(typeof(IScriptEditorService), scriptEditor);
            services.AddService(typeof(ISubreportDesignService), new SubreportService { Status = status });
            services.AddService(typeof(IPictureHolderEditorService), new PictureEditor());
            services.AddService(typeof(ISettingsPersisterService), new SettingsPersister());
            Designer.HostServices = services;
            Designer.Report = SampleReport.Build();

            // OnCreateField expects e.CreateFieldInfo to be the Func the toolbox passed to
            // DoCreateFieldWithMouse.
            Designer.CreateField += OnCreateField;
            // The paragraph's in-place edit stays open while the expression dialog has the focus.
            Designer.ParagraphEditorLostFocus += (s, e) => e.Cancel = scriptEditor.IsOpen;
            Designer.SelectionChanged += (s, e) => status.Text = Describe();
            Designer.ValuesChanged += (s, e) => status.Text = Describe();
            // The P0 format shows the factor as a percentage, so 1.25 reads as 125 %.
            Designer.ZoomFactorChanged += (s, e) => status.Text = string.Format("Zoom {0:P0}", Designer.ZoomFactor);
            Designer.KeyDown += OnDesignerKeyDown;
            Designer.MouseUp += OnDesignerMouseUp;
            Designer.DoubleClick += (s, e) => Designer.DoDoubleClick();
            // A standard wheel notch has a Delta of 120, so each notch passes 30 to Scroll.
            Designer.MouseWheel += (s, e) => Designer.Scroll(0, e.Delta / 4f);

            var panel = new Panel { Dock = DockStyle.Fill };
            panel.Controls.Add(Designer);
            var toolbox = new ToolStrip { Dock = DockStyle.Left, LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow };
            // Each pass of foreach has its own kind variable, so every button's lambda keeps its
            // own factory.
            foreach (var kind in FieldKinds)
                toolbox.Items.Add(kind.Key, null, (s, e) => Designer.DoCreateFieldWithMouse(kind.Value));
            // Docking is laid out from the control added last, so the menu takes the top edge
            // first, then the status strip the bottom, the toolbox the left, and the panel fills
            // what is left.
            Controls.Add(panel);
            Controls.Add(toolbox);
            Controls.Add(new StatusStrip { Items = { status } });
            Controls.Add(BuildMenu());
        }

        MenuStrip BuildMenu()
        {
            var d = Designer;
            // The text after the tab only shows the shortcut in the menu; the keys themselves are
            // handled in OnDesignerKeyDown.
            var edit = Menu("Edit",
                Item("Undo\tCtrl+Z", d.UndoUndo), Item("Redo\tCtrl+Y", d.UndoRedo),
                Item("Cut\tCtrl+X", d.DoCut), Item("Copy\tCtrl+C", d.DoCopy), Item("Paste\tCtrl+V", d.DoPaste),
                Item("Delete\tDel", d.DoDeleteSelection), Item("Select all\tCtrl+A", d.SelectAll),
                Item("Select first", d.SelectFirst), Item("Select last", d.SelectLast), Item("Widen selection\tEsc", d.DoEscape));
            // Zooming in and out multiply and divide by the same 1.25, so one step in followed by
            // one step out returns to the previous factor, apart from float rounding.
            var view = Menu("View",
                Item("Zoom in\tCtrl+Plus", () => d.ZoomFactor *= 1.25f), Item("Zoom out\tCtrl+Minus", () => d.ZoomFactor /= 1.25f),
                Item("Zoom 100%", () => d.ZoomFactor = 1f), Item("Expand all", d.ExpandAllBands), Item("Collapse all", d.CollapseAllBands),
                Item("Grid visible", () => d.GridControl.Visible = !d.GridControl.Visible),
                Item("Snap to grid", () => d.GridControl.Snap = !d.GridControl.Snap),
                Item("Grid in cm", () => d.GridControl.Units = GridUnits.Metric), Item("Grid in inches", () => d.GridControl.Units = GridUnits.English));
            // One item per value of FieldAlignOperation, captioned with the enum name.
            var layout = Menu("Layout", Enum.GetValues(typeof(FieldAlignOperation)).Cast<FieldAlignOperation>()
                .Select(op => Item(op.ToString(), () => d.DoAlignSelectedFields(op))).ToArray());
            var format = Menu("Format",
                Item("Font Courier New", () => d.DoSetFontName("Courier New")), Item("Font bigger", () => d.DoSetFontSize(2, false)),
                Item("Font 10 pt", () => d.DoSetFontSize(10, true)), Item("Bold", () => d.DoSetFontStyle(true, null, null)),
                Item("Italic", () => d.DoSetFontStyle(null, true, null)), Item("Regular", () => d.DoSetFontStyle(false, false, false)),
                Item("Text red", () => d.DoSetForeColor(Color.Red)), Item("Align centre", () => d.DoSetTextAlign(FieldAlignEnum.CenterMiddle, true, true)),
                Item("Background yellow", () => d.DoSetBackground(new C1SolidBrush(Color.LightYellow), true)),
                Item("Border solid", () => d.DoSetBorder(new Border(20, Color.Black, DashStyle.Solid))),
                Item("Border dashed", () => d.DoSetBorderStyle(DashStyle.Dash)), Item("Border wider", () => d.DoSetBorderWidth(40)),
                Item("Border blue", () => d.DoSetBorderColor(Color.Blue)), Item("Style of first to others", d.DoApplyStyleToSelectedFields));
            // The subsection commands check their Can member first, so an impossible action does
            // nothing instead of calling the designer.
            var sections = Menu("Sections",
                Item("Add subsection", () => { if (d.CanAddSubSection) d.DoAddSubSection(); }),
                Item("Delete subsection", () => { if (d.CanDeleteSubSection) d.DoDeleteSubSection(); }),
                Item("Move subsection up", () => { if (d.CanMoveSubSection(false)) d.DoMoveSubSection(false); }),
                Item("Move subsection down", () => { if (d.CanMoveSubSection(true)) d.DoMoveSubSection(true); }),
                Item("Collapse selected", () => d.ExpandSelected(true)), Item("Expand selected", () => d.ExpandSelected(false)));
            return new MenuStrip { Items = { edit, view, layout, format, sections } };
        }

        /// <summary>
        /// Builds a top-level menu from the given items in order.
        /// </summary>
        static ToolStripMenuItem Menu(string text, params ToolStripItem[] items)
        {
            var m = new ToolStripMenuItem(text);
            m.DropDownItems.AddRange(items);
            return m;
        }

        /// <summary>
        /// Adapts an Action to a click handler, ignoring sender and event arguments.
        /// </summary>
        static ToolStripItem Item(string text, Action a) => new ToolStripMenuItem(text, null, (s, e) => a());

        /// <summary>
        /// With no current section the status line is cleared to an empty string.
        /// </summary>
        string Describe()
        {
            var f = Designer.GetCurrentSection();
            return f == null ? "" : Designer.GetReportObjectDescription(f);
        }

        /// <summary>The field the user drew: the kind chosen in the toolbox, in the rectangle drawn.</summary>
        void OnCreateField(object sender, CreateFieldEventArgs e)
        {
            // The cast throws an InvalidCastException if CreateFieldInfo is not a Func<FieldBase>.
            var f = ((Func<FieldBase>)e.CreateFieldInfo)();
            // The name starts from the class name, such as TextField, and MakeUniqueFieldName
            // keeps it apart from names already in the report.
            f.Name = DesignerUtil.MakeUniqueFieldName(Designer.Report, f.GetType().Name, false);
            f.Left = e.FieldBounds.X; f.Top = e.FieldBounds.Y; f.Width = e.FieldBounds.Width; f.Height = e.FieldBounds.Height;
            e.SubSection.Fields.Add(f);
            // UpdateFromReport runs between adding and selecting, the same order
            // ClipboardHandler.Paste uses, so the field is selected after the designer has taken
            // it in.
            Designer.UpdateFromReport();
            Designer.SelectField(f, true, true);
        }

        /// <summary>
        /// KeyData holds the key together with its modifiers, so Ctrl+Shift+Z matches no case;
        /// unmatched keys return without Handled and go on to the designer.
        /// </summary>
        void OnDesignerKeyDown(object sender, KeyEventArgs e)
        {
            var d = Designer;
            switch (e.KeyData)
            {
                case Keys.Control | Keys.Z: d.UndoUndo(); break;
                case Keys.Control | Keys.Y: d.UndoRedo(); break;
                case Keys.Control | Keys.X: d.DoCut(); break;
                case Keys.Control | Keys.C: d.DoCopy(); break;
                case Keys.Control | Keys.V: d.DoPaste(); break;
                case Keys.Control | Keys.A: d.SelectAll(); break;
                // Keys.Add and Keys.Subtract are the numeric keypad plus and minus keys.
                case Keys.Control | Keys.Add: d.ZoomFactor *= 1.25f; break;
                case Keys.Control | Keys.Subtract: d.ZoomFactor /= 1.25f; break;
                case Keys.Delete: d.DoDeleteSelection(); break;
                case Keys.Escape: d.DoEscape(); break;
                // Tab moves forward through the selection, Shift+Tab backward.
                case Keys.Tab: d.SelectNext(true); break;
                case Keys.Tab | Keys.Shift: d.SelectNext(false); break;
                default: return;
            }
            e.Handled = true;
        }

        /// <summary>A right click selects the field or band under the mouse and shows what it offers.</summary>
        void OnDesignerMouseUp(object sender, MouseEventArgs e)
        {
            // Only the right button opens the context menu; other buttons are left to the
            // designer.
            if (e.Button != MouseButtons.Right) return;
            // The tooltip is cleared first so it is not left showing over the menu.
            Designer.HostServices.GetTooltipService().ClearToolTip(Designer);
            var f = Designer.GetFieldAtPoint(e.X, e.Y);
            var sub = Designer.GetSubSectionAtPoint(e.X, e.Y);
            // A field under the mouse wins over its subsection; the subsection is selected only
            // when no field is hit.
            if (f != null) Designer.SelectField(f, true, true, false);
            else if (sub != null) Designer.SelectSubSection(sub, true, true);
            var actions = Designer.GetContextActions();
            if (actions == null) return;
            contextMenu.Items.Clear();
            // Null entries in the action list are skipped.
            foreach (var cmd in actions.Items.Where(c => c != null))
            {
                var c = cmd;
                // Enabled is copied when the menu is built, and each item invokes its own command.
                contextMenu.Items.Add(new ToolStripMenuItem(c.Text, null, (s, a) => c.Invoke()) { Enabled = c.Enabled });
            }
            contextMenu.Show(Designer, e.Location);
        }
    }

    /// <summary>Shows the designer's tooltip under the mouse when its text changes; other controls (the chart editor's) show theirs on hover.</summary>
    public class TooltipService : ITooltipService
    {
        /// <summary>
        /// tip is shown by hand for the designer; hover is a normal hover tooltip for any other
        /// control.
        /// </summary>
        readonly ToolTip tip = new ToolTip(), hover = new ToolTip();
        /// <summary>
        /// The designer's last text as passed in, marks included, which GetToolTip returns.
        /// </summary>
        string text;
        public void SetToolTip(Control control, string text)
        {
            // The designer's texts carry <b> and <br> marks: shown here as plain lines.
            var plain = text == null ? null : Regex.Replace(text.Replace("<br>", "\n"), "<[^>]*>", "");
            if (!(control is C1FlexReportDesigner)) { hover.SetToolTip(control, plain); return; }
            // A repeated call with unchanged text leaves the shown tip where it is.
            if (text == this.text) return;
            ClearToolTip(control);
            this.text = text;
            // The tip appears 20 pixels below the cursor, converted to the control's client
            // coordinates; a null text only hides it.
            if (text != null) tip.Show(plain, control, control.PointToClient(Cursor.Position + new Size(0, 20)));
        }
        public string GetToolTip(Control control) => control is C1FlexReportDesigner ? text : hover.GetToolTip(control);
        /// <summary>
        /// Resetting text means the next SetToolTip with the same text shows the tip again.
        /// </summary>
        public void ClearToolTip(Control control) { text = null; tip.Hide(control); }
    }

    /// <summary>What the chart editor's expression lists offer: the script editor; the sample's data source has no data, so no fields.</summary>
    public class ValueListService : IScriptValueListService
    {
        /// <summary>
        /// Whatever the report, data source or context, the list gets only the script editor entry.
        /// </summary>
        public void FillListWithFields(System.Collections.IList list, C1FlexReport report, DataSource ds, ScriptEditorContextKind contextKind, bool imageFieldsToo) => list.Add(new ScriptEditorItem());
        public void FillListWithSortDirections(System.Collections.IList list) { list.Add("Ascending"); list.Add("Descending"); }
    }

    /// <summary>The list entry that opens the script editor.</summary>
    public class ScriptEditorItem : IScriptValueListItem
    {
        /// <summary>
        /// Only IsScriptEditor is true, and ToString returns DisplayText so list controls show the
        /// caption.
        /// </summary>
        public bool IsScriptEditor => true;
        public bool IsLabel => false;
        public bool IsValue => false;
        public bool IsExpression => false;
        public string Text => "";
        public string DisplayText => "<Script editor...>";
        public override string ToString() => DisplayText;
    }

    /// <summary>Keeps the designer's settings (the chart dialogs' window bounds) while the example runs.</summary>
    public class SettingsPersister : ISettingsPersisterService
    {
        /// <summary>
        /// Values live only in this dictionary, so they are gone when the example ends.
        /// </summary>
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        /// <summary>
        /// A snapshot of every writable public property, read by reflection; reference values are
        /// kept as references, not copied.
        /// </summary>
        public void SaveObject(string name, object obj) => values[name] = obj.GetType().GetProperties().Where(p => p.CanWrite).ToDictionary(p => p, p => p.GetValue(obj, null));
        public void LoadObject(string name, object obj)
        {
            // A name never saved leaves the object unchanged.
            if (values.TryGetValue(name, out var v))
                foreach (var p in (Dictionary<System.Reflection.PropertyInfo, object>)v) p.Key.SetValue(obj, p.Value, null);
        }
        public void SaveValue(string name, string value) => values[name] = value;
        /// <summary>
        /// A missing name, or a stored value that is not a string, gives null.
        /// </summary>
        public string LoadValue(string name) => values.TryGetValue(name, out var v) ? v as string : null;
    }

    /// <summary>Edits an expression in a plain text box and writes it to the property.</summary>
    public class ScriptEditor : IScriptEditorService
    {
        /// <summary>True while the dialog shows.</summary>
        public bool IsOpen { get; private set; }

        public bool EditScript(C1FlexReport report, string dataSourceName, ScriptEditorContextKind contextKind, object owner, string propertyName, string scriptName, bool allowEmpty, out object result)
        {
            result = null;
            // The property is looked up by name on the owner's runtime type.
            var p = owner.GetType().GetProperty(propertyName);
            var old = p.GetValue(owner, null);
            // An expression value shows its expression, any other ScriptObjectValue its string
            // form, and other values go through Convert.ToString, which makes null an empty
            // string.
            var text = old is ScriptObjectValue so ? so.IsExpression ? so.Expression : (string)so : Convert.ToString(old);
            using (var f = new Form { Text = scriptName ?? propertyName, Size = new Size(420, 130), FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent })
            {
                var box = new TextBox { Text = text, Dock = DockStyle.Top };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                f.Controls.Add(box);
                f.Controls.Add(ok);
                f.AcceptButton = ok;
                // IsOpen is true only while ShowDialog blocks, which is the window the paragraph
                // editor's lost-focus handler checks.
                IsOpen = true;
                var answer = f.ShowDialog();
                IsOpen = false;
                // Cancel, an empty text where empty is not allowed, or unchanged text all return
                // false with result still null; accepting "UnitPrice" unedited returns false.
                if (answer != DialogResult.OK || (!allowEmpty && box.Text.Length == 0) || box.Text == text) return false;
                // The new value takes the property's type: a string stays plain text, a
                // ScriptStringValue or any other type becomes an expression holder.
                result = p.PropertyType == typeof(string) ? box.Text : p.PropertyType == typeof(ScriptStringValue)
                    ? new ScriptStringValue { Expression = box.Text } : (object)new ScriptObjectValue { Expression = box.Text };
            }
            // The property is written after the dialog is disposed, and the same value also goes
            // back through result.
            p.SetValue(owner, result, null);
            return true;
        }
    }

    /// <summary>Subreports are not opened here: the status line says which one was asked for.</summary>
    public class SubreportService : ISubreportDesignService
    {
        /// <summary>
        /// Must be set before any method runs; the constructor of DesignerForm sets it to its
        /// status label.
        /// </summary>
        public ToolStripStatusLabel Status;
        public void LinkSubreport(SubreportField masterField) => Status.Text = "Link subreport of " + masterField.Name;
        public void LinkSubreport(Field masterField) => Status.Text = "Link subreport of " + masterField.Name;
        public void GoToSubreport(C1FlexReport subReport) => Status.Text = "Go to subreport " + subReport.ReportName;
    }

    /// <summary>Picks a picture file.</summary>
    public class PictureEditor : IPictureHolderEditorService
    {
        /// <summary>
        /// owner, propertyName and value are not used: unlike ScriptEditor, this only returns the
        /// new holder and leaves setting it to the caller.
        /// </summary>
        public bool EditPictureHolder(object owner, string propertyName, object value, bool allowEmpty, out object result)
        {
            result = null;
            using (var d = new OpenFileDialog { Filter = "Pictures|*.png;*.jpg;*.bmp;*.gif" })
            {
                // Cancelling returns false with result still null.
                if (d.ShowDialog() != DialogResult.OK) return false;
                // The holder records that it came from a file, its path and the image loaded from
                // it.
                result = new PictureHolder { Type = PictureHolderType.File, StrValue = d.FileName, Image = Image.FromFile(d.FileName) };
                return true;
            }
        }
    }
}
