using System.Windows.Forms;
using C1.Win.FlexReport.FlexObjectDesigners.Chart;

internal partial class ChartDataSeriesPage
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
		this.collectionView1 = new C1.Win.FlexReport.FlexObjectDesigners.Chart.CollectionViewControl();
		this.chartDataSeriesEditor1 = new C1.Win.FlexReport.FlexObjectDesigners.Chart.ChartDataSeriesEditorControl();
		this.SuspendLayout();
		// 
		// collectionView1
		// 
		this.collectionView1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
					| System.Windows.Forms.AnchorStyles.Right));
		this.collectionView1.Location = new System.Drawing.Point(10, 0);
		this.collectionView1.Name = "collectionView1";
		this.collectionView1.Size = new System.Drawing.Size(480, 120);
		this.collectionView1.TabIndex = 0;
		// 
		// chartDataSeriesEditor1
		// 
		this.chartDataSeriesEditor1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
					| System.Windows.Forms.AnchorStyles.Left)
					| System.Windows.Forms.AnchorStyles.Right)));
		this.chartDataSeriesEditor1.Location = new System.Drawing.Point(10, 120);
		this.chartDataSeriesEditor1.Name = "chartDataSeriesEditor1";
		this.chartDataSeriesEditor1.Padding = new System.Windows.Forms.Padding(0, 10, 0, 0);
		this.chartDataSeriesEditor1.Size = new System.Drawing.Size(480, 334);
		this.chartDataSeriesEditor1.TabIndex = 1;
		// 
		// ChartDataSeriesPage
		// 
		this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.chartDataSeriesEditor1);
		this.Controls.Add(this.collectionView1);
		this.Name = "ChartDataSeriesPage";
		this.Size = new System.Drawing.Size(500, 459);
		this.ResumeLayout(false);

	}

	#endregion

	private CollectionViewControl collectionView1;
	private ChartDataSeriesEditorControl chartDataSeriesEditor1;
}
