/*
 * Hosts an in-place rich-text editor over a paragraph field in the report designer, where plain
 * runs and expression items share one RichTextBox. ShowInPlaceEditor loads the field's content
 * through SetParagraphField. Each expression becomes a bracketed cell whose hidden part holds the
 * marker, a length and the item's serialized data. EndInPlaceEditing turns the text back into
 * content with ConvertFromRtfText when the RTF differs from the snapshot taken at the start.
 * GetExpressionCell locates cells in the control text, and OnSelectionChanged, ExtendSelection and
 * the raw mouse messages in WndProc widen selections so a cell is taken whole or not at all. A
 * selection that is exactly one cell is bound to a BoundParagraph, and _canNotifySelectionChanged
 * is raised around programmatic selection changes so OnSelectionChanged leaves them alone.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using d = System.Drawing;
using Point2F = C1.Util.DX.Point2F;
using Win32 = C1.Util.Win.Win32;
using CHARFORMAT2 = C1.Util.Win.Win32.CHARFORMAT2;
using C1Brush = C1.Win.C1Document.C1Brush;
using C1SolidBrush = C1.Win.C1Document.C1SolidBrush;
using C1Colors = C1.Win.Interop.C1Colors;

/// <summary>
/// Stays hidden until ShowInPlaceEditor places it over a field; the owner designer holds it as a
/// child control.
/// </summary>
internal class ParagraphEditor : RichTextBox
{
	/// <summary>
	/// Strips every hidden cell payload from plain text and reports whether any was found. For each
	/// marker, the digits up to the next comma give a count. The marker, the digits, the comma and
	/// that many following characters are removed. Example: "{" + marker + "5,abcdeX+1}" becomes
	/// "{X+1}". If no comma follows a marker, Substring or int.Parse throws, and ResetClipboard
	/// catches it.
	/// </summary>
	private bool ClearRtfExpression(ref string value)
	{
		if (string.IsNullOrEmpty(value))
			return false;
		// Holds the same characters as ExpressionMarker, so this search finds the same cells that
		// ConvertToRtf writes.
		const string Ex = @"FC2CD2495D204E85A1C5AB810EF1BEFF";
		bool result = false;
		while (true)
		{
			int n = value.IndexOf(Ex);
			if (n < 0) break;
			int pos = n;
			n += Ex.Length;
			int n0 = n;
			n = value.IndexOf(',', n);
			int n1 = int.Parse(value.Substring(n0, n - n0));
			// n is now the comma index, so n - pos + 1 covers the marker through the comma, and n1
			// more removes the payload.
			value = value.Remove(pos, n + n1 + 1 - pos);
			result = true;
		}
		return result;
	}

	/// <summary>
	/// Runs after Copy or Cut. The plain-text formats on the clipboard carry the hidden payloads,
	/// so they are replaced with the stripped text. The RTF is put back unchanged, so a paste into
	/// this editor restores whole cells. When nothing was stripped, the clipboard is not touched.
	/// Any exception, including a busy clipboard, is swallowed and leaves the clipboard as Copy or
	/// Cut set it.
	/// </summary>
	private void ResetClipboard()
	{
		try
		{
			string newText = Clipboard.GetText();
			if (ClearRtfExpression(ref newText))
			{
				string rtf = Clipboard.GetText(TextDataFormat.Rtf);
				DataObject dataObject = new DataObject();
				dataObject.SetText(newText, TextDataFormat.Text);
				dataObject.SetText(newText, TextDataFormat.UnicodeText);
				dataObject.SetText(rtf, TextDataFormat.Rtf);
				// Passing true keeps the data on the clipboard after the application exits.
				Clipboard.SetDataObject(dataObject, true);
			}
		}
		catch
		{ }
	}
	
	/// <summary>
	/// Visible brackets that delimit a cell in the control text; ConvertToRtf escapes them so they
	/// appear as literal characters.
	/// </summary>
	internal const string OpenBrace = @"{";
	internal const string CloseBrace = @"}";
	/// <summary>
	/// RTF control word that turns on hidden text; ConvertToRtf closes its group before the visible
	/// expression, which ends the hidden run.
	/// </summary>
	private const string KeyStartFlag = @"\v ";
	private const string KeyEndFlag = @"\v0 ";
	/// <summary>
	/// Tags the start of a cell's hidden payload; the decimal payload length, a comma and the
	/// serialized item follow it.
	/// </summary>
	internal const string ExpressionMarker = @"FC2CD2495D204E85A1C5AB810EF1BEFF";
	
	/// <summary>
	/// Paragraph item bound to the cell that is currently selected as a whole;
	/// OnDataPropertyChanged rewrites that cell in the control when the item's data changes.
	/// </summary>
	private class BoundParagraph : ParagraphText
	{
		/// <summary>
		/// Set to null when the cell is unselected, which stops a stale item from writing back.
		/// </summary>
		public ParagraphEditor Editor;

		/// <summary>
		/// Where the cell sat in the control text when it was bound, plus its serialized payload.
		/// </summary>
		public ExpressionSpan Span;
		
		/// <summary>
		/// Writes only if the control selection still covers exactly the bound span, since the new
		/// RTF replaces whatever is selected. After the replacement, the cell is looked up again at
		/// start + 1, the first position after the new opening bracket, because a new payload can
		/// change the cell's length.
		/// </summary>
		public override void OnDataPropertyChanged ()
		{
			if (Editor == null) return ;
			int start = Editor.SelectionStart;
			int len = Editor.SelectionLength;

			if (start != Span.Start || len != Span.Length)
				return ;
			string value;
			int bk;
			Editor.ConvertToRtf(this, out value, out bk);
			// Raising the counter makes OnSelectionChanged ignore the selection changes that
			// SetSelectedRtf and Select cause below.
			Editor._canNotifySelectionChanged++;
			Editor.SetSelectedRtf(value);
			ExpressionSpan cell = Editor.GetExpressionCell(Editor.Text, start + 1);
			// No cell at the old start means the rewrite did not produce one; the caret collapses
			// there and the binding is dropped once the counter is back down.
			if (cell.IsEmpty)	Editor.Select(Span.Start, 0);
			else
			{
				Span = cell;
				Editor.Select(Span.Start, Span.Length);
			}
			Editor._canNotifySelectionChanged--;
			if (cell.IsEmpty) Editor.SetSelectedCell(ExpressionSpan.Empty);
		}
	}

	/// <summary>
	/// Location of one cell in the control text. Text is the serialized payload read after the
	/// comma, not the visible expression. Start points at the opening bracket, and Length runs
	/// through the closing bracket.
	/// </summary>
	private struct ExpressionSpan
	{
		/// <summary>
		/// A null Text is what marks the empty span; Start and Length carry no meaning then.
		/// </summary>
		public static readonly ExpressionSpan Empty = new ExpressionSpan() { Text = null };
		
		public string Text;
		public int Start;
		public int Length;
		
		public bool IsEmpty { get { return Text == null; } }
	}
#region fields
	private C1FlexReportDesigner _owner;
	/// <summary>
	/// Layout item of the field being edited. ConvertToRtf uses its report to format literal
	/// values, and EndInPlaceEditing reads its designer to find the target field.
	/// </summary>
	private FieldLayoutItem _curEditableProxy;
	/// <summary>
	/// True from ShowInPlaceEditor until editing ends; exposed as IsEditing.
	/// </summary>
	private bool _inplaceEditing;
	/// <summary>
	/// Makes EndInPlaceEditing act once per session, because it can be reached again through
	/// OnLostFocus when it moves focus to the owner.
	/// </summary>
	private bool _editEnded;
	/// <summary>
	/// RTF taken right after loading; EndInPlaceEditing writes back only when the RTF differs from
	/// it.
	/// </summary>
	private string _saveRtf;
	/// <summary>
	/// Anchor of a mouse or shift selection; ExtendSelection measures from here.
	/// </summary>
	private int _dragSelPos;
	/// <summary>
	/// Start of the last selection after cell snapping. OnSelectionChanged compares a new selection
	/// against this and _curSelCellEnd to see which end moved.
	/// </summary>
	private int _curSelCellStart;
	private int _curSelCellEnd;
	/// <summary>
	/// Nesting counter; while it is nonzero, OnSelectionChanged returns at once. Every increment
	/// must be matched by a decrement, or snapping stops for good.
	/// </summary>
	private int _canNotifySelectionChanged;
	/// <summary>
	/// True from left button down until button up; mouse moves extend the selection only while it
	/// is set.
	/// </summary>
	private bool _dragSelFlag;
	/// <summary>
	/// Last character index a drag extended to, so repeated moves over the same character do
	/// nothing.
	/// </summary>
	private int _lastDragSelPos;
	/// <summary>
	/// Bound item when the selection is exactly one cell, otherwise null; exposed as CurrentItem.
	/// </summary>
	private BoundParagraph _selectedObject;
	public event EventHandler ParagraphSelectionChanged;
#endregion

#region ctor
	public ParagraphEditor(C1FlexReportDesigner owner)
	{
		_owner = owner;
		this.Visible = false;
		// Keeps the selection drawn while the control does not have focus.
		this.HideSelection = false;
		_owner.Controls.Add(this);
		BorderStyle = BorderStyle.None;
	}
#endregion

	/// <summary>
	/// Binds or unbinds the selected cell and raises ParagraphSelectionChanged. Unbinding when
	/// nothing is bound, or rebinding the span already bound, returns early without an event.
	/// </summary>
	private void SetSelectedCell(ExpressionSpan cell)
	{
		if (cell.IsEmpty)
		{
			if (_selectedObject == null)
				return;
			_selectedObject.Editor = null;
			_selectedObject = null;
		}
		else
		{
			if (_selectedObject != null && _selectedObject.Span.Start == cell.Start && _selectedObject.Span.Length == cell.Length)
				return;
			// The new item is parsed from the cell payload, the same text ConvertToRtf wrote with
			// WriteDataToString.
			BoundParagraph pg = new BoundParagraph();
			pg.ReadFromString(cell.Text);
			pg.Editor = this;
			pg.Span = cell;
			// The previous item is detached so it stops writing into the control.
			if (_selectedObject != null)
				_selectedObject.Editor = null;
			_selectedObject = pg;
		}
		RaiseSelectedObjectChanged();
	}

	private void SetSelectedRtf(string value)
	{
		SelectedRtf = value;
	}

	/// <summary>
	/// Escapes backslash and braces so they come out as literal characters in RTF; used only for
	/// the visible brackets.
	/// </summary>
	private string EscapeRtf(string value)
	{
		return value.Replace("\\", "\\\\").Replace("{", "\\{").Replace("}", "\\}");
	}

	private string ValueToRtfString(string value)
	{
		if (string.IsNullOrEmpty(value))
			return string.Empty;
		StringBuilder sb = new StringBuilder(value.Length);
		foreach (char c in value)
		{
			if (c == '\\' || c == '{' || c == '}')
				sb.Append("\\" + c.ToString());
			else if (c <= 127 && c >= ' ')
				sb.Append(c);
			else
				sb.Append("\\u" + Convert.ToUInt32(c).ToString() + "?");
		}
		return sb.ToString();
	}

	/// <summary>
	/// Builds a complete RTF document for one item. For an expression, the visible result is "{",
	/// the expression text and "}". A hidden group between the opening bracket and the expression
	/// holds the marker, the payload length, a comma and the WriteDataToString payload. bkLen adds
	/// up the characters this occupies in the control text. For a literal item, it is the formatted
	/// value's length.
	/// </summary>
	private void ConvertToRtf(ParagraphText pg, out string result, out int bkLen)
	{
		bkLen = 0;
		StringBuilder sb = new StringBuilder();
		sb.Append(@"{\rtf1 ");
		if (pg.Text.IsExpression)
		{
			string ex = pg.WriteDataToString();
			// Line breaks are normalized before the length is taken, so the stored count matches
			// the payload as it is written.
			ex = ex.Replace("\r\n", "\n");
			bkLen += OpenBrace.Length;
			sb.Append(EscapeRtf(OpenBrace));
			sb.Append("{" + KeyStartFlag);
			bkLen = bkLen + ExpressionMarker.Length;
			sb.Append(ExpressionMarker);
			// Example: a 40-character payload writes "40," after the marker, and GetExpressionCell
			// later reads exactly 40 characters after the comma.
			string bkLenStr = ex.Length.ToString();
			bkLen += bkLenStr.Length;
			sb.Append(bkLenStr);
			bkLen++;
			sb.Append(",");
			bkLen += ex.Length;
			sb.Append(ValueToRtfString(ex));
			sb.Append("}");
			ex = pg.Text.Expression;
			ex = ex.Replace("\r\n", "\n");
			bkLen += ex.Length;
			sb.Append(ValueToRtfString(ex));
			bkLen += CloseBrace.Length;
			sb.Append(EscapeRtf(CloseBrace));
		}
		else
		{
			// Literal values are formatted through the edited field's report, so this path needs
			// _curEditableProxy to be set.
			string value = _curEditableProxy.Designer.Field.ParentReport.ValueToString(pg.Text.Value);
			value = value.Replace("\r\n", "\n");
			bkLen += value.Length;
			sb.Append(ValueToRtfString(value));
		}
		sb.Append("}"); // end rtf
		result = sb.ToString();
	}

	/// <summary>
	/// Only a solid brush has a single color; any other brush is treated as Transparent.
	/// </summary>
	private Color GetBrushColor(C1Brush brush)
	{
		if (brush is C1SolidBrush)
			return ((C1SolidBrush)brush).Color;
		return d.Color.Transparent;
	}

	/// <summary>
	/// Reads the current selection's format into the struct with EM_GETCHARFORMAT after setting
	/// cbSize. On return, dwMask keeps only the attributes that are uniform across the selection,
	/// which is how the getters below report mixed values as null.
	/// </summary>
	private void SendMessageSetCharFormat2(ref CHARFORMAT2 charFomat)
	{
		charFomat.cbSize = Marshal.SizeOf(typeof(CHARFORMAT2));
		Win32.SendMessageSetCharFormat2(Handle, EM_GETCHARFORMAT, SCF_SELECTION, ref charFomat);
	}

	/// <summary>
	/// Applies to the current selection only the attributes flagged in dwMask; the rest stay as
	/// they are.
	/// </summary>
	private void SendMessageSetCharFormat(ref CHARFORMAT2 charFomat)
	{
		charFomat.cbSize = Marshal.SizeOf(typeof(CHARFORMAT2));
		Win32.SendMessageSetCharFormat2(Handle, EM_SETCHARFORMAT, SCF_SELECTION, ref charFomat);
	}
	
	/// <summary>
	/// Selects by raw character positions; SelectCursor(0, -1) passes an end of -1, which selects
	/// all text.
	/// </summary>
	private void SelectCursor(int start, int len)
	{
		Win32.SendMessage(Handle, EM_SETSEL, (IntPtr)start, (IntPtr)(start + len));
	}
	/// <summary>
	/// Selects from start to the end of the text; SelectToEnd(-1) passes -1 as the start, which
	/// removes the selection.
	/// </summary>
	private void SelectToEnd(int start)
	{
		Win32.SendMessage(Handle, EM_SETSEL, (IntPtr)start, (IntPtr)(-1));
	}

	/// <summary>
	/// One point is 20 twips: 10 points gives round(10 / 72 * 1440) = 200.
	/// </summary>
	private int ToTwips(float points)
	{
		return (int)Math.Round((points / 72d) * 1440d);
	}
	/// <summary>
	/// Inverse of ToTwips without rounding: 200 twips gives 10 points.
	/// </summary>
	private float ToPoints(int twips)
	{
		return twips / 1440f * 72f;
	}
	#region 编辑器控制

	/// <summary>
	/// Fills the control from a field's content. Each item is inserted at the caret, and the run
	/// from where it began to the end of the text gets its own font, style, colors and charset. The
	/// selection is then dropped so the next item goes after it. A null field leaves the control
	/// empty with tracking reset.
	/// </summary>
	private void SetParagraphField(ParagraphField pgField)
	{
		Clear();
		_dragSelPos = 0;
		_curSelCellStart = 0;
		_curSelCellEnd = 0;
		_dragSelFlag = false;
		if (pgField == null)
			return;
		// Keeps the many selection changes below from being snapped or bound as user selections.
		_canNotifySelectionChanged++;
		d.Font f = new d.Font(pgField.Font.Name, pgField.Font.Size, pgField.Font.Font.Style);
		Font = f;
		ForeColor = pgField.ForeColor;
		DesignSourceItem.ApplyDesignerColors(pgField, pgField.ForeColor, this);
		
		foreach (ParagraphText pg in pgField.Content)
		{
			int start = SelectionStart;
			if (pg.Text.IsExpression)
			{
				string value;
				int bkLen;
				ConvertToRtf(pg, out value, out bkLen);
				SetSelectedRtf(value);
			}
			else
			{
				string value = pgField.ParentReport.ValueToString(pg.Text.Value);
				SelectedText = value;
			}
			SelectToEnd(start);
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			charFormat.cbSize = Marshal.SizeOf(typeof(CHARFORMAT2));
			// Every attribute bit is in the mask, so an effect left out of dwEffects, such as
			// bold, is cleared rather than inherited from the previous run.
			charFormat.dwMask = CFM_BOLD | CFM_ITALIC | CFM_STRIKEOUT | CFM_UNDERLINE | CFM_SIZE | CFM_COLOR | CFM_FACE | CFM_CHARSET | CFM_BACKCOLOR;
			charFormat.dwEffects = 0;
			d.Font font = pg.Font.Font;
			if (font.Bold)
				charFormat.dwEffects |= CFE_BOLD;
			if (font.Italic)
				charFormat.dwEffects |= CFE_ITALIC;
			if (font.Underline)
				charFormat.dwEffects |= CFE_UNDERLINE;
			if (font.Strikeout)
				charFormat.dwEffects |= CFE_STRIKEOUT;
			charFormat.yHeight = ToTwips(font.Size);
			charFormat.szFaceName = font.Name;
			charFormat.crTextColor = (uint)ColorTranslator.ToOle(pg.ForeColor);
			charFormat.bCharSet = (byte)font.GdiCharSet;
			// An invisible or non-solid background is written as automatic back color instead of a
			// color value.
			Color b = GetBrushColor(pg.Background);
			if (C1Colors.IsVisible(b))
			{
				charFormat.crBackColor = ColorTranslator.ToOle(b);
			}
			else
			{
				charFormat.dwEffects |= CFE_AUTOBACKCOLOR;
			}
			Win32.SendMessageSetCharFormat2(Handle, EM_SETCHARFORMAT, SCF_SELECTION, ref charFormat);
			SelectToEnd(-1);
		}
		// Leaves the caret at the start of the text.
		SelectCursor(0, 0);
		_canNotifySelectionChanged--;
	}

	/// <summary>
	/// Win32 message ids and CHARFORMAT2 bits. A CFM_ bit in dwMask marks an attribute as valid,
	/// and the matching CFE_ bit or struct field carries its value.
	/// </summary>
	private const uint EM_GETCHARFORMAT = 1082;
	private const uint EM_SETCHARFORMAT = 1092;
	private const int EM_SETSEL = 177;
	private const int WM_SETREDRAW = 11;
	private const int WM_MOUSEMOVE = 512;
	private const int WM_LBUTTONDOWN = 513;
	private const int WM_LBUTTONUP = 514;
	private const int MK_SHIFT = 4;
	private const uint SCF_SELECTION = 1;
	private const uint CFM_BOLD = 0x00000001;
	private const uint CFE_BOLD = 0x00000001;
	private const uint CFM_ITALIC = 0x00000002;
	private const uint CFE_ITALIC = 0x00000002;
	private const uint CFM_UNDERLINE = 0x00000004;
	private const uint CFE_UNDERLINE = 0x00000004;
	private const uint CFM_STRIKEOUT = 0x00000008;
	private const uint CFE_STRIKEOUT = 0x00000008;
	private const uint CFM_SIZE = 0x80000000;
	private const uint CFM_COLOR = 0x40000000;
	private const uint CFE_AUTOCOLOR = 0x40000000;
	private const uint CFM_FACE = 0x20000000;
	private const uint CFM_CHARSET = 0x08000000;
	private const uint CFM_BACKCOLOR = 0x04000000;
	private const uint CFE_AUTOBACKCOLOR = 0x04000000;

	/// <summary>
	/// Decides whether two formats read from the control belong to the same run. It compares mask
	/// and value for bold, italic, strikeout, underline, size, text color, back color and face
	/// name. The charset is not compared.
	/// </summary>
	private bool CompareFormat(ref CHARFORMAT2 f1, ref CHARFORMAT2 f2)
	{
		if ((f1.dwMask & CFM_BOLD) != (f2.dwMask & CFM_BOLD))
			return false;
		if ((f1.dwEffects & CFE_BOLD) != (f2.dwEffects & CFE_BOLD))
			return false;
		if ((f1.dwMask & CFM_ITALIC) != (f2.dwMask & CFM_ITALIC))
			return false;
		if ((f1.dwEffects & CFE_ITALIC) != (f2.dwEffects & CFE_ITALIC))
			return false;
		if ((f1.dwMask & CFM_STRIKEOUT) != (f2.dwMask & CFM_STRIKEOUT))
			return false;
		if ((f1.dwEffects & CFE_STRIKEOUT) != (f2.dwEffects & CFE_STRIKEOUT))
			return false;
		if ((f1.dwMask & CFM_UNDERLINE) != (f2.dwMask & CFM_UNDERLINE))
			return false;
		if ((f1.dwEffects & CFE_UNDERLINE) != (f2.dwEffects & CFE_UNDERLINE))
			return false;
		if ((f1.dwMask & CFM_SIZE) != (f2.dwMask & CFM_SIZE))
			return false;
		if (f1.yHeight != f2.yHeight)
			return false;
		if ((f1.dwMask & CFM_COLOR) != (f2.dwMask & CFM_COLOR))
			return false;
		if (f1.crTextColor != f2.crTextColor)
			return false;
		if ((f1.dwMask & CFM_BACKCOLOR) != (f2.dwMask & CFM_BACKCOLOR))
			return false;
		if ((f1.dwEffects & CFE_AUTOBACKCOLOR) != (f2.dwEffects & CFE_AUTOBACKCOLOR))
			return false;
		// The back color value counts only when f1 does not use automatic back color.
		if ((f1.dwEffects & CFE_AUTOBACKCOLOR) == 0 && (f1.crBackColor != f2.crBackColor))
			return false;
		if ((f1.dwMask & CFM_FACE) != (f2.dwMask & CFM_FACE))
			return false;
		if (f1.szFaceName != f2.szFaceName)
			return false;
		return true;
	}

	/// <summary>
	/// Converts a format read from the control into the item's font and colors, relative to the
	/// field defaults. Attributes whose mask bit is clear keep the default. Example: with a field
	/// font of Arial 10 regular, a run read as bold at 200 twips becomes a new Arial 10 Bold font.
	/// </summary>
	private void ApplyCharFormat(ParagraphText pg, d.Font defaultFont, Color defaultFore, Color defaultBack, ref CHARFORMAT2 charFormat)
	{
		d.FontStyle style = defaultFont.Style;
		float size = defaultFont.Size;
		string name = defaultFont.Name;

		if ((charFormat.dwMask & CFM_BOLD) != 0)
		{
			if ((charFormat.dwEffects & CFE_BOLD) != 0)
				style |= d.FontStyle.Bold;
			else
				style &= ~d.FontStyle.Bold;
		}
		if ((charFormat.dwMask & CFM_ITALIC) != 0)
		{
			if ((charFormat.dwEffects & CFE_ITALIC) != 0)
				style |= d.FontStyle.Italic;
			else
				style &= ~d.FontStyle.Italic;
		}
		if ((charFormat.dwMask & CFM_STRIKEOUT) != 0)
		{
			if ((charFormat.dwEffects & CFE_STRIKEOUT) != 0)
				style |= d.FontStyle.Strikeout;
			else
				style &= ~d.FontStyle.Strikeout;
		}
		if ((charFormat.dwMask & CFM_UNDERLINE) != 0)
		{
			if ((charFormat.dwEffects & CFE_UNDERLINE) != 0)
				style |= d.FontStyle.Underline;
			else
				style &= ~d.FontStyle.Underline;
		}
		if ((charFormat.dwMask & CFM_SIZE) != 0)
			size = ToPoints(charFormat.yHeight);
		if ((charFormat.dwMask & CFM_FACE) != 0)
			name = charFormat.szFaceName;
		// When the result equals the default font, the item's font is reset instead of storing a
		// copy.
		if (name == defaultFont.Name && style == defaultFont.Style && size == defaultFont.Size)
			pg.Font.Reset();
		else
			pg.Font.Font = new d.Font(name, size, style);
		if ((charFormat.dwMask & CFM_COLOR) != 0)
			pg.ForeColor = ColorTranslator.FromOle((int)charFormat.crTextColor);
		else
			pg.ForeColor = defaultFore;
		// Automatic back color maps to Transparent. With no mask bit, the item gets the default,
		// which both callers here pass as Transparent.
		if ((charFormat.dwMask & CFM_BACKCOLOR) != 0)
		{
			if ((charFormat.dwEffects & CFE_AUTOBACKCOLOR) != 0)
				pg.BackColor = d.Color.Transparent;
			else
				pg.BackColor = ColorTranslator.FromOle(charFormat.crBackColor);
		}
		else
			pg.BackColor = defaultBack;
	}

	/// <summary>
	/// Adds a literal item for the characters from start with the given length, formatted from
	/// charFormat.
	/// </summary>
	private void InsertParagraphText(ParagraphField pgField, string text, int start, int length, ref CHARFORMAT2 charFormat)
	{
		ParagraphText pg = new ParagraphText();
		pg.Text.Value = text.Substring(start, length);
		ApplyCharFormat(pg, pgField.Font.Font, pgField.ForeColor, d.Color.Transparent, ref charFormat);
		pgField.Content.Add(pg);
	}

	/// <summary>
	/// Rebuilds the field content from the control. It first selects all and copies the uniform
	/// attributes into the field's own font and fore color. It then walks the text one character at
	/// a time, selecting each one to read its format, and starts a new literal item whenever the
	/// format changes. Existing content is cleared even when the control is empty.
	/// </summary>
	private void ConvertFromRtfText(ParagraphField pgField)
	{
		pgField.Content.Clear();
		string rtf = this.Text;
		if (string.IsNullOrEmpty(rtf))
			return;
		// Vertical tab characters are stored as newlines; one character replaces one, so positions
		// still match the control.
		rtf = rtf.Replace("\v", "\n");
		_canNotifySelectionChanged ++;
		// Redraw, report updates and selection snapping are suspended during the per-character
		// walk, and restored in reverse order at the end.
		Win32.SendMessage(Handle, WM_SETREDRAW, 0, 0);
		pgField.ParentReport.BeginUpdate();
		CHARFORMAT2 fontCharFormat = new CHARFORMAT2();
		SelectCursor(0, -1);
		SendMessageSetCharFormat2(ref fontCharFormat);
		if ((fontCharFormat.dwMask & CFM_BOLD) != 0)
			pgField.Font.Bold = (fontCharFormat.dwEffects & CFE_BOLD) != 0;
		if ((fontCharFormat.dwMask & CFM_ITALIC) != 0)
			pgField.Font.Italic = (fontCharFormat.dwEffects & CFE_ITALIC) != 0;
		if ((fontCharFormat.dwMask & CFM_STRIKEOUT) != 0)
			pgField.Font.Strikethrough = (fontCharFormat.dwEffects & CFE_STRIKEOUT) != 0;
		if ((fontCharFormat.dwMask & CFM_UNDERLINE) != 0)
			pgField.Font.Underline = (fontCharFormat.dwEffects & CFE_UNDERLINE) != 0;
		if ((fontCharFormat.dwMask & CFM_SIZE) != 0)
			pgField.Font.Size = ToPoints(fontCharFormat.yHeight);
		if ((fontCharFormat.dwMask & CFM_FACE) != 0)
			pgField.Font.Name = fontCharFormat.szFaceName;
		if ((fontCharFormat.dwMask & CFM_COLOR) != 0)
			pgField.ForeColor = ColorTranslator.FromOle((int)fontCharFormat.crTextColor);
		int pos = 0;
		int lastPos = 0;
		SelectCursor(0, 0);
		CHARFORMAT2 lastFormat = new CHARFORMAT2();
		while (pos < rtf.Length)
		{
			// The cell lookup with pos + 1 succeeds only when the character at pos is a cell's
			// opening bracket, so brackets typed as text stay in literal runs.
			if (string.Compare(rtf, pos, OpenBrace, 0, OpenBrace.Length) == 0)
			{
				// 检查是否段落表达式
				ExpressionSpan cell = GetExpressionCell(rtf, pos + 1);
				if (!cell.IsEmpty)
				{
					if (lastPos != pos)
					{
						InsertParagraphText(pgField, rtf, lastPos, pos - lastPos, ref lastFormat);
					}
					SelectCursor(cell.Start, cell.Length);
					ParagraphText pg = new ParagraphText();
					pg.ReadFromString(cell.Text);
					// Reads the format of the whole cell selected above. fontCharFormat can be
					// reused because the field font was already taken from it.
					SendMessageSetCharFormat2(ref fontCharFormat);
					ApplyCharFormat(pg, pgField.Font.Font, pgField.ForeColor, d.Color.Transparent, ref fontCharFormat);
					pgField.Content.Add(pg);
					// Skipping to the cell end makes pos equal lastPos, so the next character
					// starts a fresh run.
					pos = cell.Start + cell.Length;
					lastPos = pos;
					continue;
				}
			}
			SelectCursor(pos, 1);
			SendMessageSetCharFormat2(ref fontCharFormat);
			// The first character of a run fixes its format. Example: with "ab" plain and "cd"
			// bold, the compare fails at pos 2, so "ab" is added and a run starts at 2; "cd" is
			// added after the loop.
			if (pos == lastPos)
			{
			lastFormat = fontCharFormat;
			}
			else
			{
				if (!CompareFormat(ref lastFormat, ref fontCharFormat))
				{
					InsertParagraphText(pgField, rtf, lastPos, pos - lastPos, ref lastFormat);
					lastPos = pos;
					lastFormat = fontCharFormat;
				}
			}
			pos++;
		}
		if (lastPos < rtf.Length)
		{
			InsertParagraphText(pgField, rtf, lastPos, rtf.Length - lastPos, ref lastFormat);
		}
		pgField.ParentReport.EndUpdate();
		Win32.SendMessage(Handle, WM_SETREDRAW, 1, 0);
		_canNotifySelectionChanged--;
	}
	
	/// <summary>
	/// 查找包含索引为startIndex的表达式对象
	/// </summary>
	private ExpressionSpan GetExpressionCell(string s, int startIndex)
	{
		// Scans backwards from startIndex - 1 to an opening bracket without crossing a closing
		// one. It then scans forwards to the closing bracket without crossing another opening one,
		// and requires the marker in between. Example: in "a{" + marker + "3,xyzE}", any
		// startIndex from 2 through the closing bracket's index yields Start 1 with the full
		// length and payload "xyz". A startIndex of 1, or one past the closing bracket, yields
		// Empty.
		if (startIndex >= s.Length)
			return ExpressionSpan.Empty;
		int n = startIndex - 1;
		while (true)
		{
			if (n < 0)
				return ExpressionSpan.Empty;
			if (string.Compare(s, n, CloseBrace, 0, CloseBrace.Length) == 0)
				return ExpressionSpan.Empty;
			if (string.Compare(s, n, OpenBrace, 0, OpenBrace.Length) == 0)
				break;
			n--;
		}
		int begin = n;
		n = begin + OpenBrace.Length;
		while (true)
		{
			if (n + CloseBrace.Length > s.Length)
				return ExpressionSpan.Empty;
			if (string.Compare(s, n, OpenBrace, 0, OpenBrace.Length) == 0)
				return ExpressionSpan.Empty;
			if (string.Compare(s, n, CloseBrace, 0, CloseBrace.Length) == 0)
				break;
			n++;
		}
		int end = n;
		n = s.IndexOf(ExpressionMarker, begin + OpenBrace.Length, end - begin - OpenBrace.Length);
		if (n < 0)
			return ExpressionSpan.Empty;
		end += CloseBrace.Length;
		n += ExpressionMarker.Length;
		int ix = s.IndexOf(',', n);
		int len = int.Parse(s.Substring(n, ix - n));
		return new ExpressionSpan() { Text = s.Substring(ix + 1, len), Start = begin, Length = end - begin };
	}

	/// <summary>
	/// GetCharIndexFromPosition does not return an index past the last character, so a click right
	/// of the text would land before the last character. Example: with "abc" and a click to its
	/// right, n is 2, position 3 lies left of the click, and 3 is returned.
	/// </summary>
	private int GetCharIndex(Point p)
	{

		int n = GetCharIndexFromPosition(p);
		Point p1 = GetPositionFromCharIndex(n + 1);
		// 当鼠标指针超越最后字符的外包矩形的偏上位置时，n的值与TextLength相当
		if (n >= TextLength - 1 && p1.X <= p.X)
		{
			n++;
		}
		return n;
	}
	#endregion
	#region 富文本属性支持

	/// <summary>
	/// Returns null when the selection mixes on and off for the attribute, otherwise whether it is
	/// on.
	/// </summary>
	private bool? GetFontCharFormat(uint maskValue, uint flagValue)
	{
		CHARFORMAT2 charFomat = new CHARFORMAT2();
		SendMessageSetCharFormat2(ref charFomat);
		if ((charFomat.dwMask & maskValue) == 0)
			return null;
		else
			return (charFomat.dwEffects & flagValue) != 0;
	}

	/// <summary>
	/// Sets only the given mask bit, so other attributes of the selection are untouched; a null
	/// value does nothing.
	/// </summary>
	private void SetFontCharFormat(uint maskValue, uint flagValue, bool? value)
	{
		if (value == null)
			return;
		CHARFORMAT2 charFormat = new CHARFORMAT2();
		charFormat.dwMask |= maskValue;
		if (value.Value)
			charFormat.dwEffects |= flagValue;
		else
			charFormat.dwEffects &= ~flagValue;
		SendMessageSetCharFormat(ref charFormat);
	}
	#endregion

	protected virtual void RaiseSelectedObjectChanged() 
	{
		if (ParagraphSelectionChanged != null)
			ParagraphSelectionChanged (this, EventArgs.Empty);
	}

	#region overrides
	protected override void OnGotFocus(EventArgs e)
	{
		base.OnGotFocus(e);
		_owner.InvalidateRT(true);
	}

	/// <summary>
	/// The owner can set Cancel to keep the session open when focus leaves; otherwise editing ends
	/// and changes are committed.
	/// </summary>
	protected override void OnLostFocus(EventArgs e)
	{
		base.OnLostFocus(e);
		CancelEventArgs args = new CancelEventArgs(false);
		_owner.OnParagraphEditorLostFocus(args);
		if (!args.Cancel)
		{
			_inplaceEditing = false;
			EndInPlaceEditing(false);
		}
		_owner.InvalidateRT(true);
	}
	/// <summary>
	/// Tab and Shift+Tab reach OnKeyDown instead of moving focus through the form.
	/// </summary>
	protected override bool IsInputKey(Keys keyData)
	{
		if (keyData == Keys.Tab || keyData == (Keys.Tab | Keys.Shift))
			return true;
		return base.IsInputKey(keyData);
	}
	/// <summary>
	/// Ctrl+N and Ctrl+E open the script editor for a new expression or for the selected one. With
	/// a bare caret, Delete before or inside a cell widens the selection to the whole cell and lets
	/// the base class delete it. Any Backspace variant right after a cell removes the whole cell
	/// directly. Enter commits the session and hands focus to the designer without reaching the
	/// base class.
	/// </summary>
	protected override void OnKeyDown(KeyEventArgs e)
	{
		if (e.KeyData == Keys.Tab)
		{
			// To next
			_owner.Focus();
			// Focusing the owner first normally ends this session through OnLostFocus before the
			// next field is selected.
			_owner.SelectNext(true);
		}
		else if (e.KeyData == (Keys.Tab | Keys.Shift))
		{
			// To prev
			_owner.Focus();
			_owner.SelectNext(false);
		}
		else if (e.KeyData == (Keys.N | Keys.Control))
		{
			InsertOrEditExpression(true);
			e.Handled = true;
		}
		else if (e.KeyData == (Keys.E | Keys.Control))
		{
			InsertOrEditExpression(false);
			e.Handled = true;
		}
		else if (SelectionLength == 0)
		{
			if (e.KeyData == Keys.Delete)
			{
				ExpressionSpan cell = GetExpressionCell(Text, SelectionStart + 1);
				if (!cell.IsEmpty)
				{
					Select(cell.Start, cell.Length);
				}
			}
			else if (e.KeyData == Keys.Back || e.KeyData == (Keys.Back | Keys.Control) || e.KeyData == (Keys.Back | Keys.Shift | Keys.Control) || e.KeyData == (Keys.Back | Keys.Shift))
			{
				ExpressionSpan cell = GetExpressionCell(Text, SelectionStart - 1);
				if (!cell.IsEmpty)
				{
					Select(cell.Start, cell.Length);
					SelectedText = string.Empty;
					e.Handled = true;
					return;
				}
			}
		}
		if (e.KeyData == Keys.Return)
		{
			EndInPlaceEditing(false);
			_owner.Focus();
			return;
		}
		base.OnKeyDown(e);
	}
	
	/// <summary>
	/// Snaps user selections so cells are included whole, using the previous snapped bounds to tell
	/// which end moved. A bare caret inside a cell selects the cell. With the start unchanged, the
	/// end snaps out to the cell end if the selection grew, or back to the cell start if it shrank;
	/// the reverse applies with the end unchanged. Otherwise both ends widen to cover any cell they
	/// touch.
	/// </summary>
	protected override void OnSelectionChanged(EventArgs e)
	{
		if (_canNotifySelectionChanged != 0)
			return;
		_canNotifySelectionChanged++;
		ExpressionSpan cell = ExpressionSpan.Empty;
		int pos = SelectionStart;
		int len = SelectionLength;
		string text = Text;
		if (len == 0)
		{
			cell = GetExpressionCell(text, pos);
			if (!cell.IsEmpty)
			{
				// Example: the last caret was at 2 and a cell spans 3 to 12. A caret now at 5 is
				// past 2, so the cell is selected with Select(12, -9), starting from its end.
				if (pos > _curSelCellStart)
				{
					_curSelCellStart = cell.Start;
					_curSelCellEnd = cell.Start + cell.Length;
					Select(_curSelCellEnd, -cell.Length);
				}
				else
				{
					_curSelCellStart = cell.Start;
					_curSelCellEnd = cell.Start + cell.Length;
					Select(_curSelCellStart, cell.Length);
				}
			}
			else
			{
				_curSelCellStart = _curSelCellEnd = pos;
			}
			_dragSelPos = _curSelCellStart;
		}
		else if (pos == _curSelCellStart)
		{
			cell = GetExpressionCell(text, pos + len);
			if (!cell.IsEmpty)
			{
				// Example: anchored at 0 with a cell at 3 to 12, extending to 4 grows to 12.
				// Shrinking from 12 to 11 lands inside the cell and drops back to 3.
				if (pos + len > _curSelCellEnd)
				{
					_curSelCellEnd = cell.Start + cell.Length;
				}
				else
				{
					_curSelCellEnd = cell.Start;
				}
				Select(pos, _curSelCellEnd - pos);
			}
			else
			{
				_curSelCellStart = pos;
				_curSelCellEnd = pos + len;
			}
			_dragSelPos = _curSelCellStart;
		}
		else if (pos + len == _curSelCellEnd)
		{
			cell = GetExpressionCell(text, pos);
			if (!cell.IsEmpty)
			{
				if (pos > _curSelCellStart)
				{
					_curSelCellStart = cell.Start + cell.Length;
				}
				else
				{
					_curSelCellStart = cell.Start;
				}
				Select(_curSelCellEnd, -(_curSelCellEnd - _curSelCellStart));
			}
			else
			{
				_curSelCellStart = pos;
				_curSelCellEnd = pos + len;
			}
			_dragSelPos = _curSelCellEnd;
		}
		else
		{
			ExpressionSpan cell1 = GetExpressionCell(text, pos);
			ExpressionSpan cell2 = GetExpressionCell(text, pos + len);
			_curSelCellStart = pos;
			_curSelCellEnd = pos + len;
			if (!cell1.IsEmpty)
			{
				_curSelCellStart = cell1.Start;
			}
			if (!cell2.IsEmpty)
			{
				_curSelCellEnd = cell2.Start + cell2.Length;
			}
			if (_curSelCellStart != pos || _curSelCellEnd != pos + len)
			{
				Select(_curSelCellStart, _curSelCellEnd - _curSelCellStart);
				_dragSelPos = _curSelCellStart;
			}
		}
		// Binding happens only when the snapped selection is exactly the cell found above.
		if (!cell.IsEmpty && cell.Start == _curSelCellStart && cell.Start + cell.Length == _curSelCellEnd)
		{
			SetSelectedCell(cell);
		}
		else
		{
			SetSelectedCell(ExpressionSpan.Empty);
		}
		base.OnSelectionChanged(e);
		_canNotifySelectionChanged--;
	}

	/// <summary>
	/// Copy and cut keys are taken here, ahead of the control's own handling, so the clipboard text
	/// can be stripped of cell payloads.
	/// </summary>
	protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
	{
		if (keyData == (Keys.Control | Keys.C) || keyData == (Keys.Control | Keys.Insert))
		{
			// 执行拷贝操作
			CopySelection();
			return true;
		}
		if (keyData == (Keys.Control | Keys.X) || keyData == (Keys.Shift | Keys.Delete))
		{
			//执行剪切操作
			CutSelection();
			return true;
		}
		return base.ProcessCmdKey(ref msg, keyData);
	}
	
	/// <summary>
	/// Needs the host services, the script editor service and a report, and silently does nothing
	/// without them. A new expression is inserted only if EditScript returns true. For an edit, the
	/// bound item and its Text property are handed to the editor, and nothing happens when no cell
	/// is bound.
	/// </summary>
	private void InsertOrEditExpression(bool newOrEdit)
	{
		if (_owner.HostServices == null)
			return;
		var scriptSvc = _owner.HostServices.GetScriptEditorService();
		if (scriptSvc == null)
			return;
		C1FlexReport report = _owner.Report;
		if (report == null)
			return;
		object result;
		if (newOrEdit)
		{
			ValueHolder expHolder = new ValueHolder { Value = string.Empty };
			if (scriptSvc.EditScript(report, report.DataSourceName, ScriptEditorContextKind.ReportScript, expHolder, 
				"Value", Strings.PagagraphEditor.ExpressionName, true, out result))
			{
				InsertExpression(expHolder.Value);
			}
		}
		else
		{
			if (_selectedObject != null)
			{
				scriptSvc.EditScript(report, report.DataSourceName, ScriptEditorContextKind.ReportScript,
					_selectedObject, "Text", Strings.PagagraphEditor.ExpressionName, true, out result);
			}
		}
	}

	/// <summary>
	/// x is the low 16 bits and y the high 16 bits, both read unsigned. A captured point left of or
	/// above the control therefore comes out large and fails the client-rectangle test in
	/// OnMouseMoveMessage.
	/// </summary>
	private Point GetMousePoint(Message m)
	{
		int lParam = (int)m.LParam;
		return new Point(lParam & 0xFFFF, (int)((uint)lParam >> 16));
	}

	private bool IsShiftDown(Message m)
	{
		return ((int)m.WParam & MK_SHIFT) != 0;
	}

	/// <summary>
	/// Moves the free end of the selection to pos, with _dragSelPos as the anchor. Inside a cell,
	/// the end goes to the cell's far side from the anchor. Example: anchor 0, cell 3 to 12 and pos
	/// 5 give Select(0, 12) with bounds 0 and 12. Anchor 20 gives Select(20, -17) with bounds 3 and
	/// 20.
	/// </summary>
	private void ExtendSelection(int pos)
	{
		_canNotifySelectionChanged++;
		ExpressionSpan cell = GetExpressionCell(Text, pos);
		if (!cell.IsEmpty)
		{
			if (_dragSelPos > cell.Start)
			{
				Select(_dragSelPos, cell.Start - _dragSelPos);
				_curSelCellStart = cell.Start;
				_curSelCellEnd = _dragSelPos;
			}
			else
			{
				Select(_dragSelPos, cell.Start + cell.Length - _dragSelPos);
				_curSelCellStart = _dragSelPos;
				_curSelCellEnd = cell.Start + cell.Length;
			}
		}
		else
		{
			Select(_dragSelPos, pos - _dragSelPos);
			if (pos > _dragSelPos)
			{
				_curSelCellStart = _dragSelPos;
				_curSelCellEnd = pos;
			}
			else
			{
				_curSelCellStart = pos;
				_curSelCellEnd = _dragSelPos;
			}
		}
		if (!cell.IsEmpty && cell.Start == _curSelCellStart && cell.Start + cell.Length == _curSelCellEnd)
		{
			SetSelectedCell(cell);
		}
		else
		{
			SetSelectedCell(ExpressionSpan.Empty);
		}
		_canNotifySelectionChanged--;
	}

	/// <summary>
	/// A right click on a cell with no selection selects and binds the cell, so BuildContextActions
	/// sees it as the selected item.
	/// </summary>
	protected override void OnMouseDown(MouseEventArgs e)
	{
		if (e.Button == MouseButtons.Right && SelectionLength == 0)
		{
			int pos = GetCharIndex(new Point(e.X, e.Y));
			ExpressionSpan cell = GetExpressionCell(Text, pos);
			if (!cell.IsEmpty)
			{
				_canNotifySelectionChanged++;
				Select(cell.Start, cell.Length);
				_canNotifySelectionChanged--;
				SetSelectedCell(cell);
			}
		}
		base.OnMouseDown(e);
	}

	/// <summary>
	/// Replaces the control's own click handling. A click inside a cell selects and binds the whole
	/// cell, another click places the caret and becomes the new anchor, and Shift extends from the
	/// anchor. It then starts a drag with mouse capture and raises the base SelectionChanged event
	/// directly, skipping this class's snapping, which is already done here.
	/// </summary>
	private bool OnLeftButtonDown(ref Message m)
	{
		Focus();
		int pos = GetCharIndex(GetMousePoint(m));
		_canNotifySelectionChanged++;
		if (IsShiftDown(m))
		{
			ExtendSelection(pos);
		}
		else
		{
			ExpressionSpan cell = GetExpressionCell(Text, pos);
			if (!cell.IsEmpty)
			{
				Select(cell.Start, cell.Length);
				SetSelectedCell(cell);
				_dragSelPos = cell.Start;
				_curSelCellStart = cell.Start;
				_curSelCellEnd = cell.Start + cell.Length;
			}
			else
			{
				Select(pos, 0);
				SetSelectedCell(ExpressionSpan.Empty);
				_dragSelPos = pos;
				_curSelCellStart = pos;
				_curSelCellEnd = pos;
			}
		}
		_canNotifySelectionChanged--;
		_lastDragSelPos = pos;
		_dragSelFlag = true;
		Capture = true;
		base.OnSelectionChanged(EventArgs.Empty);
		return true;
	}

	/// <summary>
	/// While dragging, each move to a new character inside the client area extends the selection,
	/// and moves outside are consumed without effect. When not dragging, it returns false so the
	/// control handles the move itself.
	/// </summary>
	private bool OnMouseMoveMessage(ref Message m)
	{
		if (!_dragSelFlag)
			return false;
		Point p = GetMousePoint(m);
		if (ClientRectangle.Contains(p))
		{
			int pos = GetCharIndex(p);
			if (pos != _lastDragSelPos)
			{
				ExtendSelection(pos);
				_lastDragSelPos = pos;
			}
		}
		return true;
	}

	/// <summary>
	/// Ends the drag and releases capture; the message is always consumed.
	/// </summary>
	private bool OnLeftButtonUp(ref Message m)
	{
		Capture = false;
		_dragSelFlag = false;
		return true;
	}

	protected override void WndProc(ref Message m)
	{
		if (m.Msg == WM_LBUTTONDOWN && OnLeftButtonDown(ref m))
			return;
		if (m.Msg == WM_MOUSEMOVE && OnMouseMoveMessage(ref m))
			return;
		if (m.Msg == WM_LBUTTONUP && OnLeftButtonUp(ref m))
			return;
		base.WndProc(ref m);
	}

	/// <summary>
	/// Opens the editor over the field at curTarget, but only when its designer is a PictureObject.
	/// The corners of the cell bounds are mapped to designer coordinates and offset by one pixel.
	/// The rectangle is then shrunk by the field margins, scaled by the zoom factor and converted
	/// with TwipsToDips, unless the fixed in-place font preference is on.
	/// </summary>
	public void ShowInPlaceEditor(DesignTarget curTarget, char activateChar)
	{
		int recordIndex, fieldIndex;
		if (!curTarget.GetBandAndModelIndices(_owner, out recordIndex, out fieldIndex))
			return;// 字段对象选择点无效
		DesignItemPainter curCell = _owner.Bands[recordIndex].Items[fieldIndex];
		_curEditableProxy = (FieldLayoutItem)curCell.Item;
		PictureObject pgObject = _curEditableProxy.Designer as PictureObject;
		if (pgObject == null)
			return;

		_inplaceEditing = true;
		_editEnded = false;
		DragOffset offset = new DragOffset { BandIndex = recordIndex, Location = curCell.Bounds.Location };
		Point2F leftTop = _owner.GetLocationPoint(offset);
		offset.Location.X = curCell.Bounds.Right;
		offset.Location.Y = curCell.Bounds.Bottom;
		Point2F rightBottom = _owner.GetLocationPoint(offset);
		Rectangle editorRect = new Rectangle((int)leftTop.X + 1, (int)leftTop.Y + 1, (int)(rightBottom.X - leftTop.X), (int)(rightBottom.Y - leftTop.Y));
		if (!_owner.Preferences.UseInPlaceFixedFont)
		{
			// 调整容器矩形
			FieldBase lField = _curEditableProxy.Field;
			int l = (int)DesignerUtil.TwipsToDips(lField.MarginLeft * _owner.ZoomFactor);
			int t = (int)DesignerUtil.TwipsToDips(lField.MarginTop * _owner.ZoomFactor);
			int r = (int)DesignerUtil.TwipsToDips(lField.MarginRight * _owner.ZoomFactor);
			int b = (int)DesignerUtil.TwipsToDips(lField.MarginBottom * _owner.ZoomFactor);
			editorRect.X += l;
			editorRect.Width = editorRect.Width - (l + r);
			editorRect.Y += t;
			editorRect.Height = editorRect.Height - (t + b);
		}
		// Bounds keeps the full rectangle, while Region limits drawing to the part inside the
		// owner's content area, shifted into the editor's own coordinates. Example: with bounds at
		// x 100 and content starting at x 120, the region starts at x 20.
		Bounds = editorRect;
		editorRect.Intersect(_owner.ContentRect.ToRectangle());
		editorRect.Offset(-Bounds.X, -Bounds.Y);
		Region = new d.Region(editorRect);

		SetParagraphField(pgObject.Field);
		// Clearing undo stops the load itself from being undone, and the RTF snapshot taken now is
		// what EndInPlaceEditing compares against.
		ClearUndo();
		_saveRtf = this.Rtf;

		ZoomFactor = _owner.ZoomFactor;

		Visible = true;
		Focus();
		_owner.OnInplaceEditingChanged(EventArgs.Empty);
	}

	/// <summary>
	/// Only the first call of a session acts. With cancel false and changed RTF, the bound cell is
	/// released so no stale item writes back, an undo state is saved, and the control text replaces
	/// the field content. A cancel discards the edits. Either way, the editor is hidden and the
	/// owner is notified.
	/// </summary>
	public void EndInPlaceEditing(bool cancel)
	{
		if (_editEnded)
			return;

		_editEnded = true;
		_inplaceEditing = false;
		if (!cancel && _curEditableProxy != null && _curEditableProxy.Designer != null && _curEditableProxy.Designer is PictureObject)
		{
			SetSelectedCell(ExpressionSpan.Empty);
			if (this.Rtf != _saveRtf)
			{
				PictureObject pgObject = (PictureObject)_curEditableProxy.Designer;
				_owner.UndoSaveState();
				// 写入报表对象！
				ConvertFromRtfText(pgObject.Field);
				// 通知属性窗口字段值发生了变化
				_owner.OnValuesChanged(ValuesChangedEventArgs.Default);
			}
		}
		_curEditableProxy = null;
		// Focusing the owner can reach this method again through OnLostFocus, which returns at
		// once because _editEnded is already set.
		if (Focused) _owner.Focus();
		Visible = false;
		_owner.OnInplaceEditingChanged(EventArgs.Empty);
	}

	/// <summary>
	/// With a bound cell, the new expression goes just before it and keeps it; otherwise it
	/// replaces the current selection or goes in at the caret.
	/// </summary>
	public void InsertExpression(string expResult)
	{
		ParagraphText newExp = new ParagraphText();
		newExp.Text.Expression = expResult;
		string value;
		int bkLen;
		ConvertToRtf(newExp, out value, out bkLen);

		if (_selectedObject != null)
		{
			SelectCursor(_selectedObject.Span.Start, 0);
			SetSelectedRtf(value);
		}
		else SetSelectedRtf(value);
	}

	/// <summary>
	/// Returns null when the host services, the script editor service or the report is missing.
	/// Edit is enabled only if a cell is bound when the menu is built.
	/// </summary>
	public ContextActionCollection BuildContextActions()
	{
		if (_owner.HostServices == null)
			return null;
		var scriptSvc = _owner.HostServices.GetScriptEditorService();
		if (scriptSvc == null)
			return null;
		C1FlexReport report = _owner.Report;
		if (report == null)
			return null;
		C1.Win.C1Command.C1Command cmdNew = new C1.Win.C1Command.C1Command();
		cmdNew.Text = Strings.PagagraphEditor.InsertExpression;
		cmdNew.Click += (s_, e_) =>
		{
			object result;
			ValueHolder expHolder = new ValueHolder { Value = string.Empty };
			if (scriptSvc.EditScript(report, report.DataSourceName, ScriptEditorContextKind.ReportScript, expHolder, 
				"Value", Strings.PagagraphEditor.ExpressionName, true, out result))
			{
				InsertExpression(expHolder.Value);
			}
		};
		C1.Win.C1Command.C1Command cmdEdit = new C1.Win.C1Command.C1Command();
		cmdEdit.Text = Strings.PagagraphEditor.EditExpression;
		if (_selectedObject != null)
		{
			cmdEdit.Click += (s_, e_) =>
				{
					object result;
					scriptSvc.EditScript(report, report.DataSourceName, ScriptEditorContextKind.ReportScript,
						_selectedObject, "Text", Strings.PagagraphEditor.ExpressionName, true, out result);
				};
		}
		else
		{
			cmdEdit.Enabled = false;
		}
		return new ContextActionCollection() { Items = { cmdNew, cmdEdit } };
	}

	/// <summary>
	/// 复制功能
	/// </summary>
	public void CopySelection()
	{
		// Copy puts the selection, hidden payloads included, on the clipboard, and ResetClipboard
		// then strips the payloads from the plain-text formats.
		Copy();
		ResetClipboard();
	}

	/// <summary>
	/// 剪切功能 
	/// </summary>
	public void CutSelection()
	{
		// Works like CopySelection, with the selection also removed from the control.
		Cut();
		ResetClipboard();
	}
	
	#endregion
	#region properties
	
	/// <summary>
	/// 是否处于可编辑状态：用于了设计器管理编辑过程的行为
	/// </summary>
	public bool IsEditing { get { return _inplaceEditing; } }
	#region 文本对象属性
	
	/// <summary>
	/// 字体加粗
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public bool? IsBold
	{
		// Null means the selection mixes bold and regular text; assigning null changes nothing.
		get { return GetFontCharFormat(CFM_BOLD, CFE_BOLD); }
		set { SetFontCharFormat(CFM_BOLD, CFE_BOLD, value); }
	}

	/// <summary>
	/// 字体倾斜
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public bool? IsItalic
	{
		get { return GetFontCharFormat(CFM_ITALIC, CFE_ITALIC); }
		set { SetFontCharFormat(CFM_ITALIC, CFE_ITALIC, value); }
	}

	/// <summary>
	/// 字体下划线
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public bool? IsUnderlined
	{
		get { return GetFontCharFormat(CFM_UNDERLINE, CFE_UNDERLINE); }
		set { SetFontCharFormat(CFM_UNDERLINE, CFE_UNDERLINE, value); }
	}

	/// <summary>
	/// 字体删除线
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public bool? IsStrikethrough
	{
		get { return GetFontCharFormat(CFM_STRIKEOUT, CFE_STRIKEOUT); }
		set { SetFontCharFormat(CFM_STRIKEOUT, CFE_STRIKEOUT, value); }
	}

	/// <summary>
	/// 字体大小
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public float? SelectionFontSize
	{
		// Height is read in twips and returned in points; null when sizes differ across the
		// selection.
		get
		{
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			SendMessageSetCharFormat2(ref charFormat);
			if ((charFormat.dwMask & CFM_SIZE) == 0)
				return null;
			else
				return ToPoints(charFormat.yHeight);
		}
		set
		{
			if (value == null)
				return;
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			charFormat.dwMask |= CFM_SIZE;
			charFormat.yHeight = ToTwips(value.Value);
			SendMessageSetCharFormat(ref charFormat);
		}
	}

	/// <summary>
	/// 字体名称
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public string SelectionFontName
	{
		get
		{
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			SendMessageSetCharFormat2(ref charFormat);
			if ((charFormat.dwMask & CFM_FACE) == 0)
				return null;
			return charFormat.szFaceName;
		}
		set
		{
			// A null or empty name is ignored.
			if (string.IsNullOrEmpty(value))
				return;
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			charFormat.dwMask |= CFM_FACE;
			charFormat.szFaceName = value;
			SendMessageSetCharFormat(ref charFormat);
		}
	}
	/// <summary>
	/// 字体前景色
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public Color? SelectionTextColor
	{
		// Automatic text color is reported as Transparent; null when colors differ across the
		// selection.
		get
		{
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			SendMessageSetCharFormat2(ref charFormat);
			if ((charFormat.dwMask & CFM_COLOR) == 0)
				return null;
			if ((charFormat.dwEffects & CFE_AUTOCOLOR) == 0)
				return ColorTranslator.FromOle((int)charFormat.crTextColor);
			else
				return d.Color.Transparent;
		}
		set
		{
			if (value == null)
				return;
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			charFormat.dwMask |= CFM_COLOR;
			// A color that is not visible is set as automatic text color instead of a value.
			if (C1Colors.IsVisible(value.Value))
				charFormat.crTextColor = (uint)ColorTranslator.ToOle(value.Value);
			else
				charFormat.dwEffects |= CFE_AUTOCOLOR;
			SendMessageSetCharFormat(ref charFormat);
		}
	}

	/// <summary>
	/// 字体背景色
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public Color? SelectionHighlightColor
	{
		// Uses the same rules as SelectionTextColor for the background, with automatic back color
		// reported as Transparent.
		get
		{
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			SendMessageSetCharFormat2(ref charFormat);
			if ((charFormat.dwMask & CFM_BACKCOLOR) == 0)
				return null;
			if ((charFormat.dwEffects & CFE_AUTOBACKCOLOR) == 0)
				return ColorTranslator.FromOle(charFormat.crBackColor);
			else
				return d.Color.Transparent;
		}
		set
		{
			if (value == null)
				return;
			CHARFORMAT2 charFormat = new CHARFORMAT2();
			charFormat.dwMask |= CFM_BACKCOLOR;
			if (C1Colors.IsVisible(value.Value))
				charFormat.crBackColor = ColorTranslator.ToOle(value.Value);
			else
				charFormat.dwEffects |= CFE_AUTOBACKCOLOR;
			SendMessageSetCharFormat(ref charFormat);
		}
	}
#endregion
	/// <summary>
	/// Bound item for a whole-cell selection; null for any other selection.
	/// </summary>
	[Browsable(false)]
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public ParagraphItem CurrentItem
	{
		get { return _selectedObject; }
	}
	#endregion
}
