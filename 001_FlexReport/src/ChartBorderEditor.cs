/*
 * Keeps a chart border's color, style, thickness and four corner roundings as editable state
 * behind a combo button. Assigning Style loads these values from a ChartStyle. Clicking opens a
 * BorderPickerForm filled with the current values and copies its results back after the modal
 * dialog closes. ApplyStyle then writes the values onto a given style's border. The lengths stay
 * in FillBrushFactory.ToUnitInfo form between these steps, and the caption shows the border style
 * after each load or edit.
 */
using System;
using System.Drawing;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;

#pragma warning disable 1591

internal class ChartBorderEditor : ComboButton
{
	private Color borderColor;
	private ChartBorderStyle borderStyle;
	private int thickness;
	private const int ThicknessLimit = -1;
	/// <summary>
	/// The corner fields run left-top, right-top, right-bottom, left-bottom, which OnClick maps to
	/// the picker's R0 through R3.
	/// </summary>
	private int roundingLeftTop;
	private int roundingRightTop;
	private int roundingRightBottom;
	private int roundingLeftBottom;
	private const int RoundingLimit = -1;

	/// <summary>
	/// Write-only: assigning a style loads its border into the
	/// fields and refreshes the caption.
	/// </summary>
	public ChartStyle Style
	{
		set
		{
			ChartBorder border = value.Border;
			borderColor = border.Color;
			borderStyle = border.BorderStyle;
			thickness = FillBrushFactory.ToUnitInfo(border.Thickness);
			roundingLeftTop = FillBrushFactory.ToUnitInfo(border.Rounding.LeftTop);
			roundingRightTop = FillBrushFactory.ToUnitInfo(border.Rounding.RightTop);
			roundingRightBottom = FillBrushFactory.ToUnitInfo(border.Rounding.RightBottom);
			roundingLeftBottom = FillBrushFactory.ToUnitInfo(border.Rounding.LeftBottom);
			Text = "Border: " + borderStyle;
		}
	}

	public void ApplyStyle(ChartStyle chartStyle)
	{
		ChartBorder chartBorder = chartStyle.Border;
		ChartRounding rounding = chartBorder.Rounding;
		// Each property is assigned only when it differs from the stored field, so unchanged
		// properties are left as they are.
		if (chartBorder.Color != borderColor)
		{
			chartBorder.Color = borderColor;
		}
		if (chartBorder.BorderStyle != borderStyle)
		{
			chartBorder.BorderStyle = borderStyle;
		}
		if (chartBorder.Thickness != thickness)
		{
			// Fields hold values converted by FillBrushFactory.ToUnitInfo; ToFloat converts them back
			// before assignment.
			chartBorder.Thickness = FillBrushFactory.ToFloat(thickness);
		}
		if (rounding.LeftTop != roundingLeftTop)
		{
			rounding.LeftTop = FillBrushFactory.ToFloat(roundingLeftTop);
		}
		if (rounding.RightTop != roundingRightTop)
		{
			rounding.RightTop = FillBrushFactory.ToFloat(roundingRightTop);
		}
		if (rounding.RightBottom != roundingRightBottom)
		{
			rounding.RightBottom = FillBrushFactory.ToFloat(roundingRightBottom);
		}
		if (rounding.LeftBottom != roundingLeftBottom)
		{
			rounding.LeftBottom = FillBrushFactory.ToFloat(roundingLeftBottom);
		}
	}

	protected override void OnClick(EventArgs e)
	{
		// IsPressed stays true for the whole modal dialog, so the button looks held while the
		// picker is open.
		base.IsPressed = true;
		BorderPickerForm borderPickerForm = new BorderPickerForm(this)
		{
			Color = borderColor,
			BorderStyle = borderStyle,
			Thickness = thickness,
			R0 = roundingLeftTop,
			R1 = roundingRightTop,
			R2 = roundingRightBottom,
			R3 = roundingLeftBottom
		};
		borderPickerForm.SetLimits(-1.0, -1.0);
		// No dialog result is checked, so the picker's values are always read back once it closes.
		borderPickerForm.ShowDialog();
		borderColor = borderPickerForm.Color;
		borderStyle = borderPickerForm.BorderStyle;
		roundingLeftTop = borderPickerForm.R0;
		roundingRightTop = borderPickerForm.R1;
		roundingRightBottom = borderPickerForm.R2;
		roundingLeftBottom = borderPickerForm.R3;
		thickness = borderPickerForm.Thickness;
		Text = "Border: " + borderStyle;
		// base.OnClick runs after the fields and caption are updated, so handlers it reaches see
		// the edited values.
		base.OnClick(e);
		base.IsPressed = false;
	}
}
