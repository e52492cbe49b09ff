/*
 * Helpers for the report designer. They split a combined field alignment into horizontal and
 * vertical parts and join them again, convert between twips and DIPs, make unique names for fields
 * and other named items, decide whether a section uses free layout, draw one side of a rectangle
 * and pick a mouse cursor for a drag action. MergeFieldAlign looks up the parts of both alignments
 * in _alignHorz and _alignVert and rebuilds the result through _mapHV. The three lookup tables are
 * static, built once and only read, so no call order is needed.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using C1.Util.DX;
using DSize = C1.Util.DX.SizeF;
using C1.Util.DX.Direct2D;
using C1.Win.C1Document;

namespace C1.Win.FlexReport.FlexDesigner
{
	/// <summary>
	/// Common routines used Designer
	/// </summary>
	public static class DesignerUtil
	{
		/// <summary>
		/// Horizontal part of each combined alignment: General stays General and the three Just
		/// values give Justify. Looking up a value missing from this table throws
		/// KeyNotFoundException.
		/// </summary>
		private static readonly Dictionary<FieldAlignEnum, TextAlignHorz> _alignHorz =
			new Dictionary<FieldAlignEnum, TextAlignHorz>
                {
                    { FieldAlignEnum.General, TextAlignHorz.General },
                    { FieldAlignEnum.LeftTop, TextAlignHorz.Left },
                    { FieldAlignEnum.CenterTop, TextAlignHorz.Center },
                    { FieldAlignEnum.RightTop, TextAlignHorz.Right },
                    { FieldAlignEnum.LeftMiddle, TextAlignHorz.Left },
                    { FieldAlignEnum.CenterMiddle, TextAlignHorz.Center },
                    { FieldAlignEnum.RightMiddle, TextAlignHorz.Right },
                    { FieldAlignEnum.LeftBottom, TextAlignHorz.Left },
                    { FieldAlignEnum.CenterBottom, TextAlignHorz.Center },
                    { FieldAlignEnum.RightBottom, TextAlignHorz.Right },
                    { FieldAlignEnum.JustTop, TextAlignHorz.Justify },
                    { FieldAlignEnum.JustMiddle, TextAlignHorz.Justify },
                    { FieldAlignEnum.JustBottom, TextAlignHorz.Justify },
                };

		/// <summary>
		/// Vertical part of each combined alignment. General counts as Top, so General goes to
		/// (General, Top) here and back to General through _mapHV.
		/// </summary>
		private static readonly Dictionary<FieldAlignEnum, TextAlignVert> _alignVert =
			new Dictionary<FieldAlignEnum, TextAlignVert>
                {
                    { FieldAlignEnum.General, TextAlignVert.Top },
                    { FieldAlignEnum.LeftTop, TextAlignVert.Top },
                    { FieldAlignEnum.CenterTop, TextAlignVert.Top },
                    { FieldAlignEnum.RightTop, TextAlignVert.Top },
                    { FieldAlignEnum.LeftMiddle, TextAlignVert.Middle },
                    { FieldAlignEnum.CenterMiddle, TextAlignVert.Middle },
                    { FieldAlignEnum.RightMiddle, TextAlignVert.Middle },
                    { FieldAlignEnum.LeftBottom, TextAlignVert.Bottom },
                    { FieldAlignEnum.CenterBottom, TextAlignVert.Bottom },
                    { FieldAlignEnum.RightBottom, TextAlignVert.Bottom },
                    { FieldAlignEnum.JustTop, TextAlignVert.Top },
                    { FieldAlignEnum.JustMiddle, TextAlignVert.Middle },
                    { FieldAlignEnum.JustBottom, TextAlignVert.Bottom },
                };

		/// <summary>
		/// Inverse of the two tables above, indexed horizontal first, then vertical. Under General
		/// every vertical value gives General, so a General alignment has no vertical part that a
		/// merge can change.
		/// </summary>
		private static readonly Dictionary<TextAlignHorz, Dictionary<TextAlignVert, FieldAlignEnum>> _mapHV =
			new Dictionary<TextAlignHorz,Dictionary<TextAlignVert,FieldAlignEnum>>
		        {
		            {TextAlignHorz.General, new Dictionary<TextAlignVert, FieldAlignEnum>
                                                    {
                                                        {TextAlignVert.Top, FieldAlignEnum.General},
                                                        {TextAlignVert.Middle, FieldAlignEnum.General},
                                                        {TextAlignVert.Bottom, FieldAlignEnum.General}
                                                    }},
		            {TextAlignHorz.Left, new Dictionary<TextAlignVert, FieldAlignEnum>
                                                    {
                                                        {TextAlignVert.Top, FieldAlignEnum.LeftTop},
                                                        {TextAlignVert.Middle, FieldAlignEnum.LeftMiddle},
                                                        {TextAlignVert.Bottom, FieldAlignEnum.LeftBottom}
                                                    }},
		            {TextAlignHorz.Center, new Dictionary<TextAlignVert, FieldAlignEnum>
                                                    {
                                                        {TextAlignVert.Top, FieldAlignEnum.CenterTop},
                                                        {TextAlignVert.Middle, FieldAlignEnum.CenterMiddle},
                                                        {TextAlignVert.Bottom, FieldAlignEnum.CenterBottom}
                                                    }},
		            {TextAlignHorz.Right, new Dictionary<TextAlignVert, FieldAlignEnum>
                                                    {
                                                        {TextAlignVert.Top, FieldAlignEnum.RightTop},
                                                        {TextAlignVert.Middle, FieldAlignEnum.RightMiddle},
                                                        {TextAlignVert.Bottom, FieldAlignEnum.RightBottom}
                                                    }},
		            {TextAlignHorz.Justify, new Dictionary<TextAlignVert, FieldAlignEnum>
                                                    {
                                                        {TextAlignVert.Top, FieldAlignEnum.JustTop},
                                                        {TextAlignVert.Middle, FieldAlignEnum.JustMiddle},
                                                        {TextAlignVert.Bottom, FieldAlignEnum.JustBottom}
                                                    }},
		        };

		/// <summary>
		/// Merge aligment for field
		/// </summary>
		/// <param name="target">Aligment to merge</param>
		/// <param name="align">New aligment</param>
		/// <param name="horizontal">True, then merge horizontal</param>
		/// <param name="vertical">True, then merge vertical</param>
		/// <returns>Merged aligment</returns>
		public static FieldAlignEnum MergeFieldAlign(FieldAlignEnum target, FieldAlignEnum align, bool horizontal, bool vertical)
		{
			// With both flags set, align replaces target completely.
			if(horizontal && vertical)
				return align;
			// Takes the horizontal part from align and keeps the vertical part of target. For
			// example, target LeftBottom and align CenterTop give Center and Bottom, which is
			// CenterBottom.
			if (horizontal)
				return _mapHV[_alignHorz[align]][_alignVert[target]];
			// Takes the vertical part from align and keeps the horizontal part of target. For
			// example, target RightTop and align LeftMiddle give RightMiddle. If target is General
			// the result stays General whatever align is.
			if(vertical)
				return _mapHV[_alignHorz[target]][_alignVert[align]];
			// With neither flag set, target comes back unchanged.
			return target;
		}

		/// <summary>
		/// Horizontal aligment used in designer
		/// </summary>
		public enum TextAlignHorz
		{ 
			/// <summary>
			/// Default aligment, aligns text by type
			/// </summary>
			General,
			/// <summary>
			/// Left aligment
			/// </summary>
			Left,
			/// <summary>
			/// Center aligment
			/// </summary>
			Center,
			/// <summary>
			/// Right aligment
			/// </summary>
			Right,
			/// <summary>
			/// Text justified
			/// </summary>
			Justify
		};

		/// <summary>
		/// Vertical aligment used in designer
		/// </summary>
		public enum TextAlignVert
		{ 
			/// <summary>
			/// Top aligment
			/// </summary>
			Top,
			/// <summary>
			/// Middle aligment
			/// </summary>
			Middle,
			/// <summary>
			/// Bottom aligment
			/// </summary>
			Bottom
		};

		/// <summary>
		/// Get horizonal aligment by field aligment
		/// </summary>
		/// <param name="align">Field aligment</param>
		/// <returns>Horizontal aligment</returns>
		public static TextAlignHorz GetHorzAlign(FieldAlignEnum align)
		{
			// Throws KeyNotFoundException for a value that has no entry in the table.
			return _alignHorz[align];
		}

		/// <summary>
		/// Get vertical aligment by field aligment
		/// </summary>
		/// <param name="align">Field aligment</param>
		/// <returns>Vertical aligment</returns>
		public static TextAlignVert GetVertAlign(FieldAlignEnum align)
		{
			// Same lookup as GetHorzAlign, against the vertical table. General gives Top.
			return _alignVert[align];
		}

		#region Measurement
		/// <summary>
		/// Convert DIPs to twips
		/// </summary>
		/// <param name="dip">Value in dip</param>
		/// <returns>Value in twips</returns>
		public static double DipsToTwips(float dip)
		{
			// There are 1440 twips and 96 DIPs per inch, so the factor is 15. For example, 10.5
			// DIPs gives 157.5, which Math.Round rounds to even, giving 158 twips.
			return Math.Round(dip * 1440f / 96f);
		}

		/// <summary>
		/// Convert twips to DIPs
		/// </summary>
		/// <param name="twip">Value in twips</param>
		/// <returns>Value in DIPs</returns>
		public static float TwipsToDips(double twip)
		{
			// No rounding here, so 158 twips comes back as about 10.533 DIPs. A round trip through
			// DipsToTwips can move a value by up to half a twip.
			return (float)(twip * 96d / 1440d);
		}

		#endregion

		#region Name for field and section

		/// <summary>
		/// Make unique name for object in collection
		/// </summary>
		/// <typeparam name="TItem">Object type. Must be an instance of <see cref="StrongNamedReportObject"/>.</typeparam>
		/// <param name="list">Collection for looking at</param>
		/// <returns>Unique name</returns>
		public static string MakeUniqueName<TItem>(ReportObjectNamedList<TItem> list)
			where TItem: StrongNamedReportObject
		{
			// The list itself builds the name. This overload adds nothing beyond the type
			// constraint.
			return list.GetUniqueName();
		}

		/// <summary>
		/// Create unique name
		/// </summary>
		/// <typeparam name="TItem">Object type. Must be an instance of <see cref="C1Document.INamedObject"/>, <see cref="C1Document.IOwnedObject"/> and <see cref="C1Document.ICloneableObject"/>.</typeparam>
		/// <param name="list">Group list</param>
		/// <param name="baseName">Base name</param>
		/// <returns>Unique name</returns>
		public static string MakeUniqueName<TItem>(NamedCollection<TItem> list, string baseName)
			where TItem: INamedObject, IOwnedObject, ICloneableObject
		{
			// A null baseName joins as an empty string, so the candidates are then bare digits
			// such as "0".
			var format = baseName + "{0}";

			// Numbering starts at 0, so with baseName "Group" the first candidate is "Group0". The
			// exception below is reached only if every index up to int.MaxValue is taken.
			for(var index = 0; index < int.MaxValue; index++)
			{
				var name = string.Format(format, index);

				// The first name for which FindByName returns null is used.
				if(list.FindByName(name) == null)
					return name;
			}

			throw new InvalidOperationException(Strings.Exception_MakeUniqueFieldName);
		}

		/// <summary>
		/// Create unique name for new field
		/// </summary>
		/// <param name="report">Report</param>
		/// <param name="baseName">Base name</param>
		/// <param name="checkBase">If True, then base name will be checked</param>
		/// <returns>Unique name</returns>
		public static string MakeUniqueFieldName(C1FlexReport report, string baseName, bool checkBase)
		{
			// Only the report's Fields collection is searched, so names used by other kinds of
			// objects are not considered.
			C1.Win.FlexReport.FieldCollection fields = report.Fields;

			// With checkBase set, a free baseName is returned as it is, with no number added.
			if (checkBase && fields.FindByName(baseName) == null)
				return baseName;

			// Trailing digits are stripped so that numbering restarts from the plain stem. For
			// example, "Field12" becomes "Field" and the candidates are "Field1", "Field2" and so
			// on, not "Field121". A name made only of digits leaves an empty stem.
			baseName = baseName == null ? null : baseName.TrimEnd(new char[] { '0', '1', '2', '3', '4', '5', '6', '7', '8', '9' });
			string format = baseName + "{0}";
			// Unlike the NamedCollection overload, numbering here starts at 1.
			for (int i = 1; i < int.MaxValue; i++)
			{
				string name = string.Format(format, i);
				if (fields.FindByName(name) == null)
					return name;
			}

			throw new InvalidOperationException(Strings.Exception_MakeUniqueFieldName);
		}

		#endregion

		/// <summary>
		/// Report and page headers and footers always count as free layout. Every other section is
		/// free layout only when it does not use column layout.
		/// </summary>
		internal static bool IsFreeLayoutSection(Section section)
		{
			switch (section.Type)
			{
				case SectionTypeEnum.Header:
				case SectionTypeEnum.Footer:
				case SectionTypeEnum.PageHeader:
				case SectionTypeEnum.PageFooter:
					return true;
			}
			return !section.UseColumnLayout;
		}

		/// <summary>
		/// Extension method that strokes one edge of recLines with the given brush, using size as
		/// the line width.
		/// </summary>
		internal static void DrawRectSide(this DeviceContext cnt, ref RectF recLines, EdgeSide place, SolidColorBrush br, float size = 1)
		{
			Point2F start, end;

			switch (place)
			{
				// The left and top edges both start at the rectangle's top-left Location. The
				// right and bottom edges start at the top-right and bottom-left corners.
				case EdgeSide.Left:
					start = recLines.Location;
					end = new Point2F(recLines.Left, recLines.Bottom);
					break;
				case EdgeSide.Top:
					start = recLines.Location;
					end = new Point2F(recLines.Right, recLines.Top);
					break;
				case EdgeSide.Right:
					start = new Point2F(recLines.Right, recLines.Top);
					end = new Point2F(recLines.Right, recLines.Bottom);
					break;
				case EdgeSide.Bottom:
					start = new Point2F(recLines.Left, recLines.Bottom);
					end = new Point2F(recLines.Right, recLines.Bottom);
					break;
				// An EdgeSide value other than the four sides draws a zero-length line at
				// Point2F.Empty instead of throwing.
				default:
					start = end = Point2F.Empty;
					break;
			}

			cnt.DrawLine(start, end, br, size);
		}

		/// <summary>
		/// The cursor arrow runs along the direction of the drag. The top-left and bottom-right
		/// corners share SizeNWSE, the other two corners share SizeNESW, edges get SizeNS or SizeWE
		/// and Move gets SizeAll.
		/// </summary>
		internal static Cursor GetCursorForAction(MouseMoveAction action)
		{
			switch (action)
			{
				case MouseMoveAction.None:
					return Cursors.Default;
				case MouseMoveAction.ResizeTopLeft:
					return Cursors.SizeNWSE;
				case MouseMoveAction.ResizeTop:
					return Cursors.SizeNS;
				case MouseMoveAction.ResizeTopRight:
					return Cursors.SizeNESW;
				case MouseMoveAction.ResizeRight:
					return Cursors.SizeWE;
				case MouseMoveAction.ResizeBottomRight:
					return Cursors.SizeNWSE;
				case MouseMoveAction.ResizeBottom:
					return Cursors.SizeNS;
				case MouseMoveAction.ResizeBottomLeft:
					return Cursors.SizeNESW;
				case MouseMoveAction.ResizeLeft:
					return Cursors.SizeWE;
				case MouseMoveAction.Move:
					return Cursors.SizeAll;
				// Any action not listed, like None, falls back to the default arrow.
				default:
					return Cursors.Default;
			}
		}
	}
}
