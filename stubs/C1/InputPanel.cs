// Stand-in for the outside UI library (C1.Win.C1InputPanel): see README.md. Written from its callers.
// The panel lays its items out in rows; every item is a real Windows Forms control.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1InputPanel
{
    public enum BreakType { None = 0, Row = 1, Column = 2, Group = 3 }
    public enum InputContentAlignment { Default = 0, Near = 1, Center = 2, Top = 3, Middle = 4, Bottom = 5, Far = 6 }
    public enum VisualStyle { Custom = 0, System = 1, Office2010Blue = 2, Office2010Black = 3, Office2010Silver = 4 }

    /// <summary>An item of the input panel: a control placed by the panel's layout.</summary>
    public class InputComponent : Control
    {
        public InputComponent() { Height = 22; Width = 100; }
        /// <summary>A Row break ends the line after this item.</summary>
        public BreakType Break { get; set; }
        public InputContentAlignment VerticalAlign { get; set; }
        public InputContentAlignment HorizontalAlign { get; set; }
        internal C1InputPanel Panel;
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); Panel?.PerformLayout(); }
    }

    /// <summary>An item that shows a hosted standard control filling its area.</summary>
    public class InputHost<T> : InputComponent where T : Control, new()
    {
        protected readonly T Inner = new T();
        public InputHost() { Inner.Dock = DockStyle.Fill; Controls.Add(Inner); }
        public override string Text { get => Inner.Text; set => Inner.Text = value; }
    }

    public class InputLabel : InputComponent
    {
        public InputLabel() { Height = 18; }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
        protected override void OnPaint(PaintEventArgs e)
        {
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor,
                TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak | TextFormatFlags.Left);
        }
    }

    public class InputTextBox : InputHost<TextBox>
    {
        public InputTextBox() { Inner.TextChanged += (s, e) => OnTextChanged(e); }
        public int MaxLength { get => Inner.MaxLength; set => Inner.MaxLength = value; }
        public bool Multiline { get => Inner.Multiline; set { Inner.Multiline = value; Inner.ScrollBars = value ? ScrollBars.Vertical : ScrollBars.None; } }
        public bool ReadOnly { get => Inner.ReadOnly; set => Inner.ReadOnly = value; }
    }

    public class InputSeparator : InputComponent
    {
        public InputSeparator() { Height = 8; Break = BreakType.Row; }
        protected override void OnPaint(PaintEventArgs e)
        {
            int y = Height / 2;
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width, y);
        }
    }

    public class InputButton : InputComponent { }
    public class InputCheckBox : InputComponent { }
    public class InputComboBox : InputComponent { public event EventHandler ChangeCommitted; public event EventHandler SelectedIndexChanged; }
    public class InputDataNavigator : InputComponent { }
    public class InputGroupHeader : InputComponent { }
    public class InputImage : InputComponent { }
    public class InputNumericBox : InputComponent { public event EventHandler ChangeCommitted; }
    public class InputRadioButton : InputComponent { public event EventHandler CheckedChanged; public event EventHandler SelectedIndexChanged; }

    public class InputComponentCollection : Collection<InputComponent>
    {
        private readonly C1InputPanel panel;
        internal InputComponentCollection(C1InputPanel panel) { this.panel = panel; }
        protected override void InsertItem(int index, InputComponent item)
        {
            base.InsertItem(index, item);
            item.Panel = panel;
            panel.Controls.Add(item);
            panel.PerformLayout();
        }
        protected override void RemoveItem(int index)
        {
            panel.Controls.Remove(this[index]);
            base.RemoveItem(index);
            panel.PerformLayout();
        }
    }

    /// <summary>A panel that lays its items out left to right; an item with Break = Row ends the line.</summary>
    public class C1InputPanel : C1.Framework.XView, ISupportInitialize
    {
        public C1InputPanel()
        {
            Items = new InputComponentCollection(this);
            AutoScroll = true;
        }
        public InputComponentCollection Items { get; }
        public VisualStyle VisualStyle { get; set; }
        public float DesignScaleFactor { get; set; } = 1f;
        public void BeginInit() { }
        public void EndInit() { PerformLayout(); }


        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            const int gap = 4;
            int x = gap, y = gap, rowHeight = 0;
            foreach (InputComponent item in Items)
            {
                if (!item.Visible) continue;
                item.Location = new Point(x, y);
                rowHeight = Math.Max(rowHeight, item.Height);
                x += item.Width + gap;
                if (item.Break != BreakType.None)
                {
                    x = gap; y += rowHeight + gap; rowHeight = 0;
                }
            }
        }
    }
}
