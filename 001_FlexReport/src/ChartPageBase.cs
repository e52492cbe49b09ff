/*
 * Base class for the chart editor pages and controls, holding the service provider, the target
 * chart and the tooltip service that Init looks up. RefreshUI wraps InternalUpdateUI in the
 * IsUpdating flag, and OnEditorChanged and NotifyDesignerChanged do nothing while it is set, so
 * controls filled in by code do not write back or signal the designer.
 */
using System;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel.Design;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

internal class ChartPageBase : UserControl
{
	private IServiceProvider _provider;
	private ITooltipService _tooltipService;
	private ChartField _chart;
	private bool _isUpdating;

	protected ChartField TargetChart
	{
		get
		{
			return _chart;
		}
	}

	protected ITooltipService Tooltips
	{
		get
		{
			return _tooltipService;
		}
	}

	protected IServiceProvider Services
	{
		get
		{
			return _provider;
		}
	}

	protected bool IsUpdating
	{
		get
		{
			return _isUpdating;
		}
		set
		{
			_isUpdating = value;
		}
	}

	public virtual void Init(IServiceProvider provider)
	{
		_provider = provider;
		DesignerService host = _provider.GetService(typeof(DesignerService)) as DesignerService;
		// The chart being edited comes from the DesignerService, so Init must run before
		// TargetChart is read.
		_chart = host.ChartField;

		_tooltipService = _provider.GetService(typeof(ITooltipService)) as ITooltipService;
	}

	public void RefreshUI(bool refreshData)
	{
		this.IsUpdating = true;
		this.InternalUpdateUI(refreshData);
		this.IsUpdating = false;
	}

	public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
	{
		// The appended 0 keeps Max from throwing when there are no child controls, which gives a
		// height of 0.
		int maxBottom = this.Controls.Cast<Control>().Select(control => control.Bottom).Concat(new[] { 0 }).Max();
		return new Size(proposedSize.Width, maxBottom);
	}

	protected void OnEditorChanged(object sender, EventArgs e)
	{
		if (this.IsUpdating)
			return;
		// Applies the edit first, then tells the designer, with null arguments, that the selection
		// changed.
		InternalApplyChanges(sender);
		NotifyDesignerChanged(null);
	}

	protected void NotifyDesignerChanged(EventArgs args)
	{
		if (IsUpdating)
			return;
		DesignerService host = _provider.GetService(typeof(DesignerService)) as DesignerService;
		if (host == null)
			return;
		host.OnSelectionChanged(args);
	}

	protected virtual void InternalUpdateUI(bool refreshData)
	{
	}

	protected virtual void InternalApplyChanges(object sender)
	{
	}
}
