/*
 * Adds lazy chart rebuilding and drawing to a design-surface item for a chart field. Any field
 * property change marks the chart dirty; the next draw rebuilds it via the subclass's BuildChart,
 * then draws either the chart or the message that build left.
 */
using System;
using System.Drawing;
using C1.Win.C1Document.Util;
using C1.Win.Interop;
using C1.Win.C1Document;
using C1.Win.C1Document.FlexChart;
using C1.Win.FlexReport;

abstract class ChartFieldDesignerBase : DesignSourceItem
{
    /// <summary>
    /// Set at construction and on every field change, and cleared only after a rebuild during
    /// drawing.
    /// </summary>
    bool chartDirty;
    protected string chartMessage;
    protected ChartBase Chart;

    protected abstract void BuildChart();

    public ChartFieldDesignerBase(C1FlexReportDesigner designer, FlexChartFieldBase field)
        : base(designer, field)
    {
        chartDirty = true;
        field.PropertyChanged += new EventHandler(OnFieldPropertyChanged);
    }

    protected void OnFieldPropertyChanged(object sender, EventArgs e)
    {
        chartDirty = true;
    }

	protected void Rebuild()
	{
        chartMessage = null;
        BuildChart();
	}

    protected override void OnDrawContent(C1DXGraphics painter, ref DrawArgs element)
    {
		// With no chart, such as after ResetChart, nothing is drawn and a pending rebuild stays
		// pending.
		if(Chart == null || element.ContentBounds.IsEmpty)
			return;


		if(chartDirty)
		{
			Rebuild();
			chartDirty = false;
		}

        using(painter.SetClip(element.ContentBounds))
        {
			if(string.IsNullOrEmpty(chartMessage))
			{
				Matrix oldTransform = painter.Transform;
				Matrix translate = Matrix.Identity;
				// Moves the origin to the content's top-left corner before the existing transform,
				// so the chart draws in local coordinates.
				translate.OffsetX += element.ContentBounds.X;
				translate.OffsetY += element.ContentBounds.Y;
				translate = translate.Multiply(oldTransform);
				painter.Transform = translate;

				Chart.Draw(painter, element.ContentBounds.Width, element.ContentBounds.Height);

				// Restores the transform so later drawing is not offset.
				painter.Transform = oldTransform;
			}
			else
			{
				C1TextLayout textLayout = painter.TextLayout;
				textLayout.Init(false,
					Field.ActualRightToLeft, true, 100, 0);
				textLayout.AddText(chartMessage, _bgTextFormat);
				using(painter.SetClip(element.ContentBounds))
					textLayout.MeasureAndDraw(painter, element.ContentBounds.Left, element.ContentBounds.Top);
			}

		}
	}
	/// <summary>
	/// Shared by all instances for drawing status messages.
	/// </summary>
	private static readonly C1TextFormat _bgTextFormat = new C1TextFormat
	{
		FontName = "Segue UI",
		FontSize = 12,
		FontWeight = C1FontWeight.Normal,
		FontStretch = C1FontStretch.Normal,
		ForeColor = SystemColors.WindowText
	};

    public virtual void ResetChart()
    {
        Chart = null;
    }

    public new FlexChartFieldBase Field
    {
        get { return (FlexChartFieldBase)base.Field; }
    }
}
