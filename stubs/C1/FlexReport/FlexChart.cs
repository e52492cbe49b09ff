// Stand-in for the outside report engine's FlexChart field and document chart
// (C1.Win.FlexReport.FlexChart, C1.Win.C1Document.FlexChart): see README.md. Written from the
// report designer's calls; the chart draws its series as columns with GDI+.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using C1.Win.C1Document.Util;

namespace C1.Win.C1Document.FlexChart
{
    public abstract class ChartBase
    {
        /// <summary>Draws the chart from the current origin into width x height pixels.</summary>
        public abstract void Draw(C1DXGraphics g, double width, double height);
    }

    public class SeriesColumn
    {
        public double[] Values { get; set; }
        public C1.Chart.DataType DataType { get; set; }
    }

    public class Series
    {
        /// <summary>Column 0 holds Y, column 1 X, further columns more Y values.</summary>
        public List<SeriesColumn> Columns { get; } = new List<SeriesColumn>();
        public string Text { get; set; }
        public Color Color { get; set; }
    }

    /// <summary>A column chart of its series over the X items.</summary>
    public class Chart : ChartBase
    {
        private static readonly Color[] Palette = { Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick, Color.MediumPurple };

        public List<Series> Series { get; } = new List<Series>();
        public List<object> XItems { get; set; }
        public string Header { get; set; }

        public override void Draw(C1DXGraphics g, double width, double height)
        {
            var gr = g.Graphics;
            var rc = new RectangleF(4, 4, (float)width - 8, (float)height - 8);
            if (gr == null || rc.Width <= 0 || rc.Height <= 0) return;
            var values = Series.Select(s => s.Columns.Count > 0 ? s.Columns[0].Values ?? new double[0] : new double[0]).ToList();
            int points = values.Count == 0 ? 0 : values.Max(v => v.Length);
            double max = Math.Max(1e-9, values.SelectMany(v => v).DefaultIfEmpty(1).Max());
            if (!string.IsNullOrEmpty(Header))
                using (var f = new Font("Arial", 9f))
                {
                    gr.DrawString(Header, f, Brushes.Black, rc.Left, rc.Top);
                    float h = f.GetHeight(gr);
                    rc = new RectangleF(rc.Left, rc.Top + h, rc.Width, Math.Max(1, rc.Height - h));
                }
            gr.DrawLine(Pens.Black, rc.Left, rc.Bottom, rc.Right, rc.Bottom);
            gr.DrawLine(Pens.Black, rc.Left, rc.Top, rc.Left, rc.Bottom);
            if (points == 0) return;
            float slot = rc.Width / points, bw = slot * 0.8f / Math.Max(1, values.Count);
            for (int i = 0; i < values.Count; i++)
            {
                var c = Series[i].Color.IsEmpty ? Palette[i % Palette.Length] : Series[i].Color;
                using (var b = new SolidBrush(c))
                    for (int k = 0; k < values[i].Length; k++)
                    {
                        float h = (float)(Math.Max(0, values[i][k]) / max * rc.Height);
                        gr.FillRectangle(b, rc.Left + k * slot + slot * 0.1f + i * bw, rc.Bottom - h, bw, h);
                    }
            }
        }
    }
}

namespace C1.Win.FlexReport.FlexChart
{
    /// <summary>A series of a FlexChart field: data source, X and Y expressions and its label.</summary>
    public class Series
    {
        public string Name { get; set; }
        public ScriptStringValue Label { get; set; } = new ScriptStringValue(string.Empty);
        public string DataSourceName { get; set; }
        public string XExpression { get; set; }
        public string[] YExpressions { get; set; }
        public Color Color { get; set; }

        /// <summary>Gives a chart series this series' appearance.</summary>
        public void CopyTo(C1Document.FlexChart.Series target)
        {
            target.Color = Color;
        }
    }

    public class SeriesCollection : Collection<Series> { }

    public class ChartGroup
    {
        public string Name { get; set; }
        public string Expression { get; set; }
    }

    public class ChartGroupCollection : Collection<ChartGroup> { }
}

namespace C1.Win.FlexReport
{
    public class FlexChartFieldBase : FieldBase
    {
        public string Header { get; set; }
    }

    /// <summary>A chart field with series, category groups and series groups.</summary>
    public class FlexChartField : FlexChartFieldBase
    {
        public FlexChart.SeriesCollection Series { get; } = new FlexChart.SeriesCollection();
        public FlexChart.ChartGroupCollection CategoryGroups { get; } = new FlexChart.ChartGroupCollection();
        public FlexChart.ChartGroupCollection SeriesGroups { get; } = new FlexChart.ChartGroupCollection();
        public string XLabelExpression { get; set; }

        /// <summary>Gives the chart the field's header.</summary>
        public void BuildChartVisualProps(C1Document.FlexChart.Chart chart)
        {
            chart.Header = Header;
        }
    }
}
