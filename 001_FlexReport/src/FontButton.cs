using System.Windows.Forms;
using System.Drawing;

/// <summary>
/// This class is used by the field dialog to switch the chart's serie font.
/// </summary>
internal class FontButton : Button
{
    private Font _fnt;

    public Font SelectedFont
    {
        get { return _fnt; }
        set
        {
            _fnt = value;
            // A null font is stored but leaves the caption and the button font unchanged.
            if (_fnt == null) return;
            Text = string.Format("{0}\n{1}pt", _fnt.Name, _fnt.SizeInPoints);

            // Only the family and style are shown; the button keeps its own size so the text fits.
            base.Font = new Font(_fnt.FontFamily, base.Font.Size, _fnt.Style, base.Font.Unit);
        }
    }

    protected override void OnClick(System.EventArgs e)
    {
        FontDialog dlg = new FontDialog() { Font = _fnt };
        // On cancel, SelectedFont is not changed and Click is not raised.
        if (dlg.ShowDialog() != DialogResult.OK) return;
        SelectedFont = dlg.Font;
        base.OnClick(e);
    }
}
