/*
 * Design-surface item for a report chart field: it draws a cached design-time image of the chart
 * and offers three context commands that open the data editor, the chart property dialog and the
 * visual effects editor. Each command takes an undo snapshot first and keeps it only when its
 * dialog returns true. The property and effects dialogs work on a temporary WinForms chart built
 * from the field, and the nested converter classes copy that chart's settings back into the field,
 * for 2D and 3D charts. A watcher finds each dialog window after it opens so it can be themed and
 * its tabs adjusted. Dialog bounds are loaded from and saved to the host's settings service when
 * that service exists.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using C1.Win.C1Command;
using C1.Win.C1Document;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.Chart;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;
using static C1.Win.FlexReport.FlexDesigner.Strings.FieldDesigners.ChartField;
using C3 = C1.Win.C1Chart3D;

/// <summary>
/// Design-surface item for one ChartField; the base class's Field is the same object, seen through
/// the Chart property below.
/// </summary>
internal class ChartFieldDesigner2 : DesignSourceItem
{
    /// <summary>
    /// Cached design-time rendering of the chart; null means the next draw must render it again. It
    /// is cleared on any field property change and whenever the field has no drawable area.
    /// </summary>
    private System.Drawing.Image _chartImage;

    public ChartFieldDesigner2(C1FlexReportDesigner designer, ChartField chartField) : base(designer, chartField)
    {
        // Any property change on the field drops the cached image, so the next OnDrawContent
        // renders the chart again with the new settings.
        chartField.PropertyChanged += new EventHandler(delegate(object s, EventArgs e)
        {
            _chartImage = null;
        });
    }

    public ChartField Chart { get { return (ChartField)Field; } }
    /// <summary>
    /// Builds three fresh commands on each call. Every handler runs its dialog between creating an
    /// undo state and either pushing or discarding it, depending on the dialog's result.
    /// </summary>
    public override ContextActionCollection GetContextActions()
    {
        var collection = new ContextActionCollection();

        var item = new C1Command
        {
            Text = ContextMenu_DataSource
        };
        item.Click += OnEditDataSettingsClicked;
        collection.Items.Add(item);

        item = new C1Command
        {
            Text = ContextMenu_ChartProperties
        };
        item.Click += OnEditChartPropertiesClicked;
        collection.Items.Add(item);

        item = new C1Command
        {
            Text = ContextMenu_VisualEffects
        };
        item.Click += OnEditVisualEffectsClicked;
        collection.Items.Add(item);

        return collection;
    }

    private void OnEditDataSettingsClicked(object sender, ClickEventArgs e)
    {
        this.EditDataWithUndo();
    }

    private void OnEditChartPropertiesClicked(object sender, ClickEventArgs e)
    {
        // The saved state is taken before the dialog opens. The visualization type picks the 3D or
        // the 2D dialog, and the state is pushed only when that dialog reports OK; otherwise it is
        // discarded.
        object state = Designer.Undo_CreateSavedState(true);
        if ((Chart.VisualizationType == ChartVisualizationType.Chart3D ? ShowChart3DProperties() : ShowChart2DProperties()))
            Designer.Undo_PushSavedState(state, true);
        else
            Designer.Undo_DiscardSavedState(state, true);
    }

    private void OnEditVisualEffectsClicked(object sender, ClickEventArgs e)
    {
        // Same undo pattern as the chart properties command; the visual effects editor writes to
        // the field only on OK, so a discarded state follows an unchanged field.
        object state = Designer.Undo_CreateSavedState(true);
        if (ShowVisualEffectsEditor())
            Designer.Undo_PushSavedState(state, true);
        else
            Designer.Undo_DiscardSavedState(state, true);
    }

    public override string Description
    {
        get
        {
            // A null or empty data source name is shown as DefaultDataSource. For example, an
            // unset source on a Chart3D field gives DescriptionFmt filled with DefaultDataSource
            // and Chart3D.
            string dataSource = Chart.DataSource;
            if (string.IsNullOrEmpty(dataSource))
            {
                dataSource = DefaultDataSource;
            }

            return string.Format(DescriptionFmt, dataSource, Chart.VisualizationType);
        }
    }

    /// <summary>
    /// True when the chart has nothing to draw from. For 2D, group 0 must hold unbound series, and
    /// group 1 counts as missing only when it has binding data (category groups, series groups or
    /// series values) but no unbound series. Example: group 0 with two unbound series and an empty
    /// group 1 gives false; group 0 with none gives true whatever group 1 holds. Any other
    /// visualization type is judged only by group 0's unbound 3D data.
    /// </summary>
    public bool IsDataMissing
    {
        get
        {
            if (Chart.VisualizationType == ChartVisualizationType.Chart2D)
            {
                Chart2DGroup group0 = Chart.ChartGroups2D.Group0, group1 = Chart.ChartGroups2D.Group1;
                bool hasUnboundSeries0 = group0.ChartData.UnboundSeriesList.Count > 0,
                    hasUnboundSeries1 = group1.ChartData.UnboundSeriesList.Count > 0,
                    hasBindingData1 = group1.ChartData.CategoryGroups.Count > 0
                        || group1.ChartData.SeriesGroups.Count > 0 || group1.ChartData.SeriesValues.Count > 0;
                return !hasUnboundSeries0 || (!hasUnboundSeries1 && hasBindingData1);
            }
            else
                return !Chart.ChartGroups3D.Group0.ChartData.UnboundData.HasUnboundData();
        }
    }

    /// <summary>
    /// Public entry to the data editor; it shares the undo handling of the context-menu command.
    /// </summary>
    public void EditData()
    {
        this.EditDataWithUndo();
    }

    /// <summary>
    /// Draws the chart stretched into the content bounds and renders it only when no cached image
    /// exists. A zero or negative width or height draws nothing and drops the cache. A render
    /// failure draws the exception text in place of the chart and leaves the cache empty, so the
    /// render is tried again on the next draw.
    /// </summary>
    protected override void OnDrawContent(C1DXGraphics graphics, ref DrawArgs args)
    {
        if (Field.Width <= 0 || Field.Height <= 0)
        {
            _chartImage = null;
            return;
        }

        System.Drawing.Image chartImage;
        if (_chartImage != null)
            chartImage = _chartImage;
        else
        {
            try
            {
                chartImage = ChartRenderer.RenderDesignTimeImage(Chart, Field.Width, Field.Height);
            }
            catch (Exception ex)
            {
                RenderException(graphics, args, ex);
                return;
            }

            // The image is cached only after a render that did not throw. A null result stays
            // uncached, and the check below then skips drawing.
            _chartImage = chartImage;
        }

        if (_chartImage == null)
            return;

        graphics.DrawImage(new C1Image(chartImage), args.ContentBounds, args.ContentBounds, ImageAlign.StretchImage);
    }

    /// <summary>
    /// Lays out the exception's full ToString text at the top left of the content area, in the
    /// report font and window-text color. It clips to the content bounds so that long text stays
    /// inside the field's area.
    /// </summary>
    private void RenderException(C1DXGraphics graphics, DrawArgs args, Exception ex)
    {
        var layout = graphics.TextLayout;

        ApplyTextLayout(graphics, layout, args.ContentBounds.Width, args.ContentBounds.Height,
            AlignHorzEnum.Left, AlignVertEnum.Top, WritingMode.Default, Field.ActualRightToLeft,
            true, 100, 0);

        string exMsg = string.Format(ExceptionOccurs, ex.ToString());
        layout.AddText(exMsg, CreateTextFormat(Field.ParentReport.Font, SystemColors.WindowText));

        using (graphics.SetClip(args.ContentBounds))
        {
            layout.MeasureAndDraw(graphics, args.ContentBounds.Left, args.ContentBounds.Top);
        }
    }

    /// <summary>
    /// Shared by the context command and EditData. The undo state is kept only when the data editor
    /// closes with OK.
    /// </summary>
    private void EditDataWithUndo()
    {
        var state = Designer.Undo_CreateSavedState(true);
        if (ShowDataEditor())
            Designer.Undo_PushSavedState(state, true);
        else
            Designer.Undo_DiscardSavedState(state, true);
    }

    /// <summary>
    /// Moves settings between a ChartField and a temporary C1Chart. BuildChart creates the chart
    /// from the field, and ApplyWizardToChart fills it with sample data. ApplyFieldToChart and
    /// SaveVisualEffects both read the chart and write the field. Thicknesses, sizes, marker sizes
    /// and corner radii are multiplied by ParentLineThickness on the way into the field.
    /// </summary>
    private class ChartConverter2D
    {
        /// <summary>
        /// Factor applied to every thickness, size, marker size and corner radius copied into the
        /// field; a chart line thickness of 2 becomes 30 in the field.
        /// </summary>
        private const int ParentLineThickness = 15;
        /// <summary>
        /// Series offset used for new series when the wizard props ask for sliced pies.
        /// </summary>
        private const int UnboundSliceOffset = 20;

        internal C1.Win.C1Chart.C1Chart BuildChart(ChartField chartField)
        {
            // Returns null when the renderer does not produce a 2D C1Chart, and callers then
            // report the dialog as not accepted.
            var winChart = ChartRenderer.BuildWinChart(chartField,
                ChartVisualizationType.Chart2D) as C1.Win.C1Chart.C1Chart;
            return winChart;
        }
        /// <summary>
        /// Copies in order: groups and their series, then the three axes, then antialias flags,
        /// styles, titles, legend and area. Every step reads winChart and writes chartField.
        /// </summary>
        internal void ApplyFieldToChart(C1.Win.C1Chart.C1Chart winChart, ChartField chartField)
        {
            this.SetGroupProperties(winChart, chartField);
            this.SetAxisProperties(winChart, chartField);
            this.SetOtherProperties(winChart, chartField);
        }

        /// <summary>
        /// Resetting every style first means a style that is absent from the chart's saved string
        /// ends up at its defaults instead of keeping earlier values.
        /// </summary>
        internal void SaveVisualEffects(C1.Win.C1Chart.C1Chart winChart, ChartField chartField)
        {
            foreach (var style in chartField.VisualEffects.Styles)
                style.Reset();

            string effects = winChart.VisualEffects.SaveToString();
            SetVisualEffectStringProperties(chartField, effects);
        }

        /// <summary>
        /// Fills group 0 of the chart with fixed sample data shaped for its chart type. hadNoSeries
        /// is read before any series is added. A second series is filled only when the chart
        /// started with none or already had two or more, so a chart that had exactly one series
        /// keeps one.
        /// </summary>
        internal void ApplyWizardToChart(C1.Win.C1Chart.C1Chart winChart, ChartWizardProps wizardProps)
        {
            var group0 = winChart.ChartGroups.Group0;
            bool hadNoSeries = group0.ChartData.SeriesList.Count == 0;

            this.CheckSeriesCount(group0, 1, wizardProps);
            C1.Win.C1Chart.ChartDataSeries series0 = group0.ChartData.SeriesList[0];

            // For bubble charts, X gets the point numbers 1 to 7 and the two fixed arrays go to Y
            // and Y1, giving each of the seven points two values besides its position.
            if (group0.ChartType == C1.Win.C1Chart.Chart2DTypeEnum.Bubble)
            {
                const int BubbleCount = 7;
                var xValues = new float[BubbleCount]
                {
                    1, 3, 7, 9, 9, 13, 15,
                };
                var yValues = new float[BubbleCount]
                {
                    23, 6, 11, 13, 19, 19, 21,
                };
                var indexValues = new float[BubbleCount];
                // indexValues becomes 1, 2, … 7.
                for (int i = 0; i < BubbleCount; i++)
                {
                    indexValues[i] = i + 1;
                }
                series0.X.CopyDataIn(indexValues);
                series0.Y.CopyDataIn(xValues);
                series0.Y1.CopyDataIn(yValues);
                return;
            }

            float[] xData = new float[] { 1, 2, 3, 4, 5 };
            float[] yData = new float[] { 20, 22, 19, 24, 25 };
            float[] lowData = new float[] { 8, 12, 10, 12, 15 };
            float[] highData = new float[] { 10, 16, 17, 15, 23 };
            float[] openData = new float[] { 16, 19, 15, 22, 18 };

            series0.X.CopyDataIn(xData);
            series0.Y.CopyDataIn(yData);
            // HiLo types split the data over two series. Series 0 carries the low values in Y1,
            // and series 1 (when the series-count rule above allows it) carries high in Y and open
            // in Y1.
            if (group0.ChartType == C1.Win.C1Chart.Chart2DTypeEnum.HiLo || group0.ChartType == C1.Win.C1Chart.Chart2DTypeEnum.HiLoOpenClose)
            {
                series0.Y1.CopyDataIn(lowData);
                if (hadNoSeries || group0.ChartData.SeriesList.Count > 1)
                {
                    this.CheckSeriesCount(group0, 2, wizardProps);
                    C1.Win.C1Chart.ChartDataSeries series1 = group0.ChartData.SeriesList[1];
                    series1.X.CopyDataIn(xData);
                    series1.Y.CopyDataIn(highData);
                    series1.Y1.CopyDataIn(openData);
                }
                return;
            }
            else if (group0.ChartType == C1.Win.C1Chart.Chart2DTypeEnum.Candle || group0.ChartType == C1.Win.C1Chart.Chart2DTypeEnum.Gantt)
            {
                // Candle and Gantt keep all four arrays on one series, in Y, Y1, Y2 and Y3.
                series0.Y1.CopyDataIn(lowData);
                series0.Y2.CopyDataIn(highData);
                series0.Y3.CopyDataIn(openData);
                return;
            }
            else
            {
                // All remaining types get a second series that uses the low array as its Y, under
                // the same series-count rule as HiLo.
                if (hadNoSeries || group0.ChartData.SeriesList.Count > 1)
                {
                    this.CheckSeriesCount(group0, 2, wizardProps);
                    C1.Win.C1Chart.ChartDataSeries series1 = group0.ChartData.SeriesList[1];
                    series1.X.CopyDataIn(xData);
                    series1.Y.CopyDataIn(lowData);
                }
                return;
            }
        }

        // 
        // If the chart has not enough series for 'charInfo' [ create some series ].
        //
        private void CheckSeriesCount(C1.Win.C1Chart.ChartGroup chartGroup,
            int requiredCount, ChartWizardProps chartInfo)
        {
            C1.Win.C1Chart.ChartData chartData = chartGroup.ChartData;
            // Starts from the current count, so a group that already has requiredCount or more
            // series is left alone. Each added series gets the wizard's line, symbol, fit and
            // slice settings.
            for (int i = chartData.SeriesList.Count; i < requiredCount; i++)
            {
                C1.Win.C1Chart.ChartDataSeries newSeries = chartData.SeriesList.AddNewSeries();
                SetSeriesProperties(chartInfo, newSeries);
            }
        }

        private void SetSeriesProperties(ChartWizardProps wizardProps, C1.Win.C1Chart.ChartDataSeries series)
        {
            // Null props leave a new series at the chart's own defaults; ApplyWizardToChart can
            // pass null from ShowChart2DProperties.
            if (wizardProps == null) return;

            // When lines are on, any existing pattern is kept and only None is replaced by Solid;
            // when lines are off, the pattern is forced to None. Symbols below follow the same
            // rule, with Box as the fallback shape.
            if (wizardProps.Lines)
            {
                if (series.LineStyle.Pattern == C1.Win.C1Chart.LinePatternEnum.None)
                    series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid;
            }
            else
                series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.None;

            if (wizardProps.Symbols)
            {
                if (series.SymbolStyle.Shape == C1.Win.C1Chart.SymbolShapeEnum.None)
                    series.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Box;
            }
            else
                series.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None;

            // The fit type is copied only for line charts or scatter; otherwise the series keeps
            // its current fit.
            if (wizardProps.Lines || wizardProps.ChartType == Chart2DType.Scatter)
                series.FitType = (C1.Win.C1Chart.FitTypeEnum)wizardProps.Fit;

            // When Offset>0, the chart is exploded. else it is unexploded.
            series.Offset = (wizardProps.Sliced) ? UnboundSliceOffset : 0;
        }
        
        /// <summary>
        /// Reverse of SetSeriesProperties, and it reads series 0 only. The chart type always comes
        /// from the parent group, even when the chart has no series and the other props are left
        /// unchanged.
        /// </summary>
        internal void ReadWizardFromChart(ChartWizardProps wizardProps, C1.Win.C1Chart.C1Chart winChart)
        {
            wizardProps.ChartType = wizardProps.Parent.ChartType;
            var group0 = winChart.ChartGroups.Group0;
            if (group0.ChartData.SeriesList.Count == 0)
                return;
            C1.Win.C1Chart.ChartDataSeries series0 = group0.ChartData.SeriesList[0];
            wizardProps.Lines = (series0.LineStyle.Pattern != C1.Win.C1Chart.LinePatternEnum.None);
            wizardProps.Symbols = (series0.SymbolStyle.Shape != C1.Win.C1Chart.SymbolShapeEnum.None);
            // Converted between the chart and field enums by numeric value.
            wizardProps.Fit = (ChartFitType)series0.FitType;
            // When Offset>0, the chart is exploded. else it is unexploded.
            wizardProps.Sliced = (series0.Offset > 0);
        }

        //
        // Groups
        //
        private void SetGroupProperties(C1.Win.C1Chart.C1Chart winChart, ChartField chartField)
        {
            // Group 1 is passed index 1, and that changes how GroupWinProperties treats a group
            // with no data.
            GroupWinProperties(winChart.ChartGroups.Group0, chartField.ChartGroups2D.Group0, 0);
            GroupWinProperties(winChart.ChartGroups.Group1, chartField.ChartGroups2D.Group1, 1);
        }
        /// <summary>
        /// Copies the group's type and layout flags from the chart, then its series. Series go into
        /// the unbound list when the group already has unbound series, or, for group 1 only, when
        /// it has no binding data. Otherwise only the style, fit and offset of the bound series are
        /// updated.
        /// </summary>
        private void GroupWinProperties(C1.Win.C1Chart.ChartGroup winGroup, Chart2DGroup group,
            int groupIndex)
        {
            group.Visible = winGroup.Visible;
            group.ChartType = (Chart2DType)winGroup.ChartType;
            group.Stacked = winGroup.Stacked;
            group.Is100Percent = winGroup.Is100Percent;
            group.Use3D = winGroup.Use3D;
            group.Bar.Appearance = winGroup.Bar.Appearance;
            group.Radar.Filled = winGroup.Radar.Filled;
            group.Pie.InnerRadius = winGroup.Pie.InnerRadius;

            bool hasBindingData = group.ChartData.CategoryGroups.Count > 0
                || group.ChartData.SeriesGroups.Count > 0
                || group.ChartData.SeriesValues.Count > 0;

            bool hasUnboundData = group.ChartData.UnboundSeriesList.Count > 0;
            // Example: group 1 with no category groups, series groups or series values and an
            // empty unbound list gets hasUnboundData true, so the chart's series become new
            // unbound series. Group 0 in the same state goes down the bound path, finds no
            // SeriesValues and copies no series.
            if (groupIndex == 1) hasUnboundData |= !hasBindingData;

            if (hasUnboundData)
            {
                int unboundCount = group.ChartData.UnboundSeriesList.Count,
                    winSeriesCount = winGroup.ChartData.SeriesList.Count;
                // Walks every chart series. An index past the existing unbound list appends a new
                // entry, which lands at index i because the list grows by one on each pass.
                for (int i = 0; i < winSeriesCount; ++i)
                {
                    ChartUnboundDataSeries unbounded = (i < unboundCount) ?
                        group.ChartData.UnboundSeriesList[i] : group.ChartData.UnboundSeriesList.AddNewSeries();
                    UnboundSeriesWinProperties(winGroup.ChartData.SeriesList[i], unbounded);
                }

                // Remove redundant series.
                if (unboundCount > winSeriesCount)
                {
                    // Removes from the end so earlier indexes stay valid; with 5 unbound series
                    // and 3 chart series, indexes 4 and then 3 are removed.
                    for (int j = unboundCount - 1; j >= winSeriesCount; j--)
                        group.ChartData.UnboundSeriesList.RemoveAt(j);
                }
            }
            else
            {
                // Clamp 'winSeriesCount' to 'boundSeriesCount'.
                int boundSeriesCount = group.ChartData.SeriesValues.Count;
                // Bound series keep their bound data, and only their style, fit and offset are
                // copied. With 4 bound series and 2 chart series, the loop stops after the first
                // 2.
                for (int i = 0; i < boundSeriesCount; ++i)
                {
                    if (i >= winGroup.ChartData.SeriesList.Count) break;

                    BoundSeriesWinProperties(winGroup.ChartData.SeriesList[i], group.ChartData.SeriesValues[i]);
                }
            }
        }

        private void BoundSeriesWinProperties(C1.Win.C1Chart.ChartDataSeries winSeries,
            ChartDataSeries boundSeries)
        {
            boundSeries.LineStyle.Pattern = winSeries.LineStyle.Pattern;
            boundSeries.SymbolStyle.Shape = (ChartSymbolShape)winSeries.SymbolStyle.Shape;
            boundSeries.FitType = (ChartFitType)winSeries.FitType;
            boundSeries.Offset = winSeries.Offset;
        }

        /// <summary>
        /// Unbound series hold their own data, so besides the label, fit, offset and styles, the X
        /// and Y to Y3 arrays are copied out of the chart.
        /// </summary>
        private void UnboundSeriesWinProperties(C1.Win.C1Chart.ChartDataSeries winSeries,
            ChartUnboundDataSeries unboundSeries)
        {
            // even if WizardProps doesn't include the Label property,
            // we copy it as default.
            unboundSeries.Label = winSeries.Label;
            unboundSeries.FitType = (ChartFitType)winSeries.FitType;
            unboundSeries.Offset = winSeries.Offset;
            UnboundLineWinProperties(winSeries.LineStyle, unboundSeries.LineStyle);
            UnboundSymbolWinProperties(winSeries.SymbolStyle, unboundSeries.SymbolStyle);
            UnboundFillWinProperties(winSeries.FillStyle, unboundSeries.FillStyle);

            // CopyDataOut is asked for double[], and the as-cast turns any other result into null,
            // which leaves that array null in the field.
            unboundSeries.X = winSeries.X.CopyDataOut(typeof(double[])) as double[];
            unboundSeries.Y = winSeries.Y.CopyDataOut(typeof(double[])) as double[];
            unboundSeries.Y1 = winSeries.Y1.CopyDataOut(typeof(double[])) as double[];
            unboundSeries.Y2 = winSeries.Y2.CopyDataOut(typeof(double[])) as double[];
            unboundSeries.Y3 = winSeries.Y3.CopyDataOut(typeof(double[])) as double[];
        }

        /// <summary>
        /// Color and pattern are copied as they are, and thickness is scaled; a chart thickness of
        /// 1 is stored as 15.
        /// </summary>
        private void UnboundLineWinProperties(C1.Win.C1Chart.ChartLineStyle winLine, ChartLineStyle unboundLine)
        {
            unboundLine.Color = winLine.Color;
            unboundLine.Pattern = winLine.Pattern;
            unboundLine.Thickness = winLine.Thickness * ParentLineThickness;
        }

        /// <summary>
        /// Outline width and size are scaled by the same factor; the shape is converted by numeric
        /// value.
        /// </summary>
        private void UnboundSymbolWinProperties(C1.Win.C1Chart.ChartSymbolStyle winSymbol, ChartSymbolStyle unboundSymbol)
        {
            unboundSymbol.Color = winSymbol.Color;
            unboundSymbol.OutlineColor = winSymbol.OutlineColor;
            unboundSymbol.OutlineWidth = winSymbol.OutlineWidth * ParentLineThickness;
            unboundSymbol.Shape = (ChartSymbolShape)winSymbol.Shape;
            unboundSymbol.Size = winSymbol.Size * ParentLineThickness;
        }

        /// <summary>
        /// Enum members are converted by numeric value between the chart and field types, while
        /// colors and alpha are copied as they are.
        /// </summary>
        private void UnboundFillWinProperties(C1.Win.C1Chart.FillStyle winFill, ChartFillStyle unboundFill)
        {
            unboundFill.FillType = (ChartFillType)winFill.FillType;
            unboundFill.Color1 = winFill.Color1;
            unboundFill.Color2 = winFill.Color2;
            unboundFill.Alpha = winFill.Alpha;
            unboundFill.GradientStyle = (ChartGradientStyle)winFill.GradientStyle;
            unboundFill.HatchStyle = (ChartHatchStyle)winFill.HatchStyle;
        }

        //
        // Axes
        //
        private void SetAxisProperties(C1.Win.C1Chart.C1Chart winChart, ChartField chartField)
        {
            // Axis X
            AxisWinProperties(winChart.ChartArea.AxisX, chartField.ChartArea2D.AxisX);
            // Axis Y
            AxisWinProperties(winChart.ChartArea.AxisY, chartField.ChartArea2D.AxisY);
            // Axis Y2
            AxisWinProperties(winChart.ChartArea.AxisY2, chartField.ChartArea2D.AxisY2);
        }
        /// <summary>
        /// Each axis is copied in four parts: placement and title, scale, annotation with value
        /// labels, then major and minor grids.
        /// </summary>
        private void AxisWinProperties(C1.Win.C1Chart.Axis winAxis, Chart2DAxis axis)
        {
            AxisProperties(winAxis, axis);
            ScaleProperties(winAxis, axis);
            AnnoProperties(winAxis, axis);
            GridProperties(winAxis, axis);
        }

        private void AxisProperties(C1.Win.C1Chart.Axis winAxis, Chart2DAxis axis)
        {
            axis.Visible = winAxis.Visible;
            axis.Compass = winAxis.Compass;
            axis.Rotation = winAxis.Rotation;
            axis.OnTop = winAxis.OnTop;
            axis.Title = winAxis.Text;
            // Font and ForeColor are copied only when the chart's ShouldSerialize methods report
            // them as set; otherwise the field keeps its own values.
            if (winAxis.ShouldSerializeFont())
                axis.Font = winAxis.Font;
            if (winAxis.ShouldSerializeForeColor())
                axis.ForeColor = winAxis.ForeColor;
        }
        private void ScaleProperties(C1.Win.C1Chart.Axis winAxis, Chart2DAxis axis)
        {
            // Auto flags and the explicit min, max, units and origin are all copied, whichever of
            // them is in effect.
            axis.IsLogarithmic = winAxis.IsLogarithmic;
            axis.Reversed = winAxis.Reversed;
            axis.AutoMin = winAxis.AutoMin;
            axis.AutoMax = winAxis.AutoMax;
            axis.AutoMajor = winAxis.AutoMajor;
            axis.AutoMinor = winAxis.AutoMinor;
            axis.AutoOrigin = winAxis.AutoOrigin;
            axis.Min = winAxis.Min;
            axis.Max = winAxis.Max;
            axis.UnitMajor = winAxis.UnitMajor;
            axis.UnitMinor = winAxis.UnitMinor;
            axis.Origin = winAxis.Origin;
        }
        private void AnnoProperties(C1.Win.C1Chart.Axis winAxis, Chart2DAxis axis)
        {
            axis.AnnoMethod = winAxis.AnnoMethod;
            axis.AnnoFormat = winAxis.AnnoFormat;
            axis.AnnoFormatString = winAxis.AnnoFormatString;
            axis.AnnoRotation = winAxis.AnnotationRotation;
            // The field's value labels are cleared and rebuilt, so they match the chart's list one
            // for one and in the same order; a chart with no labels leaves the field with none.
            axis.ValueLabels.Clear();
            foreach (C1.Win.C1Chart.ValueLabel winValueLabel in winAxis.ValueLabels)
            {
                Chart2DValueLabel valueLabel = axis.ValueLabels.AddNewLabel();
                ValueLabelWinProperties(winValueLabel, valueLabel);
            }
        }
        private void ValueLabelWinProperties(C1.Win.C1Chart.ValueLabel winValueLabel, Chart2DValueLabel valueLabel)
        {
            valueLabel.Appearance = winValueLabel.Appearance;
            // Empty colors are skipped, and the new label keeps its own color values.
            if (!winValueLabel.BackColor.IsEmpty)
                valueLabel.BackColor = winValueLabel.BackColor;
            if (!winValueLabel.Color.IsEmpty)
                valueLabel.Color = winValueLabel.Color;
            valueLabel.GridLine = winValueLabel.GridLine;
            // The marker size is scaled by ParentLineThickness like the other sizes.
            valueLabel.MarkerSize = winValueLabel.MarkerSize * ParentLineThickness;
            valueLabel.Text = winValueLabel.Text;
            valueLabel.Value = winValueLabel.Value;
        }
        private void GridProperties(C1.Win.C1Chart.Axis winAxis, Chart2DAxis axis)
        {
            GridPropertiesOneLevel(winAxis.GridMajor, axis.GridMajor);
            GridPropertiesOneLevel(winAxis.GridMinor, axis.GridMinor);
        }
        /// <summary>
        /// The chart's AutoSpace maps to AutoSpacing; only the thickness is scaled.
        /// </summary>
        private void GridPropertiesOneLevel(C1.Win.C1Chart.ChartGridStyle winGrid, Chart2DGridStyle grid)
        {
            grid.Visible = winGrid.Visible;
            grid.AutoSpacing = winGrid.AutoSpace;
            grid.Spacing = winGrid.Spacing;
            grid.Color = winGrid.Color;
            grid.Pattern = winGrid.Pattern;
            grid.Thickness = winGrid.Thickness * ParentLineThickness;
        }

        //
        // Other Properties
        //
        private void SetOtherProperties(C1.Win.C1Chart.C1Chart winChart, ChartField chartField)
        {
            // The header and footer share TitleWinProperties, and the chart's default style,
            // titles, legend and area all pass through StyleWinProperties.
            chartField.UseAntiAliasedGraphics = winChart.UseAntiAliasedGraphics;
            chartField.UseAntiAliasedText = winChart.UseAntiAliasedText;
            StyleWinProperties(winChart.Style, chartField.DefaultStyle);
            TitleWinProperties(winChart.Header, chartField.Header);
            TitleWinProperties(winChart.Footer, chartField.Footer);
            LegendWinProperties(winChart.Legend, chartField.Legend);
            AreaWinProperties(winChart.ChartArea, chartField.ChartArea2D);
        }

        private void TitleWinProperties(C1.Win.C1Chart.Title winTitle, ChartTitle title)
        {
            title.Visible = winTitle.Visible;
            title.Compass = winTitle.Compass;
            title.Text = winTitle.Text;
            StyleWinProperties(winTitle.Style, title.Style);
        }
        private void LegendWinProperties(C1.Win.C1Chart.Legend winLegend, ChartLegend legend)
        {
            legend.Visible = winLegend.Visible;
            legend.Compass = winLegend.Compass;
            legend.Text = winLegend.Text;
            legend.Orientation = winLegend.Orientation;
            StyleWinProperties(winLegend.Style, legend.Style);
        }

        private void AreaWinProperties(C1.Win.C1Chart.Area winArea, Chart2DArea area)
        {
            area.Inverted = winArea.Inverted;
            StyleWinProperties(winArea.Style, area.Style);
            PlotAreaWinProperties(winArea.PlotArea, area.PlotArea);
        }

        private void PlotAreaWinProperties(C1.Win.C1Chart.PlotArea winPlotArea, Chart2DPlotArea plotArea)
        {
            plotArea.Boxed = winPlotArea.Boxed;
            // Opaque and BackColor are copied only when the chart marks them as set; the second
            // color, gradient and hatch are always copied.
            if (winPlotArea.ShouldSerializeOpaque())
                plotArea.Opaque = winPlotArea.Opaque;
            if (winPlotArea.ShouldSerializeBackColor())
                plotArea.BackColor = winPlotArea.BackColor;
            plotArea.BackColor2 = winPlotArea.BackColor2;
            plotArea.GradientStyle = (ChartGradientStyle)winPlotArea.GradientStyle;
            plotArea.HatchStyle = (ChartHatchStyle)winPlotArea.HatchStyle;
            View3DWinProperties(winPlotArea.View3D, plotArea.View3D);
        }

        private void View3DWinProperties(C1.Win.C1Chart.View3D winView, Chart2DView3D view3D)
        {
            view3D.Depth = winView.Depth;
            view3D.Elevation = winView.Elevation;
            view3D.Rotation = winView.Rotation;
        }

        /// <summary>
        /// Shared by the default style, titles, legend and area. The border block runs only when
        /// the chart marks its border as set, so an untouched chart border leaves the field's
        /// border as it was.
        /// </summary>
        private void StyleWinProperties(C1.Win.C1Chart.Style winStyle, ChartStyle style)
        {
            if (winStyle.ShouldSerializeForeColor())
                style.ForeColor = winStyle.ForeColor;
            if (winStyle.ShouldSerializeOpaque())
                style.Opaque = winStyle.Opaque;
            if (winStyle.ShouldSerializeBackColor())
                style.BackColor = winStyle.BackColor;
            style.BackColor2 = winStyle.BackColor2;
            style.GradientStyle = (ChartGradientStyle)winStyle.GradientStyle;
            style.HatchStyle = (ChartHatchStyle)winStyle.HatchStyle;
            if (winStyle.ShouldSerializeBorder())
                BorderWinProperties(winStyle.Border, style.Border);
            if (winStyle.ShouldSerializeFont())
                style.Font = winStyle.Font;
        }

        /// <summary>
        /// The border style is copied only when it is set; thickness is scaled, and rounding
        /// follows.
        /// </summary>
        private void BorderWinProperties(C1.Win.C1Chart.Border winBorder, ChartBorder border)
        {
            if (winBorder.ShouldSerializeBorderStyle())
                border.BorderStyle = (ChartBorderStyle)winBorder.BorderStyle;
            border.Color = winBorder.Color;
            border.Thickness = winBorder.Thickness * ParentLineThickness;
            RoundingWinProperties(winBorder.Rounding, border.Rounding);
        }
        private void RoundingWinProperties(C1.Win.C1Chart.Rounding winRounding, ChartRounding rounding)
        {
            // All is copied as it is while each corner is scaled; a corner of 3 becomes 45.
            rounding.All = winRounding.All;
            rounding.LeftBottom = winRounding.LeftBottom * ParentLineThickness;
            rounding.LeftTop = winRounding.LeftTop * ParentLineThickness;
            rounding.RightBottom = winRounding.RightBottom * ParentLineThickness;
            rounding.RightTop = winRounding.RightTop * ParentLineThickness;
        }

        //
        // Visual Effects
        //
        private void SetVisualEffectStringProperties(ChartField chartField, string effects)
        {
            // Splits the saved effects string on ';'. The first piece always goes to the style
            // named Default, and each later piece must be name=value. A piece without exactly one
            // '=' is skipped, as is a name for which the field returns null. Example: "A;B=C;D"
            // gives Default "A", gives style B "C" and skips "D".
            char[] items = new char[] { ';' };
            string[] properties = effects.Split(items);
            if (properties.Length == 0) return;

            SetVisualEffectStringProperties(chartField.VisualEffects["Default"], properties[0]);
            for (int i = 1; i < properties.Length; i++)
            {
                string[] keyValue = properties[i].Split(new char[] { '=' });
                if (keyValue.Length == 2)
                {
                    var effect = chartField.VisualEffects[keyValue[0]];
                    if (effect != null)
                        SetVisualEffectStringProperties(effect, keyValue[1]);
                }
            }
        }
        
        private void SetVisualEffectStringProperties(ChartVisualEffectsStyle effects, string effectString)
        {
            // Expects a comma list of at least 20 numbers; a shorter, empty or null string only
            // switches the style on and leaves the rest as reset.
            float[] values = this.SplitStringToFloats(effectString);

            if (values == null || values.Length < 20)
            {
                effects.Enabled = true;
                return;
            }

            // Entries 0 to 8 (angle, light and edge width) are set in SetVE_TypeProperties;
            // entries 9 to 19 are set below.
            this.SetVE_TypeProperties(effects, values);

            // For the flag entries, zero means false and any other value means true. Entries 13 to
            // 15 and 18 are truncated to int.
            effects.Enabled = (values[9] == 0) ? false : true;
            effects.GroupElements = (values[10] == 0) ? false : true;
            effects.Scalable = (values[11] == 0) ? false : true;
            effects.ScaleEffect = values[12];

            effects.Colors.Brightness = (int)values[13];
            effects.Colors.Saturation = (int)values[14];
            effects.Colors.HueShift = (int)values[15];

            effects.Shadow.Soft = (values[16] == 0) ? false : true;
            effects.Shadow.Offset = values[17];
            effects.Shadow.Transparency = (int)values[18];

            effects.Edge.Rounding = values[19];
        }

        /// <summary>
        /// Needs at least 9 values. Light shape and gradient are truncated to int and converted by
        /// numeric value to the field enums.
        /// </summary>
        private void SetVE_TypeProperties(ChartVisualEffectsStyle effects, float[] values)
        {
            if (values == null || values.Length < 9)
                return;

            effects.Angle = values[0];

            effects.Light.Scale = values[1];
            effects.Light.Size = values[2];
            effects.Light.Focus = values[3];
            effects.Light.Shift = values[4];
            effects.Light.Intensity = values[5];
            effects.Light.Shape = (ChartLightShape)((int)values[6]);
            effects.Light.Gradient = (ChartLightGradient)((int)values[7]);

            effects.Edge.Width = values[8];
        }

        /// <summary>
        /// Parses each comma-separated piece with the invariant culture, so '.' is the decimal
        /// separator whatever the user's locale. A piece that fails to parse becomes 0, because
        /// TryParse sets its out value to 0; "1,2.5,x" yields 1, 2.5, 0. A null or empty string
        /// returns null.
        /// </summary>
        private float[] SplitStringToFloats(string str)
        {
            if (string.IsNullOrEmpty(str)) return null;
            string[] parsedValues = str.Split(',');
            int valueCount = parsedValues.Length;
            float[] result = new float[valueCount];

            for (int i = 0; i < valueCount; i++)
            {
                float.TryParse(
                    parsedValues[i],
                    System.Globalization.NumberStyles.Any,
                    System.Globalization.CultureInfo.InvariantCulture,
                    out float value
                );
                result[i] = value;
            }
            return result;
        }
    }

    /// <summary>
    /// Opens the chart's own property dialog on a temporary C1Chart built from the field and
    /// returns true only on OK. Before the dialog is shown, wizard props for another chart type are
    /// reset, and sample data goes in when group 0 has no unbound series. Dialog bounds are loaded
    /// and saved under a fixed key whatever the result.
    /// </summary>
    internal bool ShowChart2DProperties()
    {
        var converter = new ChartConverter2D();
        C1.Win.C1Chart.C1Chart chart = converter.BuildChart(Chart);
        if (chart == null) return false;
        Chart2DGroup groupInfo0 = Chart.ChartGroups2D.Group0;
        // Props recorded for a different chart type are reset to the current type before they are
        // used below.
        if (groupInfo0.WizardProps != null && groupInfo0.WizardProps.ChartType != groupInfo0.ChartType)
            groupInfo0.WizardProps.Reset(groupInfo0.ChartType);

        bool hasUnboundSeries0 = groupInfo0.ChartData.UnboundSeriesList.Count > 0;
        // Only a group 0 without unbound series gets the wizard's sample data; WizardProps may be
        // null here, which only skips style settings on added series.
        if (!hasUnboundSeries0)
            converter.ApplyWizardToChart(chart, groupInfo0.WizardProps);


        Chart2DGroup groupInfo1 = Chart.ChartGroups2D.Group1;
        bool hasUnboundSeries1 = groupInfo1.ChartData.UnboundSeriesList.Count > 0,
            hasBindingData1 = groupInfo1.ChartData.CategoryGroups.Count > 0
                || groupInfo1.ChartData.SeriesGroups.Count > 0
                || groupInfo1.ChartData.SeriesValues.Count > 0;

        // The base page mask gets extra page bits when group 0 has unbound series and another set
        // when group 1 is unbound or has no binding data. These are the same cases that
        // GroupWinProperties treats as unbound.
        const int Mask = 0x07FFFF03;
        const int UnboundGroup0Pages = 0x14;
        const int UnboundGroup1Pages = 0xA0;
        var tabMask = (C1.Win.C1Chart.PropertyPageFlags)Mask;
        if (hasUnboundSeries0)
            tabMask |= (C1.Win.C1Chart.PropertyPageFlags)UnboundGroup0Pages;

        if (hasUnboundSeries1 || !hasBindingData1)
            tabMask |= (C1.Win.C1Chart.PropertyPageFlags)UnboundGroup1Pages;

        // Every edit in the dialog is written back to the field at once, not only on OK. On Cancel
        // the dialog puts the chart back and raises this event again, so the field gets its old
        // settings back; the caller only discards the undo state.
        chart.ChartChanged += new EventHandler(delegate(object s, EventArgs e)
        {
            // Wraps the converter's many property writes in one update. The wizard props are read
            // back afterwards so they follow series 0.
            Chart.BeginUpdate();
            converter.ApplyFieldToChart(chart, Chart);
            converter.ReadWizardFromChart(groupInfo0.WizardProps, chart);
            Chart.EndUpdate(true);
        });

        // Saved bounds seed the dialog. ShowProperties takes them by ref and hands back the final
        // bounds, which are saved below.
        var uiState = new UiWindowState();
        var settings = Designer.HostServices.GetService(typeof(ISettingsPersisterService))
            as ISettingsPersisterService;
        if (settings != null)
            settings.LoadObject("ChartField2DChartPropertiesState", uiState);
        var bounds = uiState.Bounds;
        DialogResult result = DialogResult.No;
        var args = new HostServicesHolder { HostServices = Designer.HostServices };
        // The watcher searches this thread's windows for one owned by the designer form and runs
        // the action on it. The action turns off maximize and minimize and applies the designer
        // theme. It also themes each tab page added later to the dialog's direct child
        // 'tabControl1'.
        using (new DialogWindowWatcher(Designer.FindForm(), args, (hwnd, actionArgs) =>
            {
                Control controlForm = Control.FromHandle(hwnd);
                Form form = controlForm as Form;
                if (form != null)
                {
                    form.MaximizeBox = false;
                    form.MinimizeBox = false;
                }
                if(actionArgs is HostServicesHolder)
                {
                    ApplyTheme(controlForm, ((HostServicesHolder)actionArgs).HostServices);
                }
                // Find with false searches only the dialog's direct children; when no TabControl
                // by that name is found, nothing more is done.
                Control[] tabs = controlForm.Controls.Find("tabControl1", false);
                if (tabs.Length == 0) return;
                TabControl tab = tabs[0] as TabControl;
                if (tab == null) return;
                if(actionArgs is HostServicesHolder)
                {
                    // Names already seen are skipped, so a page added again under the same name is
                    // themed once.
                    var tabNames = new List<string>();
                    tab.ControlAdded += (s, e) =>
                    {
                        if (e.Control != null && !tabNames.Contains(e.Control.Name))
                        {
                            tabNames.Add(e.Control.Name);
                            ApplyTheme(e.Control, ((HostServicesHolder)actionArgs).HostServices);
                        }
                    };
                }
            }))
        {
            result = chart.ShowProperties(tabMask, ref bounds);
        }

        if (settings != null)
        {
            uiState.Bounds = bounds;
            settings.SaveObject("ChartField2DChartPropertiesState", uiState);
        }

        return result == DialogResult.OK;
    }

    /// <summary>
    /// 3D counterpart: it copies group 0's type and elevation and contour flags, the view, the
    /// contour color set and the level count from the chart into the field.
    /// </summary>
    private class ChartConverter3D
    {
        internal C3.C1Chart3D BuildChart3D(ChartField chartField)
        {
            var winChart = ChartRenderer.BuildWinChart(chartField,
                ChartVisualizationType.Chart3D) as C3.C1Chart3D;
            return winChart;
        }
        internal void ApplyFieldToChart3D(C3.C1Chart3D winChart, ChartField chartField)
        {
            GroupWinProperties(winChart, chartField);
            OtherProperties(winChart, chartField);
        }
        //
        // Group
        //
        private void GroupWinProperties(C3.C1Chart3D winChart, ChartField chartField)
        {
            C3.Chart3DGroup winGroup = winChart.ChartGroups.Group0;
            ChartGroup3DWinProperties(winGroup, chartField.ChartGroups3D.Group0);
        }
        private void ChartGroup3DWinProperties(C3.Chart3DGroup winGroup, Chart3DGroup chartGroup)
        {
            chartGroup.ChartType = (Chart3DType)winGroup.ChartType;
            chartGroup.Elevation.IsMeshed = winGroup.Elevation.IsMeshed;
            chartGroup.Elevation.IsShaded = winGroup.Elevation.IsShaded;
            chartGroup.Elevation.DropLines = winGroup.Elevation.DropLines;
            chartGroup.Contour.IsContoured = winGroup.Contour.IsContoured;
            chartGroup.Contour.IsZoned = winGroup.Contour.IsZoned;
        }
        //
        // Other Properties
        //
        private void OtherProperties(C3.C1Chart3D winChart, ChartField chartField)
        {
            ViewWinProperties(winChart.ChartArea.View, chartField.ChartArea3D.View);
            chartField.ChartGroups3D.ContourStyles.ColorSet = winChart.ChartGroups.ContourStyles.ColorSet;
            chartField.ChartGroups3D.Group0.Contour.NumLevels = winChart.ChartGroups.Group0.Contour.NumLevels;
        }
        private void ViewWinProperties(C3.Chart3DView winView, Chart3DView view)
        {
            view.RotationX = winView.RotationX;
            view.RotationY = winView.RotationY;
            view.RotationZ = winView.RotationZ;
            view.Perspective = winView.Perspective;
            view.XScale = winView.XScale;
            view.YScale = winView.YScale;
            view.ViewportScale = winView.ViewportScale;
            view.View3D = winView.View3D;
        }
    }

    /// <summary>
    /// Same flow as the 2D version, without wizard data or a page mask. Every ChartChanged copies
    /// the chart into the field, the bounds are kept under their own key, and the watcher action
    /// also removes the tab page at index 1 of 'tabControl1'.
    /// </summary>
    internal bool ShowChart3DProperties()
    {
        var converter = new ChartConverter3D();
        C3.C1Chart3D chart = converter.BuildChart3D(Chart);
        if (chart == null) return false;

        chart.ChartChanged += new EventHandler(delegate (object s, EventArgs e)
        {
            Chart.BeginUpdate();
            converter.ApplyFieldToChart3D(chart, Chart);
            Chart.EndUpdate(true);
        });

        var uiState = new UiWindowState();
        var settings = Designer.HostServices.GetService(typeof(ISettingsPersisterService))
            as ISettingsPersisterService;
        if (settings != null)
            settings.LoadObject("ChartField3DChartPropertiesState", uiState);
        var bounds = uiState.Bounds;
        DialogResult result;
        var args = new HostServicesHolder { HostServices = Designer.HostServices };
        using (new DialogWindowWatcher(Designer.FindForm(), args, (hwnd, actionArgs) =>
            {
                Control controlForm = Control.FromHandle(hwnd);
                Form form = controlForm as Form;
                if (form != null)
                {
                    form.MaximizeBox = false;
                    form.MinimizeBox = false;
                }
                if (actionArgs is HostServicesHolder)
                {
                    ApplyTheme(controlForm, ((HostServicesHolder)actionArgs).HostServices);
                }
                Control[] tabs = controlForm.Controls.Find("tabControl1", false);
                if (tabs.Length == 0) return;
                TabControl tab = tabs[0] as TabControl;
                if (tab == null) return;
                tab.TabPages.RemoveAt(1);
            }))
        {
            result = chart.ShowProperties(ref bounds);
        }

        if (settings != null)
        {
            uiState.Bounds = bounds;
            settings.SaveObject("ChartField3DChartPropertiesState", uiState);
        }
        return result == DialogResult.OK;
    }

    /// <summary>
    /// Finds a window owned by the parent form on the UI thread and runs an action on it. The
    /// constructor posts the first search with BeginInvoke, so the search runs only after the
    /// caller has gone on into its dialog call. Each search that matches nothing is posted again,
    /// up to ten searches in all, and Dispose stops any later search.
    /// </summary>
    internal class DialogWindowWatcher : IDisposable
    {
        /// <summary>
        /// GW_OWNER command for GetWindow, which asks for a window's owner.
        /// </summary>
        private const uint GwOwner = 4u;
        private readonly Form _parentForm;
        private readonly Action<IntPtr, object> _action;
        private readonly object _actionState;
        /// <summary>
        /// Number of searches done so far; -1 after Dispose makes FindAndTopMost return at once.
        /// </summary>
        private int _triesCount;

        public DialogWindowWatcher(Form parentForm, object state, Action<IntPtr, object> action)
        {
            _parentForm = parentForm;
            _action = action;
            _actionState = state;
            parentForm.BeginInvoke(new MethodInvoker(FindAndTopMost));
        }

        public void Dispose()
        {
            _triesCount = -1;
        }

        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr GetWindow(IntPtr hwnd, uint cmd);

        [DllImport("user32.dll")]
        static extern bool EnumThreadWindows(int threadId, EnumWindowCallback callBack, IntPtr state);
        private delegate bool EnumWindowCallback(IntPtr hWnd, IntPtr lParam);
        [DllImport("kernel32.dll")]
        static extern int GetCurrentThreadId();

        /// <summary>
        /// EnumThreadWindows returns true only when the callback returned true for every window,
        /// meaning windows were enumerated and none was owned by the parent form. _triesCount then
        /// goes 1, 2, …, and the tenth failed search does not post again.
        /// </summary>
        private void FindAndTopMost()
        {
            if (_triesCount < 0)
                return;
            var success = EnumThreadWindows(GetCurrentThreadId(), Callback, IntPtr.Zero);
            if (success && (_triesCount += 1) < 10)
            {
                this._parentForm.BeginInvoke(new MethodInvoker(FindAndTopMost));
            }
        }
        private bool Callback(IntPtr hwnd, IntPtr state)
        {
            // Returning false stops the enumeration at the first owned window, so one search runs
            // the action at most once.
            if (GetWindow(hwnd, GwOwner) == _parentForm.Handle)
            {
                _action.Invoke(hwnd, _actionState);
                return false;
            }
            return true;
        }
        
    }
    /// <summary>
    /// Carries the host services into a watcher action through its object state argument; each
    /// action themes only when the state is of this type.
    /// </summary>
    private class HostServicesHolder
    {
        private FlexDesignerHostServices _hostServices;
        public FlexDesignerHostServices HostServices{
            get{
                return _hostServices;
            }
            set {
                _hostServices = value;
            } 
        }
    }
    /// <summary>
    /// Shows the data editor modally, restoring saved bounds first. The form's location and size
    /// are saved after it closes on any result, but only OK is reported as a change.
    /// </summary>
    internal bool ShowDataEditor()
    {
        var dataEditor = new ChartFieldDataEditor();
        var settings = Designer.HostServices.GetService(typeof(ISettingsPersisterService))
            as ISettingsPersisterService;
        if (settings != null)
        {
            var uiState = new UiWindowState();
            settings.LoadObject("ChartFieldDataEditorState", uiState);
            UpdateFormState(dataEditor, uiState.Bounds);
        }

        dataEditor.Init(Chart, Designer.HostServices);
        DialogResult diaResult = dataEditor.ShowDialog();

        // save the 'bounds' properties of 'ChartFieldDataEditor'
        if (settings != null)
        {
            var uiState2 = new UiWindowState
            {
                Bounds = new System.Drawing.Rectangle(dataEditor.Location, dataEditor.Size)
            };
            settings.SaveObject("ChartFieldDataEditorState", uiState2);
        }
        return diaResult == DialogResult.OK;
    }

    /// <summary>
    /// Empty bounds, as when nothing was saved, leave the form's default start position. The start
    /// position is set to Manual first so that the Location is used.
    /// </summary>
    private static void UpdateFormState(Form dataEditor, System.Drawing.Rectangle bounds)
    {
        if (bounds.IsEmpty)
            return;
        dataEditor.StartPosition = FormStartPosition.Manual;
        dataEditor.Location = bounds.Location;
        dataEditor.Size = bounds.Size;
    }
    /// <summary>
    /// Applies the cached theme of the host's theme service to the control and all its children. A
    /// null control, null host services or missing theme service does nothing.
    /// </summary>
    private static void ApplyTheme(Control controlForm, FlexDesignerHostServices hostServices)
    {
        if (controlForm == null || hostServices == null) return;
        var themeService = hostServices.GetThemeService();
        if (themeService == null) return;
        C1.Win.C1Themes.C1ThemeController.ApplyThemeToControlTree(controlForm, themeService.CachedTheme, null, false);
    }
    /// <summary>
    /// Builds a temporary 2D chart, shows its visual effects editor and, only on OK, copies the
    /// effects string into the field inside one update. Unlike the properties dialog, nothing
    /// reaches the field before OK. Bounds are saved under their own key on any result.
    /// </summary>
    internal bool ShowVisualEffectsEditor()
    {
        var converter = new ChartConverter2D();
        C1.Win.C1Chart.C1Chart winChart = converter.BuildChart(Chart);
        if (winChart == null) return false;

        var uiState = new UiWindowState();
        var settings = Designer.HostServices.GetService(typeof(ISettingsPersisterService))
            as ISettingsPersisterService;
        if (settings != null)
            settings.LoadObject("ChartFieldVisualEffectsEditorState", uiState);
        Form dummyForm = null;
        System.Drawing.Rectangle bounds = uiState.Bounds;
        // When saved bounds exist, the chart is placed on a temporary form that is never shown and
        // is disposed after the editor closes.
        if (!bounds.IsEmpty)
        {
            dummyForm = new Form();
            dummyForm.Controls.Add(winChart);
        }

        DialogResult result;
        var args = new HostServicesHolder { HostServices = Designer.HostServices };
        // This watcher only applies the theme to the editor window; it does not touch the editor's
        // buttons or tabs.
        using (new DialogWindowWatcher(Designer.FindForm(), args, (hwnd, actionArgs) =>
            {
                Control controlForm = Control.FromHandle(hwnd);
                if(actionArgs is HostServicesHolder)
                {
                    ApplyTheme(controlForm, ((HostServicesHolder)actionArgs).HostServices);
                }
            }))
        {
            result = winChart.ShowVisualEffectsEditor(ref bounds);
        }
        if (dummyForm != null)
            dummyForm.Dispose();

        if (settings != null)
        {
            uiState.Bounds = bounds;
            settings.SaveObject("ChartFieldVisualEffectsEditorState", uiState);
        }

        if (result == DialogResult.OK)
        {
            Chart.BeginUpdate();
            converter.SaveVisualEffects(winChart, Chart);
            Chart.EndUpdate(true);
        }
        return result == DialogResult.OK;
    }
}
