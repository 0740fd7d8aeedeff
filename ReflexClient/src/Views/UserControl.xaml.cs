/*
 * Chooses which DataTemplate WPF uses to show a page's view model, and declares empty per-page
 * subclasses of PageListeDocs. SelectTemplate matches the item's exact runtime type: the home and
 * agenda view models map directly, the shared VM_ListeCRM view model is split by its Id_Page
 * value, and VM_PageCubes is checked last. The templates are settable properties filled from
 * outside, and an unmatched type or page id throws instead of falling back.
 */
using System.Windows;
using System.Windows.Controls;

using ReflexClient.ViewModels;

namespace ReflexClient.Views
{
  public class PageSelector : DataTemplateSelector
  {
    public DataTemplate template_PageVide { get; set; }

    public DataTemplate template_PageAgenda { get; set; }

    public DataTemplate template_PageSocietes { get; set; }

    public DataTemplate template_PageGroupes { get; set; }

    public DataTemplate template_PageContacts { get; set; }

    public DataTemplate template_PageOpportunites { get; set; }

    public DataTemplate template_PageNotes { get; set; }

    public DataTemplate template_PageRdv { get; set; }

    public DataTemplate template_PageTaches { get; set; }

    public DataTemplate template_PageAbsences { get; set; }

    public DataTemplate template_PageAnnonces { get; set; }

    public DataTemplate template_PageCubes { get; set; }

    /// <summary>
    /// A null item goes to the base selector. Any other item must match one of the known types
    /// exactly, because the comparison is GetType equality, so a subclass of a listed view model
    /// reaches the final throw. A template property left unset makes the method return null for its
    /// page.
    /// </summary>
    public override DataTemplate SelectTemplate(object item, DependencyObject container)
    {
      if (item == null)
      {
        return base.SelectTemplate(item, container);
      }

      var itemType = item.GetType();

      if (item.GetType() == typeof(VM_PageAccueil))
      {
        return this.template_PageVide;
      }

      if (item.GetType() == typeof(VM_PageAgenda))
      {
        return this.template_PageAgenda;
      }

      var itemTypeType = itemType;
      if (item.GetType() == typeof(VM_PageAccueil))
      {
        return this.template_PageVide;
      }

      // One view model type serves nine list pages, and Id_Page picks the template: for example,
      // eptNotes gives template_PageNotes.
      if (itemTypeType == typeof(VM_ListeCRM))
      {
        var idPage = ((VM_ListeCRM)item).Id_Page;
        switch (idPage)
        {
          case ePage.eptSocietes:
            return this.template_PageSocietes;

          case ePage.eptContacts:
            return this.template_PageContacts;

          case ePage.eptGroupes:
            return this.template_PageGroupes;

          case ePage.eptOpportunites:
            return this.template_PageOpportunites;

          case ePage.eptNotes:
            return this.template_PageNotes;

          case ePage.eptRdv:
            return this.template_PageRdv;

          case ePage.eptTaches:
            return this.template_PageTaches;

          case ePage.eptAbsences:
            return this.template_PageAbsences;

          case ePage.eptAnnonces:
            return this.template_PageAnnonces;

          // An ePage value with no case here stops template selection with an exception rather
          // than showing an empty page.
          default:
            throw new System.Exception(@"DALDERIX: définir le contenu à afficher");
        }
      }

      if (itemType == typeof(VM_PageCubes))
      {
        return this.template_PageCubes;
      }

      throw new System.Exception(@"DALDERIX: définir le template à utiliser");
    }
  }

  /// <summary>
  /// These classes add no members, so each behaves exactly as PageListeDocs.
  /// </summary>
  public class PageListeSocietes : PageListeDocs
  {
  }

  public class PageListeContacts : PageListeDocs
  {
  }

  public class PageListeGroupes : PageListeDocs
  {
  }

  public class PageListeOpportunites : PageListeDocs
  {
  }

  public class PageListeNotes : PageListeDocs
  {
  }

  public class PageListeRdv : PageListeDocs
  {
  }

  public class PageListeTaches : PageListeDocs
  {
  }

  public class PageListeAbsences : PageListeDocs
  {
  }

  public class PageListeAnnonces : PageListeDocs
  {
  }
}
