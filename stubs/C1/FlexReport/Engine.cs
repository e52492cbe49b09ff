// Stand-in for the outside report engine (C1.Win.FlexReport): see README.md. Written from the report
// designer's calls. The report's object model: sections, subsections, groups and fields that hold
// their values and parent links; positions and sizes are in twips. Reports are not rendered to pages.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Xml.Serialization;
using C1.Win.C1Document;
using C1.Win.FlexReport.Serialization;
using Rect = C1.Win.Interop.Rect;

namespace C1.Win.FlexReport
{
    /// <summary>Group sections follow the five fixed ones: header 5, footer 6, then 7 and 8...</summary>
    public enum SectionTypeEnum
    {
        Detail = 0, Header = 1, Footer = 2, PageHeader = 3, PageFooter = 4,
        GroupHeader1 = 5, GroupFooter1 = 6, GroupHeader2 = 7, GroupFooter2 = 8, GroupHeader3 = 9, GroupFooter3 = 10,
        GroupHeader4 = 11, GroupFooter4 = 12, GroupHeader5 = 13, GroupFooter5 = 14, GroupHeader6 = 15, GroupFooter6 = 16,
    }
    public enum FieldAlignEnum { LeftTop = 0, CenterTop = 1, RightTop = 2, LeftMiddle = 3, CenterMiddle = 4, RightMiddle = 5, LeftBottom = 6, CenterBottom = 7, RightBottom = 8, General = 9, JustTop = 10, JustMiddle = 11, JustBottom = 12 }
    /// <summary>The nine box positions, numbered as in FieldAlignEnum.</summary>
    public enum PictureAlignEnum { LeftTop = 0, CenterTop = 1, RightTop = 2, LeftMiddle = 3, CenterMiddle = 4, RightMiddle = 5, LeftBottom = 6, CenterBottom = 7, RightBottom = 8 }
    public enum PictureScaleEnum { Clip = 0, Stretch = 1, Scale = 2, Tile = 3 }
    public enum AnchorEnum { TopLeft = 0, TopRight = 1, BottomLeft = 2, BottomRight = 3 }
    public enum CheckBoxEnum { None = 0, CheckBox = 1, CrossBox = 2, RadioButton = 3 }
    public enum ShapeType { None = 0, Rectangle = 1, RoundedRectangle = 2, Ellipse = 3, Line = 4 }
    public enum CheckMarkStyle { None = 0, Check = 1, Cross = 2, Image = 3 }
    public enum ColumnLayoutEnum { Down = 0, Across = 1, Labels = 2 }
    public enum PictureHolderType { Unknown = 0, String = 1, Expression = 2, File = 3, Url = 4 }
    public enum BarCodeEnum
    {
        None, Ansi39, Ansi39x, Code_2_of_5, Code25intlv, Matrix_2_of_5, Code39, Code39x, Code_128_A, Code_128_B, Code_128_C,
        Code_128auto, Code93, Code93x, MSI, PostNet, Codabar, EAN_8, EAN_13, UPC_A, UPC_E0, UPC_E1, RM4SCC, UCCEAN128, QRCode,
        Code49, JapanesePostal, Pdf417, EAN128FNC1, RSS14, RSS14Truncated, RSS14Stacked, RSS14StackedOmnidirectional,
        RSSExpanded, RSSExpandedStacked, RSSLimited, DataMatrix, MicroPDF417, IntelligentMail,
    }

    /// <summary>A value that is either a literal or a script expression.</summary>
    public class ScriptValue<T>
    {
        private T _value;
        private string _expression;
        public ScriptValue() { }
        public ScriptValue(T value) { _value = value; }
        /// <summary>Setting an expression makes this an expression value.</summary>
        public string Expression { get => _expression; set { _expression = value; IsExpression = true; } }
        /// <summary>Setting a value makes this a literal.</summary>
        public T Value { get => _value; set { _value = value; IsExpression = false; } }
        public bool IsExpression { get; set; }
        public string ValueAsString => IsExpression ? _expression : Convert.ToString(_value, CultureInfo.CurrentCulture) ?? string.Empty;
        /// <summary>True when there is something to write: an expression or a non-empty value.</summary>
        public bool ShouldSerialize(object context) => IsExpression ? !string.IsNullOrEmpty(_expression) : _value != null && !(_value is string s && s.Length == 0);
        public override string ToString() => ValueAsString;
        public static implicit operator ScriptValue<T>(T value) => new ScriptValue<T>(value);
        /// <summary>The value, or for a string value that is an expression, the expression.</summary>
        public static explicit operator T(ScriptValue<T> v) => v == null ? default(T) : v.IsExpression && typeof(T) == typeof(string) ? (T)(object)v._expression : v._value;
    }

    public class ScriptStringValue : ScriptValue<string>
    {
        public ScriptStringValue() { }
        public ScriptStringValue(string s) : base(s) { }
        public static implicit operator ScriptStringValue(string s) => new ScriptStringValue(s);
    }

    public class ScriptObjectValue : ScriptValue<object>
    {
        public ScriptObjectValue() { }
        public ScriptObjectValue(object o) : base(o) { }
        public static implicit operator ScriptObjectValue(string s) => new ScriptObjectValue(s);
        public static explicit operator string(ScriptObjectValue v) => v == null ? null : v.IsExpression ? v.Expression : v.Value as string ?? Convert.ToString(v.Value, CultureInfo.CurrentCulture);
    }

    /// <summary>A font description that can be changed part by part.</summary>
    public class FontHolder
    {
        public FontHolder() : this("Arial", 10f) { }
        public FontHolder(string name, float size) { Name = name; Size = size; }
        public FontHolder(FontHolder source, Font font) : this() { if (font != null) Font = font; else if (source != null) Font = source.Font; }
        public string Name { get; set; }
        public float Size { get; set; }
        public bool Bold { get; set; }
        public bool Italic { get; set; }
        public bool Underline { get; set; }
        public bool Strikethrough { get; set; }

        [XmlIgnore]
        public Font Font
        {
            get
            {
                var st = (Bold ? FontStyle.Bold : 0) | (Italic ? FontStyle.Italic : 0) | (Underline ? FontStyle.Underline : 0) | (Strikethrough ? FontStyle.Strikeout : 0);
                return new Font(Name ?? "Arial", Size > 0 ? Size : 10f, st);
            }
            set
            {
                if (value == null) { Reset(); return; }
                Name = value.Name; Size = value.SizeInPoints; Bold = value.Bold; Italic = value.Italic; Underline = value.Underline; Strikethrough = value.Strikeout;
            }
        }

        /// <summary>Back to the default font.</summary>
        public void Reset() { Name = "Arial"; Size = 10f; Bold = Italic = Underline = Strikethrough = false; }

        public static implicit operator Font(FontHolder h) => h?.Font;
        public static implicit operator FontHolder(Font f) => f == null ? null : new FontHolder(null, f);
        public override string ToString() => Name + ", " + Size.ToString(CultureInfo.CurrentCulture) + "pt";
    }

    /// <summary>The source of a picture: a file, URL, expression or an image.</summary>
    public class PictureHolder
    {
        public PictureHolderType Type { get; set; }
        public string StrValue { get; set; }
        public Image Image { get; set; }
    }

    public class BarcodeOptions
    {
        public bool ShowText { get; set; } = true;
        public void AssignFrom(BarcodeOptions o) { if (o != null) Definition.Assign(this, o); }
    }

    public class ReportParameterValues : List<object> { }

    public class GraphicsHolder : IDisposable
    {
        private readonly Bitmap _bmp = new Bitmap(1, 1);
        public GraphicsHolder() { Graphics = Graphics.FromImage(_bmp); }
        public Graphics Graphics { get; }
        public void Dispose() { Graphics.Dispose(); _bmp.Dispose(); }
    }

    /// <summary>Base of all objects of a report definition.</summary>
    public class ReportObject
    {
        public string Name { get; set; }
        public override string ToString() => Name ?? GetType().Name;
    }

    public class StrongNamedReportObject : ReportObject { }

    /// <summary>A named list that finds by name and makes unique names.</summary>
    public class ReportObjectNamedList<T> : Collection<T> where T : ReportObject
    {
        public T this[string name] => FindByName(name);
        public T FindByName(string name) => this.FirstOrDefault(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => FindByName(name) != null;
        public string GetUniqueName()
        {
            var b = typeof(T).Name;
            for (int i = 1; ; i++) if (FindByName(b + i) == null) return b + i;
        }
    }

    /// <summary>A report object with a background and a border.</summary>
    public class VisualReportObject : StrongNamedReportObject
    {
        public C1Brush Background { get; set; }
        public Border Border { get; set; } = new Border();
        public bool Visible { get; set; } = true;
        [XmlIgnore] public virtual C1FlexReport ParentReport { get; set; }
    }

    public class Layout
    {
        /// <summary>Width of a column in twips.</summary>
        public double Width { get; set; } = 9360;
        public int Columns { get; set; } = 1;
        public SizeF PageSize { get; set; } = new SizeF(12240, 15840);
        public double MarginLeft { get; set; } = 1440;
        public double MarginRight { get; set; } = 1440;
        public ColumnLayoutEnum ColumnLayout { get; set; }
    }

    public class DataSource : ReportObject { }

    public class DataSourceCollection : ReportObjectNamedList<DataSource> { }

    public class Group : ReportObject
    {
        [XmlIgnore] public C1FlexReport ParentReport { get; internal set; }
        public string GroupBy { get; set; }
        public bool KeepTogether { get; set; }
        public int Sort { get; set; }
        private int Index => ParentReport?.Groups.IndexOf(this) ?? -1;
        [XmlIgnore] public Section SectionHeader => ParentReport?.Sections[(SectionTypeEnum)(5 + 2 * Index)];
        [XmlIgnore] public Section SectionFooter => ParentReport?.Sections[(SectionTypeEnum)(6 + 2 * Index)];
    }

    /// <summary>Groups; adding one adds its header and footer sections to the report.</summary>
    public class GroupCollection : ReportObjectNamedList<Group>
    {
        private readonly C1FlexReport _report;
        internal GroupCollection(C1FlexReport report) { _report = report; }
        protected override void InsertItem(int index, Group item)
        {
            base.InsertItem(index, item);
            if (_report == null) return;
            item.ParentReport = _report;
            _report.Sections.EnsureGroupSections(Count);
        }
        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            _report?.Sections.TrimGroupSections(Count);
        }
    }

    public class Section : VisualReportObject
    {
        public Section() { SubSections = new SubSectionCollection(this); }
        public SectionTypeEnum Type { get; set; }
        public bool UseColumnLayout { get; set; }
        public SubSectionCollection SubSections { get; }
        /// <summary>Height of all subsections in twips.</summary>
        [XmlIgnore] public double Height => SubSections.Sum(s => s.Height);
        [XmlIgnore] public override C1FlexReport ParentReport { get; set; }
    }

    public class SectionCollection : Collection<Section>
    {
        private readonly C1FlexReport _report;
        internal SectionCollection(C1FlexReport report) { _report = report; }
        public Section this[SectionTypeEnum type] => FindSection(type);
        public Section FindSection(SectionTypeEnum type) => this.FirstOrDefault(s => s.Type == type);
        protected override void InsertItem(int index, Section item) { item.ParentReport = _report; base.InsertItem(index, item); }

        internal Section Add(SectionTypeEnum type)
        {
            var s = new Section { Type = type, Name = type.ToString() };
            s.SubSections.Add();
            Add(s);
            return s;
        }

        internal void EnsureGroupSections(int groups)
        {
            for (int i = 0; i < groups; i++)
                for (int k = 5 + 2 * i; k <= 6 + 2 * i; k++)
                    if (FindSection((SectionTypeEnum)k) == null) Add((SectionTypeEnum)k);
        }

        internal void TrimGroupSections(int groups)
        {
            for (int i = Count - 1; i >= 0; i--)
                if ((int)this[i].Type >= 5 + 2 * groups) RemoveAt(i);
        }
    }

    public class SubSection : VisualReportObject
    {
        public SubSection() { Fields = new FieldCollection(this); }
        [XmlIgnore] public Section ParentSection { get; internal set; }
        /// <summary>Height in twips.</summary>
        public double Height { get; set; } = 1440;
        public FieldCollection Fields { get; }
        [XmlIgnore] public int Index => ParentSection?.SubSections.IndexOf(this) ?? -1;
        [XmlIgnore] public override C1FlexReport ParentReport { get => ParentSection?.ParentReport; set { } }
    }

    public class SubSectionCollection : Collection<SubSection>
    {
        private readonly Section _section;
        internal SubSectionCollection(Section section) { _section = section; }
        protected override void InsertItem(int index, SubSection item) { item.ParentSection = _section; base.InsertItem(index, item); }
        public SubSection Add()
        {
            var s = new SubSection();
            Add(s);
            return s;
        }
        public void Move(int from, int to)
        {
            var s = this[from];
            base.RemoveItem(from);
            base.InsertItem(to, s);
        }
    }

    /// <summary>The fields of a subsection (or, read-only, of the whole report).</summary>
    public class FieldCollection : ReportObjectNamedList<FieldBase>
    {
        private readonly SubSection _owner;
        internal FieldCollection(SubSection owner) { _owner = owner; }
        internal FieldCollection(IEnumerable<FieldBase> all) { foreach (var f in all) Items.Add(f); }
        protected override void InsertItem(int index, FieldBase item)
        {
            if (_owner != null) item.SubSection = _owner;
            base.InsertItem(index, item);
        }
        protected override void RemoveItem(int index)
        {
            if (_owner != null && this[index].SubSection == _owner) this[index].SubSection = null;
            base.RemoveItem(index);
        }
    }

    /// <summary>
    /// The report definition. A new report has the five fixed sections with one subsection each.
    /// </summary>
    public partial class C1FlexReport
    {
        public C1FlexReport()
        {
            Sections = new SectionCollection(this);
            Groups = new GroupCollection(this);
            Init();
        }

        private void Init()
        {
            foreach (var t in new[] { SectionTypeEnum.Header, SectionTypeEnum.PageHeader, SectionTypeEnum.Detail, SectionTypeEnum.PageFooter, SectionTypeEnum.Footer })
                Sections.Add(t);
        }

        public Layout Layout { get; private set; } = new Layout();
        public SectionCollection Sections { get; }
        public GroupCollection Groups { get; }
        public DataSourceCollection DataSources { get; } = new DataSourceCollection();
        public string DataSourceName { get; set; }
        public FontHolder Font { get; set; } = new FontHolder();
        public CultureInfo ActualCulture => CultureInfo.CurrentCulture;

        /// <summary>All fields of all sections (a snapshot; add fields through a subsection).</summary>
        public FieldCollection Fields => new FieldCollection(Sections.SelectMany(s => s.SubSections).SelectMany(ss => ss.Fields));

        /// <summary>
        /// Empty in this stub, and so is EndUpdate, so a change made between the two takes effect
        /// at once. In the library the pair suspends updating of the report until EndUpdate is
        /// called.
        /// </summary>
        public void BeginUpdate() { }
        public void EndUpdate() { }

        public string ValueToString(object value) => value == null ? string.Empty : Convert.ToString(value, ActualCulture);

        public static GraphicsHolder CreateMeasurementGraphics() => new GraphicsHolder();

        /// <summary>Raised when Clear has reset the definition.</summary>
        public event EventHandler ReportRefresh;

        /// <summary>Removes all sections, fields, groups and data sources, leaving the fixed empty sections.</summary>
        public void Clear()
        {
            Groups.Clear();
            Sections.Clear();
            DataSources.Clear();
            Layout = new Layout();
            Init();
            ReportRefresh?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Makes this report a deep copy of the definition of source.</summary>
        public void CopyDefinitionFrom(C1FlexReport source)
        {
            if (source == null || source == this) return;
            ReportName = source.ReportName;
            DataSourceName = source.DataSourceName;
            Font = Definition.Copy(source.Font);
            Layout = Definition.Copy(source.Layout);
            Groups.Clear();
            Sections.Clear();
            foreach (var s in source.Sections) Sections.Add(Definition.Copy(s));
            foreach (var g in source.Groups) Groups.Add(Definition.Copy(g));
            DataSources.Clear();
            foreach (var d in source.DataSources) DataSources.Add(Definition.Copy(d));
        }
    }

    /// <summary>Base of all fields. Position and size are in twips.</summary>
    public class FieldBase : VisualReportObject
    {
        [XmlIgnore] public SubSection SubSection { get; internal set; }
        public double Left { get; set; }
        public double Top { get; set; }
        public double Width { get; set; } = 1440;
        public double Height { get; set; } = 300;
        [XmlIgnore] public double Right => Left + Width;
        [XmlIgnore] public double Bottom => Top + Height;
        public AnchorEnum Anchor { get; set; }
        public double MarginLeft { get; set; }
        public double MarginTop { get; set; }
        public double MarginRight { get; set; }
        public double MarginBottom { get; set; }
        public bool RightToLeft { get; set; }
        [XmlIgnore] public bool ActualRightToLeft => RightToLeft;
        [XmlIgnore] public override C1FlexReport ParentReport { get => SubSection?.ParentReport ?? _report; set => _report = value; }
        private C1FlexReport _report;
        /// <summary>Type of the section the field is in.</summary>
        [XmlIgnore] public SectionTypeEnum _section => SubSection?.ParentSection?.Type ?? SectionTypeEnum.Detail;
        /// <summary>Index of the subsection the field is in.</summary>
        [XmlIgnore] public int _subSectionIndex => SubSection?.Index ?? 0;

        /// <summary>Raised when a property of the field changes.</summary>
        public event EventHandler PropertyChanged;
        protected void OnPropertyChanged() => PropertyChanged?.Invoke(this, EventArgs.Empty);

        /// <summary>Moves the field to the end (front) or start (back) of its subsection's list.</summary>
        public void SetZOrder(bool front)
        {
            var list = SubSection?.Fields;
            if (list == null) return;
            list.Remove(this);
            if (front) list.Add(this); else list.Insert(0, this);
        }

        /// <summary>A deep copy that belongs to no subsection.</summary>
        public FieldBase Clone() => Definition.Copy(this);
    }

    public class TextFieldBase : FieldBase
    {
        public FieldAlignEnum Align { get; set; } = FieldAlignEnum.LeftTop;
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
        public float TextAngle { get; set; }
        public bool WordWrap { get; set; } = true;
        public WritingMode WritingMode { get; set; }
        public double LineSpacing { get; set; } = 100;
        public TextFitMode TextFitMode { get; set; }
        public string Format { get; set; }
    }

    public class TextField : TextFieldBase
    {
        public ScriptObjectValue Text { get; set; } = new ScriptObjectValue(string.Empty);
    }

    public class ParagraphItem : ReportObject
    {
        public virtual void OnDataPropertyChanged() { }
    }

    /// <summary>A run of a paragraph: a literal or an expression with its own font and colours.</summary>
    public class ParagraphText : ParagraphItem
    {
        private ScriptObjectValue _text = new ScriptObjectValue(string.Empty);
        public ScriptObjectValue Text { get => _text; set { _text = value ?? new ScriptObjectValue(string.Empty); OnDataPropertyChanged(); } }
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
        public C1Brush Background { get; set; }
        [XmlIgnore] public Color BackColor { get => (Background as C1SolidBrush)?.Color ?? Color.Transparent; set => Background = value.A == 0 ? null : new C1SolidBrush(value); }

        /// <summary>The run's data as a string (read back by ReadFromString).</summary>
        public string WriteDataToString() => Definition.WriteObject("ParagraphText", this, null).ToString(System.Xml.Linq.SaveOptions.DisableFormatting);

        public void ReadFromString(string data)
        {
            Definition.ReadProperties(System.Xml.Linq.XElement.Parse(data), this);
            OnDataPropertyChanged();
        }
    }

    public class ParagraphField : TextFieldBase
    {
        public List<ParagraphItem> Content { get; } = new List<ParagraphItem>();

        /// <summary>Changes the font of the field and of every text run; null leaves a part as it is.</summary>
        public void SetFont(string name, float? size, bool absolute, bool? bold, bool? italic, bool? underline, bool? strikeout, object reserved)
        {
            foreach (var f in new[] { Font }.Concat(Content.OfType<ParagraphText>().Select(p => p.Font)))
            {
                if (name != null) f.Name = name;
                if (size.HasValue) f.Size = absolute ? size.Value : Math.Max(1, f.Size + size.Value);
                if (bold.HasValue) f.Bold = bold.Value;
                if (italic.HasValue) f.Italic = italic.Value;
                if (underline.HasValue) f.Underline = underline.Value;
                if (strikeout.HasValue) f.Strikethrough = strikeout.Value;
            }
        }
    }

    public class RtfField : FieldBase
    {
        public ScriptStringValue Text { get; set; } = new ScriptStringValue(string.Empty);
        public FieldAlignEnum Align { get; set; } = FieldAlignEnum.LeftTop;
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public bool DetectUrls { get; set; }

        /// <summary>RTF text as is, or plain text wrapped in RTF with the font, colour and alignment.</summary>
        public static string GetRichTextString(string text, Font font, Color foreColor, FieldAlignEnum align)
        {
            text = text ?? string.Empty;
            if (text.StartsWith("{\\rtf", StringComparison.Ordinal)) return text;
            var sb = new System.Text.StringBuilder();
            foreach (char c in text)
            {
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c == '\n') sb.Append("\\par ");
                else if (c == '\r') continue;
                else if (c > 127) sb.Append("\\u").Append((int)c).Append('?');
                else sb.Append(c);
            }
            var h = DesignerAlign(align);
            return string.Format(CultureInfo.InvariantCulture, "{{\\rtf1\\ansi{{\\fonttbl{{\\f0 {0};}}}}{{\\colortbl;\\red{1}\\green{2}\\blue{3};}}\\{4}\\f0\\fs{5}\\cf1 {6}}}",
                font?.Name ?? "Arial", foreColor.R, foreColor.G, foreColor.B, h, (int)Math.Round((font?.SizeInPoints ?? 10) * 2), sb);
        }

        private static string DesignerAlign(FieldAlignEnum a)
        {
            int i = (int)a;
            return i >= 10 ? "qj" : i > 8 ? "ql" : (i % 3) == 1 ? "qc" : (i % 3) == 2 ? "qr" : "ql";
        }
    }

    public class ImageField : FieldBase
    {
        public object Picture { get; set; }
        public PictureAlignEnum PictureAlign { get; set; } = PictureAlignEnum.CenterMiddle;
        public PictureScaleEnum PictureScale { get; set; } = PictureScaleEnum.Scale;
    }

    public class BarCodeField : FieldBase
    {
        public ScriptStringValue Text { get; set; } = new ScriptStringValue(string.Empty);
        public BarCodeEnum BarCode { get; set; } = BarCodeEnum.Code39;
        public BarcodeOptions BarcodeOptions { get; set; } = new BarcodeOptions();
        public PictureAlignEnum Align { get; set; } = PictureAlignEnum.CenterMiddle;
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
    }

    public class CheckMark
    {
        public CheckMarkStyle Style { get; set; } = CheckMarkStyle.Check;
        public object CheckedImage { get; set; }
        public object UncheckedImage { get; set; }
        public object IndeterminateImage { get; set; }
        public FontHolder Font { get; set; } = new FontHolder("Arial", 10f);
        public void AssignFrom(CheckMark m) { if (m != null) Definition.Assign(this, m); }
    }

    /// <summary>A check box with a caption; the mark is a symbol or an image.</summary>
    public class CheckBoxField : TextFieldBase
    {
        public ScriptStringValue Text { get; set; } = new ScriptStringValue(string.Empty);
        public ScriptObjectValue Value { get; set; } = new ScriptObjectValue(false);
        public CheckMark CheckMark { get; set; } = new CheckMark();
        public PictureAlignEnum CheckAlign { get; set; } = PictureAlignEnum.LeftMiddle;
        public bool ThreeState { get; set; }

        /// <summary>The size of the mark in twips (the mark font's height, square).</summary>
        public void GetCheckMarkSize(object graphics, int dpi, object a, object b, object c, ref Interop.Size size)
        {
            double twips = CheckMark.Font.Size * 20;
            size = new Interop.Size(twips, twips);
        }

        /// <summary>Splits bounds into the mark box (at the CheckAlign side) and the caption box.</summary>
        public void GetBounds(Interop.Size markSize, Rect bounds, double gap, ref Rect markBounds, ref Rect textBounds)
        {
            int col = (int)CheckAlign % 3, row = (int)CheckAlign / 3;
            double y = bounds.Y + (row == 1 ? (bounds.Height - markSize.Height) / 2 : row == 2 ? bounds.Height - markSize.Height : 0);
            if (col == 2)
            {
                markBounds = new Rect(bounds.Right - markSize.Width, y, markSize.Width, markSize.Height);
                textBounds = new Rect(bounds.X, bounds.Y, Math.Max(0, bounds.Width - markSize.Width - gap), bounds.Height);
            }
            else
            {
                markBounds = new Rect(bounds.X, y, markSize.Width, markSize.Height);
                textBounds = new Rect(bounds.X + markSize.Width + gap, bounds.Y, Math.Max(0, bounds.Width - markSize.Width - gap), bounds.Height);
            }
        }

        private object StateImage() => Value?.Value is bool b ? (b ? CheckMark.CheckedImage : CheckMark.UncheckedImage) : CheckMark.IndeterminateImage;

        public class MarkImage { public C1Image Image; }

        /// <summary>The image for the current state, or null when there is none.</summary>
        public MarkImage GetCheckMarkImage(int dpi, object context)
        {
            var img = (StateImage() as PictureHolder)?.Image ?? StateImage() as Image;
            return img == null ? null : new MarkImage { Image = new C1Image(img) };
        }

        /// <summary>The symbol for the current state.</summary>
        public string GetCheckMarkSymbol(int dpi)
        {
            bool? state = Value?.Value as bool?;
            if (state == false) return "\u2610";
            return CheckMark.Style == CheckMarkStyle.Cross ? "\u2612" : "\u2611";
        }
    }

    /// <summary>A drawn shape; Draw paints it into bounds.</summary>
    public class ShapeBase
    {
        public ShapeType Type { get; set; } = ShapeType.Rectangle;
        public void AssignFrom(ShapeBase s) { if (s != null) Definition.Assign(this, s); }

        public void Draw(C1Document.Util.C1DXGraphics g, Rect bounds, Color color, double width, C1Document.DashStyle style, object background)
        {
            var gr = g.Graphics;
            if (gr == null || bounds.IsEmpty && Type != ShapeType.Line) return;
            var rc = bounds.ToRectangleF();
            var brush = (background as C1Brush)?.CreateBrush(rc) ?? (background is Color c && c.A != 0 ? new SolidBrush(c) : null);
            using (brush)
            using (var pen = style == C1Document.DashStyle.None || width <= 0 ? null : new Pen(color, (float)width))
            {
                switch (Type)
                {
                    case ShapeType.Ellipse:
                        if (brush != null) gr.FillEllipse(brush, rc);
                        if (pen != null) gr.DrawEllipse(pen, rc.X, rc.Y, rc.Width, rc.Height);
                        break;
                    case ShapeType.Line:
                        if (pen != null) gr.DrawLine(pen, rc.Left, rc.Top, rc.Right, rc.Bottom);
                        break;
                    // RoundedRectangle falls to this default case, so this stub paints it with
                    // square corners, where the library draws the corners rounded.
                    default:
                        if (brush != null) gr.FillRectangle(brush, rc);
                        if (pen != null) gr.DrawRectangle(pen, rc.X, rc.Y, rc.Width, rc.Height);
                        break;
                }
            }
        }
    }

    public class ShapeField : FieldBase
    {
        public ShapeBase Shape { get; set; } = new ShapeBase();
        [XmlIgnore] public ShapeType ShapeType => Shape?.Type ?? ShapeType.None;
        /// <summary>The outline; its width is in pixels.</summary>
        public Line Line { get; set; } = new Line(1, Color.Black, C1Document.DashStyle.Solid);
        public C1Brush ShapeBackground { get; set; } = new C1SolidBrush(Color.Transparent);
    }

    public class SubreportField : FieldBase
    {
        public C1FlexReport Subreport { get; set; }
        public ScriptStringValue SubreportFilter { get; set; } = new ScriptStringValue { Expression = string.Empty };
        public ReportParameterValues ParameterValues { get; } = new ReportParameterValues();
    }

    /// <summary>
    /// The classic all-purpose field: text (or an expression), picture, check box, bar code, shape
    /// or subreport.
    /// </summary>
    public class Field : FieldBase
    {
        public string Text { get; set; } = string.Empty;
        public bool Calculated { get; set; }
        public object Picture { get; set; }
        public C1FlexReport Subreport { get; set; }
        public FontHolder Font { get; set; } = new FontHolder();
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public FieldAlignEnum Align { get; set; } = FieldAlignEnum.LeftTop;
        public float TextAngle { get; set; }
        public bool WordWrap { get; set; } = true;
        public WritingMode WritingMode { get; set; }
        public PictureAlignEnum PictureAlign { get; set; } = PictureAlignEnum.CenterMiddle;
        public PictureScaleEnum PictureScale { get; set; } = PictureScaleEnum.Scale;
        public double LineSpacing { get; set; } = 100;
        public string Format { get; set; }
        public bool RTF { get; set; }
        public CheckBoxEnum CheckBox { get; set; }
        public BarCodeEnum BarCode { get; set; }
        public BarcodeOptions BarcodeOptions { get; set; } = new BarcodeOptions();
        public ShapeBase Shape { get; set; }
        [XmlIgnore] public ShapeType ShapeType => Shape?.Type ?? ShapeType.None;

        /// <summary>
        /// What the designer shows: a file picture is loaded when it exists (dispose tells the
        /// caller the image is its own); the text stays as it is.
        /// </summary>
        public void GetDesignerRenderContent(ref string text, ref Image image, ref bool dispose)
        {
            if (image == null && Picture is PictureHolder ph && ph.Type == PictureHolderType.File && System.IO.File.Exists(ph.StrValue ?? ""))
            {
                try { image = Image.FromFile(ph.StrValue); dispose = true; }
                catch (OutOfMemoryException) { }
            }
            else if (image == null && Picture is Image img) image = img;
        }
    }

    public static class Utils
    {
        /// <summary>Splits a field alignment into text and line alignment (General: numbers right).</summary>
        public static void FieldAlignEnumToDocAlign(FieldAlignEnum align, object value, out AlignHorzEnum horz, out AlignVertEnum vert)
        {
            int i = (int)align;
            if (align == FieldAlignEnum.General)
            {
                horz = value is string || value == null ? AlignHorzEnum.Left : AlignHorzEnum.Right;
                vert = AlignVertEnum.Top;
                return;
            }
            if (i >= 10) { horz = AlignHorzEnum.Justify; vert = (AlignVertEnum)(i - 10 == 1 ? 1 : i - 10 == 2 ? 2 : 0); return; }
            horz = (AlignHorzEnum)(i % 3);
            vert = (AlignVertEnum)(i / 3);
        }

        public static double FromTwips(double twips, double dpi) => twips * dpi / 1440d;

        public static ImageAlign PicturePropsToImageAlign(PictureScaleEnum scale, PictureAlignEnum align)
            => new ImageAlign
            {
                Stretch = scale == PictureScaleEnum.Stretch,
                KeepAspect = scale == PictureScaleEnum.Scale,
                Tile = scale == PictureScaleEnum.Tile,
                Horz = (AlignHorzEnum)((int)align % 3),
                Vert = (AlignVertEnum)((int)align / 3),
            };

        /// <summary>The horizontal part gives the bars' alignment; the text follows it.</summary>
        public static void PictureAlignToBarCodeAlign(PictureAlignEnum align, out BarcodeAlign bars, out BarcodeAlign text)
        {
            bars = (BarcodeAlign)((int)align % 3);
            text = bars;
        }
    }

    /// <summary>Draws a bar code: a bar pattern made from the text, with the text under it.</summary>
    public class BarcodeExRenderer
    {
        private readonly C1Document.Util.C1DXGraphics _g;
        private readonly BarcodeOptions _options;
        private readonly C1TextFormat _format;

        public BarcodeExRenderer(C1Document.Util.C1DXGraphics g, BarcodeOptions options, C1TextFormat textFormat, UnitTypeEnum unit, bool a, bool rtl)
        {
            _g = g; _options = options ?? new BarcodeOptions(); _format = textFormat;
        }

        /// <summary>
        /// The codeType and context arguments are ignored in this stub, so the result is not the
        /// named symbology that the library draws. Each character gives its low seven bits, high
        /// bit first, and each bit is followed by a blank module. For example, "AB" in a box 320
        /// wide makes 28 modules, each max(1, 320/(28+4)) = 10 wide, or 280 in all. Centred, the
        /// bars therefore start 20 in from the box's left edge.
        /// </summary>
        public void Draw(Rect bounds, string text, string codeType, BarcodeAlign align, BarcodeAlign textAlign, object context)
        {
            var gr = _g.Graphics;
            if (gr == null || bounds.IsEmpty || string.IsNullOrEmpty(text)) return;
            var bits = new List<bool>();
            foreach (char ch in text)
                for (int b = 6; b >= 0; b--) { bits.Add(((ch >> b) & 1) == 1); bits.Add(false); }
            using (var font = _format.CreateFont())
            {
                float textH = _options.ShowText ? font.GetHeight(gr) : 0;
                float module = Math.Max(1f, (float)bounds.Width / (bits.Count + 4));
                float total = module * bits.Count;
                float x0 = (float)bounds.X + (align == BarcodeAlign.Center ? ((float)bounds.Width - total) / 2 : align == BarcodeAlign.Right ? (float)bounds.Width - total : 0);
                float h = Math.Max(1f, (float)bounds.Height - textH);
                using (var b = new SolidBrush(_format.ForeColor.IsEmpty ? Color.Black : _format.ForeColor))
                {
                    for (int i = 0; i < bits.Count; i++)
                        if (bits[i]) gr.FillRectangle(b, x0 + i * module, (float)bounds.Y, module, h);
                    if (_options.ShowText)
                    {
                        var sf = new StringFormat { Alignment = textAlign == BarcodeAlign.Center ? StringAlignment.Center : textAlign == BarcodeAlign.Right ? StringAlignment.Far : StringAlignment.Near };
                        gr.DrawString(text, font, b, new RectangleF((float)bounds.X, (float)bounds.Y + h, (float)bounds.Width, textH), sf);
                    }
                }
            }
        }
    }
}
