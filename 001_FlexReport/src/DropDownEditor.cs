/*
 * Combo-style button that, when clicked, opens its list in a separate form just below itself and
 * blocks, pumping messages, until that form is hidden. The host hides on Escape, on losing
 * activation, or on a mouse-up inside the list, and the selected item then becomes Value.
 * DataSource replaces the items; Items exposes them directly.
 */
using System.Windows.Forms;
using System.Drawing;

internal class DropDownEditor : ComboButton
{
    readonly ListBox _listBox;
    readonly Form _listBoxParent;
    private object _object;

    public DropDownEditor()
    {
        _listBox = new ListBox
        {
            BorderStyle = BorderStyle.None,
            IntegralHeight = false,
            Dock = DockStyle.Fill
        };
        _listBox.MouseUp += new MouseEventHandler(On_ListBox_MouseUp);

        _listBoxParent = new Form
        {
            FormBorderStyle = FormBorderStyle.FixedDialog,
            StartPosition = FormStartPosition.Manual,
            KeyPreview = true,
            Name = "",
            ControlBox = false,
            ShowInTaskbar = false,
        };
        _listBoxParent.Controls.Add(DropDownList);
        _listBoxParent.Deactivate += new System.EventHandler(On_Form_Deactivate);
        _listBoxParent.KeyDown += new KeyEventHandler(On_Form_KeyDown);

        // The list takes the host form's background so the popup looks uniform.
        _listBox.BackColor = _listBoxParent.BackColor;
    }

    protected ListBox DropDownList
    {
        get { return _listBox; }
    }

    protected Form DropDownHost
    {
        get { return _listBoxParent; }
    }

    public object Value
    {
        get
        {
            return _object;
        }
        set
        {
            // The assigned value is stored in _object whether or not the list finds it among its
            // items.
            _listBox.SelectedItem = value;
            _object = value;
            Invalidate();
        }
    }

    public System.Collections.IEnumerable DataSource
    {
        set
        {
            _listBox.Items.Clear();
            foreach (object o in value) _listBox.Items.Add(o);
        }
    }

    public ListBox.ObjectCollection Items
    {
        get { return _listBox.Items; }
    }

    public override Font Font
    {
        get
        {
            return base.Font;
        }
        set
        {
            base.Font = value;
            // Font is passed to the list and its host so the popup text matches the button.
            _listBox.Font = value;
            _listBoxParent.Font = value;
        }
    }

    protected override void OnClick(System.EventArgs e)
    {
        IsPressed = true;
        ShowListBox(this);

        // Closing with nothing selected keeps the previous Value.
        if (_listBox.SelectedItem != null) _object = _listBox.SelectedItem;
        Invalidate();
        base.OnClick(e);
        IsPressed = false;
    }

    private void ShowListBox(Control parent)
    {
        _listBoxParent.Location = PointToScreen(new Point(0, Height));

        // Height allows one row beyond the item count, capped at 400 pixels: with ItemHeight 13,
        // five items give 78, while forty items give 533 and are cut to 400.
        int cy = _listBox.ItemHeight * (_listBox.Items.Count + 1);
        if (cy > 400) cy = 400;

        _listBoxParent.SuspendLayout();
        // Setting minimum, maximum and size to the same value fixes the popup at exactly the
        // button's width and the computed height.
        _listBoxParent.MaximumSize = new Size(Width, cy);
        _listBoxParent.MinimumSize = new Size(Width, cy);
        _listBoxParent.Size = new Size(Width, cy);
        _listBoxParent.ResumeLayout();

        if (parent != null) PopupForm.AlignFormToControl(parent, _listBoxParent);

        _listBoxParent.Width = Width;
        _listBoxParent.Show();
        while (_listBoxParent.Visible) Application.DoEvents();

        if (parent != null) parent.Focus();
    }

    void On_Form_KeyDown(object snd, KeyEventArgs e)
    {
        if (e.KeyCode == Keys.Escape) _listBoxParent.Hide();
    }

    void On_Form_Deactivate(object snd, System.EventArgs e)
    {
        _listBoxParent.Hide();
    }
    void On_ListBox_MouseUp(object snd, MouseEventArgs e)
    {
        // Only a release inside the list's client area hides the host, so dragging out and
        // releasing elsewhere keeps it open.
        if (((Control)snd).ClientRectangle.Contains(new Point(e.X, e.Y))) _listBoxParent.Hide();
    }
}
