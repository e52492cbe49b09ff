/*
 * Edits the line, symbol, fill and smoothing style of one chart data series inside the chart field
 * designer. SetSeries stores the series, its group and a default color. DoLayout then uses the
 * group's chart type and the 3D view settings to decide which of the four editors apply, stacks
 * the visible ones and hides the rest. InternalUpdateUI copies the series styles into the shown
 * editors, and InternalApplyChanges writes back only the style of the editor that raised the
 * change. Both read the same visibility flags, so SetSeries runs layout before refreshing the UI.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
  internal partial class ChartSeriesStyleEditorControl : ChartPageBase
  {
    /// <summary>
    /// Visibility flags, recomputed by UpdateVisibility on each SetSeries call. Both the UI update
    /// and the apply step skip any editor whose flag is false.
    /// </summary>
    private bool _showLineStyle = false;
    private bool _showSymbolStyle = false;
    private bool _showSmooth = false;
    private bool _showFillStyle = false;
    private Color _defColor = Color.Black;

    /// <summary>
    /// Chart group that owns the series; only a Chart2DGroup or a Chart3DGroup turns any editor on.
    /// </summary>
    private object _group;
    private ChartDataSeries _series;

    public ChartSeriesStyleEditorControl()
    {
      InitializeComponent();
      C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(ChartSeriesStyleEditorControl));
      // All four editors share one handler, so InternalApplyChanges tells them apart by comparing
      // its sender with each control.
      chkSmoothed.CheckedChanged += new System.EventHandler(OnEditorChanged);
      btnLine.Click += new System.EventHandler(OnEditorChanged);
      btnFill.Click += new System.EventHandler(OnEditorChanged);
      btnSymbol.Click += new System.EventHandler(OnEditorChanged);
    }

    public override void Init(IServiceProvider provider)
    {
      base.Init(provider);

      Tooltips.SetToolTip(chkSmoothed, Strings.FieldDesigners.ChartField.SeriesStyleEditor.ToolTip_CheckboxSmoothed);
    }

    public void SetSeries(object group, ChartDataSeries series, Color defColor)
    {
      _group = group;
      _series = series;
      _defColor = defColor;
      // Layout runs first because it sets the flags that the update path reads.
      DoLayout();
      RefreshUI(false);
    }

    protected override void InternalUpdateUI(bool refreshData)
    {
      base.InternalUpdateUI(refreshData);

      // With no series the whole control is disabled and no editor is filled.
      if (_series == null)
      {
        Enabled = false;
        return;
      }
      Enabled = true;

      if (_showSmooth)
      {
        // The box is checked only for a spline fit; any other fit type reads as unchecked.
        chkSmoothed.Checked = _series.FitType == ChartFitType.Spline;
      }
      if (_showLineStyle)
      {
        btnLine.Color = _defColor;
        btnLine.DashStyle = _series.LineStyle.Pattern;
        btnLine.LineColor = _series.LineStyle.Color;
        btnLine.LineWidth = FillBrushFactory.ToUnitInfo(_series.LineStyle.Thickness);
      }
      if (_showSymbolStyle)
      {
        btnSymbol.Color = _defColor;
        btnSymbol.SymbolColor = _series.SymbolStyle.Color;
        btnSymbol.SymbolSize = FillBrushFactory.ToUnitInfo(_series.SymbolStyle.Size);
        btnSymbol.SymbolShape = _series.SymbolStyle.Shape;
        btnSymbol.LineColor = _series.SymbolStyle.OutlineColor;
        btnSymbol.LineWidth = FillBrushFactory.ToUnitInfo(_series.SymbolStyle.OutlineWidth);
      }

      if (_showFillStyle)
      {
        btnFill.Color = _defColor;
        btnFill.FillStyle = _series.FillStyle;
        btnFill.SolidColor = _series.FillStyle.Color1;
        btnFill.GradientColor = _series.FillStyle.Color2;
        switch (_series.FillStyle.FillType)
        {
          case ChartFillType.Gradient:
            btnFill.GradientStyle = _series.FillStyle.GradientStyle;
            break;

          case ChartFillType.Hatch:
            btnFill.HatchStyle = _series.FillStyle.HatchStyle;
            break;

          default: // ChartFillType.None
            btnFill.GradientStyle = ChartGradientStyle.None;
            // A cast of -1 stands for no hatch; InternalApplyChanges checks the same value to
            // decide that the fill is not hatched.
            btnFill.HatchStyle = (ChartHatchStyle)(-1);
            break;
        }

        btnFill.Invalidate();
      }
    }

    protected override void InternalApplyChanges(object sender)
    {
      base.InternalApplyChanges(sender);

      if (_series == null)
        return;

      if (sender == chkSmoothed)
      {
        if (_showSmooth)
        {
          // Only None and Spline are switched. Checking the box on a series with another fit type
          // leaves that fit as it is, and unchecking leaves any non-spline fit unchanged.
          if (chkSmoothed.Checked)
          {
            if (_series.FitType == ChartFitType.None)
              _series.FitType = ChartFitType.Spline;
          }
          else
          {
            if (_series.FitType == ChartFitType.Spline)
              _series.FitType = ChartFitType.None;
          }
        }
        return;
      }

      if (sender == btnLine)
      {
        if (_showLineStyle)
        {
          _series.LineStyle.Color = btnLine.CurrentLineColor;
          _series.LineStyle.Pattern = btnLine.DashStyle;
          // Thickness goes back to a float through ToFloat, the reverse of the ToUnitInfo used
          // when loading the editor.
          _series.LineStyle.Thickness = FillBrushFactory.ToFloat(btnLine.LineWidth);
        }
        return;
      }

      if (sender == btnSymbol)
      {
        if (_showSymbolStyle)
        {
          _series.SymbolStyle.Color = btnSymbol.SymbolColor;
          _series.SymbolStyle.Size = FillBrushFactory.ToFloat(btnSymbol.SymbolSize);
          _series.SymbolStyle.Shape = btnSymbol.SymbolShape;
          _series.SymbolStyle.OutlineColor = btnSymbol.LineColor;
          _series.SymbolStyle.OutlineWidth = FillBrushFactory.ToFloat(btnSymbol.LineWidth);
        }
        return;
      }

      if (sender == btnFill)
      {
        if (_showFillStyle)
        {
          _series.FillStyle.Color1 = btnFill.SolidColor;
          _series.FillStyle.Color2 = btnFill.GradientColor;
          // Gradient wins over hatch: if the editor reports both a gradient style and a hatch, the
          // series gets a gradient fill. With neither it becomes None, while both colors are still
          // stored.
          if (btnFill.GradientStyle != ChartGradientStyle.None)
          {
            _series.FillStyle.FillType = ChartFillType.Gradient;
            _series.FillStyle.GradientStyle = btnFill.GradientStyle;
          }
          else if (btnFill.HatchStyle != (ChartHatchStyle)(-1))
          {
            _series.FillStyle.FillType = ChartFillType.Hatch;
            _series.FillStyle.HatchStyle = btnFill.HatchStyle;
          }
          else
          {
            _series.FillStyle.FillType = ChartFillType.None;
          }
        }
        return;
      }
    }

    private void DoLayout()
    {
      UpdateVisibility();
      // Editors stack from y=10 with 20 pixels between them. If chkSmoothed is 16 high at 10,
      // btnLine lands at 46, and a 40-high btnLine puts the next editor at 106.
      int top = 10;
      LayoutControl(chkSmoothed, _showSmooth, ref top);
      LayoutControl(btnLine, _showLineStyle, ref top);
      LayoutControl(btnSymbol, _showSymbolStyle, ref top);
      LayoutControl(btnFill, _showFillStyle, ref top);
    }

    private void LayoutControl(Control editor, bool visible, ref int top)
    {
      // Hidden editors keep their old Top and do not advance the running offset.
      editor.Visible = visible;
      if (visible)
      {
        editor.Top = top;
        top += editor.Height + 20;
      }
    }

    private void UpdateVisibility()
    {
      // All flags start false, so a group of any other type shows no editor.
      _showLineStyle = false;
      _showSymbolStyle = false;
      _showSmooth = false;
      _showFillStyle = false;
      Chart2DGroup group2D = _group as Chart2DGroup;
      if (group2D != null)
      {
        Chart2DType ct = group2D.ChartType;
        // Chart types in this set never take the 3D style, so they keep their flat editors even in
        // a rotated viewport.
        bool no3dStyle = ct == Chart2DType.HiLo || ct == Chart2DType.Polar || ct == Chart2DType.Radar ||
          ct == Chart2DType.HiLoOpenClose || ct == Chart2DType.Candle || ct == Chart2DType.Gantt;
        bool type3d = Is3DViewPort();
        // vp3d and not3 are exact opposites. An XYPlot with Use3D in a deep, rotated view gives
        // vp3d true, so only the fill editor appears; with Rotation and Elevation both 0 it shows
        // line, symbol and smoothing instead.
        bool vp3d = type3d && group2D.Use3D && !no3dStyle;
        bool not3 = !type3d || !group2D.Use3D || no3dStyle;
        bool hiLoStyle = ct == Chart2DType.HiLoOpenClose || ct == Chart2DType.Candle || ct == Chart2DType.Gantt;

        bool hasLine = ct == Chart2DType.XYPlot || ct == Chart2DType.HiLo || ct == Chart2DType.Step ||
          (ct == Chart2DType.Radar && !group2D.Radar.Filled) || ct == Chart2DType.Polar;

        bool hasFill = ct == Chart2DType.Bar || ct == Chart2DType.Area || ct == Chart2DType.Pie ||
          (ct == Chart2DType.Radar && group2D.Radar.Filled) || ct == Chart2DType.Bubble || ct == Chart2DType.Histogram;

        // Hi-lo style types get a line editor but no symbol or smoothing editor.
        _showLineStyle = not3 && (hasLine || hiLoStyle);
        _showSymbolStyle = not3 && hasLine;
        _showSmooth = not3 && hasLine;
        _showFillStyle = vp3d || hasFill;
      }

      Chart3DGroup group3D = _group as Chart3DGroup;
      if (group3D != null)
      {
        // For a 3D group, only an Area chart with the Normal data layout shows editors, and then
        // only line and symbol.
        if (group3D.ChartType == Chart3DType.Area && group3D.ChartData.Layout == Chart3DDataLayout.Normal)
        {
          _showLineStyle = true;
          _showSymbolStyle = true;
        }
      }
    }

    private bool Is3DViewPort()
    {
      // The view counts as 3D only with nonzero depth and some tilt or turn; Depth 10 with
      // Elevation and Rotation both 0 gives false.
      Chart2DView3D view3D = TargetChart.ChartArea2D.PlotArea.View3D;
      return view3D.Depth != 0 && (view3D.Elevation != 0 || view3D.Rotation != 0);
    }
  }
}
