// Stand-in for the outside UI library (C1.Win.C1Input): see README.md. Written from its callers.
using System.ComponentModel;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum VisualStyle { Custom = 0, System = 1, Office2010Blue = 2, Office2010Black = 3, Office2010Silver = 4, Office2016Colorful = 5 }

    public class C1Button : Button, ISupportInitialize
    {
        public bool UseVisualStyleForeColor { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace C1.Win.C1Input
{
    public class C1Label : Label { }
    public class C1PictureBox : PictureBox { }
}
