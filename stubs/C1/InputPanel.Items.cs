// Stand-in for the outside UI library (C1.Win.C1InputPanel): see README.md. Written from its callers.
// The editing items of the input panel, each hosting a standard Windows Forms control.
// "BoundValue" is the item's value as an object, for data bindings that name it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1InputPanel
{
    public enum InputComboBoxStyle { DropDown = 0, DropDownList = 1 }
    [Flags] public enum InputNavigatorItems { }

    public partial class InputTextBox : InputHost<TextBox>
    {
        public InputTextBox() { Inner.TextChanged += (s, e) => BoundValueChanged?.Invoke(this, e); }
        public int MaxLength { get => Inner.MaxLength; set => Inner.MaxLength = value; }
        public bool Multiline { get => Inner.Multiline; set { Inner.Multiline = value; Inner.ScrollBars = value ? ScrollBars.Vertical : ScrollBars.None; } }
        public bool ReadOnly { get => Inner.ReadOnly; set => Inner.ReadOnly = value; }
        public object BoundValue { get => Text; set => Text = value is DBNull ? "" : Convert.ToString(value); }
        public event EventHandler BoundValueChanged;
    }

    /// <summary>
    /// A number box. Value is kept within Minimum and Maximum (a value outside is moved to the
    /// nearer limit, never refused). ValueChanged follows every change of Value; ChangeCommitted
    /// only a change the user made (Enter, leaving the box, the spin buttons or the arrow keys).
    /// </summary>
    public partial class InputNumericBox : InputHost<TextBox>
    {
        private readonly SpinButtons spin = new SpinButtons { Dock = DockStyle.Right };
        private decimal value, minimum, maximum = 100, increment = 1;
        private int decimalPlaces = -1;
        private string format, errorText;
        private bool valueIsNull, readOnly;

        public InputNumericBox()
        {
            Inner.TextAlign = HorizontalAlignment.Right;
            Controls.Add(spin);
            spin.Step += dir => Step(dir);
            Inner.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) Commit();
                else if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) { Step(e.KeyCode == Keys.Up ? 1 : -1); e.Handled = true; }
            };
            Inner.Leave += (s, e) => Commit();
            ShowText();
        }

        public event EventHandler ValueChanged, ChangeCommitted, BoundValueChanged;

        public decimal Value { get => value; set => SetValue(value, false); }
        public decimal Minimum { get => minimum; set { minimum = value; if (maximum < value) maximum = value; SetValue(this.value, false); } }
        public decimal Maximum { get => maximum; set { maximum = value; if (minimum > value) minimum = value; SetValue(this.value, false); } }
        public decimal Increment { get => increment; set => increment = value; }
        /// <summary>Decimals shown; below 0 (the default) shows as many as the value has.</summary>
        public int DecimalPlaces { get => decimalPlaces; set { decimalPlaces = value; ShowText(); } }
        /// <summary>A .NET number format for the shown text (e.g. "n", "0.000"); it wins over DecimalPlaces.</summary>
        public string Format { get => format; set { format = value; ShowText(); } }
        public bool ShowSpinButtons { get => spin.Visible; set => spin.Visible = value; }
        public bool ReadOnly { get => readOnly; set { readOnly = value; Inner.ReadOnly = value; } }
        /// <summary>True shows an empty box; Value keeps its number.</summary>
        public bool ValueIsNull { get => valueIsNull; set { valueIsNull = value; ShowText(); } }
        public object BoundValue
        {
            get => valueIsNull ? null : (object)value;
            set { if (value == null || value is DBNull) ValueIsNull = true; else SetValue(Convert.ToDecimal(value, CultureInfo.CurrentCulture), false); }
        }

        /// <summary>A non-empty error text frames the box in red and shows as its tooltip.</summary>
        public string ErrorText
        {
            get => errorText;
            set
            {
                errorText = value;
                bool error = !string.IsNullOrEmpty(value);
                Padding = new Padding(error ? 1 : 0);
                BackColor = error ? Color.Red : Color.Empty;
                C1.Framework.Tips.Set(Inner, error ? value : ToolTipText);
            }
        }

        private void SetValue(decimal v, bool byUser)
        {
            v = Math.Min(maximum, Math.Max(minimum, v));
            bool changed = v != value || valueIsNull;
            value = v;
            valueIsNull = false;
            ShowText();
            if (!changed) return;
            ValueChanged?.Invoke(this, EventArgs.Empty);
            BoundValueChanged?.Invoke(this, EventArgs.Empty);
            if (byUser) ChangeCommitted?.Invoke(this, EventArgs.Empty);
        }

        private string Shown(decimal v) =>
            !string.IsNullOrEmpty(format) ? v.ToString(format, CultureInfo.CurrentCulture)
            : v.ToString(decimalPlaces >= 0 ? "N" + decimalPlaces : "#,##0.############", CultureInfo.CurrentCulture);

        private void ShowText() => Inner.Text = valueIsNull ? "" : Shown(value);

        /// <summary>Takes the typed text as the new value; text that is no number shows the old value again.</summary>
        private void Commit()
        {
            if (readOnly || Inner.Text == (valueIsNull ? "" : Shown(value))) return;
            if (decimal.TryParse(Inner.Text, NumberStyles.Number, CultureInfo.CurrentCulture, out decimal v)) SetValue(v, true);
            else ShowText();
        }

        private void Step(int dir)
        {
            if (readOnly || !Enabled || !GroupEnabled) return;
            Commit();
            SetValue(value + dir * increment, true);
        }
    }

    /// <summary>Two small arrow buttons, up above down.</summary>
    internal sealed class SpinButtons : Control
    {
        internal event Action<int> Step;
        internal SpinButtons() { Width = 16; SetStyle(ControlStyles.Selectable, false); }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left) Step?.Invoke(e.Y < Height / 2 ? 1 : -1);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            int h = Height / 2;
            ControlPaint.DrawScrollButton(e.Graphics, 0, 0, Width, h, ScrollButton.Up, Enabled ? ButtonState.Normal : ButtonState.Inactive);
            ControlPaint.DrawScrollButton(e.Graphics, 0, h, Width, Height - h, ScrollButton.Down, Enabled ? ButtonState.Normal : ButtonState.Inactive);
        }
    }

    /// <summary>The entries of an input combo box.</summary>
    public partial class InputComboItemCollection
    {
        private readonly ComboBox box;
        internal InputComboItemCollection(ComboBox box) { this.box = box; }
        public int Count => box.Items.Count;
        public void AddText(string text) => box.Items.Add(text);
        public void Clear() => box.Items.Clear();
    }

    /// <summary>
    /// A combo box. Setting Text selects the entry with that text (none if there is no such entry
    /// in a drop-down list). SelectedIndexChanged follows every change of the selection;
    /// ChangeCommitted only a choice the user made.
    /// </summary>
    public partial class InputComboBox : InputHost<ComboBox>
    {
        public InputComboBox()
        {
            Items = new InputComboItemCollection(Inner);
            Inner.SelectedIndexChanged += (s, e) => SelectedIndexChanged?.Invoke(this, e);
            Inner.SelectionChangeCommitted += (s, e) => ChangeCommitted?.Invoke(this, e);
        }

        public event EventHandler SelectedIndexChanged, ChangeCommitted;
        public InputComboItemCollection Items { get; }
        public object DataSource { get => Inner.DataSource; set => Inner.DataSource = value; }
        public InputComboBoxStyle DropDownStyle
        {
            get => Inner.DropDownStyle == ComboBoxStyle.DropDownList ? InputComboBoxStyle.DropDownList : InputComboBoxStyle.DropDown;
            set => Inner.DropDownStyle = value == InputComboBoxStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
        }
        /// <summary>True keeps the shown entry from being changed.</summary>
        public bool ReadOnly { get => !Inner.Enabled; set => Inner.Enabled = !value; }

        public override string Text
        {
            get => Inner.Text;
            set
            {
                int i = Inner.FindStringExact(value ?? "");
                if (i >= 0 || Inner.DropDownStyle == ComboBoxStyle.DropDownList) Inner.SelectedIndex = i;
                else { Inner.SelectedIndex = -1; Inner.Text = value; }
            }
        }
    }

    /// <summary>
    /// A radio button, exclusive among the panel's radio buttons of the same GroupName. CheckedChanged
    /// follows every change of Checked; SelectedIndexChanged is raised once per new choice, by the
    /// button that became checked.
    /// </summary>
    public partial class InputRadioButton : InputHost<RadioButton>
    {
        public InputRadioButton()
        {
            Inner.AutoCheck = false;
            Inner.Click += (s, e) => Checked = true;
            Inner.CheckedChanged += (s, e) => OnInnerChanged();
        }

        public event EventHandler CheckedChanged, SelectedIndexChanged;
        public string GroupName { get; set; }
        public bool Checked { get => Inner.Checked; set => Inner.Checked = value; }
        protected override int NaturalWidth => TextWidth(Text, 26);

        private void OnInnerChanged()
        {
            if (Checked && Panel != null)
                foreach (InputRadioButton other in Panel.Items.OfType<InputRadioButton>())
                    if (other != this && (other.GroupName ?? "") == (GroupName ?? "")) other.Checked = false;
            CheckedChanged?.Invoke(this, EventArgs.Empty);
            if (Checked) SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    public partial class InputCheckBox : InputHost<CheckBox>
    {
        public InputCheckBox()
        {
            Inner.CheckedChanged += (s, e) => { CheckedChanged?.Invoke(this, e); BoundValueChanged?.Invoke(this, e); };
        }
        public event EventHandler CheckedChanged, BoundValueChanged;
        public bool Checked { get => Inner.Checked; set => Inner.Checked = value; }
        public object BoundValue { get => Checked; set => Checked = value != null && !(value is DBNull) && Convert.ToBoolean(value); }
        protected override int NaturalWidth => TextWidth(Text, 26);
    }

    public partial class InputButton : InputHost<Button>
    {
        public InputButton() { Inner.Click += (s, e) => OnClick(e); }
        public Image Image { get => Inner.Image; set => Inner.Image = value; }
        protected override int NaturalWidth => Math.Max(26, TextWidth(Text, 16));
        protected override int NaturalHeight => 24;
    }

    public partial class InputImage : InputHost<PictureBox>
    {
        public InputImage() { Inner.SizeMode = PictureBoxSizeMode.Zoom; }
        public Image Image { get => Inner.Image; set { Inner.Image = value; BoundValueChanged?.Invoke(this, EventArgs.Empty); } }
        public object BoundValue { get => Image; set => Image = value as Image; }
        public event EventHandler BoundValueChanged;
    }

    /// <summary>Record navigation over a list (first, previous, position, next, last, add, delete).</summary>
    public partial class InputDataNavigator : InputComponent
    {
        private readonly BindingNavigator nav = new BindingNavigator(true) { Dock = DockStyle.Fill, BindingSource = new BindingSource() };

        public InputDataNavigator()
        {
            Controls.Add(nav);
            nav.BindingSource.PositionChanged += (s, e) => PositionChanged?.Invoke(this, e);
        }

        public event EventHandler PositionChanged;
        protected override int NaturalWidth => 260;
        protected override int NaturalHeight => 25;
        public object DataSource { get => nav.BindingSource.DataSource; set => nav.BindingSource.DataSource = value; }
        public int Position { get => nav.BindingSource.Position; set => nav.BindingSource.Position = value; }
        public void SetDataBinding(object dataSource, string dataMember)
        {
            nav.BindingSource.DataSource = dataSource;
            nav.BindingSource.DataMember = dataMember;
        }

        public InputNavigatorItems NavigatorItems { get; set; }
        public bool ShowEditButton { get; set; }
        public Image MoveFirstImage { get => nav.MoveFirstItem.Image; set => nav.MoveFirstItem.Image = value; }
        public Image MovePreviousImage { get => nav.MovePreviousItem.Image; set => nav.MovePreviousItem.Image = value; }
        public Image MoveNextImage { get => nav.MoveNextItem.Image; set => nav.MoveNextItem.Image = value; }
        public Image MoveLastImage { get => nav.MoveLastItem.Image; set => nav.MoveLastItem.Image = value; }
        public Image AddNewImage { get => nav.AddNewItem.Image; set => nav.AddNewItem.Image = value; }
        public Image DeleteImage { get => nav.DeleteItem.Image; set => nav.DeleteItem.Image = value; }
        public string MoveFirstToolTip { get => nav.MoveFirstItem.ToolTipText; set => nav.MoveFirstItem.ToolTipText = value; }
        public string MovePreviousToolTip { get => nav.MovePreviousItem.ToolTipText; set => nav.MovePreviousItem.ToolTipText = value; }
        public string MoveNextToolTip { get => nav.MoveNextItem.ToolTipText; set => nav.MoveNextItem.ToolTipText = value; }
        public string MoveLastToolTip { get => nav.MoveLastItem.ToolTipText; set => nav.MoveLastItem.ToolTipText = value; }
        public string AddNewToolTip { get => nav.AddNewItem.ToolTipText; set => nav.AddNewItem.ToolTipText = value; }
        public string DeleteToolTip { get => nav.DeleteItem.ToolTipText; set => nav.DeleteItem.ToolTipText = value; }
        // Edit, apply, cancel, reload and save have no button here; their pictures and tips are only kept.
        public Image EditImage { get; set; }
        public Image ApplyImage { get; set; }
        public Image CancelImage { get; set; }
        public Image ReloadImage { get; set; }
        public Image SaveImage { get; set; }
        public string EditToolTip { get; set; }
        public string ApplyToolTip { get; set; }
        public string CancelToolTip { get; set; }
        public string ReloadToolTip { get; set; }
        public string SaveToolTip { get; set; }
    }
}
