/*
 * Editor page for a chart's data source and filter expression. Init wires both editors to the
 * shared service provider and refreshes the page; InternalUpdateUI copies the filter from
 * TargetChart and enables the filter editor only when a data source is named and selected past
 * index 0. InternalApplyChanges writes back only the value of the editor that reported the change,
 * and a data-source change also asks the DesignerService to reset its data.
 */
using System;
using System.Windows.Forms;

using C1.Win.Localization;

using Strings = C1.Win.FlexReport.FlexDesigner.Strings;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
    internal partial class ChartFieldDataGeneralPage : ChartPageBase
    {
        public ChartFieldDataGeneralPage()
        {
            InitializeComponent();
            StringsManager.LocalizeControl(typeof(Strings), this, typeof(ChartFieldDataGeneralPage));
            // A data-source change refreshes this page first, so the filter editor's enabled state
            // follows the new source, then reports the change.
            dataSourceEditor.DataSourceChanged += dataSourceEditor_SelectedIndexChanged;
            // The filter is applied when its editor validates, usually on losing focus, not on
            // each keystroke.
            expFilter.Validating += OnEditorChanged;
        }

        public override void Init(IServiceProvider provider)
        {
            base.Init(provider);
            Tooltips.SetToolTip(expFilter, Strings.FieldDesigners.ChartField.FieldDataGeneralPage.ToolTip_ExpressionFilter);
            Tooltips.SetToolTip(dataSourceEditor, Strings.FieldDesigners.ChartField.FieldDataGeneralPage.ToolTip_DataSourceEditor);
            expFilter.ScriptKind = FlexDesigner.ScriptEditorContextKind.DataHandler;
            expFilter.ScriptName = "DataFilter";
            expFilter.Init(provider);
            dataSourceEditor.Init(provider);
            RefreshUI(false);
        }

        protected override void InternalUpdateUI(bool refreshData)
        {
            base.InternalUpdateUI(refreshData);
            expFilter.Expression = TargetChart.FilterExpression;
            bool data = !string.IsNullOrEmpty(dataSourceEditor.DataSource);
            // With no data source, or with index 0 selected, the filter editor stays disabled.
            expFilter.Enabled = data && dataSourceEditor.SelectedIndex > 0;
        }

        protected override void InternalApplyChanges(object sender)
        {
            base.InternalApplyChanges(sender);
            // The sender tells which editor changed, so only that value is written to TargetChart.
            if (sender == dataSourceEditor)
            {
                TargetChart.DataSource = dataSourceEditor.DataSource;
                // reset data
                var dataHandler = Services.GetService(typeof(DesignerService)) as DesignerService;
                if (dataHandler != null)
                {
                    dataHandler.ResetData();
                }
            }
            else if (sender == expFilter)
            {
                TargetChart.FilterExpression = expFilter.Expression;
            }
        }

        private void dataSourceEditor_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshUI(false);
            OnEditorChanged(sender, e);
        }
    }
}
