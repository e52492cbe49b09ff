/*
 * Shows the items of a list in a tree view and lets the user add, remove and reorder them from a
 * tool strip. Init stores the list and a factory for new items, then refreshes the UI, which
 * rebuilds the view with the first item selected. Each edit changes the list directly, rebuilds
 * the nodes from each item's ToString, refreshes the tool strip and calls NotifyDesignerChanged.
 * SelectedItemChanged tells the owner when the selection moves.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using C1.Win.FlexReport;
using System.Windows.Forms;

namespace C1.Win.FlexReport.FlexObjectDesigners.Chart
{
  internal partial class CollectionViewControl : ChartPageBase
  {
    private IList _list;
    /// <summary>
    /// Factory that AddItem calls for each entry it appends.
    /// </summary>
    private Func<object> _createNewItem;

    public event System.EventHandler<EventArgs> SelectedItemChanged;

    public CollectionViewControl()
    {
      InitializeComponent();
      // set up resource strings
      C1.Win.Localization.StringsManager.LocalizeControl(typeof(C1.Win.FlexReport.FlexDesigner.Strings), this, typeof(CollectionViewControl));

      listTreeView1.AfterSelect += new TreeViewEventHandler(listTreeView1_AfterSelect);
    }

    public void Init(IServiceProvider provider, IList list, Func<object> createNewItem)
    {
      Init(provider);

      _list = list;
      _createNewItem = createNewItem;

      RefreshUI(false);
    }

    protected override void InternalUpdateUI(bool refreshData)
    {
      base.InternalUpdateUI(refreshData);

      // Each refresh resets the selection to index 0 and raises SelectedItemChanged.
      UpdateView(0);
      OnSelectedItemChanged();
    }

    public override Size GetPreferredSize(Size proposedSize)
    {
      // Width follows the proposal, but the height is fixed at 50.
      return new Size(proposedSize.Width, 50);
    }

    public int SelectedIndex
    {
      get { return listTreeView1.DefaultNode; }
    }

    public void UpdateListView()
    {
      int index = SelectedIndex;
      UpdateListView(index);
    }

    private void UpdateListView(int selectedIndex)
    {
      // IsUpdating makes the AfterSelect handler ignore the selection changes caused by clearing
      // and refilling the nodes.
      IsUpdating = true;
      listTreeView1.BeginUpdate();

      listTreeView1.Nodes.Clear();
      foreach (object item in _list)
        listTreeView1.Nodes.Add(item.ToString());

      listTreeView1.DefaultNode = selectedIndex;

      listTreeView1.EndUpdate();
      IsUpdating = false;
    }

    private void UpdateView(int selectedIndex)
    {
      UpdateListView(selectedIndex);
      UpdateToolBar();
    }

    private void UpdateToolBar()
    {
      // Everything starts disabled, so a read-only list leaves all four buttons off.
      toolAdd.Enabled = false;
      toolRemove.Enabled = false;
      toolMoveUp.Enabled = false;
      toolMoveDown.Enabled = false;

      // we cannot edit the collection anymore
      if (_list.IsReadOnly)
        return;

      toolAdd.Enabled = true;
      
      int index = listTreeView1.DefaultNode;
      if (index == -1)
        return;
      toolRemove.Enabled = true;
      
      // Up needs a node above and Down a node below; with 3 items, index 0 enables only Down and
      // index 2 only Up.
      if (index > 0)
        toolMoveUp.Enabled = true;
      if (index < listTreeView1.Count - 1)
        toolMoveDown.Enabled = true;
    }

    private void AddItem()
    {
      object newItem = _createNewItem();

      _list.Add(newItem);
      UpdateView(_list.Count - 1);
      OnSelectedItemChanged();
      NotifyDesignerChanged(null);
    }

    private void RemoveItem()
    {
      int index = SelectedIndex;
      if (index < 0)
        return;

      int newIndex = index;
      // Removing the last item moves the selection back one. With 3 items, removing index 2
      // selects 1, and removing the only item leaves -1.
      if (index == _list.Count - 1)
        newIndex--;

      _list.RemoveAt(index);
      UpdateView(newIndex);
      OnSelectedItemChanged();
      NotifyDesignerChanged(null);
    }

    private void MoveItemUp()
    {
      int index = SelectedIndex;
      
      if (index <= 0)
        return;

      int prevIndex = index - 1;
      object prevItem = _list[prevIndex];

      // Swaps by removing the previous item and reinserting it after the selected one. [A,B,C]
      // with C selected becomes [A,C,B], and the selection follows C to index 1.
      _list.RemoveAt(prevIndex);
      _list.Insert(index, prevItem);

      UpdateView(prevIndex);

      NotifyDesignerChanged(null);
    }

    private void MoveItemDown()
    {
      int index = SelectedIndex;

      if (index < 0 || index >= _list.Count - 1)
        return;

      int nextIndex = index + 1;
      object nextItem = _list[nextIndex];

      // Mirror of MoveItemUp: [A,B,C] with A selected becomes [B,A,C], and A stays selected at
      // index 1.
      _list.RemoveAt(nextIndex);
      _list.Insert(index, nextItem);

      UpdateView(nextIndex);

      NotifyDesignerChanged(null);
    }

    private void listTreeView1_AfterSelect(object sender, TreeViewEventArgs e)
    {
      if (IsUpdating)
        return;

      UpdateToolBar();
      OnSelectedItemChanged();
    }

    private void OnSelectedItemChanged()
    {
      SelectedItemChanged?.Invoke(this, new EventArgs());
    }

    private void toolStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
    {
      toolStrip1.Focus();

      if (e.ClickedItem == toolAdd)
        AddItem();
      else if (e.ClickedItem == toolRemove)
        RemoveItem();
      else if (e.ClickedItem == toolMoveUp)
        MoveItemUp();
      else if (e.ClickedItem == toolMoveDown)
        MoveItemDown();
    }
  }
}
