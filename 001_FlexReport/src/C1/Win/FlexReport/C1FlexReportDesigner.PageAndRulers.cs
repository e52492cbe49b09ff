/*
 * Paints the report designer's chrome with Direct2D: the top and left rulers, band captions and
 * bodies, band side bars, selection highlights and the control frame. It also maps a client point
 * back to a report section, subsection, field and position in twips. Both rulers use one tick
 * spacing, built from either the centimeter or the inch mark table and scaled by the current zoom.
 * The left ruler is drawn band by band, continuing from each band's starting measurement. Every
 * draw method recolours the one shared brush field just before it fills or strokes, and sets the
 * transform it needs itself.
 */
using System;
using System.Linq;
using Control = System.Windows.Forms.Control;
using C1.Util.DX;
using C1.Util.DX.Direct2D;
using C1.Util.DX.DirectWrite;
using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport
{
	public partial class C1FlexReportDesigner : DxControlBase, IRenderResourcesProvider
	{
		private void DrawPageAndRulers(DeviceContext context, Matrix3x2 verticalTransform, bool isLeftRulerHorizontal)
		{
			Tuple<int, float>[] rulerMarks;
			float rulerDiv;
			float minDiv;
			if (isLeftRulerHorizontal)
			{
				rulerMarks = centimeterMarks;
				// The step is one subdivision in DIPs: 96 DIPs per inch, divided by 2.54 per
				// centimeter, divided by the first mark's subdivision count, then zoomed. With a
				// count of 10 at zoom 1, a step is about 3.78 DIPs.
				rulerDiv = 96.0f / rulerMarks[0].Item1 / 2.54f * currentZoom;
				// This threshold is compared with a mark's subdivision count. At zoom 0.5 it is
				// 1.8, so marks whose count is 1 are hidden. At zoom 1 it is 0.9, so every mark
				// shows.
				minDiv = 0.9f / currentZoom;
			}
			else
			{
				rulerMarks = inchMarks;
				rulerDiv = 96.0f / rulerMarks[0].Item1 * currentZoom;
				minDiv = 1.1f / currentZoom;
			}
			// The first table entry whose count divides the counter wins, so the order of entries
			// decides which tick length is used. First throws when no entry matches.
			var findRulerMark = new Func<int, Tuple<int, float>>(mark => rulerMarks.First(t => mark % t.Item1 == 0));
			var mouseRel = PointToClient(Control.MousePosition);
			// The drag guide lines are drawn only while a field is dragged over the content area
			// and snapping is not active.
			bool showScreenDelayPoint = IsFieldDragging && ContentRect.Contains(mouseRel.X, mouseRel.Y) && !(activeAction is SnappingTool);

			// This text format is shared by both rulers, including the per-band lambda below. It
			// is disposed only after DrawBands returns.
			var tf = TextFormat.Create(DWFactory, SelectionTheme.DefaultFontFamily, null, FontWeight.Thin, FontStyle.Normal, FontStretch.UltraCondensed, SelectionTheme.DefaultFontSize, System.Globalization.CultureInfo.CurrentUICulture.Name);
			var paperDestRect = Geometry.TopRect;

			context.Transform = Matrix3x2.Identity;
			// Everything up to the matching PopAxisAlignedClip is clipped to the top ruler strip.
			context.PushAxisAlignedClip(paperDestRect, AntialiasMode.Aliased);
			context.Clear(SelectionTheme.SurfaceShade);

			brush.SetColor(SelectionTheme.SurfaceAlt);
			context.DrawRectangle(paperDestRect, brush, 1, null);

			float lenAll, lenOne, lenPage;
			int columns;
			if (Report == null)
			{
				columns = 1;
				// With no report, the paper width falls back to 816 DIPs (8.5 inches at 96 per
				// inch), drawn as one column.
				lenAll = 816f * currentZoom;
				lenOne = lenAll;
				lenPage = lenAll;
			}
			else
			{
				var layout = Report.Layout;
				columns = layout.Columns;
				lenOne = C1.Win.FlexReport.FlexDesigner.DesignerUtil.TwipsToDips(layout.Width) * currentZoom;
				lenAll = lenOne * columns;
				// The page length is the printable width, which is the page width minus the left
				// and right margins. The side marker is placed there, not at the column total.
				lenPage = C1.Win.FlexReport.FlexDesigner.DesignerUtil.TwipsToDips(layout.PageSize.Width - layout.MarginLeft - layout.MarginRight) * currentZoom;
			}
			// The paper follows horizontal scrolling, while the strip's clip stays fixed.
			var paperFillingRect = new RectF(paperDestRect.X + scrollOffset.X, paperDestRect.Y, lenAll, paperDestRect.Height);
			brush.SetColor(SelectionTheme.Surface);
			context.FillRectangle(paperFillingRect, brush);
			brush.SetColor(SelectionTheme.SurfaceDim);
			context.DrawRectangle(paperFillingRect, brush, 1, null);

			// Вывести подложку
			if (activeAction is SnappingTool)
			{
				this.DrawPageHighlight(context);
			}

			int rulerDivCounter = 0;
			// Each pass is one subdivision. Every first-mark-count steps, the tick is a major,
			// labelled one. With a count of 4, counters 4 and 8 get labels 1 and 2, and counter 0
			// gets no label.
			for (float x = paperDestRect.X + scrollOffset.X; x <= ContentRect.Right; x += rulerDiv)
			{
				// Вывести деления
				if (rulerDivCounter % rulerMarks[0].Item1 == 0)
				{
					int rv = rulerDivCounter / rulerMarks[0].Item1;
					if (rv != 0)
					{
						using (var tl = TextLayout1.Create(DWFactory, rv.ToString(), tf, float.PositiveInfinity, float.PositiveInfinity))
						{
							tl.SetMaxHeight(paperDestRect.Height);
							tl.SetTextAlignment(TextAlignment.Leading);

							TextMetrics tm;
							tl.GetMetrics(out tm);

							brush.SetColor(SelectionTheme.SurfaceDeeper);
							// The label is centred on the tick. The tick line starts just below
							// the label's height, so the two do not overlap.
							context.DrawTextLayout(new Point2F(x - tm.Width / 2f, paperDestRect.Top - 1), tl, brush);
							brush.SetColor(SelectionTheme.SurfaceShadow);
							context.DrawLine(new Point2F(x, paperDestRect.Top + tm.Height - 3), new Point2F(x, paperDestRect.Bottom - 2), brush);
						}
					}
				}
				else
				{
					var result = findRulerMark(rulerDivCounter);
					if (result.Item1 > minDiv)
					{
						brush.SetColor(SelectionTheme.SurfaceDeep);
						// A minor tick rises from the strip's bottom by the length stored with its
						// mark.
						context.DrawLine(new Point2F(x, paperDestRect.Bottom - result.Item2), new Point2F(x, paperDestRect.Bottom - 2), brush);
					}
				}
				rulerDivCounter++;
			}

			if (columns > 1)
			{
				var col = ImageStore.GetIcon(FlexDesigner.ImageStore.Icons.ColumnDivMarker);
				for (int i = 1; i < columns; i++)
				{
					// Markers sit on the inner column boundaries only. Three columns give two
					// markers, at one and two column widths, each centred on its boundary.
					var dr = new RectF(paperDestRect.X + scrollOffset.X + lenOne * i - (col.Width - 1) / 2, paperFillingRect.Top, col.Width, col.Height);
					context.DrawBitmap(col.Bitmap, dr, 1, BitmapInterpolationMode.Linear);
				}
			}

			var side = ImageStore.GetIcon(FlexDesigner.ImageStore.Icons.PageSideMarker);
			// The page-side marker is right-aligned to the printable width.
			var rt = new RectF(paperDestRect.X + scrollOffset.X + lenPage - side.Width + 1, paperFillingRect.Top, side.Width, side.Height);
			context.DrawBitmap(side.Bitmap, rt, 1, BitmapInterpolationMode.Linear);
			// Вывести указатель экраного элемента под мышью если мышь внутрии окна
			if (showScreenDelayPoint)
			{
				var start = new Point2F(mouseRel.X, paperDestRect.Top);
				var end = new Point2F(mouseRel.X, paperDestRect.Bottom);
				brush.SetColor(SelectionTheme.GridLine);
				// A wide 7-DIP guide stroke is drawn first, then a 1-DIP line over it in a lighter
				// colour.
				context.DrawLine(start, end, brush, 7.0f, null);
				brush.SetColor(SelectionTheme.GridLineLight);
				context.DrawLine(start, end, brush, 1, null);
			}

			brush.SetColor(SelectionTheme.SurfaceAlt);

			// Вывести рамку по вертикали
			context.DrawLine(new Point2F(paperDestRect.Left, paperDestRect.Top), new Point2F(paperDestRect.Left, paperDestRect.Bottom), brush, 1, null);
			context.DrawLine(new Point2F(paperDestRect.Right, paperDestRect.Top), new Point2F(paperDestRect.Right, paperDestRect.Bottom), brush, 1, null);

			context.PopAxisAlignedClip();

			var leftRulerRect = Geometry.LeftRect;
			context.Transform = Matrix3x2.Identity;
			context.PushAxisAlignedClip(leftRulerRect, AntialiasMode.Aliased);
			context.Clear(SelectionTheme.SurfaceShade);

			float lastBandBottom = 0;
			// This lambda paints one band's part of the left ruler. oy_ is the band's top, and the
			// body starts below its caption height. It also records the last band's bottom for the
			// border lines drawn after DrawBands.
			Action<DeviceContext, Matrix3x2, int, float, Action<DeviceContext, int>> drawVR = (dc_, tr_, ib_, oy_, d_) =>
			{
				var layout = bands[ib_];
				float tighter = layout.CaptionHeight;
				float groupHeight = layout.Height * currentZoom;
				var bandRect = new RectF(leftRulerRect.X, oy_ + tighter, leftRulerRect.Width, groupHeight);

				// The band under the mouse is highlighted only when no tool action is running.
				if (activeAction == null && currentHit.BandIndex == ib_)
				{
					brush.SetColor(SelectionTheme.SurfaceBase);
					dc_.FillRectangle(bandRect, brush);
					brush.SetColor(SelectionTheme.SurfaceAccent);
					dc_.DrawRectangle(bandRect, brush, 1, null);
				}
				else
				{
					brush.SetColor(SelectionTheme.Surface);
					dc_.FillRectangle(bandRect, brush);
					brush.SetColor(SelectionTheme.SurfaceDim);
					dc_.DrawRectangle(bandRect, brush, 1, null);
				}
				lastBandBottom = bandRect.Bottom;

				if (activeAction is SnappingTool)
				{
					this.DrawBandHighlight(dc_, ib_, oy_);
				}

				// Вывести деления
				float check = GetBandStartVertRulerMeasurement(ib_);
				// Ticks begin at the last step below the band's starting measurement, so numbering
				// continues across bands. With check 10 and step 4: ceil(2.5)−1 = 2, start = 8,
				// and y begins at −2.
				int divCounter = (int)Math.Ceiling(check / rulerDiv) - 1;
				float start = divCounter * rulerDiv;

				// The extra 1 keeps a tick that lands exactly on the band's bottom edge.
				float maxy = groupHeight + 1;
				float minMeasurement = oy_ + tighter;
				float maxMeasurement = minMeasurement + groupHeight;

				brush.SetColor(SelectionTheme.SurfaceDeep);
				float y = start - check;
				while (y <= maxy)
				{
					float yf = minMeasurement + y;

					// Вывести деления
					if (divCounter % rulerMarks[0].Item1 == 0)
					{
						int rv = divCounter / rulerMarks[0].Item1;

						using (var tl = TextLayout1.Create(DWFactory, rv.ToString(), tf, float.PositiveInfinity, float.PositiveInfinity))
						{
							tl.SetMaxWidth(leftRulerRect.Width);
							tl.SetMaxHeight(leftRulerRect.Width);
							tl.SetTextAlignment(TextAlignment.Leading);

							TextMetrics tm;
							tl.GetMetrics(out tm);

							float btm = yf - tm.Height / 2f;

							bool skipDraw;
							if (tighter == 0)
							{
								// A band without a caption hides a label in two cases: a
								// non-positive value in the topmost band, or a label that would
								// cross the band's bottom.
								skipDraw = rv <= 0 && oy_ == ContentRect.Top + scrollOffset.Y || btm + tm.Height >= maxMeasurement;
							}
							else
							{
								// A band with a caption also hides non-positive values and any
								// label that would cross its top.
								skipDraw = rv <= 0 || btm <= minMeasurement || btm + tm.Height >= maxMeasurement;
							}

							if (!skipDraw)
							{
								brush.SetColor(SelectionTheme.SurfaceDeeper);
								context.DrawTextLayout(new Point2F(leftRulerRect.Left + 2, btm), tl, brush);
							}

							brush.SetColor(SelectionTheme.SurfaceShadow);
							// The major tick line is drawn even when its label is hidden. It
							// starts to the right of the label's width.
							dc_.DrawLine(new Point2F(leftRulerRect.Left + 4 + tm.Width, yf), new Point2F(leftRulerRect.Right - 2, yf), brush);
						}
					}
					else
					{
						var result = findRulerMark(divCounter);
						if (result.Item1 > minDiv)
						{
							brush.SetColor(SelectionTheme.SurfaceDeep);
							dc_.DrawLine(new Point2F(leftRulerRect.Right - result.Item2, yf), new Point2F(leftRulerRect.Right - 2, yf), brush);
						}
					}
					y += rulerDiv;
					divCounter++;
				}

				// если группа не первая, то нужно затереть выход нумераций за кончик первой группы
				if (tighter > 0)
				{
					// Filling the caption strip with the background covers ticks that ran into it.
					// The two border lines it covered are then redrawn.
					brush.SetColor(SelectionTheme.SurfaceShade);
					var rcz = new RectF(leftRulerRect.X, oy_, leftRulerRect.Width, tighter);
					dc_.FillRectangle(rcz, brush);
					brush.SetColor(SelectionTheme.SurfaceAlt);
					context.DrawLine(new Point2F(rcz.Left, rcz.Top), new Point2F(rcz.Left, rcz.Bottom), brush, 1, null);
					context.DrawLine(new Point2F(rcz.Right, rcz.Top), new Point2F(rcz.Right, rcz.Bottom), brush, 1, null);
				}
			};

			// drawVR is passed to DrawBands as the per-band painter. tf is disposed only
			// afterwards, because the lambda still uses it.
			DrawBands(context, verticalTransform, (dc__, tr__, i, oy, d) => drawVR(dc__, tr__, i, oy, d), null, false);
			tf.Dispose();

			if (showScreenDelayPoint)
			{
				// Вывести указатель экраного элемента под мышью если мышь внутрии окна
				if (!currentHit.CaptionPoint.HasValue)
				{
					var start = new Point2F(leftRulerRect.Left, mouseRel.Y);
					var end = new Point2F(leftRulerRect.Right, mouseRel.Y);
					brush.SetColor(SelectionTheme.GridLine);
					context.DrawLine(start, end, brush, 7.0f, null);
					brush.SetColor(SelectionTheme.GridLineLight);
					context.DrawLine(start, end, brush, 1, null);
				}
			}

			brush.SetColor(SelectionTheme.SurfaceAlt);
			context.DrawLine(new Point2F(leftRulerRect.Left, leftRulerRect.Top), new Point2F(leftRulerRect.Right, leftRulerRect.Top), brush, 1, null);
			// The side borders start at the last band's bottom, so they frame only the empty area
			// below the bands.
			context.DrawLine(new Point2F(leftRulerRect.Left, lastBandBottom), new Point2F(leftRulerRect.Left, leftRulerRect.Bottom), brush, 1, null);
			context.DrawLine(new Point2F(leftRulerRect.Right, lastBandBottom), new Point2F(leftRulerRect.Right, leftRulerRect.Bottom), brush, 1, null);
			context.DrawLine(new Point2F(leftRulerRect.Left, leftRulerRect.Bottom), new Point2F(leftRulerRect.Right, leftRulerRect.Bottom), brush, 1, null);

			context.PopAxisAlignedClip();
		}

		private void DrawBandHighlight(DeviceContext context, int band, float vertOffset)
		{
			// Nothing is drawn unless the primary selection maps to this band.
			if (!selectionManager.PrimarySelection.GetBandAndModelIndices(this, out int section, out int item) || section != band) return;

			RectF rc;
			if (selectionManager.PrimarySelection.IsField)
			{
				rc = this.GetItemRect(section, item);
			}
			else
			{
				// When the selection is not a field, the whole band body below the caption is
				// highlighted.
				rc = new RectF(0, vertOffset + bands[band].CaptionHeight, 0, bands[band].Height * currentZoom);
			}
			// The highlight is moved into the left ruler strip, then clamped vertically to the
			// band's rectangle so it cannot spill into neighbouring bands.
			rc.Left = Geometry.LeftRect.Left;
			rc.Width = Geometry.LeftRect.Width;

			var rc2 = this.GetBandRect(section, false);
			rc.Top = System.Math.Max(rc2.Top, rc.Top);
			rc.Bottom = System.Math.Min(rc2.Bottom, rc.Bottom);

			brush.SetColor(SelectionTheme.HighlightBase);
			context.FillRectangle(rc, brush);

			brush.SetColor(SelectionTheme.HighlightDark);
			context.DrawRectangle(rc, brush, 1, null);
		}

		/// <summary>
		/// Projects the selected field's horizontal extent onto the top ruler strip. This is drawn
		/// only when the primary selection is a field.
		/// </summary>
		private void DrawPageHighlight(DeviceContext context)
		{
			if (!selectionManager.PrimarySelection.IsField)
			{
				return;
			}
			var rc = this.GetTargetItemRect(selectionManager.PrimarySelection);
			rc.Top = Geometry.TopRect.Top;
			rc.Height = Geometry.TopRect.Height;

			brush.SetColor(SelectionTheme.HighlightBase);
			context.FillRectangle(rc, brush);

			brush.SetColor(SelectionTheme.HighlightDark);
			context.DrawRectangle(rc, brush, 1, null);
		}

		private void DrawFrame(DeviceContext context)
		{
			context.Transform = Matrix3x2.Identity;
			RectF viewRc = RectF.FromLTRB(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Right, ClientRectangle.Bottom);
			context.PushAxisAlignedClip(viewRc, AntialiasMode.Aliased);
			brush.SetColor(ColorMath.WithAlpha(ColorF.Black, 0.3f));
			context.DrawRectangle(RectF.FromLTRB(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Right, ClientRectangle.Bottom), brush, 1, null);
			// Focus in either inline editor counts as the control having focus, so the frame stays
			// highlighted while editing.
			if (Focused || textEditor.Focused || paragraphEditor.Focused)
			{
				brush.SetColor(SelectionTheme.HandleHover);
				context.DrawRectangle(RectF.FromLTRB(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Right, ClientRectangle.Bottom), brush, 3f, null);
				brush.SetColor(ColorMath.WithAlpha(ColorF.Black, 0.4f));
				context.DrawRectangle(ContentRect.ToRectF(), brush, 1, null);
			}
			else
			{
				brush.SetColor(ColorMath.WithAlpha(ColorF.Black, 0.35f));
				context.DrawRectangle(ContentRect.ToRectF(), brush, 1, null);
			}

			selectionManager.DrawBandFrame(context, Geometry.CornerRect, this);
			context.PopAxisAlignedClip();
		}

		private void DrawBandSideBar(DeviceContext context, Matrix3x2 verticalTransform, int i, float y)
		{
			var layout = bands[i];
			var d = verticalTransform;
			d.M31 = Geometry.IndicatorRect.Left;
			d.M32 = y;
			context.SetTransform(ref d);
			var rc = new RectF(0, layout.CaptionHeight, 8, layout.Height * currentZoom);
			int level = layout.Layout.Section.Index;
			// Integer division pairs the type values before scaling. Types 2 and 3 both give 0.1,
			// and types 4 and 5 both give 0.2.
			double eps = (((int)layout.Layout.Section.ParentSection.Type) + 1) / 2 / 10.0;
			var color = ColorMath.Blend(SelectionTheme.Hover, eps);
			// Deeper section indices get a stronger colour. Level 2 multiplies the colour by 1.5.
			var color2 = ColorMath.Multiply(color, 1 + level / 4.0f);
			brush.SetColor(color2);
			context.FillRectangle(rc, brush);
			RectF p1;
			// When caption visibility equals its default value, the whole caption height gets the
			// darker strip. Otherwise only a 1-DIP line is drawn.
			if (layout.Caption.Visibility == default)
			{
				p1 = new RectF(0, 0, 8, layout.CaptionHeight);
			}
			else
			{
				p1 = new RectF(0, 0, 8, 1);
			}
			brush.SetColor(ColorMath.Multiply(color, 0.7f));
			context.FillRectangle(p1, brush);
			// Only the last band gets a closing line under its body.
			if (i + 1 == bands.Count)
			{
				p1.Height = 1;
				p1.Offset(0, rc.Height + layout.CaptionHeight);
				context.FillRectangle(p1, brush);
			}
		}

		private void InvokeBandPainter(DeviceContext context, Matrix3x2 verticalTransform, int i, float oy, Action<DeviceContext, int> drawer)
		{
			// Collapsed bands are skipped. For the others, the drawer works in unzoomed band
			// coordinates, with the origin at the band's body and scrolled with the content.
			if (bands[i].IsCollapsed) return;

			var lcDest = verticalTransform;
			lcDest.M31 = ContentRect.Left + scrollOffset.X;
			lcDest.M32 = oy + bands[i].CaptionHeight;
			lcDest.M11 = currentZoom;
			lcDest.M22 = currentZoom;
			context.SetTransform(ref lcDest);
			drawer(context, i);
		}

		private void DrawBand(DeviceContext context, Matrix3x2 verticalTransform, int i, float y, IRenderResourcesProvider resourcesProvider)
		{
			var layout = bands[i];
			var d = verticalTransform;
			// The caption uses a transform without horizontal scroll, so captions stay fixed while
			// the content scrolls sideways.
			d.M31 = ContentRect.Left;
			d.M32 = y;
			context.SetTransform(ref d);
			layout.Caption.Paint(context, this, layout, selectionManager.IsHighlighted(layout.Target));
			if (!layout.Layout.Section.Visible || !layout.Layout.Context.ReportSection.Visible)
			{
				brush.SetColor(SelectionTheme.ShadowColor);
				context.FillRectangle(new RectF(0, layout.CaptionHeight, ContentRect.Width, layout.Height * currentZoom), brush);
			}

			var d1 = verticalTransform;
			d1.M31 = ContentRect.Left + scrollOffset.X;
			d1.M32 = y + layout.CaptionHeight;
			context.SetTransform(ref d1);
			float startx = layout.Layout.Context.Width * currentZoom;
			// Despite its name, endx is the band's zoomed height. It is used as the y end of the
			// right-edge line and of the last band's bottom line.
			float endx = layout.Height * currentZoom;
			brush.SetColor(SelectionTheme.ControlShade);
			context.DrawLine(new Point2F(startx, 0), new Point2F(startx, endx), brush, 1, null);
			if (i == bands.Count - 1)
			{
				context.DrawLine(new Point2F(0, endx), new Point2F(startx, endx), brush, 1, null);
			}

			if (i == currentHit.BandIndex)
			{
				if (ShowRulers)
				{
					this.DrawRowHighlight(context, d, i);
				}

				if (currentHit.SubItemIndex < 0)
				{
					if (IsDirectEditing)
					{
						// While direct editing the band itself, the splitter position is marked
						// with a 3-DIP line.
						float vy = layout.GetSplitterY(currentZoom);
						brush.SetColor(SelectionTheme.DimColor);
						context.DrawLine(new Point2F(0, vy), new Point2F(ContentWidth, vy), brush, 3, null);
					}
				}
				else if (IsInplaceEditing2)
				{
					var d2 = verticalTransform;
					d2.M31 = ContentRect.Left + scrollOffset.X;
					d2.M32 = y + layout.CaptionHeight;
					d2.M11 = currentZoom;
					d2.M22 = currentZoom;
					context.SetTransform(ref d2);
					brush.SetColor(SelectionTheme.MutedBackground);
					context.FillRectangle(layout.Items[currentHit.SubItemIndex].Bounds, brush);
					brush.SetColor(SelectionTheme.MutedShadow);
					// The stroke width is divided by the zoom, so the border stays 1 DIP wide on
					// screen.
					context.DrawRectangle(layout.Items[currentHit.SubItemIndex].Bounds, brush, 1 / currentZoom, null);
				}
			}
			else if (currentHit.BandIndex >= 0 && ShowRulers && captionVisibility == CaptionsVisibility.None && bands[currentHit.BandIndex].Layout.Context == layout.Layout.Context)
			{
				this.DrawRowHighlight(context, d, i);
			}
		}

		private void DrawRowHighlight(DeviceContext context, Matrix3x2 d, int i)
		{
			// Uses the unscrolled caption transform, so the highlight spans the content width from
			// the band's top.
			context.SetTransform(ref d);
			brush.SetColor(SelectionTheme.FocusAccent);
			var rcHighlight = new RectF(ContentRect.Width, bands[i].CaptionHeight);
			context.FillRectangle(rcHighlight, brush);
		}

		/// <summary>
		/// Updates Content report after it has been changed (adding/removing fields, changing report parameters, etc.)
		/// </summary>
		public void UpdateFromReport()
		{
			this.RebuildBands(Report);
		}
		public void ShuttingDown()
		{
			ShutDown();
		}

		public bool HitTest(int clientX, int clientY, out Section section, out SubSection subSection, out FieldBase field, out double x, out double y)
		{
			// All outputs are cleared first, so a false return leaves nulls and zeros.
			section = null;
			subSection = null;
			field = null;
			x = y = 0;

			var o = this.HitTest2(clientX, clientY, false, 4);
			switch (o.Type)
			{
				case HitTestKind.Spacer:
				case HitTestKind.Field2:
					subSection = bands[o.BandIndex].Layout.Section;
					section = bands[o.BandIndex].GetSection(this).Layout.Context.ReportSection;
					// A field is reported only when an item inside the band was hit. Spacer hits
					// give a section without a field.
					if (o.SubItemIndex >= 0)
					{
						field = bands[o.BandIndex].Items[o.SubItemIndex].Item.Field;
					}
					// Dividing by the zoom gives unzoomed DIPs, which are then converted to twips.
					// A point at 200 at zoom 2 becomes 100 DIPs before conversion.
					x = DesignerUtil.DipsToTwips(o.ClientPoint.Value.X / ZoomFactor);
					y = DesignerUtil.DipsToTwips(o.ClientPoint.Value.Y / ZoomFactor);
					return true;
				case HitTestKind.BandCaption:
					subSection = bands[o.BandIndex].Layout.Section;
					section = bands[o.BandIndex].GetSection(this).Layout.Context.ReportSection;
					// Caption hits report only x. y stays 0.
					x = DesignerUtil.DipsToTwips(o.CaptionPoint.Value.X / ZoomFactor);
					return true;
				default:
					break;
			}
			return false;
		}
	}
}
