/*
 * Draws one report item on the designer surface through a Direct2D device context, and draws its
 * selection frame and data-binding marker unless the paint is a print preview. The item's designer
 * renders the content inside the item's bounds. If that rendering throws once, the painter keeps
 * an error flag and draws a centered error icon on every later paint instead.
 */
using System.ComponentModel;
using System.Windows.Forms;

using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using static C1.Win.FlexReport.FlexDesigner.ImageStore;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win;

	internal class DesignItemPainter
  {
    private readonly LayoutItem _item;
    /// <summary>
    /// Sticky: set when the item's designer throws during Render, and never cleared here, so the
    /// item keeps showing the error icon.
    /// </summary>
    private bool _error;
    private DesignTarget _content;

    public DesignItemPainter(LayoutItem item)
    {
      Content = DesignTarget.Create();
      _item = item;
    }

    public DesignTarget Content
    {
      get { return _content; }
      private set { _content = value; }
    }

    public LayoutItem Item
    {
      get { return _item; }
    }

    public RectF Bounds
    {
      get { return Item.Bounds; }
    }

    public void Paint(DeviceContext dc, bool printPreview, IRenderResourcesProvider rp)
    {
      RectF rcSec = Bounds;

      // The icon rectangle is centered in the bounds, e.g. a 16-wide icon in a 100-wide item at
      // X=10 starts at 10 + (100 - 16) / 2 = 52.
      if (_error)
      {
        Icon icon = rp.ImageStore.GetIcon(Icons.RenderError);
        RectF rcIcon = new RectF(
          rcSec.X + (rcSec.Width - icon.Width) / 2, rcSec.Y + (rcSec.Height - icon.Height) / 2,
          icon.Width, icon.Height
          );

        dc.DrawBitmap(icon.Bitmap, rcIcon, 1.0f, BitmapInterpolationMode.Linear);
      }
      else if (_item.Designer != null)
      {
        try
        {
          _item.Designer.Render(dc, rcSec, rp);
        }
        catch
        {
          _error = true;
        }
      }

      // Preview output shows only content, so selection decorations are skipped.
      if (printPreview)
        return;

      // draw selection handles:

      float frameWidth = 2;
      float edgeLength = 8;
      float zoom = rp.ZoomFactor;
      // Sizes are divided by zoom so they keep a constant on-screen size, e.g. at zoom 2 the
      // corner marks are 8 / 2 = 4 units long and the pen is 1 unit wide.
      float sizeLength = edgeLength / zoom;

      RectF rcFrame = rcSec;
      rp.SolidBrush.SetColor(SelectionTheme.ForegroundLight);
      dc.DrawRectangle(rcSec, rp.SolidBrush, 1.0f / (zoom), null);

      // The frame is pushed outward by half the pen width so the thick corner strokes sit outside
      // the item's bounds.
      rcFrame.Inflate(((frameWidth / 2) / zoom), ((frameWidth / 2) / zoom));
      rp.SolidBrush.SetColor(SelectionTheme.Foreground);

      float penWidth = frameWidth / zoom;

      // Each corner is two strokes, and one of them is extended by half the pen width past the
      // corner so the two overlap into a square joint.
      dc.DrawLine(
        new Point2F(rcFrame.Left - (penWidth / 2), rcFrame.Top),
        new Point2F(rcFrame.Left + (sizeLength), rcFrame.Top),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFrame.Left, rcFrame.Top - (penWidth / 2)),
        new Point2F(rcFrame.Left, rcFrame.Top + (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFrame.Right + (penWidth / 2), rcFrame.Top),
        new Point2F(rcFrame.Right - (sizeLength), rcFrame.Top),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFrame.Right, rcFrame.Top - (penWidth / 2)),
        new Point2F(rcFrame.Right, rcFrame.Top + (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFrame.Right + (penWidth / 2), rcFrame.Bottom),
        new Point2F(rcFrame.Right - (sizeLength), rcFrame.Bottom),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFrame.Right, rcFrame.Bottom + (penWidth / 2)),
        new Point2F(rcFrame.Right, rcFrame.Bottom - (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFrame.Left - (penWidth / 2), rcFrame.Bottom),
        new Point2F(rcFrame.Left + (sizeLength), rcFrame.Bottom),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFrame.Left, rcFrame.Bottom + (penWidth / 2)),
        new Point2F(rcFrame.Left, rcFrame.Bottom - (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      // draw ItemDataBound symbol:
      if (_item.Designer != null)
      {
        if (_item.Designer.IsDatabound)
        {
          Icon icon = rp.ImageStore.GetIcon(Icons.ItemDataBound);
          // The marker sits in the frame's top-right corner, scaled by zoom like the handles.
          RectF rcIcon = new RectF(
            rcFrame.Right - icon.Width / zoom, rcFrame.Y, icon.Width / zoom, icon.Width / zoom
          );
          dc.DrawBitmap(icon.Bitmap, rcIcon, SelectionTheme.FullOpacity, BitmapInterpolationMode.Linear);
        }
      }
    }
  }
