/*
 * Lets the user pick a chart's data source from a drop-down list of the report's data sources,
 * with a first entry standing for the default. DataSource turns the selection back into a name,
 * and DataSourceChanged fires on changes made after Init, except those made while IsUpdating is
 * set.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class DataSourceEditor : ChartPageBase
{
  private string _chartDataSource = "";
  private IContainer components;
  private ComboBox cmbDataSourceNames;

  public DataSourceEditor()
  {
    InitializeComponent();
  }

  public override void Init(IServiceProvider provider)
  {
    base.Init(provider);

    ChartField chart = TargetChart;

    _chartDataSource = chart.DataSource;
    FillDataSourceNames();

    if (string.IsNullOrEmpty(chart.DataSource))
      cmbDataSourceNames.SelectedIndex = 0;

    cmbDataSourceNames.Text = chart.DataSource;
    // The handler is attached only after the initial selection, so setting up the list does not
    // raise DataSourceChanged.
    cmbDataSourceNames.SelectedIndexChanged += new EventHandler(cmbDataSourceNames_SelectedIndexChanged);
  }

  public event EventHandler<EventArgs> DataSourceChanged;

  public int SelectedIndex
  {
    get { return cmbDataSourceNames.SelectedIndex; }
  }

  public string DataSource
  {
    get
    {
      // With nothing selected, the value captured in Init is returned; the default entry at index
      // 0 maps to an empty string.
      if (cmbDataSourceNames.SelectedIndex == -1)
        return _chartDataSource;

      if (cmbDataSourceNames.SelectedIndex == 0)
        return "";

      return cmbDataSourceNames.Text;
    }
  }

  void cmbDataSourceNames_SelectedIndexChanged(object sender, EventArgs e)
  {
    if (IsUpdating)
      return;

    if (DataSourceChanged != null)
      DataSourceChanged(this, EventArgs.Empty);
  }

  private void FillDataSourceNames()
  {
    cmbDataSourceNames.Items.Clear();
    cmbDataSourceNames.Items.Add(Strings.FieldDesigners.ChartField.DefaultDataSource);

    // Without a parent report, only the default entry is listed.
    if (TargetChart.ParentReport == null)
      return;

    foreach (DataSource ds in TargetChart.ParentReport.DataSources)
      cmbDataSourceNames.Items.Add(ds.Name);
  }

  protected override void Dispose(bool disposing)
  {
    if (disposing && components != null)
      components.Dispose();
    base.Dispose(disposing);
  }

  private void InitializeComponent()
  {
    cmbDataSourceNames = new ComboBox();
    SuspendLayout();

    cmbDataSourceNames.Dock = DockStyle.Fill;
    cmbDataSourceNames.DropDownStyle = ComboBoxStyle.DropDownList;
    cmbDataSourceNames.FormattingEnabled = true;
    cmbDataSourceNames.Location = new Point(0, 0);
    cmbDataSourceNames.Name = "cmbDataSourceNames";
    cmbDataSourceNames.Size = new Size(287, 20);
    cmbDataSourceNames.TabIndex = 0;

    AutoScaleDimensions = new SizeF(6F, 12F);
    AutoScaleMode = AutoScaleMode.Font;
    Controls.Add(cmbDataSourceNames);
    Name = "DataSourceEditorControl";
    Size = new Size(287, 20);
    ResumeLayout(false);
  }
}
