/*
 * Panel that paints through a double buffer and redraws fully whenever it is resized.
 */
using System.Windows.Forms;

internal class DoubleBufferedPanel : Panel
{
    public DoubleBufferedPanel()
    {
        this.DoubleBuffered = true;
        this.ResizeRedraw = true;
    }
}
