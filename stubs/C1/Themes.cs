// Stand-in for the outside UI library (C1.Win.C1Themes): see README.md. Written from its callers.
// Themes are not rebuilt here: the controls keep their plain look, so setting a theme changes nothing.
using System.ComponentModel;

namespace C1.Win.C1Themes
{
    public partial class C1ThemeController : Component, ISupportInitialize
    {
        public string Theme { get; set; }
        public void SetTheme(object control, string theme) { }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
