// Stand-in for the outside UI library (C1.Win.C1Chart): see README.md. Drawing of the chart, plain GDI+.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Linq;

namespace C1.Win.C1Chart
{
    public partial class C1Chart
    {
        /// <summary>
        /// Draws every chart as grouped bars, using only the first chart group, with axes, data
        /// labels and a legend in plain GDI+. In this stub the chart type is not consulted, unlike
        /// C1Chart, which draws each of its chart groups in that group's own chart type.
        /// </summary>
        internal static readonly Color[] PaletteDefault = { Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick,
            Color.MediumPurple, Color.Goldenrod, Color.Teal, Color.SlateGray };
        static readonly Color[] PaletteBright = { Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.DarkViolet,
            Color.Gold, Color.DeepSkyBlue, Color.Sienna, Color.DimGray };

        Color SeriesColor(int i)
        {
            var c = ChartGroups.Group0.ChartData.SeriesList[i].FillStyle.Color1;
            if (!c.IsEmpty) return c;
            var pal = ColorGeneration == ColorGeneration.ComponentOne ? PaletteBright : PaletteDefault;
            return pal[i % pal.Length];
        }

        // A round step (1, 2 or 5 times a power of ten) of at least raw.
        static double NiceStep(double raw)
        {
            if (!(raw > 0) || double.IsInfinity(raw)) return 1;
            double mag = Math.Pow(10, Math.Floor(Math.Log10(raw))), f = raw / mag;
            return (f <= 1 ? 1 : f <= 2 ? 2 : f <= 5 ? 5 : 10) * mag;
        }

        static bool Finite(double v) => !double.IsNaN(v) && !double.IsInfinity(v);

        // Size of a data label's box; rotated labels stand upright.
        static SizeF LabelSize(Graphics g, Label l)
        {
            var s = g.MeasureString(l.Text ?? "", l.Style.Font);
            s = new SizeF(s.Width + 4, s.Height + 2);
            return l.Style.Rotation == RotationEnum.Rotate270 ? new SizeF(s.Height, s.Width) : s;
        }

        /// <summary>Draws grouped bars (one per series at each X), axes, data labels and the legend into bounds.</summary>
        void Render(Graphics g, Rectangle bounds)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.TextRenderingHint = TextRenderingHint.AntiAlias;
            var list = ChartGroups.Group0.ChartData.SeriesList;
            var axX = ChartArea.AxisX;
            Font fx = axX.Font, fy = ChartArea.AxisY.Font, fl = Legend.Style.Font;
            using (var fore = new SolidBrush(ForeColor))
            using (var pen = new Pen(ForeColor))
            using (var grid = new Pen(Color.FromArgb(50, ForeColor)))
            {
                if (ChartArea.Style.BackColor.A > 0)
                    using (var b = new SolidBrush(ChartArea.Style.BackColor)) g.FillRectangle(b, bounds);
                float pad = fy.GetHeight(g) / 2;
                var area = RectangleF.Inflate(bounds, -pad, -pad);

                // Legend at the right: the series that have a label.
                var legend = Enumerable.Range(0, list.Count).Where(i => !string.IsNullOrEmpty(list[i].Label)).ToList();
                float lh = fl.GetHeight(g);
                if (legend.Count > 0)
                {
                    float lw = legend.Max(i => g.MeasureString(list[i].Label, fl).Width) + lh * 1.5f;
                    float ly = area.Top + (area.Height - legend.Count * lh * 1.2f) / 2, lx = area.Right - lw;
                    foreach (int i in legend)
                    {
                        using (var b = new SolidBrush(SeriesColor(i))) g.FillRectangle(b, lx, ly + lh * 0.1f, lh * 0.8f, lh * 0.8f);
                        g.DrawString(list[i].Label, fl, fore, lx + lh, ly);
                        ly += lh * 1.2f;
                    }
                    area.Width -= lw + pad;
                }

                // Value ranges: Y always includes 0, X spans the data (and value labels) by a half step either side.
                // Points that are not finite numbers are left out.
                var pts = Enumerable.Range(0, list.Count).Select(i => list[i].PointData.Where(q => Finite(q.X) && Finite(q.Y)).ToArray()).ToList();
                var ys = pts.SelectMany(p => p.Select(q => (double)q.Y)).Concat(new[] { 0.0 }).ToList();
                double ymin = ys.Min(), ymax = ys.Max();
                if (ymax - ymin <= 0) ymax = ymin + 1;
                double ystep = NiceStep((ymax - ymin) / 5);
                ymin = Math.Floor(ymin / ystep) * ystep;
                ymax = Math.Ceiling(ymax / ystep) * ystep;
                bool byLabels = axX.AnnoMethod == AnnotationMethodEnum.ValueLabels;
                var xs = pts.SelectMany(p => p.Select(q => (double)q.X))
                    .Concat(byLabels ? axX.ValueLabels.Select(v => v.Value) : new double[0]).Distinct().OrderBy(v => v).ToList();
                if (xs.Count == 0) xs.Add(1);
                double unit = 1;
                var gaps = xs.Zip(xs.Skip(1), (a, b) => b - a).ToList();
                if (gaps.Count > 0) unit = gaps.Min();
                double x0 = xs[0] - unit / 2, x1 = xs[xs.Count - 1] + unit / 2;

                // Plot rectangle: room for the Y numbers at the left, the X annotation below, and the data labels.
                var labels = ChartLabels.LabelsCollection.Where(l => l.Visible && l.AttachMethodData.GroupIndex == 0 && Finite(l.AttachMethodData.Y)).ToList();
                float north = labels.Where(l => l.Compass == LabelCompassEnum.North).Select(l => LabelSize(g, l).Height + l.Offset + 2).DefaultIfEmpty(0).Max();
                float south = labels.Where(l => l.Compass == LabelCompassEnum.South).Select(l => LabelSize(g, l).Height + l.Offset + 2).DefaultIfEmpty(0).Max();
                Func<double, string> fmt = v => Math.Round(v, 10).ToString("G");
                float yw = 0;
                for (double v = ymin; v <= ymax + ystep / 2; v += ystep) yw = Math.Max(yw, g.MeasureString(fmt(v), fy).Width);
                float xh = fx.GetHeight(g) * (byLabels ? 2 : 1);
                var plot = RectangleF.FromLTRB(area.Left + yw + pad, area.Top + pad, area.Right, area.Bottom - xh - pad);
                if (plot.Width < 1 || plot.Height - north - south < 1) return;
                float inTop = plot.Top + north, inH = plot.Height - north - south;
                Func<double, float> py = v => (float)(inTop + (ymax - v) / (ymax - ymin) * inH);
                Func<double, float> px = v => (float)(plot.Left + (v - x0) / (x1 - x0) * plot.Width);
                float slot = (float)(unit / (x1 - x0) * plot.Width), groupW = slot * 0.8f;
                float bw = groupW / Math.Max(1, list.Count);
                Func<double, int, float> barX = (x, s) => px(x) - groupW / 2 + (s + 0.5f) * bw;

                // Y axis: grid lines and numbers over the whole plot height.
                double vBottom = ymax - (plot.Bottom - inTop) / inH * (ymax - ymin), vTop = ymax + north / inH * (ymax - ymin);
                for (double k = Math.Ceiling(vBottom / ystep - 1e-9); k * ystep <= vTop + 1e-9; k++)
                {
                    float y = py(k * ystep);
                    g.DrawLine(grid, plot.Left, y, plot.Right, y);
                    var s = g.MeasureString(fmt(k * ystep), fy);
                    g.DrawString(fmt(k * ystep), fy, fore, plot.Left - s.Width - pad / 2, y - s.Height / 2);
                }
                g.DrawLine(pen, plot.Left, plot.Top, plot.Left, plot.Bottom);
                g.DrawLine(pen, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
                g.DrawLine(pen, plot.Left, py(0), plot.Right, py(0));

                // X axis: the value labels at their values, otherwise numbers.
                using (var center = new StringFormat { Alignment = StringAlignment.Center })
                {
                    if (byLabels)
                        foreach (var v in axX.ValueLabels)
                            g.DrawString(v.Text ?? "", fx, fore, new RectangleF(px(v.Value) - slot / 2, plot.Bottom + pad / 2, slot, xh), center);
                    else
                    {
                        double xstep = NiceStep(Math.Max(unit, (x1 - x0) / 10));
                        for (double k = Math.Ceiling(x0 / xstep); k * xstep <= x1; k++)
                            g.DrawString(fmt(k * xstep), fx, fore, px(k * xstep), plot.Bottom + pad / 2, center);
                    }
                }

                // Bars from 0 to the value, one colour per series.
                for (int s = 0; s < list.Count; s++)
                {
                    var f = list[s].FillStyle;
                    foreach (var p in pts[s])
                    {
                        float a = py(0), b = py(p.Y);
                        var r = new RectangleF(barX(p.X, s) - bw / 2, Math.Min(a, b), bw, Math.Max(1, Math.Abs(a - b)));
                        Color c1 = SeriesColor(s), c2 = f.Color2.IsEmpty ? c1 : f.Color2;
                        using (Brush br = c1 == c2 ? (Brush)new SolidBrush(c1) : new LinearGradientBrush(r, c1, c2, 90f))
                            g.FillRectangle(br, r);
                    }
                }

                // Data labels at their point: north above the value, south below it.
                foreach (var l in labels)
                {
                    var d = l.AttachMethodData;
                    if (d.SeriesIndex < 0 || d.SeriesIndex >= list.Count) continue;
                    var all = list[d.SeriesIndex].PointData;
                    if (d.PointIndex < 0 || d.PointIndex >= all.Length || !Finite(all[d.PointIndex].X)) continue;
                    var size = LabelSize(g, l);
                    float cx = barX(all[d.PointIndex].X, d.SeriesIndex), y = py(d.Y);
                    float top = l.Compass == LabelCompassEnum.North ? y - l.Offset - 2 - size.Height : y + l.Offset + 2;
                    var r = new RectangleF(cx - size.Width / 2, top, size.Width, size.Height);
                    if (l.Style.BackColor.A > 0)
                        using (var b = new SolidBrush(l.Style.BackColor)) g.FillRectangle(b, r);
                    if (l.Style.Border.BorderStyle == BorderStyleEnum.Solid) g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height);
                    var state = g.Save();
                    g.TranslateTransform(cx, top + size.Height / 2);
                    if (l.Style.Rotation == RotationEnum.Rotate270) g.RotateTransform(270);
                    using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                        g.DrawString(l.Text ?? "", l.Style.Font, fore, 0, 0, sf);
                    g.Restore(state);
                }
            }
        }
    }
}
