/*
 * Owner-drawn list box that paints an image from its ImageList beside each item's text, choosing
 * the image by item position. Assigning an image list whose count differs from the item count
 * replaces the items with the indices 0 to n-1, except in design mode. The list box disposes the
 * assigned image list along with itself.
 */
using System.Windows.Forms;
using System.Drawing;
using System;

internal class ImageListBox : ListBox
{
    private ImageList _images = null;
    private Size _indent = new Size(4, 4);
    bool _showImages = true;

    public ImageListBox()
    {
        DrawMode = DrawMode.OwnerDrawFixed;
    }

    internal bool ShowImages
    {
        get
        {
            return _showImages;
        }
        set
        {
            _showImages = value;
        }
    }

    /// <summary>
    /// Gets/Sets a list of images in the list box.
    /// </summary>
    public ImageList Images
    {
        get { return _images; }
        set
        {
            // Reassigning the same list does nothing, not even a repaint.
            if (_images == value) return;
            _images = value;

            if (_images != null && _images.Images.Count != Items.Count && !this.DesignMode)
            {
                BeginUpdate();
                Items.Clear();
                for (int i = 0; i < _images.Images.Count; i++)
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
        // With ShowImages off only the background is drawn, so items show no text either.
        if (!_showImages) return;

        if (_images != null && _images.Images.Count > 0 && e.Index >= 0 && e.Index < _images.Images.Count)
        {
            // The image sits 4 pixels in from the item's top-left corner and the text starts 4
            // pixels after it; for example bounds 200 wide and a 16-pixel image give text at X+24,
            // 176 wide.
            Rectangle rcIco = new Rectangle(
                e.Bounds.X + _indent.Width, e.Bounds.Y + _indent.Height, _images.Images[e.Index].Width,
                _images.Images[e.Index].Height);
            e.Graphics.DrawImage(_images.Images[e.Index], rcIco);
            rcTxt = new RectangleF(
                rcIco.Right + _indent.Width, e.Bounds.Y,
                e.Bounds.Width - rcIco.Width - _indent.Width * 2, e.Bounds.Height);
        }
        // Items without a matching image keep the full item bounds for their text.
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

        // The focus rectangle appears only when the state is exactly Selected, with no other flags
        // combined.
        if (e.State == DrawItemState.Selected) e.DrawFocusRectangle();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && _images != null)
        {
            _images.Dispose();
            _images = null;
        }

        base.Dispose(disposing);
    }
}
