// Stand-in for the outside UI library (C1.Win.C1Themes): see README.md. Written from its callers.
namespace C1.Win.C1Themes
{
    public class C1ThemeController : System.ComponentModel.Component { }
}
