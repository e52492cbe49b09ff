/*
 * Adapts a CheckBoxField to the report designer, exposing text and font editing and painting a
 * preview: a check mark plus the field's text. IsDatabound checks the Value and Text expressions.
 * For image-style marks, it also checks whether any of the three state images comes from an
 * expression, and Description reports the result. Painting first measures the mark. The field then
 * supplies one rectangle for the mark and another for the text, and each part is drawn in turn.
 */
using C1.Win.C1Command;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;
using DT = C1.Win.FlexReport.FlexDesigner.DesignerUtil;
using Color = System.Drawing.Color;
using Utils = C1.Win.FlexReport.Utils;

internal class CheckBoxFieldDesigner : DesignSourceItem
{
    public CheckBoxFieldDesigner(C1FlexReportDesigner designer, CheckBoxField field)
        : base(designer, field)
    {
    }

    public new CheckBoxField Field => (CheckBoxField)base.Field;

    public override ContextActionCollection GetContextActions()
    {
        var result = new ContextActionCollection();

        var cmdExpr = CreateEditExpressionCommand(Field, "Text");
        result.Items.Add(cmdExpr);

        return result;
    }

    public override string Description => GetDataboundLabel();

    public override bool IsDatabound
    {
        get
        {
            if (((ScriptValue<object>)Field.Value).IsExpression || ((ScriptValue<string>)Field.Text).IsExpression)
            {
                return true;
            }

            // State images are only examined when the mark style is Image, so expression-bound
            // images under other styles do not make the field databound.
            if (Field.CheckMark.Style == CheckMarkStyle.Image)
            {
                // Each state image counts only if it is a PictureHolder whose type is Expression;
                // a null or different holder falls through to the next check.
                var img1 = Field.CheckMark.CheckedImage as PictureHolder;
                if(img1 != null && img1.Type == PictureHolderType.Expression)
                {
                    return true;
                }
                var img2 = Field.CheckMark.UncheckedImage as PictureHolder;
                if(img2 != null && img2.Type == PictureHolderType.Expression)
                {
                    return true;
                }
                var img3 = Field.CheckMark.IndeterminateImage as PictureHolder;
                if(img3 != null && img3.Type == PictureHolderType.Expression)
                {
                    return true;
                }
            }

            return false;
        }
    }

    public override void CopyPropertiesFrom(FieldBase to)
    {
        base.CopyPropertiesFrom(to);

        // Branch order matters. A Field source is handled here and skips the branches below, so it
        // never passes on TextFitMode or check-box settings.
        if (to is Field)
        {
            var src = (Field)to;
            Field.Align = src.Align;
            Field.Font = src.Font;
            Field.ForeColor = src.ForeColor;
            Field.TextAngle = src.TextAngle;
            Field.WordWrap = src.WordWrap;
            Field.WritingMode = src.WritingMode;
            Field.LineSpacing = src.LineSpacing;
        }
        else if (to is TextFieldBase)
        {
            var src = (TextFieldBase)to;
            Field.Align = src.Align;
            Field.Font = src.Font;
            Field.ForeColor = src.ForeColor;
            Field.TextAngle = src.TextAngle;
            Field.WordWrap = src.WordWrap;
            Field.WritingMode = src.WritingMode;
            Field.LineSpacing = src.LineSpacing;
            Field.TextFitMode = src.TextFitMode;

            // A check-box source also passes on its mark alignment, its mark appearance (through
            // AssignFrom) and its three-state flag.
            if (to is CheckBoxField)
            {
                var srcField = (CheckBoxField)to;
                Field.CheckAlign = srcField.CheckAlign;
                Field.CheckMark.AssignFrom(srcField.CheckMark);
                Field.ThreeState = srcField.ThreeState;
            }
        }
        else if (to is RtfField)
        {
            // Reached only when the source matched neither Field nor TextFieldBase; copies just
            // alignment, font and colour.
            var srcField = (RtfField)to;
            Field.Align = srcField.Align;
            Field.Font = srcField.Font;
            Field.ForeColor = srcField.ForeColor;
        }
    }

    public override bool CanEditText => true;

    public override void ApplyFontAndColor(InplaceTextEditor editor)
    {
        // Styles the in-place editor with the field's font scaled by the designer zoom and with
        // readable colours, through the base ApplyFont.
        ApplyFont(editor, Field.Font, Field.ForeColor);
    }

    public override string Text
    {
        get
        {
            return (string)(ScriptValue<string>)Field.Text;
        }
        set
        {
            Field.Text = value;
        }
    }

    public override bool CanEditFont => true;

    public override void SetFontName(string fontName)
    {
        Field.Font.Name = fontName;
    }

    /// <summary>
    /// When absolute is true, size replaces the current size; otherwise it is added, e.g. 12 with
    /// -2 gives 10.
    /// </summary>
    public override void ApplyFontSize(float size, bool absolute)
    {
        if (absolute)
        {
            Field.Font.Size = size;
        }
        else
        {
            Field.Font.Size += size;
        }
    }

    public override void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
        if (bold.HasValue)
        {
            Field.Font.Bold = bold.Value;
        }

        if (italic.HasValue)
        {
            Field.Font.Italic = italic.Value;
        }

        if (underline.HasValue)
        {
            Field.Font.Underline = underline.Value;
        }
    }

    public override void SetForeColor(Color color)
    {
        Field.ForeColor = color;
    }

    public override void MergeAlign(FieldAlignEnum mask, bool turnOn, bool turnOnAlways)
    {
        Field.Align = DT.MergeFieldAlign(Field.Align, mask, turnOn, turnOnAlways);
    }

    public override string GetFontName()
    {
        return Field.Font.Name;
    }

    public override float? GetFontSize()
    {
        return Field.Font.Size;
    }

    public override void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        bold = Field.Font.Bold;
        italic = Field.Font.Italic;
        underline = Field.Font.Underline;
    }

    public override Color? GetForeColor()
    {
        return Field.ForeColor;
    }

    public override DT.TextAlignHorz? GetHorizontalAlign()
    {
        return DT.GetHorzAlign(Field.Align);
    }

    protected override void OnDrawContent(C1DXGraphics gr, ref DrawArgs args)
    {
        var checkMarkSize = Size.Empty;
        // -1 is passed as the dpi to the size, image and symbol lookups. The measured size is in
        // twips and is converted to device pixels on the next line.
        var dpi = -1;
        Field.GetCheckMarkSize(gr, dpi, null, null, null, ref checkMarkSize);
        checkMarkSize = new Size(Utils.FromTwips(checkMarkSize.Width, gr.DpiX), Utils.FromTwips(checkMarkSize.Height, gr.DpiY));
        var cr = Rect.Empty;
        var textBounds = Rect.Empty;
        // Fills cr, where the mark is drawn, and textBounds, where the text is drawn, from the
        // mark size, the content bounds and 36 twips in pixels (2.4 px at 96 dpi).
        Field.GetBounds(checkMarkSize, args.ContentBounds, Utils.FromTwips(36, gr.DpiX), ref cr, ref textBounds);

        var tl = gr.TextLayout;

        // Image and None styles both use the image lookup; a null result draws nothing, so no mark
        // appears.
        if (Field.CheckMark.Style == CheckMarkStyle.Image ||
            Field.CheckMark.Style == CheckMarkStyle.None)
        {
            var res = Field.GetCheckMarkImage(dpi, null);
            ImageAlign ia = Utils.PicturePropsToImageAlign(PictureScaleEnum.Clip, Field.CheckAlign);
            if (res != null)
            {
                gr.DrawImage(res.Image, cr, cr, ia);
            }
        }
        else
        {
            // Other styles draw a text symbol centred in cr, using the mark's own font but the
            // field's text colour. An empty symbol draws nothing.
            var sym = Field.GetCheckMarkSymbol(dpi);
            if (!string.IsNullOrEmpty(sym))
            {
                ApplyTextLayout(gr, tl, cr.Width, cr.Height, AlignHorzEnum.Center, AlignVertEnum.Center,
                    Field.WritingMode, Field.ActualRightToLeft, false, 100, 0);
                tl.AddText(sym, CreateTextFormat(Field.CheckMark.Font, Field.ForeColor));
                tl.MeasureAndDraw(gr, cr.X, cr.Y);
            }
        }

        var txtContent = Field.Text;
        // Text that would not be serialized counts as absent, and drawing stops here.
        if (!txtContent.ShouldSerialize(null))
            return;

#pragma warning disable
        var txt = txtContent.ToString();
#pragma warning restore

        if (!string.IsNullOrEmpty(txt))
        {
            // The field's combined alignment is split into horizontal and vertical parts for the
            // text layout.
            Utils.FieldAlignEnumToDocAlign(Field.Align, null, out var ha, out var va);
            ApplyTextLayout(gr, tl, textBounds.Width, textBounds.Height, ha, va,
                Field.WritingMode, Field.ActualRightToLeft, Field.WordWrap, Field.LineSpacing, Field.TextAngle);
            tl.TextFitMode = Field.TextFitMode;
            tl.AddText(txt, CreateTextFormat(Field.Font, Field.ForeColor));

            // Clipping keeps text that overflows inside textBounds.
            using (gr.SetClip(textBounds))
            {
                tl.MeasureAndDraw(gr, textBounds.Left, textBounds.Top);
            }
        }
    }
}
