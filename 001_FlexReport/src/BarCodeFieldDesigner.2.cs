/*
 * Adapts a BarCodeField to the report designer. It exposes the field's text, font, colour and
 * alignment to the designer's editing commands and offers an edit-expression action for the Text
 * property. It also paints a design-time preview. Font and style setters write straight into
 * Field.Font. Painting takes the string form of Field.Value as the barcode data, and draws the
 * field's error box when that string is null or empty.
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

internal class BarCodeFieldDesigner : DesignSourceItem
{
    public BarCodeFieldDesigner(C1FlexReportDesigner designer, BarCodeField field)
        : base(designer, field)
    {
    }

    /// <summary>
    /// Narrows the base Field, which is the designer's visual object, to BarCodeField; the
    /// constructor only takes a BarCodeField.
    /// </summary>
    public new BarCodeField Field => (BarCodeField)base.Field;

    public override ContextActionCollection GetContextActions()
    {
        var result = new ContextActionCollection();

        // The base helper returns null when the host has no script editor service.
        var cmdExpr = CreateEditExpressionCommand(Field, "Text");
        result._actions.Add(cmdExpr);

        return result;
    }

    public override string Description => GetDataboundLabel();

    /// <summary>
    /// True when either Value or Text holds an expression rather than a literal; Description turns
    /// this into the databound or static label.
    /// </summary>
    public override bool IsDatabound => ((ScriptValue<object>)Field.Value).IsExpression || ((ScriptValue<string>)Field.Text).IsExpression;

    public override void CopyPropertiesFrom(FieldBase to)
    {
        base.CopyPropertiesFrom(to);

        // Only text-like sources pass on alignment, font, colour, angle, wrapping, writing mode
        // and line spacing. Other sources copy only the base background, border and margins.
        if (to is TextFieldBase src)
        {
            Field.Align = src.Align;
            Field.Font = src.Font;
            Field.ForeColor = src.ForeColor;
            Field.TextAngle = src.TextAngle;
            Field.WordWrap = src.WordWrap;
            Field.WritingMode = src.WritingMode;
            Field.LineSpacing = src.LineSpacing;

            if(to is RtfField)
            {
                var srcField = (RtfField)to;
                Field.Align = srcField.Align;
                Field.Font = srcField.Font;
                Field.ForeColor = srcField.ForeColor;
            }
        }
    }

    public override bool CanEditText => true;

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

    public override bool CanEditFont => false;

    public override void SetFontName(string fontName)
    {
        Field.Font.Name = fontName;
    }

    /// <summary>
    /// When absolute is true, size replaces the current size. Otherwise size is a delta, so 10 with
    /// size 2 gives 12 and with -2 gives 8.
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

    /// <summary>
    /// A null argument leaves that attribute as it is, so one style can change without touching the
    /// others.
    /// </summary>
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
        // Bounds are computed with a zero-size mark and 36 twips converted to device pixels
        // (36/1440 inch, which is 2.4 px at 96 dpi).
        var cr2 = Field.GetBoundsEx(new Size(0, 0), Utils.FromTwips(36, gr.DpiX), gr.DpiX, gr.DpiY, true);

        var tl = gr.TextLayout;

        Rect r2 = new Rect(cr2.X, cr2.Y, cr2.Width, cr2.Height);

        // Value is converted to string. That string is the barcode data, and null or empty selects
        // the error box.
        var uri = (string)Field.Value;
        if (!string.IsNullOrEmpty(uri))
        {
            var barCodeOpt = Field.BarCodeOptions;
            ApplyTextLayout(gr, tl, r2.Width, r2.Height, AlignHorzEnum.Left, AlignVertEnum.Top, WritingMode.LeftToRightTopToBottom, Field.ActualRightToLeft, false, 100, 0);
            // DrawBarCode renders into args.ContentBounds and returns without drawing when the
            // barcode type is None.
            DrawBarCode(gr, ref args, uri, Field.BarCodeType, barCodeOpt, Field.HumanReadableTextFont, Field.HumanReadableTextColor, Field.HumanReadableTextAlign, Field.HumanReadableTextWordWrap);
        }
        else
        {
            var driver = Field;
            _drawError(gr, text: driver.ErrorText, font: driver.ErrorFont, foreColor: driver.ErrorForeColor, backColor: driver.ErrorBackColor, borderColor: driver.ErrorBorderColor, rc: cr2);
        }
    }

}
