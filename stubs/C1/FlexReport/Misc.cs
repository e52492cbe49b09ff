// Stand-in for the outside UI library (localization, licensing, Win32 helpers, scroll bars, commands,
// nav bar, themes): see README.md. Written from the report designer's calls.
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace C1.Win.Localization
{
    /// <summary>String lookup: no translations ship with the stand-in, so the caller's text is used.</summary>
    public static class StringsManager
    {
        public static string GetString(MethodBase method, string fallback) => fallback;

        /// <summary>The controls keep the texts their designer code set.</summary>
        public static void LocalizeControl(Type strings, Control control, Type owner) { }
    }

    public class C1DescriptionAttribute : DescriptionAttribute
    {
        public C1DescriptionAttribute(Type strings, string key, string description) : base(description) { }
    }

    public class C1CategoryAttribute : CategoryAttribute
    {
        public C1CategoryAttribute(Type strings, string category) : base(category) { }
    }
}

namespace C1.Util.Licensing
{
    /// <summary>
    /// The library's licence check. The stand-in holds no licences: it always finds none, says so on
    /// the trace output and returns. It makes and accepts no key.
    /// </summary>
    public static class ProviderInfo
    {
        public static void Validate(Type type, object instance)
        {
            Trace.WriteLine("No licence found for " + type.FullName + " (stand-in library, evaluation use).");
        }

        public static void ShowAboutBox(object instance)
        {
            MessageBox.Show("Report designer control (stand-in library).\nNo licence found.", "About", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
}

namespace C1.Win.Touch
{
    public static class TouchProcessor
    {
        public static bool IsWindows8 => Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version >= new Version(6, 2);
    }
}

namespace C1.Util.Win
{
    /// <summary>
    /// The few window messages the rich text editor sends, carried out on the managed RichTextBox
    /// (so they work under Mono too): selection, character format, redraw.
    /// </summary>
    public static class Win32
    {
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct CHARFORMAT2
        {
            public int cbSize;
            public uint dwMask;
            public uint dwEffects;
            public int yHeight;
            public int yOffset;
            public uint crTextColor;
            public byte bCharSet;
            public byte bPitchAndFamily;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
            public string szFaceName;
            public short wWeight;
            public short sSpacing;
            public int crBackColor;
        }

        const int EM_SETSEL = 177, WM_SETREDRAW = 11;
        const uint EM_GETCHARFORMAT = 1082, EM_SETCHARFORMAT = 1092;
        const uint CFM_BOLD = 1, CFM_ITALIC = 2, CFM_UNDERLINE = 4, CFM_STRIKEOUT = 8;
        const uint CFM_SIZE = 0x80000000, CFM_COLOR = 0x40000000, CFM_FACE = 0x20000000, CFM_CHARSET = 0x08000000, CFM_BACKCOLOR = 0x04000000;
        const uint CFE_AUTOCOLOR = 0x40000000, CFE_AUTOBACKCOLOR = 0x04000000;

        public static IntPtr SendMessage(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam)
        {
            var box = Control.FromHandle(hwnd) as TextBoxBase;
            if (box == null) return IntPtr.Zero;
            if (msg == EM_SETSEL)
            {
                int start = (int)wParam, end = (int)lParam;
                int len = box.TextLength;
                // In Windows a start of -1 only removes the current selection; this stub also
                // moves the caret to the end of the text.
                if (start < 0) { box.Select(len, 0); return IntPtr.Zero; }
                if (end < 0 || end > len) end = len;
                // Windows takes a start greater than the end as the same range with its ends
                // swapped; here such a pair gives an empty selection at the start, e.g. wParam 5
                // and lParam 2 leave the caret at 5 with nothing selected.
                box.Select(Math.Min(start, len), Math.Max(0, end - start));
            }
            return IntPtr.Zero;
        }

        public static IntPtr SendMessage(IntPtr hwnd, int msg, int wParam, int lParam)
        {
            var box = Control.FromHandle(hwnd);
            if (box != null && msg == WM_SETREDRAW)
            {
                // In Windows a WM_SETREDRAW with wParam 0 stops the window repainting; this stub
                // only suspends layout, so painting goes on, and any nonzero wParam resumes layout
                // and invalidates.
                if (wParam == 0) box.SuspendLayout();
                else { box.ResumeLayout(); box.Invalidate(); }
                return IntPtr.Zero;
            }
            return SendMessage(hwnd, msg, (IntPtr)wParam, (IntPtr)lParam);
        }

        /// <summary>
        /// EM_GETCHARFORMAT fills the format of the selection (a flag is in dwMask only when the
        /// whole selection agrees on it); EM_SETCHARFORMAT applies the masked parts to it.
        /// </summary>
        public static IntPtr SendMessageSetCharFormat2(IntPtr hwnd, uint msg, uint wParam, ref CHARFORMAT2 cf)
        {
            var rtb = Control.FromHandle(hwnd) as RichTextBox;
            if (rtb == null) return IntPtr.Zero;
            // wParam is ignored, so both messages always act on the selection, whereas in Windows
            // it chooses between the selection, all the text and the default format.
            if (msg == EM_GETCHARFORMAT) GetFormat(rtb, ref cf);
            else if (msg == EM_SETCHARFORMAT) SetFormat(rtb, ref cf);
            // In Windows EM_GETCHARFORMAT returns the dwMask value; this stub returns 1 for any
            // message to a RichTextBox.
            return (IntPtr)1;
        }

        private static void GetFormat(RichTextBox rtb, ref CHARFORMAT2 cf)
        {
            cf.dwMask = 0;
            cf.dwEffects = 0;
            var font = rtb.SelectionFont;
            // RichTextBox.SelectionFont is null when the selection mixes fonts, so none of the
            // style, size, face or charset flags is reported then, even one the whole selection
            // shares, unlike Windows, which reports each agreeing attribute on its own.
            if (font != null)
            {
                cf.dwMask |= CFM_BOLD | CFM_ITALIC | CFM_UNDERLINE | CFM_STRIKEOUT | CFM_SIZE | CFM_FACE | CFM_CHARSET;
                if (font.Bold) cf.dwEffects |= CFM_BOLD;
                if (font.Italic) cf.dwEffects |= CFM_ITALIC;
                if (font.Underline) cf.dwEffects |= CFM_UNDERLINE;
                if (font.Strikeout) cf.dwEffects |= CFM_STRIKEOUT;
                cf.yHeight = (int)Math.Round(font.SizeInPoints * 20);
                cf.szFaceName = font.Name;
                cf.bCharSet = font.GdiCharSet;
            }
            var color = rtb.SelectionColor;
            if (!color.IsEmpty)
            {
                cf.dwMask |= CFM_COLOR;
                cf.crTextColor = (uint)ColorTranslator.ToOle(color);
            }
            var back = rtb.SelectionBackColor;
            cf.dwMask |= CFM_BACKCOLOR;
            if (back.IsEmpty || back.A == 0 || back == rtb.BackColor) cf.dwEffects |= CFE_AUTOBACKCOLOR;
            else cf.crBackColor = ColorTranslator.ToOle(back);
        }

        private static void SetFormat(RichTextBox rtb, ref CHARFORMAT2 cf)
        {
            var old = rtb.SelectionFont ?? rtb.Font;
            var style = old.Style;
            uint mask = cf.dwMask, effects = cf.dwEffects;
            Action<uint, FontStyle> flag = (m, s) =>
            {
                if ((mask & m) == 0) return;
                style = (effects & m) != 0 ? style | s : style & ~s;
            };
            flag(CFM_BOLD, FontStyle.Bold);
            flag(CFM_ITALIC, FontStyle.Italic);
            flag(CFM_UNDERLINE, FontStyle.Underline);
            flag(CFM_STRIKEOUT, FontStyle.Strikeout);
            float size = (cf.dwMask & CFM_SIZE) != 0 && cf.yHeight > 0 ? cf.yHeight / 20f : old.SizeInPoints;
            string face = (cf.dwMask & CFM_FACE) != 0 && !string.IsNullOrEmpty(cf.szFaceName) ? cf.szFaceName : old.Name;
            if ((cf.dwMask & (CFM_BOLD | CFM_ITALIC | CFM_UNDERLINE | CFM_STRIKEOUT | CFM_SIZE | CFM_FACE)) != 0)
                rtb.SelectionFont = new Font(face, size, style, GraphicsUnit.Point);
            if ((cf.dwMask & CFM_COLOR) != 0)
                rtb.SelectionColor = (cf.dwEffects & CFE_AUTOCOLOR) != 0 ? rtb.ForeColor : ColorTranslator.FromOle((int)cf.crTextColor);
            if ((cf.dwMask & CFM_BACKCOLOR) != 0)
                rtb.SelectionBackColor = (cf.dwEffects & CFE_AUTOBACKCOLOR) != 0 ? rtb.BackColor : ColorTranslator.FromOle(cf.crBackColor);
        }
    }
}

namespace C1.Win.C1ScrollBar
{
    /// <summary>A scroll bar whose Value is kept within Minimum..Maximum instead of throwing.</summary>
    public class C1VScrollBar : VScrollBar
    {
        public new int Value { get => base.Value; set => base.Value = Math.Max(Minimum, Math.Min(Maximum, value)); }
    }

    public class C1HScrollBar : HScrollBar
    {
        public new int Value { get => base.Value; set => base.Value = Math.Max(Minimum, Math.Min(Maximum, value)); }
    }
}

namespace C1.Win.C1Command
{
    public class ClickEventArgs : EventArgs { }
    public delegate void ClickEventHandler(object sender, ClickEventArgs e);

    /// <summary>A command: a text, an enabled state and a Click event the host raises.</summary>
    public class C1Command : Component
    {
        public string Text { get; set; }
        public bool Enabled { get; set; } = true;
        public event ClickEventHandler Click;

        /// <summary>Raises Click when the command is enabled.</summary>
        public void Invoke()
        {
            if (Enabled) Click?.Invoke(this, new ClickEventArgs());
        }
    }

    public class NavBarElementStyle
    {
        public Padding Margins { get; set; }
    }

    public class NavBarStyle
    {
        public NavBarElementStyle Button { get; } = new NavBarElementStyle();
        public NavBarElementStyle Grip { get; } = new NavBarElementStyle();
    }

    /// <summary>The header button of a nav-bar panel.</summary>
    public class NavBarButton
    {
        public string PanelHeader { get; set; }
        public string Text { get; set; }
        public Image Image { get; set; }
        public Image SmallImage { get; set; }
    }

    public class C1NavBarPanel : Panel
    {
        public NavBarButton Button { get; } = new NavBarButton();
    }

    /// <summary>
    /// A stack of panels with one header button each; the selected panel fills the space left
    /// between the buttons.
    /// </summary>
    public class C1NavBar : Control, ISupportInitialize
    {
        private const int ButtonHeight = 24;
        private int _selected = -1;

        public NavBarStyle Style { get; } = new NavBarStyle();
        public bool Collapsed { get; set; }
        public bool ShowOptionsMenu { get; set; }
        public event EventHandler SelectedPanelChanged;

        public int SelectedButtonIndex
        {
            get => _selected;
            set
            {
                if (value == _selected) return;
                _selected = value;
                PerformLayout();
                Invalidate();
                SelectedPanelChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        private System.Collections.Generic.List<C1NavBarPanel> Panels
        {
            get
            {
                var l = new System.Collections.Generic.List<C1NavBarPanel>();
                foreach (Control c in Controls) if (c is C1NavBarPanel p) l.Add(p);
                return l;
            }
        }

        public void BeginInit() { }
        public void EndInit() { PerformLayout(); }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (_selected < 0 && e.Control is C1NavBarPanel) _selected = 0;
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            var panels = Panels;
            int sel = Math.Min(Math.Max(_selected, 0), panels.Count - 1);
            int y = 0;
            for (int i = 0; i < panels.Count; i++)
            {
                y += ButtonHeight;
                panels[i].Visible = i == sel;
                if (i == sel)
                {
                    int h = Math.Max(0, Height - panels.Count * ButtonHeight);
                    panels[i].Bounds = new Rectangle(0, y, Width, h);
                    y += h;
                }
            }
        }

        private Rectangle ButtonRect(int i, int count)
        {
            int sel = Math.Max(_selected, 0);
            int y = i * ButtonHeight + (i > sel ? Math.Max(0, Height - count * ButtonHeight) : 0);
            return new Rectangle(0, y, Width, ButtonHeight);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var panels = Panels;
            for (int i = 0; i < panels.Count; i++)
            {
                var rc = ButtonRect(i, panels.Count);
                e.Graphics.FillRectangle(i == _selected ? SystemBrushes.ControlDark : SystemBrushes.Control, rc);
                e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1);
                var img = panels[i].Button.SmallImage;
                int x = 4;
                if (img != null) { e.Graphics.DrawImage(img, x, rc.Y + (rc.Height - img.Height) / 2); x += img.Width + 4; }
                TextRenderer.DrawText(e.Graphics, panels[i].Button.Text ?? panels[i].Button.PanelHeader, Font, new Rectangle(x, rc.Y, rc.Width - x, rc.Height), ForeColor, TextFormatFlags.VerticalCenter);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            var panels = Panels;
            for (int i = 0; i < panels.Count; i++)
                if (ButtonRect(i, panels.Count).Contains(e.Location)) SelectedButtonIndex = i;
        }
    }
}

namespace C1.Win.C1Themes
{
    /// <summary>A theme; the stand-in's themes carry only colours for the controls they are applied to.</summary>
    public class C1Theme
    {
        public Color BackColor { get; set; } = SystemColors.Control;
        public Color ForeColor { get; set; } = SystemColors.ControlText;
    }

    public partial class C1ThemeController
    {
        /// <summary>Applies the theme's colours to the control and all its children.</summary>
        public static void ApplyThemeToControlTree(Control control, C1Theme theme, Func<Control, bool> filter = null, bool themeItself = true)
        {
            if (control == null || theme == null) return;
            if (themeItself && (filter == null || filter(control)))
            {
                control.BackColor = theme.BackColor;
                control.ForeColor = theme.ForeColor;
            }
            foreach (Control c in control.Controls) ApplyThemeToControlTree(c, theme, filter, true);
        }
    }
}
