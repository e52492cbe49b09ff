namespace C1.Win.FlexReport.FlexDesigner {
    /// <summary>Caption visibility mode.</summary>
    public enum TopCaptionVisibility
    {
        /// <summary>Caption is visible.</summary>
        Visible,
        /// <summary>Caption area is reduced to hairline.</summary>
        Hairline,
        /// <summary>Caption is not visible.</summary>
        Hidden,
    }
    /// <summary>
    /// Defines the context kind for the scripting editor.
    /// </summary>
    public enum ScriptEditorContextKind
    {
        /// <summary>
        /// DataHandler context.
        /// </summary>
        DataHandler,
        /// <summary>
        /// ReportScript context.
        /// </summary>
        ReportScript,
        /// <summary>
        /// DataView context.
        /// </summary>
        DataView,
        /// <summary>
        /// MetaView context.
        /// </summary>
        MetaView
    }
    public interface IScriptValueListItem
    {
        bool IsScriptEditor { get; }
        bool IsLabel { get; }
        bool IsValue { get; }
        bool IsExpression { get; }
        string Text { get; }
        string DisplayText { get; }
    }
    public interface IScriptValueListService
    {
        /// <summary>
        /// The list is a non-generic IList that the caller supplies and the method adds to.
        /// imageFieldsToo adds image fields alongside the ordinary ones.
        /// </summary>
        void FillListWithFields(System.Collections.IList list, C1FlexReport report, DataSource ds, ScriptEditorContextKind contextKind, bool imageFieldsToo);
        void FillListWithSortDirections(System.Collections.IList list);
    }
    public interface ISettingsPersisterService
    {
        void SaveObject(string name, object obj);
        /// <summary>
        /// The caller passes in the target instance instead of getting a new object back.
        /// </summary>
        void LoadObject(string name, object obj);
        void SaveValue(string name, string value);
        string LoadValue(string name);
    }
    public interface ISubreportDesignService
    {
        /// <summary>
        /// One overload takes a SubreportField, and the other below takes any Field as the master.
        /// </summary>
        void LinkSubreport(SubreportField masterField);
        void LinkSubreport(Field masterField);
        void GoToSubreport(C1FlexReport subReport);
    }
    public interface IThemeService
    {
        string Theme { get; }
        C1.Win.C1Themes.C1Theme CachedTheme { get; }
    }
    public interface ITooltipService
    {
        /// <summary>Sets a <see cref="System.Windows.Forms.Control"/> tooltip with the given <paramref name="text"/>.</summary>
        void SetToolTip(System.Windows.Forms.Control control, string text);
        /// <summary>Gets a <see cref="System.Windows.Forms.Control"/>'s tooltip text.</summary>
        string GetToolTip(System.Windows.Forms.Control control);
        /// <summary>Removes a <see cref="System.Windows.Forms.Control"/> tooltip.</summary>
        void ClearToolTip(System.Windows.Forms.Control control);
    }
    /// <summary>
    /// Values 1 to 8 run clockwise round the resize handles, from top-left to left. Move and
    /// CreateField follow them. Every value is set explicitly, so reordering members keeps each
    /// stored number the same.
    /// </summary>
    public enum MouseMoveAction : int
    {
        None = 0,
        ResizeTopLeft = 1,
        ResizeTop = 2,
        ResizeTopRight = 3,
        ResizeRight = 4,
        ResizeBottomRight = 5,
        ResizeBottom = 6,
        ResizeBottomLeft = 7,
        ResizeLeft = 8,
        Move = 9,
        CreateField = 10,
    }
    /// <summary>
    /// Values are explicit, so None stays 0 whatever order the members are listed in.
    /// </summary>
    public enum VerticalRulerResetMode : int
    {
        None = 0,
        Section = 1,
        SubSection = 2,
    }
}
