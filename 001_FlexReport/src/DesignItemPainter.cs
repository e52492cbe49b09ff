using System.ComponentModel;
using System.Windows.Forms;

using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using static C1.Win.FlexReport.FlexDesigner.ImageStore;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win;

	/// <summary>
	/// Draws one layout item in the designer: its content or an error icon, then selection corner
	/// marks and a data-bound marker unless in print preview.
	/// </summary>
	internal class DesignItemPainter
  {
    private readonly LayoutItem _item;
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

      // Once drawing has failed, the item shows the error icon on every later paint and its
      // designer is not called again.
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
        // Any exception from the item's own drawing is swallowed so one bad item cannot stop the
        // whole surface from painting.
        try
        {
          _item.Designer.Render(dc, rcSec, rp);
        }
        catch
        {
          _error = true;
        }
      }

      if (printPreview)
        return;

      // draw selection handles:

      float frameWidth = 2;
      float edgeLength = 8;
      float zoom = rp.ZoomFactor;
      // Lengths are divided by zoom so handles keep a fixed screen size; at zoom 2 an 8-unit edge
      // becomes 4 layout units.
      float sizeLength = edgeLength / zoom;

      RectF rcFram = rcSec;
      rp.SolidBrush.SetColor(SelectionTheme.ForegroundLight);
      dc.DrawRectangle(rcSec, rp.SolidBrush, 1.0f / (zoom), null);

      // The frame is pushed out by half the pen width so the 2-unit corner strokes sit just
      // outside the item's thin outline.
      rcFram.Inflate(((frameWidth / 2) / zoom), ((frameWidth / 2) / zoom));
      rp.SolidBrush.SetColor(SelectionTheme.Foreground);

      float penWidth = frameWidth / zoom;

      // Each corner takes two strokes, and the horizontal one reaches half a pen width past the
      // corner so the two strokes meet without a notch.
      dc.DrawLine(
        new Point2F(rcFram.Left - (penWidth / 2), rcFram.Top),
        new Point2F(rcFram.Left + (sizeLength), rcFram.Top),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFram.Left, rcFram.Top - (penWidth / 2)),
        new Point2F(rcFram.Left, rcFram.Top + (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFram.Right + (penWidth / 2), rcFram.Top),
        new Point2F(rcFram.Right - (sizeLength), rcFram.Top),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFram.Right, rcFram.Top - (penWidth / 2)),
        new Point2F(rcFram.Right, rcFram.Top + (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFram.Right + (penWidth / 2), rcFram.Bottom),
        new Point2F(rcFram.Right - (sizeLength), rcFram.Bottom),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFram.Right, rcFram.Bottom + (penWidth / 2)),
        new Point2F(rcFram.Right, rcFram.Bottom - (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      dc.DrawLine(
        new Point2F(rcFram.Left - (penWidth / 2), rcFram.Bottom),
        new Point2F(rcFram.Left + (sizeLength), rcFram.Bottom),
        rp.SolidBrush, penWidth, null
      );
      dc.DrawLine(
        new Point2F(rcFram.Left, rcFram.Bottom + (penWidth / 2)),
        new Point2F(rcFram.Left, rcFram.Bottom - (sizeLength)),
        rp.SolidBrush, penWidth, null
      );

      // draw ItemDataBound symbol:
      if (_item.Designer != null)
      {
        if (_item.Designer.IsDatabound)
        {
          Icon icon = rp.ImageStore.GetIcon(Icons.ItemDataBound);
          // The icon is scaled by zoom and drawn square, with width used for both sides, in the
          // top right corner of the frame.
          RectF rcIcon = new RectF(
            rcFram.Right - icon.Width / zoom, rcFram.Y, icon.Width / zoom, icon.Width / zoom
          );
          dc.DrawBitmap(icon.Bitmap, rcIcon, SelectionTheme.FullOpacity, BitmapInterpolationMode.Linear);
        }
      }
    }
  }
