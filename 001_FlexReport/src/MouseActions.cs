/*
 * Mouse-drag tools for the report designer: a tool is created when a drag begins, fed each mouse
 * move through UpdateMouse, and ended with Complete or Cancel. Each tool records the drag as a
 * StartState and an EndState, held as a band index plus a location with the zoom factor divided
 * out. SelectionTool turns the dragged rectangle into a selection. ResizeTool resizes the primary
 * selection or its band and, through SnappingTool, pulls dragged edges onto nearby item edges,
 * band edges, grid lines and preset gaps, recording guide lines as it goes. Mouse capture is taken
 * in the base constructor and released only in Complete or Cancel, so one of them must end every
 * tool.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using C1.Util.DX;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;
using Point = C1.Util.DX.Point2F;
using Rect = C1.Util.DX.RectF;

#region MouseTool

internal abstract class MouseTool
{
  protected C1FlexReportDesigner designer;

  public abstract bool IsPersistent { get; }

  /// <summary>
  /// StartState marks where the drag began and EndState follows the mouse; both are reset to
  /// DragOffset.Default when the tool ends.
  /// </summary>
  public DragOffset StartState = DragOffset.Default;
  public DragOffset EndState = DragOffset.Default;

  protected MouseTool(C1FlexReportDesigner designer)
  {
    this.designer = designer;
    // Capturing keeps mouse events coming to the designer while the pointer leaves it during a
    // drag.
    this.designer.Capture = true;
  }

  /// <summary>
  /// Complete and Cancel both end here: capture taken in the constructor is released and the cursor
  /// is restored.
  /// </summary>
  private void CleanUp()
  {
    StartState = EndState = DragOffset.Default;
    designer.Capture = false;
    designer.Cursor = Cursors.Default;
  }

  public virtual void Complete()
  {
    CleanUp();
  }

  public virtual void Cancel()
  {
    CleanUp();
  }

  public virtual bool UpdateMouse(MouseEventArgs e, HitTestResult hitTestInfo, bool isDisplaySelected)
  {
    // A BandIndex of -1 means the point lies outside every band; EndState is then left as it
    // was and false is returned.
    if (hitTestInfo.BandIndex != -1)
    {
      Point pt;
      // Client points are divided by the zoom factor into layout units; for example, a ClientPoint
      // of (200, 100) at ZoomFactor 2 gives the location (100, 50).
      if (hitTestInfo.ClientPoint.HasValue)
      {
        pt = hitTestInfo.ClientPoint.Value;
        pt.Scale(1.0f / designer.ZoomFactor);
      } 
      else if (hitTestInfo.CaptionPoint.HasValue)
      {
        var x = hitTestInfo.CaptionPoint.Value.X / designer.ZoomFactor;
        // Y becomes relative to the top of the hit band's body; the caption is not zoomed, the
        // distance is then divided by the zoom factor like X.
        var y = (hitTestInfo.CaptionPoint.Value.Y - designer.Bands[hitTestInfo.BandIndex].CaptionHeight) / designer.ZoomFactor;
        pt = new Point(x, y);
      }
      else
      {
        // With neither point available the location falls back to Point.Empty.
        pt = Point.Empty;
      }
      EndState = new DragOffset { BandIndex = hitTestInfo.BandIndex, Location = pt };
      return true;
    }
    return false;
  }
}
#endregion

#region Select, Drag

internal class SelectionTool : MouseTool
{
  public SelectionTool(C1FlexReportDesigner designer, HitTestResult hitTestInfo) : base(designer)
  {
    // ClientPoint is read without a check, so this tool has to start from a hit inside a band
    // body. Start and end begin equal, so nothing is selected until the mouse moves.
    var pt = hitTestInfo.ClientPoint.Value;
    pt.Scale(1.0f / this.designer.ZoomFactor);
    this.StartState = this.EndState = new DragOffset { BandIndex = hitTestInfo.BandIndex, Location = pt };
  }

  public override void Complete()
  {
    base.Complete();
    // Selection change is raised whether the tool completes or is cancelled.
    designer.OnSelectionChanged(EventArgs.Empty);
  }

  public override void Cancel()
  {
    base.Cancel();
    designer.OnSelectionChanged(EventArgs.Empty);
  }

  public override bool IsPersistent
  {
    get { return false; }
  }

  public override bool UpdateMouse(MouseEventArgs e, HitTestResult hitTestInfo, bool isDisplaySelected)
  {
    var result = base.UpdateMouse(e, hitTestInfo, isDisplaySelected);
    // The selection is rebuilt from the rectangle between the fixed StartState and the current
    // EndState, then the view scrolls toward the pointer.
    if (!this.EndState.Equals(this.StartState))
    {
      designer.Selection.SelectInRectangle(designer.Bands, StartState, EndState);
      designer.AutoScrollToPoint(e.X, e.Y);
    }
    return result;
  }
}

internal abstract class SnappingTool : MouseTool
{
  /// <summary>
  /// Holds the snap lines found during the latest UpdateMouse; it is cleared at the start of each
  /// update, so it only describes the current mouse position.
  /// </summary>
  public SnapGuides Guides = new SnapGuides();

  public SnappingTool(C1FlexReportDesigner designer) : base(designer)
  {
  }

  public override bool IsPersistent
  {
    get { return true; }
  }

  public override void Complete()
  {
    // The change test has to run before base.Complete, because cleanup resets both states to
    // Default and they would then always compare equal.
    bool changed = !this.EndState.Equals(this.StartState);

    base.Complete();
    if (changed)
    {
      designer.OnValuesChanged(ValuesChangedEventArgs.Default);
    }
  }

  public override void Cancel()
  {
    bool changed = !this.EndState.Equals(this.StartState);

    base.Cancel();
    if (changed)
    {
      designer.OnValuesChanged(ValuesChangedEventArgs.Default);
    }
  }

  public override bool UpdateMouse(MouseEventArgs e, HitTestResult hitInfo, bool isDisplaySelected)
  {
    Guides.Clear();
    return base.UpdateMouse(e, hitInfo, isDisplaySelected);
  }

  // helper function
  private void VerList(ref Rect rc, Rect rc1, float l, float r, SnapKind sType, int section = -1, int subSection = -1)
  {
    // rc collects the best snap found so far and rc1 is the rectangle being dragged. A candidate
    // line l or r replaces an edge of rc when it is at least as close to rc1's matching edge as
    // rc's current edge, so later candidates win ties. Offset candidates are tried only against
    // the opposite edge: l against rc1's right and r against rc1's left.
    if (sType != SnapKind.Offset && Math.Abs(l - rc1.Left) <= Math.Abs(rc1.Left - rc.Left))
    {
      rc.Left = l;
      Guides.AddLeft(l, sType, EdgeSide.Left, section, subSection);
    }
    if (Math.Abs(r - rc1.Left) <= Math.Abs(rc1.Left - rc.Left))
    {
      rc.Left = r;
      Guides.AddLeft(r, sType, EdgeSide.Right, section, subSection);
    }
    if (Math.Abs(l - rc1.Right) <= Math.Abs(rc1.Right - rc.Right))
    {
      rc.Right = l;
      Guides.AddRight(l, sType, EdgeSide.Left, section, subSection);
    }
    if (sType != SnapKind.Offset && Math.Abs(r - rc1.Right) <= Math.Abs(rc1.Right - rc.Right))
    {
      rc.Right = r;
      Guides.AddRight(r, sType, EdgeSide.Right, section, subSection);
    }
  }

  private void HorList(ref Rect rc, Rect rc1, float t, float b, SnapKind sType, int section = -1, int subSection = -1)
  {
    // Same rule as VerList on the vertical axis: t and b are candidate top and bottom lines, and
    // Offset candidates only pair t with rc1's bottom and b with rc1's top.
    if (sType != SnapKind.Offset && Math.Abs(t - rc1.Top) <= Math.Abs(rc1.Top - rc.Top))
    {
      rc.Top = t;
      Guides.AddTop(t, sType, EdgeSide.Top, section, subSection);
    }
    if (Math.Abs(b - rc1.Top) <= Math.Abs(rc1.Top - rc.Top))
    {
      rc.Top = b;
      Guides.AddTop(b, sType, EdgeSide.Bottom, section, subSection);
    }
    if (Math.Abs(t - rc1.Bottom) <= Math.Abs(rc1.Bottom - rc.Bottom))
    {
      rc.Bottom = t;
      Guides.AddBottom(t, sType, EdgeSide.Top, section, subSection);
    }
    if (sType != SnapKind.Offset && Math.Abs(b - rc1.Bottom) <= Math.Abs(rc1.Bottom - rc.Bottom))
    {
      rc.Bottom = b;
      Guides.AddBottom(b, sType, EdgeSide.Bottom, section, subSection);
    }
  }

  /// <summary>
  /// Offers each item of band section, except the primary selection and any selected item, as a
  /// snap candidate. Horizontal edge candidates come from any band, but gap candidates and all
  /// vertical candidates come only from the band holding the primary selection. Table bands offer
  /// nothing.
  /// </summary>
  private void DoOpposite(ref Rect rc, int section, Rect rc1, bool isHor, bool isVer)
  {
    ReportBand sectionRow = designer.Bands[section];
    if (sectionRow.IsTable)
    {
      return;
    }

    var selection = designer.Selection;
    var sectionVisibility = selection.PrimarySelection;

    int selectedSection, selectedSubSection;
    sectionVisibility.GetBandAndModelIndices(designer, out selectedSection, out selectedSubSection);

    for (int irow = 0; irow < sectionRow.Items.Count; ++irow)
    {
      var row = sectionRow.Items[irow];

      if (row.Content == sectionVisibility || selection.IsSelected(row.Content))
      {
        continue;
      }

      Rect rc2 = row.Bounds;

      if (isHor)
      {
        if (UserPrefs.ShowSnappingMarkers)
        {
          VerList(ref rc, rc1, rc2.Left, rc2.Right, SnapKind.Edge, section, irow);
        }
        if (UserPrefs.ShowAlignsToBands && (section == selectedSection))
        {
          // Example: an item spanning 100 to 200 with an opposite gap of 10 offers 90 for rc1's
          // right edge and 210 for its left edge.
          VerList(ref rc, rc1, rc2.Left - UserPrefs.AlignsToBandsOpposite, rc2.Right + UserPrefs.AlignsToBandsOpposite, SnapKind.Offset, section, irow);
        }
      }
      if (isVer)
      {
        if (section == selectedSection)
        {
          if (UserPrefs.ShowSnappingMarkers)
          {
            HorList(ref rc, rc1, rc2.Top, rc2.Bottom, SnapKind.Edge, section, irow);
          }
          if (UserPrefs.ShowAlignsToBands)
          {
            HorList(ref rc, rc1, rc2.Top - UserPrefs.AlignsToBandsPerpendicular, rc2.Bottom + UserPrefs.AlignsToBandsPerpendicular, SnapKind.Offset, section, irow);
          }
        }
      }
    }
  }

  protected float SnapTolerance
  {
    // Eight screen units expressed in layout units; at ZoomFactor 2 the tolerance is 4.
    get { return 8f / designer.ZoomFactor; }
  }

  /// <summary>
  /// Returns the nearest candidate found for each dragged edge; the caller compares it with rc and
  /// uses SnapTolerance to decide whether to take the snap. rc comes back unchanged when no axis is
  /// active or when the primary selection is not an isolated section.
  /// </summary>
  protected Rect ComputeSnap(Rect rc, bool isHor, bool isVer)
  {
    if (!isHor && !isVer)
    {
      return rc;
    }

    var gridLayout = designer.Selection.PrimarySelection;
    if (!gridLayout.IsIsolatedSection)
    {
      return rc;
    }

    int sectionIndex, subSectionIndex;
    gridLayout.GetBandAndModelIndices(designer, out sectionIndex, out subSectionIndex);
    // r starts as Rect.Infinite and receives candidate edges only through VerList and HorList.
    Rect r = Rect.Infinite;
    // Vertical-only snapping looks at the selected band alone; any horizontal snapping scans all
    // bands.
    if (!isHor)
    {
      DoOpposite(ref r, sectionIndex, rc, isHor, isVer);
    }
    else
    {
      for (int r2 = 0; r2 < designer.Bands.Count; r2++)
      {
        DoOpposite(ref r, r2, rc, isHor, isVer);
      }
    }

    if (designer.GridControl.Snap)
    {
      // The grid-snapped copy of rc supplies its edges as candidates; these guides keep the
      // default section and item index of -1.
      Rect snappedRect = designer.GridControl.SnapRectToGrid(rc, sectionIndex);
      if (isHor)
      {
        VerList(ref r, rc, snappedRect.Left, snappedRect.Right, SnapKind.Grid);
      }
      if (isVer)
      {
        HorList(ref r, rc, snappedRect.Top, snappedRect.Bottom, SnapKind.Grid);
      }
    }

    var sectionRow = designer.Bands[sectionIndex];
    if (isHor)
    {
      var w = sectionRow.Layout.Context.Width;
      // The band edges 0 and w are candidates. With gaps enabled, w minus the gap is offered to
      // the right edge and the gap to the left edge, giving an inner margin; for example, w 500
      // and gap 10 offer 490 and 10.
      VerList(ref r, rc, 0, w, SnapKind.Edge, sectionIndex);
      if (UserPrefs.ShowAlignsToBands)
      {
        VerList(ref r, rc, w - UserPrefs.AlignsToBandsOpposite, UserPrefs.AlignsToBandsOpposite, SnapKind.Offset, sectionIndex);
      }
    }

    if (isVer)
    {
      var h = sectionRow.Height;
      HorList(ref r, rc, 0, h, SnapKind.Edge, sectionIndex);
      if (UserPrefs.ShowAlignsToBands)
      {
        HorList(ref r, rc, h - UserPrefs.AlignsToBandsPerpendicular, UserPrefs.AlignsToBandsPerpendicular, SnapKind.Offset, sectionIndex);
      }
    }
    return r;
  }

  #region draw marks

  /// <summary>
  /// One guide line: Coordinate is in rounded twips, and ItemIndex is -1 for band-edge and grid
  /// lines.
  /// </summary>
  public struct SnapLine
  {
    public int Coordinate;
    public SnapKind Kind;
    public EdgeSide Side;
    public int SectionIndex;
    public int ItemIndex;

    public SnapLine(int coord, SnapKind type, EdgeSide side, int section, int subsection = -1)
    {
      Coordinate = coord;
      Kind = type;
      Side = side;
      SectionIndex = section;
      ItemIndex = subsection;
    }
  }

  /// <summary>
  /// Guide lines for each dragged edge, plus flags that ResizeTool sets when it actually takes a
  /// snap on that edge.
  /// </summary>
  public class SnapGuides
  {
    public List<SnapLine> LeftLines = new List<SnapLine>();
    public List<SnapLine> TopLines = new List<SnapLine>();

    public List<SnapLine> RightLines = new List<SnapLine>();
    public List<SnapLine> BottomLines = new List<SnapLine>();

    public bool SnappedLeft;
    public bool SnappedTop;
    public bool SnappedRight;
    public bool SnappedBottom;

    public void Clear()
    {
      LeftLines.Clear();
      TopLines.Clear();
      RightLines.Clear();
      BottomLines.Clear();
      SnappedLeft = SnappedTop = SnappedRight = SnappedBottom = false;
    }

    public void AddLeft(float iCoord, SnapKind iType, EdgeSide side, int section, int subsection = -1)
    {
      // Coordinates arrive in dips and are stored as rounded twips.
      int iCoord2 = (int)Math.Round(DesignerUtil.DipsToTwips(iCoord));
      // Entries at any other coordinate are dropped first, so the list only keeps lines at the
      // latest accepted coordinate; several items aligned there all stay.
      LeftLines.RemoveAll(si_ => si_.Coordinate != iCoord2);
      LeftLines.Add(new SnapLine(iCoord2, iType, side, section, subsection));
    }

    public void AddTop(float iCoord, SnapKind iType, EdgeSide side, int section, int subsection = -1)
    {
      int iCoord2 = (int)Math.Round(DesignerUtil.DipsToTwips(iCoord));
      TopLines.RemoveAll(si_ => si_.Coordinate != iCoord2);
      TopLines.Add(new SnapLine(iCoord2, iType, side, section, subsection));
    }

    public void AddRight(float iCoord, SnapKind iType, EdgeSide side, int section, int subsection = -1)
    {
      int iCoord2 = (int)Math.Round(DesignerUtil.DipsToTwips(iCoord));
      RightLines.RemoveAll(si_ => si_.Coordinate != iCoord2);
      RightLines.Add(new SnapLine(iCoord2, iType, side, section, subsection));
    }

    public void AddBottom(float iCoord, SnapKind iType, EdgeSide side, int section, int subsection = -1)
    {
      int iCoord2 = (int)Math.Round(DesignerUtil.DipsToTwips(iCoord));
      BottomLines.RemoveAll(si_ => si_.Coordinate != iCoord2);
      BottomLines.Add(new SnapLine(iCoord2, iType, side, section, subsection));
    }
  }

  /// <summary>
  /// Edge is an item or band edge, Grid a grid line, and Offset an edge moved by a configured gap
  /// that is matched only against opposite edges.
  /// </summary>
  public enum SnapKind : byte
  {
    Edge,
    Grid,
    Offset
  }
  #endregion
}
    
/// <summary>
/// Resizes the primary selection from one handle, or the band itself when the selection is not an
/// isolated section. With commitMove set it shapes a newly placed field: dragging past the fixed
/// edge flips direction instead of clamping, Complete raises the create-field event, and Cancel
/// removes the field.
/// </summary>
internal class ResizeTool : SnappingTool
{
  /// <summary>
  /// Sign for each axis, taken from c_dicMoveActions: -1 for a left or top handle, 1 for a right or
  /// bottom handle, and 0 when that axis is not resized.
  /// </summary>
  private int m_resizeDirectionX;
  private int m_resizeDirectionY;

  private bool m_commitMove;

  public ResizeTool(C1FlexReportDesigner designer, HitTestResult hitTestInfo, MouseMoveAction action, bool commitMove) : base(designer)
  {
    this.m_commitMove = commitMove;
    // An action missing from the table makes the indexer throw KeyNotFoundException.
    var t = c_dicMoveActions[action];
    m_resizeDirectionX = t.Item1;
    m_resizeDirectionY = t.Item2;
    int sectionIndex, subSectionIndex;

    var gridLayout = designer.Selection.PrimarySelection;
    gridLayout.GetBandAndModelIndices(designer, out sectionIndex, out subSectionIndex);
    var sectionRow = designer.Bands[sectionIndex];
    if (designer.Selection.PrimarySelection.IsIsolatedSection)
    {
      Rect rc = sectionRow.Items[subSectionIndex].Bounds;
      // StartState is the fixed corner opposite the handle and EndState is the dragged corner.
      // Example: ResizeTopLeft (-1, -1) on bounds with left 10, top 20, right 110 and bottom 70
      // starts at (110, 70) and ends at (10, 20).
      Point s, e;
      if (m_resizeDirectionX == -1)
      {
        s.X = rc.Right;
        e.X = rc.Left;
      }
      else
      {
        s.X = rc.Left;
        e.X = rc.Right;
      }
      if (m_resizeDirectionY == -1)
      { 
        s.Y = rc.Bottom;
        e.Y = rc.Top;
      }
      else
      { 
        s.Y = rc.Top;
        e.Y = rc.Bottom;
      }
      this.StartState.BandIndex = this.EndState.BandIndex = sectionIndex;
      this.StartState.Location = s;
      this.EndState.Location = e;
    }
    else
    {
      // For a band the span runs from its origin to its width and height.
      this.StartState.BandIndex = this.EndState.BandIndex = sectionIndex;
      this.StartState.Location = new Point(0, 0);
      this.EndState.Location = new Point(sectionRow.Layout.Context.Width, sectionRow.Height);
    }
  }

  public override bool UpdateMouse(MouseEventArgs e, HitTestResult hitTestInfo, bool isDisplaySelected)
  {
    bool result = base.UpdateMouse(e, hitTestInfo, isDisplaySelected);

    var gridLayout = designer.Selection.PrimarySelection;
    if (gridLayout.IsTable)
    {
      return result;
    }

    // The drag is measured between screen points from GetLocationPoint and divided by the zoom
    // factor, which brings it back into layout units.
    Point startScreen = designer.GetLocationPoint(StartState);
    Point endScreen = designer.GetLocationPoint(EndState);

    int sectionIndex, subSectionIndex;
    gridLayout.GetBandAndModelIndices(designer, out sectionIndex, out subSectionIndex);

    var sectionRow = designer.Bands[sectionIndex];
    if (gridLayout.IsIsolatedSection)
    {
      var logicalRect = sectionRow.Items[subSectionIndex].Bounds;
      // dx is the proposed width measured away from the fixed edge; it turns negative when the
      // pointer crosses that edge.
      var dx = (endScreen.X - startScreen.X) / designer.ZoomFactor * m_resizeDirectionX;
      if (dx < 0)
      {
        // A new field flips its handle to the other side so it grows the other way, while an
        // existing item is clamped at zero width.
        if (m_commitMove)
        {
          m_resizeDirectionX = -m_resizeDirectionX;
          dx = -dx;
        }
        else
          dx = 0;
      }
      var dy = (endScreen.Y - startScreen.Y) / designer.ZoomFactor * m_resizeDirectionY;
      if (dy < 0)
      {
        if (m_commitMove)
        {
          m_resizeDirectionY = -m_resizeDirectionY;
          dy = -dy;
        }
        else
          dy = 0;
      }

      // Width change needed; multiplying by the absolute direction zeroes it when this axis is not
      // resized.
      var deltaWidth = (dx - logicalRect.Width) * Math.Abs(m_resizeDirectionX);
      var deltaHeight = (dy - logicalRect.Height) * Math.Abs(m_resizeDirectionY);
      float offsetX, offsetY;

      // A left handle moves the item by the width change, but never past 0: the offset is clamped
      // at -Left, and the width change follows it so the right edge stays put. Example: Left 100,
      // Width 50 and dx 200 give deltaWidth 150 and offsetX max(-150, -100) = -100, so the item
      // ends at left 0 with width 150.
      if (m_resizeDirectionX < 0)
      {
        offsetX = Math.Max(((m_resizeDirectionX < 0) ? -deltaWidth : 0), -logicalRect.Left);
        deltaWidth = -offsetX;
      }
      else
        offsetX = 0f;

      if (m_resizeDirectionY < 0)
      {
        offsetY = Math.Max(((m_resizeDirectionY < 0) ? -deltaHeight : 0), -logicalRect.Top);
        deltaHeight = -offsetY;
      }
      else
        offsetY = 0f;

      // The proposed rectangle is snapped, but only the edge being dragged takes the snap, and
      // only when it lies within SnapTolerance of the unsnapped edge.
      if (isDisplaySelected)
      {
        var rc = logicalRect;
        rc.Offset(offsetX, offsetY);
        rc.Width += deltaWidth;
        rc.Height += deltaHeight;
        var rc2 = ComputeSnap(rc, m_resizeDirectionX != 0, m_resizeDirectionY != 0);
        var zone = base.SnapTolerance;

        if (m_resizeDirectionX < 0)
        {
          if (Math.Abs(rc2.Left - rc.Left) < zone)
          {
            // Moving the left edge onto the snapped line changes the width by the opposite amount,
            // so the right edge stays fixed.
            offsetX = rc2.Left - logicalRect.Left;
            deltaWidth = -offsetX;
            Guides.SnappedLeft = true;
          }
        }
        else if (m_resizeDirectionX > 0)
        {
          if (Math.Abs(rc2.Right - rc.Right) < zone)
          {
            deltaWidth = rc2.Right - logicalRect.Right;
            Guides.SnappedRight = true;
          }
        }
        if (m_resizeDirectionY < 0)
        {
          if (Math.Abs(rc2.Top - rc.Top) < zone)
          {
            offsetY = rc2.Top - logicalRect.Top;
            deltaHeight = -offsetY;
            Guides.SnappedTop = true;
          }
        }
        else 
        if (m_resizeDirectionY > 0)
        {
          if (Math.Abs(rc2.Bottom - rc.Bottom) < zone)
          {
            deltaHeight = rc2.Bottom - logicalRect.Bottom;
            Guides.SnappedBottom = true;
          }
        }
      }
      if (offsetX != 0 || offsetY != 0)
        designer.ApplyMove(offsetX, offsetY, false);
      designer.ApplyResize(deltaWidth, deltaHeight);
    }
    else
    {
      // A band cannot be made narrower than the rightmost item edge in any band from
      // GetSectionBands, nor shorter than the lowest item in this band. Example: items reaching
      // 300, a band width of 400 and a drag giving 250 yield max(250, 300) - 400 = -100.
      var maxWidth = sectionRow.GetSectionBands(designer)
        .SelectMany(band_ => band_.Items)
        .Aggregate(0f, (maxWidth_, item_) => Math.Max(maxWidth_, item_.Bounds.Right));

      var deltaWidth = (Math.Max(((endScreen.X - startScreen.X) / designer.ZoomFactor * m_resizeDirectionX), maxWidth) - sectionRow.Layout.Context.Width) * Math.Abs(m_resizeDirectionX);

      var maxHeight = sectionRow.Items
        .Aggregate(0f, (maxHeight_, item_) => Math.Max(maxHeight_, item_.Bounds.Bottom));

      var deltaHeight = (Math.Max(((endScreen.Y - startScreen.Y) / designer.ZoomFactor * m_resizeDirectionY), maxHeight) - sectionRow.Height) * Math.Abs(m_resizeDirectionY);

      designer.ApplyResize(deltaWidth, deltaHeight);
    }

    designer.AutoScrollToPoint(e.X, e.Y);

    // Unlike the base, true is returned even when the pointer is outside every band.
    return true;
  }

  public override void Complete()
  {
    // The final bounds are converted to twips and passed, with the section and CreateFieldInfo, to
    // the create-field event. CreateFieldInfo is cleared afterwards, all before base.Complete
    // releases capture.
    if (m_commitMove)
    {
      var gridLayout = designer.Selection.PrimarySelection;
      if (gridLayout.IsIsolatedSection)
      {
        int sectionIndex, subSectionIndex;
        if (gridLayout.GetBandAndModelIndices(designer, out sectionIndex, out subSectionIndex))
        {
          var ar = designer.Bands[sectionIndex].Items[subSectionIndex].Bounds;
          var r = new C1.Win.Interop.Rect(DesignerUtil.DipsToTwips(ar.Left), DesignerUtil.DipsToTwips(ar.Top), DesignerUtil.DipsToTwips(ar.Width), DesignerUtil.DipsToTwips(ar.Height));
          var eventArgs = new CreateFieldEventArgs(designer.Bands[sectionIndex].Layout.Section, r, designer.CreateFieldInfo);
          designer.OnCreateField(eventArgs);
          designer.CreateFieldInfo = null;
        }
      }
    }
    base.Complete();
  }

  public override void Cancel()
  {
    if (m_commitMove)
    {
      var gridLayout = designer.Selection.PrimarySelection;
      if (gridLayout.IsIsolatedSection)
      {
        int sectionIndex, subSectionIndex;
        if (gridLayout.GetBandAndModelIndices(designer, out sectionIndex, out subSectionIndex))
        {
          // Cancelling the creation drag removes the newly placed field and reloads the designer's
          // view from the report.
          designer.RemoveField(sectionIndex, subSectionIndex);
          designer.UpdateFromReport();
          designer.CreateFieldInfo = null;
        }
      }
    }
    base.Cancel();
  }

  /// <summary>
  /// None maps to (0, 0), so a tool built from it resizes neither axis.
  /// </summary>
  private static readonly Dictionary<MouseMoveAction, Tuple<int, int>> c_dicMoveActions = new Dictionary<MouseMoveAction, Tuple<int, int>>
  {
    { MouseMoveAction.None,               Tuple.Create( 0, 0) },
    { MouseMoveAction.ResizeTopLeft,      Tuple.Create(-1,-1) },
    { MouseMoveAction.ResizeTop,          Tuple.Create( 0,-1) },
    { MouseMoveAction.ResizeTopRight,     Tuple.Create( 1,-1) },
    { MouseMoveAction.ResizeRight,        Tuple.Create( 1, 0) },
    { MouseMoveAction.ResizeBottomRight,  Tuple.Create( 1, 1) },
    { MouseMoveAction.ResizeBottom,       Tuple.Create( 0, 1) },
    { MouseMoveAction.ResizeBottomLeft,   Tuple.Create(-1, 1) },
    { MouseMoveAction.ResizeLeft,         Tuple.Create(-1, 0) }
  };
}
#endregion
