/*
 * Edits the data series of one chart group, with a list of the group's SeriesValues above a
 * ChartDataSeriesEditorControl. Init resolves the group and its data from the group ID, and each
 * refresh passes the selected series, the group and a generated default color to the editor. New
 * series get a unique label, a symbol shape chosen by position and, for 2D groups, any wizard
 * properties. Label edits in the editor redraw the list.
 */
using System;
using System.Linq;
using System.Drawing;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;

internal partial class ChartDataSeriesPage : ChartPageBase
{
	private const int NBaseSymbolNumbers = 16;

	private readonly int _groupID;
	private Object _group;
	private ChartData _chartData;
	private ChartDataSeriesCollection _chartDataSeriesCollection;

	public ChartDataSeriesPage()
	{
		this.InitializeComponent();

		this.collectionView1.SelectedItemChanged += collectionView1_SelectedItemChanged;
		this.chartDataSeriesEditor1.SeriesLabelChanged += chartDataSeriesEditor1_SeriesLabelChanged;
	}

	public ChartDataSeriesPage(int groupID)
		: this()
	{
		_groupID = groupID;
	}

	public override void Init(IServiceProvider provider)
	{
		base.Init(provider);
		this.chartDataSeriesEditor1.Init(provider);

		ChartField chart = this.TargetChart;
		switch (_groupID)
		{
			case 0:
				this._group = chart.ChartGroups2D.Group0;
				_chartData = chart.ChartGroups2D.Group0.ChartData;
				break;
			case 1:
				this._group = chart.ChartGroups2D.Group1;
				_chartData = chart.ChartGroups2D.Group1.ChartData;
				break;
			case 2:
				this._group = chart.ChartGroups3D.Group0;
				_chartData = chart.ChartGroups3D.Group0.ChartData;
				break;
		}
		_chartDataSeriesCollection = _chartData.SeriesValues;
		this.collectionView1.Init(provider, _chartDataSeriesCollection, CreateType);
	}

	protected override void InternalUpdateUI(bool refreshData)
	{
		base.InternalUpdateUI(refreshData);

		if (refreshData)
			this.collectionView1.RefreshUI(true);
		int selectedIndex = this.collectionView1.SelectedIndex;
		ChartDataSeries selectedSeries = selectedIndex == -1 ? null : _chartDataSeriesCollection[selectedIndex];
		var colorGen = Services.GetService(typeof(ColorGenerator)) as ColorGenerator;
		System.Drawing.Color defColor = Color.Black;
		// The color generator is reset to the series count and asked for the color at the selected
		// index, so each series' default color follows its position; with no selection or no
		// generator the default stays black.
		if (selectedIndex >= 0 && colorGen != null)
		{
			colorGen.Reset(this._chartDataSeriesCollection.Count);
			defColor = colorGen.GetNextColor(selectedIndex);
		}
		if (selectedSeries != null)
			selectedSeries.DataLabel.Style.SetBaseStyle(TargetChart.ChartLabels.DefaultLabelStyle);
		this.chartDataSeriesEditor1.SetSeries(this._group, selectedSeries, defColor);
	}

	public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
	{
		return new System.Drawing.Size(proposedSize.Width, this.chartDataSeriesEditor1.Top + this.chartDataSeriesEditor1.PreferredSize.Height + 5);
	}

	void chartDataSeriesEditor1_SeriesLabelChanged(object sender, EventArgs e)
	{
		this.collectionView1.UpdateListView();
	}

	void collectionView1_SelectedItemChanged(object sender, EventArgs e)
	{
		// Selection changes raised while a refresh is running are ignored, so RefreshUI does not
		// re-enter itself.
		if (IsUpdating)
			return;
		this.RefreshUI(false);
	}

	object CreateType()
	{
		ChartDataSeries result = new ChartDataSeries
		{
			Label = GenerateNewName()
		};
		// Cycles through shapes 1 to 15 by the current count: counts 0, 14, 15 and 16 give shapes
		// 1, 15, 1 and 2.
		result.SymbolStyle.Shape = (ChartSymbolShape)(_chartDataSeriesCollection.Count % (NBaseSymbolNumbers - 1) + 1);
		var group2D = this._group as Chart2DGroup;
		if (group2D != null && group2D.WizardProps != null)
			group2D.WizardProps.ApplyTo(result);
			return result;
	}

	private string GenerateNewName()
	{
		var hashCodes = this._chartDataSeriesCollection
			.Where(series => series.Label != null)
			.Select(series => series.Label.GetHashCode())
			.ToList();
		int number = 0;
		while (true)
		{
			// Returns the first SeriesN whose hash code matches no existing label; with Series0
			// and Series1 present, it returns Series2.
			string name = "Series" + number.ToString();
			if (!hashCodes.Contains(name.GetHashCode()))
				return name;
			number++;
		}
	}
}
