/*
 * Designer for a TextField. It copies text styling from other field kinds, backs the in-place text
 * editor and the font and colour commands, and draws a design-time preview of the text. The field
 * counts as data-bound when its Text holds an expression. The preview then shows the raw
 * expression, while a literal value is formatted with the field's Format and the report culture.
 * Font edits change the field's Font object directly.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Util.DX.Direct2D;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class TextFieldDesigner : DesignSourceItem
{
    public TextFieldDesigner(C1FlexReportDesigner r, TextField f)
        : base(r, f)
    {
    }

    public new TextField Field
    {
        get { return (TextField)base.Field; }
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection list = new ContextActionCollection();
        // The only context action edits the Text property as an expression.
        list.Items.Add(CreateEditExpressionCommand(Field, "Text"));
        return list;
    }

    public override void CopyPropertiesFrom(FieldBase field)
    {
        base.CopyPropertiesFrom(field);

        // The branches are tried in order, so a source that is a Field takes the first branch even
        // if it also matches a later type. Only the TextFieldBase branch copies TextFitMode, and
        // an RtfField contributes only alignment, font and fore colour.
        Field f = field as Field;
        if (f != null)
        {
            Field.Align = f.Align;
            Field.Font = f.Font;
            Field.ForeColor = f.ForeColor;
            Field.TextAngle = f.TextAngle;
            Field.WordWrap = f.WordWrap;
            Field.WritingMode = f.WritingMode;
            Field.LineSpacing = f.LineSpacing;
        }
        else if (field is TextFieldBase)
        {
            TextFieldBase tf = (TextFieldBase)field;
            Field.Align = tf.Align;
            Field.Font = tf.Font;
            Field.ForeColor = tf.ForeColor;
            Field.TextAngle = tf.TextAngle;
            Field.WordWrap = tf.WordWrap;
            Field.WritingMode = tf.WritingMode;
            Field.LineSpacing = tf.LineSpacing;
            Field.TextFitMode = tf.TextFitMode;
        }
        else if (field is RtfField)
        {
            RtfField tf = (RtfField)field;
            Field.Align = tf.Align;
            Field.Font = tf.Font;
            Field.ForeColor = tf.ForeColor;
        }
    }

    public override string Description
    {
        get { return GetDataboundLabel(); }
    }

    public override bool IsDatabound
    {
        // A literal Text, such as a fixed caption, is not data-bound; only an expression is.
        get { return Field.Text.IsExpression; }
    }

    public override ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        // The editor receives the expression source for an expression and the literal value
        // otherwise. A literal that is not a string becomes null through the as cast.
        return new ScriptEditorExpressionInfo()
        {
            PropertyName = "Text",
            Text = Field.Text.IsExpression ? Field.Text.Expression : Field.Text.Value as string,
            IsExpression = Field.Text.IsExpression
        };
    }

    public override bool CanEditText { get { return true; } }

    public override void ApplyFontAndColor(InplaceTextEditor editor)
    {
        this.ApplyFont(editor, Field.Font, Field.ForeColor);
    }

    public override string Text
    {
        // Both directions go through explicit conversions between string and ScriptObjectValue.
        get { return (string)Field.Text; }
        set { Field.Text = (ScriptObjectValue)value; }
    }

    public override bool CanEditFont
    {
        get { return true; }
    }
    public override void SetFontName(string value)
    {
        Field.Font.Name = value;
    }
    /// <summary>
    /// When abs is true the size is set outright; when false, value is added as a delta, so size 10
    /// with value -2 becomes 8. No range check is made here.
    /// </summary>
    public override void ApplyFontSize(float value, bool abs)
    {
        if (abs)
        {
            Field.Font.Size = value;
        }
        else
        {
            Field.Font.Size += value;
        }
    }
    public override void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
        if (bold.HasValue) Field.Font.Bold = bold.Value;
        if (italic.HasValue) Field.Font.Italic = italic.Value;
        if (underline.HasValue) Field.Font.Underline = underline.Value;
    }
    public override void SetForeColor(Color value)
    {
        Field.ForeColor = value;
    }
    public override void MergeAlign(FieldAlignEnum value, bool addHorz, bool addVert)
    {
        // Combines the current alignment with value through DesignerUtil.MergeFieldAlign; addHorz
        // and addVert are passed through unchanged.
        Field.Align = DesignerUtil.MergeFieldAlign(Field.Align, value, addHorz, addVert);
    }
    public override string GetFontName()
    {
        return Field.Font.Name;
    }
    public override float? GetFontSize()
    {
        // Always returns a value, never null, even though the return type allows null.
        return (float)Field.Font.Size;
    }
    public override void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        // All three style flags are always reported with a definite value, never null.
        bold = Field.Font.Bold;
        italic = Field.Font.Italic;
        underline = Field.Font.Underline;
    }
    public override Color? GetForeColor()
    {
        return Field.ForeColor;
    }
    public override DesignerUtil.TextAlignHorz? GetHorizontalAlign()
    {
        return DesignerUtil.GetHorzAlign(Field.Align);
    }

    protected override void OnDrawContent(C1DXGraphics g, ref DrawArgs renderInfo)
    {
        ScriptObjectValue sv = this.Field.Text;
        // Nothing is drawn when the text value would not be serialized.
        if (!sv.ShouldSerialize(null)) return;

        string s;
        object v;
        // An expression is previewed as its source text rather than being evaluated; a literal
        // goes through the field's Format using the report's ActualCulture.
        if (sv.IsExpression)
        {
            s = sv.Expression;
            v = s;
        }
        else
        {
            v = sv.Value;
            s = C1.Win.C1Document.Utils.FormatValueC1Report(this.Field.Format, this.Field.ParentReport.ActualCulture, v);
        }
        // An empty result, whether from an empty expression or a format that yields nothing, skips
        // drawing.
        if (s == null || s.Length == 0) return;

        // The layout comes from the graphics object and is reconfigured for this field on every
        // draw. Size, alignment, direction, wrapping, spacing and angle are set first, then the
        // fit mode, then the text with its font and colour.
        C1TextLayout layout = g.TextLayout;
        this.ApplyFieldTextLayout(g, layout,
            renderInfo.ContentBounds.Width, renderInfo.ContentBounds.Height,
            Field.Align, v, Field.WritingMode, Field.ActualRightToLeft, Field.WordWrap, Field.LineSpacing, Field.TextAngle);
        layout.TextFitMode = Field.TextFitMode;
        layout.AddText(s, this.CreateTextFormat(Field.Font, Field.ForeColor));

        // Drawing is clipped to the content bounds, and the clip is removed when the using block
        // ends, so overflowing text does not paint outside the field.
        using (g.SetClip(renderInfo.ContentBounds))
        {
            layout.MeasureAndDraw(g, renderInfo.ContentBounds.Left, renderInfo.ContentBounds.Top);
        }
    }
}
