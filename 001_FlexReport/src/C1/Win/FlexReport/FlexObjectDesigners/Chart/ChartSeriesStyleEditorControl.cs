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
    /// All sections stay hidden until SetSeries runs DoLayout, so nothing is shown or applied
    /// before that.
    /// </summary>
    private bool _showLineStyle = false;
    private bool _showSymbolStyle = false;
    private bool _showSmooth = false;
    private bool _showFillStyle = false;
    private Color _defColor = Color.Black;

    private object _group;
    private ChartDataSeries _series;

    public ChartSeriesStyleEditorControl()
    {
      InitializeComponent();
      C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(ChartSeriesStyleEditorControl));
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
      // The layout must run before RefreshUI, because InternalUpdateUI and InternalApplyChanges
      // read the flags that UpdateVisibility sets.
      DoLayout();
      RefreshUI(false);
    }

    protected override void InternalUpdateUI(bool refreshData)
    {
      base.InternalUpdateUI(refreshData);

      // Without a series the whole panel is disabled, and applying changes does nothing.
      if (_series == null)
      {
        Enabled = false;
        return;
      }
      Enabled = true;

      if (_showSmooth)
      {
        // Only Spline counts as checked; any other fit type shows unchecked.
        chkSmoothed.Checked = _series.FitType == ChartFitType.Spline;
      }
      if (_showLineStyle)
      {
        btnLine.c = _defColor;
        btnLine.h = _series.LineStyle.Pattern;
        btnLine.e = _series.LineStyle.Color;
        btnLine.f = FillBrushFactory.c(_series.LineStyle.Thickness);
      }
      if (_showSymbolStyle)
      {
        btnSymbol.a = _defColor;
        btnSymbol.c = _series.SymbolStyle.Color;
        btnSymbol.e = FillBrushFactory.c(_series.SymbolStyle.Size);
        btnSymbol.g = _series.SymbolStyle.Shape;
        btnSymbol.d = _series.SymbolStyle.OutlineColor;
        btnSymbol.f = FillBrushFactory.c(_series.SymbolStyle.OutlineWidth);
      }

      if (_showFillStyle)
      {
        btnFill.ah_ = _defColor;
        btnFill.g = _series.FillStyle;
        btnFill.b = _series.FillStyle.Color1;
        btnFill.c = _series.FillStyle.Color2;
        switch (_series.FillStyle.FillType)
        {
          case ChartFillType.Gradient:
            btnFill.d = _series.FillStyle.GradientStyle;
            break;

          case ChartFillType.Hatch:
            btnFill.e = _series.FillStyle.HatchStyle;
            break;

          // The cast -1 marks "no hatch"; InternalApplyChanges compares against this same value.
          default: // ChartFillType.None
            btnFill.d = ChartGradientStyle.None;
            btnFill.e = (ChartHatchStyle)(-1);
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

      // Each editor applies only its own properties and then returns.
      if (sender == chkSmoothed)
      {
        if (_showSmooth)
        {
          if (chkSmoothed.Checked)
          {
            // Only None and Spline are switched. Any other fit type is left as it is whether the
            // box is checked or not.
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
          _series.LineStyle.Color = btnLine.d;
          _series.LineStyle.Pattern = btnLine.h;
          _series.LineStyle.Thickness = FillBrushFactory.d(btnLine.f);
        }
        return;
      }

      if (sender == btnSymbol)
      {
        if (_showSymbolStyle)
        {
          _series.SymbolStyle.Color = btnSymbol.c;
          _series.SymbolStyle.Size = FillBrushFactory.d(btnSymbol.e);
          _series.SymbolStyle.Shape = btnSymbol.g;
          _series.SymbolStyle.OutlineColor = btnSymbol.d;
          _series.SymbolStyle.OutlineWidth = FillBrushFactory.d(btnSymbol.f);
        }
        return;
      }

      if (sender == btnFill)
      {
        if (_showFillStyle)
        {
          _series.FillStyle.Color1 = btnFill.b;
          _series.FillStyle.Color2 = btnFill.c;
          // A gradient takes precedence over a hatch when both are set.
          if (btnFill.d != ChartGradientStyle.None)
          {
            _series.FillStyle.FillType = ChartFillType.Gradient;
            _series.FillStyle.GradientStyle = btnFill.d;
          }
          else if (btnFill.e != (ChartHatchStyle)(-1))
          {
            _series.FillStyle.FillType = ChartFillType.Hatch;
            _series.FillStyle.HatchStyle = btnFill.e;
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
      // Visible editors stack from top 10 with 20 pixels between them. With the designer heights,
      // the checkbox is at 10, the line at 46, the symbol at 106 and the fill at 166.
      int top = 10;
      LayoutControl(chkSmoothed, _showSmooth, ref top);
      LayoutControl(btnLine, _showLineStyle, ref top);
      LayoutControl(btnSymbol, _showSymbolStyle, ref top);
      LayoutControl(btnFill, _showFillStyle, ref top);
    }

    private void LayoutControl(Control editor, bool visible, ref int top)
    {
      editor.Visible = visible;
      if (visible)
      {
        editor.Top = top;
        top += editor.Height + 20;
      }
    }

    private void UpdateVisibility()
    {
      // The flags are reset so that a group that is neither 2D nor 3D shows no sections.
      _showLineStyle = false;
      _showSymbolStyle = false;
      _showSmooth = false;
      _showFillStyle = false;
      Chart2DGroup group2D = _group as Chart2DGroup;
      if (group2D != null)
      {
        Chart2DType ct = group2D.ChartType;
        // These types never take the 3D style, even with Use3D set.
        bool no3dStyle = ct == Chart2DType.HiLo || ct == Chart2DType.Polar || ct == Chart2DType.Radar ||
          ct == Chart2DType.HiLoOpenClose || ct == Chart2DType.Candle || ct == Chart2DType.Gantt;
        bool type3d = Is3DViewPort();
        bool vp3d = type3d && group2D.Use3D && !no3dStyle;
        // This is always the negation of vp3d. In a 3D viewport, the line, symbol and smoothing
        // sections are hidden.
        bool not3 = !type3d || !group2D.Use3D || no3dStyle;
        // These types get a line section but no symbol or smoothing.
        bool hiLoStyle = ct == Chart2DType.HiLoOpenClose || ct == Chart2DType.Candle || ct == Chart2DType.Gantt;

        bool hasLine = ct == Chart2DType.XYPlot || ct == Chart2DType.HiLo || ct == Chart2DType.Step ||
          (ct == Chart2DType.Radar && !group2D.Radar.Filled) || ct == Chart2DType.Polar;

        bool hasFill = ct == Chart2DType.Bar || ct == Chart2DType.Area || ct == Chart2DType.Pie ||
          (ct == Chart2DType.Radar && group2D.Radar.Filled) || ct == Chart2DType.Bubble || ct == Chart2DType.Histogram;

        _showLineStyle = not3 && (hasLine || hiLoStyle);
        _showSymbolStyle = not3 && hasLine;
        _showSmooth = not3 && hasLine;
        // In a 3D viewport, fill is shown for every type not in no3dStyle, including line-based
        // ones.
        _showFillStyle = vp3d || hasFill;
      }

      Chart3DGroup group3D = _group as Chart3DGroup;
      if (group3D != null)
      {
        // Only a 3D Area chart with Normal layout gets line and symbol sections; no 3D case shows
        // fill or smoothing.
        if (group3D.ChartType == Chart3DType.Area && group3D.ChartData.Layout == Chart3DDataLayout.Normal)
        {
          _showLineStyle = true;
          _showSymbolStyle = true;
        }
      }
    }

    private bool Is3DViewPort()
    {
      Chart2DView3D view3D = TargetChart.ChartArea2D.PlotArea.View3D;
      // Zero depth is always flat. Depth 10 with elevation 0 and rotation 0 still counts as flat.
      return view3D.Depth != 0 && (view3D.Elevation != 0 || view3D.Rotation != 0);
    }
  }
}
