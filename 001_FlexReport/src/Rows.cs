/*
 * Builds the designer's view of a report's sections. SectionMap creates one SectionDesigner per
 * section in designer order, and each SectionDesigner creates a SectionLayout per subsection and
 * registers an insertion-marker view for its section with the designer. Lookups lead from a report
 * Section, SubSection or field to these objects, which are then told to refresh their bounds or
 * height.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;
using C1.Util.DX;
using Point = C1.Util.DX.Point2F;
using Rectangle = C1.Util.DX.RectF;

internal class SectionDesigner
{
  private SectionMap _reportSectionRows;
  private Section _section;
  private List<SectionLayout> _subSectionsRows;
  private InsertionMarkersForRow _insertionMarkersRow;

  public SectionDesigner(Section section, SectionMap parentReport)
  {
    _section = section;
    _reportSectionRows = parentReport;

    _subSectionsRows = new List<SectionLayout>();

    foreach (SubSection subSection in section.SubSections)
    {
      _subSectionsRows.Add(new SectionLayout(subSection, this));
    }

    var designer = _reportSectionRows.Designer;
    _insertionMarkersRow = new InsertionMarkersForRow(designer, section);
    // The handler is registered under the section itself in the designer's VisualObjectViews.
    designer.VisualObjectViews.Add(section, _insertionMarkersRow);
  }

  public SectionMap Owner
  {
    get
    {
      return _reportSectionRows;
    }
    private set
    {
      _reportSectionRows = value;
    }
  }

  /// <summary>
  /// Converts the report layout width from twips. A free-layout section spans all columns, so 1440
  /// twips with 3 columns reads as 4320 twips before conversion.
  /// </summary>
  public float Width
  {
    get
    {
      var layout = _reportSectionRows.Report.Layout;
      if (DesignerUtil.IsFreeLayoutSection(_section))
      {
        return DesignerUtil.TwipsToDips(layout.Width * layout.Columns);
      }

      return DesignerUtil.TwipsToDips(layout.Width);
    }
  }

  /// <summary>
  /// Inverse of Width: a free-layout width is split over the columns, so the stored per-column
  /// width times Columns gives back the value.
  /// </summary>
  public void SetWidth(float value)
  {
    var width = DesignerUtil.DipsToTwips(value);
    var layout = _reportSectionRows.Report.Layout;
    if (DesignerUtil.IsFreeLayoutSection(_section))
    {
      layout.Width = width / layout.Columns;
    }
    else
    {
      layout.Width = width;   
    }
  }

  public Section ReportSection
  {
    get
    {
      return _section;
    }
    private set
    {
      _section = value;
    }
  }

  public List<SectionLayout> SubSections
  {
    get
    {
      return _subSectionsRows;
    }
    private set
    {
      _subSectionsRows = value;
    }
  }

  public InsertionMarkersForRow Handler
  {
    get
    {
      return _insertionMarkersRow;
    }
    private set
    {
      _insertionMarkersRow = value;
    }
  }
}

internal class SectionMap
{
  private C1FlexReportDesigner _reportDesigner;
  private C1FlexReport _report;
  private List<SectionDesigner> _sectionsRows;

  public SectionMap(C1FlexReportDesigner reportDesigner, C1FlexReport report)
  {
    _reportDesigner = reportDesigner;
    _report = report;
    _sectionsRows = new List<SectionDesigner>();

    // A null report leaves Sections empty, while Designer and Report are still set.
    if (report == null)
    {
      return;
    }

    foreach (var section in C1FlexReportDesigner.GetSectionsInDesignerOrder(report))
    {
      _sectionsRows.Add(new SectionDesigner(section, this));
    }
  }

  /// <summary>
  /// Finds the layout item for field through its section and subsection and refreshes its bounds.
  /// List.Find returns null when a step finds nothing, and the next call then throws
  /// NullReferenceException.
  /// </summary>
  public void RemoveField(Section section, SubSection subSection, FieldBase field)
  {
    _sectionsRows.Find(s_ => s_.ReportSection == section)
                 .SubSections.Find(subs_ => subs_.Section == subSection)
                 .Items.Find(f_ => f_.Field == field).RefreshBounds();
  }

  /// <summary>
  /// Same lookup chain, ending in a height refresh of the subsection's layout.
  /// </summary>
  public void RemoveSubSection(Section section, SubSection subSection)
  {
    _sectionsRows.Find(s_ => s_.ReportSection == section)
                 .SubSections.Find(subs_ => subs_.Section == subSection)
                 .RefreshHeight();
  }

  public C1FlexReportDesigner Designer
  {
    get
    {
      return _reportDesigner;
    }
    private set
    {
      _reportDesigner = value;
    }
  }

  public C1FlexReport Report
  {
    get
    {
      return _report;
    }
    private set
    {
      _report = value;
    }
  }

  public List<SectionDesigner> Sections
  {
    get
    {
      return _sectionsRows;
    }
    private set
    {
      _sectionsRows = value;
    }
  }

  /// <summary>
  /// Returns null when section has no matching SectionDesigner.
  /// </summary>
  public SectionDesigner FindSection(Section section)
  {
    return _sectionsRows.Find(ms_ => ms_.ReportSection == section);
  }
}
