/*
 * Design-time wrapper for an RtfField that holds a single Text value, which is either a literal or
 * an expression. It supplies the edit-expression menu command, the script editor info and in-place
 * editing of that text. Font, size, style, colour and alignment changes map directly onto the
 * field's own properties. Drawing turns the text into a rich-text string using the field's font,
 * colour and alignment, and renders it clipped to the content bounds.
 */
using System.Drawing;
using C1.Win.C1Command;
using C1.Win.Interop;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class RtfFieldDesigner : DesignSourceItem
{
    public RtfFieldDesigner(C1FlexReportDesigner host, RtfField field) :
        base(host, field)
    {
    }

    public new RtfField Field
    {
        get { return (RtfField)base.Field; }
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection actions = new ContextActionCollection();

        // The menu holds a single command, built by the base to edit the Text property.
        C1Command cmd = CreateEditExpressionCommand(this.Field, "Text");
        actions.Items.Add(cmd);

        return actions;
    }

    public override void CopyPropertiesFrom(FieldBase field)
    {
        base.CopyPropertiesFrom(field);

        // All three branches copy the same three properties: alignment, font and fore colour.
        // Other field types copy only what the base copies.
        if (field is Field)
        {
            Field f = (Field)field;
            this.Field.Align = f.Align;
            this.Field.Font = f.Font;
            this.Field.ForeColor = f.ForeColor;
        }
        else if (field is TextFieldBase)
        {
            TextFieldBase tfield = (TextFieldBase)field;
            this.Field.Align = tfield.Align;
            this.Field.Font = tfield.Font;
            this.Field.ForeColor = tfield.ForeColor;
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
        get { return string.Format(Strings.FieldDesigners.RtfField.DescriptionFmt, GetDataboundLabel()); }
    }

    public override bool IsDatabound
    {
        get { return this.Field.Text.IsExpression; }
    }

    public override ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        // The editor receives the expression when Text is one and the literal value otherwise;
        // IsExpression tells it which it has.
        return new ScriptEditorExpressionInfo()
        {
            PropertyName = "Text",
            Text = this.Field.Text.IsExpression ? this.Field.Text.Expression : this.Field.Text.Value,
            IsExpression = this.Field.Text.IsExpression
        };
    }

    public override bool CanEditText
    {
        get { return true; }
    }

    public override void ApplyFontAndColor(InplaceTextEditor props)
    {
        // The in-place editor is given a null font and black, not the field's own font and colour.
        this.ApplyFont(props, null, Color.Black);
    }

    public override string Text
    {
        get { return (string)this.Field.Text; }
        set { this.Field.Text = value; }
    }

    public override bool CanEditFont
    {
        get { return true; }
    }

    public override void SetFontName(string family)
    {
        this.Field.Font.Name = family;
    }

    public override void ApplyFontSize(float size, bool setAbsolute)
    {
        // A relative call adds size to the current size: 10 with size 2 becomes 12, and with -2
        // becomes 8.
        if (setAbsolute)
        {
            this.Field.Font.Size = size;
        }
        else
        {
            this.Field.Font.Size += size;
        }
    }

    public override void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
        // A null flag leaves that style unchanged, so a caller can change one style on its own.
        if (bold.HasValue)
        {
            this.Field.Font.Bold = bold.Value;
        }
        if (italic.HasValue)
        {
            this.Field.Font.Italic = italic.Value;
        }
        if (underline.HasValue)
        {
            this.Field.Font.Underline = underline.Value;
        }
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
        // These getters read the single field font, so unlike PictureObject they never report a
        // mixed null state caused by differing runs.
        return this.Field.Font.Name;
    }

    public override float? GetFontSize()
    {
        return this.Field.Font.Size;
    }

    public override void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        bold = this.Field.Font.Bold;
        italic = this.Field.Font.Italic;
        underline = this.Field.Font.Underline;
    }

    public override Color? GetForeColor()
    {
        return this.Field.ForeColor;
    }

    public override DesignerUtil.TextAlignHorz? GetHorizontalAlign()
    {
        return DesignerUtil.GetHorzAlign(this.Field.Align);
    }

    protected override void OnDrawContent(C1DXGraphics g, ref DrawArgs context)
    {
        // When ShouldSerialize reports nothing to save, this method draws nothing.
        if (!this.Field.Text.ShouldSerialize(null))
        {
            return;
        }

        using (g.SetClip(context.ContentBounds))
        {
            // A measurement graphics object is created for each draw and disposed after the RTF is
            // rendered.
            using (GraphicsHolder gh = C1FlexReport.CreateMeasurementGraphics())
            {
                // An expression is drawn as its own source text, not as its result; a literal is
                // drawn from Value.
                if (this.Field.Text.IsExpression)
                {
                    g.DrawRtf(gh.Graphics, RtfField.GetRichTextString(this.Field.Text.Expression, this.Field.Font.Font, this.Field.ForeColor, this.Field.Align), 0, -1, context.ContentBounds, this.Field.DetectUrls, this.Field.BackColor);
                }
                else
                {
                    g.DrawRtf(gh.Graphics, RtfField.GetRichTextString(this.Field.Text.Value, this.Field.Font.Font, this.Field.ForeColor, this.Field.Align), 0, -1, context.ContentBounds, this.Field.DetectUrls, this.Field.BackColor);
                }
            }
        }
    }
}
