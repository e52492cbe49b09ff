using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;

/// <summary>
/// The layout which covers a <see cref="SubSection"/>.
/// </summary> 
internal class SectionLayout
{
	/// <summary> The corresponding report item, which this item covers </summary>
	private SubSection	_subSection;
	/// <summary>
	/// Owning SectionDesigner. Its Owner.Designer gives access to the report designer used to
	/// register views.
	/// </summary>
	private SectionDesigner	_owner;
	private List<LayoutItem>		_drawnItems;
	/// <summary>
	/// Height in DIPs, always derived from the sub-section's twip height.
	/// </summary>
	private float		_rangeHeight;
    private SectionObjectDesigner _designer;

	//+++++ ctor +++++

	public SectionLayout(SubSection subSection, SectionDesigner owner)
	{
		Section = subSection;
		Context = owner;
		// The list must exist before fields are added, because each FieldLayoutItem registers
		// itself with the report designer.
		Items = new List<LayoutItem>();
        HeightDips = DesignerUtil.TwipsToDips(subSection.Height);
        C1FlexReportDesigner designer;
        // One item is created per field, in collection order. Each item registers its own designer
        // view.
        foreach (FieldBase item in subSection.Fields)
			Items.Add(new FieldLayoutItem(item, this));
        designer = owner.Owner.Designer;

        Designer = new SectionObjectDesigner(designer, subSection);
        // The sub-section's own designer is registered after its fields' designers.
        designer.VisualObjectViews.Add(subSection, Designer);
    }

	//+++++ public props +++++

	public SubSection	Section
	{
		get {return _subSection;}
		private set {_subSection = value;}
	}

	/// <summary>The owner <see cref="SectionDesigner"/> instance.</summary>
	public SectionDesigner		Context
	{
		get {return _owner;}
		private set {_owner = value;}
	}

	/// <summary>
	/// My children <see cref="LayoutItem"/> instances.
	/// </summary>
	public List<LayoutItem>			Items
	{
		get {return _drawnItems;}
		private set {_drawnItems = value;}
	}

    /// <summary>
    /// The height of this subsection in DIPs.
    /// </summary>
	public float        HeightDips
    {
        get { return _rangeHeight; }
        private set { _rangeHeight = value; }
    }

    public SectionObjectDesigner Designer
    {
        get { return _designer; }
        private set { _designer = value; }
    }

    //+++++ public methods +++++

    /// <summary>
    /// Directly set the subsection's height in DIPs.
    /// </summary>
    public void SetHeight(float newHeight)
    {
        // The height is stored in twips and read back, so HeightDips reflects rounding and not the
        // exact value passed in.
        Section.Height = DesignerUtil.DipsToTwips(newHeight);
        HeightDips = DesignerUtil.TwipsToDips(Section.Height);
    }

    /// <summary>
    /// Recalculate the height in DIPs from the subsection's height.
    /// </summary>
    public void RefreshHeight()
    {
        // Call this after the sub-section's height has been changed elsewhere; the cached DIP
        // height is not updated on its own.
        HeightDips = DesignerUtil.TwipsToDips(Section.Height);
    }
}
