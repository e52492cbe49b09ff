// Stand-in for the outside report engine's chart field (C1.Win.FlexReport.Chart): see README.md.
// Written from the report designer's calls: the chart definition (groups, data, series, styles,
// axes) holding its values, and a plain GDI+ preview of it.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Xml.Serialization;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.Serialization;

namespace C1.Win.FlexReport.Chart
{
    public enum ChartVisualizationType { Chart2D = 0, Chart3D = 1, SingleChart = 2, PerSeriesGroup = 3 }
    public enum Chart2DType { XYPlot = 0, Scatter = 0, Bar = 1, Area = 2, Pie = 3, Radar = 4, Polar = 5, HiLo = 6, HiLoOpenClose = 7, Candle = 8, Gantt = 9, Bubble = 10, Step = 11, Histogram = 12, LineArea = 13 }
    public enum Chart3DType { Surface = 0, Bar = 1, Area = 2, Scatter = 3 }
    public enum Chart3DDataLayout { Normal = 0, ChartByIndex = 1, SeriesAsXYZ = 2 }
    public enum ChartFillType { None = 0, Solid = 1, Gradient = 2, Hatch = 3 }
    public enum ChartGradientStyle { None = 0, Horizontal = 1, Vertical = 2, DiagonalForward = 3, DiagonalBackward = 4, Radial = 5 }
    /// <summary>None is -1; the other values are those of System.Drawing.Drawing2D.HatchStyle.</summary>
    public enum ChartHatchStyle { None = -1, Horizontal = 0, Vertical = 1, ForwardDiagonal = 2, BackwardDiagonal = 3, Cross = 4, DiagonalCross = 5, Percent25 = 8, Percent50 = 10, DottedGrid = 44, Sphere = 47, Weave = 42 }
    public enum ChartFitType { None = 0, Spline = 1, Beziers = 2 }
    public enum ChartSymbolShape { None = 0, Box = 1, Dot = 2, Tri = 3, Diamond = 4, Star = 5, VerticalLine = 6, HorizontalLine = 7, Cross = 8, Circle = 9, Square = 10, InvertedTri = 11, DiagonalCross = 12, OpenTri = 13, OpenDiamond = 14, OpenInvertedTri = 15 }
    /// <summary>None and Solid have the numbers of the chart control's border styles.</summary>
    public enum ChartBorderStyle { None = 0, Solid = 1, Empty = 2, Dashed = 3, Dotted = 4, Double = 5, RaisedOut = 6, SunkenIn = 7 }
    public enum ChartLabelCompass { Auto = 0, North = 1, South = 2, East = 3, West = 4, Center = 5 }
    public enum ChartLightShape { Rectangle = 0, Ellipse = 1 }
    public enum ChartLightGradient { Linear = 0, Radial = 1 }
    public enum ChartSortType { Ascending = 0, Descending = 1, Original = 2, None = 3 }

    public class ChartRounding
    {
        public bool All { get; set; }
        public float LeftTop { get; set; }
        public float RightTop { get; set; }
        public float RightBottom { get; set; }
        public float LeftBottom { get; set; }
    }

    /// <summary>A border; widths are in twips.</summary>
    public class ChartBorder
    {
        public ChartBorderStyle BorderStyle { get; set; } = ChartBorderStyle.None;
        public Color Color { get; set; } = Color.Black;
        public float Thickness { get; set; } = 15;
        public ChartRounding Rounding { get; set; } = new ChartRounding();
    }

    /// <summary>Colours, border and font of a chart element; unset parts come from the base style.</summary>
    public class ChartStyle
    {
        private ChartStyle _base;
        private FontHolder _font;
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BackColor2 { get; set; }
        public bool Opaque { get; set; }
        public ChartGradientStyle GradientStyle { get; set; }
        public ChartHatchStyle HatchStyle { get; set; } = ChartHatchStyle.None;
        public ChartBorder Border { get; set; } = new ChartBorder();
        public FontHolder Font { get => _font ?? _base?.Font ?? (_font = new FontHolder()); set => _font = value; }
        /// <summary>The style this one falls back to for its font.</summary>
        public void SetBaseStyle(ChartStyle style) { if (style != this) _base = style; }
    }

    public class ChartLineStyle
    {
        public Color Color { get; set; }
        public C1.Win.C1Chart.LinePatternEnum Pattern { get; set; } = C1.Win.C1Chart.LinePatternEnum.Solid;
        /// <summary>In twips.</summary>
        public float Thickness { get; set; } = 15;
    }

    public class ChartSymbolStyle
    {
        public Color Color { get; set; }
        public Color OutlineColor { get; set; }
        /// <summary>In twips.</summary>
        public float OutlineWidth { get; set; }
        public ChartSymbolShape Shape { get; set; }
        /// <summary>In twips.</summary>
        public float Size { get; set; } = 75;
    }

    public class ChartFillStyle
    {
        public ChartFillType FillType { get; set; } = ChartFillType.Solid;
        /// <summary>Transparent while the series has no colour of its own (the generated one is drawn).</summary>
        public Color Color1 { get; set; } = Color.Transparent;
        public Color Color2 { get; set; }
        public int Alpha { get; set; } = 255;
        public ChartGradientStyle GradientStyle { get; set; }
        public ChartHatchStyle HatchStyle { get; set; } = ChartHatchStyle.None;
    }

    public class ChartDataLabel
    {
        public bool Visible { get; set; }
        public string Text { get; set; } = "{#YVAL}";
        public ChartLabelCompass Compass { get; set; }
        public ChartStyle Style { get; set; } = new ChartStyle();
    }

    public class ChartDataValue
    {
        public string ValueExpression { get; set; } = string.Empty;
        public override string ToString() => ValueExpression;
    }

    public class ChartDataValueCollection : Collection<ChartDataValue>
    {
        public ChartDataValue AddNewValue() { var v = new ChartDataValue(); Add(v); return v; }
    }

    /// <summary>A bound series: value expressions and how the series is drawn.</summary>
    public class ChartDataSeries
    {
        public string Label { get; set; }
        public ChartDataValueCollection DataValues { get; } = new ChartDataValueCollection();
        public ChartLineStyle LineStyle { get; set; } = new ChartLineStyle();
        public ChartSymbolStyle SymbolStyle { get; set; } = new ChartSymbolStyle();
        public ChartFillStyle FillStyle { get; set; } = new ChartFillStyle();
        public ChartFitType FitType { get; set; }
        public int Offset { get; set; }
        public ChartDataLabel DataLabel { get; set; } = new ChartDataLabel();
        public override string ToString() => Label ?? string.Empty;
    }

    public class ChartDataSeriesCollection : Collection<ChartDataSeries>
    {
        public ChartDataSeries AddNewSeries() { var s = new ChartDataSeries { Label = "Series" + Count }; Add(s); return s; }
    }

    /// <summary>A series with its data held in the definition.</summary>
    public class ChartUnboundDataSeries
    {
        public string Label { get; set; }
        public ChartFitType FitType { get; set; }
        public int Offset { get; set; }
        public ChartLineStyle LineStyle { get; set; } = new ChartLineStyle();
        public ChartSymbolStyle SymbolStyle { get; set; } = new ChartSymbolStyle();
        public ChartFillStyle FillStyle { get; set; } = new ChartFillStyle();
        public double[] X { get; set; }
        public double[] Y { get; set; }
        public double[] Y1 { get; set; }
        public double[] Y2 { get; set; }
        public double[] Y3 { get; set; }
    }

    public class ChartUnboundDataSeriesCollection : Collection<ChartUnboundDataSeries>
    {
        public ChartUnboundDataSeries AddNewSeries() { var s = new ChartUnboundDataSeries { Label = "Series" + Count }; Add(s); return s; }
    }

    /// <summary>A category or series grouping of the data.</summary>
    public class ChartDataGroup
    {
        public string Name { get; set; }
        public string GroupExpression { get; set; } = string.Empty;
        public string SortExpression { get; set; } = string.Empty;
        public string LabelExpression { get; set; } = string.Empty;
        public ChartSortType SortType { get; set; }
        public override string ToString() => Name ?? string.Empty;
    }

    public class ChartDataGroupsCollection : Collection<ChartDataGroup>
    {
        public ChartDataGroup AddNewGroup() { var g = new ChartDataGroup(); Add(g); return g; }
    }

    public class ChartData
    {
        public ChartDataGroupsCollection CategoryGroups { get; } = new ChartDataGroupsCollection();
        public ChartDataGroupsCollection SeriesGroups { get; } = new ChartDataGroupsCollection();
        public ChartDataSeriesCollection SeriesValues { get; } = new ChartDataSeriesCollection();
        public ChartUnboundDataSeriesCollection UnboundSeriesList { get; } = new ChartUnboundDataSeriesCollection();
    }

    public class Chart2DData : ChartData
    {
        /// <summary>One point per record instead of one per category group.</summary>
        public bool IsForEachRecord { get; set; }
        public bool ColorByCategory { get; set; }
    }

    public class Chart3DUnboundData
    {
        public double[] Values { get; set; }
        public bool HasUnboundData() => Values != null && Values.Length > 0;
    }

    public class Chart3DData : ChartData
    {
        public Chart3DDataLayout Layout { get; set; }
        public Chart3DUnboundData UnboundData { get; set; } = new Chart3DUnboundData();
    }

    /// <summary>The settings of the chart wizard for a group: lines, symbols, fit and exploded pies.</summary>
    public class ChartWizardProps
    {
        [XmlIgnore] public Chart2DGroup Parent { get; internal set; }
        public Chart2DType ChartType { get; set; }
        public bool Lines { get; set; } = true;
        public bool Symbols { get; set; }
        public ChartFitType Fit { get; set; }
        public bool Sliced { get; set; }

        /// <summary>The defaults of a chart type: lines for line types, symbols for scatter.</summary>
        public void Reset(Chart2DType type)
        {
            ChartType = type;
            Lines = type == Chart2DType.XYPlot || type == Chart2DType.Step || type == Chart2DType.Radar || type == Chart2DType.Polar || type == Chart2DType.HiLo;
            Symbols = type == Chart2DType.XYPlot;
            Fit = ChartFitType.None;
            Sliced = false;
        }

        /// <summary>Gives a new series the wizard's line, symbol, fit and slice settings.</summary>
        public void ApplyTo(ChartDataSeries series)
        {
            series.LineStyle.Pattern = Lines ? C1.Win.C1Chart.LinePatternEnum.Solid : C1.Win.C1Chart.LinePatternEnum.None;
            if (!Symbols) series.SymbolStyle.Shape = ChartSymbolShape.None;
            series.FitType = Fit;
            series.Offset = Sliced ? 20 : 0;
        }
    }

    public class ChartBarProps { public C1.Win.C1Chart.BarAppearanceEnum Appearance { get; set; } }
    public class ChartRadarProps { public bool Filled { get; set; } }
    public class ChartPieProps { public int InnerRadius { get; set; } }

    public class Chart2DGroup
    {
        private ChartWizardProps _wizard = new ChartWizardProps();
        public Chart2DGroup() { _wizard.Parent = this; }
        public bool Visible { get; set; } = true;
        public Chart2DType ChartType { get; set; }
        public bool Stacked { get; set; }
        public bool Is100Percent { get; set; }
        public bool Use3D { get; set; }
        public ChartBarProps Bar { get; set; } = new ChartBarProps();
        public ChartRadarProps Radar { get; set; } = new ChartRadarProps();
        public ChartPieProps Pie { get; set; } = new ChartPieProps();
        public Chart2DData ChartData { get; set; } = new Chart2DData();
        public ChartWizardProps WizardProps { get => _wizard; set { _wizard = value; if (value != null) value.Parent = this; } }
    }

    public class ChartElevation { public bool IsMeshed { get; set; } public bool IsShaded { get; set; } public bool DropLines { get; set; } }
    public class ChartContour { public bool IsContoured { get; set; } public bool IsZoned { get; set; } public int NumLevels { get; set; } = 10; }
    public class ChartContourStyles { public int ColorSet { get; set; } }

    public class Chart3DGroup
    {
        public Chart3DType ChartType { get; set; }
        public ChartElevation Elevation { get; set; } = new ChartElevation();
        public ChartContour Contour { get; set; } = new ChartContour();
        public Chart3DData ChartData { get; set; } = new Chart3DData();
    }

    public class Chart2DGroups
    {
        public Chart2DGroup Group0 { get; set; } = new Chart2DGroup();
        public Chart2DGroup Group1 { get; set; } = new Chart2DGroup { Visible = false };
    }

    public class Chart3DGroups
    {
        public Chart3DGroup Group0 { get; set; } = new Chart3DGroup();
        public ChartContourStyles ContourStyles { get; set; } = new ChartContourStyles();
    }

    public class Chart2DValueLabel
    {
        public C1.Win.C1Chart.ValueLabelAppearanceEnum Appearance { get; set; }
        public Color BackColor { get; set; }
        public Color Color { get; set; }
        public bool GridLine { get; set; }
        public int MarkerSize { get; set; }
        public string Text { get; set; }
        public double Value { get; set; }
    }

    public class Chart2DValueLabelsCollection : Collection<Chart2DValueLabel>
    {
        public Chart2DValueLabel AddNewLabel() { var l = new Chart2DValueLabel(); Add(l); return l; }
    }

    public class Chart2DGridStyle
    {
        public bool Visible { get; set; }
        public bool AutoSpacing { get; set; } = true;
        public double Spacing { get; set; }
        public Color Color { get; set; } = Color.LightGray;
        public C1.Win.C1Chart.LinePatternEnum Pattern { get; set; } = C1.Win.C1Chart.LinePatternEnum.Dash;
        public int Thickness { get; set; } = 15;
    }

    public class Chart2DAxis
    {
        public bool Visible { get; set; } = true;
        public C1.Win.C1Chart.CompassEnum Compass { get; set; }
        public C1.Win.C1Chart.RotationEnum Rotation { get; set; }
        public bool OnTop { get; set; }
        public string Title { get; set; }
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
        public bool IsLogarithmic { get; set; }
        public bool Reversed { get; set; }
        public bool AutoMin { get; set; } = true;
        public bool AutoMax { get; set; } = true;
        public bool AutoMajor { get; set; } = true;
        public bool AutoMinor { get; set; } = true;
        public bool AutoOrigin { get; set; } = true;
        public double Min { get; set; }
        public double Max { get; set; }
        public double UnitMajor { get; set; }
        public double UnitMinor { get; set; }
        public double Origin { get; set; }
        public C1.Win.C1Chart.AnnotationMethodEnum AnnoMethod { get; set; }
        public C1.Win.C1Chart.FormatEnum AnnoFormat { get; set; }
        public string AnnoFormatString { get; set; }
        public int AnnoRotation { get; set; }
        public Chart2DValueLabelsCollection ValueLabels { get; } = new Chart2DValueLabelsCollection();
        public Chart2DGridStyle GridMajor { get; set; } = new Chart2DGridStyle();
        public Chart2DGridStyle GridMinor { get; set; } = new Chart2DGridStyle();
    }

    public class Chart2DView3D
    {
        public int Depth { get; set; }
        public int Elevation { get; set; }
        public int Rotation { get; set; }
    }

    public class Chart2DPlotArea
    {
        public bool Boxed { get; set; }
        public bool Opaque { get; set; }
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BackColor2 { get; set; }
        public ChartGradientStyle GradientStyle { get; set; }
        public ChartHatchStyle HatchStyle { get; set; } = ChartHatchStyle.None;
        public Chart2DView3D View3D { get; set; } = new Chart2DView3D();
    }

    public class Chart2DArea
    {
        public bool Inverted { get; set; }
        public ChartStyle Style { get; set; } = new ChartStyle();
        public Chart2DPlotArea PlotArea { get; set; } = new Chart2DPlotArea();
        public Chart2DAxis AxisX { get; set; } = new Chart2DAxis();
        public Chart2DAxis AxisY { get; set; } = new Chart2DAxis();
        public Chart2DAxis AxisY2 { get; set; } = new Chart2DAxis { Visible = false };
    }

    public class Chart3DView
    {
        public int RotationX { get; set; } = 45;
        public int RotationY { get; set; }
        public int RotationZ { get; set; } = 45;
        public int Perspective { get; set; }
        public double XScale { get; set; } = 1;
        public double YScale { get; set; } = 1;
        public double ViewportScale { get; set; } = 1;
        public bool View3D { get; set; } = true;
    }

    public class Chart3DArea { public Chart3DView View { get; set; } = new Chart3DView(); }

    public class ChartTitle
    {
        public bool Visible { get; set; }
        public C1.Win.C1Chart.CompassEnum Compass { get; set; }
        public string Text { get; set; }
        public ChartStyle Style { get; set; } = new ChartStyle();
    }

    public class ChartLegend
    {
        public bool Visible { get; set; }
        public C1.Win.C1Chart.CompassEnum Compass { get; set; } = C1.Win.C1Chart.CompassEnum.East;
        public string Text { get; set; }
        public C1.Win.C1Chart.OrientationEnum Orientation { get; set; }
        public ChartStyle Style { get; set; } = new ChartStyle();
    }

    public class ChartLabels { public ChartStyle DefaultLabelStyle { get; set; } = new ChartStyle(); }

    public class ChartVEColors { public int Brightness { get; set; } public int Saturation { get; set; } public int HueShift { get; set; } }
    public class ChartVEShadow { public bool Soft { get; set; } public float Offset { get; set; } public int Transparency { get; set; } }
    public class ChartVEEdge { public float Rounding { get; set; } public float Width { get; set; } }
    public class ChartVELight
    {
        public float Scale { get; set; }
        public float Size { get; set; }
        public float Focus { get; set; }
        public float Shift { get; set; }
        public float Intensity { get; set; }
        public ChartLightShape Shape { get; set; }
        public ChartLightGradient Gradient { get; set; }
    }

    /// <summary>The visual effects of one style (e.g. "Default").</summary>
    public class ChartVisualEffectsStyle
    {
        public string Name { get; set; }
        public bool Enabled { get; set; }
        public bool GroupElements { get; set; }
        public bool Scalable { get; set; }
        public float ScaleEffect { get; set; }
        public float Angle { get; set; }
        public ChartVEColors Colors { get; set; } = new ChartVEColors();
        public ChartVEShadow Shadow { get; set; } = new ChartVEShadow();
        public ChartVEEdge Edge { get; set; } = new ChartVEEdge();
        public ChartVELight Light { get; set; } = new ChartVELight();

        /// <summary>Back to no effects (the name stays).</summary>
        public void Reset()
        {
            var name = Name;
            Definition.Assign(this, new ChartVisualEffectsStyle());
            Name = name;
        }
    }

    /// <summary>Named visual-effects styles; the indexer gives null for an unknown name.</summary>
    public class ChartVisualEffects
    {
        public List<ChartVisualEffectsStyle> Styles { get; } = new List<ChartVisualEffectsStyle> { new ChartVisualEffectsStyle { Name = "Default" } };
        public ChartVisualEffectsStyle this[string name] => Styles.Find(s => s.Name == name);
    }

    /// <summary>The colours of series: the palette, or shades of the data colour, spread over a count.</summary>
    public class ColorGenerator
    {
        private static readonly Color[] Standard = C1.Win.C1Chart.C1Chart.PaletteDefault;
        private readonly ColorGeneration _generation;
        private readonly Color _dataColor;
        private readonly Color[] _palette;
        private int _count = 1;

        public ColorGenerator(ColorGeneration generation, CultureInfo culture, Color dataColor, Color[] palette)
        {
            _generation = generation;
            _dataColor = dataColor;
            _palette = palette != null && palette.Length > 0 ? palette : Standard;
        }

        /// <summary>Starts a sequence of count colours.</summary>
        public void Reset(int count) { _count = Math.Max(1, count); }

        public Color GetNextColor(int index)
        {
            if (_generation == ColorGeneration.Shades)
            {
                double k = _count == 1 ? 0 : (double)index / _count * 0.7;
                return Color.FromArgb(_dataColor.A, (int)(_dataColor.R + (255 - _dataColor.R) * k), (int)(_dataColor.G + (255 - _dataColor.G) * k), (int)(_dataColor.B + (255 - _dataColor.B) * k));
            }
            return _palette[Math.Abs(index) % _palette.Length];
        }
    }

    public enum ColorGeneration { Palette = 0, Shades = 1 }

    /// <summary>Makes the design-time picture of a chart field (its groups' series drawn with GDI+).</summary>
    public static class ChartRenderer
    {
        /// <summary>A picture of the chart, width and height in twips (drawn at 96 dpi).</summary>
        public static Image RenderDesignTimeImage(ChartField field, double width, double height)
        {
            int w = Math.Max(1, (int)Math.Round(width * 96 / 1440)), h = Math.Max(1, (int)Math.Round(height * 96 / 1440));
            var bmp = new Bitmap(w, h);
            using (var g = Graphics.FromImage(bmp))
            {
                g.SmoothingMode = SmoothingMode.AntiAlias;
                g.Clear(Color.White);
                if (field.VisualizationType == ChartVisualizationType.Chart3D) Draw3D(g, field, new Rectangle(0, 0, w, h));
                else Draw2D(g, field, new Rectangle(0, 0, w, h));
            }
            return bmp;
        }

        /// <summary>The series of a group as value lists: unbound data, or samples for bound series.</summary>
        private static List<KeyValuePair<ChartDataSeries, double[]>> Series(ChartData data)
        {
            var list = new List<KeyValuePair<ChartDataSeries, double[]>>();
            foreach (var u in data.UnboundSeriesList)
                list.Add(new KeyValuePair<ChartDataSeries, double[]>(new ChartDataSeries { Label = u.Label, FillStyle = u.FillStyle, LineStyle = u.LineStyle }, u.Y ?? new double[0]));
            if (list.Count == 0)
                for (int i = 0; i < data.SeriesValues.Count; i++)
                    list.Add(new KeyValuePair<ChartDataSeries, double[]>(data.SeriesValues[i], Enumerable.Range(0, 5).Select(k => 3.0 + ((k * 7 + i * 3) % 5)).ToArray()));
            return list;
        }

        private static Color SeriesColor(ChartField field, ChartDataSeries s, int i, int n)
        {
            if (s.FillStyle != null && !s.FillStyle.Color1.IsEmpty && s.FillStyle.Color1.A != 0) return s.FillStyle.Color1;
            var gen = new ColorGenerator(field.ColorGeneration, CultureInfo.CurrentCulture, field.DataColor, field.Palette);
            gen.Reset(n);
            return gen.GetNextColor(i);
        }

        private static void Draw2D(Graphics g, ChartField field, Rectangle rc)
        {
            var group = field.ChartGroups2D.Group0;
            var series = Series(group.ChartData);
            rc.Inflate(-6, -6);
            if (series.Count == 0 || rc.Width <= 0 || rc.Height <= 0)
            {
                g.DrawRectangle(Pens.Gray, rc);
                return;
            }
            double max = Math.Max(1e-9, series.SelectMany(s => s.Value).DefaultIfEmpty(1).Max());
            int points = series.Max(s => s.Value.Length);
            if (group.ChartType == Chart2DType.Pie)
            {
                var values = series[0].Value;
                double sum = values.Sum(v => Math.Abs(v));
                float a = 0;
                int d = Math.Min(rc.Width, rc.Height);
                var pie = new Rectangle(rc.X + (rc.Width - d) / 2, rc.Y + (rc.Height - d) / 2, d, d);
                for (int k = 0; k < values.Length && sum > 0; k++)
                {
                    float sweep = (float)(Math.Abs(values[k]) / sum * 360);
                    using (var b = new SolidBrush(SeriesColor(field, new ChartDataSeries(), k, values.Length))) g.FillPie(b, pie, a, sweep);
                    a += sweep;
                }
                return;
            }
            g.DrawLine(Pens.Black, rc.Left, rc.Bottom, rc.Right, rc.Bottom);
            g.DrawLine(Pens.Black, rc.Left, rc.Top, rc.Left, rc.Bottom);
            float slot = (float)rc.Width / Math.Max(1, points);
            for (int i = 0; i < series.Count; i++)
            {
                var v = series[i].Value;
                var color = SeriesColor(field, series[i].Key, i, series.Count);
                if (group.ChartType == Chart2DType.Bar || group.ChartType == Chart2DType.Area || group.ChartType == Chart2DType.Histogram)
                {
                    float bw = slot * 0.8f / series.Count;
                    var fill = series[i].Key.FillStyle;
                    using (var b = fill.FillType == ChartFillType.Hatch && fill.HatchStyle != ChartHatchStyle.None ? new HatchBrush((HatchStyle)fill.HatchStyle, fill.Color2, color) : (Brush)new SolidBrush(color))
                        for (int k = 0; k < v.Length; k++)
                        {
                            float bh = (float)(Math.Max(0, v[k]) / max * rc.Height);
                            g.FillRectangle(b, rc.Left + k * slot + slot * 0.1f + i * bw, rc.Bottom - bh, bw, bh);
                        }
                }
                else if (v.Length > 0)
                {
                    var pts = v.Select((y, k) => new PointF(rc.Left + k * slot + slot / 2, rc.Bottom - (float)(Math.Max(0, y) / max * rc.Height))).ToArray();
                    // The line's own colour and width (twips) where it has them.
                    var line = series[i].Key.LineStyle;
                    using (var p = new Pen(line.Color.A != 0 ? line.Color : color, Math.Max(1, line.Thickness / 15)))
                        if (pts.Length > 1) g.DrawLines(p, pts);
                    using (var b = new SolidBrush(color))
                        foreach (var pt in pts) g.FillRectangle(b, pt.X - 2, pt.Y - 2, 4, 4);
                }
            }
        }

        /// <summary>A chart control set up from the field (for the chart's own dialogs).</summary>
        public static object BuildWinChart(ChartField field, ChartVisualizationType type)
        {
            if (type == ChartVisualizationType.Chart3D)
            {
                var c3 = new C1.Win.C1Chart3D.C1Chart3D();
                var g3 = field.ChartGroups3D.Group0;
                var w3 = c3.ChartGroups.Group0;
                w3.ChartType = (C1.Win.C1Chart3D.Chart3DTypeEnum)g3.ChartType;
                w3.Elevation.IsMeshed = g3.Elevation.IsMeshed;
                w3.Elevation.IsShaded = g3.Elevation.IsShaded;
                w3.Elevation.DropLines = g3.Elevation.DropLines;
                w3.Contour.IsContoured = g3.Contour.IsContoured;
                w3.Contour.IsZoned = g3.Contour.IsZoned;
                w3.Contour.NumLevels = g3.Contour.NumLevels;
                c3.ChartGroups.ContourStyles.ColorSet = field.ChartGroups3D.ContourStyles.ColorSet;
                Definition.Assign(c3.ChartArea.View, field.ChartArea3D.View);
                return c3;
            }
            var c = new C1.Win.C1Chart.C1Chart();
            Group(c.ChartGroups.Group0, field.ChartGroups2D.Group0);
            Group(c.ChartGroups.Group1, field.ChartGroups2D.Group1);
            var a = field.ChartArea2D;
            c.ChartArea.Inverted = a.Inverted;
            Axis(c.ChartArea.AxisX, a.AxisX);
            Axis(c.ChartArea.AxisY, a.AxisY);
            Axis(c.ChartArea.AxisY2, a.AxisY2);
            var p = c.ChartArea.PlotArea;
            p.Boxed = a.PlotArea.Boxed;
            p.Opaque = a.PlotArea.Opaque;
            p.BackColor = a.PlotArea.BackColor;
            p.BackColor2 = a.PlotArea.BackColor2;
            p.GradientStyle = (C1.Win.C1Chart.GradientStyleEnum)a.PlotArea.GradientStyle;
            p.HatchStyle = (C1.Win.C1Chart.HatchStyleEnum)a.PlotArea.HatchStyle;
            Definition.Assign(p.View3D, a.PlotArea.View3D);
            Style(c.Style, field.DefaultStyle);
            Style(c.ChartArea.Style, a.Style);
            Title(c.Header, field.Header);
            Title(c.Footer, field.Footer);
            c.Legend.Visible = field.Legend.Visible;
            c.Legend.Compass = field.Legend.Compass;
            c.Legend.Text = field.Legend.Text;
            c.Legend.Orientation = field.Legend.Orientation;
            Style(c.Legend.Style, field.Legend.Style);
            c.UseAntiAliasedGraphics = field.UseAntiAliasedGraphics;
            c.UseAntiAliasedText = field.UseAntiAliasedText;
            // The visual effects editor starts from the field's "Default" effects.
            var e = field.VisualEffects["Default"];
            if (e != null)
            {
                var d = c.VisualEffects.Default;
                d.Angle = e.Angle; d.LightScale = e.Light.Scale; d.LightSize = e.Light.Size; d.LightFocus = e.Light.Focus; d.LightShift = e.Light.Shift;
                d.LightIntensity = e.Light.Intensity; d.LightShape = (int)e.Light.Shape; d.LightGradient = (int)e.Light.Gradient; d.EdgeWidth = e.Edge.Width;
                d.Enabled = e.Enabled; d.GroupElements = e.GroupElements; d.Scalable = e.Scalable; d.ScaleEffect = e.ScaleEffect;
                d.Brightness = e.Colors.Brightness; d.Saturation = e.Colors.Saturation; d.HueShift = e.Colors.HueShift;
                d.ShadowSoft = e.Shadow.Soft; d.ShadowOffset = e.Shadow.Offset; d.ShadowTransparency = e.Shadow.Transparency; d.EdgeRounding = e.Edge.Rounding;
            }
            return c;
        }

        private static void Group(C1.Win.C1Chart.ChartGroup w, Chart2DGroup g)
        {
            w.Visible = g.Visible;
            w.ChartType = (C1.Win.C1Chart.Chart2DTypeEnum)g.ChartType;
            w.Stacked = g.Stacked;
            w.Is100Percent = g.Is100Percent;
            w.Use3D = g.Use3D;
            w.Bar.Appearance = g.Bar.Appearance;
            w.Radar.Filled = g.Radar.Filled;
            w.Pie.InnerRadius = g.Pie.InnerRadius;
            foreach (var u in g.ChartData.UnboundSeriesList)
            {
                var s = w.ChartData.SeriesList.AddNewSeries();
                s.Label = u.Label ?? string.Empty;
                s.FitType = (C1.Win.C1Chart.FitTypeEnum)u.FitType;
                s.Offset = u.Offset;
                s.LineStyle.Color = u.LineStyle.Color;
                s.LineStyle.Pattern = u.LineStyle.Pattern;
                s.LineStyle.Thickness = (int)Math.Round(u.LineStyle.Thickness / 15);
                s.SymbolStyle.Color = u.SymbolStyle.Color;
                s.SymbolStyle.OutlineColor = u.SymbolStyle.OutlineColor;
                s.SymbolStyle.OutlineWidth = (int)Math.Round(u.SymbolStyle.OutlineWidth / 15);
                s.SymbolStyle.Shape = (C1.Win.C1Chart.SymbolShapeEnum)u.SymbolStyle.Shape;
                s.SymbolStyle.Size = (int)Math.Round(u.SymbolStyle.Size / 15);
                s.FillStyle.FillType = (C1.Win.C1Chart.FillTypeEnum)u.FillStyle.FillType;
                s.FillStyle.Color1 = u.FillStyle.Color1;
                s.FillStyle.Color2 = u.FillStyle.Color2;
                s.FillStyle.Alpha = u.FillStyle.Alpha;
                s.FillStyle.GradientStyle = (C1.Win.C1Chart.GradientStyleEnum)u.FillStyle.GradientStyle;
                s.FillStyle.HatchStyle = (C1.Win.C1Chart.HatchStyleEnum)u.FillStyle.HatchStyle;
                if (u.X != null) s.X.CopyDataIn(u.X);
                if (u.Y != null) s.Y.CopyDataIn(u.Y);
                if (u.Y1 != null) s.Y1.CopyDataIn(u.Y1);
                if (u.Y2 != null) s.Y2.CopyDataIn(u.Y2);
                if (u.Y3 != null) s.Y3.CopyDataIn(u.Y3);
            }
        }

        private static void Axis(C1.Win.C1Chart.Axis w, Chart2DAxis a)
        {
            w.Visible = a.Visible; w.Compass = a.Compass; w.Rotation = a.Rotation; w.OnTop = a.OnTop; w.Text = a.Title;
            w.Font = a.Font; w.ForeColor = a.ForeColor;
            w.IsLogarithmic = a.IsLogarithmic; w.Reversed = a.Reversed;
            w.AutoMin = a.AutoMin; w.AutoMax = a.AutoMax; w.AutoMajor = a.AutoMajor; w.AutoMinor = a.AutoMinor; w.AutoOrigin = a.AutoOrigin;
            w.Min = a.Min; w.Max = a.Max; w.UnitMajor = a.UnitMajor; w.UnitMinor = a.UnitMinor; w.Origin = a.Origin;
            w.AnnoMethod = a.AnnoMethod; w.AnnoFormat = a.AnnoFormat; w.AnnoFormatString = a.AnnoFormatString; w.AnnotationRotation = a.AnnoRotation;
            foreach (var l in a.ValueLabels)
            {
                var v = w.ValueLabels.Add(l.Value, l.Text);
                v.Appearance = l.Appearance; v.BackColor = l.BackColor; v.Color = l.Color; v.GridLine = l.GridLine; v.MarkerSize = l.MarkerSize / 15;
            }
            Grid(w.GridMajor, a.GridMajor);
            Grid(w.GridMinor, a.GridMinor);
        }

        private static void Grid(C1.Win.C1Chart.ChartGridStyle w, Chart2DGridStyle g)
        {
            w.Visible = g.Visible; w.AutoSpace = g.AutoSpacing; w.Spacing = g.Spacing; w.Color = g.Color; w.Pattern = g.Pattern; w.Thickness = g.Thickness / 15;
        }

        private static void Style(C1.Win.C1Chart.Style w, ChartStyle s)
        {
            w.ForeColor = s.ForeColor;
            w.Opaque = s.Opaque;
            w.BackColor = s.BackColor;
            w.BackColor2 = s.BackColor2;
            w.GradientStyle = (C1.Win.C1Chart.GradientStyleEnum)s.GradientStyle;
            w.HatchStyle = (C1.Win.C1Chart.HatchStyleEnum)s.HatchStyle;
            w.Font = s.Font;
            w.Border.BorderStyle = s.Border.BorderStyle == ChartBorderStyle.None || s.Border.BorderStyle == ChartBorderStyle.Empty ? C1.Win.C1Chart.BorderStyleEnum.None : C1.Win.C1Chart.BorderStyleEnum.Solid;
            w.Border.Color = s.Border.Color;
            w.Border.Thickness = (int)Math.Round(s.Border.Thickness / 15);
            var r = s.Border.Rounding;
            w.Border.Rounding.All = r.All;
            w.Border.Rounding.LeftTop = (int)(r.LeftTop / 15); w.Border.Rounding.RightTop = (int)(r.RightTop / 15);
            w.Border.Rounding.RightBottom = (int)(r.RightBottom / 15); w.Border.Rounding.LeftBottom = (int)(r.LeftBottom / 15);
        }

        private static void Title(C1.Win.C1Chart.Title w, ChartTitle t)
        {
            w.Visible = t.Visible; w.Compass = t.Compass; w.Text = t.Text;
            Style(w.Style, t.Style);
        }

        private static void Draw3D(Graphics g, ChartField field, Rectangle rc)
        {
            var series = Series(field.ChartGroups3D.Group0.ChartData);
            rc.Inflate(-10, -10);
            if (rc.Width <= 0 || rc.Height <= 0) return;
            // A plain oblique grid stands for the surface.
            for (int i = 0; i <= 5; i++)
            {
                g.DrawLine(Pens.Gray, rc.Left + i * rc.Width / 10, rc.Bottom - i * rc.Height / 10, rc.Left + rc.Width / 2 + i * rc.Width / 10, rc.Bottom - i * rc.Height / 10);
                g.DrawLine(Pens.Gray, rc.Left + i * rc.Width / 10, rc.Bottom, rc.Left + rc.Width / 2 + i * rc.Width / 10, rc.Bottom - rc.Height / 2);
            }
            foreach (var s in series.Take(1))
                using (var p = new Pen(Color.SteelBlue, 2))
                    for (int k = 1; k < s.Value.Length; k++)
                        g.DrawLine(p, rc.Left + (k - 1) * rc.Width / s.Value.Length, rc.Bottom - (float)s.Value[k - 1] * 10, rc.Left + k * rc.Width / s.Value.Length, rc.Bottom - (float)s.Value[k] * 10);
        }
    }
}

namespace C1.Win.FlexReport
{
    /// <summary>A chart (2D or 3D) defined by groups of data series.</summary>
    public class ChartField : FieldBase
    {
        private int _updates;

        public ChartVisualizationType VisualizationType { get; set; }
        public string DataSource { get; set; }
        public string FilterExpression { get; set; }
        public Chart2DGroups ChartGroups2D { get; set; } = new Chart2DGroups();
        public Chart3DGroups ChartGroups3D { get; set; } = new Chart3DGroups();
        public Chart2DArea ChartArea2D { get; set; } = new Chart2DArea();
        public Chart3DArea ChartArea3D { get; set; } = new Chart3DArea();
        public ChartLabels ChartLabels { get; set; } = new ChartLabels();
        public ChartStyle DefaultStyle { get; set; } = new ChartStyle();
        public ChartTitle Header { get; set; } = new ChartTitle();
        public ChartTitle Footer { get; set; } = new ChartTitle();
        public ChartLegend Legend { get; set; } = new ChartLegend();
        public ChartVisualEffects VisualEffects { get; set; } = new ChartVisualEffects();
        public bool UseAntiAliasedGraphics { get; set; } = true;
        public bool UseAntiAliasedText { get; set; } = true;
        public ColorGeneration ColorGeneration { get; set; }
        public Color DataColor { get; set; } = Color.SteelBlue;
        public Color[] Palette { get; set; }

        public void BeginUpdate() { _updates++; }

        /// <summary>Ends an update; with changed, tells listeners (PropertyChanged).</summary>
        public void EndUpdate(bool changed)
        {
            if (_updates > 0) _updates--;
            if (changed && _updates == 0) OnPropertyChanged();
        }

        /// <summary>Copies the chart definition of source (position and name too unless withGeometry is false).</summary>
        public void AssignFrom(ChartField source, bool withGeometry = true)
        {
            if (source == null) return;
            var name = Name;
            double l = Left, t = Top, w = Width, h = Height;
            Definition.Assign(this, source);
            if (!withGeometry) { Name = name; Left = l; Top = t; Width = w; Height = h; }
            if (_updates == 0) OnPropertyChanged();
        }
    }
}
