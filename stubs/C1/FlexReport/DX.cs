// Stand-in for the outside drawing layer (C1.Util.DX, Direct2D, DirectWrite, WIC): see README.md.
// Written from the report designer's calls. Nothing is rendered by Direct2D here: the control is a
// plain Windows Forms control and the device context draws with GDI+ on it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using D2 = C1.Util.DX.Direct2D;

namespace C1.Util.DX
{
    /// <summary>A float rectangle in DIPs, kept as its four edges (so the infinite one has edges too).</summary>
    public struct RectF
    {
        public float Left, Top, Right, Bottom;
        public RectF(float x, float y, float width, float height) { Left = x; Top = y; Right = x + width; Bottom = y + height; }
        public RectF(float width, float height) : this(0, 0, width, height) { }
        public static readonly RectF Empty = new RectF();
        public static readonly RectF Infinite = FromLTRB(float.NegativeInfinity, float.NegativeInfinity, float.PositiveInfinity, float.PositiveInfinity);
        public static RectF FromLTRB(float l, float t, float r, float b) => new RectF { Left = l, Top = t, Right = r, Bottom = b };
        public float X { get => Left; set { Right += value - Left; Left = value; } }
        public float Y { get => Top; set { Bottom += value - Top; Top = value; } }
        public float Width { get => Right - Left; set => Right = Left + value; }
        public float Height { get => Bottom - Top; set => Bottom = Top + value; }
        public Point2F Location => new Point2F(X, Y);
        public Point2F Center => new Point2F(X + Width / 2, Y + Height / 2);
        public bool IsEmpty => Width <= 0 || Height <= 0;
        public void Inflate(float dx, float dy) { Left -= dx; Top -= dy; Right += dx; Bottom += dy; }
        public void Offset(float dx, float dy) { Left += dx; Top += dy; Right += dx; Bottom += dy; }
        public bool Contains(float x, float y) => x >= X && x < Right && y >= Y && y < Bottom;
        public bool IntersectsWith(RectF r) => r.X < Right && X < r.Right && r.Y < Bottom && Y < r.Bottom;
        /// <summary>Intersects this rectangle with r; no overlap leaves an empty size.</summary>
        public void IntersectFast(ref RectF r)
        {
            float l = Math.Max(X, r.X), t = Math.Max(Y, r.Y), rr = Math.Min(Right, r.Right), b = Math.Min(Bottom, r.Bottom);
            this = new RectF(l, t, Math.Max(0, rr - l), Math.Max(0, b - t));
        }
        public static RectF Union(RectF a, RectF b)
        {
            if (a.IsEmpty) return b;
            if (b.IsEmpty) return a;
            return FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.Right, b.Right), Math.Max(a.Bottom, b.Bottom));
        }
        public RectI Round() => new RectI((int)Math.Round(X), (int)Math.Round(Y), (int)Math.Round(Width), (int)Math.Round(Height));
        public RectI ToRect() => Round();
        public RectangleF ToRectangleF() => new RectangleF(X, Y, Width, Height);
    }

    /// <summary>An integer rectangle (the control's content area).</summary>
    public struct RectI
    {
        public int X, Y, Width, Height;
        public RectI(int x, int y, int width, int height) { X = x; Y = y; Width = width; Height = height; }
        public int Left => X;
        public int Top => Y;
        public int Right => X + Width;
        public int Bottom => Y + Height;
        public bool Contains(int x, int y) => x >= X && x < Right && y >= Y && y < Bottom;
        public bool Contains(float x, float y) => x >= X && x < Right && y >= Y && y < Bottom;
        public bool Contains(RectI r) => r.X >= X && r.Right <= Right && r.Y >= Y && r.Bottom <= Bottom;
        public RectF ToRectF() => new RectF(X, Y, Width, Height);
        public Rectangle ToRectangle() => new Rectangle(X, Y, Width, Height);
        public static bool operator ==(RectI a, RectI b) => a.X == b.X && a.Y == b.Y && a.Width == b.Width && a.Height == b.Height;
        public static bool operator !=(RectI a, RectI b) => !(a == b);
        public override bool Equals(object o) => o is RectI r && r == this;
        public override int GetHashCode() => X ^ (Y << 8) ^ (Width << 16) ^ (Height << 24);
    }

    public struct Point2F
    {
        public float X, Y;
        public Point2F(float x, float y) { X = x; Y = y; }
        public static readonly Point2F Empty = new Point2F();
        public void Scale(float f) { X *= f; Y *= f; }
        public static bool operator ==(Point2F a, Point2F b) => a.X == b.X && a.Y == b.Y;
        public static bool operator !=(Point2F a, Point2F b) => !(a == b);
        public override bool Equals(object o) => o is Point2F p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ Y.GetHashCode();
    }

    public struct SizeF
    {
        public float Width, Height;
        public SizeF(float width, float height) { Width = width; Height = height; }
    }

    /// <summary>A colour with float channels 0..1.</summary>
    public struct ColorF
    {
        public float R, G, B, A;
        public ColorF(float r, float g, float b, float a = 1f) { R = r; G = g; B = b; A = a; }
        /// <summary>From 0xAARRGGBB.</summary>
        public ColorF(uint argb) : this(((argb >> 16) & 255) / 255f, ((argb >> 8) & 255) / 255f, (argb & 255) / 255f, (argb >> 24) / 255f) { }
        public static ColorF FromColor(Color c) => new ColorF(c.R / 255f, c.G / 255f, c.B / 255f, c.A / 255f);
        public Color ToColor()
        {
            Func<float, int> b = v => Math.Max(0, Math.Min(255, (int)Math.Round(v * 255)));
            return Color.FromArgb(b(A), b(R), b(G), b(B));
        }
        public static readonly ColorF Black = new ColorF(0, 0, 0);
        public static readonly ColorF White = new ColorF(1, 1, 1);
        public static readonly ColorF DimGray = FromColor(Color.DimGray);
    }

    public struct Matrix3x2
    {
        public float M11, M12, M21, M22, M31, M32;
        public Matrix3x2(float m11, float m12, float m21, float m22, float m31, float m32) { M11 = m11; M12 = m12; M21 = m21; M22 = m22; M31 = m31; M32 = m32; }
        public static readonly Matrix3x2 Identity = new Matrix3x2(1, 0, 0, 1, 0, 0);
        public Matrix ToMatrix() => new Matrix(M11, M12, M21, M22, M31, M32);
    }

    public static class DXUtil
    {
        public static void Dispose<T>(ref T obj) where T : class, IDisposable
        {
            obj?.Dispose();
            obj = null;
        }
    }

    /// <summary>
    /// A control that paints through a device context. ContentRect is the client area less the
    /// Padding; derived classes draw in DrawContent and are told when the content area changes.
    /// </summary>
    public class DxControlBase : Control
    {
        private readonly bool _constructed;
        private bool _resources;
        private bool _rtDirty;
        private RectI _contentRect;

        public DxControlBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            D2DFactory = new D2.Factory1();
            D2DDevice = new D2.Device();
            DWFactory = new DirectWrite.Factory();
            WICImagingFactory2 = new WIC.ImagingFactory2();
            D2DDeviceContext = new D2.DeviceContext();
            _contentRect = ComputeContentRect();
            _constructed = true;
        }

        protected D2.Factory D2DFactory { get; }
        protected D2.Device D2DDevice { get; }
        protected DirectWrite.Factory DWFactory { get; }
        protected WIC.ImagingFactory2 WICImagingFactory2 { get; }
        protected D2.DeviceContext D2DDeviceContext { get; }

        public RectI ContentRect => _contentRect;

        protected virtual ColorF ControlBackColor => ColorF.FromColor(SystemColors.Control);

        /// <summary>Marks the surface for a repaint.</summary>
        public void InvalidateRT(bool all)
        {
            if (_rtDirty) return;
            _rtDirty = true;
            Invalidate();
        }

        protected virtual void CreateDeviceResources() { _resources = true; }
        protected virtual void DiscardDeviceResources() { _resources = false; }
        protected virtual void ContentRectChanged() { }
        protected virtual void OnContentRectChanged(EventArgs e) { }
        protected virtual void PrepareContentForRender() { }
        protected virtual bool DrawContent(D2.DeviceContext dc) { return false; }

        private RectI ComputeContentRect()
        {
            var c = ClientRectangle;
            var p = Padding;
            return new RectI(c.X + p.Left, c.Y + p.Top, Math.Max(0, c.Width - p.Horizontal), Math.Max(0, c.Height - p.Vertical));
        }

        private void UpdateContentRect()
        {
            var r = ComputeContentRect();
            if (r == _contentRect) return;
            _contentRect = r;
            if (!_constructed) return;
            ContentRectChanged();
            OnContentRectChanged(EventArgs.Empty);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            UpdateContentRect();
            base.OnSizeChanged(e);
        }

        protected override void OnPaddingChanged(EventArgs e)
        {
            base.OnPaddingChanged(e);
            UpdateContentRect();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            _rtDirty = false;
            if (!_resources) CreateDeviceResources();
            PrepareContentForRender();
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            D2DDeviceContext.Begin(e.Graphics);
            try
            {
                D2DDeviceContext.Clear(ControlBackColor);
                DrawContent(D2DDeviceContext);
            }
            finally
            {
                D2DDeviceContext.End();
            }
            base.OnPaint(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _resources) DiscardDeviceResources();
            base.Dispose(disposing);
        }
    }
}

namespace C1.Util.DX.Direct2D
{
    public enum AntialiasMode { PerPrimitive = 0, Aliased = 1 }
    public enum BitmapInterpolationMode { NearestNeighbor = 0, Linear = 1 }
    public enum LineJoin { Miter = 0, Bevel = 1, Round = 2, MiterOrBevel = 3 }
    public enum CapStyle { Flat = 0, Square = 1, Round = 2, Triangle = 3 }
    public enum DashStyle { Solid = 0, Dash = 1, Dot = 2, DashDot = 3, DashDotDot = 4, Custom = 5 }

    public class Factory : IDisposable { public void Dispose() { } }
    public class Factory1 : Factory { }
    public class Device : IDisposable { public void Dispose() { } }

    public struct StrokeStyleProperties
    {
        public LineJoin LineJoin;
        public float MiterLimit;
        public CapStyle DashCap;
        public DashStyle DashStyle;
    }

    /// <summary>Dash pattern for lines, in units of the stroke width.</summary>
    public class StrokeStyle : IDisposable
    {
        public StrokeStyleProperties Properties;
        public float[] Dashes;
        /// <summary>
        /// The join, miter limit, cap and dash style in props are ignored in this stub: MakePen
        /// takes only the dash array, unlike Direct2D, whose stroke style applies all of them.
        /// </summary>
        public static StrokeStyle Create(Factory factory, ref StrokeStyleProperties props, float[] dashes)
            => new StrokeStyle { Properties = props, Dashes = dashes };
        public void Dispose() { }
    }

    public abstract class Brush : IDisposable
    {
        public float Opacity = 1f;
        public void SetOpacity(float opacity) { Opacity = opacity; }
        internal abstract System.Drawing.Brush ToGdi();
        public virtual void Dispose() { }
    }

    public class SolidColorBrush : Brush
    {
        public ColorF Color;
        public static SolidColorBrush Create(RenderTarget rt, ColorF color) => new SolidColorBrush { Color = color };
        public void SetColor(ColorF color) { Color = color; }
        internal Color GdiColor { get { var c = Color; c.A *= Opacity; return c.ToColor(); } }
        internal override System.Drawing.Brush ToGdi() => new SolidBrush(GdiColor);
    }

    /// <summary>A bitmap held as a GDI+ image.</summary>
    public class Bitmap : IDisposable
    {
        public System.Drawing.Bitmap Image;
        public void Dispose() { Image?.Dispose(); Image = null; }
    }

    public class RenderTarget
    {
        public Bitmap CreateBitmapFromWicBitmap(WIC.BitmapSource source, object props)
            => new Bitmap { Image = new System.Drawing.Bitmap(source.Image) };
    }

    /// <summary>
    /// Draws on the Graphics of the current paint. Transform and axis-aligned clips follow the
    /// Direct2D model: clips are pushed and popped, the transform is set independently.
    /// </summary>
    public class DeviceContext : RenderTarget
    {
        private Graphics _g;
        private readonly Stack<Region> _clips = new Stack<Region>();
        private Matrix3x2 _transform = Matrix3x2.Identity;

        public Graphics Graphics => _g;

        internal void Begin(Graphics g) { _g = g; _clips.Clear(); Transform = Matrix3x2.Identity; }
        internal void End() { _g = null; }

        public Matrix3x2 Transform
        {
            get => _transform;
            set { _transform = value; if (_g != null) _g.Transform = value.ToMatrix(); }
        }

        public void SetTransform(ref Matrix3x2 m) { Transform = m; }

        /// <summary>
        /// The antialias mode is ignored in this stub and the clip edges are never antialiased,
        /// unlike Direct2D, where PerPrimitive antialiases them.
        /// </summary>
        public void PushAxisAlignedClip(RectF rect, AntialiasMode mode)
        {
            var pts = new[] { new PointF(rect.Left, rect.Top), new PointF(rect.Right, rect.Bottom) };
            _g.Transform.TransformPoints(pts);
            var dev = RectangleF.FromLTRB(Math.Min(pts[0].X, pts[1].X), Math.Min(pts[0].Y, pts[1].Y), Math.Max(pts[0].X, pts[1].X), Math.Max(pts[0].Y, pts[1].Y));
            _g.ResetTransform();
            _clips.Push(_g.Clip);
            _g.IntersectClip(dev);
            _g.Transform = _transform.ToMatrix();
        }

        public void PopAxisAlignedClip()
        {
            _g.ResetTransform();
            _g.Clip = _clips.Pop();
            _g.Transform = _transform.ToMatrix();
        }

        /// <summary>
        /// In this stub the colour is painted with FillRectangle, so a translucent colour blends
        /// over what is already drawn, unlike Direct2D's Clear, which replaces the pixels.
        /// </summary>
        public void Clear(ColorF color)
        {
            var t = _g.Transform;
            _g.ResetTransform();
            using (var b = new SolidBrush(color.ToColor()))
                _g.FillRectangle(b, _g.VisibleClipBounds);
            _g.Transform = t;
        }

        private static Pen MakePen(Brush brush, float width, StrokeStyle style)
        {
            Pen pen;
            if (brush is SolidColorBrush sb) pen = new Pen(sb.GdiColor, width);
            else using (var b = brush.ToGdi()) pen = new Pen(b, width);
            if (style != null && style.Dashes != null && style.Dashes.Length > 0)
                pen.DashPattern = style.Dashes;
            return pen;
        }

        public void DrawLine(Point2F p0, Point2F p1, Brush brush, float width = 1f, StrokeStyle style = null)
        {
            using (var pen = MakePen(brush, width, style))
                _g.DrawLine(pen, p0.X, p0.Y, p1.X, p1.Y);
        }

        public void DrawRectangle(RectF rect, Brush brush, float width = 1f, StrokeStyle style = null)
        {
            using (var pen = MakePen(brush, width, style))
                _g.DrawRectangle(pen, Math.Min(rect.X, rect.Right), Math.Min(rect.Y, rect.Bottom), Math.Abs(rect.Width), Math.Abs(rect.Height));
        }

        public void FillRectangle(RectF rect, Brush brush)
        {
            using (var b = brush.ToGdi())
                _g.FillRectangle(b, Math.Min(rect.X, rect.Right), Math.Min(rect.Y, rect.Bottom), Math.Abs(rect.Width), Math.Abs(rect.Height));
        }

        public void DrawBitmap(Bitmap bitmap, RectF dest, float opacity, BitmapInterpolationMode mode)
        {
            if (bitmap?.Image == null) return;
            _g.InterpolationMode = mode == BitmapInterpolationMode.Linear ? InterpolationMode.Bilinear : InterpolationMode.NearestNeighbor;
            using (var ia = new System.Drawing.Imaging.ImageAttributes())
            {
                ia.SetColorMatrix(new System.Drawing.Imaging.ColorMatrix { Matrix33 = opacity });
                // The destination is rounded to whole pixels in this stub, unlike Direct2D, which
                // draws the bitmap into the fractional rectangle.
                var d = Rectangle.Round(dest.ToRectangleF());
                _g.DrawImage(bitmap.Image, d, 0, 0, bitmap.Image.Width, bitmap.Image.Height, GraphicsUnit.Pixel, ia);
            }
        }

        public void DrawTextLayout(Point2F origin, DirectWrite.TextLayout layout, Brush brush)
        {
            using (var b = brush.ToGdi())
                layout.Draw(_g, origin, b);
        }
    }
}

namespace C1.Util.DX.DirectWrite
{
    public enum FontWeight { Thin = 100, Light = 300, Normal = 400, DemiBold = 600, Bold = 700 }
    public enum FontStyle { Normal = 0, Oblique = 1, Italic = 2 }
    public enum FontStretch { Undefined = 0, UltraCondensed = 1, Condensed = 3, Normal = 5, Expanded = 7 }
    public enum TextAlignment { Leading = 0, Trailing = 1, Center = 2, Justified = 3 }

    public class Factory : IDisposable { public void Dispose() { } }

    public struct TextMetrics
    {
        public float Left, Top, Width, Height;
    }

    /// <summary>Font description; sizes are in DIPs (pixels at 96 dpi).</summary>
    public class TextFormat : IDisposable
    {
        public string FamilyName;
        public FontWeight Weight;
        public FontStyle Style;
        public float Size;
        public string Locale;

        public static TextFormat Create(Factory f, string family, object collection, FontWeight weight, FontStyle style, FontStretch stretch, float size, string locale)
            => new TextFormat { FamilyName = family, Weight = weight, Style = style, Size = size, Locale = locale };

        /// <summary>
        /// Weight is reduced to regular or bold, from DemiBold up. Oblique becomes italic, and the
        /// stretch is not kept. This is unlike DirectWrite, which keeps each weight, style and
        /// stretch.
        /// </summary>
        internal Font CreateFont()
        {
            var st = System.Drawing.FontStyle.Regular;
            if (Weight >= FontWeight.DemiBold) st |= System.Drawing.FontStyle.Bold;
            if (Style != FontStyle.Normal) st |= System.Drawing.FontStyle.Italic;
            return new Font(FamilyName, Math.Max(1f, Size), st, GraphicsUnit.Pixel);
        }

        public void Dispose() { }
    }

    public class TextLayout : IDisposable
    {
        protected string Text;
        protected TextFormat Format;
        protected float MaxWidth, MaxHeight;
        protected TextAlignment Alignment;

        /// <summary>
        /// MaxWidth, MaxHeight and the alignment are stored, but neither GetMetrics nor Draw uses
        /// them, so text never wraps or aligns in this stub. This is unlike DirectWrite, which
        /// wraps within the maximum width and aligns the lines.
        /// </summary>
        public void SetMaxWidth(float w) { MaxWidth = w; }
        public void SetMaxHeight(float h) { MaxHeight = h; }
        public void SetTextAlignment(TextAlignment a) { Alignment = a; }

        public void GetMetrics(out TextMetrics tm)
        {
            using (var bmp = new System.Drawing.Bitmap(1, 1))
            using (var g = Graphics.FromImage(bmp))
            using (var font = Format.CreateFont())
            {
                var s = g.MeasureString(Text ?? string.Empty, font);
                tm = new TextMetrics { Width = s.Width, Height = s.Height };
            }
        }

        internal void Draw(Graphics g, Point2F origin, System.Drawing.Brush brush)
        {
            using (var font = Format.CreateFont())
                g.DrawString(Text ?? string.Empty, font, brush, origin.X, origin.Y);
        }

        public void Dispose() { }
    }

    public class TextLayout1 : TextLayout
    {
        public static TextLayout1 Create(Factory f, string text, TextFormat format, float maxWidth, float maxHeight)
            => new TextLayout1 { Text = text, Format = format, MaxWidth = maxWidth, MaxHeight = maxHeight };
    }
}

namespace C1.Util.DX.WIC
{
    public enum DecodeOptions { CacheOnDemand = 0, CacheOnLoad = 1 }
    public enum BitmapDitherType { None = 0 }
    public enum BitmapPaletteType { Custom = 0 }

    public static class ContainerFormatGuids
    {
        public static readonly Guid Png = new Guid("1b7cfaf4-713f-473c-bbcd-6137425faeaf");
    }

    public static class PixelFormat
    {
        public static readonly Guid Format32bppPBGRA = new Guid("6fddc324-4e03-4bfe-b185-3d77768dc910");
    }

    public class ImagingFactory : IDisposable { public void Dispose() { } }
    public class ImagingFactory2 : ImagingFactory { }

    /// <summary>An image source holding a GDI+ bitmap.</summary>
    public class BitmapSource : IDisposable
    {
        public System.Drawing.Bitmap Image;
        public virtual void Dispose() { }
    }

    public class BitmapFrameDecode : BitmapSource { }

    /// <summary>Decodes a stream into frames (a plain image gives one frame).</summary>
    public class BitmapDecoder : IDisposable
    {
        private System.Drawing.Bitmap _image;
        public static BitmapDecoder Create(ImagingFactory f, Stream stream, Guid containerFormat, DecodeOptions options)
        {
            var ms = new MemoryStream();
            stream.CopyTo(ms);
            return new BitmapDecoder { _image = new System.Drawing.Bitmap(ms) };
        }
        /// <summary>
        /// The index is ignored in this stub: every call gives a frame holding the same image,
        /// unlike WIC, which fails for an index past the frame count.
        /// </summary>
        public BitmapFrameDecode GetFrame(int index) => new BitmapFrameDecode { Image = _image };
        public void Dispose() { }
    }

    public class FormatConverter : BitmapSource
    {
        public static FormatConverter Create(ImagingFactory f) => new FormatConverter();
        /// <summary>
        /// The target pixel format, dither, palette and alpha threshold are ignored in this stub:
        /// the image is only copied into a new GDI+ bitmap, unlike WIC, which converts it to the
        /// given format.
        /// </summary>
        public void Initialize(BitmapSource source, Guid format, BitmapDitherType dither, object palette, double alphaThreshold, BitmapPaletteType paletteType)
        {
            Image = new System.Drawing.Bitmap(source.Image);
        }
        public override void Dispose() { Image?.Dispose(); Image = null; }
    }
}
