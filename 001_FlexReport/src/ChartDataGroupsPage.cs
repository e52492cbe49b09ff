/*
 * Edits the category or series groups of one chart data block, with a list view above a group
 * editor. Init picks the data block from the group ID and the collection from the category flag,
 * then binds the list with CreateType as its factory for new items. Selecting a row refreshes the
 * editor with that group, and renaming a group redraws the list.
 */
using System;
using System.Linq;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;

internal partial class ChartDataGroupsPage : ChartPageBase
{
	private readonly int _groupID;
	private readonly bool _isCategory;

	private ChartData _chartData;
	private ChartDataGroupsCollection _chartDataGroups;

	public ChartDataGroupsPage()
	{
		this.InitializeComponent();

		this.collectionView1.SelectedItemChanged += collectionView1_SelectedItemChanged;
		this.chartDataGroupEditor1.GroupNameChanged += chartDataGroupEditor1_GroupNameChanged;
	}

	public ChartDataGroupsPage(int groupID, bool isCategory)
		: this()
	{
		_groupID = groupID;
		_isCategory = isCategory;
	}

	public override void Init(IServiceProvider provider)
	{
		base.Init(provider);
		this.chartDataGroupEditor1.Init(provider);

		ChartField chart = this.TargetChart;
		// IDs 0 and 1 select the first and second 2D groups, and ID 2 selects the first 3D group.
		switch (_groupID)
		{
			case 0:
				_chartData = chart.ChartGroups2D.Group0.ChartData;
				break;
			case 1:
				_chartData = chart.ChartGroups2D.Group1.ChartData;
				break;
			case 2:
				_chartData = chart.ChartGroups3D.Group0.ChartData;
				break;
		}
		_chartDataGroups = _isCategory ?_chartData.CategoryGroups : _chartData.SeriesGroups;

		this.collectionView1.Init(provider, _chartDataGroups, CreateType);
	}

	protected override void InternalUpdateUI(bool refreshData)
	{
		base.InternalUpdateUI(refreshData);

		if (refreshData)
			this.collectionView1.RefreshUI(true);
		int selectedIndex = this.collectionView1.SelectedIndex;
		// An index of -1 means no row is selected, so the editor receives null.
		ChartDataGroup selectedGroup = selectedIndex == -1 ? null : _chartDataGroups[selectedIndex];
		this.chartDataGroupEditor1.SetGroup(selectedGroup);
	}

	public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
	{
		// Height is the editor's top edge plus its preferred height plus a 5-pixel margin.
		return new System.Drawing.Size(proposedSize.Width, this.chartDataGroupEditor1.Top + this.chartDataGroupEditor1.PreferredSize.Height + 5);
	}

	private void chartDataGroupEditor1_GroupNameChanged(object sender, EventArgs e)
	{
		this.collectionView1.UpdateListView();
	}

	void collectionView1_SelectedItemChanged(object sender, EventArgs e)
	{
		this.RefreshUI(false);
	}

	object CreateType()
	{
		return new ChartDataGroup
		{
			Name = GenerateNewName()
		};
	}

	private string GenerateNewName()
	{
		string type = _isCategory ? "CategoryGroup" : "SeriesGroup";
		string prefix = string.Format("{0}_{1}", this.TargetChart.Name, type);
		// Only hash codes of existing non-null names are kept, and each candidate is tested
		// against them: for a chart named Chart1 where Chart1_SeriesGroup0 is taken, the result is
		// Chart1_SeriesGroup1.
		var hashCodes = _chartDataGroups.Where(group => group.Name != null).Select(group => group.Name.GetHashCode()).ToList();
		int number = 0;
		while (true)
		{
			string name = prefix + number.ToString();
			if (!hashCodes.Contains(name.GetHashCode()))
				return name;
			number++;
		}
	}
}
