/*
 * A designer tool that drags a field placeholder across report bands, snapping it to guides, and
 * on completion turns each dragged placeholder into a real report field. The constructor records
 * the starting content point and one shared drag-offset state. UpdateMouse then moves the
 * selection by the zoom-scaled delta on each mouse event, snapping only while the button is down.
 * Complete clones each placeholder's field into its band's section, refreshes the designer and
 * reselects the new fields. Cancel clears the selection and removes selected fields.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using C1.Util.DX;
using C1.Win.FlexReport;
using C1.Win.C1Document;
using C1.Win.FlexReport.FlexDesigner;

internal class FieldDragTool : SnappingTool
{
	private Point2F _startPoint;
	private bool _isMouseDown;

	public FieldDragTool(C1FlexReportDesigner designer, HitTestResult toolboxItem, MouseEventArgs e, bool isMouseDown) : base(designer)
	{
		_startPoint = Point2F.Empty;
		_isMouseDown = isMouseDown;
		_startPoint = designer.ToContentPoint(e.X, e.Y);
		Point2F mouseLocation = toolboxItem.ClientPoint.Value;
		// Dividing by the zoom gives an unzoomed location, e.g. a client point (200, 100) at zoom
		// 2 becomes (100, 50).
		mouseLocation.Scale(1f / designer.ZoomFactor);

		designer.Selection.PrimarySelection.GetBandAndModelIndices(designer, out var pageIndex, out var fieldIndex);
		DragOffset offsetter = new DragOffset
		{
			BandIndex = pageIndex,
			Location = mouseLocation
		};
		EndState = offsetter;
		// Start and end states are the same DragOffset instance.
		StartState = offsetter;
	}
	public override bool UpdateMouse(MouseEventArgs args, HitTestResult selectedToolboxItem, bool isMouseDown)
	{
		base.UpdateMouse(args, selectedToolboxItem, isMouseDown);
		Point2F location2F = designer.ToContentPoint(args.X, args.Y);
		// An empty start point means there is no reference yet, so the first event only records
		// the location.
		if (_startPoint != Point2F.Empty)
		{
			// The content-point delta is divided by the zoom, so a 20-unit move at zoom 2 gives dx
			// = 10.
			Single dx = (location2F.X - _startPoint.X) / designer.ZoomFactor;
			Single dy = (location2F.Y - _startPoint.Y) / designer.ZoomFactor;
			if (dx != 0 || dy != 0)
			{
                if (isMouseDown)
                {
					Single toleranceDistance = SnapTolerance;
					designer.Selection.PrimarySelection.GetBandAndModelIndices(designer, out var pageIndex, out var fieldIndex);
					RectF logicalRect = designer.Bands[pageIndex].Items[fieldIndex].Bounds;
					RectF adjustedRect = logicalRect;
					adjustedRect.Offset(dx, dy);
					RectF convertedRect = ComputeSnap(adjustedRect, true, true);
					Single distanceToSnapLeft = System.Math.Abs(convertedRect.Left - adjustedRect.Left);
					Single distanceToSnapRight = System.Math.Abs(convertedRect.Right - adjustedRect.Right);
					// Horizontal snapping applies only when the left or right edge lies within
					// tolerance. The nearer edge wins, and equal distances mark both edges
					// snapped. With tolerance 4, a left distance of 2 and a right distance of 5
					// align the left edge.
					if (distanceToSnapLeft < toleranceDistance || distanceToSnapRight < toleranceDistance)
					{
						if (distanceToSnapLeft == distanceToSnapRight)
						{
							// dx is recomputed from the unmoved bounds, so the snapped position
							// replaces the raw drag delta rather than adding to it.
							dx = convertedRect.Left - logicalRect.Left;
							Guides.SnappedLeft = true;
							Guides.SnappedRight = true;
						}
						else if (distanceToSnapLeft < distanceToSnapRight)
						{
							dx = convertedRect.Left - logicalRect.Left;
							Guides.SnappedLeft = true;
						}
						else if (distanceToSnapRight < distanceToSnapLeft)
						{
							dx = convertedRect.Right - logicalRect.Right;
							Guides.SnappedRight = true;
						}
					}
					Single distanceToSnapTop = System.Math.Abs(convertedRect.Top - adjustedRect.Top);
					Single distanceToSnapBottom = System.Math.Abs(convertedRect.Bottom - adjustedRect.Bottom);
					if (distanceToSnapTop < toleranceDistance || distanceToSnapBottom < toleranceDistance)
					{
						if (distanceToSnapTop == distanceToSnapBottom)
						{
							dy = convertedRect.Top - logicalRect.Top;
							Guides.SnappedTop = true;
							Guides.SnappedBottom = true;
						}
						else if (distanceToSnapTop < distanceToSnapBottom)
						{
							dy = convertedRect.Top - logicalRect.Top;
							Guides.SnappedTop = true;
						}
						else if (distanceToSnapBottom < distanceToSnapTop)
						{
							dy = convertedRect.Bottom - logicalRect.Bottom;
							Guides.SnappedBottom = true;
						}
					}
                }
				designer.ApplyMove(dx, dy, true);
				if (dx != 0)
				{
					// The reference point moves only by what was applied, rescaled to the zoom. So
					// dx = 10 at zoom 2 advances it by 20, and any snapped-off remainder stays in
					// the next delta.
					_startPoint.X += dx * designer.ZoomFactor;
				}
				if (dy != 0)
				{
					_startPoint.Y += dy * designer.ZoomFactor;
				}
			}
		}
		else
		{
			_startPoint = location2F;
		}
		designer.AutoScrollToPoint(args.X, args.Y);
		return true;
	}
	public override void Complete()
	{
		if (_isMouseDown)
		{
			List<FieldBase> addedFields = new List<FieldBase>();

			// Only selected bands that are fields and whose indices resolve are turned into real
			// fields.
			foreach (var item in designer.Selection.SelectedBands.Where(target => target.IsField))
			{
				if (item.GetBandAndModelIndices(designer, out var pageIndex, out var index))
				{
					var fieldInfo = designer.Bands[pageIndex].Items[index];
					// The item is cast to PlaceholderItem, and its section's field is cloned to
					// build the new field.
					FieldBase newField = ((PlaceholderItem)fieldInfo.Item).Section.Field.Clone();
					newField.Name = DesignerUtil.MakeUniqueFieldName(designer.Report, newField.Name, false);
					// Placeholder bounds are in dips, while field geometry is stored in twips.
					newField.Left = DesignerUtil.DipsToTwips(fieldInfo.Bounds.Left);
					newField.Top = DesignerUtil.DipsToTwips(fieldInfo.Bounds.Top);
					newField.Width = DesignerUtil.DipsToTwips(fieldInfo.Bounds.Width);
					newField.Height = DesignerUtil.DipsToTwips(fieldInfo.Bounds.Height);
					designer.Bands[pageIndex].Layout.Section.Fields.Add(newField);
					addedFields.Add(newField);
				}
			}

			designer.UpdateFromReport();
			designer.Selection.ClearSelection();

			// New fields are selected in reverse of the order they were added.
			addedFields.Reverse();
			addedFields.ForEach(field => { designer.SelectField(field, false, true, true); });
		}
		base.Complete();
	}
	public override void Cancel()
	{
		if (_isMouseDown)
		{
			designer.Selection.ClearSelection();
			designer.RemoveSelectedFields();
		}
		base.Cancel();
	}
}
