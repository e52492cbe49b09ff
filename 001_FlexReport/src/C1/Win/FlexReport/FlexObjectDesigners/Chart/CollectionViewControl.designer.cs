namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
  partial class CollectionViewControl
  {
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CollectionViewControl));
      this.toolStrip1 = new System.Windows.Forms.ToolStrip();
      this.toolAdd = new System.Windows.Forms.ToolStripButton();
      this.toolRemove = new System.Windows.Forms.ToolStripButton();
      this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
      this.toolMoveUp = new System.Windows.Forms.ToolStripButton();
      this.toolMoveDown = new System.Windows.Forms.ToolStripButton();
      this.listTreeView1 = new global::ChartTreeView();
      this.toolStrip1.SuspendLayout();
      this.SuspendLayout();
      // 
      // toolStrip1
      //       
      this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolAdd,
            this.toolRemove,
            this.toolStripSeparator1,
            this.toolMoveUp,
            this.toolMoveDown});
      this.toolStrip1.Location = new System.Drawing.Point(0, 0);
      this.toolStrip1.Name = "toolStrip1";
      this.toolStrip1.Size = new System.Drawing.Size(304, 25);
      this.toolStrip1.TabIndex = 0;
      this.toolStrip1.TabStop = true;
      this.toolStrip1.Text = "toolStrip1";
      this.toolStrip1.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStrip1_ItemClicked);
      // 
      // toolAdd
      // 
      this.toolAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolAdd.Image = ((System.Drawing.Image)(resources.GetObject("toolAdd.Image")));
      this.toolAdd.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolAdd.Name = "toolAdd";
      this.toolAdd.Size = new System.Drawing.Size(23, 22);
      this.toolAdd.Text = "Add";
      // 
      // toolRemove
      // 
      this.toolRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolRemove.Image = ((System.Drawing.Image)(resources.GetObject("toolRemove.Image")));
      this.toolRemove.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolRemove.Name = "toolRemove";
      this.toolRemove.Size = new System.Drawing.Size(23, 22);
      this.toolRemove.Text = "Remove";
      // 
      // toolStripSeparator1
      // 
      this.toolStripSeparator1.Name = "toolStripSeparator1";
      this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
      // 
      // toolMoveUp
      // 
      this.toolMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolMoveUp.Image = ((System.Drawing.Image)(resources.GetObject("toolMoveUp.Image")));
      this.toolMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolMoveUp.Name = "toolMoveUp";
      this.toolMoveUp.Size = new System.Drawing.Size(23, 22);
      this.toolMoveUp.Text = "Up";
      // 
      // toolMoveDown
      // 
      this.toolMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.toolMoveDown.Image = ((System.Drawing.Image)(resources.GetObject("toolMoveDown.Image")));
      this.toolMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolMoveDown.Name = "toolMoveDown";
      this.toolMoveDown.Size = new System.Drawing.Size(23, 22);
      this.toolMoveDown.Text = "Down";
      // 
      // listTreeView1
      // 
      this.listTreeView1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.listTreeView1.FullRowSelect = true;
      this.listTreeView1.HideSelection = false;
      this.listTreeView1.SelectedNodeBorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(102)))), ((int)(((byte)(179)))), ((int)(((byte)(255)))));
      this.listTreeView1.Location = new System.Drawing.Point(0, 25);
      this.listTreeView1.Name = "listTreeView1";
      this.listTreeView1.SelectedNodeColor = System.Drawing.SystemColors.Highlight;
      this.listTreeView1.DefaultNode = -1;
      this.listTreeView1.ShowLines = false;
      this.listTreeView1.ShowRootLines = false;
      this.listTreeView1.Size = new System.Drawing.Size(304, 76);
      this.listTreeView1.TabIndex = 1;
      // 
      // CollectionViewControl
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.listTreeView1);
      this.Controls.Add(this.toolStrip1);
      this.Name = "CollectionViewControl";
      this.Size = new System.Drawing.Size(304, 101);
      this.toolStrip1.ResumeLayout(false);
      this.toolStrip1.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.ToolStrip toolStrip1;
    private System.Windows.Forms.ToolStripButton toolAdd;
    private System.Windows.Forms.ToolStripButton toolRemove;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    private System.Windows.Forms.ToolStripButton toolMoveUp;
    private System.Windows.Forms.ToolStripButton toolMoveDown;
    private global::ChartTreeView listTreeView1;
  }
}
