using System.Windows.Forms;
using System.Drawing;
using System;

internal class ImageListBox : ListBox
{
    private ImageList _str = null;
    private Size _ind = new Size(4, 4);
    /// <summary>
    /// When false, rows are drawn with only their background.
    /// </summary>
    bool _isShowItemText = true;

    public ImageListBox()
    {
        DrawMode = DrawMode.OwnerDrawFixed;
    }

    internal bool ShowImages
    {
        get
        {
            return _isShowItemText;
        }
        set
        {
            _isShowItemText = value;
        }
    }

    /// <summary>
    /// Gets/Sets a list of images in the list box.
    /// </summary>
    public ImageList Images
    {
        get { return _str; }
        set
        {
            if (_str == value) return;
            _str = value;

            // Items are filled with the image indices only when the counts differ, so a list that
            // already has matching items keeps its entries.
            if (_str != null && _str.Images.Count != Items.Count && !this.DesignMode)
            {
                BeginUpdate();
                Items.Clear();
                for (int i = 0; i < _str.Images.Count; i++)
                {
                    Items.Add(i);
                }
                EndUpdate();
            }

            Invalidate();
        }
    }

    protected override void OnDrawItem(DrawItemEventArgs e)
    {
        base.OnDrawItem(e);

        RectangleF rcTxt = e.Bounds;
        e.DrawBackground();
        if (!_isShowItemText) return;

        if (_str != null && _str.Images.Count > 0 && e.Index >= 0 && e.Index < _str.Images.Count)
        {
            Rectangle rcIco = new Rectangle(
                e.Bounds.X + _ind.Width, e.Bounds.Y + _ind.Height, _str.Images[e.Index].Width,
                _str.Images[e.Index].Height);
            e.Graphics.DrawImage(_str.Images[e.Index], rcIco);
            rcTxt = new RectangleF(
                rcIco.Right + _ind.Width, e.Bounds.Y,
                e.Bounds.Width - rcIco.Width - _ind.Width * 2, e.Bounds.Height);
        }
        // Without images, the text uses the full row bounds.
        if (rcTxt.Width > 0 && e.Index >= 0 && e.Index < Items.Count)
        {
            SolidBrush brt = new SolidBrush(e.ForeColor);
            StringFormat fmt = new StringFormat
            {
                LineAlignment = StringAlignment.Center,
            };
            e.Graphics.DrawString(Items[e.Index].ToString(), Font, brt, rcTxt, fmt);
            brt.Dispose();
        }

        // This is an exact match, so a selected row that also has focus or another state flag gets
        // no focus rectangle.
        if (e.State == DrawItemState.Selected) e.DrawFocusRectangle();
    }

    protected override void Dispose(bool disposing)
    {
        // The listbox takes ownership of the ImageList and disposes it along with itself.
        if (disposing && _str != null)
        {
            _str.Dispose();
            _str = null;
        }

        base.Dispose(disposing);
    }
}
