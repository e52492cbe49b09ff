// Stand-in for the outside document layer (C1.Win.C1Document, C1.Win.Interop, C1.Chart): see
// README.md. Written from the report designer's calls; everything draws with GDI+.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;
using System.Xml.Serialization;
using C1.Util.DX;
using C1.Win.Interop;

namespace C1.Win.Interop
{
    /// <summary>A double rectangle.</summary>
    public struct Rect
    {
        public double X, Y, Width, Height;
        public Rect(double x, double y, double width, double height) { X = x; Y = y; Width = width; Height = height; }
        public static readonly Rect Empty = new Rect();
        public double Left => X;
        public double Top => Y;
        public double Right => X + Width;
        public double Bottom => Y + Height;
        public bool IsEmpty => Width <= 0 || Height <= 0;
        public void Inflate(double dx, double dy) { X -= dx; Y -= dy; Width += 2 * dx; Height += 2 * dy; }
        public bool Contains(Rect r) => r.X >= X && r.Right <= Right && r.Y >= Y && r.Bottom <= Bottom;
        public bool IntersectsWith(Rect r) => r.X <= Right && X <= r.Right && r.Y <= Bottom && Y <= r.Bottom;
        public static Rect Intersect(Rect a, Rect b)
        {
            double l = Math.Max(a.X, b.X), t = Math.Max(a.Y, b.Y), r = Math.Min(a.Right, b.Right), bt = Math.Min(a.Bottom, b.Bottom);
            return r < l || bt < t ? Empty : new Rect(l, t, r - l, bt - t);
        }
        public RectangleF ToRectangleF() => new RectangleF((float)X, (float)Y, (float)Width, (float)Height);
    }

    public struct Size
    {
        public double Width, Height;
        public Size(double width, double height) { Width = width; Height = height; }
        public static readonly Size Empty = new Size();
    }

    public struct Thickness
    {
        public double Left, Top, Right, Bottom;
        public Thickness(double left, double top, double right, double bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public static readonly Thickness Empty = new Thickness();
    }

    /// <summary>An affine transform (2x3).</summary>
    public struct Matrix
    {
        public double M11, M12, M21, M22, OffsetX, OffsetY;
        public static Matrix Identity => new Matrix { M11 = 1, M22 = 1 };
        /// <summary>This transform followed by m.</summary>
        public Matrix Multiply(Matrix m) => new Matrix
        {
            M11 = M11 * m.M11 + M12 * m.M21,
            M12 = M11 * m.M12 + M12 * m.M22,
            M21 = M21 * m.M11 + M22 * m.M21,
            M22 = M21 * m.M12 + M22 * m.M22,
            OffsetX = OffsetX * m.M11 + OffsetY * m.M21 + m.OffsetX,
            OffsetY = OffsetX * m.M12 + OffsetY * m.M22 + m.OffsetY,
        };
    }

    public static class C1Colors
    {
        public static readonly Color Transparent = Color.Transparent;
        public static readonly Color Black = Color.Black;
        public static readonly Color Red = Color.Red;
        public static bool IsVisible(Color c) => c.A != 0;
    }
}

namespace C1.Win.FlexReport.Rendering
{
    /// <summary>Float comparisons with a tolerance.</summary>
    public static class FC
    {
        public static bool EQ(double a, double b) => Math.Abs(a - b) < 1e-6;
    }
}

namespace C1.Chart
{
    public enum DataType { Numeric = 0, Date = 1, String = 2 }
}

namespace C1.Win.C1Document
{
    public enum UnitTypeEnum { Twip = 0, Pixels = 1, Pixel = Pixels, Document = 2, Point = 3, Inch = 4 }
    public enum DashStyle { None = -1, Solid = 0, Dash = 1, Dot = 2, DashDot = 3, DashDotDot = 4 }
    public enum AlignHorzEnum { Left = 0, Center = 1, Right = 2, Justify = 3 }
    public enum AlignVertEnum { Top = 0, Center = 1, Bottom = 2, Justify = 3 }
    public enum WritingMode { Default = 0, LeftToRightTopToBottom = 0, TopToBottomRightToLeft = 1 }
    public enum C1FontStyle { Normal = 0, Regular = 0, Italic = 1, Oblique = 2 }
    public enum C1FontWeight { Normal = 400, Bold = 700 }
    public enum C1FontStretch { Normal = 5 }
    [Flags] public enum C1TextDecoration { None = 0, Underline = 1, LineThrough = 2 }
    public enum TextFitMode { None = 0, ShrinkToFit = 1, WordWrap = 2 }
    public enum BarcodeAlign { Left = 0, Center = 1, Right = 2 }

    public interface INamedObject { string Name { get; set; } }
    public interface IOwnedObject { object Owner { get; } }
    public interface ICloneableObject { object Clone(); }
    public interface IC1Background { }
    public interface IC1TextMeasurementContext { }

    /// <summary>A list of named items found by name.</summary>
    public class NamedCollection<T> : List<T> where T : INamedObject, IOwnedObject, ICloneableObject
    {
        public T FindByName(string name) => Find(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>Length conversions; Document units are twips (1440 per inch).</summary>
    public static class Unit
    {
        public static double Convert(double value, UnitTypeEnum from, double dpi)
        {
            switch (from)
            {
                case UnitTypeEnum.Pixels: return value;
                case UnitTypeEnum.Point: return value * dpi / 72d;
                case UnitTypeEnum.Inch: return value * dpi;
                default: return value * dpi / 1440d;
            }
        }
    }

    public abstract class C1Brush : IC1Background
    {
        public abstract object Clone();
        public abstract bool Compare(C1Brush other);
        /// <summary>Takes the settings of a brush of the same kind.</summary>
        public void AssignFrom(C1Brush other)
        {
            if (other != null && other.GetType() == GetType()) FlexReport.Serialization.Definition.Assign(this, other);
        }
        public abstract Brush CreateBrush(RectangleF bounds);
    }

    public class C1SolidBrush : C1Brush
    {
        public C1SolidBrush() { }
        public C1SolidBrush(Color color) { Color = color; }
        public Color Color { get; set; }
        public override object Clone() => new C1SolidBrush(Color);
        public override bool Compare(C1Brush other) => other is C1SolidBrush s && s.Color == Color;
        public override Brush CreateBrush(RectangleF bounds) => new SolidBrush(Color);
        public override string ToString() => Color.Name;
    }

    public class C1GradientBrush : C1Brush
    {
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public override object Clone() => new C1GradientBrush { Color1 = Color1, Color2 = Color2 };
        public override bool Compare(C1Brush other) => other is C1GradientBrush g && g.Color1 == Color1 && g.Color2 == Color2;
        /// <summary>Left to right from Color1 to Color2.</summary>
        public override Brush CreateBrush(RectangleF bounds)
            => bounds.Width <= 0 || bounds.Height <= 0 ? (Brush)new SolidBrush(Color1) : new LinearGradientBrush(bounds, Color1, Color2, 0f);
    }

    /// <summary>One side of a border: width in twips, colour and dash style.</summary>
    public class Line
    {
        public Line() { }
        public Line(double width, Color color, DashStyle style) { Width = width; Color = color; Style = style; }
        public double Width { get; set; }
        public Color Color { get; set; } = Color.Black;
        public DashStyle Style { get; set; } = DashStyle.Solid;
        public double ActualWidth => Style == DashStyle.None ? 0 : Width;
        public void AssignFrom(Line l) { Width = l.Width; Color = l.Color; Style = l.Style; }
        public bool Compare(Line l) => l != null && l.Width == Width && l.Color == Color && l.Style == Style;
    }

    public class CornerRadius
    {
        public double TopLeftX { get; set; }
        public double TopLeftY { get; set; }
        public double TopRightX { get; set; }
        public double TopRightY { get; set; }
        public double BottomLeftX { get; set; }
        public double BottomLeftY { get; set; }
        public double BottomRightX { get; set; }
        public double BottomRightY { get; set; }
        public void AssignFrom(CornerRadius c)
        {
            TopLeftX = c.TopLeftX; TopLeftY = c.TopLeftY; TopRightX = c.TopRightX; TopRightY = c.TopRightY;
            BottomLeftX = c.BottomLeftX; BottomLeftY = c.BottomLeftY; BottomRightX = c.BottomRightX; BottomRightY = c.BottomRightY;
        }
    }

    /// <summary>
    /// Four border sides. Width, Style and Color read the common value of the sides (null when
    /// they differ) and set all four.
    /// </summary>
    public class Border
    {
        public Border() { }
        public Border(double width, Color color, DashStyle style)
        {
            foreach (var l in Sides) { l.Width = width; l.Color = color; l.Style = style; }
        }
        public Line Left { get; set; } = new Line();
        public Line Top { get; set; } = new Line();
        public Line Right { get; set; } = new Line();
        public Line Bottom { get; set; } = new Line();
        public CornerRadius CornerRadius { get; set; } = new CornerRadius();
        private Line[] Sides => new[] { Left, Top, Right, Bottom };
        private T? Common<T>(Func<Line, T> f) where T : struct
        {
            var v = f(Left);
            foreach (var l in Sides) if (!f(l).Equals(v)) return null;
            return v;
        }
        [XmlIgnore] public double? Width { get => Common(l => l.Width); set { foreach (var l in Sides) l.Width = value ?? 0; } }
        [XmlIgnore] public DashStyle? Style { get => Common(l => l.Style); set { foreach (var l in Sides) l.Style = value ?? DashStyle.None; } }
        [XmlIgnore] public Color? Color { get => Common(l => l.Color); set { foreach (var l in Sides) l.Color = value ?? System.Drawing.Color.Black; } }
        public void AssignFrom(Border b)
        {
            if (b == null) return;
            Left.AssignFrom(b.Left); Top.AssignFrom(b.Top); Right.AssignFrom(b.Right); Bottom.AssignFrom(b.Bottom);
            CornerRadius.AssignFrom(b.CornerRadius);
        }
        public bool Compare(Border b) => b != null && Left.Compare(b.Left) && Top.Compare(b.Top) && Right.Compare(b.Right) && Bottom.Compare(b.Bottom);
    }

    /// <summary>A border side resolved to pixels.</summary>
    public struct BorderSide
    {
        public double WidthPx;
        public Color Color;
        public DashStyle Style;
        public static BorderSide Create(Line line, double dpi, UnitTypeEnum unit)
            => new BorderSide { WidthPx = line == null ? 0 : Unit.Convert(line.ActualWidth, UnitTypeEnum.Twip, dpi), Color = line?.Color ?? Color.Empty, Style = line?.Style ?? DashStyle.None };
    }

    public struct CornerRadiusPx
    {
        public double TopLeftX, TopLeftY, TopRightX, TopRightY, BottomLeftX, BottomLeftY, BottomRightX, BottomRightY;
    }

    /// <summary>A border laid out in pixels for drawing.</summary>
    public struct ActualBorder
    {
        public BorderSide Left, Top, Right, Bottom;
        public Rect BoundsPx;
        public CornerRadiusPx CornerRadiusPx;
        public bool RoundTopLeft, RoundTopRight, RoundBottomRight, RoundBottomLeft;
        public GraphicsPath RoundBordersPath;
    }

    public static class Utils
    {
        public static Rect InflateHalfLine(Rect r, double l, double t, double rt, double b) => new Rect(r.X - l / 2, r.Y - t / 2, r.Width + (l + rt) / 2, r.Height + (t + b) / 2);
        public static Rect DeflateHalfLine(Rect r, double l, double t, double rt, double b) => new Rect(r.X + l / 2, r.Y + t / 2, Math.Max(0, r.Width - (l + rt) / 2), Math.Max(0, r.Height - (t + b) / 2));

        /// <summary>Formats a value with a report format string ("" leaves it as is).</summary>
        public static string FormatValueC1Report(string format, CultureInfo culture, object value)
        {
            if (value == null) return string.Empty;
            if (!string.IsNullOrEmpty(format) && value is IFormattable f)
            {
                try { return f.ToString(format, culture); } catch (FormatException) { }
            }
            return Convert.ToString(value, culture);
        }

        public static string BarCodeEnumToCodeType(C1.Win.FlexReport.BarCodeEnum code) => code.ToString();
    }

    /// <summary>A font description for a text run.</summary>
    public struct C1TextFormat
    {
        public string FontName { get; set; }
        public double FontSize { get; set; }
        public C1FontStyle FontStyle { get; set; }
        public C1FontWeight FontWeight { get; set; }
        public C1FontStretch FontStretch { get; set; }
        public C1TextDecoration TextDecoration { get; set; }
        public CultureInfo Culture { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public C1Brush Brush { get; set; }

        internal Font CreateFont()
        {
            var st = System.Drawing.FontStyle.Regular;
            if (FontWeight >= C1FontWeight.Bold) st |= System.Drawing.FontStyle.Bold;
            if (FontStyle != C1FontStyle.Normal) st |= System.Drawing.FontStyle.Italic;
            if ((TextDecoration & C1TextDecoration.Underline) != 0) st |= System.Drawing.FontStyle.Underline;
            if ((TextDecoration & C1TextDecoration.LineThrough) != 0) st |= System.Drawing.FontStyle.Strikeout;
            return new Font(string.IsNullOrEmpty(FontName) ? "Arial" : FontName, (float)(FontSize > 0 ? FontSize : 10), st, GraphicsUnit.Point);
        }
    }

    /// <summary>Runs of text laid out in a box and drawn with GDI+.</summary>
    public class C1TextLayout
    {
        private readonly List<KeyValuePair<string, C1TextFormat>> _runs = new List<KeyValuePair<string, C1TextFormat>>();
        public bool GdiCompatible { get; set; }
        public AlignHorzEnum TextAlign { get; set; }
        public AlignVertEnum LinesAlign { get; set; }
        public WritingMode WritingMode { get; set; }
        public bool WordWrap { get; set; } = true;
        public bool RightToLeft { get; set; }
        public double MaxWidth { get; set; } = double.PositiveInfinity;
        public double MaxHeight { get; set; } = double.PositiveInfinity;
        public double LineSpacing { get; set; } = 1;
        public float TextAngle { get; set; }
        public TextFitMode TextFitMode { get; set; }

        public void Clear() { _runs.Clear(); }

        public void Init(bool gdiCompatible, bool rtl, bool wordWrap, double lineSpacing, float textAngle)
        {
            Clear();
            GdiCompatible = gdiCompatible; RightToLeft = rtl; WordWrap = wordWrap; LineSpacing = lineSpacing / 100d; TextAngle = textAngle;
            TextAlign = AlignHorzEnum.Left; LinesAlign = AlignVertEnum.Top;
        }

        public void AddText(string text, C1TextFormat format) { _runs.Add(new KeyValuePair<string, C1TextFormat>(text ?? string.Empty, format)); }

        /// <summary>Draws the runs one after another, wrapping at MaxWidth, aligned in the box.</summary>
        public void MeasureAndDraw(Util.C1DXGraphics g, double x, double y)
        {
            var gr = g.Graphics;
            if (gr == null || _runs.Count == 0) return;
            float w = double.IsInfinity(MaxWidth) ? 10000f : (float)MaxWidth;
            float h = double.IsInfinity(MaxHeight) ? 10000f : (float)MaxHeight;
            var sf = new StringFormat(StringFormat.GenericTypographic);
            if (!WordWrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
            if (RightToLeft) sf.FormatFlags |= StringFormatFlags.DirectionRightToLeft;
            sf.Alignment = TextAlign == AlignHorzEnum.Center ? StringAlignment.Center : TextAlign == AlignHorzEnum.Right ? StringAlignment.Far : StringAlignment.Near;
            // The runs are measured together to place the block vertically.
            float total = 0;
            var heights = new List<float>();
            foreach (var run in _runs)
                using (var f = run.Value.CreateFont())
                {
                    var s = gr.MeasureString(run.Key, f, (int)Math.Max(1, w), sf);
                    heights.Add(s.Height);
                    total += s.Height;
                }
            float top = (float)y;
            if (LinesAlign == AlignVertEnum.Center) top += (h - total) / 2;
            else if (LinesAlign == AlignVertEnum.Bottom) top += h - total;
            for (int i = 0; i < _runs.Count; i++)
            {
                var fmt = _runs[i].Value;
                var rc = new RectangleF((float)x, top, w, heights[i]);
                using (var f = fmt.CreateFont())
                {
                    if (fmt.Brush != null) using (var bb = fmt.Brush.CreateBrush(rc)) gr.FillRectangle(bb, rc);
                    using (var b = new SolidBrush(fmt.ForeColor.IsEmpty ? Color.Black : fmt.ForeColor))
                        gr.DrawString(_runs[i].Key, f, b, rc, sf);
                }
                top += heights[i];
            }
        }
    }

    public class C1Image
    {
        public C1Image(Image image) { Image = image; }
        public Image Image { get; }
    }

    /// <summary>How an image is placed in its box.</summary>
    public class ImageAlign
    {
        public bool Stretch;
        public bool KeepAspect;
        public bool Tile;
        public AlignHorzEnum Horz;
        public AlignVertEnum Vert;
        public static readonly ImageAlign StretchImage = new ImageAlign { Stretch = true };
    }
}

namespace C1.Win.C1Document.Util
{
    /// <summary>
    /// Document graphics over a device context: brushes, borders, images, rich text and text
    /// layouts, all drawn with GDI+.
    /// </summary>
    public class C1DXGraphics : IC1TextMeasurementContext, IDisposable
    {
        private readonly global::C1.Util.DX.Direct2D.DeviceContext _dc;
        private C1TextLayout _layout;

        /// <summary>
        /// Only the device context is kept; the Direct2D device, the Direct2D, imaging and
        /// DirectWrite factories are ignored. All drawing in this stub goes through the context's
        /// GDI+ Graphics, unlike the library's C1DXGraphics, which renders through Direct2D and
        /// DirectWrite.
        /// </summary>
        public C1DXGraphics(global::C1.Util.DX.Direct2D.DeviceContext dc, global::C1.Util.DX.Direct2D.Device device, global::C1.Util.DX.Direct2D.Factory1 factory, global::C1.Util.DX.WIC.ImagingFactory2 wic, global::C1.Util.DX.DirectWrite.Factory dw)
        {
            _dc = dc;
        }

        internal Graphics Graphics => _dc.Graphics;
        public bool GdiCompatibleContext { get; set; }
        /// <summary>
        /// DPI is fixed at 96 in this stub for both axes, whatever the device context. The
        /// library's class follows the DPI of the context it draws on, so pixel conversions through
        /// ToPixelsX differ on high-DPI targets.
        /// </summary>
        public float DpiX => 96f;
        public float DpiY => 96f;
        public C1TextLayout TextLayout => _layout ?? (_layout = new C1TextLayout());

        /// <summary>The transform on top of the device context's own.</summary>
        public Interop.Matrix Transform
        {
            get
            {
                var e = Graphics.Transform.Elements;
                return new Interop.Matrix { M11 = e[0], M12 = e[1], M21 = e[2], M22 = e[3], OffsetX = e[4], OffsetY = e[5] };
            }
            set { Graphics.Transform = new System.Drawing.Drawing2D.Matrix((float)value.M11, (float)value.M12, (float)value.M21, (float)value.M22, (float)value.OffsetX, (float)value.OffsetY); }
        }

        public double ToPixelsX(double value, UnitTypeEnum unit) => Unit.Convert(value, unit, DpiX);

        private sealed class ClipScope : IDisposable
        {
            private readonly Graphics _g; private readonly Region _old;
            public ClipScope(Graphics g, Region old) { _g = g; _old = old; }
            public void Dispose() { if (_old != null) _g.Clip = _old; }
        }

        public IDisposable SetClip(Rect? rect)
        {
            if (rect == null) return new ClipScope(Graphics, null);
            var old = Graphics.Clip;
            Graphics.IntersectClip(rect.Value.ToRectangleF());
            return new ClipScope(Graphics, old);
        }

        public IDisposable SetClip(Rect rect) => SetClip((Rect?)rect);

        public IDisposable SetClip(GraphicsPath path)
        {
            if (path == null) return new ClipScope(Graphics, null);
            var old = Graphics.Clip;
            Graphics.SetClip(path, CombineMode.Intersect);
            return new ClipScope(Graphics, old);
        }

        public GraphicsPath CreateRoundBordersPath(ActualBorder b)
        {
            var r = b.BoundsPx.ToRectangleF();
            var c = b.CornerRadiusPx;
            var p = new GraphicsPath();
            Action<bool, double, double, float, float, float> corner = (round, rx, ry, x, y, start) =>
            {
                if (round) p.AddArc(x, y, (float)(2 * rx), (float)(2 * ry), start, 90);
                else p.AddLine(x, y, x, y);
            };
            corner(b.RoundTopLeft, c.TopLeftX, c.TopLeftY, r.Left, r.Top, 180);
            corner(b.RoundTopRight, c.TopRightX, c.TopRightY, r.Right - (float)(2 * c.TopRightX), r.Top, 270);
            corner(b.RoundBottomRight, c.BottomRightX, c.BottomRightY, r.Right - (float)(2 * c.BottomRightX), r.Bottom - (float)(2 * c.BottomRightY), 0);
            corner(b.RoundBottomLeft, c.BottomLeftX, c.BottomLeftY, r.Left, r.Bottom - (float)(2 * c.BottomLeftY), 90);
            p.CloseFigure();
            return p;
        }

        public void DrawBackground(Rect bounds, Rect? clip, IC1Background background)
        {
            var brush = background as C1Brush;
            if (brush == null || bounds.IsEmpty) return;
            var rc = bounds.ToRectangleF();
            using (var b = brush.CreateBrush(rc)) Graphics.FillRectangle(b, rc);
        }

        private static System.Drawing.Drawing2D.DashStyle ToGdi(DashStyle s)
            => s == DashStyle.Dash ? System.Drawing.Drawing2D.DashStyle.Dash : s == DashStyle.Dot ? System.Drawing.Drawing2D.DashStyle.Dot
            : s == DashStyle.DashDot ? System.Drawing.Drawing2D.DashStyle.DashDot : s == DashStyle.DashDotDot ? System.Drawing.Drawing2D.DashStyle.DashDotDot : System.Drawing.Drawing2D.DashStyle.Solid;

        private void Side(BorderSide s, double x0, double y0, double x1, double y1)
        {
            if (s.WidthPx <= 0 || s.Style == DashStyle.None) return;
            using (var pen = new Pen(s.Color, (float)s.WidthPx) { DashStyle = ToGdi(s.Style) })
                Graphics.DrawLine(pen, (float)x0, (float)y0, (float)x1, (float)y1);
        }

        public void DrawBorders(ActualBorder b)
        {
            var r = b.BoundsPx;
            if (b.RoundBordersPath != null)
            {
                if (b.Left.WidthPx > 0 && b.Left.Style != DashStyle.None)
                    using (var pen = new Pen(b.Left.Color, (float)b.Left.WidthPx) { DashStyle = ToGdi(b.Left.Style) })
                        Graphics.DrawPath(pen, b.RoundBordersPath);
                return;
            }
            Side(b.Top, r.Left, r.Top, r.Right, r.Top);
            Side(b.Right, r.Right, r.Top, r.Right, r.Bottom);
            Side(b.Bottom, r.Left, r.Bottom, r.Right, r.Bottom);
            Side(b.Left, r.Left, r.Top, r.Left, r.Bottom);
        }

        /// <summary>Draws the image into dest as align says (stretched, scaled or clipped).</summary>
        public void DrawImage(C1Image image, Rect dest, Rect clip, ImageAlign align)
        {
            var img = image?.Image;
            if (img == null || dest.IsEmpty) return;
            var d = dest.ToRectangleF();
            RectangleF target;
            if (align == null || align.Stretch) target = d;
            else
            {
                float w = img.Width, h = img.Height;
                if (align.KeepAspect)
                {
                    float k = Math.Min(d.Width / w, d.Height / h);
                    w *= k; h *= k;
                }
                float x = align.Horz == AlignHorzEnum.Center ? d.X + (d.Width - w) / 2 : align.Horz == AlignHorzEnum.Right ? d.Right - w : d.X;
                float y = align.Vert == AlignVertEnum.Center ? d.Y + (d.Height - h) / 2 : align.Vert == AlignVertEnum.Bottom ? d.Bottom - h : d.Y;
                target = new RectangleF(x, y, w, h);
            }
            using (SetClip(clip)) Graphics.DrawImage(img, target);
        }

        /// <summary>Draws rich text by rendering it through a RichTextBox into a bitmap.</summary>
        public void DrawRtf(Graphics measure, string rtf, int start, int end, Rect bounds, bool detectUrls, Color backColor)
        {
            if (string.IsNullOrEmpty(rtf) || bounds.IsEmpty) return;
            using (var rtb = new RichTextBox { BorderStyle = BorderStyle.None, DetectUrls = detectUrls, Width = (int)Math.Ceiling(bounds.Width), Height = (int)Math.Ceiling(bounds.Height) })
            {
                try { rtb.Rtf = rtf; } catch (ArgumentException) { rtb.Text = rtf; }
                rtb.BackColor = backColor.A == 0 ? Color.White : backColor;
                using (var bmp = new Bitmap(Math.Max(1, rtb.Width), Math.Max(1, rtb.Height)))
                {
                    rtb.DrawToBitmap(bmp, new Rectangle(0, 0, bmp.Width, bmp.Height));
                    Graphics.DrawImage(bmp, (float)bounds.X, (float)bounds.Y);
                }
            }
        }

        public void Dispose() { }
    }
}
