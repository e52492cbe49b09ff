/*
 * Base form for popups that paints its own caption bar with optional icon, caption text and a
 * close box, and can place a form under a control. A subclass sets HasBorder or ShowIcon and calls
 * ApplyBorderStyle, which swaps the native border for the painted bar and moves child controls
 * below it. Mouse movement tracks whether the pointer is over the close box, and a release there
 * raises OnDeactivate, which DropDownDialog uses to close.
 */
using System.Drawing;
using System.Windows.Forms;

internal class PopupForm : Form
{
    #region Private fields

    private Size CS = new Size(14, 14);
    private const int TS = 17;
    private bool hover;
    private bool _formStyle;
    private bool _formBorder;

    #endregion

    #region Public methods

    /// <summary>
    /// Positioning of a window dropdown from a control.
    /// </summary>
    /// <param name="control">Selected control</param>
    /// <param name="popup">Popup form</param>
    internal static void AlignFormToControl(Control control, Form popup)
    {
        if (control == null) return;

        // The popup goes directly under the control, then is kept inside the working area of the
        // control's screen: left or right overflow shifts it sideways, bottom overflow moves it
        // above the control.
        popup.Location = control.PointToScreen(new Point(0, control.Height));

        Rectangle rc = Screen.GetWorkingArea(control);

        if (popup.Location.X < rc.Left) popup.Location = new Point(rc.Left, popup.Location.Y);
        if (popup.Location.X + popup.Size.Width > rc.Right) popup.Location =
            new Point(rc.Right - popup.Size.Width, popup.Location.Y);
        // Example: a 200-pixel-high popup under a control whose bottom is 50 pixels above the
        // working area's bottom overflows, so its top becomes the control's top minus 200.
        if (popup.Location.Y + popup.Size.Height > rc.Bottom)
        {
            Point pnt = control.PointToScreen(new Point(0, 0));
            popup.Location = new Point(popup.Location.X, pnt.Y - popup.Size.Height);
        }
    }

    #endregion

    protected bool HasBorder
    {
        get
        {
            return _formStyle;
        }
        set
        {
            _formStyle = value;
        }
    }

    protected new bool ShowIcon
    {
        get
        {
            return _formBorder;
        }
        set
        {
            _formBorder = value;
        }
    }

    protected void ApplyBorderStyle()
    {
        // With neither flag set the caption bar is still enabled, so the form keeps a close box.
        if (!_formBorder && !_formStyle)
        {
            _formStyle = true;
        }
        //aligment
        FormBorderStyle = FormBorderStyle.None;
        // Height grows by the 17-pixel bar plus 2; each child moves down 18 pixels, and any child
        // flush with the left edge also moves 1 pixel right.
        Size = new Size(Width, Height + TS + 2);

        foreach (Control ctrl in Controls)
        {
            int i = ctrl.Location.X == 0 ? 1 : 0;
            ctrl.Location = new Point(ctrl.Location.X + i, ctrl.Location.Y + TS + 1);
        }
    }

    protected void SetCaptionText(string title)
    {
        if (title == null) return;
        string s = title.Replace("&", "");
        // Strips '&' mnemonics and cuts at the first colon past position 0: '&Color:' becomes
        // 'Color', while ':x' stays as is.
        Text = s.IndexOf(':') > 0 ? s.Substring(0, s.IndexOf(':')) : s;
    }

    private Rectangle CloseRect
    {
        get
        {
            // The box is 14 by 14, 2 pixels from the right edge, and its y is (17-14)/2 = 1.
            return new Rectangle(new Point(Width - CS.Width - 2, (TS - CS.Height) / 2), CS);
        }
    }

    private Color MixColor(Color color, float k)
    {
        // k is a percentage of 255 added to each channel, which is clamped to 0-255; k = 40 adds
        // 102, so a channel of 200 becomes 255.
        int i = (int)(255 * (k) / 100);
        int r = System.Math.Min(255, System.Math.Max(0, color.R + i));
        int g = System.Math.Min(255, System.Math.Max(0, color.G + i));
        int b = System.Math.Min(255, System.Math.Max(0, color.B + i));
        return Color.FromArgb(color.A, r, g, b);
    }

    private void DrawCloseIcon(Graphics g, int dx, int dy, Brush brush)
    {
        dx += 4;
        dy += 4;
        // Two diagonal runs of 2-by-1 rectangles over 7 rows form the cross, offset 4 pixels into
        // the box.
        for (int i = 0; i < 7; i++)
        {
            g.FillRectangle(brush, new Rectangle(dx + i, dy + i, 2, 1));
            g.FillRectangle(brush, new Rectangle(dx + 6 - i, dy + i, 2, 1));
        }
    }

    private void CloseNormal(Graphics g)
    {
        Rectangle rc = CloseRect;
        g.FillRectangle(SystemBrushes.ActiveCaption, rc);
        g.DrawRectangle(SystemPens.ActiveCaption, rc);
        DrawCloseIcon(g, rc.X, rc.Y, SystemBrushes.ActiveCaptionText);
    }

    private void CloseHover(Graphics g)
    {
        Rectangle rc = CloseRect;
        using (SolidBrush sb = new SolidBrush(MixColor(SystemColors.ActiveCaption, 40)))
        {
            g.FillRectangle(sb, rc);
        }
        g.DrawRectangle(SystemPens.ButtonFace, rc);
        DrawCloseIcon(g, rc.X, rc.Y, SystemBrushes.ControlText);
    }

    protected override void OnPaint(PaintEventArgs e)
    {
        base.OnPaint(e);
        if (_formBorder || _formStyle)
        {
            Graphics grfx = e.Graphics;

            // The full bar is painted only while not hovering; while hovering only the highlighted
            // close box is drawn, and OnMouseMove invalidates just that box.
            if (!hover)
            {
                grfx.DrawRectangle(Pens.Black,
                    new Rectangle(new Point(0), new Size(Width - 1, Height - 1)));
                grfx.FillRectangle(SystemBrushes.ActiveCaption,
                    new Rectangle(new Point(0), new Size(Width, TS)));
                if (_formBorder)
                    grfx.DrawIcon(Icon,
                        new Rectangle(new Point(1, 1), new Size(20, 20)));
                if (!string.IsNullOrEmpty(Text))
                {
                    Font f = SystemFonts.CaptionFont;
                    SizeF sz = grfx.MeasureString(Text, f);
                    PointF p = new PointF(_formBorder ? 24 : 2, (TS - sz.Height) / 2);
                    grfx.DrawString(Text, f, SystemBrushes.ActiveCaptionText, p);
                }
                CloseNormal(grfx);
            }

            if (hover)
            {
                CloseHover(grfx);
            }
        }
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
        base.OnMouseMove(e);

        if (_formBorder || _formStyle)
        {
            var rc = CloseRect;
            if (rc.Contains(new Point(e.X, e.Y)) != hover)
            {
                hover = !hover;
                // Grown by one pixel because the DrawRectangle outline reaches one pixel past the
                // rectangle's width and height.
                rc = new Rectangle(rc.Location, new Size(rc.Width + 1, rc.Height + 1));
                Invalidate(rc);
            }
        }
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
        base.OnMouseUp(e);

        if (_formBorder || _formStyle)
        {
            if (e.Clicks > 0)
            {
                // Updates hover for the release point before testing it.
                OnMouseMove(e);
                if (hover)
                {
                    OnDeactivate(new System.EventArgs());
                }
            }
        }
    }
}
