/*
 * Connects a report Field to the FlexReport designer. It supplies context-menu commands, a
 * description, inline text editing, quick-style font and color editing, copying of properties from
 * other field kinds, and design-time drawing. OnDrawContent is the drawing entry point. It checks
 * the content kinds in a fixed order (subreport, shape, barcode, picture, RTF, checkbox glyph,
 * plain text) and hands off to one draw helper, returning after the first kind that applies. Every
 * member reads or writes the wrapped Field exposed by the Field property.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.C1Command;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.FlexReport.Rendering;

internal class FieldDesigner : DesignSourceItem
{
    #region Const strings
    //checkbox image
	private const string CHECKED = "\uf0fe";
	private const string UNCHECKED = "\uf0fd";
	private const string MIXED = "\uf0a4"; 
    #endregion

    #region Constructor
	public FieldDesigner(C1FlexReportDesigner owner, Field field)
		: base(owner, field)
	{
		
	}

	/// <summary>
	/// Hides the base property with the concrete Field type. The cast holds because the constructor
	/// only accepts a Field.
	/// </summary>
	public new Field Field
	{
		get {
            return (Field)base.Field;
        }
	}
    #endregion

    #region Context action
    /// <summary>
    /// Returns null when host services or the subreport design service is missing. Otherwise the
    /// collection always holds three commands in this order: edit Text, link, go to.
    /// </summary>
    public override ContextActionCollection GetContextActions()
	{
        if (Designer.HostServices == null)
            return null;

		var subreportService = Designer.HostServices.GetSubreportDesignService();
		if (subreportService == null)
			return null;

		ContextActionCollection collection = new ContextActionCollection();
		
		//add the edit text
		C1Command c = CreateEditExpressionCommand(Field, "Text");
		collection.Items.Add(c);

		//give link or go to cmd
		bool hasLinked = Field.Subreport != null;

		//commands
		C1Command link = CreateLinkCommand();
		C1Command go = CreateGoToCommand();

		// The link and go-to commands get click handlers only when a subreport is already
		// assigned. Without one, both commands still appear but are disabled. The go-to handler
		// reads Field.Subreport at click time, not when the menu is built.
		if (hasLinked)
		{
			//link command handler
			link.Click += delegate(object s, ClickEventArgs e)
			{
				subreportService.LinkSubreport(Field);
			};

			//go to command handler
			go.Click += delegate(object s, ClickEventArgs e) { subreportService.GoToSubreport(Field.Subreport); };
		}
		else
		{
			link.Enabled = go.Enabled = false;
		}

		collection.Items.Add(link);
		collection.Items.Add(go);
		
		return collection;
	}
    #endregion

    #region Properties
    //description. e.g. field1, label1, etc.
    public override string Description
    {
        get
        {
            // The exact-type test separates a plain Field from a derived type. A derived type gets
            // a format that also shows its runtime type, and both formats receive
            // Field.Calculated.
            Type ty = Field.GetType();
            if (ty == typeof(Field))
                return string.Format(Strings.FieldDesigners.Field.DescriptionFmt, Field.Calculated);
            else
                return string.Format(Strings.FieldDesigners.Field.CustomFieldDescriptionFmt, ty, Field.Calculated);
        }
    }
    #endregion

    #region Expression
    /// <summary>
    /// Gives the script editor the Text property, flagged as an expression when the field is
    /// calculated.
    /// </summary>
    public override ScriptEditorExpressionInfo GetScriptEditorInfo()
    {
        //get expression
        return new ScriptEditorExpressionInfo()
        {
            PropertyName = "Text",
            Text = Field.Text,
            IsExpression = Field.Calculated
        };
    }
    #endregion

    #region Editing
    public override bool CanEditText
    {
        get
        {
            return true;
        }
    }

    public override void ApplyFontAndColor(InplaceTextEditor editor)
    {
		ApplyFont(editor, Field.Font, Field.ForeColor);
    }
    #endregion

    #region Edit text
    public override string Text
    {
        get
        {
            return Field.Text;
        }
        set
        {
            Field.Text = value;
        }
    }

    public override bool IsDatabound
    {
        get
        {
            // A calculated field counts as databound. Otherwise only a picture that is a
            // PictureHolder of type File counts. No picture, or a picture of another type, gives
            // false.
            if (Field.Calculated)
                return true;
            else
            {
                object pic = Field.Picture;
                if (pic != null)
                {
                    var picHolder = pic as PictureHolder;
                    if (picHolder != null)
                        return picHolder.Type == PictureHolderType.File;
                }
                return false;
            }
        }
    }
    #endregion

    #region Edit subreport
    public override void ResetState()
    {
        // Resetting state navigates to the field's subreport through the base GoToSubreport.
        GoToSubreport(Field.Subreport);
    } 
    #endregion

    #region CopyPropertiesFrom
    public override void CopyPropertiesFrom(FieldBase srcField)
    {
        base.CopyPropertiesFrom(srcField);
        // The type checks run in order, so a Field source always takes the first branch. Only a
        // Field source supplies PictureAlign. An RtfField supplies only alignment, font and color.
        // Any other source keeps just what the base copy set.
        if (srcField is Field)
        {
            Field f2 = (Field)srcField;
            Field.Align = f2.Align;
            Field.Font = f2.Font;
            Field.ForeColor = f2.ForeColor;
            Field.TextAngle = f2.TextAngle;
            Field.WordWrap = f2.WordWrap;
			Field.WritingMode = f2.WritingMode;
			Field.PictureAlign = f2.PictureAlign;
			Field.LineSpacing = f2.LineSpacing;
		}
        else if (srcField is TextFieldBase)
        {
            TextFieldBase f2 = (TextFieldBase)srcField;
            Field.Align = f2.Align;
            Field.Font = f2.Font;
            Field.ForeColor = f2.ForeColor;
            Field.TextAngle = f2.TextAngle;
            Field.WordWrap = f2.WordWrap;
			Field.WritingMode = f2.WritingMode;
			Field.LineSpacing = f2.LineSpacing;
		}
        else if (srcField is RtfField)
        {
            RtfField f2 = (RtfField)srcField;
            Field.Align = f2.Align;
            Field.Font = f2.Font;
            Field.ForeColor = f2.ForeColor;
        }
    }
    #endregion

    #region Quick style support
    public override bool CanEditFont
    {
        get
        {
            return true;
        }
    }

    public override void SetFontName(string value)
    {
        //change font name
        Field.Font.Name = value;
    }

    public override void ApplyFontSize(float value, bool abs)
    {
        //change font size
        if (abs)
            Field.Font.Size = value;
        else
            Field.Font.Size = Field.Font.Size + value;
    }

    public override void ApplyFontStyle(bool? bold, bool? italic, bool? underline)
    {
        //change font style
        //null: not use this style
        //false: false this style
        //true: true this style
        if (bold != null)
            Field.Font.Bold = bold.Value; //change bold

        if (italic != null)
            Field.Font.Italic = italic.Value; //change italic

        if (underline != null)
            Field.Font.Underline = underline.Value; //change underline
    }

    public override void SetForeColor(Color value)
    {
        //change color
        Field.ForeColor = value;
    }

    public override void MergeAlign(FieldAlignEnum value, bool merge, bool isVert)
    {
        //change align
        Field.Align = DesignerUtil.MergeFieldAlign(Field.Align, value, merge, isVert);
    }

    public override void AssignReport(C1FlexReport report)
    {
        Field.Subreport = report;
    }

    public override string GetFontName()
    {
        return Field.Font.Name;
    }

    public override float? GetFontSize()
    {
        //font size
        return Field.Font.Size;
    }

    public override void GetFontStyle(out bool? bold, out bool? italic, out bool? underline)
    {
        //font style
        bold = Field.Font.Bold;
        italic = Field.Font.Italic;
        underline = Field.Font.Underline;
    }

    public override Color? GetForeColor()
    {
        //font color
        return Field.ForeColor;
    }

    public override DesignerUtil.TextAlignHorz? GetHorizontalAlign()
    {
        //horizontal align
        return DesignerUtil.GetHorzAlign(Field.Align);
    }
    #endregion

    #region Subreport
    public override C1FlexReport GetReport()
    {
        return Field.Subreport;
    }
    #endregion

    #region Draw helper
    //measure
    private void MeasureTextLayout(IC1TextMeasurementContext ctx, C1TextLayout tl, 
		double width, double height)
    {
        // Converts the field alignment into separate horizontal and vertical document alignments.
        // The layout is then set up with the box size and the field's writing mode, direction,
        // wrapping, line spacing and angle. Callers add their text only after this setup.
        AlignHorzEnum horz;
        AlignVertEnum vert;

        C1.Win.FlexReport.Utils.FieldAlignEnumToDocAlign(Field.Align, null, out horz, out vert);

		ApplyTextLayout(ctx, tl, width, height, horz, vert,
			Field.WritingMode, Field.ActualRightToLeft, Field.WordWrap, 
			Field.LineSpacing, Field.TextAngle);
	}

    //format for drawing text
	private C1TextFormat TextFormat()
    {
        // The format carries the field's font and color. DrawCheckBoxField overrides only its font
        // name.
        return CreateTextFormat(Field.Font, Field.ForeColor);
    }

    //draw field for subreport
    private void DrawSubreport(C1DXGraphics gra, ref DrawArgs drawContext)
    {
		// The field's Text is passed to the shared subreport drawing along with the subreport
		// itself.
		DrawSubreport(gra, ref drawContext, Field.Subreport, Field.Text, null);
	}

    //draw shape
    private void DrawShapeField(C1DXGraphics gra, ref DrawArgs drawContext)
    {
        //get border
        Line line;
		// Picks one border side for the shape outline: the first of Left, Top and Right whose
		// ActualWidth FC.EQ does not match 0. If none qualifies, Bottom is used whatever its
		// width. That side's color, style and width (converted from Document units) are passed to
		// Shape.Draw with the background.
		if (!FC.EQ(Field.Border.Left.ActualWidth, 0))
			line = Field.Border.Left;
		else if (!FC.EQ(Field.Border.Top.ActualWidth, 0))
			line = Field.Border.Top;
		else if (!FC.EQ(Field.Border.Right.ActualWidth, 0))
			line = Field.Border.Right;
		else
			line = Field.Border.Bottom;

		//draw
		Field.Shape.Draw(gra, drawContext.ContentBounds, line.Color, Unit.Convert(line.Width, UnitTypeEnum.Document, 96),
			line.Style, Field.Background);
    }

    //draw barcode
    private void DrawBarcode(C1DXGraphics gra, ref DrawArgs drawContext)
    {
        //get text
        string txt;
        // A calculated field's Text is an expression rather than a value, so a sample string for
        // the barcode type is encoded instead. Literal Text is encoded as it stands.
        if (Field.Calculated)
            txt = BarCodeFieldDesigner.GetSampleText(Field.BarCode);
        else
            txt = Field.Text;

        //plot
		DrawBarCode(gra, ref drawContext, txt,
			Field.BarCode, Field.BarcodeOptions, Field.Font, Field.ForeColor, Field.PictureAlign, Field.ActualRightToLeft);
	}

    //draw picture
	private void DrawPicture(C1DXGraphics gra, ref DrawArgs drawContext, System.Drawing.Image img, PictureHolder picHolder)
    {
		// Adds the field's picture scale, picture alignment and fore color to the shared picture
		// drawing.
		DrawPicture(gra, ref drawContext, img, picHolder, Field.PictureScale, Field.PictureAlign, Field.ForeColor);
    }

    //draw rtf field
    private void DrawRtfField(C1DXGraphics gra, ref DrawArgs drawContext, string str)
    {
        // The clip keeps RTF output inside the content box. The string is wrapped as rich text
        // with the field's font, color and alignment, and a measurement graphics object is created
        // and disposed on each draw.
        using (gra.SetClip(drawContext.ContentBounds))
        {
			using (var ogi = C1FlexReport.CreateMeasurementGraphics())
				gra.DrawRtf(ogi.Graphics,
					RtfField.GetRichTextString(str, Field.Font.Font, Field.ForeColor, Field.Align), 0, -1, drawContext.ContentBounds, true, Field.BackColor);
        }
    }

    //draw checked image
	private void DrawCheckBoxField(C1DXGraphics gra, ref DrawArgs drawContext, string img)
    {
        // An empty glyph draws nothing. The layout is set up first, and the glyph is then added
        // with the field's color and size but the WingDings font.
        if (string.IsNullOrEmpty(img))
            return;

        //measure
        C1TextFormat format = TextFormat();
        format.FontName = "WingDings";
        C1TextLayout tl = gra.TextLayout;
        MeasureTextLayout(gra, tl, drawContext.ContentBounds.Width, drawContext.ContentBounds.Height);
        tl.AddText(img, format);

        //draw
        using (gra.SetClip(drawContext.ContentBounds))
        {
            tl.MeasureAndDraw(gra, drawContext.ContentBounds.Left, drawContext.ContentBounds.Top);
        }
    }

    //draw text
    private void DrawNormalField(C1DXGraphics gra, ref DrawArgs drawContext, string str)
    {
        // Null or empty text draws nothing. The shared gra.TextLayout is set up by
        // MeasureTextLayout before AddText, then measured and drawn at the content box's top-left
        // under a clip.
        if (string.IsNullOrEmpty(str))
            return;

        //measure
        C1TextLayout tl = gra.TextLayout;
        MeasureTextLayout(gra, tl, drawContext.ContentBounds.Width, drawContext.ContentBounds.Height);
        tl.AddText(str, TextFormat());

        //draw
        using (gra.SetClip(drawContext.ContentBounds))
        {
            tl.MeasureAndDraw(gra, drawContext.ContentBounds.Left, drawContext.ContentBounds.Top);
        }
    }
    #endregion

    #region Draw
    /// <summary>
    /// A shape field without a subreport turns off default rendering with RenderFlags.None, because
    /// DrawShapeField paints it. Any field that has a Shape object still adds RoundedCorners.
    /// </summary>
    protected override RenderFlags GetRenderFlags()
    {
        //render flags
        RenderFlags b;

        //shape without subreport -> no default rendering
		if (Field.Subreport == null && Field.ShapeType != ShapeType.None)
			b = RenderFlags.None;
		else
			b = base.GetRenderFlags();

        //contains shape
        if (Field.Shape != null)
            b |= RenderFlags.RoundedCorners;

        return b;
    }

    //this is where all stuff happen
    protected override void OnDrawContent(C1DXGraphics gra, ref DrawArgs drawContext)
    {
		//subreport
		if (Field.Subreport != null)
		{
			// A subreport takes precedence over all other content; shape, barcode, picture and
			// text settings are ignored while one is assigned.
			DrawSubreport(gra, ref drawContext);
			return;
		}

		//not subreport->try to plot shape
		if (Field.ShapeType != ShapeType.None)
		{
			DrawShapeField(gra, ref drawContext);
			return;
		}

		//not shape->try to plot barcode
		if (Field.BarCode != BarCodeEnum.None)
		{
			DrawBarcode(gra, ref drawContext);
			return;
		}

		//not barcode->try to plot picture
		System.Drawing.Image img = null;
		// txt starts empty and is filled only when no image is found. In that case it takes Text,
		// then a checkbox style replaces it with its glyph; for example, CrossBox yields
		// UNCHECKED.
		string txt = string.Empty;
		var picHolder = Field.Picture as PictureHolder;
		if (picHolder != null)
			img = picHolder.Image;

		if (img == null)
		{
			txt = Field.Text;
			switch (Field.CheckBox)
			{
				case CheckBoxEnum.CheckBox:
					txt = CHECKED;
					break;
				case CheckBoxEnum.CrossBox:
					txt = UNCHECKED;
					break;
				case CheckBoxEnum.RadioButton:
					txt = MIXED;
					break;
			}
		}

		var dispose = false;
		// The field may substitute its own design-time text or image. dispose tells whether the
		// returned image must be released here. A PictureHolder alone still routes to DrawPicture
		// even when img is null.
		Field.GetDesignerRenderContent(ref txt, ref img, ref dispose);
		if (img != null || picHolder != null)
		{
			DrawPicture(gra, ref drawContext, img, picHolder);
			if (dispose)
				img.Dispose();
			return;
		}

        //not picture-> try to draw rtf text
        if (Field.RTF)
        {
            // RTF is checked before the checkbox and plain-text paths, so an RTF field is drawn as
            // rich text from txt.
            DrawRtfField(gra, ref drawContext, txt);
            return;
        }

		//not rtf->try to plot checkbox source
		if (Field.CheckBox != CheckBoxEnum.None)
        {
            // Reached only by non-RTF checkbox fields. txt holds the glyph chosen above, or
            // whatever GetDesignerRenderContent returned.
            DrawCheckBoxField(gra, ref drawContext, txt);
            return;
        }

        //not checkbox->Just plot normal text
        if (!Field.Calculated)
        {
            // Literal text is formatted with the field's Format and the parent report's culture;
            // calculated text is drawn as it stands.
            txt = C1.Win.C1Document.Utils.FormatValueC1Report(Field.Format, Field.ParentReport.ActualCulture, txt);
        }
        DrawNormalField(gra, ref drawContext, txt);
    }
    #endregion
}
