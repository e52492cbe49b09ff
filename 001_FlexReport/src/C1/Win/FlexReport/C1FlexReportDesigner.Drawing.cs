/*
 * Renders the report designer surface with Direct2D in a fixed sequence of layers. DrawContent
 * clips to the content area and makes several passes over the bands through DrawBands, which
 * tracks each band's vertical offset and hands every band to a painter callback. Later passes draw
 * over earlier ones: band backgrounds, grid, unselected items, band chrome, selected items, the
 * marquee, selection overlays and snap guides. The side bar, rulers and frame are then drawn
 * outside the clip. All passes share one brush whose colour is set before each draw, and the
 * snap-guide helpers read the active tool's state.
 */
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;

namespace C1.Win.FlexReport
{
    public partial class C1FlexReportDesigner : DxControlBase, IRenderResourcesProvider
    {
        /// <summary>
        /// Returns dashStrokeStyle. This and the next few members are hidden from the property grid
        /// and IntelliSense, and they expose drawing resources to painting code that receives this
        /// control.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public StrokeStyle D2DStrokeStyle { get { return dashStrokeStyle; } }

        /// <summary>
        /// Explicit interface implementation, so the device context is reachable only through
        /// IRenderResourcesProvider.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        DeviceContext IRenderResourcesProvider.D2DDeviceContext { get { return D2DDeviceContext; } }

        /// <summary>
        /// The current scroll offset, exposed under a different name.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public Point2F TopLeftOffset { get { return scrollOffset; } }

        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public float ContentWidth { get { return ContentRect.Width; } }

        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public ImageStore ImageStore { get { return imageStore; } }

        /// <summary>
        /// Returns false without drawing anything when the content area has no width or height. The
        /// order of the passes below decides which layer ends up on top.
        /// </summary>
        protected override bool DrawContent(DeviceContext dc)
        {
            if (ContentRect.Width <= 0 || ContentRect.Height <= 0)
                return false;

            // The clip is interpreted through the current transform, so the transform is reset
            // first to place the clip in control coordinates.
            dc.Transform = Matrix3x2.Identity;
            dc.PushAxisAlignedClip(ContentRect.ToRectF(), AntialiasMode.Aliased);
            // The clear is limited to the pushed clip, so only the content area gets the
            // background colour.
            dc.Clear(SelectionTheme.ControlBase);

            // Base matrix that every band pass starts from.
            var matrix = Matrix3x2.Identity;

            //Draw band backgrounds
            DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => InvokeBandPainter(dc_, tr_, i_, oy_, d_), (dc_, i_) =>
            {
                // First layer: each visible band's margin rectangle, drawn beneath everything
                // else.
                bands[i_].DrawMarginRect(dc_, this);
            });

            if (grid.Visible)
            {
                // The grid pass sets drawHiddenPages, so DrawGrid runs for every band, including
                // those IsBandVisible rejects.
                DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => InvokeBandPainter(dc_, tr_, i_, oy_, d_), (dc_, i_) =>
                {
                    grid.DrawGrid(i_, dc_, this);
                }, true);
            }

            //Draw unselected items
            DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => InvokeBandPainter(dc_, tr_, i_, oy_, d_), (dc_, i_) =>
            {
                // Unselected items are painted first so that selected items, drawn in a later
                // pass, appear above them.
                bands[i_].Items.ForEach(item_ =>
                {
                    if (!selectionManager.IsSelected(item_.Content))
                        item_.Paint(dc_, false, this);
                });
            });

            // Passing a null drawFunc sends each band to DrawBand, which draws over the unselected
            // items.
            DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => DrawBand(dc_, tr_, i_, oy_, this), null);

            //Draw selected items
            DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => InvokeBandPainter(dc_, tr_, i_, oy_, d_), (dc_, i_) =>
            {
                bands[i_].Items.ForEach(item_ =>
                {
                    if (selectionManager.IsSelected(item_.Content))
                        item_.Paint(dc_, true, this);
                });
            });

            //Draw selection rectangle
            if (activeAction is SelectionTool)
            {
                // Resets to the base matrix so the marquee is drawn in control coordinates rather
                // than under a transform left by a band pass.
                dc.SetTransform(ref matrix);
                var topleft = GetLocationPoint(activeAction.StartState);
                var rightBottom = GetLocationPoint(activeAction.EndState);
                // Built from the tool's start and end points. A start of (10,20) and an end of
                // (110,70) give x=10, y=20, width 100 and height 50.
                var rect = new RectF(topleft.X, topleft.Y, rightBottom.X - topleft.X, rightBottom.Y - topleft.Y);
                // The marquee is filled first and then outlined, so the border stays visible over
                // the fill.
                brush.SetColor(SelectionTheme.PrimaryLight);
                dc.FillRectangle(rect, brush);
                brush.SetColor(SelectionTheme.PanelShadow);
                dc.DrawRectangle(rect, brush, 1, null);
            }

            DrawBands(dc, matrix, (dc_, tr_, i_, oy_, d_) => InvokeBandPainter(dc_, tr_, i_, oy_, d_), (dc_, i_) =>
            {
                // Selection overlays are drawn after all items so handles are never hidden by item
                // content.
                selectionManager.DrawSelectionOverlay(dc_, i_, bands, this);
            });

            //Draw snap guides
            if (activeAction is SnappingTool)
                DrawRegions(dc, matrix);

            // The clip is popped here because the side bar, rulers and frame lie outside
            // ContentRect.
            dc.PopAxisAlignedClip();

            //Draw band side bar
            if (Geometry.ShowCaptions)
                DrawRulerFrame(dc, matrix);

            //Draw ruler
            DrawPageAndRulers(dc, matrix, MetricRulers);

            // The frame is drawn last so it sits above the rulers.
            DrawFrame(dc);

            return true;
        }

        /// <summary>
        /// Runs updateMatrixFunc, with drawFunc passed through, for each band that IsBandVisible
        /// accepts, or for every band when drawHiddenPages is true.
        /// </summary>
        private void DrawBands(DeviceContext dc, Matrix3x2 transform, Action<DeviceContext, Matrix3x2, int, float, Action<DeviceContext, int>> updateMatrixFunc, Action<DeviceContext, int> drawFunc = null, bool drawHiddenPages = false)
        {
            // Bands stack downward from the content top, shifted by the scroll position.
            var offsetY = ContentRect.Top + scrollOffset.Y;
            bool isVisible = false;
            for (int i = 0; i < bands.Count; i++)
            {
                isVisible = IsBandVisible(i);
                if (isVisible || drawHiddenPages)
                {
                    updateMatrixFunc(dc, transform, i, offsetY, drawFunc);
                }

                // The offset grows even for skipped bands, so later bands keep their positions.
                // With ContentRect.Top 20, scroll Y -100 and heights 50 and 80, the bands receive
                // -80 and -30.
                offsetY += bands[i].GetHeight(currentZoom);
            }
        }

        /// <summary>
        /// Draws a line from one edge of pageRect to innerRect. Normally it runs to innerRect's
        /// opposite side; with drawStopperLine it stops at innerRect's matching side.
        /// </summary>
        private void DrawAnchorLine(DeviceContext dc, RectF pageRect, RectF innerRect, EdgeSide direction, bool drawStopperLine = false)
        {
            var overlap = pageRect;
            overlap.IntersectFast(ref innerRect);
            Point2F p0, p1;
            // The line's position across its direction is the centre of the overlap between the
            // two rects. If they share no span, innerRect's centre is used. A pageRect spanning y
            // 10–30 and an innerRect spanning y 20–50 overlap at 20–30, giving mergeY 25.
            var mergeY = overlap.Height > 0 ? overlap.Center.Y : innerRect.Center.Y;
            var mergeX = overlap.Width > 0 ? overlap.Center.X : innerRect.Center.X;
            switch (direction)
            {
                case EdgeSide.Left:
                    p0 = new Point2F(pageRect.Left, mergeY);
                    p1 = new Point2F(drawStopperLine ? innerRect.Left : innerRect.Right, mergeY);
                    break;
                case EdgeSide.Top:
                    p0 = new Point2F(mergeX, pageRect.Top);
                    p1 = new Point2F(mergeX, drawStopperLine ? innerRect.Top : innerRect.Bottom);
                    break;
                case EdgeSide.Right:
                    p0 = new Point2F(pageRect.Right, mergeY);
                    p1 = new Point2F(drawStopperLine ? innerRect.Right : innerRect.Left, mergeY);
                    break;
                case EdgeSide.Bottom:
                    p0 = new Point2F(mergeX, pageRect.Bottom);
                    p1 = new Point2F(mergeX, drawStopperLine ? innerRect.Bottom : innerRect.Top);
                    break;
                default:
                    p0 = p1 = Point2F.Empty;
                    break;
            }
            dc.DrawLine(p0, p1, brush, 1, null);
        }

        /// <summary>
        /// Draws a line through one edge of pageRect that spans the full content area. Left and
        /// Right give vertical lines from ContentRect.Top to Bottom; Top and Bottom give horizontal
        /// lines.
        /// </summary>
        private void DrawSideGuide(DeviceContext dc, RectF pageRect, EdgeSide direction)
        {
            Point2F p0, p1;
            switch (direction)
            {
                case EdgeSide.Left:
                    p0 = new Point2F(pageRect.Left, ContentRect.Top);
                    p1 = new Point2F(pageRect.Left, ContentRect.Bottom);
                    break;
                case EdgeSide.Top:
                    p0 = new Point2F(ContentRect.Left, pageRect.Top);
                    p1 = new Point2F(ContentRect.Right, pageRect.Top);
                    break;
                case EdgeSide.Right:
                    p0 = new Point2F(pageRect.Right, ContentRect.Top);
                    p1 = new Point2F(pageRect.Right, ContentRect.Bottom);
                    break;
                case EdgeSide.Bottom:
                    p0 = new Point2F(ContentRect.Left, pageRect.Bottom);
                    p1 = new Point2F(ContentRect.Right, pageRect.Bottom);
                    break;
                default:
                    p0 = p1 = Point2F.Empty;
                    break;
            }

            dc.DrawLine(p0, p1, brush, 1, null);
        }

        /// <summary>
        /// The guide line for this side is drawn only once per list. The colour comes from the kind
        /// of the first entry, whichever kind that is.
        /// </summary>
        private void DrawLineEntries(DeviceContext dc, List<SnappingTool.SnapLine> list, EdgeSide direction, RectF pageRect)
        {
            var bStopperLine = false;
            foreach (var info in list)
            {
                switch (info.Kind)
                {
                    case SnappingTool.SnapKind.Edge:
                        if (!bStopperLine)
                        {
                            brush.SetColor(SelectionTheme.AccentLight);
                            DrawSideGuide(dc, pageRect, direction);
                            bStopperLine = true;
                        }

                        // An ItemIndex of -1 means the snap target is not an item, so there is no
                        // item side to highlight.
                        if (info.ItemIndex != -1)
                        {
                            brush.SetColor(SelectionTheme.AccentLighter);
                            var rect = GetItemRect(info.SectionIndex, info.ItemIndex);
                            // Thickens the snapped side of the target item with a 4-unit stroke.
                            DesignerUtil.DrawRectSide(dc, ref rect, info.Side, brush, 4f);
                        }
                        break;
                    case SnappingTool.SnapKind.Offset:
                        if (!bStopperLine)
                        {
                            brush.SetColor(SelectionTheme.AccentDark);
                            DrawSideGuide(dc, pageRect, direction);
                            bStopperLine = true;
                        }

                        if (info.ItemIndex != -1)
                        {
                            brush.SetColor(SelectionTheme.AccentDarker);
                            var rect = GetItemRect(info.SectionIndex, info.ItemIndex);
                            DesignerUtil.DrawRectSide(dc, ref rect, info.Side, brush, 4f);
                            
                            brush.SetColor(SelectionTheme.AccentDark);
                            // Joins the primary selection to the item it is offset from.
                            DrawAnchorLine(dc, pageRect, rect, direction);
                        }
                        else if (info.SectionIndex != -1)
                        {
                            brush.SetColor(SelectionTheme.AccentDark);
                            // There is no item but there is a band, so the anchor runs to the band
                            // rectangle and stops at its near side.
                            DrawAnchorLine(dc, pageRect, GetBandRect(info.SectionIndex, false), direction, true);
                        }
                        break;
                    // Grid snaps only get the guide line, with no target highlight.
                    case SnappingTool.SnapKind.Grid:
                        if (!bStopperLine)
                        {
                            brush.SetColor(SelectionTheme.TextMuted);
                            DrawSideGuide(dc, pageRect, direction);
                            bStopperLine = true;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Only called while activeAction is a SnappingTool, which makes the cast below valid.
        /// </summary>
        private void DrawRegions(DeviceContext dc, Matrix3x2 transform)
        {
            dc.SetTransform(ref transform);
            brush.SetColor(SelectionTheme.AccentBase);
            // Outlines each active target with four full-length guides in the base accent colour.
            foreach (var target in selectionManager.SelectedBands.Where(t => t.IsActive))
            {
                var rect = GetTargetItemRect(target);
                DrawSideGuide(dc, rect, EdgeSide.Left);
                DrawSideGuide(dc, rect, EdgeSide.Top);
                DrawSideGuide(dc, rect, EdgeSide.Right);
                DrawSideGuide(dc, rect, EdgeSide.Bottom);
            }

            // Snap lines are drawn relative to the primary selection only, and only for the sides
            // the tool reports as snapped.
            if (selectionManager.PrimarySelection.IsActive)
            {
                var guides = ((SnappingTool)activeAction).Guides;
                var primaryRect = GetTargetItemRect(selectionManager.PrimarySelection);
                if (guides.SnappedLeft)
                    DrawLineEntries(dc, guides.LeftLines, EdgeSide.Left, primaryRect);
                if (guides.SnappedTop)
                    DrawLineEntries(dc, guides.TopLines, EdgeSide.Top, primaryRect);
                if (guides.SnappedRight)
                    DrawLineEntries(dc, guides.RightLines, EdgeSide.Right, primaryRect);
                if (guides.SnappedBottom)
                    DrawLineEntries(dc, guides.BottomLines, EdgeSide.Bottom, primaryRect);
            }
        }

        /// <summary>
        /// Draws the band side bar inside the indicator strip. It uses its own clip because the
        /// content clip has already been popped.
        /// </summary>
        private void DrawRulerFrame(DeviceContext dc, Matrix3x2 transform)
        {
            dc.Transform = Matrix3x2.Identity;
            dc.PushAxisAlignedClip(Geometry.IndicatorRect, AntialiasMode.Aliased);
            DrawBands(dc, transform, (dc_, tr_, i_, oy_, d_) => DrawBandSideBar(dc_, tr_, i_, oy_), null);
            // The transform is reset after the per-band pass so the outline is drawn in control
            // coordinates.
            dc.Transform = Matrix3x2.Identity;
            brush.SetColor(SelectionTheme.SurfaceDeep);
            dc.DrawRectangle(Geometry.IndicatorRect, brush, 1, null);
            dc.PopAxisAlignedClip();
        }
    }
}
