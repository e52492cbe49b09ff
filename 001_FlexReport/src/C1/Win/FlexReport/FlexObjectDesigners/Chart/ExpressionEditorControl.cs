/*
 * Provides a drop-down combo for typing or choosing a chart expression, filled by
 * IScriptValueListService with the fields of a resolved data source. Items are owner-drawn: label
 * items are bold headers on a control-colored background, and only script-editor or value items
 * can be selected. When the drop-down closes on the script-editor item, the script editor service
 * edits the EditorExpression property, and the result is copied back into Expression through a
 * queued call. The shared _escapedCombo flag stops that launch when the drop-down was left by
 * Escape, Tab, Alt or focus loss. Init must run before the list is filled, because it resolves the
 * services and calls PopulateFields.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport.FlexObjectDesigners
{
    /// <summary>
    /// Represents an expression editor for the chart values.
    /// </summary>
    internal class ExpressionEditorControl : ChartPageBase
    {
        /// <summary>
        /// Resolved in Init; its DataSourceChanged event is subscribed only when no explicit script
        /// source was given.
        /// </summary>
        private DesignerService _fieldService;
        /// <summary>
        /// Explicit data source name; when null or empty, the source is taken from the chart's
        /// DataSource and then from the report's DataSourceName.
        /// </summary>
        private string _scriptSource;
        /// <summary>
        /// True when the drop-down was left without a real choice; cleared each time the drop-down
        /// opens, and DropDownClosed launches the editor only while it is false.
        /// </summary>
        private bool _escapedCombo;
        private Font _labelFont;
        private IContainer components;
        private ComboBox cmbExpression;
        /// <summary>
        /// Holds the text captured when the drop-down opens, which Escape restores, and is also the
        /// value the script editor reads and writes.
        /// </summary>
        private string _editorExpression = "";
        private Font _valueFont = SystemFonts.DialogFont;

        /// <summary>
        /// Initializes a new instance of the <see cref="ExpressionEditorControl"/> class.
        /// </summary>
        public ExpressionEditorControl()
        {
            InitializeComponent();
            // Variable owner-draw lets MeasureItem give label rows a different height from value
            // rows.
            cmbExpression.DrawMode = DrawMode.OwnerDrawVariable;
            cmbExpression.MeasureItem += CmbExpression_MeasureItem;
            cmbExpression.DrawItem += CmbExpression_DrawItem;
            cmbExpression.SelectedIndexChanged += CmbExpression_SelectionChanged;
            cmbExpression.LostFocus += CmbExpression_LostFocus;
            cmbExpression.PreviewKeyDown += CmbExpression_PreviewKeyDown;
            cmbExpression.DropDownHeight = 200;
            // Label font is bold and half a point smaller than the value font; a 9-point value
            // font would give an 8.5-point label.
            _labelFont = new Font(_valueFont.FontFamily, _valueFont.Size - 0.5f, FontStyle.Bold);
            cmbExpression.Validating += CmbExpression_Validating;
            cmbExpression.DropDown += CmbExpression_DropDown;
            cmbExpression.DropDownClosed += CmbExpression_DropDownClosed;
            cmbExpression.KeyDown += CmbExpression_KeyDown;
        }

        /// <summary>
        /// Gets or sets script name.
        /// </summary>
        [DefaultValue("")]
        public string ScriptName { get; set; } = "";

        /// <summary>
        /// Gets or sets kind of context that is currently in use.
        /// </summary>
        [DefaultValue(ScriptEditorContextKind.ReportScript)]
        public ScriptEditorContextKind ScriptKind { get; set; } = ScriptEditorContextKind.ReportScript;

        /// <summary>
        /// Gets or sets expression.
        /// </summary>
        [DefaultValue("")]
        public string Expression
        {
            get { return cmbExpression.Text; }
            set
            {
                IsUpdating = true;
                // The selection is cleared before the text is assigned, so the new text is not
                // tied to a previously selected list item.
                cmbExpression.SelectedIndex = -1;
                cmbExpression.Text = value;
                IsUpdating = false;
            }
        }

        /// <summary>
        /// Gets or sets the expression edited by the script editor.
        /// </summary>
        [DefaultValue("")]
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string EditorExpression
        {
            // EditScript receives this property's name as the string "EditorExpression", so
            // renaming it breaks the script editor round trip.
            get { return _editorExpression; }
            set { _editorExpression = value; }
        }

        /// <summary>
        /// Initializes editor.
        /// </summary>
        /// <param name="provider">Service provider.</param>
        public override void Init(System.IServiceProvider provider)
        {
            base.Init(provider);
            _fieldService = provider.GetService(typeof(DesignerService)) as DesignerService;

            // With an explicit script source the list is not refilled when the data source
            // changes.
            if (string.IsNullOrEmpty(_scriptSource))
                _fieldService.DataSourceChanged += fieldProvider_DataSourceChanged;

            PopulateFields();
        }

        /// <summary>
        /// Initializes editor with user data and service provider.
        /// </summary>
        /// <param name="provider">Service provider.</param>
        /// <param name="scriptSource">Name of data source.</param>
        public void Init(IServiceProvider provider, string scriptSource)
        {
            // Must be stored before Init runs, because Init uses it to decide the subscription and
            // PopulateFields uses it to resolve the source.
            _scriptSource = scriptSource;
            Init(provider);
        }

        private void CmbExpression_DropDown(object sender, EventArgs e)
        {
            // Snapshot for Escape, and the flag is reset so closing the list with a choice can
            // launch the editor.
            _editorExpression = cmbExpression.Text;
            _escapedCombo = false;
        }

        private void CmbExpression_LostFocus(object sender, EventArgs e)
        {
            _escapedCombo = true;
        }

        private void CmbExpression_MeasureItem(object sender, MeasureItemEventArgs e)
        {
            // Items that are not IScriptValueListItem keep the default height.
            if(!(cmbExpression.Items[e.Index] is IScriptValueListItem item))
                return;

            SizeF size = e.Graphics.MeasureString(item.DisplayText, item.IsLabel ? _labelFont : Font);
            // Adds 2 pixels of padding; a measured height of 13.6 gives an item height of 15.
            e.ItemHeight = (int)size.Height + 2;
        }

        private void CmbExpression_DrawItem(object sender, DrawItemEventArgs e)
        {
            // Index -1 is reported when there is nothing to draw from the list.
            if(e.Index < 0 || !(cmbExpression.Items[e.Index] is IScriptValueListItem item))
                return;

            string text = item.DisplayText;
            bool isLabel = item.IsLabel;
            if(isLabel)
                e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds);
            else
                e.DrawBackground();

            e.Graphics.DrawString(text, isLabel ? _labelFont : Font, Brushes.Black, e.Bounds);

            // The focus rectangle is drawn only when the state is exactly Focus, and never on
            // label rows.
            if(e.State == DrawItemState.Focus)
            {
                if(item.IsScriptEditor || item.IsValue)
                    e.DrawFocusRectangle();
            }
        }

        private void CmbExpression_KeyDown(object sender, KeyEventArgs e)
        {
            switch(e.KeyData)
            {
                case Keys.Escape:
                    // "escape" triggers Combo.DropDownClosed before the value
                    // is reset, and DropDownClosed handler launches the editor
                    // don't let it do so
                    _escapedCombo = true;
                    // Restores the text captured when the drop-down opened.
                    cmbExpression.Text = _editorExpression;
                    cmbExpression.DroppedDown = false;
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    break;
                case Keys.Up:
                    // Skips a non-selectable row above; from index 5 with a label at 4 the
                    // selection moves to 3.
                    if(cmbExpression.SelectedIndex > 0)
                    {
                        if(IsItemSelectable(cmbExpression.SelectedIndex - 1))
                            cmbExpression.SelectedIndex -= 1;
                        else
                            cmbExpression.SelectedIndex -= 2;
                    }

                    e.Handled = true;
                    break;
            }
        }

        private void CmbExpression_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            switch(e.KeyData)
            {
                // These keys leave the combo without a real choice, so the flag blocks the editor
                // launch in DropDownClosed.
                case Keys.Tab:
                case Keys.Menu:
                case Keys.Control | Keys.Tab:
                case Keys.Control | Keys.Menu:
                case Keys.Alt | Keys.Menu:
                    _escapedCombo = true;
                    break;
            }
        }

        private void CmbExpression_SelectionChanged(object sender, EventArgs e)
        {
            // The last item is excluded because there is no row below it to step to.
            if(cmbExpression.SelectedIndex < 0 || cmbExpression.SelectedIndex >= cmbExpression.Items.Count - 1)
                return;

            // Landing on a label moves one row down; selecting a label at index 2 selects index 3.
            if(!IsItemSelectable(cmbExpression.SelectedIndex))
                cmbExpression.SelectedIndex += 1;
        }

        private void CmbExpression_DropDownClosed(object sender, EventArgs e)
        {
            // Set by Escape, the keys in PreviewKeyDown, or focus loss.
            if(_escapedCombo)
                return;

            if(!(cmbExpression.SelectedItem is IScriptValueListItem item))
                return;

            if(item.IsScriptEditor)
            {
                IScriptEditorService svc = Services.GetService(typeof(IScriptEditorService)) as IScriptEditorService;
                // Without a script editor service the selection is left as is.
                if(svc == null)
                    return;

                var kind = ScriptKind;
                // Same resolution order as PopulateFields: explicit source, then the chart's, then
                // the report's.
                string sourceName = _scriptSource;
                if(string.IsNullOrEmpty(sourceName))
                {
                    sourceName = TargetChart.DataSource;
                    if(string.IsNullOrEmpty(sourceName))
                        sourceName = TargetChart.ParentReport.DataSourceName;
                }
                // A chart named "Chart1" with ScriptName "Y" gives "Chart1.Y".
                var scriptName = TargetChart.Name + "." + this.ScriptName;

                svc.EditScript(TargetChart.ParentReport, sourceName, kind, this, "EditorExpression", scriptName, true, out object text);

                // Queued so it runs after this handler and the combo's own close handling have
                // returned, then copies the edited text into Expression.
                cmbExpression.BeginInvoke(new Action(delegate
                {
                    Expression = EditorExpression;
                    cmbExpression.SelectAll();
                }));
            }
        }

        private void CmbExpression_Validating(object sender, CancelEventArgs e)
        {
            // Raises this control's Validating with the same arguments, so a handler can cancel
            // the combo's validation.
            OnValidating(e);
        }

        private bool IsItemSelectable(int idx)
        {
            // Out-of-range indexes and foreign item types count as not selectable.
            if(idx < 0 || idx >= cmbExpression.Items.Count)
                return false;

            if(!(cmbExpression.Items[idx] is IScriptValueListItem item))
                return false;

            // Only script-editor and value items are selectable; labels are headers.
            return item.IsScriptEditor || item.IsValue;
        }

        private void fieldProvider_DataSourceChanged(object sender, EventArgs e)
        {
            PopulateFields();
        }

        private void PopulateFields()
        {
            IsUpdating = true;
            // IsUpdating stays true while the list is cleared and refilled, and is reset at the
            // end.
            cmbExpression.Items.Clear();

            IScriptValueListService svc = Services.GetService(typeof(IScriptValueListService)) as IScriptValueListService;
            DataSource dataSource = null;

            string source = _scriptSource;
            if(string.IsNullOrEmpty(source))
            {
                source = TargetChart.DataSource;
                if(string.IsNullOrEmpty(source))
                    source = TargetChart.ParentReport.DataSourceName;
            }
            // An unknown source name leaves dataSource null, and null is passed on to the fill
            // call.
            if(TargetChart.ParentReport.DataSources.Contains(source))
                dataSource = TargetChart.ParentReport.DataSources[source];

            svc.FillListWithFields(cmbExpression.Items, TargetChart.ParentReport, dataSource, ScriptKind, false);

            IsUpdating = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            cmbExpression = new ComboBox();
            SuspendLayout();
            cmbExpression.Dock = DockStyle.Fill;
            cmbExpression.FormattingEnabled = true;
            cmbExpression.ItemHeight = 12;
            cmbExpression.Location = new Point(0, 0);
            cmbExpression.Name = "cmbExpression";
            cmbExpression.Size = new Size(217, 20);
            cmbExpression.TabIndex = 0;
            AutoScaleDimensions = new SizeF(6f, 12f);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(cmbExpression);
            Name = "ExpressionEditorControl";
            Size = new Size(217, 20);
            ResumeLayout(false);
        }
    }
}
