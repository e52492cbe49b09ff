/*
 * A popup colour picker with three tabs: named web colours, system colours, and a custom page with
 * ARGB spinners and a 7x7 palette of shaded buttons. The chosen colour lives in _color, which list
 * selection, spinner edits, palette clicks and the custom button's BackColor all write to.
 * ShowDialog preselects the tab that matches the current colour and shows the form modelessly.
 * When DoEvents is true, it then pumps messages until the form hides, so the caller reads Color
 * afterwards. Escape, deactivation, a list pick or any button click closes the form.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.FlexReport.FlexObjectDesigners.Common
{
    internal partial class ColorPickerForm : PopupForm
    {
        /// <summary>
        /// Set by the caller before ShowDialog and read after the form closes.
        /// </summary>
        private Color _color;

        /// <summary>
        /// Stays false until ShowDialog has preselected a list item, so that preselection does not
        /// close the form at once.
        /// </summary>
        private bool _canClose;
        /// <summary>
        /// Blocks udR_ValueChanged while the spinners load from _color. Otherwise setting R first
        /// would rebuild _color from the stale G, B and A values.
        /// </summary>
        private bool _initCust;

        #region WebColors and SystemColors

        /// <summary>
        /// Shared by every instance and filled from KnownColor on first use.
        /// </summary>
        private static readonly List<Color> WebColors = new List<Color>();
        private static readonly List<Color> SystemColors = new List<Color>();

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        private void InitWebColors()
        {
            // Only the first form fills the static lists; later forms just copy them into their
            // list boxes.
            if (WebColors.Count == 0 && SystemColors.Count == 0)
            {
                foreach (KnownColor kc in Enum.GetValues(typeof(KnownColor)))
                {
                    Color color = Color.FromKnownColor(kc);
                    if (color.IsSystemColor)
                    {
                        SystemColors.Add(color);
                    }
                    else
                    {
                        WebColors.Add(color);
                    }
                }
                // Only the web list is sorted; system colours keep enum order.
                WebColors.Sort(new ColorComparer());
            }
            foreach (Color color in SystemColors)
            {
                lbSysColors.Items.Add(color);
            }
            foreach (Color color in WebColors)
            {
                lbWebColors.Items.Add(color);
            }
        }
        private void InitCustomColors()
        {
            // GenerateButtons reads colors[col, row], so each first index becomes a column. Column
            // 0 is greys: i*255/6 gives 0, 42, 85, 127, 170, 212, 255. The others ramp as
            // 96+i*159/6: 96, 122, 149, 175, 202, 228, 255.
            Color[,] colors = new Color[7, 7];
            for (int i = 0; i < 7; i++)
            {
                colors[0, i] = Color.FromArgb((i * 255 / 6), (i * 255 / 6), (i * 255 / 6));
            }
            for (int i = 0; i < 7; i++)
            {
                colors[1, i] = Color.FromArgb(96 + (i * 159 / 6), 0, 0);
            }
            for (int i = 0; i < 7; i++)
            {
                colors[2, i] = Color.FromArgb(0, 96 + (i * 159 / 6), 0);
            }
            for (int i = 0; i < 7; i++)
            {
                colors[3, i] = Color.FromArgb(0, 0, 96 + (i * 159 / 6));
            }
            for (int i = 0; i < 7; i++)
            {
                colors[4, i] = Color.FromArgb(0, 96 + (i * 159 / 6), 96 + (i * 159 / 6));
            }
            for (int i = 0; i < 7; i++)
            {
                colors[5, i] = Color.FromArgb(96 + (i * 159 / 6), 0, 96 + (i * 159 / 6));
            }
            for (int i = 0; i < 7; i++)
            {
                colors[6, i] = Color.FromArgb(96 + (i * 159 / 6), 96 + (i * 159 / 6), 0);
            }

            GenerateButtons(pnlPal, 7, 7, colors);
        }

        private void ColorPickerForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Shared by both list boxes. Draws a 20-pixel outlined swatch, then the colour name 24
        /// pixels in.
        /// </summary>
        private void lbWebColors_DrawItem(object sender, DrawItemEventArgs e)
        {
            ListBox lb = sender as ListBox;
            if (lb == null)
            {
                return;
            }
            e.DrawBackground();

            Color color = (Color)lb.Items[e.Index];

            SolidBrush brush = new SolidBrush(color);
            Pen pen = new Pen(e.ForeColor);
            e.Graphics.FillRectangle(brush, e.Bounds.X + 2, e.Bounds.Y + 2, 20, e.Bounds.Height - 4);
            e.Graphics.DrawRectangle(pen, e.Bounds.X + 2, e.Bounds.Y + 2, 20, e.Bounds.Height - 4);
            brush.Color = e.ForeColor;
            e.Graphics.DrawString(color.Name, e.Font, brush, e.Bounds.X + 24, e.Bounds.Y);

            brush.Dispose();
            pen.Dispose();

            if (e.State == DrawItemState.Selected)
            {
                e.DrawFocusRectangle();
            }
        }

        private void lbWebColors_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        private void ColorPickerForm_Deactivate(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Both list boxes use this handler.
        /// </summary>
        private void lbWebColors_SelectedIndexChanged(object sender, EventArgs e)
        {
            ListBox lb = sender as ListBox;
            if (lb == null)
            {
                return;
            }
            _color = (Color)lb.SelectedItem;

            if (_canClose)
                Close();
        }

        public new DialogResult ShowDialog()
        {
            // Color equality also compares known-colour state and name. So an ARGB value that
            // equals a named colour does not match here and falls through to the Custom tab.
            int i = lbWebColors.Items.IndexOf(_color);
            if (i != -1)
            {
                tabControl1.SelectedIndex = 0;
                lbWebColors.SelectedIndex = i;
            }
            else
            {
                i = lbSysColors.Items.IndexOf(_color);
                if (i != -1)
                {
                    tabControl1.SelectedIndex = 1;
                    lbSysColors.SelectedIndex = i;
                }
                else
                {
                    // If the index actually changes, this fires tabControl1_SelectedIndexChanged,
                    // which loads the spinners from _color.
                    tabControl1.SelectedIndex = 2;
                }
            }

            _canClose = true;
            // Modeless Show; the loop below gives modal-like blocking while still letting
            // Deactivate close the popup.
            this.Show();
            if (DoEvents)
            {
                while (Visible)
                {
                    Application.DoEvents();
                }
            }
            return DialogResult;
        }

        /// <summary>
        /// Acts only when the Custom tab becomes selected.
        /// </summary>
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (tabControl1.SelectedTab != tpCustom)
            {
                return;
            }
            _initCust = true;
            udR.Value = _color.R;
            udG.Value = _color.G;
            udB.Value = _color.B;
            udA.Value = _color.A;
            btnCustColor.BackColor = _color;
            _initCust = false;
        }

        private void udR_ValueChanged(object sender, EventArgs e)
        {
            if (_initCust)
            {
                return;
            }
            // FromArgb takes alpha first. Each spinner's Maximum is 255, which keeps all four
            // parts in range.
            _color = Color.FromArgb((int)udA.Value, (int)udR.Value, (int)udG.Value, (int)udB.Value);
            btnCustColor.BackColor = _color;
            btnCustColor.Text = _color.Name;
        }

        private void btnCustColor_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnPalette_Click(object sender, EventArgs e)
        {
            Button btn = sender as Button;
            if (btn == null)
            {
                return;
            }
            // Assigning BackColor fires btnCustColor_BackColorChanged, which copies the colour
            // into _color before Close.
            btnCustColor.BackColor = btn.BackColor;

            Close();
        }

        /// <summary>
        /// Buttons split the control evenly with 4-pixel gaps, starting 2 pixels in. For the
        /// 221x146 panel and 7x7, width is 221/7-4=27 and height is 146/7-4=16.
        /// </summary>
        private void GenerateButtons(Control control, int columnCount, int rowCount, Color[,] colors)
        {
            int btnWidth = control.Width / columnCount - 4;
            int btnHeight = control.Height / rowCount - 4;

            Button[,] btn = new Button[columnCount, rowCount];

            int col_pos = 2;
            for (int col = 0; col < columnCount; col++)
            {
                int row_pos = 2;
                for (int row = 0; row < rowCount; row++)
                {
                    var newbtn = new Button { Size = new Size(btnWidth, btnHeight), Location = new Point(col_pos, row_pos), FlatStyle = FlatStyle.Popup };

                    if (colors != null)
                    {
                        newbtn.BackColor = colors[col, row];
                    }
                    newbtn.Click += btnPalette_Click;

                    control.Controls.Add(newbtn);
                    btn[col, row] = newbtn;

                    row_pos += btnHeight + 4;
                }
                col_pos += btnWidth + 4;
            }
        }

        /// <summary>
        /// Also fires when the tab handler or the spinner handler sets BackColor, which just writes
        /// the same colour back.
        /// </summary>
        private void btnCustColor_BackColorChanged(object sender, EventArgs e)
        {
            _color = btnCustColor.BackColor;
        }
    }
}
