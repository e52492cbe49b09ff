using System;
using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using C1.Util.DX;

using C1.Win.FlexReport.FlexDesigner;

namespace C1.Win.FlexReport
{
    public partial class C1FlexReportDesigner
    {
        #region Properties

        /// <summary>
        /// Gets bounding rectangle of primary selection in client coords.
        /// </summary>
        public Rectangle PrimarySelectionToClient()
        {
            var pri = selectionManager.PrimarySelection;
            if (!pri.IsEmpty)
            {
                if (pri.IsField)
                {
                    return GetTargetItemRect(pri).ToRect().ToRectangle();
                }

                return GetTargetBandRect(pri).ToRect().ToRectangle();
            }

            // With no primary selection, the union of all highlighted bands is returned.
            // RectF.Empty is the starting value of the union.
            if (selectionManager.HighlightedCount > 0)
            {
                var rc = RectF.Empty;
                selectionManager.HighlightedBands.ToList().ForEach((s_) =>
                {
                    rc = RectF.Union(rc, GetTargetBandRect(s_));
                });

                return rc.ToRect().ToRectangle();
            }

            return Rectangle.Empty;
        }

        /// <summary>
        /// Gets a value indicating whether the grid is in inplace edit mode for a paragraph.
        /// </summary>
        [Browsable(false)]
        public bool IsInplaceParagraphEditing
        {
            get
            {
                return paragraphEditor.IsEditing;
            }
        }

        /// <summary>
        /// Terminates inplace editing for paragraph.
        /// </summary>
        /// <param name="cancel">
        /// A value indicating whether to cancel changes.
        /// </param>
        public void EndInplaceParagraphEditing(bool cancel)
        {
            if (!paragraphEditor.IsEditing)
                return;

            paragraphEditor.EndInPlaceEditing(cancel);
        }

        /// <summary>
        /// Gets a value indicating whether there is a label inplace editor active.
        /// </summary>
        [Browsable(false)]
        public bool IsInplaceEditing
        {
            get
            {
                return textEditor.IsEditing || paragraphEditor.IsEditing;
            }
        }

        /// <summary>
        /// Terminates current inplace operation which must be label editing or paragraph editing.
        /// </summary>
        /// <param name="cancel">
        /// A value indicating whether to cancel changes or commit them.
        /// </param>
        public void EndInplaceEditing(bool cancel)
        {
            if (textEditor.IsEditing)
            {
                textEditor.EndEdit(cancel);
            }
            else
            {
                if (!paragraphEditor.IsEditing)
                    return;

                paragraphEditor.EndInPlaceEditing(cancel);
            }
        }

        /// <summary>
        /// Gets a currently active inplace editor control embedded in the grid or null if no inplace editor currently active.
        /// </summary>
        /// <remarks>
        /// This property can be used by the host control to obtain native handle of the embedded control within so
        /// that keyboard messages dispatched by message queue can also be send to the embedded control which otherwise
        /// is inaccessible for inplace editing (paragraph editing).
        /// </remarks>
        [Browsable(false)]
        public Control ActiveInplaceEditor
        {
            get
            {
                if (textEditor.IsEditing)
                    return textEditor;

                if (paragraphEditor.IsEditing)
                    return paragraphEditor;

                return null;
            }
        }

        /// <summary>
        /// Ensures band properties consistent with the geometry of real items in report.
        /// </summary>
        public void ValidateReportGeometry()
        {
            var report = Report;
            if (report == null)
                return;

            // Skipped while a mouse action is active, so geometry isn't rewritten in the middle of
            // a drag. It runs again once the action ends.
            if (activeAction != null)
                return;

            var layout = report.Layout;
            double reportWidth = layout.Width;

            foreach (Section section in report.Sections)
            {
                double sectionWidth = reportWidth;
                // Free-layout sections span all columns, so their width limit is the column width
                // times the column count. The result is divided back afterwards. For example 3000
                // twips and 2 columns give a 6000 limit, and a field right edge of 7000 gives a
                // width of 3500.
                if (DesignerUtil.IsFreeLayoutSection(section))
                {
                    sectionWidth *= layout.Columns;
                }

                foreach (SubSection subSection in section.SubSections)
                {
                    double subSectionHeight = subSection.Height;

                    foreach (FieldBase field in subSection.Fields)
                    {
                        // Negative positions are clamped to 0. Fields are never moved to the left
                        // or up for any other reason.
                        if (field.Left < 0 || field.Top < 0)
                        {
                            field.Left = Math.Max(0, field.Left);
                            field.Top = Math.Max(0, field.Top);

                            // While changes are suspended, the geometry tracker entry for a
                            // changed field or subsection is dropped so stale cached geometry
                            // isn't reused.
                            if (suspendDepth > 0)
                            {
                                geometryTracker.RemoveField(section, subSection, field);
                            }
                        }

                        // Subsections and the report only grow here. Height becomes the greatest
                        // field bottom and width the greatest field right, and nothing is ever
                        // shrunk.
                        subSectionHeight = Math.Max(subSectionHeight, field.Bottom);
                        sectionWidth = Math.Max(sectionWidth, field.Right);
                    }

                    if (subSection.Height != subSectionHeight)
                    {
                        subSection.Height = subSectionHeight;

                        if (suspendDepth > 0)
                        {
                            geometryTracker.RemoveSubSection(section, subSection);
                        }
                    }
                }

                if (DesignerUtil.IsFreeLayoutSection(section))
                {
                    sectionWidth /= layout.Columns;
                }

                reportWidth = Math.Max(reportWidth, sectionWidth);
            }

            // Layout.Width is written only when it must increase.
            if (reportWidth > layout.Width)
            {
                layout.Width = reportWidth;
            }
        }

        /// <summary>
        /// Gets a number of sections of the report in the order of how they are displayed in the designer.
        /// </summary>
        /// <param name="report">
        /// Report to get sections from.
        /// </param>
        /// <returns>
        /// A number of sections.
        /// </returns>
        public static IEnumerable<Section> GetSectionsInDesignerOrder(C1FlexReport report)
        {
            // Label layouts show only the Detail section. Otherwise group headers follow the page
            // header in group order, and group footers come in reverse order so they nest around
            // Detail.
            bool labels = report.Layout.ColumnLayout == ColumnLayoutEnum.Labels;

            if (!labels)
            {
                // FindSection results are yielded as they are, so a missing section type may show
                // up as null in the sequence.
                yield return report.Sections.FindSection(SectionTypeEnum.Header);
                yield return report.Sections.FindSection(SectionTypeEnum.PageHeader);

                for (int igrp = 0; igrp < report.Groups.Count; igrp++)
                {
                    yield return report.Groups[igrp].SectionHeader;
                }
            }

            yield return report.Sections.FindSection(SectionTypeEnum.Detail);

            if (!labels)
            {
                for (int igrp = report.Groups.Count - 1; igrp >= 0; igrp--)
                {
                    yield return report.Groups[igrp].SectionFooter;
                }

                yield return report.Sections.FindSection(SectionTypeEnum.PageFooter);
                yield return report.Sections.FindSection(SectionTypeEnum.Footer);
            }
        }

        /// <summary>
        /// Gets a display name for the specified SubSection object.
        /// </summary>
        /// <param name="subSection">
        /// Subsection.
        /// </param>
        /// <returns>
        /// Returns a display name for specified SubSection object.
        /// For example, given a subsection within a header section, this method might
        /// return the display name "Header Section / Sub-Section B".
        /// </returns>
        public static string GetSubSectionDisplayName(SubSection subSection)
        {
            string subsecname = subSection.Name;
            if (string.IsNullOrEmpty(subsecname))
                subsecname = string.Format(Strings.UnnamedSubSectionFmt, ((char)('A' + subSection.Index)));

            return string.Format(Strings.SectionSubSectionCaptionFmt, subSection.ParentSection.Name, subsecname);
        }

        /// <summary>
        /// Gets a zero-based index of a grouping this section is associated with or -1 if section is not
        /// detail, group header or group footer.
        /// </summary>
        /// <param name="section"></param>
        /// <returns></returns>
        public static int GetGroupIdx(Section section)
        {
            C1FlexReport report = section.ParentReport;
            if (report == null) return -1;

            // Group sections are assumed to start at type value 5 and alternate header and footer,
            // so types 5 and 6 give group 0, and 7 and 8 give group 1. Types up to 4, or indices
            // past Groups.Count, give -1.
            int groupId = (int)section.Type > 4 ? ((int)section.Type - 5) / 2 : -1;
            if (groupId < 0 || groupId >= report.Groups.Count)
                return -1;

            return groupId;
        }

        /// <summary>
        /// Gets an object that describes a currently displayed value of a specified report object.
        /// This method is used mainly to support a tooltip functionality and may be used by the host application
        /// to create their own tooltip display. Note that this method does not return a more technical description
        /// of ReportObject object like "TextField at position (0,0)," which you can get with ReportObject.ToString()
        /// or ReportObject.GetUserDescription() methods.
        /// </summary>
        /// <param name="vro">
        /// Report object to get description for.
        /// </param>
        /// <returns>
        /// Text description of a report object displayed in the designer (e.g. field expression).
        /// </returns>
        public string GetReportObjectDescription(VisualReportObject vro)
        {
            if (vro == null)
                return string.Empty;

            VisualObjectDesigner2 l;
            if (descriptors.TryGetValue(vro, out l))
            {
                return l.Description;
            }

            return string.Empty;
        }

        /// <summary>
        /// Given a specified report field, gets an expression of a content script bound to the field, if any.
        /// </summary>
        /// <param name="field">
        /// ReportField to get script expression for.
        /// </param>
        /// <returns>
        /// Script expression.
        /// </returns>
        public ScriptEditorExpressionInfo GetScriptEditorExpressionInfo(FieldBase field)
        {
            if (field == null)
                return null;

            // The indexer throws if the field has no descriptor, unlike
            // GetReportObjectDescription, which uses TryGetValue.
            return ((DesignSourceItem)descriptors[field]).GetScriptEditorInfo();
        }

        /// <summary>
        /// Gets a value indicating whether the specified report field is data bound.
        /// </summary>
        /// <param name="field">
        /// Report field to get data bound state of.
        /// </param>
        /// <returns>
        /// Whether the specified field is data bound.
        /// </returns>
        public bool IsFieldDataBound(FieldBase field)
        {
            if (field == null)
                return false;

            return ((DesignSourceItem)descriptors[field]).IsDatabound;
        }

        public void DoCreateFieldWithMouse(object createFieldInfo)
        {
            pendingFieldInfo = createFieldInfo;
            mouseAction = MouseMoveAction.CreateField;
            Cursor = Cursors.Cross;
        }

        /// <summary>
        /// Gets a collection of actions that can be applied to the currently selected report object, if
        /// there is one.
        /// </summary>
        /// <returns>
        /// A collection of available actions for the currently selected report object, if there
        /// is one, or null.
        /// </returns>
        public ContextActionCollection GetContextActions()
        {
            if (paragraphEditor.IsEditing)
                return paragraphEditor.BuildContextActions();

            var fld = GetSelectedViews();
            if (fld.Count != 1)
                return null;

            return fld[0].GetContextActions();
        }

        /// <summary>
        /// Expands all report bands.
        /// </summary>
        public void ExpandAllBands()
        {
            bands.ForEach(b_ => b_.IsCollapsed = false);

            InvalidateRT(true);
        }

        /// <summary>
        /// Collapses all report bands.
        /// </summary>
        public void CollapseAllBands()
        {
            bands.ForEach(b_ => b_.IsCollapsed = true);

            InvalidateRT(true);
        }

        #endregion

        #region Editing operations

        #region Section

        /// <summary>
        /// Gets a value indicating whether the user can add another subsection by calling the DoAddSubsection method.
        /// </summary>
        [Browsable(false)]
        public bool CanAddSubSection
        {
            get
            {
                return !Locked && !IsInplaceEditing && GetCurrentSection() != null;
            }
        }

        /// <summary>
        /// Gets a section of currently selected objects or null if the selection covers
        /// multiple sections.
        /// </summary>
        /// <returns>
        /// Section instance or null.
        /// </returns>
        public Section GetCurrentSection()
        {
            // A single highlighted section with no selected objects is the current section. Mixing
            // highlight and selection, or highlighting several sections, gives null.
            if (selectionManager.HighlightedCount == 1)
            {
                if (selectionManager.SelectedCount == 0)
                    return SelectedSections.First();

                return null;
            }
            else if (selectionManager.HighlightedCount > 1)
            {
                return null;
            }

            if (selectionManager.SelectedCount == 0)
                return null;

            DesignTarget pri = selectionManager.PrimarySelection;

            int iband, iitem;
            if (!pri.GetBandAndModelIndices(this, out iband, out iitem))
                return null;

            // Every selected target must lie in one of the bands of the primary's section. One
            // target from another section makes the result null.
            var sectionBandTargets = bands[iband].GetSectionBands(this).Select((b_) => b_.Target).ToArray();

            if (pri.IsBand)
            {
                foreach (DesignTarget sel in selectionManager.SelectedBands)
                {
                    if (!sectionBandTargets.Contains(sel))
                        return null;
                }
            }
            else
            {
                foreach (DesignTarget sel in selectionManager.SelectedBands)
                {
                    int ib, ib2;
                    if (!sel.GetBandAndModelIndices(this, out ib, out ib2))
                        return null;

                    if (!(sectionBandTargets.Contains(bands[ib].Target)))
                        return null;
                }
            }

            return bands[iband].Layout.Context.ReportSection;
        }

        /// <overloads>
        /// Adds a new subsection with different parameters.
        /// </overloads>
        /// <summary>
        /// Adds a subsection to a section that makes part of current selection.
        /// </summary>
        /// <param name="height">Height of added subsection in twips.</param>
        public void DoAddSubSection(double height = 1440)
        {
            if (Locked)
                return;

            var section = GetCurrentSection();
            if (section != null)
            {
                DoAddSubSection(section, height);
            }
        }

        /// <summary>
        /// Gets a value indicating whether the user can delete a subsection by calling the DoDeleteSubSection method.
        /// </summary>
        [Browsable(false)]
        public bool CanDeleteSubSection
        {
            get
            {
                if (Locked)
                    return false;

                if (IsInplaceEditing)
                    return false;

                if (!selectionManager.PrimarySelection.IsBand)
                    return false;

                var subSection = SelectedSubSections.FirstOrDefault();
                if (subSection == null)
                    return false;

                // A section must keep at least one subsection.
                return subSection.ParentSection.SubSections.Count > 1;
            }
        }

        public void DoDeleteSubSection()
        {
            if (!CanDeleteSubSection)
                return;

            DoDeleteSelection();
        }

        [Browsable(false)]
        public bool CanMoveSubSection(bool down)
        {
            if (Locked)
                return false;

            if (IsInplaceEditing)
                return false;

            if (!selectionManager.PrimarySelection.IsBand)
                return false;

            var subSection = SelectedSubSections.FirstOrDefault();
            if (subSection == null)
                return false;

            // The move stays within the section's subsection list.
            if (down)
                return subSection.Index + 1 < subSection.ParentSection.SubSections.Count;
            else
                return subSection.Index > 0;
        }

        public void DoMoveSubSection(bool down)
        {
            if (!CanMoveSubSection(down))
                return;

            UndoSaveState();

            var subSection = SelectedSubSections.FirstOrDefault();
            int index = subSection.Index;
            subSection.ParentSection.SubSections.Move(index, index + (down ? +1 : -1));

            // Bands are rebuilt after the reorder, so the moved subsection is selected again by
            // object rather than by its old band.
            UpdateFromReport();

            SelectSubSection(subSection, true, true);

            InvalidateRT(true);
        }

        #endregion Section

        /// <overloads>
        /// Inserts a new subsection with different parameters.
        /// </overloads>
        /// <summary>
        /// Adds a subsection to a specified section.
        /// </summary>
        /// <param name="section">Section to add subsection to.</param>
        /// <param name="height">Height of added subsection in twips.</param>
        public void DoAddSubSection(Section section, double height)
        {
            UndoSaveState();
            // Suspended while adding, so band creation and selection don't raise intermediate
            // notifications. One ValuesChanged follows.
            suspendDepth++;
            try
            {
                SubSection newsubsection = section.SubSections.Add();
                newsubsection.Height = height;

                var pat = AddBand(newsubsection);

                selectionManager.SelectBand(pat.Target, true, true);
            }
            finally
            {
                suspendDepth--;
            }
            OnValuesChanged(ValuesChangedEventArgs.Default);
            InvalidateRT(true);
        }

        #endregion

        #region Selection

        /// <summary>
        /// Deselects objects by pressing 'Escape' key.
        /// </summary>
        public void DoEscape()
        {
            if (IsInplaceEditing)
            {
                EndInplaceEditing(true);
                return;
            }

            // Only when no drag or mouse action was running does Escape widen the selection.
            // Otherwise it just cancels the action.
            bool mouseForceUp = activeAction == null && mouseAction == MouseMoveAction.None;

            CancelMouseOperation();

            if (mouseForceUp)
            {
                // change selection to a wider one

                if (selectionManager.PrimarySelection.IsField)
                {
                    // Escape widens in steps. Several items narrow to the primary alone, and one
                    // item widens to its subsection. Several subsections narrow to the primary,
                    // and one subsection widens to its section. Finally the selection is cleared.
                    if (selectionManager.SelectedCount > 1)
                    {
                        selectionManager.SelectBand(selectionManager.PrimarySelection, true, true);

                        return;
                    }

                    // select containing subsection
                    var containingBand = bands.Find((band_) =>
                    {
                        return band_.Items.Any(item_ => item_.Content == selectionManager.PrimarySelection);
                    });

                    selectionManager.SelectBand(containingBand.Target, true, true);
                }
                else if (selectionManager.PrimarySelection.IsBand)
                {
                    if (selectionManager.SelectedCount > 1)
                    {
                        selectionManager.SelectBand(selectionManager.PrimarySelection, true, true);

                        return;
                    }

                    if (selectionManager.SelectedCount == 1)
                    {
                        selectionManager.SelectBandGroup(selectionManager.PrimarySelection, true, true);

                        return;
                    }

                    if (selectionManager.HighlightedCount > 1)
                    {
                        selectionManager.SelectBandGroup(selectionManager.PrimarySelection, true, true);

                        return;
                    }

                    // can't go any higher
                    selectionManager.ClearSelection();
                }
                else
                {
                    //nothing is selected
                    selectionManager.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Cancels mouse operation in progress.
        /// </summary>
        public void CancelMouseOperation()
        {
            EndTrackSelection(true);
        }

        /// <overloads>
        /// Selects an object.
        /// </overloads>
        /// <summary>
        /// Selects specified field.
        /// </summary>
        /// <param name="field">Field to select.</param>
        /// <param name="clear">Whether select clears current selection.</param>
        /// <param name="primary">Whether select marks object as primary selection.</param>
        public bool SelectField(FieldBase field, bool clear, bool primary, bool toggle = true)
        {
            var item = FindItemForField(field);
            if (item != null)
            {
                // Without clear and without toggle, an item that is already selected is left alone
                // rather than toggled off.
                if (!clear && !toggle && selectionManager.IsSelected(item.Content))
                    return true;

                selectionManager.SelectBand(item.Content, clear, primary);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Selects specified subsection.
        /// </summary>
        /// <param name="subSection">Subsection to select.</param>
        /// <param name="clear">Whether select clears current selection.</param>
        /// <param name="primary">Whether select marks object as primary selection.</param>
        public bool SelectSubSection(SubSection subSection, bool clear, bool primary)
        {
            var band = bands.Find((band_) =>
            {
                return band_.Layout.Section == subSection;
            });

            if (band != null)
            {
                selectionManager.SelectBand(band.Target, clear, primary);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Selects specified section.
        /// </summary>
        /// <param name="section">Section to select.</param>
        /// <param name="clear">Whether select clears current selection.</param>
        /// <param name="primary">Whether select marks object as primary selection.</param>
        public bool SelectSection(Section section, bool clear, bool primary)
        {
            var band = bands.Find((band_) =>
            {
                return band_.Layout.Context.ReportSection == section;
            });

            if (band != null)
            {
                selectionManager.SelectBandGroup(band.Target, clear, primary);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Clears selection.
        /// </summary>
        public bool SelectNone()
        {
            return selectionManager.ClearSelection();
        }

        /// <summary>
        /// Notifies the designer that all objects should be selected.
        /// </summary>
        public void SelectAll()
        {
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.SelectAll();
            }
            else
            {
                SelectAllFields();
            }
        }

        /// <summary>
        /// Selects all report controls if possible.
        /// </summary>
        public void SelectAllFields()
        {
            var selFields = selectionManager.SelectedBands.ToList();
            var selBands = selectionManager.HighlightedBands.ToList();
            var selSubSections = selectionManager.SelectedBands.Where(id_ => id_.IsBand).ToList();

            var primary = selectionManager.PrimarySelection;
            selectionManager.ClearSelection();

            var itemTargets = new List<DesignTarget>();

            if (selBands.Count > 0)
            {
                foreach (DesignTarget bid in selBands)
                {
                    ReportBand band = bid.GetBand(this);
                    if (band != null)
                    {
                        itemTargets.AddRange(band.GetSectionBands(this).SelectMany(bnd_ => bnd_.Items.Select((item_) => item_.Content)));
                    }
                }
            }
            else if (selSubSections.Count > 0)
            {
                foreach (DesignTarget bid in selSubSections)
                {
                    ReportBand band = bid.GetBand(this);
                    if (band != null)
                    {
                        itemTargets.AddRange(band.Items.Select((item_) => item_.Content));
                    }
                }
            }
            else
            {
                // report-level ... everything goes

                ReportBand band = primary.GetBand(this);
                if (band != null)
                {
                    itemTargets.AddRange(band.Items.Select((item_) => item_.Content));
                }
                else
                {
                    bands.ForEach((band_) =>
                    {
                        itemTargets.AddRange(band_.Items.Select((item_) => item_.Content));
                    });
                }
            }

            // Compares the current selection with the computed scope. If Select All is repeated on
            // a selection that already covers the scope, it widens to every item in the report.
            bool identical = selFields.Count == itemTargets.Count;
            if (identical)
            {
                for (int i = 0; i < selFields.Count; i++)
                {
                    if (!itemTargets.Contains(selFields[i]))
                    {
                        identical = false;
                        break;
                    }
                }
            }

            if (!identical)
            {
                foreach (var itemTarget in itemTargets)
                {
                    selectionManager.SelectBand(itemTarget, false, false);
                }
            }
            else
            {
                foreach (var band in bands)
                {
                    foreach (var item in band.Items)
                    {
                        selectionManager.SelectBand(item.Content, false, false);
                    }
                }
            }

            // restore primary selection
            if (primary.IsField && primary != selectionManager.PrimarySelection)
            {
                selectionManager.SelectBand(primary, false, true);
            }
        }

        #endregion

        #region Spatial signal

        /// <summary>
        /// Gets a field located at specified point (in design client coordinates) or null if
        /// there is no field located at the specified point.
        /// </summary>
        /// <param name="x">
        /// X coordinate.
        /// </param>
        /// <param name="y">
        /// Y coordinate.
        /// </param>
        /// <returns>
        /// FlexReportField at the specified location or null.
        /// </returns>
        public FieldBase GetFieldAtPoint(int x, int y)
        {
            var info = HitTest2(x, y, false, 4);
            if (info.SubItemIndex < 0)
            {
                return null;
            }

            return bands[info.BandIndex].Items[info.SubItemIndex].Item.Field;
        }

        /// <summary>
        /// Gets a sub section located at specified point (in design client coordinates) or null if
        /// there is no sub section located at the specified point.
        /// </summary>
        /// <param name="x">
        /// X coordinate.
        /// </param>
        /// <param name="y">
        /// Y coordinate.
        /// </param>
        /// <returns>
        /// SubSection at the specified location or null.
        /// </returns>
        public SubSection GetSubSectionAtPoint(int x, int y)
        {
            var info = HitTest2(x, y, false, 4);
            if (info.BandIndex < 0)
            {
                return null;
            }

            return bands[info.BandIndex].Layout.Section;
        }

        #endregion

        #region Undo

        public void UndoClear()
        {
            undoQueue.Clear();
        }

        [Browsable(false)]
        public bool CanUndo
        {
            get
            {
                if (paragraphEditor.IsEditing)
                    return paragraphEditor.CanUndo;

                return undoQueue.CanUndo;
            }
        }

        [Browsable(false)]
        public bool CanRedo
        {
            get
            {
                if (paragraphEditor.IsEditing)
                    return paragraphEditor.CanRedo;

                return undoQueue.CanRedo;
            }
        }

        public void UndoSaveState()
        {
            undoQueue.Capture();
        }

        public void UndoUndo()
        {
            // Undo goes to the active in-place editor first. Redo has no label-editor branch and
            // goes to the paragraph editor or to the report history.
            if (textEditor.IsEditing)
            {
                textEditor.Undo();
                return;
            }

            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.Undo();
                return;
            }

            // Selection updates are batched, and bands are rebuilt in finally even if Undo throws,
            // so the view always matches the report state.
            selectionManager.BeginUpdate();

            suspendDepth++;

            bool undone = true;
            try
            {
                undoQueue.Undo(out undone);
            }
            finally
            {
                suspendDepth--;

                RebuildBands(Report);

                selectionManager.EndUpdate();
            }

            OnValuesChanged(new ValuesChangedEventArgs(ValuesChangedEventArgs.ChangeCause.Undo, undone));
        }

        public void UndoRedo()
        {
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.Redo();
                return;
            }

            selectionManager.BeginUpdate();

            suspendDepth++;

            bool redone = true;
            try
            {
                undoQueue.Redo(out redone);
            }
            finally
            {
                suspendDepth--;

                RebuildBands(Report);

                selectionManager.EndUpdate();
            }

            OnValuesChanged(new ValuesChangedEventArgs(ValuesChangedEventArgs.ChangeCause.Redo, redone));
        }

        public object Undo_CreateSavedState(bool suspendChanges = true)
        {
            if (suspendChanges)
            {
                // Opening a saved state sets suspendDepth to exactly 1. It must be at 0 before.
                // Push or Discard then requires 1 and resets it to 0, so the calls must come in
                // pairs and can't nest.
                if (suspendDepth != 0)
                    throw new InvalidOperationException(Strings.Exception_Undo_CreateSavedState);
                suspendDepth = 1;
            }
            return undoQueue.SaveState();
        }

        public void Undo_PushSavedState(object state, bool suspendChanges = true)
        {
            if (suspendChanges)
            {
                if (suspendDepth != 1)
                    throw new InvalidOperationException(Strings.Exception_Undo_PushSavedState);
                suspendDepth = 0;
            }
            undoQueue.RestoreState(state);

            if (suspendChanges)
            {
                // ValuesChanged is raised only when this pair owned the suspension.
                OnValuesChanged(ValuesChangedEventArgs.Default);
            }
        }

        public void Undo_DiscardSavedState(object state, bool suspendChanges = true)
        {
            if (suspendChanges)
            {
                if (suspendDepth != 1)
                    throw new InvalidOperationException(Strings.Exception_Undo_DiscardSavedState);
                suspendDepth = 0;
            }
            undoQueue.ReleaseState(state);
        }
        #endregion

        #region Scrolling

        public bool Scroll(float dx, float dy)
        {
            return ScrollTo(scrollOffset.X + dx, scrollOffset.Y + dy);
        }

        public bool ScrollTo(float x, float y)
        {
            // Repaints and scroll-bar updates happen only when clamping actually changed the
            // offset.
            if (ClampScrollOffset(x, y))
            {
                InvalidateRT(true);
                UpdateScrollBars();
                return true;
            }

            return false;
        }

        public bool ScrollVSmall(bool down)
        {
            // Positive deltas move content down and right, so scrolling "down" uses a negative
            // delta.
            return Scroll(0, down ? -4 : 4);
        }

        public bool ScrollVPage(bool down)
        {
            // A page step is the visible size less a 16-pixel overlap. For example a 500-high
            // content area scrolls 484.
            int smallChange = ContentRect.Height - 16;
            return Scroll(0, down ? -smallChange : smallChange);
        }

        public bool ScrollHSmall(bool right)
        {
            return Scroll(right ? -4 : 4, 0);
        }

        public bool ScrollHPage(bool right)
        {
            int smallChange = ContentRect.Width - 16;
            return Scroll(right ? -smallChange : smallChange, 0);
        }

        #endregion

        #region Misc

        public bool SelectNext(bool forward = true)
        {
            if (NavigateSelection(forward, true))
            {
                ScrollToSelection();
                return true;
            }

            return false;
        }

        public void SelectFirst()
        {
            SelectFirstBand();
            ScrollToSelection();
            InvalidateRT(true);
        }

        public void SelectLast()
        {
            SelectLastBand();
            ScrollToSelection();
            InvalidateRT(true);
        }

        public void ScrollToSelection()
        {
            if (!selectionManager.HasNoSelection)
            {
                ScrollIntoView(selectionManager.PrimarySelection);
            }
            else if (selectionManager.HighlightedCount > 0)
            {
                ScrollIntoView(selectionManager.HighlightedBands.First());
            }
        }

        public void ExpandSelected(bool collapse)
        {
            var selectedBands = selectionManager.SelectedBands.Where((id_) => id_.IsBand).Select(b_ => b_.GetBand(this));

            if (selectedBands.Any())
            {
                foreach (var band in selectedBands)
                {
                    band.IsCollapsed = collapse;
                }

                InvalidateRT(true);
            }
            else
            {
                // With no selected subsections, highlighted sections are expanded or collapsed as
                // a whole, including all their bands.
                var highlightedBands = selectionManager.HighlightedBands.Select(b_ => b_.GetBand(this));

                if (highlightedBands.Any())
                {
                    foreach (var highlighted in highlightedBands)
                    {
                        foreach (var band in highlighted.GetSectionBands(this))
                        {
                            band.IsCollapsed = collapse;
                        }
                    }

                    InvalidateRT(true);
                }
            }
        }

        public bool ResizeSelection(float dx, float dy)
        {
            if (Locked)
                return false;

            // A zero delta returns false without raising ValuesChanged, so callers can tell that
            // nothing happened.
            if (dx == 0f && dy == 0f)
                return false;

            // Outer suspension around the apply step and the geometry validation. Change
            // notification and repaint come only after the depth is restored.
            suspendDepth++;

            try
            {
                ApplyResize(dx, dy);

                // resize selection can cause content "displacement" to the right
                // and down while nothing changes to left-top, just more space is
                // added at right-bottom corner. If report geometry would not be
                // validated, this would cause no effect
                ValidateReportGeometry();
            }
            finally
            {
                suspendDepth--;
            }

            OnValuesChanged(ValuesChangedEventArgs.Default);

            InvalidateRT(true);
            UpdateScrollBars();

            return true;
        }

        internal void ApplyResize(float dx, float dy)
        {
            // Raises suspendDepth for the whole resize. It is restored only on normal exit, so an
            // exception from SetSize or SetHeight leaves the depth raised.
            suspendDepth++;
            foreach (var bid in selectionManager.SelectedBands)
            {
                int b, i;
                if (bid.GetBandAndModelIndices(this, out b, out i))
                {
                    var band = bands[b];

                    if (bid.IsField)
                    {
                        var item = band.Items[i];
                        // Each size is clamped to 0, so a large negative delta collapses an item
                        // instead of giving it a negative size.
                        item.Item.SetSize(Math.Max(item.Item.Bounds.Width + dx, 0), Math.Max(item.Item.Bounds.Height + dy, 0));
                    }
                    else
                    {
                        // For a band target, dy changes the subsection height and dx changes the
                        // width of the containing section context. With several selected bands,
                        // each one applies dx again.
                        var layout = band.Layout;
                        layout.SetHeight(Math.Max(band.Height + dy, 0));
                        layout.Context.SetWidth(Math.Max(layout.Context.Width + dx, 0));
                    }
                }
            }
            suspendDepth--;
        }

        public bool MoveSelection(float dx, float dy)
        {
            if (Locked)
                return false;

            if (dx == 0f && dy == 0f)
                return false;

            suspendDepth++;

            try
            {
                ApplyMove(dx, dy, false);
                ValidateReportGeometry();
            }
            finally
            {
                suspendDepth--;
            }

            OnValuesChanged(ValuesChangedEventArgs.Default);

            InvalidateRT(true);
            UpdateScrollBars();

            return true;
        }

        internal void ApplyMove(float dx, float dy, bool tiled)
        {
            suspendDepth++;
            // Only items are moved. Selected bands are skipped, and targets whose indices can't be
            // resolved give null and are ignored.
            foreach (var indices in selectionManager.SelectedBands.Where(id_ => id_.IsField)
                .Select(bid_ => bid_.GetBandAndModelIndices(this)))
            {
                if (indices != null)
                {
                    var band = bands[indices.Item1];
                    var item = band.Items[indices.Item2];
                    var rc = item.Item.Bounds;
                    if (!tiled)
                    {
                        item.Item.SetLocation(rc.X + dx, rc.Y + dy);
                    }
                    else
                    {
                        // Tiled move works on the item's vertical centre: y is the new top plus
                        // half the height, so the item changes band only when its midpoint
                        // crosses a band boundary. For example a 200-high item moved to top 950
                        // has its centre at 1050.
                        float y = rc.Y + dy;
                        float halfHeight = rc.Height / 2f;
                        int bandId = indices.Item1;

                        y += halfHeight;

                        if (dy > 0)
                        {
                            // Moving down: bandybottom starts at the current band's height and
                            // grows by each following band's caption (scaled back by ZoomFactor)
                            // plus its height, until it passes y or the last band is reached.
                            float bandybottom = band.Height;
                            while (y > bandybottom)
                            {
                                if (bandId >= bands.Count - 1)
                                    break;

                                bandId++;

                                bandybottom += bands[bandId].CaptionHeight / ZoomFactor;
                                bandybottom += bands[bandId].Height;
                            }

                            // An item is never moved into a collapsed band. Then it stays in its
                            // own band and is only shifted by dx and dy.
                            if (bandId != indices.Item1 && !bands[bandId].IsCollapsed)
                            {
                                // Rebases y to the target band's own top. bandybottom minus that
                                // band's height is the offset of its top from the source band's
                                // top, so subtracting it gives a y local to the target band.
                                y += bands[bandId].Height - bandybottom;
                                MoveItem(indices.Item1, indices.Item2, bandId);
                            }

                            // halfHeight is subtracted again so the centre-based y becomes the item's
                            // new top.
                            item.Item.SetLocation(rc.X + dx, y - halfHeight);
                        }
                        else if (dy < 0)
                        {
                            // Moving up: bandytop starts at 0, the top of the current band. Each
                            // step back subtracts the current band's caption and then the previous
                            // band's height, so bandytop stays the offset of the candidate band's
                            // top.
                            float bandytop = 0;
                            while (y < bandytop)
                            {
                                if (bandId < 1)
                                    break;

                                // The caption is subtracted before the index moves because the
                                // caption belongs to the band being left, which is drawn above its
                                // own body.
                                bandytop -= bands[bandId].CaptionHeight / ZoomFactor;

                                bandId--;

                                bandytop -= bands[bandId].Height;
                            }

                            if (bandId != indices.Item1 && !bands[bandId].IsCollapsed)
                            {
                                // bandytop is negative here, so subtracting it turns y into a
                                // coordinate local to the target band's top.
                                y -= bandytop;
                                MoveItem(indices.Item1, indices.Item2, bandId);
                            }

                            item.Item.SetLocation(rc.X + dx, y - halfHeight);
                        }
                        else
                        {
                            // With dy equal to zero the item can't cross bands, so this is a
                            // plain horizontal shift.
                            item.Item.SetLocation(rc.X + dx, rc.Y + dy);
                        }
                    }
                }
            }
            suspendDepth--;
        }

        public bool DeleteSelection()
        {
            // The first resolvable target picks the band to select after deletion, along with a
            // fallback band. If that band itself is removed, the fallback's section is selected
            // instead.
            int defaultBand = -1;

            int snap = -1;

            foreach (var bid in selectionManager.SelectedBands)
            {
                int b, i;
                if (bid.GetBandAndModelIndices(this, out b, out i))
                {
                    // The indices are resolved during removal. They are assumed to stay valid
                    // while earlier targets are being removed.
                    if (defaultBand == -1)
                    {
                        snap = b;
                        defaultBand = bands[snap].GetFallbackIndex(this);
                    }

                    if (bid.IsField)
                    {
                        RemoveItem(b, i);
                    }
                    else if (RemoveBand(b))
                    {
                        if (b == snap)
                            snap = -1;
                        else if (b < snap)
                            snap--;

                        if (b < defaultBand)
                            defaultBand--;
                    }
                }
            }

            if (snap != -1)
            {
                selectionManager.SelectBand(bands[snap].Target, true, true);
            }
            else if (defaultBand != -1)
            {
                selectionManager.SelectBandGroup(bands[defaultBand].Target, true, true);
            }
            else
            {
                selectionManager.ClearSelection();
            }

            OnValuesChanged(ValuesChangedEventArgs.Default);

            return true;
        }

        #endregion

        #region Clipboard

        [Browsable(false)]
        public bool CanCut
        {
            get
            {
                if (paragraphEditor.IsEditing)
                    return !string.IsNullOrEmpty(paragraphEditor.SelectedText);

                return clipboard.CanCut;
            }
        }

        [Browsable(false)]
        public bool CanCopy
        {
            get
            {
                if (paragraphEditor.IsEditing)
                    return !string.IsNullOrEmpty(paragraphEditor.SelectedText);

                return clipboard.CanCopy;
            }
        }

        [Browsable(false)]
        public bool CanPaste
        {
            get
            {
                if (paragraphEditor.IsEditing)
                {
                    // Paste is allowed while editing if the editor accepts either plain text or
                    // RTF.
                    var textFormat = DataFormats.GetFormat(DataFormats.Text);
                    if (paragraphEditor.CanPaste(textFormat))
                    {
                        return true;
                    }
                    var rtfFormat = DataFormats.GetFormat(DataFormats.Rtf);
                    if (paragraphEditor.CanPaste(rtfFormat))
                    {
                        return true;
                    }
                    return false;
                }

                return clipboard.CanPaste;
            }
        }

        [Browsable(false)]
        public bool CanDelete
        {
            get
            {
                return clipboard.CanDelete;
            }
        }

        public void DoCut()
        {
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.CutSelection(); return;
            }

            // An undo state is saved only when the clipboard reports the action is possible, so an
            // unavailable cut or paste doesn't add an empty undo step.
            if (clipboard.CanCut)
            {
                UndoSaveState();
            }

            clipboard.Cut();
        }

        public void DoCopy()
        {
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.CopySelection(); return;
            }

            clipboard.Copy();
        }

        public void DoPaste()
        {
            if (paragraphEditor.IsEditing)
            {
                paragraphEditor.Paste(); return;
            }

            if (clipboard.CanPaste)
            {
                UndoSaveState();
            }

            clipboard.Paste();
        }

        public void DoDeleteSelection()
        {
            if (paragraphEditor.IsEditing)
            {
                // In text editing, delete clears only selected text and never removes report
                // objects.
                if (!string.IsNullOrEmpty(paragraphEditor.SelectedText))
                    paragraphEditor.SelectedText = string.Empty;

                return;
            }

            if (clipboard.CanDelete)
            {
                UndoSaveState();
            }

            DeleteSelection();
        }
        #endregion
    }
}
