// Stand-in for the outside UI library (C1.Win.C1Chart, C1.Win.C1Chart3D): see README.md. Written
// from the report designer's chart dialogs: the further chart settings they copy, and the property
// and visual-effects dialogs as plain PropertyGrid dialogs.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public enum Chart2DTypeEnum { XYPlot = 0, Bar = 1, Area = 2, Pie = 3, Radar = 4, Polar = 5, HiLo = 6, HiLoOpenClose = 7, Candle = 8, Gantt = 9, Bubble = 10, Step = 11, Histogram = 12, LineArea = 13 }
    public enum LinePatternEnum { None = 0, Solid = 1, Dash = 2, Dot = 3, DashDot = 4, DashDotDot = 5 }
    public enum SymbolShapeEnum { None = 0, Box = 1, Dot = 2, Tri = 3, Diamond = 4, Star = 5, VerticalLine = 6, HorizontalLine = 7, Cross = 8, Circle = 9, Square = 10, InvertedTri = 11, DiagonalCross = 12, OpenTri = 13, OpenDiamond = 14, OpenInvertedTri = 15 }
    public enum FitTypeEnum { None = 0, Spline = 1, Beziers = 2 }
    public enum FillTypeEnum { None = 0, Solid = 1, Gradient = 2, Hatch = 3 }
    public enum GradientStyleEnum { None = 0, Horizontal = 1, Vertical = 2, DiagonalForward = 3, DiagonalBackward = 4, Radial = 5 }
    public enum HatchStyleEnum { None = -1, Horizontal = 0, Vertical = 1, ForwardDiagonal = 2, BackwardDiagonal = 3, Cross = 4, DiagonalCross = 5 }
    public enum CompassEnum { North = 0, South = 1, East = 2, West = 3 }
    public enum OrientationEnum { Auto = 0, Horizontal = 1, Vertical = 2 }
    public enum FormatEnum { NumericGeneral = 0, NumericManual = 1, DateManual = 2 }
    public enum ValueLabelAppearanceEnum { Labels = 0, TriangleMarker = 1, ArrowMarker = 2 }
    public enum BarAppearanceEnum { Normal = 0, Cylinder = 1, Cone = 2 }

    /// <summary>Which pages the property dialog shows.</summary>
    [Flags]
    public enum PropertyPageFlags
    {
        None = 0, Gallery = 1, Data = 2, Group0Data = 4, Group1 = 8, Group0Series = 16, Axes = 32, Group1Data = 64, Group1Series = 128,
        Style = 256, Titles = 512, Legend = 1024, PlotArea = 2048, All = 0x7FFFFFFF,
    }

    public partial class C1Chart
    {
        private Title _header, _footer;
        private Style _style;

        public Title Header => _header ?? (_header = new Title(this));
        public Title Footer => _footer ?? (_footer = new Title(this));
        /// <summary>The style of the whole chart control.</summary>
        public Style Style => _style ?? (_style = new Style(this));
        public bool UseAntiAliasedGraphics { get; set; } = true;
        public bool UseAntiAliasedText { get; set; } = true;
        public VisualEffects VisualEffects { get; } = new VisualEffects();

        /// <summary>Raised when a dialog changed the chart.</summary>
        public event EventHandler ChartChanged;

        internal void OnChartChanged()
        {
            Invalidate();
            ChartChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>The chart's settings in a dialog (a property grid per page); bounds is the dialog's place.</summary>
        public DialogResult ShowProperties(PropertyPageFlags pages, ref Rectangle bounds)
        {
            var parts = new System.Collections.Generic.List<Tuple<string, object>>();
            // Gallery and Data both map to the single Group0 grid, and the Group0Data,
            // Group0Series, Group1Data and Group1Series flags add no page in this stub; the real
            // C1Chart ShowProperties builds a separate page for each flag it is given.
            if ((pages & (PropertyPageFlags.Gallery | PropertyPageFlags.Data)) != 0) parts.Add(Tuple.Create("Group0", (object)ChartGroups.Group0));
            if ((pages & PropertyPageFlags.Group1) != 0) parts.Add(Tuple.Create("Group1", (object)ChartGroups.Group1));
            if ((pages & PropertyPageFlags.Axes) != 0)
            {
                parts.Add(Tuple.Create("Axis X", (object)ChartArea.AxisX));
                parts.Add(Tuple.Create("Axis Y", (object)ChartArea.AxisY));
                parts.Add(Tuple.Create("Axis Y2", (object)ChartArea.AxisY2));
            }
            if ((pages & PropertyPageFlags.Titles) != 0)
            {
                parts.Add(Tuple.Create("Header", (object)Header));
                parts.Add(Tuple.Create("Footer", (object)Footer));
            }
            if ((pages & PropertyPageFlags.Legend) != 0) parts.Add(Tuple.Create("Legend", (object)Legend));
            if ((pages & PropertyPageFlags.PlotArea) != 0) parts.Add(Tuple.Create("Plot Area", (object)ChartArea.PlotArea));
            if ((pages & PropertyPageFlags.Style) != 0) parts.Add(Tuple.Create("Style", (object)Style));
            return PropertyDialog.Show(FindForm(), "Chart Properties", parts, OnChartChanged, ref bounds);
        }

        /// <summary>The visual effects in a dialog.</summary>
        public DialogResult ShowVisualEffectsEditor(ref Rectangle bounds)
        {
            var parts = new System.Collections.Generic.List<Tuple<string, object>> { Tuple.Create("Default", (object)VisualEffects.Default) };
            return PropertyDialog.Show(FindForm(), "Visual Effects", parts, OnChartChanged, ref bounds);
        }
    }

    /// <summary>A modal dialog with a property grid per part on a tab control named "tabControl1".</summary>
    internal static class PropertyDialog
    {
        public static DialogResult Show(Form owner, string caption, System.Collections.Generic.List<Tuple<string, object>> parts, Action changed, ref Rectangle bounds)
        {
            using (var form = new Form { Text = caption, Size = new Size(460, 480), StartPosition = FormStartPosition.CenterParent, ShowInTaskbar = false, MinimizeBox = false })
            {
                var tabs = new TabControl { Name = "tabControl1", Dock = DockStyle.Fill };
                foreach (var p in parts)
                {
                    var page = new TabPage(p.Item1) { Name = "tab" + p.Item1.Replace(" ", "") };
                    var grid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = p.Item2, ToolbarVisible = false };
                    grid.PropertyValueChanged += (s, e) => changed();
                    page.Controls.Add(grid);
                    tabs.TabPages.Add(page);
                }
                var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
                buttons.Controls.Add(cancel);
                buttons.Controls.Add(ok);
                form.Controls.Add(tabs);
                form.Controls.Add(buttons);
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                // Cancel puts back the settings the dialog was given and says so, as an edit does.
                var restore = parts.Select(p => Keep(p.Item2)).ToList();
                if (!bounds.IsEmpty)
                {
                    form.StartPosition = FormStartPosition.Manual;
                    form.Bounds = bounds;
                }
                var result = owner != null ? form.ShowDialog(owner) : form.ShowDialog();
                bounds = form.Bounds;
                if (result == DialogResult.Cancel) { restore.ForEach(r => r()); changed(); }
                return result;
            }
        }

        /// <summary>Takes the values of o and of the settings it holds (not the chart control); the action puts them back.</summary>
        private static Action Keep(object o)
        {
            var fields = o.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic);
            var values = fields.Select(f => f.GetValue(o)).ToArray();
            var inner = values.Where(v => v != null && v.GetType().Assembly == typeof(PropertyDialog).Assembly && !(v is Control)).Select(Keep).ToList();
            return () => { for (int i = 0; i < fields.Length; i++) fields[i].SetValue(o, values[i]); inner.ForEach(r => r()); };
        }
    }

    public partial class ChartDataSeriesCollection
    {
        internal C1Chart Chart => chart;
    }

    public partial class ChartGroups
    {
        private ChartGroup _group1;
        public ChartGroup Group1 => _group1 ?? (_group1 = new ChartGroup(Group0.ChartData.SeriesList.Chart) { Visible = false });
    }

    // The nested settings open in the property dialogs.
    [TypeConverter(typeof(ExpandableObjectConverter))] public class BarProps { public BarAppearanceEnum Appearance { get; set; } }
    [TypeConverter(typeof(ExpandableObjectConverter))] public class RadarProps { public bool Filled { get; set; } }
    [TypeConverter(typeof(ExpandableObjectConverter))] public class PieProps { public int InnerRadius { get; set; } }

    public partial class ChartGroup
    {
        public bool Visible { get; set; } = true;
        public Chart2DTypeEnum ChartType { get; set; } = Chart2DTypeEnum.Bar;
        public bool Stacked { get; set; }
        public bool Is100Percent { get; set; }
        public bool Use3D { get; set; }
        public BarProps Bar { get; } = new BarProps();
        public RadarProps Radar { get; } = new RadarProps();
        public PieProps Pie { get; } = new PieProps();
    }

    public class ChartLineStyle
    {
        public Color Color { get; set; }
        public LinePatternEnum Pattern { get; set; } = LinePatternEnum.Solid;
        public int Thickness { get; set; } = 1;
    }

    public class ChartSymbolStyle
    {
        public Color Color { get; set; }
        public Color OutlineColor { get; set; }
        public int OutlineWidth { get; set; }
        public SymbolShapeEnum Shape { get; set; }
        public int Size { get; set; } = 5;
    }

    public partial class ChartDataSeries
    {
        private ChartDataArray _y1, _y2, _y3;
        private ChartDataArray Array(ref ChartDataArray a) => a ?? (a = new ChartDataArray(X.Chart));
        public ChartDataArray Y1 => Array(ref _y1);
        public ChartDataArray Y2 => Array(ref _y2);
        public ChartDataArray Y3 => Array(ref _y3);
        public ChartLineStyle LineStyle { get; } = new ChartLineStyle();
        public ChartSymbolStyle SymbolStyle { get; } = new ChartSymbolStyle();
        public FitTypeEnum FitType { get; set; }
        public int Offset { get; set; }
    }

    public partial class ChartDataArray
    {
        internal C1Chart Chart => chart;

        /// <summary>The values as an array of the given type (double[] or object[]).</summary>
        public object CopyDataOut(Type type)
        {
            if (type == typeof(double[]))
                return values.Select(v => v == null ? double.NaN : Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray();
            return values.ToArray();
        }
    }

    public partial class FillStyle
    {
        public FillTypeEnum FillType { get; set; } = FillTypeEnum.Solid;
        public int Alpha { get; set; } = 255;
        public GradientStyleEnum GradientStyle { get; set; }
        public HatchStyleEnum HatchStyle { get; set; } = HatchStyleEnum.None;
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class ChartGridStyle
    {
        public bool Visible { get; set; }
        public bool AutoSpace { get; set; } = true;
        public double Spacing { get; set; }
        public Color Color { get; set; } = Color.LightGray;
        public LinePatternEnum Pattern { get; set; } = LinePatternEnum.Dash;
        public int Thickness { get; set; } = 1;
    }

    public partial class Axis
    {
        private Color _foreColor;
        internal C1Chart Chart => chart;
        public bool Visible { get; set; } = true;
        public CompassEnum Compass { get; set; }
        public RotationEnum Rotation { get; set; }
        public bool OnTop { get; set; }
        public string Text { get; set; }
        public Color ForeColor { get => _foreColor.IsEmpty ? chart.ForeColor : _foreColor; set => _foreColor = value; }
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
        public FormatEnum AnnoFormat { get; set; }
        public string AnnoFormatString { get; set; }
        public int AnnotationRotation { get; set; }
        public ChartGridStyle GridMajor { get; } = new ChartGridStyle();
        public ChartGridStyle GridMinor { get; } = new ChartGridStyle();
        public bool ShouldSerializeFont() => font != null;
        public bool ShouldSerializeForeColor() => !_foreColor.IsEmpty;
    }

    public partial class ValueLabel
    {
        public ValueLabelAppearanceEnum Appearance { get; set; }
        public Color BackColor { get; set; }
        public Color Color { get; set; }
        public bool GridLine { get; set; }
        public int MarkerSize { get; set; } = 5;
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public partial class Style
    {
        private Color _foreColor;
        private bool? _opaque;
        public Color ForeColor { get => _foreColor.IsEmpty ? chart.ForeColor : _foreColor; set => _foreColor = value; }
        public bool Opaque { get => _opaque ?? false; set => _opaque = value; }
        public Color BackColor2 { get; set; }
        public GradientStyleEnum GradientStyle { get; set; }
        public HatchStyleEnum HatchStyle { get; set; } = HatchStyleEnum.None;
        public bool ShouldSerializeForeColor() => !_foreColor.IsEmpty;
        public bool ShouldSerializeOpaque() => _opaque.HasValue;
        public bool ShouldSerializeBackColor() => !BackColor.IsEmpty;
        public bool ShouldSerializeBorder() => Border.BorderStyle != BorderStyleEnum.None || !Border.Color.IsEmpty;
        public bool ShouldSerializeFont() => font != null;
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class Rounding
    {
        public bool All { get; set; }
        public int LeftTop { get; set; }
        public int RightTop { get; set; }
        public int RightBottom { get; set; }
        public int LeftBottom { get; set; }
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public partial class Border
    {
        public Color Color { get; set; }
        public int Thickness { get; set; } = 1;
        public Rounding Rounding { get; } = new Rounding();
        public bool ShouldSerializeBorderStyle() => BorderStyle != BorderStyleEnum.None;
    }

    public class Title
    {
        internal Title(C1Chart chart) { Style = new Style(chart); }
        public bool Visible { get; set; }
        public CompassEnum Compass { get; set; }
        public string Text { get; set; }
        public Style Style { get; }
    }

    public partial class Legend
    {
        public bool Visible { get; set; }
        public CompassEnum Compass { get; set; } = CompassEnum.East;
        public string Text { get; set; }
        public OrientationEnum Orientation { get; set; }
    }

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class View3D
    {
        public int Depth { get; set; }
        public int Elevation { get; set; }
        public int Rotation { get; set; }
    }

    public class PlotArea
    {
        private bool? _opaque;
        public bool Boxed { get; set; }
        public bool Opaque { get => _opaque ?? false; set => _opaque = value; }
        public Color BackColor { get; set; }
        public Color BackColor2 { get; set; }
        public GradientStyleEnum GradientStyle { get; set; }
        public HatchStyleEnum HatchStyle { get; set; } = HatchStyleEnum.None;
        public View3D View3D { get; } = new View3D();
        public bool ShouldSerializeOpaque() => _opaque.HasValue;
        public bool ShouldSerializeBackColor() => !BackColor.IsEmpty;
    }

    public partial class Area
    {
        private Axis _axisY2;
        public Axis AxisY2 => _axisY2 ?? (_axisY2 = new Axis(AxisX.Chart) { Visible = false });
        public bool Inverted { get; set; }
        public PlotArea PlotArea { get; } = new PlotArea();
    }

    /// <summary>The lighting, shadow and edge effects of the "Default" style.</summary>
    public class VisualEffectsStyle
    {
        public float Angle { get; set; }
        public float LightScale { get; set; }
        public float LightSize { get; set; }
        public float LightFocus { get; set; }
        public float LightShift { get; set; }
        public float LightIntensity { get; set; }
        public int LightShape { get; set; }
        public int LightGradient { get; set; }
        public float EdgeWidth { get; set; }
        public bool Enabled { get; set; }
        public bool GroupElements { get; set; }
        public bool Scalable { get; set; }
        public float ScaleEffect { get; set; }
        public int Brightness { get; set; }
        public int Saturation { get; set; }
        public int HueShift { get; set; }
        public bool ShadowSoft { get; set; }
        public float ShadowOffset { get; set; }
        public int ShadowTransparency { get; set; }
        public float EdgeRounding { get; set; }

        internal float[] Values => new float[]
        {
            Angle, LightScale, LightSize, LightFocus, LightShift, LightIntensity, LightShape, LightGradient, EdgeWidth,
            Enabled ? 1 : 0, GroupElements ? 1 : 0, Scalable ? 1 : 0, ScaleEffect, Brightness, Saturation, HueShift,
            ShadowSoft ? 1 : 0, ShadowOffset, ShadowTransparency, EdgeRounding,
        };
    }

    public class VisualEffects
    {
        public VisualEffectsStyle Default { get; } = new VisualEffectsStyle();

        /// <summary>The "Default" style as 20 comma-separated numbers (invariant culture).</summary>
        public string SaveToString() => string.Join(",", Default.Values.Select(v => v.ToString(CultureInfo.InvariantCulture)));
    }
}

namespace C1.Win.C1Chart3D
{
    public enum Chart3DTypeEnum { Surface = 0, Bar = 1, Area = 2, Scatter = 3 }

    [TypeConverter(typeof(ExpandableObjectConverter))] public class Chart3DElevation { public bool IsMeshed { get; set; } public bool IsShaded { get; set; } public bool DropLines { get; set; } }
    [TypeConverter(typeof(ExpandableObjectConverter))] public class Chart3DContour { public bool IsContoured { get; set; } public bool IsZoned { get; set; } public int NumLevels { get; set; } = 10; }

    public class Chart3DGroup
    {
        public Chart3DTypeEnum ChartType { get; set; }
        public Chart3DElevation Elevation { get; } = new Chart3DElevation();
        public Chart3DContour Contour { get; } = new Chart3DContour();
    }

    public class Chart3DContourStyles { public int ColorSet { get; set; } }

    public class Chart3DGroups
    {
        public Chart3DGroup Group0 { get; } = new Chart3DGroup();
        public Chart3DContourStyles ContourStyles { get; } = new Chart3DContourStyles();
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

    public class Chart3DArea { public Chart3DView View { get; } = new Chart3DView(); }

    /// <summary>A 3D chart control: its settings, and a property dialog (drawn as a plain frame).</summary>
    public class C1Chart3D : Control
    {
        public Chart3DGroups ChartGroups { get; } = new Chart3DGroups();
        public Chart3DArea ChartArea { get; } = new Chart3DArea();
        public event EventHandler ChartChanged;

        private void OnChartChanged()
        {
            Invalidate();
            ChartChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Shows three PropertyGrid pages (group, contour styles, view) in the shared stub dialog,
        /// and Cancel reverts and raises ChartChanged through that dialog; the real C1Chart3D opens
        /// its own tabbed property editor instead.
        /// </summary>
        public DialogResult ShowProperties(ref Rectangle bounds)
        {
            var parts = new System.Collections.Generic.List<Tuple<string, object>>
            {
                Tuple.Create("Group", (object)ChartGroups.Group0),
                Tuple.Create("Contour", (object)ChartGroups.ContourStyles),
                Tuple.Create("View", (object)ChartArea.View),
            };
            return C1.Win.C1Chart.PropertyDialog.Show(FindForm(), "3D Chart Properties", parts, OnChartChanged, ref bounds);
        }

        /// <summary>
        /// Paints only a one-pixel frame in the ControlDark system colour; the real C1Chart3D
        /// renders the surface, bar, area or scatter chart of its groups here.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1);
        }
    }
}
