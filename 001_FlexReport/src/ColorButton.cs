using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport.FlexObjectDesigners.Common;

/// <summary>
/// This class is used by the field dialog to switch the chart's serie color.
/// </summary>
internal class ColorButton : ComboButton
{
    private SolidBrush _brush;
    private Color _value = Color.Red;

    /// <summary>
    /// Initializes a new instance of the <see cref="ColorButton"/> class.
    /// </summary>
    public ColorButton()
    {
        _brush = new SolidBrush(_value);
    }

    /// <summary>
    /// Gets or sets current selected color.
    /// </summary>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public Color SelectedColor
    {
        get
        {
            return _value;
        }
        set
        {
            _value = value;
            Invalidate();
        }
    }

    /// <override/>
    protected override void OnPaint(PaintEventArgs e)
    {
        base.OnPaint(e);
        // The swatch is 30 px wide and sits 53 px in from the right edge, which leaves room for
        // the 15 px drop-down arrow that ComboButton draws 20 px in from the right.
        Rectangle rect = new Rectangle(ClientRectangle.Right - 53, ClientRectangle.Top + 5, 30,
                                       ClientRectangle.Height - 10);
        // The brush is null once the button has been disposed, so painting stops here.
        if (_brush == null) return;
        _brush.Color = _value;
        e.Graphics.FillRectangle(_brush, rect);
    }

    /// <override/>
    protected override void OnClick(EventArgs e)
    {
        // IsPressed stays true while the modal picker is open, and it is cleared only after the
        // Click handlers have run.
        IsPressed = true;
        var picker = new ColorPickerForm(this) {Color = SelectedColor};
        picker.ShowDialog();
        // Whatever colour the picker holds when it closes is taken back, however the dialog was
        // dismissed.
        SelectedColor = picker.Color;
        base.OnClick(e);
        IsPressed = false;
    }

    /// <override/>
    protected override void Dispose(bool disposing)
    {
        if (disposing && _brush != null)
        {
            _brush.Dispose();
            _brush = null;
        }

        base.Dispose(disposing);
    }
}
