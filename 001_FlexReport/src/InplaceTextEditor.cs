/*
 * Provides a borderless multiline TextBox that the report designer shows over a field to edit its
 * text in place. BeginEdit maps a design target to a field, sizes and clips the box over it, and
 * shows it with the field's font or a user font. EndEdit commits or discards the change once per
 * session, saving undo state before writing. Losing focus commits, Enter commits, Escape cancels,
 * and Tab moves the selection after the edit is committed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Util.DX;
using C1.Util.DX.Direct2D;

	internal class InplaceTextEditor : TextBox
	{
		private C1FlexReportDesigner _designer;
		private FieldLayoutItem _fld;
		/// <summary>
		/// True only between BeginEdit and EndEdit or focus loss; exposed through IsEditing.
		/// </summary>
		private bool _editing;
		/// <summary>
		/// Guards EndEdit, which can be reached several times for one session, e.g. from a key
		/// handler and then from the focus loss it causes.
		/// </summary>
		private bool _editEnded;

		public InplaceTextEditor(C1FlexReportDesigner designer)
		{
			_designer = designer;
			_fld = null;

			Visible = false;
			Multiline = true;
			WordWrap = true;
      // Allows up to 256000 characters.
      MaxLength = 256*1000;
			BorderStyle = BorderStyle.None;

			// The box is a child of the designer, so its Bounds are in designer client
			// coordinates.
			designer.Controls.Add(this);
		}

    public void BeginEdit(DesignTarget target, char pressedChar)
    {
      int iSecIdx; int fieldIdx;
      // Editing only starts when the target hits a field whose designer allows
      // editing.
      if (!target.GetBandAndModelIndices(_designer, out iSecIdx, out fieldIdx))
        return;

      DesignItemPainter cell = _designer.Bands[iSecIdx].Items[fieldIdx];
      // The cast assumes the located item is a FieldLayoutItem and throws otherwise.
      _fld = (FieldLayoutItem)cell.Item;
      DesignSourceItem fieldModel = _fld.Designer;

      if (!fieldModel.CanEditText)
        return;

      _editing = true;
      _editEnded = false;

      DragOffset offset = new DragOffset();
      offset.BandIndex = iSecIdx;
      offset.Location = cell.Bounds.Location;
      Point2F ptTopLeft = _designer.GetLocationPoint(offset);

      offset.Location.X = cell.Bounds.Right;
      offset.Location.Y = cell.Bounds.Bottom;
      Point2F ptLowerRight = _designer.GetLocationPoint(offset);

      // The rectangle is built from the item's mapped top-left and bottom-right corners, shifted
      // one pixel right and down.
      Rectangle rc = new Rectangle(
        (int)ptTopLeft.X + 1, (int)ptTopLeft.Y + 1,
        (int)(ptLowerRight.X - ptTopLeft.X), (int)(ptLowerRight.Y - ptTopLeft.Y)
      );

      // approximate fix for margins:
      if (!_designer.Preferences.UseInPlaceFixedFont)
      {
        C1.Win.FlexReport.FieldBase fieldView = _fld.Field;

        // Field margins are in twips, scaled by zoom and then converted to device-independent
        // pixels, so the text lines up with the rendered field.
        int dxLeft   = (int)DesignerUtil.TwipsToDips(fieldView.MarginLeft   * _designer.ZoomFactor);
        int dyTop    = (int)DesignerUtil.TwipsToDips(fieldView.MarginTop    * _designer.ZoomFactor);
        int dxRight  = (int)DesignerUtil.TwipsToDips(fieldView.MarginRight  * _designer.ZoomFactor);
        int dyBottom = (int)DesignerUtil.TwipsToDips(fieldView.MarginBottom * _designer.ZoomFactor);

        rc.X      += dxLeft;
        rc.Width  -= dxLeft + dxRight;
        rc.Y      += dyTop;
        rc.Height -= dyTop + dyBottom;
      }

      Bounds = rc;

      // The clip region is the part of the box inside the designer's content area, moved into the
      // box's own coordinates so the editor does not draw outside that area.
      rc.Intersect(_designer.ContentRect.ToRectangle());
      rc.Offset(-Bounds.X, -Bounds.Y);
      Region = new Region(rc);

      // set text editor font:
      if (UserPrefs.UseCustomInplaceFont && UserPrefs.InplaceFont != null)
      {
        BackColor = Color.White;
        ForeColor = Color.Black;
        Font = UserPrefs.InplaceFont;
      }
      else
        fieldModel.ApplyFontAndColor(this);

      // A printable key starts new text containing just that character with the caret after it.
      // Control characters keep the field's existing text and select it all.
      if (pressedChar >= ' ')
      {
        Text = pressedChar.ToString(CultureInfo.CurrentCulture);
        Select(1, 0);
      }
      else
      {
        Text = fieldModel.Text;
        SelectAll();
      }

      Visible = true;
      Focus();
      _designer.OnInplaceEditingChanged(EventArgs.Empty);
    }

		public void EndEdit(bool cancel)
		{
			if (_editEnded)
				return;
			_editEnded = true;
			_editing = false;

			// A change is committed only when the edit is not cancelled, the field still exists
			// and allows editing, and the text actually differs.
			if (!cancel && _fld != null && _fld.Designer != null && 
          _fld.Designer.CanEditText && 
          Text != _fld.Designer.Text)
			{
				// Undo state is saved before the text changes, so an undo restores the previous
				// text.
				_designer.UndoSaveState();
				_fld.Designer.Text = Text;
				_designer.OnValuesChanged(ValuesChangedEventArgs.Default);
			}

			_fld = null;

			if (Focused)
				_designer.Focus();
			base.Visible = false;

			_designer.OnInplaceEditingChanged(EventArgs.Empty);
		}

		protected override void OnLostFocus(EventArgs e)
		{
			// Leaving the box always commits the current text.
			_editing = false;
			base.OnLostFocus (e);
			EndEdit(false);
		}

    public bool IsEditing
    {
      get { return _editing; }
    }

		protected override bool IsInputKey(Keys keyData)
		{
			// Tab and Shift+Tab are claimed as input keys so that they reach OnKeyDown instead of
			// moving focus between controls.
			if (keyData == Keys.Tab || keyData == (Keys.Tab | Keys.Shift))
				return true;
			return base.IsInputKey (keyData);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			if (e.KeyData == Keys.Tab)
			{
				// Focusing the designer triggers OnLostFocus, which commits the edit before the
				// next or previous item is selected.
				_designer.Focus();
				_designer.SelectNext(true);
			}
			else if (e.KeyData == (Keys.Tab | Keys.Shift))
			{
				_designer.Focus();
				_designer.SelectNext(false);
			}
			else if (e.KeyData == Keys.Escape)
			{
				// Clearing the field before focus moves leaves EndEdit with nothing to commit, so
				// Escape discards the text.
				_fld = null;
				_designer.Focus();
			}
			else
				base.OnKeyDown(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (e.KeyChar == '\t')		// this is to eliminate beeps if user presses Tab without processing Tab key press in TextBox
			{								// in that case OnKeyDown isn't called (surely!), so we need to pass Tab key processing to editor form
				EndEdit(false);
				_designer.Focus();
			}
			else
			{
				base.OnKeyPress (e);

				switch (e.KeyChar)
				{
					case '\r':
						EndEdit(false);
						_designer.Focus();
						break;
					// Character 27 is Escape, which ends the edit without committing.
					case (char)27:
						EndEdit(true);
						_designer.Focus();
						break;
				}
			}
		}
	}
