/*
 * Standard-style button that paints a combo-box drop-down arrow near its right edge through its
 * own Paint handler, and exposes an IsPressed flag that only subclasses can set.
 */
using System.Windows.Forms;
using System.Drawing;

internal class ComboButton : Button
{
    public ComboButton()
    {
        IsPressed = false;
        FlatStyle = FlatStyle.Standard;
        Paint += new PaintEventHandler(OnPaint);
    }

    private bool _isPressed;

    public bool IsPressed
    {
        get { return _isPressed; }
        protected set { _isPressed = value; }
    }

    private void OnPaint(object sender, PaintEventArgs e)
    {
        // The arrow box is 15 pixels wide, starts 20 pixels from the right edge and is inset 3
        // pixels top and bottom.
        Rectangle rc = new Rectangle(ClientRectangle.Right - 20, ClientRectangle.Top + 3, 15,
                                     ClientRectangle.Height - 6);

        // Flat buttons and systems without visual styles get the classic flat glyph; otherwise the
        // themed arrow is drawn, greyed when the button is disabled.
        if (FlatStyle == FlatStyle.Flat)
            ControlPaint.DrawComboButton(e.Graphics, rc, ButtonState.Flat);
        else if (Application.RenderWithVisualStyles) ComboBoxRenderer.DrawDropDownButton(e.Graphics, rc, Enabled ? System.Windows.Forms.VisualStyles.ComboBoxState.Normal : System.Windows.Forms.VisualStyles.ComboBoxState.Disabled);
        else ControlPaint.DrawComboButton(e.Graphics, rc, ButtonState.Flat);
    }
}
