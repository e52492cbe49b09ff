/*
 * Provides the base designer item for report fields and a factory that picks a type-specific
 * subclass for each field. The base supplies neutral defaults for text and font editing that
 * subclasses override: null getters, no-op setters and false capability flags. It also copies the
 * properties common to all fields and derives content padding from the field margins. Shared
 * helpers paint barcodes, picture placeholders and subreport summaries, and pick readable colours
 * for editor controls. Further helpers build commands that edit expressions with undo support and
 * jump to a subreport through host services.
 */
using System;
using System.Drawing;
using C1.Win.C1Command;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;
using DT = C1.Win.FlexReport.FlexDesigner.DesignerUtil;
using Utils = C1.Win.FlexReport.Utils;

internal class DesignSourceItem : VisualObjectDesigner2
{
    /// <summary>
    /// Type tests run in order and the first match wins, so a field type deriving from an
    /// earlier-tested one gets the earlier designer. Any unmatched type gets a plain
    /// DesignSourceItem.
    /// </summary>
    public static DesignSourceItem Create(C1FlexReportDesigner designer, FieldBase field)
    {
        if (field is Field)
        {
            return new FieldDesigner(designer, (Field)field);
        }
        else if (field is TextField)
        {
            return new TextFieldDesigner(designer, (TextField)field);
        }
        else if (field is ParagraphField)
        {
            return new PictureObject(designer, (ParagraphField)field);
        }
        else if (field is RtfField)
        {
            return new RtfFieldDesigner(designer, (RtfField)field);
        }
        else if (field is ImageField)
        {
            return new ImageFieldDesigner(designer, (ImageField)field);
        }
        else if (field is BarCodeField)
        {
            return new BarCodeFieldDesigner(designer, (BarCodeField)field);
        }
        else if (field is ChartField)
        {
            return new ChartFieldDesigner2(designer, (ChartField)field);
        }
        else if (field is ShapeField)
        {
            return new ShapeFieldDesigner(designer, (ShapeField)field);
        }
        else if (field is SubreportField)
        {
            return new SubreportFieldDesigner(designer, (SubreportField)field);
        }
        else if (field is CheckBoxField)
        {
            return new CheckBoxFieldDesigner(designer, (CheckBoxField)field);
        }
        else if (field is FlexChartField)
        {
            return new ChartFieldDesigner(designer, (FlexChartField)field);
        }
        else
        {
            return new DesignSourceItem(designer, field);
        }
    }

    public DesignSourceItem(C1FlexReportDesigner designer, FieldBase field)
        : base(designer, field)
    {
    }

    /// <summary>
    /// A new designer item for the field (its callers pass no designer). Null for no field.
    /// </summary>
    public static DesignSourceItem GetDesignerInfo(C1FlexReportDesigner designer, FieldBase field)
    {
        return field == null ? null : Create(designer, field);
    }

    /// <summary>
    /// The visual object given to the constructor, seen as a FieldBase; subclasses hide it with a
    /// narrower Field property.
    /// </summary>
    public FieldBase Field => (FieldBase)VisualObject;

    /// <summary>
    /// Copies background, border (through AssignFrom) and the four margins from the source field.
    /// Subclasses call this first, then copy their own text properties.
    /// </summary>
    public virtual void CopyPropertiesFrom(FieldBase to)
    {
        Field.Background = to.Background;
        Field.Border.AssignFrom(to.Border);
        Field.MarginLeft = to.MarginLeft;
        Field.MarginTop = to.MarginTop;
        Field.MarginRight = to.MarginRight;
        Field.MarginBottom = to.MarginBottom;
    }

    /// <summary>
    /// Defaults that subclasses override. False here means no expression binding, no in-place text
    /// editing and no font editing. Null getters mean the value is not available.
    /// </summary>
    public virtual bool IsDatabound => false;

    public override string Description => Strings.FieldDesigners.FieldBase.Description;

    public virtual ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        return null;
    }

    public virtual bool CanEditText => false;

    public virtual void ApplyFontAndColor(InplaceTextEditor editor)
    {
    }

    public virtual string Text
    {
        get
        {
            return null;
        }
        set
        {
        }
    }

    public virtual bool CanEditFont => false;

    public virtual void SetFontName(string fontName)
    {
    }

    public virtual void ApplyFontSize(float size, bool absolute)
    {
    }

    public virtual void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
    }

    public virtual void SetForeColor(Color color)
    {
    }

    public virtual void MergeAlign(FieldAlignEnum mask, bool turnOn, bool turnOnAlways)
    {
    }

    public virtual void AssignReport(C1FlexReport report)
    {
    }

    public virtual string GetFontName()
    {
        return null;
    }

    public virtual float? GetFontSize()
    {
        return null;
    }

    public virtual void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        // All three out values must be assigned; null for each means no font style is reported.
        underline = bold = italic = null;
    }

    public virtual Color? GetForeColor()
    {
        return null;
    }

    public virtual DT.TextAlignHorz? GetHorizontalAlign()
    {
        return null;
    }

    public virtual C1FlexReport GetReport()
    {
        return null;
    }

    /// <summary>
    /// The four field margins, in Thickness order (left, top, right, bottom), become the content
    /// padding.
    /// </summary>
    public override Thickness GetContentPadding()
    {
        return new Thickness(Field.MarginLeft, Field.MarginTop, Field.MarginRight, Field.MarginBottom);
    }

    /// <summary>
    /// Picks colours for a selection or editor control. The field's background colour is used, or,
    /// when fully transparent, the subsection's and then the section's. That colour is made opaque
    /// and paired with back as the text colour.
    /// </summary>
    public static void ApplyDesignerColors(FieldBase field, Color back, System.Windows.Forms.Control ctrlForSelection)
    {
        // A solid brush gives its colour and a gradient the blend of its two colours. Any other
        // brush, including null, gives white.
        Func<C1Brush, Color> getBrushColor = b =>
        {
            if (b is C1SolidBrush) return ((C1SolidBrush)b).Color;
            if (b is C1GradientBrush) return ColorMath.Blend(((C1GradientBrush)b).Color1, ((C1GradientBrush)b).Color2);
            return Color.White;
        };
        try
        {
            var backColor = getBrushColor(field.Background);
            // Alpha 0 means the field paints no background, so the colour behind it is taken from
            // its subsection, then its section.
            if(backColor.A == 0)
            {
                var sec = field.ParentReport.Sections[field._section];
                var subSec = sec.SubSections[field._subSectionIndex];
                backColor = getBrushColor(subSec.Background);
                if(backColor.A == 0)
                {
                    backColor = getBrushColor(sec.Background);
                }
            }
            backColor = ColorMath.ToOpaque(backColor);
            var foreColor = ColorMath.ToOpaque(back);
            // When the pair is low in contrast, the control gets black text on white instead so
            // the text stays legible.
            if (!ColorMath.IsLowContrast(backColor, foreColor))
            {
                ctrlForSelection.BackColor = backColor;
                ctrlForSelection.ForeColor = foreColor;
            }
            else
            {
                ctrlForSelection.BackColor = System.Drawing.Color.White;
                ctrlForSelection.ForeColor = System.Drawing.Color.Black;
            }
        }
        catch
        {
        }
    }

    protected void ApplyFont(InplaceTextEditor editor, FontHolder font, Color foreColor)
    {
        try
        {
            // Builds a new FontHolder from the field font and multiplies its size by the zoom
            // factor, e.g. 10 pt at zoom 1.5 gives 15 pt, so editor text scales with the designer
            // zoom.
            var fontCopy = new FontHolder(font, font == null ? null : (Font)font);
            fontCopy.Size *= Designer.ZoomFactor;
            editor.Font = (Font)fontCopy;
            // The given colour becomes the editor's text colour through ApplyDesignerColors. Any
            // exception is swallowed, so the font or colours may stay unchanged.
            DesignSourceItem.ApplyDesignerColors(Field, foreColor, editor);
        }
        catch
        {
        }
    }

    protected string GetDataboundLabel()
    {
        if (IsDatabound)
        {
            return Strings.FieldDesigners.Common.Databound;
        }
        else
        {
            return Strings.FieldDesigners.Common.Static;
        }
    }

    protected void DrawBarCode(C1DXGraphics gr, ref DrawArgs args,
        string txt, BarCodeEnum codeType, BarcodeOptions barCodeOptions,
        FontHolder txtFont, Color txtFg, PictureAlignEnum txtAlign, bool txtWordWrap)
    {
        // None produces no barcode at all, not even the readable text.
        if (codeType == BarCodeEnum.None)
        {
            return;
        }

        var textFormat = CreateTextFormat(txtFont, txtFg);
        // Renders in pixel units with the field's right-to-left setting; the human-readable text
        // uses the given font and colour.
        var renderer = new BarcodeExRenderer(gr, barCodeOptions, textFormat, UnitTypeEnum.Pixel, false, Field.ActualRightToLeft);

        BarcodeAlign bcAlign, bcTextAlign;
        // One picture alignment is split into the alignment of the bars and that of the readable
        // text.
        Utils.PictureAlignToBarCodeAlign(txtAlign, out bcAlign, out bcTextAlign);

        renderer.Draw(args.ContentBounds, txt, C1.Win.C1Document.Utils.BarCodeEnumToCodeType(codeType), bcAlign, bcTextAlign, null);
    }

    protected void DrawPicture(C1DXGraphics gr, ref DrawArgs args,
        System.Drawing.Image img, PictureHolder picture, PictureScaleEnum imgSize, PictureAlignEnum imgAlign, Color foreColor)
    {
        ImageAlign ia = Utils.PicturePropsToImageAlign(imgSize, imgAlign);

        // A loaded image takes priority. Only without one is a placeholder drawn for a picture
        // holder, and with neither nothing is drawn.
        if (img != null)
        {
            var ci = new C1Image(img);
            gr.DrawImage(ci, args.ContentBounds, args.ContentBounds, ia);
        }
        else if (picture != null)
        {

            // The placeholder icon is loaded from a resource embedded in the executing assembly
            // and aligned like a real image.
            var image = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("C1.Win.FlexReport.Images.PictureHolderDefaultImage.png"));
            gr.DrawImage(new C1Image(image), args.ContentBounds, args.ContentBounds, ia);

            // Caption format: the report font name at size 11, regular weight, in the given colour
            // and the report's culture. The source value below uses a bold variant.
            var format = new C1TextFormat();
            format.FontName = Field.ParentReport.Font.Font.Name;
            format.FontSize = 11;
            format.FontStyle = C1FontStyle.Regular;
            format.FontWeight = C1FontWeight.Normal;
            format.ForeColor = foreColor;
            format.TextDecoration = C1TextDecoration.None;
            format.FontStretch = C1FontStretch.Normal;
            format.Culture = Field.ParentReport.ActualCulture;
            format.BackColor = C1Colors.Transparent;

            var tl = gr.TextLayout;

            ApplyTextLayout(gr, tl, args.ContentBounds.Width, args.ContentBounds.Height, C1.Win.C1Document.AlignHorzEnum.Left,
                C1.Win.C1Document.AlignVertEnum.Center, C1.Win.C1Document.WritingMode.LeftToRightTopToBottom,
                Field.ActualRightToLeft, true, 100, 0);

            var format2 = format;
            format2.FontWeight = C1FontWeight.Bold;

            // Each holder type gets its own caption line followed by the holder's StrValue; a type
            // outside these four adds no text.
            switch (picture.Type)
            {
                case PictureHolderType.Expression:
                    tl.AddText(Strings.FieldDesigners.ImageField.Expression + "\r\n", format);
                    tl.AddText(picture.StrValue, format2);
                    break;
                case PictureHolderType.File:
                    tl.AddText(Strings.FieldDesigners.ImageField.File + "\r\n", format);
                    tl.AddText(picture.StrValue, format2);
                    break;
                case PictureHolderType.Url:
                    tl.AddText(Strings.FieldDesigners.ImageField.Url + "\r\n", format);
                    tl.AddText(picture.StrValue, format2);
                    break;
                case PictureHolderType.Unknown:
                    tl.AddText(Strings.FieldDesigners.ImageField.Unknown + "\r\n", format);
                    tl.AddText(picture.StrValue, format2);
                    break;
            }

            // Clipping keeps long captions or paths inside the content bounds.
            using (gr.SetClip(args.ContentBounds))
            {
                tl.MeasureAndDraw(gr, args.ContentBounds.Left, args.ContentBounds.Top);
            }
        }
    }

    /// <summary>
    /// Draws a text summary in place of the subreport itself. It shows the subreport name or a red
    /// not-specified note, then the filter and the parameter count when present.
    /// </summary>
    protected void DrawSubreport(C1DXGraphics gr, ref DrawArgs args,
        C1FlexReport report, string txtFilter, ReportParameterValues paramValues)
    {
        var format = new C1TextFormat();
        format.FontName = Field.ParentReport.Font.Font.Name;
        format.FontSize = 11;
        format.FontStyle = C1FontStyle.Regular;
        format.FontWeight = C1FontWeight.Normal;
        format.ForeColor = C1Colors.Black;
        format.TextDecoration = C1TextDecoration.None;
        format.FontStretch = C1FontStretch.Normal;
        format.Culture = Field.ParentReport.ActualCulture;
        format.BackColor = C1Colors.Transparent;

        var format2 = format;
        format2.FontWeight = C1FontWeight.Bold;

        // format3 is the bold format in red, used only for the missing-report note.
        var format3 = format2;
        format3.ForeColor = C1Colors.Red;

        var tl = gr.TextLayout;

        ApplyTextLayout(gr, tl, args.ContentBounds.Width, args.ContentBounds.Height, C1.Win.C1Document.AlignHorzEnum.Left,
            C1.Win.C1Document.AlignVertEnum.Center, C1.Win.C1Document.WritingMode.LeftToRightTopToBottom,
            Field.ActualRightToLeft, true, 100, 0);

        tl.AddText(Strings.FieldDesigners.Field.SubreportText, format);

        if (report == null)
        {
            tl.AddText(Strings.NotSpecified, format3);
        }
        else
        {
            tl.AddText(report.ReportName, format2);
        }

        if (!string.IsNullOrEmpty(txtFilter))
        {
            tl.AddText("\r\n" + Strings.FieldDesigners.Field.SubreportFilterText, format);
            tl.AddText(txtFilter, format2);
        }

        // The count is written in bold on a new line, followed by the localized parameter text
        // formatted with the same count.
        if (paramValues != null && paramValues.Count > 0)
        {
            tl.AddText("\r\n" + paramValues.Count.ToString(), format2);
            tl.AddText(string.Format(Strings.FieldDesigners.Field.SubreportParameterValues, paramValues.Count), format);
        }

        using (gr.SetClip(args.ContentBounds))
        {
            tl.MeasureAndDraw(gr, args.ContentBounds.Left, args.ContentBounds.Top);
        }
    }

    /// <summary>
    /// Only the text is set; no Click handler is attached here.
    /// </summary>
    protected C1Command CreateLinkCommand()
    {
        var cmd = new C1Command()
        {
            Text = Strings.FieldDesigners.SubreportField.LinkSubreport,
        };
        return cmd;
    }

    protected C1Command CreateGoToCommand()
    {
        var cmd = new C1Command()
        {
            Text = Strings.FieldDesigners.SubreportField.GoToSubreport,
        };
        return cmd;
    }

    /// <summary>
    /// Does nothing when the host exposes no services or no subreport design service.
    /// </summary>
    protected void GoToSubreport(C1FlexReport report)
    {
        if (Designer.HostServices == null)
        {
            return;
        }

        var svc = Designer.HostServices.GetSubreportDesignService();
        if (svc == null)
        {
            return;
        }

        svc.GoToSubreport(report);
    }

    /// <summary>
    /// Returns null when the host has no script editor service. owner and property name the object
    /// and member whose expression is edited.
    /// </summary>
    protected C1Command CreateEditExpressionCommand(object owner, string property)
    {
        string exprName = property;
        object exprOwner = owner;

        if (Designer.HostServices == null)
        {
            return null;
        }

        var svc = Designer.HostServices.GetScriptEditorService();
        if (svc == null)
        {
            return null;
        }

        var cmd = new C1Command()
        {
            Text = Strings.FieldDesigners.Common.EditExpression
        };
        cmd.Click += (s_, e_) =>
        {
            object modified;
            // An undo snapshot is taken before the editor opens. It is pushed when EditScript
            // returns true and discarded otherwise, so an edit that returns false adds no undo
            // step.
            var stored = Designer.Undo_CreateSavedState(true);
            if (svc.EditScript(Designer.Report, Designer.Report.DataSourceName, ScriptEditorContextKind.ReportScript,
                exprOwner, exprName, null, true, out modified))
            {
                Designer.Undo_PushSavedState(stored, true);
            }
            else
            {
                Designer.Undo_DiscardSavedState(stored, true);
            }
        };
        return cmd;
    }
}
