/*
 * Lets the user turn the target chart's first 2D group into a simple single-series chart, then
 * edit its type, X and Y expressions, 3D view and line, symbol or fill style. InternalUpdateUI
 * reads the chart into the controls and caches the X and Y expressions in _dataX and _dataY.
 * InternalApplyChanges writes back only the part that belongs to the control passed as sender.
 * SwitchSimpleChartType reuses the cached expressions when a type change moves X and Y between
 * data values and the category group. The _show flags set while reading decide which style buttons
 * are visible and which style edits are written back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Win.Localization;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.FlexReport.Chart;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
	internal partial class ChartGeneralSimple2DPage : ChartPageBase
	{
		/// <summary>
		/// Declaration order matters: the combo items come from Enum.GetNames in this order, and
		/// SelectedIndex is cast to and from this enum, so reordering or inserting members changes
		/// which chart each item produces.
		/// </summary>
		enum SimpleChartType
		{
			Scatter, Bar, Column, Pie, Doughnut, Area
		}
		// current supported simple 2D chart types
		// Scatter,Bar,Column,Pie(Doughnut),Area
		// current supported data settings
		// SeriesValues.Count == 1, SeriesValue.DataValues.Count >= 2
		bool _showLine = false;
		/// <summary>
		/// With _showLine, these flags are recomputed on each UI update: line and symbol are on
		/// only for a 2D XYPlot, and fill is on otherwise. InternalApplyChanges ignores clicks from
		/// a button whose flag is off.
		/// </summary>
		bool _showSymbol = false;
		bool _showFill = false;
		/// <summary>
		/// For Scatter, X is DataValues[0] and Y is DataValues[1]; for the other types, X is the
		/// first category group's expression and Y is DataValues[0].
		/// </summary>
		string _dataX = "";
		string _dataY = "";

		public ChartGeneralSimple2DPage()
		{
			InitializeComponent();
			StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(ChartGeneralSimple2DPage));
			
			FillCombos();

			// The expression editors report on Validating, so a change is applied when focus
			// leaves them rather than on every keystroke; the style buttons report on Click.
			this.chkSimple2DChart.CheckedChanged += new System.EventHandler(this.OnEditorChanged);
			this.chkUse3D.CheckedChanged += new System.EventHandler(this.OnEditorChanged);
			this.cmbChartType.SelectedIndexChanged += new System.EventHandler(this.OnEditorChanged);
			this.expX.Validating += new System.ComponentModel.CancelEventHandler(this.OnEditorChanged);
			this.expY.Validating += new System.ComponentModel.CancelEventHandler(this.OnEditorChanged);
			this.btnLine.Click += new System.EventHandler(this.OnEditorChanged);
			this.btnFill.Click += new System.EventHandler(this.OnEditorChanged);
			this.btnSymbol.Click += new System.EventHandler(this.OnEditorChanged);
		}

		#region FillCombos

		private void FillCombos()
		{
			// Adds one item per enum name in declaration order, so item index equals the enum's
			// integer value.
			foreach (string s in Enum.GetNames(typeof(SimpleChartType)))
			{
				this.cmbChartType.Items.Add(s);
			}
		}

		#endregion

		#region IEditorPage Members

		/// <summary>
		/// Initializes the page.
		/// </summary>
		/// <param name="provider">Service provider.</param>
		public override void Init(IServiceProvider provider)
		{
			base.Init(provider);

			Tooltips.SetToolTip(this.chkSimple2DChart, Strings.FieldDesigners.ChartField.GeneralSimple2DPage.ToolTip_CheckBoxSimple2DChart);
			Tooltips.SetToolTip(this.chkUse3D, Strings.FieldDesigners.ChartField.GeneralSimple2DPage.ToolTip_CheckBoxUse3D);
			
			this.expX.Init(provider);
			this.expY.Init(provider);

			this.expX.ScriptName = "SeriesValue (X)";
			this.expY.ScriptName = "SeriesValue (Y)";

			this.RefreshUI(false);
		}

		#endregion

		#region InternalUpdateUI

		/// <summary>
		/// Overridden to update the UI with the report object data.
		/// </summary>
		/// <param name="refreshData">Specifies whether to refresh data fields from the designers or not.</param>
		protected override void InternalUpdateUI(bool refreshData)
		{
			base.InternalUpdateUI(refreshData);

			bool isSimple2DChart = IsSimple2DChart();

			this.chkSimple2DChart.Checked = isSimple2DChart;
			// Once the chart is simple, the box stays checked and disabled, so it can only switch
			// a chart to simple mode, never out of it.
			this.chkSimple2DChart.Enabled = !isSimple2DChart;
			this.groupBox1.Enabled = isSimple2DChart;

			if (!isSimple2DChart)
			{
				// Clears the editors so a non-simple chart shows no stale type or expressions; the
				// cached _dataX and _dataY are kept.
				this.cmbChartType.SelectedIndex = -1;
				this.expX.Expression = "";
				this.expY.Expression = "";
				return;
			}

			SimpleChartType simpleType = GetSimpleChartType();
			this.cmbChartType.SelectedIndex = (int)simpleType;

			Chart2DGroup group = this.TargetChart.ChartGroups2D.Group0;
			// IsSimple2DChart has guaranteed exactly one series here, with at least two values for
			// XYPlot, or one value plus a category group for the other types.
			C1.Win.FlexReport.Chart.ChartDataSeries dataSeries = group.ChartData.SeriesValues[0];

			if (simpleType == SimpleChartType.Scatter)
			{
				_dataX = dataSeries.DataValues[0].ValueExpression;
				_dataY = dataSeries.DataValues[1].ValueExpression;
			}
			else
			{
				_dataX = group.ChartData.CategoryGroups[0].GroupExpression;
				_dataY = dataSeries.DataValues[0].ValueExpression;
			}
			this.expX.Expression = _dataX;
			this.expY.Expression = _dataY;

			// Checked only when the group uses 3D and the view is not flat; for example, Use3D
			// true with Depth 0 shows unchecked.
			bool use3D = group.Use3D && !Is2DViewPort();
			this.chkUse3D.Checked = use3D;

			// Gives the style buttons a series color from the ColorGenerator service, or black
			// when that service is not registered.
			ColorGenerator generator = this.Services.GetService(typeof(ColorGenerator)) as ColorGenerator;
			Color seriesColor = System.Drawing.Color.Black;
			if (generator != null)
			{
				generator.Reset(1);
				seriesColor = generator.GetNextColor(0);
			}

			// Only a 2D Scatter shows the line and symbol buttons; a 3D Scatter and every other
			// type show only the fill button.
			_showLine = (group.ChartType == Chart2DType.XYPlot && !use3D);
			_showSymbol = _showLine;
			_showFill = !_showLine;

			btnLine.Visible = _showLine;
			btnSymbol.Visible = _showSymbol;
			btnFill.Visible = _showFill;

			if (_showLine)
			{
				this.btnLine.Color = seriesColor;
				this.btnLine.DashStyle = dataSeries.LineStyle.Pattern;
				this.btnLine.LineColor = dataSeries.LineStyle.Color;
				this.btnLine.LineWidth = FillBrushFactory.ToUnitInfo(dataSeries.LineStyle.Thickness);
			}
			if (_showSymbol)
			{
				this.btnSymbol.Color = Color.Transparent;
				this.btnSymbol.SymbolColor = dataSeries.SymbolStyle.Color;
				this.btnSymbol.SymbolSize = FillBrushFactory.ToUnitInfo(dataSeries.SymbolStyle.Size);
				this.btnSymbol.SymbolShape = dataSeries.SymbolStyle.Shape;
				this.btnSymbol.LineColor = dataSeries.SymbolStyle.OutlineColor;
				this.btnSymbol.LineWidth = FillBrushFactory.ToUnitInfo(dataSeries.SymbolStyle.OutlineWidth);
			}
			if (_showFill)
			{
				this.btnFill.Color = seriesColor;
				this.btnFill.FillStyle = dataSeries.FillStyle;
				this.btnFill.SolidColor = dataSeries.FillStyle.Color1;
				this.btnFill.GradientColor = dataSeries.FillStyle.Color2;
				// Gradient copies the gradient style, Hatch copies the hatch style, and any other
				// fill resets both to None, which InternalApplyChanges later reads back as a solid
				// fill.
				switch (dataSeries.FillStyle.FillType)
				{
					case ChartFillType.Gradient:
						this.btnFill.GradientStyle = dataSeries.FillStyle.GradientStyle;
						break;
					case ChartFillType.Hatch:
						this.btnFill.HatchStyle = dataSeries.FillStyle.HatchStyle;
						break;
					default:
						this.btnFill.GradientStyle = ChartGradientStyle.None;
						this.btnFill.HatchStyle = ChartHatchStyle.None;
						break;
				}
			}
		}

		#endregion

		#region InternalApplyChanges

		/// <summary>
		/// Overridden to update the report object from this page data.
		/// </summary>
		/// <param name="sender">Object generating the event.</param>
		protected override void InternalApplyChanges(object sender)
		{
			base.InternalApplyChanges(sender);

			if (sender == chkSimple2DChart)
			{
				// Unchecking does nothing here; after generating the chart, focus moves into the
				// group that has just been enabled.
				if (this.chkSimple2DChart.Checked)
				{
					this.GenerateSimple2DChart();
					this.RefreshUI(false);
					this.groupBox1.Focus();
				}
			}
			else if (sender == this.chkUse3D)
			{
				ApplyUse3D(this.chkUse3D.Checked);
				this.RefreshUI(false);
			}
			else if (sender == this.cmbChartType)
			{
				// The combo index maps straight to SimpleChartType because the items follow enum
				// order.
				SimpleChartType type = (SimpleChartType)this.cmbChartType.SelectedIndex;
				this.SwitchSimpleChartType(type);
				this.RefreshUI(false);
			}
			// Closing the form validates hidden pages too (Mono): the group's editors write only to a simple chart.
			else if (IsSimple2DChart())
			{
				Chart2DGroup group = this.TargetChart.ChartGroups2D.Group0;
				ChartDataSeries dataSeries = group.ChartData.SeriesValues[0];

				if (sender == this.expX || sender == this.expY)
				{
					// Both expressions are saved together, so validating one editor also stores
					// whatever the other currently holds; their placement follows the group's
					// ChartType, as in InternalUpdateUI.
					_dataX = this.expX.Expression;
					_dataY = this.expY.Expression;

					if (group.ChartType == Chart2DType.XYPlot)
					{
						dataSeries.DataValues[0].ValueExpression = _dataX;
						dataSeries.DataValues[1].ValueExpression = _dataY;
					}
					else
					{
						group.ChartData.CategoryGroups[0].GroupExpression = _dataX;
						dataSeries.DataValues[0].ValueExpression = _dataY;
					}

					return;
				}
				if (sender == this.btnLine)
				{
					// With the button hidden, control falls through to later checks that cannot
					// match this sender, so nothing is written.
					if (_showLine)
					{
						dataSeries.LineStyle.Color = this.btnLine.CurrentLineColor;
						dataSeries.LineStyle.Pattern = this.btnLine.DashStyle;
						dataSeries.LineStyle.Thickness = FillBrushFactory.ToFloat(this.btnLine.LineWidth);
						return;
					}
				}
				if (sender == this.btnSymbol)
				{
					if (_showSymbol)
					{
						dataSeries.SymbolStyle.Color = this.btnSymbol.SymbolColor;
						dataSeries.SymbolStyle.Size = FillBrushFactory.ToFloat(this.btnSymbol.SymbolSize);
						dataSeries.SymbolStyle.Shape = this.btnSymbol.SymbolShape;
						dataSeries.SymbolStyle.OutlineColor = this.btnSymbol.LineColor;
						dataSeries.SymbolStyle.OutlineWidth = FillBrushFactory.ToFloat(this.btnSymbol.LineWidth);
						return;
					}
				}
				if (sender == this.btnFill)
				{
					if (_showFill)
					{
						dataSeries.FillStyle.Color1 = this.btnFill.SolidColor;
						dataSeries.FillStyle.Color2 = this.btnFill.GradientColor;
						// Gradient takes priority over hatch; for example, a gradient style plus a
						// hatch style is stored as Gradient, and None for both is stored as Solid.
						if (this.btnFill.GradientStyle != ChartGradientStyle.None)
						{
							dataSeries.FillStyle.FillType = ChartFillType.Gradient;
							dataSeries.FillStyle.GradientStyle = this.btnFill.GradientStyle;
						}
						else if (this.btnFill.HatchStyle != ChartHatchStyle.None)
						{
							dataSeries.FillStyle.FillType = ChartFillType.Hatch;
							dataSeries.FillStyle.HatchStyle = this.btnFill.HatchStyle;
						}
						else
						{
							dataSeries.FillStyle.FillType = ChartFillType.Solid;
						}
					}
				}
			}
		}

		#endregion

		#region private helper methods

		private void ApplyUse3D(bool use3D)
		{
			// The flag is written for both true and false, but the view only receives default 3D
			// settings when it is currently flat, so turning 3D on produces a visible depth.
			this.TargetChart.ChartGroups2D.Group0.Use3D = use3D;
			if (this.Is2DViewPort())
			{
				this.Make3DViewPort();
			} 		
		}

		private bool Is2DViewPort()
		{
			C1.Win.FlexReport.Chart.Chart2DView3D view3D = this.TargetChart.ChartArea2D.PlotArea.View3D;
			// The view counts as flat if it has no depth or if both elevation and rotation are
			// zero.
			return view3D.Depth == 0 || (view3D.Elevation == 0 && view3D.Rotation == 0);
		}

		private void Make3DViewPort()
		{
			C1.Win.FlexReport.Chart.Chart2DView3D view3D = this.TargetChart.ChartArea2D.PlotArea.View3D;
			// Only zero components are replaced, with depth 20 and elevation and rotation of 45;
			// nonzero values are kept.
			if (view3D.Depth == 0)
				view3D.Depth = 20;
			if (view3D.Elevation == 0)
				view3D.Elevation = 45;
			if (view3D.Rotation == 0)
				view3D.Rotation = 45;
		}

		private bool IsSimple2DChart()
		{
			// A chart is simple only if it is not per-series-group, Group0 is visible with a
			// supported type and per-record data, non-XYPlot types have a category group, there
			// are no series groups, there is exactly one series, and that series has at least two
			// values for XYPlot or one value otherwise.
			if (TargetChart.VisualizationType == ChartVisualizationType.PerSeriesGroup)
				return false;

			Chart2DGroup chartGroup = this.TargetChart.ChartGroups2D.Group0;
			if (!chartGroup.Visible)
				return false;

			if (!IsSimple2DChartType(chartGroup.ChartType))
				return false;

			Chart2DData chartData = chartGroup.ChartData;
			if (!chartData.IsForEachRecord)
				return false;

            if (chartGroup.ChartType != Chart2DType.XYPlot && chartData.CategoryGroups.Count == 0)
				return false;

			if (chartData.SeriesGroups.Count > 0)
				return false;

			if (chartData.SeriesValues.Count != 1)
				return false;

			C1.Win.FlexReport.Chart.ChartDataSeries dataSeries = chartData.SeriesValues[0];
            if (chartGroup.ChartType == Chart2DType.XYPlot)
                return dataSeries.DataValues.Count > 1;
            else
                return dataSeries.DataValues.Count > 0;
		}

		private bool IsSimple2DChartType(Chart2DType chartType)
		{
			// Bar covers both Bar and Column, and Pie covers both Pie and Doughnut;
			// GetSimpleChartType tells each pair apart.
			return (chartType == Chart2DType.XYPlot ||
				chartType == Chart2DType.Bar ||
				chartType == Chart2DType.Pie ||
				chartType == Chart2DType.Area);
		}

		private void GenerateSimple2DChart()
		{
			// Changes the chart until IsSimple2DChart holds: LineArea becomes XYPlot and any other
			// unsupported type becomes Bar.
			this.TargetChart.VisualizationType = ChartVisualizationType.SingleChart;

			Chart2DGroup group = this.TargetChart.ChartGroups2D.Group0;

			group.Visible = true;

			if (!IsSimple2DChartType(group.ChartType))
			{
				group.ChartType = group.ChartType == Chart2DType.LineArea ? Chart2DType.XYPlot : Chart2DType.Bar;
			}

			Chart2DGroup chartGroup = this.TargetChart.ChartGroups2D.Group0;

			C1.Win.FlexReport.Chart.Chart2DData chartData = chartGroup.ChartData;
			chartData.IsForEachRecord = true;

            if (chartGroup.ChartType != Chart2DType.XYPlot && chartData.CategoryGroups.Count == 0)
			{
				this.CreateNewCategoryGroup(chartData);
			}

			// Series groups are dropped, and only the first existing series is kept; a new series
			// is created if none exists.
			chartData.SeriesGroups.Clear();
			C1.Win.FlexReport.Chart.ChartDataSeries dataSeries = null;

			if (chartData.SeriesValues.Count == 0)
			{
				dataSeries = chartData.SeriesValues.AddNewSeries();
			}
			else
			{
				dataSeries = chartData.SeriesValues[0];
				chartData.SeriesValues.Clear();
				chartData.SeriesValues.Add(dataSeries);
			}

			EnsureSeries(chartData, dataSeries, chartGroup.ChartType);
		}


		private void EnsureSeries(C1.Win.FlexReport.Chart.ChartData data, C1.Win.FlexReport.Chart.ChartDataSeries series, Chart2DType chartType)
		{
			// For XYPlot, a single value is moved to the Y slot and the X slot is left empty; that
			// empty X then takes the first category group's expression. For example, value "Sales"
			// and category "Month" give DataValues[0] = "Month" and DataValues[1] = "Sales".
			if (series.DataValues.Count == 0)
			{
				// At least 1 series value is required
				series.DataValues.AddNewValue();
			}

			if (chartType == Chart2DType.XYPlot)
			{
				if (series.DataValues.Count == 1)
				{
					C1.Win.FlexReport.Chart.ChartDataValue dataValue = series.DataValues[0];
					series.DataValues.AddNewValue().ValueExpression = dataValue.ValueExpression;
					dataValue.ValueExpression = "";
				}
				if (data.CategoryGroups.Count > 0 && string.IsNullOrEmpty(series.DataValues[0].ValueExpression))
				{
					series.DataValues[0].ValueExpression = data.CategoryGroups[0].GroupExpression;
				}
			}
		}

		private SimpleChartType GetSimpleChartType()
		{
			Chart2DGroup group = this.TargetChart.ChartGroups2D.Group0;
			switch (group.ChartType)
			{
				case Chart2DType.XYPlot:
					return SimpleChartType.Scatter;

				case Chart2DType.Bar:
					// A Bar group that is not inverted shows vertical columns, so it maps to
					// Column; an inverted one maps to Bar.
					if (!this.TargetChart.ChartArea2D.Inverted)
						return SimpleChartType.Column;
					return SimpleChartType.Bar;

				case Chart2DType.Pie:
					if (group.Pie.InnerRadius > 0)
						return SimpleChartType.Doughnut;
					return SimpleChartType.Pie;

				case Chart2DType.Area:
					return SimpleChartType.Area;

				// Any other type falls back to Scatter.
				default:
					return SimpleChartType.Scatter;
			}
		}

		private void SwitchSimpleChartType(SimpleChartType simpleType)
		{
			Chart2DGroup group = this.TargetChart.ChartGroups2D.Group0;

			C1.Win.FlexReport.Chart.ChartDataSeries dataSeries = group.ChartData.SeriesValues[0];
			// The default of XYPlot is what the Scatter case keeps, because the assignment after
			// the switch overwrites group.ChartType with chartType in every case.
			Chart2DType chartType = Chart2DType.XYPlot;

			bool inverted = false;
			bool isScatter = false;
			
			switch (simpleType)
			{
				case SimpleChartType.Scatter:
					group.ChartType = Chart2DType.XYPlot;
					isScatter = true;
					break;

				case SimpleChartType.Bar:
					chartType = Chart2DType.Bar;
					inverted = true;
					break;

				case SimpleChartType.Column:
					chartType = Chart2DType.Bar;
					break;

				case SimpleChartType.Pie:
					chartType = Chart2DType.Pie;
					group.Pie.InnerRadius = 0;
					break;

				case SimpleChartType.Doughnut:
					chartType = Chart2DType.Pie;
					group.Pie.InnerRadius = 50;
					break;

				case SimpleChartType.Area:
					chartType = Chart2DType.Area;
					break;
			}

			group.ChartType = chartType;
			// Only the Bar choice inverts the axes; every other choice clears the inversion.
			this.TargetChart.ChartArea2D.Inverted = inverted;

			if (isScatter)
			{
				// EnsureSeries makes sure two data values exist before the cached X and Y are
				// written to them; the return leaves any category groups untouched.
				EnsureSeries(group.ChartData, dataSeries, chartType);
				dataSeries.DataValues[0].ValueExpression = _dataX;
				dataSeries.DataValues[1].ValueExpression = _dataY;
				return;
			}

			// Non-scatter types take X from a category group, so one is created if it is missing.
			if (group.ChartData.CategoryGroups.Count == 0)
			{
				this.CreateNewCategoryGroup(group.ChartData);
			}
			group.ChartData.CategoryGroups[0].GroupExpression = _dataX;
			dataSeries.DataValues[0].ValueExpression = _dataY;
		}

		private void CreateNewCategoryGroup(C1.Win.FlexReport.Chart.ChartData data)
		{
			C1.Win.FlexReport.Chart.ChartDataGroup group = data.CategoryGroups.AddNewGroup();
			// The name is built from the chart's name; for example, chart "Chart1" gets
			// "Chart1_CategoryGroup0".
			group.Name = this.TargetChart.Name + "_CategoryGroup0";
		}
		#endregion
	}
}
