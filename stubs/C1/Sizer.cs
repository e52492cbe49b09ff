// Stand-in for the outside UI library (C1.Win.C1Sizer): see README.md. Written from its callers.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Sizer
{
    public enum AutoSizeEnum { None = 0 }

    /// <summary>
    /// A container that lays its children out in a grid. GridDefinition is "size%:b:b;…" for the rows,
    /// a tab, then the same for the columns; each child fills the cells its designer bounds covered.
    /// With no GridDefinition the children keep their designer locations.
    /// </summary>
    public partial class C1Sizer : Panel, ISupportInitialize
    {
        private const int Gap = 4;
        private float[] rows, cols;
        private Dictionary<Control, Rectangle> cells;

        public new AutoSizeEnum AutoSizeMode { get; set; }

        public string GridDefinition
        {
            get => rows == null ? "" : Format(rows) + "\t" + Format(cols);
            set
            {
                string[] parts = (value ?? "").Split('\t');
                rows = parts.Length == 2 ? Parse(parts[0]) : null;
                cols = rows != null ? Parse(parts[1]) : null;
                if (rows == null || cols == null || rows.Length == 0 || cols.Length == 0) rows = cols = null;
                cells = null;
            }
        }

        private static float[] Parse(string s) =>
            s.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(p => float.Parse(p.Split(':')[0], CultureInfo.InvariantCulture)).ToArray();

        private static string Format(float[] sizes) =>
            string.Concat(sizes.Select(f => f.ToString(CultureInfo.InvariantCulture) + ":False:False;"));

        public void BeginInit() { }
        public void EndInit() { cells = null; NoteDesign(); PerformLayout(); }

        /// <summary>Start and end of each band when the length is shared out by the percentages.</summary>
        private static int[] Bands(float[] sizes, int start, int length)
        {
            var edges = new int[sizes.Length * 2];
            float avail = Math.Max(0, length - Gap * (sizes.Length - 1)), sum = sizes.Sum();
            int pos = start;
            for (int i = 0; i < sizes.Length; i++)
            {
                int size = (int)Math.Round(avail * sizes[i] / sum);
                edges[2 * i] = pos;
                edges[2 * i + 1] = pos + size;
                pos += size + Gap;
            }
            return edges;
        }

        /// <summary>Finds for each child the first and last row and column its present bounds fall into.</summary>
        private void NoteDesign()
        {
            if (rows == null) return;
            int[] r = Bands(rows, Padding.Top, ClientSize.Height - Padding.Vertical);
            int[] c = Bands(cols, Padding.Left, ClientSize.Width - Padding.Horizontal);
            cells = new Dictionary<Control, Rectangle>();
            foreach (Control child in Controls)
            {
                int r0 = First(r, child.Top), r1 = Last(r, child.Bottom), c0 = First(c, child.Left), c1 = Last(c, child.Right);
                cells[child] = Rectangle.FromLTRB(c0, r0, Math.Max(c0, c1) + 1, Math.Max(r0, r1) + 1);
            }
        }

        /// <summary>The first band that the start lies well inside of.</summary>
        private static int First(int[] edges, int start)
        {
            for (int i = 0; i < edges.Length / 2; i++)
                if (start < edges[2 * i + 1] - Gap) return i;
            return edges.Length / 2 - 1;
        }

        /// <summary>The last band that the end reaches well into.</summary>
        private static int Last(int[] edges, int end)
        {
            for (int i = edges.Length / 2 - 1; i > 0; i--)
                if (end > edges[2 * i] + Gap) return i;
            return 0;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            if (rows == null) { base.OnLayout(levent); return; }
            if (cells == null || cells.Count != Controls.Count) NoteDesign();
            int[] r = Bands(rows, Padding.Top, ClientSize.Height - Padding.Vertical);
            int[] c = Bands(cols, Padding.Left, ClientSize.Width - Padding.Horizontal);
            foreach (KeyValuePair<Control, Rectangle> cell in cells)
            {
                Rectangle k = cell.Value;
                cell.Key.Bounds = Rectangle.FromLTRB(c[2 * k.Left], r[2 * k.Top], c[2 * k.Right - 1], r[2 * k.Bottom - 1]);
            }
        }
    }
}
