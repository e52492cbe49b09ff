// Stand-in for the outside UI library (C1.Win.C1Input): see README.md. Written from its callers.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum VisualStyle { Office2016Colorful = 1 }

    public partial class C1Button : Button, ISupportInitialize
    {
        public bool UseVisualStyleForeColor { get; set; }
        /// <summary>
        /// Only stored here: this stub draws a plain Windows Forms button, while C1Button draws in
        /// the chosen style.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public partial class C1Label : Label, ISupportInitialize
    {
        public Color BorderColor { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public partial class C1PictureBox : PictureBox { }
}
