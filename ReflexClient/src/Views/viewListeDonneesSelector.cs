/*
 * Picks the data template for a list view from the page identifier carried by its view model. The
 * nine template properties are plain slots that the hosting markup or code must fill.
 * SelectTemplate checks that the item is a VM_ListeDonneesBase, reads its Id_Page and returns the
 * matching slot. For example, an item whose Id_Page is ePage.ListeNotes gets template_ListeNotes.
 * A null item falls back to the base selector, and a model of another type or a page not listed
 * raises an exception.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Views
{
    /// <summary>
    /// Derives from DataTemplateSelector, so WPF calls SelectTemplate each time it needs a template
    /// for a bound item.
    /// </summary>
    public class viewListeDonneesSelector : DataTemplateSelector
    {
        #region ListeSocietes
        /// <summary>
        /// Each template property below wraps a private backing field with no validation or change
        /// notification, so an assignment made after a template has been chosen is used only on the
        /// next selection.
        /// </summary>
        private DataTemplate _templateListeSocietes;
        public DataTemplate template_ListeSocietes
        {
            get { return _templateListeSocietes; }
            set { _templateListeSocietes = value; }
        }
        #endregion ListeSocietes

        #region ListeContacts
        private DataTemplate _templateListeContacts;
        public DataTemplate template_ListeContacts
        {
            get { return _templateListeContacts; }
            set { _templateListeContacts = value; }
        }
        #endregion ListeContacts

        #region ListeGroupes
        private DataTemplate _templateListeGroupes;
        public DataTemplate template_ListeGroupes
        {
            get { return _templateListeGroupes; }
            set { _templateListeGroupes = value; }
        }
        #endregion ListeGroupes

        #region ListeOpportunites
        private DataTemplate _templateListeOpportunites;
        public DataTemplate template_ListeOpportunites
        {
            get { return _templateListeOpportunites; }
            set { _templateListeOpportunites = value; }
        }
        #endregion ListeOpportunites

        #region ListeNotes
        private DataTemplate _templateListeNotes;
        public DataTemplate template_ListeNotes
        {
            get { return _templateListeNotes; }
            set { _templateListeNotes = value; }
        }
        #endregion ListeNotes

        #region ListeRdv
        private DataTemplate _templateListeRdv;
        public DataTemplate template_ListeRdv
        {
            get { return _templateListeRdv; }
            set { _templateListeRdv = value; }
        }
        #endregion ListeRdv

        #region ListeTaches
        private DataTemplate _templateListeTaches;
        public DataTemplate template_ListeTaches
        {
            get { return _templateListeTaches; }
            set { _templateListeTaches = value; }
        }
        #endregion ListeTaches

        #region ListeAbsences
        private DataTemplate _templateListeAbsences;
        public DataTemplate template_ListeAbsences
        {
            get { return _templateListeAbsences; }
            set { _templateListeAbsences = value; }
        }
        #endregion ListeAbsences

        #region ListeAnnonces
        private DataTemplate _templateListeAnnonces;
        public DataTemplate template_ListeAnnonces
        {
            get { return _templateListeAnnonces; }
            set { _templateListeAnnonces = value; }
        }
        #endregion ListeAnnonces

        #region constructeur
		public viewListeDonneesSelector()
        {

        }
        #endregion constructeur

        /// <summary>
        /// The whole choice rests on Id_Page. A page maps to a template only if its case is listed
        /// here, so adding a new list page means adding both a property and a case.
        /// </summary>
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            // A null item, as when nothing is bound yet, is handed to the base implementation
            // instead of raising the type error below.
            if (item == null)
                return base.SelectTemplate(item, container); 
            // Any non-null item that is not a VM_ListeDonneesBase is rejected with an exception,
            // since only that type provides Id_Page.
            if (!(item is ReflexClient.ViewModels.VM_ListeDonneesBase))
                throw new Exception($"un modèle de vue doit être issu de la classe VM_ListeDonnees_Base (sélection d'une vue sur un control)");

            // If the matched property was never assigned, the case returns null and WPF shows the
            // item without a template.
            switch (((ReflexClient.ViewModels.VM_ListeDonneesBase)item).Id_Page)
            {
                case ePage.ListeSocietes:
                    return template_ListeSocietes;
                case ePage.ListeGroupes:
                    return template_ListeGroupes;
                case ePage.ListeContacts:
                    return template_ListeContacts;
                case ePage.ListeOpportunites:
                    return template_ListeOpportunites;
                case ePage.ListeNotes:
                    return template_ListeNotes;
                case ePage.ListeRdv:
                    return template_ListeRdv;
                case ePage.ListeTaches:
                    return template_ListeTaches;
                case ePage.ListeAbsences:
                    return template_ListeAbsences;
                case ePage.ListeAnnonces:
                    return template_ListeAnnonces;
                // Every page value not listed above, including the non-list pages of ePage, ends
                // in an exception rather than a null template.
                default:
                    throw new Exception($"def viewListeDonnees : impossible de trouver la vue pour l'affichage de la liste");
            }
        }
    }
}
