/*
 * Popup dialog built on PopupForm that closes itself on Escape or when it loses activation,
 * provided CanClose allows it. ShowAndWait shows it modelessly and, while AllowClose is true,
 * pumps messages until it hides, then returns focus to the control given at construction and
 * reports DialogResult. That control's text, if any, becomes the caption.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Useful for add/modify dialog.
/// </summary>
internal class DropDownDialog : PopupForm
{
    private readonly Control _control;

    internal DropDownDialog()
        : this(null)
    {
    }

    private bool _showDialog = true;
    /// <summary>
    /// Initializes a new instance of the <see cref="DropDownDialog"/> class.
    /// </summary>
    /// <param name="control"></param>
    internal DropDownDialog(Control control)
    {
        _control = control;
        //style
        KeyPreview = true;
        ControlBox = false;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        ShowInTaskbar = false;
        StartPosition = FormStartPosition.Manual;
        // A null control leaves the caption unset and later skips the focus return.
        if (control != null)
        {
            SetCaptionText(control.Text);
        }
    }

    public bool AllowClose
    {
        get { return _showDialog; }
        set { _showDialog = value; }
    }

    protected bool IsMouseInside
    {
        get
        {
            // Location and Size are in screen coordinates, the same space as
            // Control.MousePosition.
            var rc = new Rectangle(Location, Size);
            return rc.Contains(Control.MousePosition);
        }
    }

    /// <summary>
    /// Subclasses override this to keep the form open; both the Escape key and deactivation consult
    /// it.
    /// </summary>
    protected virtual bool CanClose
    {
        get
        {
            return true;
        }
    }

    protected override void OnKeyDown(KeyEventArgs e)
    {
        base.OnKeyDown(e);
        if (e.KeyCode == Keys.Escape)
        {
            if (CanClose)
            {
                Close();
            }
        }
    }

    protected override void OnDeactivate(EventArgs e)
    {
        base.OnDeactivate(e);
        if (CanClose)
        {
            Close();
        }
    }

    protected DialogResult ShowAndWait()
    {
        Show();
        if (_showDialog)
        {
            // Application.DoEvents keeps the form responsive while the caller stays blocked here
            // until something hides or closes it.
            while (Visible)
            {
                Application.DoEvents();
            }
        }
        if (_control != null)
        {
            _control.Focus();
        }

        return DialogResult;
    }


}
