/*
 * Adapts a bar code field to the report designer. It exposes the field's Text, font, color and
 * alignment to the designer's editing commands, and draws a preview of the bar code on the design
 * surface. The drawing path reads the field's Text. When Text holds an expression it is not
 * evaluated here; a fixed sample string from the per-symbology table is encoded instead, so a bar
 * code still appears. The static GetSampleText reads that same table.
 */
using System.Collections.Generic;
using System.Drawing;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.C1Command;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class BarCodeFieldDesigner : DesignSourceItem
{
    /// <summary>
    /// Keyed by BarCodeEnum, with None mapped to empty text. GetSampleText indexes it directly, so
    /// a symbology not listed here makes the lookup throw KeyNotFoundException.
    /// </summary>
    private static readonly Dictionary<BarCodeEnum, string> _dicBarcodeToTxt = new Dictionary<BarCodeEnum, string>
    {
        { BarCodeEnum.None, string.Empty },
        { BarCodeEnum.Ansi39, "123456" },
        { BarCodeEnum.Ansi39x, "123456"},
        { BarCodeEnum.Code_2_of_5, "123456" },
        { BarCodeEnum.Code25intlv, "123456" },
        { BarCodeEnum.Matrix_2_of_5, "123456" },
        { BarCodeEnum.Code39, "123456" },
        { BarCodeEnum.Code39x, "123456" },
        { BarCodeEnum.Code_128_A, "123456" },
        { BarCodeEnum.Code_128_B, "123456" },
        { BarCodeEnum.Code_128_C, "123456" },
        { BarCodeEnum.Code_128auto, "123456" },
        { BarCodeEnum.Code93, "123456" },
        { BarCodeEnum.Code93x, "123456" },
        { BarCodeEnum.MSI, "123456"},
        { BarCodeEnum.PostNet, "123456" },
        { BarCodeEnum.Codabar, "555551237" },
        { BarCodeEnum.EAN_8, "1234567"},
        { BarCodeEnum.EAN_13, "123456789123" },
        { BarCodeEnum.UPC_A, "12345678912" },
        { BarCodeEnum.UPC_E0, "123456" },
        { BarCodeEnum.UPC_E1, "123456" },
        { BarCodeEnum.RM4SCC, "123456" },
        { BarCodeEnum.UCCEAN128, "123456" },
        { BarCodeEnum.QRCode, "123456" },
        { BarCodeEnum.Code49, "123456" },
        { BarCodeEnum.JapanesePostal, "123456" },
        { BarCodeEnum.Pdf417, "123456" },
        { BarCodeEnum.EAN128FNC1, "123456" },
        { BarCodeEnum.RSS14, "123456" },
        { BarCodeEnum.RSS14Truncated, "123456" },
        { BarCodeEnum.RSS14Stacked, "123456" },
        { BarCodeEnum.RSS14StackedOmnidirectional, "123456" },
        { BarCodeEnum.RSSExpanded, "12345678" },
        { BarCodeEnum.RSSExpandedStacked, "12345678" },
        { BarCodeEnum.RSSLimited, "123456" },
        { BarCodeEnum.DataMatrix, "123456" },
        { BarCodeEnum.MicroPDF417, "123456" },
        { BarCodeEnum.IntelligentMail, "00300123456123456789" }
    };

    public BarCodeFieldDesigner(C1FlexReportDesigner report, BarCodeField field)
        : base(report, field)
    { }

    /// <summary>
    /// Hides the base Field with the typed field; the cast relies on the constructor having passed
    /// a BarCodeField to the base.
    /// </summary>
    public new BarCodeField Field
    {
        get { return (BarCodeField)base.Field; }
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection lst = new ContextActionCollection();

        // The only context action offered is a command that edits the field's Text property as an
        // expression.
        C1Command cmd = this.CreateEditExpressionCommand(Field, "Text");
        lst.Items.Add(cmd);

        return lst;
    }

    public override void CopyPropertiesFrom(FieldBase fieldBase)
    {
        base.CopyPropertiesFrom(fieldBase);

        // Base properties are copied first. When the source is not a bar code field the method
        // stops there, leaving bar code options, alignment, font and color untouched.
        BarCodeField f = fieldBase as BarCodeField;
        if (f == null)
            return;

        Field.BarcodeOptions.AssignFrom(f.BarcodeOptions);
        Field.Align = f.Align;
        Field.Font = f.Font;
        Field.ForeColor = f.ForeColor;
    }

    public override string Description
    {
        // Combines the data-bound label with the symbology name through a localized format string.
        get { return string.Format(C1.Win.FlexReport.FlexDesigner.Strings.FieldDesigners.BarCodeField.DescriptionFmt, GetDataboundLabel(), Field.BarCode); }
    }

    public override bool IsDatabound
    {
        get { return Field.Text.IsExpression; }
    }

    public override ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        return new ScriptEditorExpressionInfo
        {
            PropertyName = "Text",
            Text = Field.Text.IsExpression ? Field.Text.Expression : Field.Text.Value,
            IsExpression = Field.Text.IsExpression
        };
    }

    public override bool CanEditText
    {
        get { return true; }
    }

    public override void ApplyFontAndColor(InplaceTextEditor editor)
    {
        ApplyFont(editor, Field.Font, Field.ForeColor);
    }

    public override string Text
    {
        get { return (string)Field.Text; }
        set { Field.Text = value; }
    }

    public override bool CanEditFont
    {
        get { return true; }
    }

    public override void SetFontName(string fontFamily)
    {
        Field.Font.Name = fontFamily;
    }
    public override void ApplyFontSize(float fontSize, bool override_font_size)
    {
        // With override set the size is absolute; otherwise fontSize is a delta, so size 10 with
        // fontSize -2 becomes 8 and with 2 becomes 12.
        if (override_font_size)
        {
            Field.Font.Size = fontSize;
        }
        else
        {
            Field.Font.Size += fontSize;
        } 
    }

    public override void ApplyFontStyle(bool? isBold, bool? isItalic, bool? isStrikeout)
    {
        // A null argument leaves that style unchanged, so a command can set one style without
        // touching the others.
        if (isBold.HasValue) Field.Font.Bold = isBold.Value;
        if (isItalic.HasValue) Field.Font.Italic = isItalic.Value;
        if (isStrikeout.HasValue) Field.Font.Underline = isStrikeout.Value;
    }

    public override void SetForeColor(Color foreColor)
    {
        Field.ForeColor = foreColor;
    }

    /// <summary>
    /// The bar code's Align is a box position; its nine values are numbered as the field
    /// alignments, so the text alignment commands act on it through them.
    /// </summary>
    public override void MergeAlign(FieldAlignEnum mask, bool turnOn, bool turnOnAlways)
    {
        // Align is converted to the field enum, merged with the mask, then converted back, with
        // turnOn and turnOnAlways passed through so bar codes toggle like text fields.
        Field.Align = (PictureAlignEnum)DesignerUtil.MergeFieldAlign((FieldAlignEnum)Field.Align, mask, turnOn, turnOnAlways);
    }

    public override DesignerUtil.TextAlignHorz? GetHorizontalAlign()
    {
        // The horizontal part is read through the same enum mapping, so alignment commands see the
        // bar code's box position as a text alignment.
        return DesignerUtil.GetHorzAlign((FieldAlignEnum)Field.Align);
    }

    public override string GetFontName()
    {
        return Field.Font.Name;
    }

    public override float? GetFontSize()
    {
        return Field.Font.Size;
    }

    public override void GetFontStyle(out bool? isBold, out bool? isItalic, out bool? isStrikeout)
    {
        isBold = Field.Font.Bold;
        isItalic = Field.Font.Italic;
        isStrikeout = Field.Font.Underline;
    }

    public override Color? GetForeColor()
    {
        return Field.ForeColor;
    }

    public static string GetSampleText(BarCodeEnum code)
    {
        // Dictionary indexer: a code absent from the table throws rather than returning null or
        // empty text.
        return _dicBarcodeToTxt[code];
    }

    protected override void OnDrawContent(C1DXGraphics graphics, ref DrawArgs info)
    {
        string txt;
        // A bound field draws its symbology's sample text instead of the expression source.
        if (Field.Text.IsExpression)
        {
            txt = GetSampleText(Field.BarCode);
        }
        else
        {
            txt = (string)Field.Text;
        }

        // The chosen text is handed to the base drawing routine together with the field's options,
        // font, color, alignment and right-to-left setting.
        DrawBarCode(graphics, ref info, txt, Field.BarCode, Field.BarcodeOptions, Field.Font, Field.ForeColor, Field.Align, Field.ActualRightToLeft);
    }
}
