using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using System.Drawing;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.C1Command;
using System.Drawing.Drawing2D;
/* some support classes used by the report designer. */
/*====================== Begin: Grid =============================*/
namespace C1.Win.FlexReport
{
/* This class holds the state of the Grid and it's associated properties, etc.
     */
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class Grid
    {
        /// true to show the grid, false otherwise
        internal const bool DefaultVisible = true;
        /// if true, mouse edits will be aligned to the grid
        internal const bool DefaultSnap = false;
        /// default measurement units
        internal const GridUnits DefaultUnits = GridUnits.Auto;
        /// default spacing (twips) in Custom mode
        internal const int DefaultCustomSpacing = 1440;
        //=========================== Private Data ===============================
        private C1FlexReportDesigner ownerDesigner;
        /// We scale the device-independent coords to the requested units.
        /// This controls how much.
        private float dipScale;
        /// This controls how many ticks to draw for every measured division.
        /// Ticks are drawn every dipScale/divisionMultiplier DIPs, and every
        /// divisionMultiplier-th tick (i.e. every dipScale DIPs) is a major one.
        private int divisionMultiplier;
        //----------
        private bool _fVisible = DefaultVisible;
        private bool _fSnap = DefaultSnap;
        private GridUnits _gridUnits = DefaultUnits;
        private int _customSpacing = DefaultCustomSpacing;

        internal Grid(C1FlexReportDesigner designer)
        {
            this.ownerDesigner = designer;
            // Assigned through the property so dipScale and divisionMultiplier get set. Otherwise
            // both stay 0 and scaleF is NaN. The designer must not be null, because the setter
            // invalidates it.
            this.Units = DefaultUnits;
        }

        //=========================== Public Properties ==========================

        /// <summary>
        /// true if grid should be shown
        /// </summary>
        [DefaultValue(DefaultVisible)]
        [Description("Indicates whether the grid is visible.")]
        public bool Visible
        {
            get { return _fVisible; }
            set
            {
                _fVisible = value;
                this.ownerDesigner.Invalidate();
            }
        }

        /// <summary>
        /// true if mouse edits should be automatically aligned to grid
        /// marks - false to edit freely
        /// </summary>
        [DefaultValue(DefaultSnap)]
        [Description("Indicates whether mouse editing actions should snap to grid measurements.")]
        public bool Snap
        {
            get { return _fSnap; }
            set
            {
                // Nothing drawn depends on Snap, so no repaint is needed.
                _fSnap = value;
            }
        }

        /// <summary>
        /// measurement units - cm/inches unless Custom specified, in
        /// which case it's 1 inch.
        /// </summary>
        [DefaultValue(DefaultUnits)]
        [Description("The grid units.")]
        public GridUnits Units
        {
            get { return _gridUnits; }
            set
            {
                _gridUnits = value;

                // Auto is resolved only here. _gridUnits keeps Auto, and a later region change is
                // not seen until Units is assigned again.
                switch (value)
                {
                    case GridUnits.Auto:
                        /* figure out what this means - on Win32: Regioninfo.CurrentRegion */
                        if (RegionInfo.CurrentRegion.IsMetric)
                            goto case GridUnits.Metric;
                        else
                            goto case GridUnits.English;

                    // Ticks every 37.795277 / 2 ≈ 18.9 DIPs, and every 2nd tick is major.
                    case GridUnits.Metric:
                        /* display metric units */
                        dipScale = 37.795277f;
                        divisionMultiplier = 2; /* i.e. tick at every cm */
                        break;
                    // Ticks every 96 / 8 = 12 DIPs, and every 8th tick (96 DIPs) is major.
                    case GridUnits.English:
                        /* display English units */
                        dipScale = 96f;
                        divisionMultiplier = 8;  /* i.e. tick at every inch */
                        break;
                    // A multiplier of 1 makes every tick a major line.
                    case GridUnits.Custom:
                        /* display spacing specified by customSpacing property */
                        dipScale = DesignerUtil.TwipsToDips(_customSpacing);
                        divisionMultiplier = 1;
                        break;
                }
                /* Adjust grid to reflect new units. */
                DesignUnitsChanged();
            }
        }

        /// <summary>
        /// If Units = Custom, then specify # of twips per tick.
        /// (clamped to 200..14400)
        /// </summary>
        [DefaultValue(DefaultCustomSpacing)]
        [Description("Specifies the number of twips per tick mark when the Units property is set to Custom (only major grid lines are drawn in this case).")]
        public int CustomSpacing
        {
            get { return _customSpacing; }
            set
            {
                // Stored clamped even when Units is not Custom: 100 becomes 200, and 20000 becomes
                // 14400. Switching to Custom later rescales through the Units setter.
                _customSpacing = Math.Max(200, Math.Min(14400, value));
                if (_gridUnits == GridUnits.Custom)
                {
                    this.dipScale = DesignerUtil.TwipsToDips(_customSpacing);
                    this.divisionMultiplier = 1;
                }
                DesignUnitsChanged();
            }
        }

        //=========================== Internal Methods ===========================
        private void DesignUnitsChanged()
        {
            ownerDesigner.Invalidate();
        }

        /// <summary>
        /// Returns the rectangle snapped to the grid
        /// for the specified band.
        /// </summary>
        internal RectF SnapRectToGrid(RectF contentBounds, int i)
        {
            float y = ownerDesigner.Bands[i].GetEffectiveHeight(ownerDesigner);
            // Rounding is done with the band's effective height added to Y, and that height is
            // taken off again in the result. i must be a valid band index.
            contentBounds.Y += y;

            float scaleF = dipScale / divisionMultiplier;

            // Math.Round rounds halves to even, so 1.5 and 2.5 both go to 2. With scaleF 12 a Left
            // of 17 becomes 12. Width and height come from the snapped edges, so they become 0
            // when both edges round to the same tick.
            int x1 = (int)Math.Round(contentBounds.Left / scaleF);
            int x2 = (int)Math.Round(contentBounds.Right / scaleF);

            int y1 = (int)Math.Round(contentBounds.Top / scaleF);
            int y2 = (int)Math.Round(contentBounds.Bottom / scaleF);

            RectF result = new RectF(x1 * scaleF, y1 * scaleF - y, (x2 - x1) * scaleF, (y2 - y1) * scaleF);
            return result;
        }

        internal void DrawGrid(int iBand, DeviceContext g, IRenderResourcesProvider resProvider)
        {
            if (!ownerDesigner.IsBandVisible(iBand))
            {
                return;
            }
            ReportBand band = ownerDesigner.Bands[iBand];
            if (band.IsCollapsed)
            {
                return;
            }
            float x1 = ownerDesigner.GetBandStartVertRulerMeasurement(iBand);
            float y1 = band.Height;
            float scaleF = dipScale / divisionMultiplier;

            // A band shorter than one tick gets no grid lines at all.
            if (y1 < scaleF)
            {
                return;
            }

            // Divided by the zoom so the product stays 0.5; at zoom 2 the width is 0.25.
            float width = 0.5f / resProvider.ZoomFactor;

            // The brush is shared. Each major line switches it to Frame and back, so it is left at
            // FrameLight.
            resProvider.SolidBrush.SetColor(SelectionTheme.FrameLight);

            float drawWidth = band.Layout.Context.Width;
            float left = ownerDesigner.TopLeftOffset.X;
            drawWidth = Math.Min(drawWidth, (ownerDesigner.ContentWidth - left) / resProvider.ZoomFactor);
            // This is the first tick right of the left offset. With left 0 it is 1, which skips
            // the line at x = 0. With left -30, zoom 1 and scaleF 12 it is floor(2.5) + 1 = 3.
            int start = (int)Math.Floor(-left / resProvider.ZoomFactor / scaleF) + 1;
            int end = (int)Math.Ceiling(drawWidth / scaleF);

            Point2F pt1 = new Point2F(0, 0);
            Point2F pt2 = new Point2F(0, y1);

            /* i+1 to avoid major gridline at top left corner which
             * is already drawn by the border around the design pane. */
            for (int i = start; i < end; i++)
            {
                pt1.X = pt2.X = scaleF * i;
                bool major = (i % divisionMultiplier == 0);
                if (major)
                {
                    resProvider.SolidBrush.SetColor(SelectionTheme.Frame);
                }
                g.DrawLine(pt1, pt2, resProvider.SolidBrush, width, resProvider.D2DStrokeStyle);

                if (major)
                {
                    resProvider.SolidBrush.SetColor(SelectionTheme.FrameLight);
                }
            }

            pt1 = new Point2F(-left / resProvider.ZoomFactor, x1);
            pt2 = new Point2F(drawWidth, x1);

            end = (int)Math.Ceiling(y1 / scaleF);
            // Starts at 1 so no line is drawn on the band's top edge. With height 50 and scaleF
            // 12, end is 5 and the lines fall at 12, 24, 36 and 48.
            for (int i = 1; i < end; i++)
            {
                pt1.Y = pt2.Y = scaleF * i;
                bool major = (i % divisionMultiplier == 0);
                if (major)
                {
                    resProvider.SolidBrush.SetColor(SelectionTheme.Frame);
                }

                g.DrawLine(pt1, pt2, resProvider.SolidBrush, width, resProvider.D2DStrokeStyle);

                if (major)
                {
                    resProvider.SolidBrush.SetColor(SelectionTheme.FrameLight);
                }
            }
        }
    } /* ---- end of class Grid ---- */
} /* ---- end of namespace ---- */
/*====================== End: Grid =============================*/
