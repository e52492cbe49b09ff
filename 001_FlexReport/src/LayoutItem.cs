using System;
using System.ComponentModel;
using System.Windows.Forms;

using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;

/// <summary>
/// Base class of the items laid out in a <see cref="SectionLayout"/>.
/// </summary>
internal abstract class LayoutItem
{
	//++++++++ member variables +++++++++

	private SectionLayout		_owner;

	/// <summary>
	/// Current bounds in DIPs, in the owner's coordinates. For field items this is recalculated
	/// from the field's twip values.
	/// </summary>
	private RectF			_bounds;

	/// <summary>
	/// Designer object that draws this item. Derived classes assign it.
	/// </summary>
	private DesignSourceItem	    _designer;
	
	//++++++++ public abstracts +++++++++

	/// <summary>Get the visual report object</summary>
	public abstract FieldBase		Field
	{
		get;
	}

	/// <summary>
	/// Set the boundaries of this item.
	/// </summary>
	/// <param name="rcf">The item's new bounding box, in the owner's coordinate system.</param>
	/// <returns>The item's bounding box after the change.</returns>
	public abstract RectF			ApplyBounds(RectF rcf);

	/// <summary>Whether this object is a placeholder item, or a visual report object</summary>
	public abstract bool			IsPlaceholder
	{
		get;
	}

	/// <summary>Get the text of this item.</summary>
	public abstract string			Text
	{
		get;
	}

	/// <summary>Set the size of this item.</summary>
	public abstract RectF			SetSize(float width, float height);

	/// <summary>Set the location of this item.</summary>
	public abstract RectF			SetLocation(float left, float top);

	/// <summary>
	/// Only stores the owner. Derived constructors depend on the owner being set before they read
	/// owner.Context.
	/// </summary>
	public LayoutItem(SectionLayout owner)
	{
		_owner = owner;
	}

	//========= public properties ========

	/// <summary>The owner <see cref="SectionLayout"/> instance.</summary>
	public SectionLayout					Section
	{
		get {return _owner;}
		private set {_owner = value;}
	}

	/// <summary>The item's bounding box, in the owner's coordinate system.</summary>
	public RectF					Bounds
	{ 
		get
		{
			return _bounds;
		}

		protected set
		{
			_bounds = value;
		}
	}

	/// <summary>
	/// The designer which paints this object. It is assigned by the derived class.
	/// </summary>
	public DesignSourceItem			Designer
	{
		get 
		{
			return _designer;
		}

		protected set
		{
			_designer = value;
		}
	}

	//========= public methods ==========

	public void SetSection(SectionLayout owner)
	{
		_owner = owner;
	}

	/// <summary>
	/// Recalculates the bounding box.
	/// </summary>
	public virtual void RefreshBounds()
	{

	}
} // eof abstract LayoutItem

/// <summary>
/// A layout item which represents a report field.
/// </summary>
internal class FieldLayoutItem : LayoutItem
{
	private FieldBase		_item;
    private string          _text;

    /// <summary>
    /// 
    /// </summary>
    /// <param name="item"></param>
    /// <param name="owner"></param>
    /// <exception cref="ArgumentNullException">When item==null.</exception>
    public FieldLayoutItem(FieldBase item, SectionLayout owner) : base(owner)
	{
        // Rejects a null field before anything is stored or registered.
        if(item==null)  throw new ArgumentNullException("field");
		_item = item;
        // For a Field the user's design-time Text is cached here, once, at construction; any other
        // FieldBase uses its ToString(). Later edits to the field are not reflected in this text.
        if (item is C1.Win.FlexReport.Field)
            _text = (item as C1.Win.FlexReport.Field).Text;
        else _text = item.ToString();
        // Bounds are filled from the field's twips before the designer is created, so the designer
        // sees valid bounds.
        RefreshBounds();
        var designer = owner.Context.Owner.Designer;
        // The field's designer is registered in the report designer's view map, so each field
        // should get exactly one FieldLayoutItem. A second one would add the same key again.
        Designer = DesignSourceItem.Create(designer, item);
        designer.VisualObjectViews.Add(item, Designer);
	}

	/// <summary>
	/// Whether this object is a placeholder item, or a visual report object
	/// </summary>
	public override bool IsPlaceholder
	{
		get {return false;}
	}

	/// <summary>
	/// 
	/// </summary>
	public override FieldBase Field
	{
		get {return _item;}
	}

	/// <summary>
	/// Get the static text defined by user (UI text), not actual text.
	/// </summary>
	public override string Text
	{
		get {return _text;}
	}

	public override RectF ApplyBounds(RectF rcf)
	{
        // Update the FieldBase's position and size.
        Field.Left = DesignerUtil.DipsToTwips(rcf.Left);
        // Values are stored in twips and read back through RefreshBounds, so Bounds may differ
        // slightly from rcf because of rounding in the conversion.
        Field.Top = DesignerUtil.DipsToTwips(rcf.Top);
        Field.Width = DesignerUtil.DipsToTwips(rcf.Width);
        Field.Height = DesignerUtil.DipsToTwips(rcf.Height);
        // The returned rectangle is the one converted back from twips, not the rectangle passed
        // in.
        RefreshBounds();
        return Bounds;
	}

	public override RectF SetSize(float width, float height)
	{
        // Update the fieldbase's size first.
        Field.Width = DesignerUtil.DipsToTwips(width);
        Field.Height = DesignerUtil.DipsToTwips(height);
        // Position is left alone; only the width and height are converted to twips.
        RefreshBounds();
        return Bounds;
	}

	public override RectF SetLocation(float left, float top)
	{
        // Update the fieldbase's position.
        Field.Left = DesignerUtil.DipsToTwips(left);
        Field.Top = DesignerUtil.DipsToTwips(top);
        // Sets the exact requested left and top afterwards. This keeps the position free of twip
        // rounding, while width and height still come from the field.
        RefreshBounds();
        // Update the Box
        Bounds = new RectF(left, top, Bounds.Width, Bounds.Height);
        return Bounds;
    }

    /// <summary>
    /// Recaculates the box after the fieldbase's position size has been changed. OK to be called in the constructor.
    /// </summary>
    public override void RefreshBounds()
    {
        // Converts all four values from the field's twips to DIPs. This does not depend on any
        // earlier state, so it is safe to call from the constructor.
        Bounds = new RectF(DesignerUtil.TwipsToDips(Field.Left), DesignerUtil.TwipsToDips(Field.Top), 
            DesignerUtil.TwipsToDips(Field.Width), DesignerUtil.TwipsToDips(Field.Height));
    }
}

////////////////////////////////////////////////////////////////////////////////

/// <summary>
/// Represents a placeholder item which is not bound to a report field.
/// </summary>
internal class PlaceholderItem : LayoutItem
{
	/// <summary>
	/// The field item that owns this placeholder. It is exposed through the Section property that
	/// hides the base one.
	/// </summary>
	private FieldLayoutItem			_parent;

	public PlaceholderItem(SectionLayout owner, RectF rcf, FieldLayoutItem	parent) : base(owner)
	{
		Bounds = rcf;
		// Sets the hidden FieldLayoutItem Section, not the base SectionLayout one; the owner is
		// kept by the base constructor.
		Section = parent;
	}

	/// <summary>
	/// Whether this object is a placeholder item, or a visual report object. 
	/// </summary>
	public override bool IsPlaceholder
	{
		get {return true;}
	}

	/// <summary>
	/// The field item this placeholder belongs to.
	/// </summary>
	public new FieldLayoutItem				Section
	{
		get {return _parent;}
		private set {_parent = value;}
	}

	/// <summary>
	/// Returns null.
	/// </summary>
	public override FieldBase Field
	{
		// Placeholders have no report field, so callers have to check IsPlaceholder or null before
		// using Field.
		get {return null;}
	}

	/// <summary>
	/// Returns string.Empty.
	/// </summary>
	public override string Text
	{
		get {return string.Empty;}
	}

	/// <summary>
	/// Sets the bounding box.
	/// </summary>
	/// <param name="rcf"></param>
	/// <returns></returns>
	public override RectF ApplyBounds(RectF rcf)
	{
		// Placeholders keep their bounds only in DIPs; no twip conversion or rounding happens.
		Bounds = rcf;	return Bounds;
	}

	/// <summary>
	/// Sets the size of the bounding box.
	/// </summary>
	/// <param name="width"></param>
	/// <param name="height"></param>
    /// <returns></returns>
	public override RectF SetSize(float width, float height)
	{
		Bounds = new RectF(Bounds.Left, Bounds.Top, width, height); return Bounds;
	}

    /// <summary>
    /// Sets the location of the bounding box.
    /// </summary>
    /// <param name="left"></param>
    /// <param name="top"></param>
    /// <returns></returns>
    public override RectF SetLocation(float left, float top)
	{
        Bounds = new RectF(left, top, Bounds.Width, Bounds.Height); return Bounds;
    }
}
