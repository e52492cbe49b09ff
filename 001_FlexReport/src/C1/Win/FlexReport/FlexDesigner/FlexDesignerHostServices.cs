using System.ComponentModel.Design;
using System.Windows.Forms;

namespace C1.Win.FlexReport.FlexDesigner
{
  /// <summary>
  /// ServiceContainer which holds instances of all services provided by designer.
  /// </summary>
  public class FlexDesignerHostServices : ServiceContainer
  {
    /// <summary>
    /// Gets IScriptEditorService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IScriptEditorService associated with designer, or null if it is not installed.</returns>
    public IScriptEditorService GetScriptEditorService()
    {
      // Returns null when the service was not added or the registered object is not of this type.
      return (GetService(typeof(IScriptEditorService)) as IScriptEditorService);
    }

    /// <summary>
    /// Gets ISettingsPersisterService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>ISettingsPersisterService associated with designer, or null if it is not installed.</returns>
    public ISettingsPersisterService GetSettingsPersisterService()
    {
      // Returns null when no settings persister is registered or the object has another type.
      return (GetService(typeof(ISettingsPersisterService)) as ISettingsPersisterService);
    }

    /// <summary>
    /// Gets IGetReportsService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IGetReportsService associated with designer, or null if it is not installed.</returns>
    public IGetReportsService GetGetReportService()
    {
      // Null when no reports service is registered; callers need to check before use.
      return (GetService(typeof(IGetReportsService)) as IGetReportsService);
    }

    /// <summary>
    /// Gets ISubreportDesignService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>ISubreportDesignService associated with designer, or null if it is not installed.</returns>
    public ISubreportDesignService GetSubreportDesignService()
    {
      // Null when no subreport design service is registered; callers need to check before use.
      return (GetService(typeof(ISubreportDesignService)) as ISubreportDesignService);
    }

    /// <summary>
    /// Gets ITooltipService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>ITooltipService associated with designer, or null if it is not installed.</returns>
    public ITooltipService GetTooltipService()
    {
      // Null when no tooltip service is registered; callers need to check before use.
      return (GetService(typeof(ITooltipService)) as ITooltipService);
    }

    /// <summary>
    /// Gets IScriptValueListService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IScriptValueListService associated with designer, or null if it is not installed.</returns>
    public IScriptValueListService GetScriptValueListService()
    {
      // Null when no value list service is registered; callers need to check before use.
      return (GetService(typeof(IScriptValueListService)) as IScriptValueListService);
    }

    /// <summary>
    /// Gets IThemeService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IThemeService associated with designer, or null if it is not installed.</returns>
    public IThemeService GetThemeService()
    {
      // Null when no theme service is registered; callers need to check before use.
      return (GetService(typeof(IThemeService)) as IThemeService);
    }


    /// <summary>
    /// Gets IPictureHolderEditorService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IPictureHolderEditorService associated with designer, or null if it is not installed.</returns>
    public IPictureHolderEditorService GetPictureHolderEditorService()
    {
      // Null when no picture editor service is registered; callers need to check before use.
      return (GetService(typeof(IPictureHolderEditorService)) as IPictureHolderEditorService);
    }

    /// <summary>
    /// Gets IDirtyStateService associated with designer, or null if it is not installed.
    /// </summary>
    /// <returns>IDirtyStateService associated with designer, or null if it is not installed.</returns>
    public IDirtyStateService GetDirtyStateService()
    {
      // Null when no dirty state service is registered; callers need to check before use.
      return (GetService(typeof(IDirtyStateService)) as IDirtyStateService);
    }
  }
}
