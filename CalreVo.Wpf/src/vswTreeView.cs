/*
 * Keeps its own selection for a TreeView bound to vswTreeviewItem nodes, and check boxes whose
 * state spreads down and up the tree. Selection is not the native one: Select and
 * FinalizeSelection, called from outside with the clicked node, add or remove nodes in
 * _List_Select and paint them with the highlight brushes, while the SelectedItemChanged handler
 * clears the node's IsSelected. Ctrl toggles a node, Shift fills a range among siblings, and
 * selecting under one parent drops selected nodes of other parents. Changer_Etat_Item pushes a
 * node's check state to its descendants, then Changer_Etat_Parent recomputes each ancestor from
 * its children.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using CalreVo.Kernel;

namespace CalreVo.Wpf
{
  public class vswTreeView : TreeView
  {
    //propriétés 
    #region Declaration
    private ObservableCollection<vswTreeviewItem> _Donnees;
    /// <summary>
    /// Selected nodes in the order they were selected; Validation_TreeViewItem and
    /// Standart_TreeViewItem are the only methods that add to or remove from it, and they set the
    /// node's brushes at the same time, so list and colours stay in step.
    /// </summary>
    private List<vswTreeviewItem> _List_Select;
    private bool _AllowMultiSelection;
    #endregion
    // constructeur
    public vswTreeView()
    {
      _Donnees = new ObservableCollection<vswTreeviewItem>();
      _List_Select = new List<vswTreeviewItem>();
      SelectedItemChanged += new RoutedPropertyChangedEventHandler<object>(vswTreeView_SelectedItemChanged);
      // The tree shows _Donnees itself, so nodes added to that collection appear without setting
      // ItemsSource again.
      ItemsSource = _Donnees;
    }

    // Propriétés

    public ObservableCollection<vswTreeviewItem> DataItems { get => _Donnees; set => _Donnees = value; }
    /// <summary>
    /// When false, Select does nothing and the handler below leaves the native selection as it is.
    /// </summary>
    public bool AllowMultiSelection { get => _AllowMultiSelection; set => _AllowMultiSelection = value; }

    //Sélection multiple des items du Treeview

    private bool IsCtrlPressed => Keyboard.IsKeyDown(Key.LeftCtrl);
    /// <summary>
    /// Only the left Ctrl and left Shift keys are read, at the moment of each call.
    /// </summary>
    private bool IsShiftPressed => Keyboard.IsKeyDown(Key.LeftShift);

    /// <summary>
    /// With multi-selection on, the newly selected data node gets IsSelected set back to false; the
    /// selection then lives only in _List_Select and its brushes.
    /// </summary>
    private void vswTreeView_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e)
    {
      if (!AllowMultiSelection) return;
      if (SelectedItem == null) return;

      vswTreeviewItem pvswTreeviewItem = SelectedItem as vswTreeviewItem;
      if (pvswTreeviewItem != null) pvswTreeviewItem.IsSelected = false;
    }

    //méthodes
    public void Deselect_Autre_parent(vswTreeviewItem p_TreeviewItem)
    {
      // A root node has no parent to compare with, so nothing is dropped for it.
      if (p_TreeviewItem.Parent == null) return;
      // A copy is looped over because Standart_TreeViewItem removes from _List_Select, and
      // changing a List during its own foreach throws.
      foreach (vswTreeviewItem item in (from i in _List_Select where i.Parent != null select i).ToList())
      {
        if (item.Parent != p_TreeviewItem.Parent) Standart_TreeViewItem(item);
      }
    }

    public void Deselect_All()
    {
      foreach (vswTreeviewItem item in (from i in _List_Select select i).ToList())
        Standart_TreeViewItem(item);
    }

    public void Select(vswTreeviewItem p_TreeviewItem)
    {
      if (AllowMultiSelection == false) return;
      Deselect_Autre_parent(p_TreeviewItem);

      //Pas de sélection multiple CTRL/Shift
      if (_List_Select.Contains(p_TreeviewItem) == false)
      {
        // A plain click on a node not yet selected clears every selection first.
        if (IsCtrlPressed == false && IsShiftPressed == false) Deselect_All();
      }

      //Contrôle si l'item est déjà sélectionné ou pas, désélection ou sélection de celui-ci
      if (_List_Select.Contains(p_TreeviewItem))
      {
        // Ctrl on a selected node unselects it and ends; without Ctrl the node stays selected and
        // the Shift step below still runs.
        if (IsCtrlPressed) { Standart_TreeViewItem(p_TreeviewItem); return; }
      }
      else { Validation_TreeViewItem(p_TreeviewItem); }

      //Sélection item entre les positions
      if (IsShiftPressed == false) return;
      // A range needs a second selected node and a parent whose children give the order.
      if (_List_Select.Count <= 1) return;
      if (p_TreeviewItem.Parent == null) return;

      vswTreeviewItem pvItem_Select = null;
      vswTreeviewItem pvItem_Deb = null;
      vswTreeviewItem pvItem_Fin = null;
      bool lc_BoolRunWhile = false;

      // Finds the nearest selected sibling before the clicked node, or else the first one after
      // it. Children A to E with B selected: Shift-click on E gives B..E; Shift-click on B with D
      // selected gives B..D.
      foreach (vswTreeviewItem item in p_TreeviewItem.Parent.Enfants)
      {
        if (item == p_TreeviewItem)
        {
          lc_BoolRunWhile = true;
          if (pvItem_Select == null) continue;
          pvItem_Deb = pvItem_Select;
          pvItem_Fin = p_TreeviewItem;
          break;
        }
        if (_List_Select.Contains(item) == false) continue;
        pvItem_Select = item;
        if (lc_BoolRunWhile == false) continue;
        pvItem_Deb = p_TreeviewItem;
        pvItem_Fin = pvItem_Select;
        break;
      }

      if (pvItem_Deb == null) return;
      lc_BoolRunWhile = false;
      // Selects the siblings strictly between the two ends (C and D in the first example); both
      // ends are already selected.
      foreach (vswTreeviewItem item in p_TreeviewItem.Parent.Enfants)
      {
        if (item == pvItem_Deb)
        {
          lc_BoolRunWhile = true;
          continue;
        }
        if (item == pvItem_Fin) break;
        if (lc_BoolRunWhile == false) continue;
        Validation_TreeViewItem(item);
      }
    }

    /// <summary>
    /// For a click with neither Ctrl nor Shift, leaves only this node selected, even if it was one
    /// of several.
    /// </summary>
    public void FinalizeSelection(vswTreeviewItem p_TreeviewItem)
    {
      if (IsCtrlPressed || IsShiftPressed) return;
      Deselect_All();
      Validation_TreeViewItem(p_TreeviewItem);
    }

    private void Validation_TreeViewItem(vswTreeviewItem p_Item)
    {
      if (_List_Select.Contains(p_Item)) return;
      p_Item.Background = SystemColors.HighlightBrush;
      p_Item.Foreground = Brushes.White;
      _List_Select.Add(p_Item);
    }

    private void Standart_TreeViewItem(vswTreeviewItem p_Item)
    {
      if (_List_Select.Contains(p_Item) == false) return;
      // Restores the colours a vswTreeviewItem starts with.
      p_Item.Foreground = Brushes.Black;
      p_Item.Background = Brushes.Transparent;
      _List_Select.Remove(p_Item);
    }

    public string Get_Selected_Colonnes()
    {
      string lc_StrValue = string.Empty;

      // One node gives its DragText alone; several are joined through StringTools.Concat in their
      // order among the parent's children (Index), not in selection order; none gives an empty
      // string.
      if (_List_Select.Count == 1) { return _List_Select[0].DragText; }
      foreach (vswTreeviewItem pItem in from i in _List_Select orderby i.Index select i)
        StringTools.Concat(ref lc_StrValue, "", pItem.DragText);
      return lc_StrValue;
    }

    #region Gestion CheckBox
    //Coche les checkbox
    public void Changer_Etat_Item(object sender)
    {
      CheckBox lc_UnchekedCheckBox = sender as CheckBox;
      if (lc_UnchekedCheckBox == null) return;

      vswTreeviewItem lc_CheckBox = lc_UnchekedCheckBox.DataContext as vswTreeviewItem;
      if (lc_CheckBox == null) return;

      // si case 2 ètats on interverti true/false
      if (lc_UnchekedCheckBox.IsThreeState == false)
      {
        // A null state becomes false; a two-state box reading false sets the node to true;
        // otherwise the node keeps its value.
        if (lc_CheckBox.IsChecked == null) { lc_CheckBox.IsChecked = false; }
        else if (lc_UnchekedCheckBox.IsChecked == false) { lc_CheckBox.IsChecked = true; }

        if (lc_CheckBox.Enfants.Count > 0) { LoopForCheck(lc_CheckBox.Enfants, lc_CheckBox.IsChecked); }
      }

      // Three-state boxes change neither the node nor its children here; only the ancestors are
      // recomputed.
      Changer_Etat_Parent(lc_CheckBox.Parent);
    }

    //Modfifie l'état des item fils
    private void LoopForCheck(ObservableCollection<vswTreeviewItem> p_Items, bool? p_Etat)
    {
      foreach (vswTreeviewItem lc_CheckBox in p_Items)
      {
        lc_CheckBox.IsChecked = p_Etat;
        if (lc_CheckBox.Enfants.Count > 0) { LoopForCheck(lc_CheckBox.Enfants, p_Etat); }
      }
    }

    //Modifie l'état des item parents
    public void Changer_Etat_Parent(vswTreeviewItem p_item)
    {
      // Each ancestor becomes null when its children mix true and false or any is null, true when
      // at least one is true and none is false, false otherwise; then the next ancestor up is
      // done. Children true, false give null.
      while (p_item != null)
      {
        // A node without children is set to false and the walk stops there.
        if (p_item.Enfants.Count == 0) { p_item.IsChecked = false; return; }
        else
        {
          bool a_true = p_item.Enfants.Any<vswTreeviewItem>((vswTreeviewItem i) =>
              {
                bool? lc_Etat = i.IsChecked;
                bool lc_Valeur = true;

                return lc_Etat.GetValueOrDefault() == lc_Valeur && lc_Etat.HasValue;
              });
          bool a_false = p_item.Enfants.Any<vswTreeviewItem>((vswTreeviewItem i) =>
              {
                bool? lc_Etat = i.IsChecked;
                bool lc_Valeur = false;
                return lc_Etat.GetValueOrDefault() == lc_Valeur && lc_Etat.HasValue;
              });
          bool a_null = p_item.Enfants.Any<vswTreeviewItem>((vswTreeviewItem i) => !i.IsChecked.HasValue);
          if (a_true && a_false || a_null) { p_item.IsChecked = null; }
          else
          {
            if (a_true) { p_item.IsChecked = true; }
            else { p_item.IsChecked = false; }
          }
        }
        p_item = p_item.Parent;
      }
    }

    //Détermine si des checkboxs sont cochés ou pas
    public bool ExistsCheckedNode()
    {
      return ExistsCheckedNode(_Donnees);
    }
    /// <summary>
    /// Depth-first; a null (mixed) state does not count as checked, and an empty collection gives
    /// false.
    /// </summary>
    private bool ExistsCheckedNode(ObservableCollection<vswTreeviewItem> p_Items)
    {
      bool check;
      foreach (vswTreeviewItem check_Node in p_Items)
      {
        check = (check_Node.IsChecked == true);
        if (check) { return true; }
        else
        {
          if (check_Node.Enfants.Count > 0)
          {
            if (ExistsCheckedNode(check_Node.Enfants)) { return true; }
          }
        }
      }
      return false;
    }
    #endregion
  }
}
