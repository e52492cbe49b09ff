/*
 * Hosts a tabbed editor for one chart data series, with General, Style and DataLabel tabs each
 * backed by its own sub-editor. SetSeries stores the group, series and default color, then
 * RefreshUI runs InternalUpdateUI, which picks the visible tabs and hands the same state to every
 * sub-editor. Label edits in the General tab are passed on through SeriesLabelChanged so a host
 * list can redraw.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport.Chart;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
	internal partial class ChartDataSeriesEditorControl : ChartPageBase
	{
		private object _group;
		private ChartDataSeries _series;
		private Color _defColor = Color.Black;

		public ChartDataSeriesEditorControl()
		{
			InitializeComponent();
			C1.Win.Localization.StringsManager.LocalizeControl(typeof(FlexReport.FlexDesigner.Strings), this, typeof(ChartDataSeriesEditorControl));
	
			// Relays the General editor's label change to this control's own SeriesLabelChanged
			// event.
			this.chartSeriesGeneralEditorControl1.SeriesLabelChanged += (s, e) => this.OnSeriesLabelChanged();
		}

		public override void Init(System.IServiceProvider provider)
		{
			base.Init(provider);
			this.chartSeriesDataLabelEditorControl1.Init(provider);
			this.chartSeriesGeneralEditorControl1.Init(provider);
			this.chartSeriesStyleEditorControl1.Init(provider);
		}

		public event System.EventHandler<EventArgs> SeriesLabelChanged;

		public void SetSeries(object group, ChartDataSeries series, Color defColor)
		{
			this._group = group;
			this._series = series;
			this._defColor = defColor;
			RefreshUI(false);
		}

		protected override void InternalUpdateUI(bool refreshData)
		{
			base.InternalUpdateUI(refreshData);

			// With no series the whole editor is disabled, not hidden.
			this.Enabled = this._series != null;
			Chart3DGroup group = this._group as Chart3DGroup;
			// Style shows when the group is not a 3D group, and for a 3D group only under the
			// ChartByIndex layout; DataLabel shows only when the group is not a 3D group.
			var styleVisible = group == null || group.ChartData.Layout == Chart3DDataLayout.ChartByIndex;
			var dataLabelVisible = (group == null);
			// Both optional tabs are removed first and then re-added in order, so repeated
			// refreshes never duplicate them and Style always comes before DataLabel.
			tabControl1.TabPages.Remove(tabStyle);
			tabControl1.TabPages.Remove(tabDataLabel);
			if (styleVisible)
				tabControl1.TabPages.Add(tabStyle);
			if (dataLabelVisible)
				tabControl1.TabPages.Add(tabDataLabel);

			this.chartSeriesGeneralEditorControl1.SetSeries(this._group, this._series);
			this.chartSeriesStyleEditorControl1.SetSeries(this._group, this._series, _defColor);
			this.chartSeriesDataLabelEditorControl1.SetSeries(this._group, this._series);
		}

		public override Size GetPreferredSize(Size proposedSize)
		{
			int height = System.Math.Max(this.chartSeriesGeneralEditorControl1.PreferredSize.Height,
										 this.chartSeriesStyleEditorControl1.PreferredSize.Height);
			height = System.Math.Max(height, this.chartSeriesDataLabelEditorControl1.PreferredSize.Height);
			// Adds the space taken by tab headers and borders (the tab control's height minus its
			// display area) to the tallest sub-editor; with the designer minimum heights 283, 170
			// and 274, the base is 283.
			height += tabControl1.Height - tabControl1.DisplayRectangle.Height;
			return new System.Drawing.Size(proposedSize.Width, height + 5);
		}

		private void OnSeriesLabelChanged()
		{
			if (this.SeriesLabelChanged != null)
				this.SeriesLabelChanged(this, new EventArgs());
		}
	}
}
