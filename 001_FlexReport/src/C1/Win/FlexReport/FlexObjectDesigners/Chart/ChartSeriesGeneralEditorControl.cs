/*
 * Edits the general settings of one chart series: its label and up to four value expressions whose
 * meaning depends on the chart type of the owning group. GetValueLabels maps the group's chart
 * type to value names; for example, a 2D Bubble group gives X, Y and Size. That count decides how
 * many label and editor pairs are shown. InternalUpdateUI pads the series' DataValues to that
 * count so that every shown editor has a value to bind to. InternalApplyChanges writes back only
 * the field of the sender control, and a changed series label renames the editors' script names
 * and raises SeriesLabelChanged.
 */
using System.Text;
using System.Windows.Forms;
using C1.Win.FlexReport.Chart;
using C1.Win.Localization;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
    internal class ChartSeriesGeneralEditorControl : ChartPageBase
    {
        /// <summary>
        /// The group is only type-tested, in GetValueLabels. Anything other than a Chart2DGroup or
        /// Chart3DGroup yields no value editors at all.
        /// </summary>
        private object _group;
        private ChartDataSeries _series;


        public ChartSeriesGeneralEditorControl()
        {

            // This call is required by the Windows Form Designer.
            InitializeComponent();
            StringsManager.LocalizeControl(typeof(FlexReport.FlexDesigner.Strings), this, typeof(ChartSeriesGeneralEditorControl));

            // add event handlers
            txtLabel.Validating += OnEditorChanged;
            expValue1.Validating += OnEditorChanged;
            expValue2.Validating += OnEditorChanged;
            expValue3.Validating += OnEditorChanged;
            expValue4.Validating += OnEditorChanged;
        }

        #region Series Label
        /// <summary>
        /// Raised after a changed series label has been stored, but not while the page is updating.
        /// </summary>
        public event System.EventHandler<System.EventArgs> SeriesLabelChanged;

        private void OnSeriesLabelChanged()
        {
            // While IsUpdating is set, renaming and the event are skipped, so filling the controls
            // during a refresh is not treated as a user edit.
            if (IsUpdating)
                return;

            UpdateScriptNames();
            if (SeriesLabelChanged != null)
                SeriesLabelChanged(this, new System.EventArgs());
        }
        #endregion Series Label

        /// <summary>
        /// Hands the service provider on to all four expression editors as well as to the base
        /// page.
        /// </summary>
        public override void Init(System.IServiceProvider provider)
        {
            base.Init(provider);
            Tooltips.SetToolTip(txtLabel, FlexReport.FlexDesigner.Strings.FieldDesigners.ChartField.SeriesGeneralEditor.ToolTip_TextLabel);
            expValue1.Init(provider);
            expValue2.Init(provider);
            expValue3.Init(provider);
            expValue4.Init(provider);
        }

        public void SetSeries(object group, ChartDataSeries series)
        {
            _group = group;
            _series = series;

            RefreshUI(false);
        }

        protected override void InternalUpdateUI(bool refreshData)
        {
            base.InternalUpdateUI(refreshData);
            if (_series == null)
            {
                Enabled = false;
                txtLabel.Text = "";
                // With no series, a value count of 0 hides all four pairs and clears their text.
                UpdateValueEditor(lblValue1, expValue1, 0, 0, null);
                UpdateValueEditor(lblValue2, expValue2, 1, 0, null);
                UpdateValueEditor(lblValue3, expValue3, 2, 0, null);
                UpdateValueEditor(lblValue4, expValue4, 3, 0, null);
                return;
            }

            Enabled = true;
            txtLabel.Text = _series.Label;
            string[] valueLabels = GetValueLabels();
            int valueCount = valueLabels == null ? 0 : valueLabels.Length;
            // ensure there are enough values
            for (int i = _series.DataValues.Count; i < valueCount; i++)
                _series.DataValues.AddNewValue();
            UpdateValueEditor(lblValue1, expValue1, 0, valueCount, valueLabels);
            UpdateValueEditor(lblValue2, expValue2, 1, valueCount, valueLabels);
            UpdateValueEditor(lblValue3, expValue3, 2, valueCount, valueLabels);
            UpdateValueEditor(lblValue4, expValue4, 3, valueCount, valueLabels);
        }

        protected override void InternalApplyChanges(object sender)
        {
            base.InternalApplyChanges(sender);
            if (_series == null)
                return;

            if (sender == txtLabel)
            {
                string value = txtLabel.Text;
                // The label is compared before assigning, so renaming and the event run only on an
                // actual change.
                if (_series.Label != value)
                {
                    _series.Label = txtLabel.Text;
                    OnSeriesLabelChanged();
                }
            }
            else if (sender == expValue1)
            {
                // An editor is visible only when its index is below the value count, and the
                // refresh guaranteed that DataValues reaches that index. Hidden editors are
                // therefore never written.
                if (expValue1.Visible)
                    _series.DataValues[0].ValueExpression = expValue1.Expression;
            }
            else if (sender == expValue2)
            {
                if (expValue2.Visible)
                    _series.DataValues[1].ValueExpression = expValue2.Expression;
            }
            else if (sender == expValue3)
            {
                if (expValue3.Visible)
                    _series.DataValues[2].ValueExpression = expValue3.Expression;
            }
            else if (sender == expValue4)
            {
                if (expValue4.Visible)
                    _series.DataValues[3].ValueExpression = expValue4.Expression;
            }
        }

        /// <summary>
        /// The pair is shown when valueIndex is less than valueLength. For a HiLo group (length 2),
        /// index 1 shows "Low:" with the expression of DataValues[1], while index 2 is hidden and
        /// blanked. When valueLength is above zero, valueLabels must hold at least that many names.
        /// </summary>
        private void UpdateValueEditor(Label label, ExpressionEditorControl editor, int valueIndex, int valueLength, string[] valueLabels)
        {
            bool hasValueEditor = valueLength > valueIndex;
            label.Visible = editor.Visible = hasValueEditor;
            label.Text = hasValueEditor ? valueLabels[valueIndex] + ":" : "";
            editor.Expression = hasValueEditor ? _series.DataValues[valueIndex].ValueExpression : "";
            if (hasValueEditor)
                UpdateScriptName(editor, valueLabels[valueIndex]);
        }

        /// <summary>
        /// Runs after a series label change. It renames only the editors that have a value name;
        /// editors past that count keep their previous script names.
        /// </summary>
        private void UpdateScriptNames()
        {
            string[] labels = GetValueLabels();
            if (labels == null)
                return;
            int length = labels.Length;
            if (length > 0)
                UpdateScriptName(expValue1, labels[0]);
            if (length > 1)
                UpdateScriptName(expValue2, labels[1]);
            if (length > 2)
                UpdateScriptName(expValue3, labels[2]);
            if (length > 3)
                UpdateScriptName(expValue4, labels[3]);
        }

        /// <summary>
        /// Builds a name such as "SeriesValue (Sales.High)" for series label Sales and value name
        /// High. It builds "SeriesValue (High)" when the series label is null or empty.
        /// </summary>
        private void UpdateScriptName(ExpressionEditorControl editor, string valueLabel)
        {
            StringBuilder sb = new StringBuilder("SeriesValue");
            sb.Append(" (");
            if (!string.IsNullOrEmpty(_series.Label))
                sb.Append(_series.Label + ".");
            sb.Append(valueLabel);
            sb.Append(")");
            editor.ScriptName = sb.ToString();
        }

        /// <summary>
        /// Returns null when the group is neither 2D nor 3D. Every other case returns between one
        /// and four names, matching the four editors.
        /// </summary>
        private string[] GetValueLabels()
        {
            Chart2DGroup group2D = _group as Chart2DGroup;
            if (group2D != null)
            {
                switch (group2D.ChartType)
                {
                    case Chart2DType.XYPlot:
                        return new[] { "X", "Y"};
                    case Chart2DType.HiLo:
                        return new[] { "High", "Low" };
                    case Chart2DType.Gantt:
                        return new[] { "Start", "Finish" };
                    case Chart2DType.Polar:
                        return new[] { "Angle", "Radius" };
                    case Chart2DType.Bubble:
                        return new[] { "X", "Y", "Size" };
                    case Chart2DType.HiLoOpenClose:
                    case Chart2DType.Candle:
                        return new[] { "High", "Low", "Open", "Close" };
                    default:
                        return new[] { "Value" };
                }
            }

            Chart3DGroup group3D = _group as Chart3DGroup;
            if (group3D != null)
            {
                // Only a 3D scatter chart whose data is laid out as XYZ needs three values. Every
                // other 3D chart uses a single value.
                if (group3D.ChartType == Chart3DType.Scatter && group3D.ChartData.Layout == Chart3DDataLayout.SeriesAsXYZ)
                    return new[] { "X", "Y", "Z" };
                else
                    return new[] { "Value" };
            }
            return null;
        }

        #region Component Designer generated code

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.txtLabel = new System.Windows.Forms.TextBox();
            this.lblLabel = new System.Windows.Forms.Label();
            this.lblValue1 = new System.Windows.Forms.Label();
            this.lblValue2 = new System.Windows.Forms.Label();
            this.lblValue3 = new System.Windows.Forms.Label();
            this.lblValue4 = new System.Windows.Forms.Label();
            this.expValue4 = new C1.Win.FlexReport.FlexObjectDesigners.ExpressionEditorControl();
            this.expValue3 = new C1.Win.FlexReport.FlexObjectDesigners.ExpressionEditorControl();
            this.expValue2 = new C1.Win.FlexReport.FlexObjectDesigners.ExpressionEditorControl();
            this.expValue1 = new C1.Win.FlexReport.FlexObjectDesigners.ExpressionEditorControl();
            this.lblValues = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // txtLabel
            // 
            this.txtLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtLabel.Location = new System.Drawing.Point(10, 25);
            this.txtLabel.Name = "txtLabel";
            this.txtLabel.Size = new System.Drawing.Size(414, 21);
            this.txtLabel.TabIndex = 1;
            // 
            // lblLabel
            // 
            this.lblLabel.AutoSize = true;
            this.lblLabel.Location = new System.Drawing.Point(8, 10);
            this.lblLabel.Name = "lblLabel";
            this.lblLabel.Size = new System.Drawing.Size(83, 12);
            this.lblLabel.TabIndex = 0;
            this.lblLabel.Text = "Series Label:";
            // 
            // lblValue1
            // 
            this.lblValue1.AutoSize = true;
            this.lblValue1.Location = new System.Drawing.Point(8, 94);
            this.lblValue1.Name = "lblValue1";
            this.lblValue1.Size = new System.Drawing.Size(47, 12);
            this.lblValue1.TabIndex = 3;
            this.lblValue1.Text = "Value1:";
            // 
            // lblValue2
            // 
            this.lblValue2.AutoSize = true;
            this.lblValue2.Location = new System.Drawing.Point(8, 144);
            this.lblValue2.Name = "lblValue2";
            this.lblValue2.Size = new System.Drawing.Size(47, 12);
            this.lblValue2.TabIndex = 5;
            this.lblValue2.Text = "Value2:";
            // 
            // lblValue3
            // 
            this.lblValue3.AutoSize = true;
            this.lblValue3.Location = new System.Drawing.Point(8, 195);
            this.lblValue3.Name = "lblValue3";
            this.lblValue3.Size = new System.Drawing.Size(47, 12);
            this.lblValue3.TabIndex = 7;
            this.lblValue3.Text = "Value3:";
            // 
            // lblValue4
            // 
            this.lblValue4.AutoSize = true;
            this.lblValue4.Location = new System.Drawing.Point(8, 246);
            this.lblValue4.Name = "lblValue4";
            this.lblValue4.Size = new System.Drawing.Size(47, 12);
            this.lblValue4.TabIndex = 9;
            this.lblValue4.Text = "Value4:";
            // 
            // expValue4
            // 
            this.expValue4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.expValue4.Location = new System.Drawing.Point(10, 261);
            this.expValue4.Name = "expValue4";
            this.expValue4.Size = new System.Drawing.Size(414, 22);
            this.expValue4.TabIndex = 10;
            // 
            // expValue3
            // 
            this.expValue3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.expValue3.Location = new System.Drawing.Point(10, 210);
            this.expValue3.Name = "expValue3";
            this.expValue3.Size = new System.Drawing.Size(414, 22);
            this.expValue3.TabIndex = 8;
            // 
            // expValue2
            // 
            this.expValue2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.expValue2.Location = new System.Drawing.Point(10, 159);
            this.expValue2.Name = "expValue2";
            this.expValue2.Size = new System.Drawing.Size(414, 22);
            this.expValue2.TabIndex = 6;
            // 
            // expValue1
            // 
            this.expValue1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.expValue1.Location = new System.Drawing.Point(10, 109);
            this.expValue1.Name = "expValue1";
            this.expValue1.Size = new System.Drawing.Size(414, 22);
            this.expValue1.TabIndex = 4;
            // 
            // lblValues
            // 
            this.lblValues.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblValues.BackColor = System.Drawing.SystemColors.Highlight;
            this.lblValues.Font = new System.Drawing.Font("SimSun", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lblValues.Location = new System.Drawing.Point(10, 59);
            this.lblValues.Name = "lblValues";
            this.lblValues.Size = new System.Drawing.Size(414, 25);
            this.lblValues.TabIndex = 2;
            this.lblValues.Text = "Values:";
            this.lblValues.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ChartSeriesGeneralEditorControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblValues);
            this.Controls.Add(this.expValue4);
            this.Controls.Add(this.expValue3);
            this.Controls.Add(this.expValue2);
            this.Controls.Add(this.expValue1);
            this.Controls.Add(this.lblValue4);
            this.Controls.Add(this.lblValue3);
            this.Controls.Add(this.lblValue2);
            this.Controls.Add(this.lblValue1);
            this.Controls.Add(this.txtLabel);
            this.Controls.Add(this.lblLabel);
            this.Name = "ChartSeriesGeneralEditorControl";
            this.Size = new System.Drawing.Size(434, 300);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private TextBox txtLabel;
        private Label lblLabel;
        private Label lblValue1;
        private Label lblValue2;
        private Label lblValue3;
        private Label lblValue4;
        private ExpressionEditorControl expValue1;
        private ExpressionEditorControl expValue2;
        private ExpressionEditorControl expValue3;
        private ExpressionEditorControl expValue4;
        private Label lblValues;

        #endregion
    }
}
