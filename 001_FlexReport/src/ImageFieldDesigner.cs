/*
 * Design-time wrapper for an ImageField. It exposes the field's picture to the designer's context
 * menu, its description text and its drawing, and it routes picture changes through the designer's
 * undo calls. The picture is understood only when it is a PictureHolder. The holder's Type decides
 * whether the field counts as data-bound, whether the picture can be cleared and what the
 * description shows.
 */
using System;
using System.Drawing;
using C1.Win.C1Command;
using C1.Win.C1Document.Util;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;
using C1.Win.Interop;

internal class ImageFieldDesigner : DesignSourceItem
{
    public ImageFieldDesigner(C1FlexReportDesigner host, ImageField field) :
        base(host, field)
    {
    }

    public new ImageField Field
    {
        get { return (ImageField)base.Field; }
    }

    public override void ResetState()
    {
        // When the host supplies a picture editor, resetting opens that editor instead of the base
        // reset. The base behaviour runs only when there is no such service.
        if (Designer.HostServices.GetPictureHolderEditorService() != null)
        {
            EditPicture();
            return;
        }
        base.ResetState();
    }

    public override ContextActionCollection GetContextActions()
    {
        ContextActionCollection actions = new ContextActionCollection();

        C1Command cmd = new C1Command();
        cmd.Text = Strings.FieldDesigners.ImageField.ContextMenu_EditPicture;
        cmd.Click += (s_, e_) => { EditPicture(); };
        actions.Items.Add(cmd);

        cmd = new C1Command();
        cmd.Text = Strings.FieldDesigners.ImageField.ContextMenu_ClearPicture;
        // Clear is enabled only for a PictureHolder whose Type is not String. A null picture, a
        // non-holder object or a String holder leaves the command in the menu but disabled.
        PictureHolder ph = this.Field.Picture as PictureHolder;
        if (ph != null && ph.Type != PictureHolderType.String)
        {
            cmd.Click += (s_, e_) => { ClearPicture(); };
        }
        else
        {
            cmd.Enabled = false;
        }
        actions.Items.Add(cmd);

        return actions;
    }

    public override string Description
    {
        get
        {
            object obj = this.Field.Picture;
            // The fallback text is the empty marker for a null picture and the unknown marker for
            // any object that is not a PictureHolder. A holder replaces both with its Type name,
            // e.g. Expression.
            string s = (obj == null) ? Strings.FieldDesigners.Common.EmptyInParens : Strings.FieldDesigners.Common.UnknownInParens;

            PictureHolder ph = obj as PictureHolder;
            if (ph != null)
            {
                s = ph.Type.ToString();
            }

            return string.Format(Strings.FieldDesigners.ImageField.DescriptionFmt, s);
        }
    }

    public override bool IsDatabound
    {
        get
        {
            object obj = this.Field.Picture;
            if (obj == null)
            {
                return false;
            }
            PictureHolder ph = obj as PictureHolder;
            if (ph == null)
            {
                return false;
            }
            // Only an Expression holder counts as data-bound; null pictures and non-holder
            // pictures return false.
            return ph.Type == PictureHolderType.Expression;
        }
    }

    public override void CopyPropertiesFrom(FieldBase field)
    {
        base.CopyPropertiesFrom(field);

        ImageField ifield = field as ImageField;
        if (ifield == null)
        {
            return;
        }
        // Only alignment and scale are copied from another ImageField, and the picture itself is
        // left unchanged. Other field types contribute just what the base copies.
        this.Field.PictureAlign = ifield.PictureAlign;
        this.Field.PictureScale = ifield.PictureScale;
    }

    protected override void OnDrawContent(C1DXGraphics g, ref DrawArgs context)
    {
        Image img = null;
        PictureHolder ph = this.Field.Picture as PictureHolder;
        if (ph != null)
        {
            img = ph.Image;
        }
        DrawPicture(g, ref context, img, ph, this.Field.PictureScale, this.Field.PictureAlign, C1Colors.Black);
    }

    private void EditPicture()
    {
        IPictureHolderEditorService s = Designer.HostServices.GetPictureHolderEditorService();
        if (s == null)
        {
            return;
        }
        // The undo snapshot is taken before the editor runs, so it captures the old picture. It is
        // pushed only when the editor reports a change and is discarded on cancel, so a cancelled
        // edit leaves no undo entry.
        object state = Designer.Undo_CreateSavedState(true);

        object picture;
        if (s.EditPictureHolder(this.Field, "Picture", this.Field.Picture, true, out picture))
        {
            Designer.Undo_PushSavedState(state, true);
            this.Field.Picture = picture;
        }
        else
        {
            Designer.Undo_DiscardSavedState(state, true);
        }
    }

    private void ClearPicture()
    {
        // State is saved before Picture is set to null, so the clear can be undone.
        Designer.UndoSaveState();

        this.Field.Picture = null;
    }
}
