/*
 * Designer for a ShapeField. It copies shape-specific styling between fields, reports itself as
 * never data-bound, and paints the shape into the field's content area using the field's line
 * settings and background.
 */
using System;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX.Direct2D;

internal class ShapeFieldDesigner : DesignSourceItem
{
    public ShapeFieldDesigner(C1FlexReportDesigner r, ShapeField f)
        : base(r, f)
    {
    }

    public new ShapeField Field
    {
        get { return (ShapeField)base.Field; }
    }

    public override void CopyPropertiesFrom(FieldBase field)
    {
        base.CopyPropertiesFrom(field);
        // Only a ShapeField source carries a background, shape and line. For any other field type,
        // only the base properties copied above apply.
        ShapeField sf = field as ShapeField;
        if (sf == null)
            return;

        Field.ShapeBackground.AssignFrom(sf.ShapeBackground);
        Field.Shape.AssignFrom(sf.Shape);
        Field.Line.AssignFrom(sf.Line);
    }

    public override string Description
    {
        get { return string.Format(Strings.FieldDesigners.ShapeField.DescriptionFmt, this.Field.ShapeType); }
    }

    public override bool IsDatabound
    {
        get
        {
            return false;
        }
    }

    protected override void OnDrawContent(C1DXGraphics g, ref DrawArgs renderInfo)
    {
        if (this.Field.Shape != null)
        {
            Line line = this.Field.Line;
            // The line width is converted to pixels at 96 DPI before it is passed to the shape's
            // Draw. Nothing is drawn when Shape is null.
            this.Field.Shape.Draw(g, renderInfo.ContentBounds, line.Color,
                Unit.Convert(line.Width, UnitTypeEnum.Pixel, 96), line.Style, this.Field.ShapeBackground);
        }
    }
}
