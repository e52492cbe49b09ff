// Stand-in for the outside UI library (C1.Framework): see README.md. Written from its callers.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Framework
{
    public enum AutoSizeElement { None = 0, Width = 1, Height = 2, Both = 3 }

    /// <summary>Base control of the library's views (the input panel derives from it).</summary>
    public partial class XView : ScrollableControl
    {
        public AutoSizeElement AutoSizeElement { get; set; }
    }

    /// <summary>An icon of a button's IconSet: a name, a size and a colour; the bitmap kind may carry an image.</summary>
    public partial class C1Icon
    {
        public string Name { get; set; }
        public Size Size { get; set; }
        public Color Color { get; set; }
        /// <summary>The picture to show, where the icon has one (preset and path icons have none here).</summary>
        internal virtual Image Picture => null;
    }

    public partial class C1BitmapIcon : C1Icon
    {
        private readonly Image image;
        /// <summary>An icon from a preset list of the library (not shipped: shows no picture).</summary>
        public C1BitmapIcon(string name, Size size, Color color, string presetKey, int index) { Name = name; Size = size; Color = color; }
        public C1BitmapIcon(string name, Size size, Color color, Image image) { Name = name; Size = size; Color = color; this.image = image; }
        internal override Image Picture => image;
    }

    public partial class C1PathIcon : C1Icon
    {
        public C1PathIcon(string name, Size size, Color color, string path, Color strokeColor) { Name = name; Size = size; Color = color; }
    }

    /// <summary>The icons of one item; a change tells the item to redraw.</summary>
    public partial class C1IconSet : Collection<C1Icon>
    {
        internal Action Changed;
        protected override void InsertItem(int index, C1Icon item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }

        /// <summary>A 16x16 picture made from the first icon that has one, or null.</summary>
        internal Image SmallPicture()
        {
            foreach (C1Icon icon in this)
                if (icon.Picture != null) return new Bitmap(icon.Picture, 16, 16);
            return null;
        }
    }

    /// <summary>One tooltip component per UI thread for the stand-in's controls.</summary>
    internal static class Tips
    {
        [ThreadStatic] private static ToolTip tip;
        internal static void Set(Control c, string text)
        {
            if (tip == null) tip = new ToolTip();
            tip.SetToolTip(c, text ?? "");
        }
    }
}
