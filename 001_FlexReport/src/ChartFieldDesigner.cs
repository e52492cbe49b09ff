/*
 * Builds a design-time preview of a FlexChartField by filling a chart with random sample data
 * shaped like the field's series and groups. BuildChart clears the chart and calls PopulateChart,
 * which either returns a message explaining why nothing can be drawn, or creates series and X
 * labels and returns null. Two recursive helpers simulate category and series groups, sharing one
 * index array per call tree to build composite names. Each created chart series is recorded in a
 * SeriesBinding next to its report series, so the last pass can add them in Field.Series order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using C1.Win.C1Document.FlexChart;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexChart;
using C1.Win.FlexReport.FlexDesigner;

class ChartFieldDesigner : ChartFieldDesignerBase
{
	/// <summary>
	/// Primary sample values fall in [MinimumValue, MaximumValue); extra Y columns stray from them
	/// by less than half of DeviationValue either way.
	/// </summary>
	private const double MinimumValue = 0d;
	private const double MaximumValue = 10d;
	private const double DeviationValue = 1d;

	private static readonly string[] _categories = new string[] { "A", "B", "C", "D", "E", "F", "G" };
	private static readonly string[] _series = new string[] { "Z", "Y", "X", "W", "V", "U", "T" };
	/// <summary>
	/// Used when a series has no Y expressions, so one value column is still filled.
	/// </summary>
	private static readonly string[] _defaultYExpressions = new string[] { "SomeField" };

	public ChartFieldDesigner(C1FlexReportDesigner designer, FlexChartField field)
		: base(designer, field)
	{
		Chart = new C1.Win.C1Document.FlexChart.Chart();
	}

	/// <summary>
	/// A literal label wins; an expression label or empty text falls back to the series name, then
	/// to the localized series prefix with a 1-based index, e.g. i = 0 gives prefix + "1".
	/// </summary>
	private string GetSeriesName(C1.Win.FlexReport.FlexChart.Series series, int i)
	{
		string label = !series.Label.IsExpression ? series.Label.Value : null;
		if (string.IsNullOrEmpty(label))
			label = string.IsNullOrEmpty(series.Name)
					? Strings.FlexChartField.Series + (i + 1).ToString()
					: series.Name;
		return label;
	}

	/// <summary>
	/// Holds one report series and the chart series built from it, which is several when series
	/// groups are simulated.
	/// </summary>
	private class SeriesBinding
	{
		public C1.Win.FlexReport.FlexChart.Series Source;
		public List<C1.Win.C1Document.FlexChart.Series> Targets = new List<C1.Win.C1Document.FlexChart.Series>();
	}

	/// <summary>
	/// The top level yields four names and each deeper level two, prefixed by the letters chosen
	/// above it. With two category groups, indices has length 1 and the result is "A - A", "A - B",
	/// "B - A", … "D - B", eight names in all.
	/// </summary>
	private void CreateGroupNames(int depth, int[] indices, List<object> result)
	{
		int count = depth == 0 ? 4 : 2;
		if(depth == indices.Length)
		{
			string prefix = string.Empty;
			
			for(int j = 0; j < indices.Length; j++)
				prefix += _categories[indices[j]] + " - ";
			for(int i = 0; i < count; i++)
				result.Add(prefix + _categories[i]);
		}
		else
		{
			// This level's counter and deeper ones restart at zero on each call, since the array is
			// shared across recursion.
			for(int k = depth; k < indices.Length; k++)
				indices[k] = 0;
			for(int i = 0; i < count; i++)
			{
				CreateGroupNames(depth + 1, indices, result);
				// Advances this level's letter so the next subtree gets the next prefix.
				indices[depth]++;
			}
		}
	}

	private void FillSeries(SeriesBinding sc, C1.Win.C1Document.FlexChart.Series series, Random r, int cCategories)
	{
		string[] yExpressions = sc.Source.YExpressions == null || sc.Source.YExpressions.Length == 0 ? _defaultYExpressions : sc.Source.YExpressions;
		series.Columns[0].Values = new double[cCategories];
		// Column 0 holds the first Y expression; each extra expression is appended after the two
		// existing columns, at index 2 and beyond.
		for(int i = 1; i < yExpressions.Length; i++)
			series.Columns.Add(new C1.Win.C1Document.FlexChart.SeriesColumn { Values = new double[cCategories] });

		for(int j = 0; j < cCategories; j++)
		{
			double value = MinimumValue + r.NextDouble() * (MaximumValue - MinimumValue);
			series.Columns[0].Values[j] = value;
			// Column 1 is left alone because it carries X values set by PopulateChart.
			for(int yi = 2; yi < series.Columns.Count; yi++)
				series.Columns[yi].Values[j] = value + r.NextDouble() * DeviationValue - DeviationValue / 2;
		}
	}

	private void CreateSeries(SeriesBinding sc, string seriesName, Random r, int cCategories)
	{
		C1.Win.C1Document.FlexChart.Series series = new C1.Win.C1Document.FlexChart.Series();
		series.Columns.Add(new C1.Win.C1Document.FlexChart.SeriesColumn());
		series.Columns.Add(new C1.Win.C1Document.FlexChart.SeriesColumn());
		series.Text = seriesName;
		FillSeries(sc, series, r, cCategories);

		sc.Source.CopyTo(series);
		sc.Targets.Add(series);
	}

	/// <summary>
	/// Unlike category names, every level here loops twice when category groups exist and four
	/// times otherwise. With one series group, no category groups and name "S", four series are
	/// created: "SZ", "SY", "SX", "SW".
	/// </summary>
	private void SetGroupSeries(int depth, int[] indices, SeriesBinding sc, string seriesName, Random r, int cCategories)
	{
		int count = this.Field.CategoryGroups.Count > 0 ? 2 : 4;
		if(depth == indices.Length)
		{
			string prefix = string.Empty;
			for(int j = 0; j < indices.Length; j++)
				prefix += _series[indices[j]] + " - ";
			for(int i = 0; i < count; i++)
				CreateSeries(sc, seriesName + prefix + _series[i], r, cCategories);
			return;
		}

		for(int k = depth; k < indices.Length; k++)
			indices[k] = 0;
		for(int i = 0; i < count; i++)
		{
			SetGroupSeries(depth + 1, indices, sc, seriesName, r, cCategories);
			indices[depth]++;
		}
	}

    protected virtual string PopulateChart()
    {
        // A message returned here is shown in place of the chart.
        if (Field.Series.Count <= 0)
            return string.Format(Strings.FlexChartField.NoSeriesSpecified, Field.GetType().Name);

		// Groups can only be simulated through a series with neither a data source nor an X
		// expression, so at least one such series is required.
		if (Field.CategoryGroups.Count > 0 || Field.SeriesGroups.Count > 0)
		{
			bool seriesBound = false;

			foreach (var s in Field.Series)
				if (string.IsNullOrEmpty(s.DataSourceName) && string.IsNullOrEmpty(s.XExpression))
				{
					seriesBound = true;
					break;
				}

			if (!seriesBound)
				return string.Format(Strings.FlexChartField.NoSeriesUseGroups, Field.CategoryGroups.Count, Field.SeriesGroups.Count, Field.GetType().Name);
		}

		// Seeded from the field's hash code, so rebuilds repeat the same sample values while that
		// hash stays the same.
		Random r = new Random(Field.GetHashCode());
		C1.Win.C1Document.FlexChart.Chart chart = (C1.Win.C1Document.FlexChart.Chart)Chart;
		List<object> categories = new List<object>();
		List<SeriesBinding> listCategories = new List<SeriesBinding>();

		if (Field.CategoryGroups.Count > 0 || Field.SeriesGroups.Count > 0)
		{
			if (Field.CategoryGroups.Count > 0)
				CreateGroupNames(0, new int[Field.CategoryGroups.Count - 1], categories);
			else
				categories.Add(null);

			for (int i = 0; i < Field.Series.Count; i++)
			{
				C1.Win.FlexReport.FlexChart.Series fcs = Field.Series[i];
				if (string.IsNullOrEmpty(fcs.DataSourceName) && string.IsNullOrEmpty(fcs.XExpression))
				{
					SeriesBinding sc = new SeriesBinding { Source = fcs };
					listCategories.Add(sc);

					if (Field.SeriesGroups.Count <= 0)
						CreateSeries(sc, GetSeriesName(fcs, i), r, categories.Count);
					else
						SetGroupSeries(0, new int[Field.SeriesGroups.Count - 1], sc, GetSeriesName(fcs, i), r, categories.Count);
				}
			}
		}
		else if (!string.IsNullOrEmpty(Field.XLabelExpression))
		{
			for (int i = 0; i < 4; i++)
				categories.Add(_categories[i]);
		}

		for (int i = 0; i < Field.Series.Count; i++)
		{
			C1.Win.FlexReport.FlexChart.Series fcs = Field.Series[i];
			// With category groups, such series were already built above; any other series, and
			// all series when only series groups exist, get a plain chart series here.
			if (string.IsNullOrEmpty(fcs.DataSourceName) && string.IsNullOrEmpty(fcs.XExpression) && Field.CategoryGroups.Count > 0)
				continue;

			SeriesBinding sc = new SeriesBinding { Source = fcs };
			listCategories.Add(sc);

			C1.Win.C1Document.FlexChart.Series s = new C1.Win.C1Document.FlexChart.Series();
			s.Columns.Add(new C1.Win.C1Document.FlexChart.SeriesColumn());
			s.Columns.Add(new C1.Win.C1Document.FlexChart.SeriesColumn());

			// With no categories, four sample points are still generated.
			int cCategories = categories.Count > 0 ? categories.Count : 4;
			if (!string.IsNullOrEmpty(fcs.XExpression))
			{
				// X-bound series get numeric X values 0, 1, 2, … so points line up with category
				// positions.
				double[] xvalues = new double[cCategories];
				for (int ix = 0; ix < xvalues.Length; ix++)
					xvalues[ix] = ix;

				s.Columns[1].Values = xvalues;
				s.Columns[1].DataType = C1.Chart.DataType.Numeric;
			}

			FillSeries(sc, s, r, cCategories);

			s.Text = GetSeriesName(fcs, i);

			fcs.CopyTo(s);
			sc.Targets.Add(s);
		}

		foreach (C1.Win.FlexReport.FlexChart.Series fcs in Field.Series)
		{
			// Find takes the first binding for a source, so each report series adds only that
			// binding's targets.
			SeriesBinding sc = listCategories.Find(item => item.Source == fcs);
			if (sc != null)
				foreach (C1.Win.C1Document.FlexChart.Series s in sc.Targets)
					chart.Series.Add(s);
		}

		// When there are no categories, XItems is left as it was.
		if (categories.Count > 0)
			chart.XItems = categories;

        return null;
    }

    protected override void BuildChart()
    {
        C1.Win.C1Document.FlexChart.Chart chart = (C1.Win.C1Document.FlexChart.Chart)Chart;
        // Clearing first keeps series from earlier builds from piling up.
        chart.Series.Clear();
        chartMessage = PopulateChart();
        if (!string.IsNullOrEmpty(chartMessage))
            return;

		// Visual properties are applied only when population succeeded.
		Field.BuildChartVisualProps(chart);
    }

    public override void ResetChart()
    {
        base.ResetChart();
    }

    public new FlexChartField Field
    {
        get { return (FlexChartField)base.Field; }
    }
}
