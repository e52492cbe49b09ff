using System;
using System.Collections.Generic;
using C1.Win.FlexReport;
using C1.Win.FlexReport.FlexDesigner;

/* This class keeps snapshots of the report definition so that
 * report designer actions can be undone and redone.
 */
internal class DesignerCommandQueue
{

    #region Data
    private C1FlexReportDesigner _form;
    private List<ReportSnapshot> _items;

    /// <summary>
    /// Index into _items, kept between 0 and _items.Count. Equal to Count means the live report has
    /// not been captured yet. Snapshots below it can be undone to.
    /// </summary>
    private int _currentPointer;
    private bool _enabled = true;
    private const int MaxUndoPoints = 40; /* maximum copies of the Report to keep in Undo/Redo buffers. */
    #endregion
    #region Constructor
    internal DesignerCommandQueue(C1FlexReportDesigner form)
    {
        _form = form;
        _items = new List<ReportSnapshot>();
        _currentPointer = 0;
        _enabled = true;
    }
    #endregion
    #region Public Methods
    public bool Enabled
    {
        get
        {
            return _enabled;
        }
        set
        {
            // Any real change of Enabled discards the whole history; assigning the same value
            // keeps it.
            if (value != _enabled)
            {
                _enabled = value;
                Clear();
            }
        }
    }

    public void Clear()
    {
        _items.Clear();
        _currentPointer = 0;
    }


    /// <summary>
    /// call this to determine if there are changes to undo.
    /// </summary>
    public bool CanUndo
    {
        get
        {
            //make sure the engine is enabled before allowing an undo
            //list to be made, or report is disposed.

            if (!_enabled || _form.Report == null)
                return false;

            return (_currentPointer > 0);
        }
    }

    public bool Undo(out bool suspendOp)
    {
        suspendOp = true;
        if (!CanUndo)
            return false;
        /* first, we snap the current state -- this could potentially blow
         * away later states that have been undone. */
        if (_currentPointer == _items.Count)
        {
            //save current pointer
            int curr = _currentPointer;//convenience
            Capture();
            _currentPointer = Math.Min(curr, _items.Count - 1);	//restore the pointer, allowing for a dropped oldest item
        }
        _currentPointer--;			//back the pointer up to the current state

        // suspendOp gets the restored snapshot's IsDirty, or false if the index was out of range
        // or the report was gone.
        suspendOp = RestoreReport(_currentPointer);
        return true;
    }


    public bool CanRedo
    {
        get
        {
            // make sure the engine is enabled before allowing an redo
            // list to be made, or report is disposed.
            if (!_enabled || _form.Report == null)
                return false;


            // The item at the pointer is the state last restored, so Redo needs at least one item
            // above it.
            return (_currentPointer < _items.Count - 1);
        }
    }

    public bool Redo(out bool suspendOp)
    {
        suspendOp = true;
        if (!CanRedo)
            return false;

        _currentPointer++;

        suspendOp = RestoreReport(_currentPointer);
        return true;
    }

    /// <summary>
    /// Saves the current Report definition to an in-memory structure.
    /// Returns true if this was done, false otherwise.
    /// </summary>
    public bool Capture()
    {
        return TakeSnapshot(GetReport());
    }
    #endregion
    #region Private and Internal

    /// <summary>
    /// Creates a snapshot of the current Report definition.
    /// </summary>
    private ReportSnapshot GetReport()
    {
        return new ReportSnapshot(_form);
    }

    /// <summary>
    /// This method inserts the C1Report into the list of stored Reports,
    /// optimizing support for the Undo and Redo features. 
    /// Returns true, if the operation was successful, false otherwise.
    /// </summary>
    private bool TakeSnapshot(ReportSnapshot snapshot)
    {
        if (!_enabled)
            return false;

        if (_form.Report == null)
            return false;


        /* get rid of states we have undone and don't mean
         * to save anymore */
        while (_items.Count > _currentPointer)
        {
            _items[_items.Count - 1].Release(_form);
            _items.RemoveAt(_items.Count - 1);
        }


        /* get rid of enough to be under the max */
        while (_items.Count >= MaxUndoPoints)
        {
            _items[0].Release(_form);
            _items.RemoveAt(0);
        }

        _items.Add(snapshot);
        _currentPointer = _items.Count;
        return true;
    }

    #region For Inside Events of Messages
    /// <summary>
    /// save state
    /// </summary>
    internal object SaveState()
    {
        // The returned snapshot is not in the list yet. Pass it to RestoreState or ReleaseState,
        // or its report copy is never released.
        return GetReport();
    }

    /// <summary>
    /// add a previously saved state to the undo list
    /// </summary>
    internal void RestoreState(object snapshot)
    {
        // Throws while disabled or when the report is null. The snapshot is then not released
        // here.
        if (!this.TakeSnapshot((ReportSnapshot)snapshot))
        {
            throw new InvalidOperationException();
        }
    }

    /// <summary>
    /// don't save state
    /// </summary>
    internal void ReleaseState(object snapshot)
    {
        ((ReportSnapshot)snapshot).Release(_form);
    }
    #endregion

    /// <summary>
    /// Restores the C1Report to the previously saved instance, at the
    /// snapshotNumber.  Returns true, if the operation was successful,
    /// false otherwise.
    /// </summary>
    private bool RestoreReport(int snapshotNumber)
    {

        if (snapshotNumber < 0 || snapshotNumber >= _items.Count)
            return false;

        if (_form.Report == null)
            return false;


        ReportSnapshot snapshot = _items[snapshotNumber];
        DoUndoRedo(snapshot);   //changes report
        return snapshot.IsDirty;
    }

    private void DoUndoRedo(ReportSnapshot newState)
    {
        //temporarily suspend the selection to prevent
        //notifications across entire RestoreState
        _form.Selection.BeginUpdate();


        //do it!
        newState.Restore(_form);

        //resume the selection
        _form.Selection.EndUpdate();
    }
    #endregion
    #region ReportSnapshot helper class
    /// <summary>
    /// Helper class that handles storing and restoring the
    /// essential properties of a C1Report.
    /// </summary>
    private class ReportSnapshot
    {

        /// <summary>
        /// Creates an image of the specified document.
        /// </summary>
        public ReportSnapshot(C1FlexReportDesigner form)
        {

            // Each snapshot owns a separate report holding a full copy of the definition.
            _report = new C1FlexReport();
            _report.CopyDefinitionFrom(form.Report);
            IDirtyStateService dss = form.DirtyStateService;
            if (dss != null)
            {
                // Without a dirty-state service the flag keeps its default of true.
                _isDirty = dss.IsDirty;
            }
        }

        public void Release(C1FlexReportDesigner form)
        {
            _report.Clear();
            _report.Dispose();
            _report = null;

        }

        public void Restore(C1FlexReportDesigner form)
        {
            // Copies into the live report and keeps its own copy, so the same snapshot can be
            // restored again. It must not be used after Release.
            form.Report.CopyDefinitionFrom(_report);
        }

        public bool IsDirty
        {
            get
            {
                return _isDirty;
            }
        }
        private bool _isDirty = true;


        private C1FlexReport _report;
    }
    #endregion
}
