using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport
{
	public partial class C1FlexReportDesigner
	{
		C1FlexReport report;
		bool locked;
		bool metricRulers = RegionInfo.CurrentRegion.IsMetric;

		/// <summary>
		/// Ruler ticks per centimetre: (divisor, tick length). The first entry gives the ticks per
		/// unit; the others are tried in order, so the last divisor (1) matches every tick.
		/// </summary>
		static readonly Tuple<int, float>[] centimeterMarks = { Tuple.Create(10, 10f), Tuple.Create(5, 6f), Tuple.Create(1, 3f) };

		/// <summary>Ruler ticks per inch, as centimeterMarks.</summary>
		static readonly Tuple<int, float>[] inchMarks = { Tuple.Create(8, 10f), Tuple.Create(4, 7f), Tuple.Create(2, 5f), Tuple.Create(1, 3f) };

		/// <summary>
		/// Gets or sets the report being designed. Setting a report discards the undo history and the
		/// selection, scrolls to the top and builds the bands.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public C1FlexReport Report
		{
			get { return report; }
			set
			{
				if (value == report) return;
				EndInplaceEditing(true);
				EndTrackSelection(true);
				if (report != null) report.ReportRefresh -= OnReportRefresh;
				report = value;
				if (report != null) report.ReportRefresh += OnReportRefresh;
				undoQueue.Clear();
				selectionManager.ClearSelection();
				ClampScrollOffset(0, 0);
				// A new report is not an edit, so building its bands raises no ValuesChanged.
				suspendDepth++;
				RebuildBands(report);
				suspendDepth--;
				ComputeLayout();
				OnReportChanged(EventArgs.Empty);
			}
		}

		/// <summary>Gets or sets whether the report is shown read-only (no moving, sizing or editing).</summary>
		[DefaultValue(false)]
		public bool Locked
		{
			get { return locked; }
			set
			{
				locked = value;
				InvalidateRT(true);
			}
		}

		/// <summary>Gets or sets how band captions are shown.</summary>
		[DefaultValue(CaptionsVisibility.All)]
		public CaptionsVisibility CaptionsVisibility
		{
			get { return captionVisibility; }
			set
			{
				if (value == captionVisibility) return;
				captionVisibility = value;
				RebuildBands(report);
				ComputeLayout();
			}
		}

		/// <summary>Gets or sets whether the rulers show centimetres (otherwise inches).</summary>
		public bool MetricRulers
		{
			get { return metricRulers; }
			set
			{
				metricRulers = value;
				InvalidateRT(true);
			}
		}

		/// <summary>The sections whose bands are highlighted as a whole.</summary>
		internal IEnumerable<Section> SelectedSections
		{
			get
			{
				return selectionManager.HighlightedBands.Select(t_ => t_.GetBand(this)).Where(b_ => b_ != null)
					.Select(b_ => b_.Layout.Context.ReportSection);
			}
		}

		/// <summary>The subsections whose bands are selected.</summary>
		internal IEnumerable<SubSection> SelectedSubSections
		{
			get
			{
				return selectionManager.SelectedBands.Where(t_ => t_.IsBand).Select(t_ => t_.GetBand(this)).Where(b_ => b_ != null)
					.Select(b_ => b_.Layout.Section);
			}
		}

		/// <summary>The field description handed to CreateField when the field being drawn is done.</summary>
		internal object CreateFieldInfo
		{
			get { return pendingFieldInfo; }
			set { pendingFieldInfo = value; }
		}

		/// <summary>Lays out rulers and content for the current size and zoom, and updates the scroll bars.</summary>
		void ComputeLayout()
		{
			Geometry.UpdateLayout();
			UpdateScrollBounds();
			UpdateScrollBars();
			InvalidateRT(true);
		}

		/// <summary>Tells the host and the view that the report changed.</summary>
		void NotifyValuesChanged()
		{
			UpdateScrollBars();
			OnValuesChanged(ValuesChangedEventArgs.Default);
		}

		/// <summary>Ends editing and mouse actions and drops the undo history.</summary>
		void ShutDown()
		{
			EndInplaceEditing(false);
			EndTrackSelection(true);
			undoQueue.Clear();
		}
	}
}
