/*
 * Design-time wrapper for a ParagraphField whose content is a list of paragraph items; only the
 * ParagraphText runs are read or drawn. The getters report the field-level font and colour when
 * the content is empty. Otherwise they report a value shared by every text run, or null when the
 * runs disagree, which lets an editor show a mixed state. The setters write field-level properties
 * through the field. Drawing lays out each run with its own font, colour and background in one
 * text layout, clipped to the content bounds.
 */
using System;
using System.Drawing;
using System.Text;
using System.Linq;
using C1.Win.C1Command;
using C1.Win.Interop;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class PictureObject : DesignSourceItem
{
    public PictureObject(C1FlexReportDesigner host, ParagraphField field) :
        base(host, field)
    {
    }

    public new ParagraphField Field
    {
        get { return (ParagraphField)base.Field; }
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection actions = new ContextActionCollection();

        C1Command cmd = new C1Command();
        cmd.Text = Strings.FieldDesigners.Common.Edit;
        // Edit calls the designer's HandleEmptyKey rather than any editor in this class.
        cmd.Click += (s_, e_) => { Designer.HandleEmptyKey(); };
        actions.Items.Add(cmd);

        return actions;
    }

    public override void CopyPropertiesFrom(FieldBase field)
    {
        base.CopyPropertiesFrom(field);

        // Each source type copies its own subset. A Field brings alignment, font, colour, angle,
        // wrap, writing mode and line spacing; a TextFieldBase brings the same plus TextFitMode;
        // an RtfField brings only alignment, font and colour. Any other type copies just what the
        // base copies.
        if (field is Field)
        {
            Field f = (Field)field;
            this.Field.Align = f.Align;
            this.Field.Font = f.Font;
            this.Field.ForeColor = f.ForeColor;
            this.Field.TextAngle = f.TextAngle;
            this.Field.WordWrap = f.WordWrap;
            this.Field.WritingMode = f.WritingMode;
            this.Field.LineSpacing = f.LineSpacing;
        }
        else if (field is TextFieldBase)
        {
            TextFieldBase tfield = (TextFieldBase)field;
            this.Field.Align = tfield.Align;
            this.Field.Font = tfield.Font;
            this.Field.ForeColor = tfield.ForeColor;
            this.Field.TextAngle = tfield.TextAngle;
            this.Field.WordWrap = tfield.WordWrap;
            this.Field.WritingMode = tfield.WritingMode;
            this.Field.LineSpacing = tfield.LineSpacing;
            this.Field.TextFitMode = tfield.TextFitMode;
        }
        else if (field is RtfField)
        {
            RtfField rfield = (RtfField)field;
            this.Field.Align = rfield.Align;
            this.Field.Font = rfield.Font;
            this.Field.ForeColor = rfield.ForeColor;
        }
    }

    public override string Description
    {
        get { return Strings.FieldDesigners.ParagraphField.DescriptionFmt; }
    }

    public override bool IsDatabound
    {
        get
        {
            // The field counts as data-bound as soon as any one text run holds an expression;
            // non-text items are ignored.
            foreach (ParagraphItem i_ in this.Field.Content)
            {
                ParagraphText pt = i_ as ParagraphText;
                if (pt != null && pt.Text.IsExpression)
                {
                    return true;
                }
            }

            return false;
        }
    }

    /// <summary>
    /// Returning null offers no script editor info for this field, unlike RtfFieldDesigner, which
    /// reports its Text property.
    /// </summary>
    public override ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        return null;
    }

    public override bool CanEditText
    {
        get { return true; }
    }

    public override void ApplyFontAndColor(InplaceTextEditor props)
    {
        // The in-place editor gets the field-level font and colour, not the formatting of any
        // individual run.
        this.ApplyFont(props, this.Field.Font, this.Field.ForeColor);
    }

    public override string Text
    {
        get
        {
            StringBuilder sb;
            sb = new StringBuilder();
            // Concatenates the text of every ParagraphText run in content order with no separator;
            // other items contribute nothing.
            this.Field.Content.Where(i_ => i_ is ParagraphText).ToList().ForEach(pi_ => sb.Append((string)((ParagraphText)pi_).Text));
            return sb.ToString();
        }
        set
        {
            // Setting replaces the whole content with a single new ParagraphText. Earlier runs,
            // their individual fonts and colours, and any non-text items are removed.
            this.Field.Content.Clear();
            this.Field.Content.Add(new ParagraphText()
            {
                Text = value
            });
        }
    }

    public override bool CanEditFont
    {
        get { return true; }
    }

    public override void SetFontName(string family)
    {
        // Each font setter calls SetFont with only its own argument filled and the others left
        // null.
        this.Field.SetFont(family, null, true, null, null, null, null, null);
    }

    public override void ApplyFontSize(float size, bool setAbsolute)
    {
        // setAbsolute is forwarded to SetFont here, while the name and style setters always pass
        // true.
        this.Field.SetFont(null, size, setAbsolute, null, null, null, null, null);
    }

    public override void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
        this.Field.SetFont(null, null, true, bold, italic, underline, null, null);
    }

    public override void SetForeColor(Color foreColor)
    {
        this.Field.ForeColor = foreColor;
    }

    public override void MergeAlign(FieldAlignEnum align, bool merge, bool includeVert)
    {
        this.Field.Align = DesignerUtil.MergeFieldAlign(this.Field.Align, align, merge, includeVert);
    }

    public override string GetFontName()
    {
        // With no content, the field's own font gives the answer. With content, the answer is the
        // name shared by all text runs; it becomes null as soon as two names differ, and is also
        // null when the content holds no ParagraphText at all.
        if (this.Field.Content.Count <= 0)
        {
            return this.Field.Font.Name;
        }

        string fontName = null;
        foreach (ParagraphItem i_ in this.Field.Content)
        {
            ParagraphText pt = i_ as ParagraphText;
            if (pt != null)
            {
                if (fontName == null)
                {
                    fontName = pt.Font.Name;
                }
                else if (fontName != pt.Font.Name)
                {
                    return null;
                }
            }
        }

        return fontName;
    }

    public override float? GetFontSize()
    {
        if (this.Field.Content.Count <= 0)
        {
            // Same rule as GetFontName: runs of size 10 and 10 give 10, while runs of 10 and 12
            // give null.
            return this.Field.Font.Size;
        }

        float? fontSize = null;
        foreach (ParagraphItem i_ in this.Field.Content)
        {
            ParagraphText pt = i_ as ParagraphText;
            if (pt != null)
            {
                if (!fontSize.HasValue)
                {
                    fontSize = pt.Font.Size;
                }
                else if (fontSize.Value != pt.Font.Size)
                {
                    return null;
                }
            }
        }

        return fontSize;
    }

    public override void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        if (this.Field.Content.Count <= 0)
        {
            bold = this.Field.Font.Bold;
            italic = this.Field.Font.Italic;
            underline = this.Field.Font.Underline;
            return;
        }

        // start marks the first text run, which seeds all three flags. Later runs can only clear a
        // flag to null, and a null flag is never restored. Example: runs that are bold, not bold,
        // then bold leave bold null, while italic may still hold a value.
        bool start = true;
        bold = null;
        italic = null;
        underline = null;
        foreach (ParagraphItem i_ in this.Field.Content)
        {
            ParagraphText pt = i_ as ParagraphText;
            if (pt != null)
            {
                if (start)
                {
                    bold = pt.Font.Bold;
                    italic = pt.Font.Italic;
                    underline = pt.Font.Underline;
                    start = false;
                }
                else
                {
                    if (bold.HasValue && bold.Value != pt.Font.Bold)
                    {
                        bold = null;
                    }
                    if (italic.HasValue && italic.Value != pt.Font.Italic)
                    {
                        italic = null;
                    }
                    if (underline.HasValue && underline.Value != pt.Font.Underline)
                    {
                        underline = null;
                    }
                }
            }
        }
    }

    public override Color? GetForeColor()
    {
        if (this.Field.Content.Count <= 0)
        {
            // Each run's ForeColor is compared using Color equality, and a single differing run
            // makes the result null.
            return this.Field.ForeColor;
        }

        Color? foreColor = null;
        foreach (ParagraphItem i_ in this.Field.Content)
        {
            ParagraphText pt = i_ as ParagraphText;
            if (pt != null)
            {
                if (!foreColor.HasValue)
                {
                    foreColor = pt.ForeColor;
                }
                else if (foreColor.Value != pt.ForeColor)
                {
                    return null;
                }
            }
        }

        return foreColor;
    }

    public override DesignerUtil.TextAlignHorz? GetHorizontalAlign()
    {
        // Horizontal alignment always comes from the field's Align, not from the runs.
        return DesignerUtil.GetHorzAlign(this.Field.Align);
    }

    protected override void OnDrawContent(C1DXGraphics g, ref DrawArgs context)
    {
        // No layout is built or drawn when the field has no content.
        if (this.Field.Content.Count <= 0)
        {
            return;
        }

        // align:
        AlignHorzEnum ah;
        AlignVertEnum av;
        // The field's combined alignment value is split into separate horizontal and vertical
        // alignments for the text layout.
        C1.Win.FlexReport.Utils.FieldAlignEnumToDocAlign(this.Field.Align, null, out ah, out av);

        // actual layout:
        C1TextLayout tl = g.TextLayout;
        this.ApplyTextLayout(g, tl, context.ContentBounds.Width, context.ContentBounds.Height, ah, av, this.Field.WritingMode, this.Field.ActualRightToLeft, this.Field.WordWrap, this.Field.LineSpacing, this.Field.TextAngle);
        // TextFitMode is not among ApplyTextLayout's arguments, so it is set on the layout
        // separately.
        tl.TextFitMode = this.Field.TextFitMode;
        foreach (ParagraphItem i_ in this.Field.Content)
        {
            ParagraphText pt = i_ as ParagraphText;
            if (pt != null)
            {
                ScriptObjectValue text = pt.Text;
                string value;
                // Expressions are drawn as their source text in braces rather than as a result,
                // e.g. the expression Name draws as {Name}.
                if (text.IsExpression)
                {
                    value = string.Format("{{{0}}}", pt.Text.Expression);
                }
                else
                {
                    value = text.ValueAsString;
                }
                C1TextFormat fmt = this.CreateTextFormat(pt.Font, pt.ForeColor);
                // Each run keeps its own background brush as well as its own font and colour.
                fmt.Brush = pt.Background;
                tl.AddText(value, fmt);
            }
        }
        // The clip keeps overflowing text inside the field's content bounds and is released when
        // the using block ends.
        using (g.SetClip(context.ContentBounds))
        {
            tl.MeasureAndDraw(g, context.ContentBounds.Left, context.ContentBounds.Top);
        }
    }
}
