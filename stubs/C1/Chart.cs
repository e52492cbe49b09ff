// Stand-in for the outside UI library (C1.Win.C1Chart): see README.md. Written from its callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public enum AnnotationMethodEnum { Values, ValueLabels }
    public enum ColorGeneration { ApplicationDefault, ComponentOne }
    public enum AttachMethodEnum { DataIndexY }
    /// <summary>
    /// Only North and South exist in this stub, unlike C1Chart, whose compass also has East, West,
    /// the diagonal directions and Auto.
    /// </summary>
    public enum LabelCompassEnum { North, South }
    public enum BorderStyleEnum { None, Solid }
    /// <summary>
    /// Only upright and 270-degree text exist in this stub, unlike C1Chart, which also offers 90
    /// and 180 degrees.
    /// </summary>
    public enum RotationEnum { Rotate0, Rotate270 }

    /// <summary>A bar chart control: series of X/Y data, axes, data labels and a legend, drawn with GDI+.</summary>
    public partial class C1Chart : Control, ISupportInitialize
    {
        string propBag;

        public C1Chart()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.OptimizedDoubleBuffer
                | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true);
            ChartGroups = new ChartGroups(this);
            ChartArea = new Area(this);
            Legend = new Legend(this);
            ChartLabels = new ChartLabels(this);
        }

        public ChartGroups ChartGroups { get; }
        public Area ChartArea { get; }
        public Legend Legend { get; }
        public ChartLabels ChartLabels { get; }
        /// <summary>Chooses the palette for series without a FillStyle colour.</summary>
        public ColorGeneration ColorGeneration { get; set; }

        /// <summary>Designer data. The stand-in reads its own plain format, one item a line:
        /// "Series=label" names a series the chart starts with (in order), "AxisX.ValueLabel=value;text"
        /// adds an X axis value label. Anything else (e.g. the maker's own format) is ignored.</summary>
        [Browsable(false)]
        public string PropBag
        {
            get => propBag;
            set
            {
                propBag = value;
                var lines = (value ?? "").Split('\n').Select(l => l.Trim()).ToList();
                var names = lines.Where(l => l.StartsWith("Series=")).Select(l => l.Substring(7)).ToList();
                var labels = lines.Where(l => l.StartsWith("AxisX.ValueLabel=")).Select(l => l.Substring(17).Split(new[] { ';' }, 2))
                    .Where(p => p.Length == 2 && double.TryParse(p[0], NumberStyles.Float, CultureInfo.InvariantCulture, out _)).ToList();
                if (names.Count > 0)
                {
                    var list = ChartGroups.Group0.ChartData.SeriesList;
                    list.Clear();
                    foreach (var n in names) list.AddNewSeries().Label = n;
                }
                if (labels.Count > 0)
                {
                    ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels;
                    ChartArea.AxisX.ValueLabels.Clear();
                    foreach (var p in labels) ChartArea.AxisX.ValueLabels.Add(double.Parse(p[0], CultureInfo.InvariantCulture), p[1]);
                }
            }
        }

        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        /// <summary>Renders the chart off-screen at the given size, whatever the control's own size (the image drawn; format is not needed for that).</summary>
        public Image GetImage(ImageFormat format, Size size)
        {
            var bmp = new Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height));
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(BackColor.A == 0 ? Color.White : BackColor);
                Render(g, new Rectangle(Point.Empty, bmp.Size));
            }
            return bmp;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Render(e.Graphics, ClientRectangle);
        }
    }

    public partial class ChartGroups
    {
        internal ChartGroups(C1Chart chart) { Group0 = new ChartGroup(chart); }
        /// <summary>
        /// Only Group0 exists in this stub, unlike C1Chart, which also has Group1 for a second
        /// chart group.
        /// </summary>
        public ChartGroup Group0 { get; }
    }

    public partial class ChartGroup
    {
        /// <summary>
        /// This stub's group has no chart type and is always drawn as grouped bars, unlike C1Chart,
        /// where the group's ChartType chooses among lines, bars, pies and other kinds.
        /// </summary>
        internal ChartGroup(C1Chart chart) { ChartData = new ChartData(chart); }
        public ChartData ChartData { get; }
    }

    public partial class ChartData
    {
        internal ChartData(C1Chart chart) { SeriesList = new ChartDataSeriesCollection(chart); }
        public ChartDataSeriesCollection SeriesList { get; }
    }

    public partial class ChartDataSeriesCollection : IEnumerable<ChartDataSeries>
    {
        readonly C1Chart chart;
        readonly List<ChartDataSeries> items = new List<ChartDataSeries>();
        internal ChartDataSeriesCollection(C1Chart chart) { this.chart = chart; }

        public int Count => items.Count;
        public ChartDataSeries this[int index] => items[index];
        public void Clear() { items.Clear(); chart.Invalidate(); }
        public ChartDataSeries AddNewSeries()
        {
            var s = new ChartDataSeries(chart);
            items.Add(s);
            chart.Invalidate();
            return s;
        }
        public IEnumerator<ChartDataSeries> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class ChartDataSeries
    {
        internal ChartDataSeries(C1Chart chart) { X = new ChartDataArray(chart); Y = new ChartDataArray(chart); }
        /// <summary>Text of the series in the legend.</summary>
        public string Label { get; set; } = "";
        public ChartDataArray X { get; }
        public ChartDataArray Y { get; }
        public FillStyle FillStyle { get; } = new FillStyle();

        /// <summary>The points (X, Y) the series holds: as many as both arrays have.</summary>
        public PointF[] PointData
        {
            get
            {
                var pts = new PointF[Math.Min(X.Length, Y.Length)];
                for (int i = 0; i < pts.Length; i++)
                    pts[i] = new PointF(Convert.ToSingle(X[i]), Convert.ToSingle(Y[i]));
                return pts;
            }
        }
    }

    /// <summary>One data column (X or Y) of a series.</summary>
    public partial class ChartDataArray
    {
        readonly C1Chart chart;
        object[] values = new object[0];
        internal ChartDataArray(C1Chart chart) { this.chart = chart; }

        public int Length => values.Length;
        public object this[int index] => values[index];
        public void Clear() { values = new object[0]; chart.Invalidate(); }
        public void CopyDataIn(Array data)
        {
            values = new object[data.Length];
            int i = 0;
            foreach (var v in data) values[i++] = v;
            chart.Invalidate();
        }
    }

    public partial class FillStyle
    {
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
    }

    public partial class Area
    {
        internal Area(C1Chart chart) { AxisX = new Axis(chart); AxisY = new Axis(chart); Style = new Style(chart); }
        public Axis AxisX { get; }
        public Axis AxisY { get; }
        public Style Style { get; }
    }

    public partial class Axis
    {
        readonly C1Chart chart;
        Font font;
        internal Axis(C1Chart chart) { this.chart = chart; ValueLabels = new ValueLabelsCollection(chart); }
        /// <summary>Values: numbers along the axis; ValueLabels: the texts of ValueLabels at their values.</summary>
        public AnnotationMethodEnum AnnoMethod { get; set; }
        public ValueLabelsCollection ValueLabels { get; }
        /// <summary>The chart's font unless set.</summary>
        public Font Font { get => font ?? chart.Font; set => font = value; }
    }

    public partial class ValueLabel
    {
        public double Value { get; set; }
        public string Text { get; set; }
    }

    public partial class ValueLabelsCollection : IEnumerable<ValueLabel>
    {
        readonly C1Chart chart;
        readonly List<ValueLabel> items = new List<ValueLabel>();
        internal ValueLabelsCollection(C1Chart chart) { this.chart = chart; }

        public void Clear() { items.Clear(); chart.Invalidate(); }
        public ValueLabel Add(double value, string text)
        {
            var v = new ValueLabel { Value = value, Text = text };
            items.Add(v);
            chart.Invalidate();
            return v;
        }
        public IEnumerator<ValueLabel> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class Style
    {
        readonly C1Chart chart;
        Font font;
        internal Style(C1Chart chart) { this.chart = chart; }
        /// <summary>Empty or transparent: nothing is filled.</summary>
        public Color BackColor { get; set; }
        /// <summary>The chart's font unless set.</summary>
        public Font Font { get => font ?? chart.Font; set => font = value; }
        public Border Border { get; } = new Border();
        public RotationEnum Rotation { get; set; }
    }

    public partial class Border
    {
        public BorderStyleEnum BorderStyle { get; set; }
    }

    public partial class Legend
    {
        internal Legend(C1Chart chart) { Style = new Style(chart); }
        public Style Style { get; }
    }

    public partial class ChartLabels
    {
        internal ChartLabels(C1Chart chart) { LabelsCollection = new LabelsCollection(chart); }
        public LabelsCollection LabelsCollection { get; }
    }

    public partial class LabelsCollection : IEnumerable<Label>
    {
        readonly C1Chart chart;
        readonly List<Label> items = new List<Label>();
        internal LabelsCollection(C1Chart chart) { this.chart = chart; }

        public void Clear() { items.Clear(); chart.Invalidate(); }
        public Label AddNewLabel()
        {
            var l = new Label(chart);
            items.Add(l);
            chart.Invalidate();
            return l;
        }
        public IEnumerator<Label> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A text shown at a data point (AttachMethodData), north (above) or south (below) of it.</summary>
    public partial class Label
    {
        internal Label(C1Chart chart) { Style = new Style(chart); }
        public string Text { get; set; } = "";
        public AttachMethodEnum AttachMethod { get; set; }
        public AttachMethodData AttachMethodData { get; } = new AttachMethodData();
        public LabelCompassEnum Compass { get; set; }
        /// <summary>Distance in pixels from the point.</summary>
        public int Offset { get; set; }
        public bool Visible { get; set; }
        public Style Style { get; }
    }

    public partial class AttachMethodData
    {
        public int GroupIndex { get; set; }
        public int SeriesIndex { get; set; }
        public int PointIndex { get; set; }
        public double Y { get; set; }
    }
}
