/*
 * Serves as the abstract base view model for a page that lists documents. It holds the user, the
 * page identifier, a typed document dataset and a DataView for display, and it exposes title, menu
 * and add-button visibility as bindable properties. Four commands, each created on first use,
 * forward to virtual actions that derived pages override. Initialiser_VM loads the list, then
 * marks the model initialised and raises its event. The constructor registers three Messenger
 * handlers that update columns on matching rows of the dataset's first table, then call
 * AcceptChanges.
 */
using MahApps.Metro.Controls;
using System;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.AppLayer;
using ReflexClient.WinForm;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// ViewModel pour la liste des documents.
    /// </summary>
    public abstract partial class VM_ListeDocsBase : ViewModelBase
    {
        /// <summary>
        /// Identifiant de la page courante.
        /// </summary>
        protected ePage _Id_Page;
        

        /// <summary>
        /// Le nom de la ressource qui doit être lancée quand on clique sur ouvrir sur le menu catégorie.
        /// </summary>
        private string _Nom_Ressource_Menu = string.Empty;

        /// <summary>
        /// Décrit l'utilisateur et le client en cours.
        /// </summary>
        protected claWinUser _oUser;

        /// <summary>
        /// Description des données de la listes des documents.
        /// </summary>
        protected dsListeDoc _ds_ListeDoc;

        /// <summary>
        /// Vue de la table des documents.
        /// </summary>
        protected DataView _dv_ListeDoc;

        /// <summary>
        /// Identifiant de la page courante.
        /// </summary>
        public ePage Id_Page
        {
            get { return _Id_Page; }
        }

        #region Titre de la liste et Menu.

        /// <summary>
        /// Titre de la liste.
        /// </summary>
        private string _Titre_Liste = string.Empty;

        /// <summary>
        /// Menu est visible.
        /// </summary>
        private bool _Menu_est_visible;

        /// <summary>
        /// "Le bouton ajouter" est visible.
        /// </summary>
        private bool _btn_Ajouter_est_visible;

        /// <summary>
        /// Le nom de ressources à exécuter lorsqu'on appuie sur le menu.
        /// </summary>
        public string Nom_Ressource_Menu
        {
            get { return _Nom_Ressource_Menu; }
            // Unlike the title and visibility properties, this setter assigns the field directly
            // rather than going through SetProperty.
            set { _Nom_Ressource_Menu = value; }
        }

        /// <summary>
        /// Décrit l'utilisateur.
        /// </summary>
        public claWinUser User
        {
            get { return _oUser; }
            set { _oUser = value; }
        }

        public dsListeDoc ds_ListeDoc
        {
            get { return _ds_ListeDoc; }
            set { _ds_ListeDoc = value; }
        }

        /// <summary>
        /// The constructor starts this as a new DataView with no table, and fb_Find_Datarowview
        /// searches this view, not the dataset.
        /// </summary>
        public DataView dv_ListeDoc
        {
            get { return _dv_ListeDoc; }
            set { _dv_ListeDoc = value; }
        }

        public string Titre_Liste
        {
            get { return _Titre_Liste; }
            set { SetProperty(ref _Titre_Liste, value); }
        }

        public bool Menu_est_visible
        {
            get { return _Menu_est_visible; }
            set { SetProperty(ref _Menu_est_visible, value); }
        }

        public bool btn_Ajouter_est_visible
        {
            get { return _btn_Ajouter_est_visible; }
            set { SetProperty(ref _btn_Ajouter_est_visible, value); }
        }

        #endregion

        #region Gestion ligne sélectionnée.

        /// <summary>
        /// fb_Liste_Selectionner_document sets this to a DataRowView taken from dv_ListeDoc.
        /// </summary>
        private object _SelectedItem;

        public object SelectedItem
        {
            get { return _SelectedItem; }
            set { SetProperty(ref _SelectedItem, value); }
        }

        #endregion

        #region Evenement Raffraichir Liste.

        /// <summary>
        /// Evenement indique que la liste doit de raffraichir.
        /// </summary>
        public event EventHandler ListeDocuments_Actualisation;

        /// <summary>
        /// Déclenche l'événement de raffraichissement de la liste.
        /// </summary>
        protected void Raise_ListeDocuments_Actualisation()
        {
            // With no subscriber the event field is null, so invoking it here would throw;
            // returning quietly makes raising the event harmless.
            if ((ListeDocuments_Actualisation == null))
            {
                return;
            }
            ListeDocuments_Actualisation.Invoke(this, new System.EventArgs());
        }

        #endregion

        #region Evenement Liste Actualisé.

        public event EventHandler ListeDocuments_Actualisee;

        /// <summary>
        /// Déclenche l'événement "ListeDocuments_Actualisee".
        /// </summary>
        protected void Raise_ListeDocuments_Actualisee()
        {
            // Same guard as for ListeDocuments_Actualisation: with no subscriber the call does
            // nothing.
            if ((ListeDocuments_Actualisee == null))
            {
                return;
            }
            ListeDocuments_Actualisee.Invoke(this, new System.EventArgs());
        }

        #endregion

        #region Manipulation des documents.

        #region Commandes.

        public ICommand cmd_Nouveau_Document
        {
            get
            {
                if ((_cmd_Nouveau_Document == null))
                {
                    // The command is built on the first read, and later reads return that same
                    // instance; the command parameter is ignored.
                    _cmd_Nouveau_Document = new RelayCommand(a => Action_Nouveau_Document());
                }

                return _cmd_Nouveau_Document;
            }
        }

        public ICommand cmd_Ouvrir_Document
        {
            get
            {
                if ((_cmd_Ouvrir_Document == null))
                {
                    // The parameter is unboxed to int, so executing this command with null throws
                    // NullReferenceException, and with a non-int value it throws
                    // InvalidCastException.
                    _cmd_Ouvrir_Document = new RelayCommand(a => Action_Ouvrir_Document((int)a));
                }

                return _cmd_Ouvrir_Document;
            }
        }

        public ICommand cmd_Dupliquer_Document
        {
            get
            {
                if ((_cmd_Dupliquer_Document == null))
                {
                    _cmd_Dupliquer_Document = new RelayCommand(a => Action_Dupliquer_Document());
                }

                return _cmd_Dupliquer_Document;
            }
        }

        public ICommand cmd_Supprimer_Document
        {
            get
            {
                if ((_cmd_Supprimer_Document == null))
                {
                    _cmd_Supprimer_Document = new RelayCommand(a => Action_Supprimer_Document());
                }

                return _cmd_Supprimer_Document;
            }
        }

        private ICommand _cmd_Nouveau_Document;
        private ICommand _cmd_Ouvrir_Document;
        private ICommand _cmd_Dupliquer_Document;
        private ICommand _cmd_Supprimer_Document;

        #endregion

        #region Actions.

        /// <summary>
        /// The base returns null; only a page that overrides this supplies a converter.
        /// </summary>
        public virtual ConvXmldocRoot Get_New_Convertisseur_XmlDoc() { return null; }

        /// <summary>
        /// The base actions are empty, so on a page that doesn't override them the bound commands
        /// do nothing.
        /// </summary>
        public virtual void Action_Nouveau_Document() { }

        public virtual void Action_Ouvrir_Document(int p_Id_Document) { }

        public virtual void Action_Dupliquer_Document() { }

        public virtual void Action_Supprimer_Document() { }

        /// <summary>Relire la liste des documents de la page.</summary>
        public virtual void Action_Charger_Liste_Documents() { }

        public void Action_Recharger_Liste()
        {
            // Reloading runs the same load as first activation but leaves the initialised flag and
            // event untouched.
            Action_Charger_Liste_Documents();
        }

        /// <summary>Première activation : la liste des documents, puis le signal à la page.</summary>
        protected void Initialiser_VM()
        {
            // The load is called before the flag is set and the event raised, so handlers run
            // after the load call has returned.
            Action_Charger_Liste_Documents();
            // The flag is set before raising, so handlers that check it already see true.
            _ViewModel_est_Initialise = true;
            Raise_ViewModel_Initialise(EventArgs.Empty);
        }

        #endregion

        #region Selectionner un document sur la liste.

        protected bool fb_Liste_Selectionner_document(int p_id_doc)
        {
            // Rows.Contains is a lookup by primary key, so dtDoc must have one (otherwise
            // MissingPrimaryKeyException). It rejects unknown ids before the linear scan of the
            // view.
            if (!_ds_ListeDoc.dtDoc.Rows.Contains(p_id_doc))
            {
                return false;
            }

            // A row can exist in the table yet be absent from the view. For example, id 42 may be
            // excluded by the view's filter; then the find returns null and the method returns
            // false.
            DataRowView oDatarowview = fb_Find_Datarowview(p_id_doc);

            if (oDatarowview != null)
            {
                // Any exception raised while assigning SelectedItem, including from change
                // handlers, is swallowed and reported as false.
                try
                {
                    SelectedItem = oDatarowview;
                    return true;
                }
                catch
                {
                    return false;
                }
            }

            return false;
        }

        protected DataRowView fb_Find_Datarowview(int p_id_doc)
        {
            // Scans the view's rows in their current order and returns the first whose Id_Doc
            // equals the id, or null. Field<int> throws if a row's Id_Doc is DBNull.
            return _dv_ListeDoc.Cast<DataRowView>().FirstOrDefault((x) =>
            {
                return x.Row.Field<int>("Id_Doc") == p_id_doc;
            });
        }

        #endregion

        #endregion

        #region Constructeur / Methodes Event Abonner / Désabonner

        /// <summary>
        /// Constructeur.
        /// </summary>
        /// <param name="p_oBag">Le Bag.</param>
        /// <param name="p_oBaseCliente">Accés Base de données.</param>
        /// <param name="p_oUser">Utilisateur.</param>
        public VM_ListeDocsBase(
            claBag p_oBag,
            ClaAppLayer p_oBaseCliente,
            claWinUser p_oUser,
            ePage p_Id_Page) : base(p_oBag, p_oBaseCliente)
        {
            _oUser = p_oUser;
            _Id_Page = p_Id_Page;
            // The view starts with no table, so it lists nothing until it is given a table.
            _dv_ListeDoc = new DataView();
            // Every instance subscribes as soon as it is built.
            Messenger_Abonner();
        }

        /// <summary>
        /// Ajouter les évènements Messenger.
        /// </summary>
        public void Messenger_Abonner()
        {
            // All three handlers take the same message type; the context token decides which one a
            // message reaches.
            Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Ligne_Favoris, eMessengerContext.SetFavoris);
            Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Ligne_Recents, eMessengerContext.Recent);
            Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Marquer_Lu, eMessengerContext.Marquer_Lu);
        }

        /// <summary>
        /// Le message indique qu'un document change de statut sur le liste de favoris.
        /// </summary>
        public void Messenger_Raffraichir_Ligne_Favoris(claMessengerSelection p_Selection)
        {
            // Messages about other tables are ignored.
            if (p_Selection.Id_Table != eSchemaTable.t_doc_document)
            {
                return;
            }

            // The handler works on Tables[0] by position and stops if there is no dataset, no
            // table, or no Is_Favoris column.
            if ((ds_ListeDoc == null) || (ds_ListeDoc.Tables.Count == 0) || (!ds_ListeDoc.Tables[0].Columns.Contains("Is_Favoris")))
            {
                return;
            }

            foreach (claElement oElement in p_Selection.ItemList)
            {
                // Builds a filter such as "Id_Doc = 17"; if several rows match, only the first is
                // updated.
                var rows = ds_ListeDoc.Tables[0].Select("Id_Doc = " + oElement.Id.ToString());
                if (rows.Length != 0)
                {
                    // A checked selection stores 1, an unchecked one stores 0.
                    rows[0]["Is_Favoris"] = p_Selection.Checked ? 1 : 0;
                }
            }

            // Committing the edits leaves the rows Unchanged, so these display updates don't show
            // up as pending changes in the dataset.
            ds_ListeDoc.AcceptChanges();
        }

        /// <summary>
        /// On a ajouté ou supprimé un document dans la liste des "Recents" on actualie la liste.
        /// </summary>
        public void Messenger_Raffraichir_Ligne_Recents(claMessengerSelection p_Selection)
        {
            if (p_Selection.Id_Table != eSchemaTable.t_doc_document)
            {
                return;
            }

            // This guard has no column check; the Is_Recent column is tested inside the loop, for
            // each element.
            if ((ds_ListeDoc == null) || (ds_ListeDoc.Tables.Count == 0))
            {
                return;
            }

            foreach (claElement oElement in p_Selection.ItemList)
            {
                DataRow[] rows = ds_ListeDoc.Tables[0].Select("Id_Doc = " + oElement.Id.ToString());

                if (rows.Length == 0)
                {
                    continue;
                }

                if (!ds_ListeDoc.Tables[0].Columns.Contains("Is_Recent"))
                {
                    continue;
                }

                // Is_Recent becomes 0 whatever the message's Checked value is.
                rows[0]["Is_Recent"] = 0;
            }

            ds_ListeDoc.AcceptChanges();
        }

        /// <summary>
        /// Marks the listed documents as read. Is_Nouveau and NPM_IsLu are set to 0, and
        /// Date_Traitement is set to Constantes.ctDATE_MAX; each column is touched only if the
        /// first table has it.
        /// </summary>
        public void Messenger_Raffraichir_Marquer_Lu(claMessengerSelection p_Selection)
        {
            if (p_Selection.Id_Table != eSchemaTable.t_doc_document)
            {
                return;
            }

            if ((ds_ListeDoc == null) || (ds_ListeDoc.Tables.Count == 0))
            {
                return;
            }

            foreach (claElement oElement in p_Selection.ItemList)
            {
                DataRow[] rows = ds_ListeDoc.Tables[0].Select("Id_Doc = " + oElement.Id.ToString());

                // Ids with no row in the table are skipped, so a message can name documents this
                // page does not list.
                if (rows.Length == 0)
                {
                    continue;
                }

                if (ds_ListeDoc.Tables[0].Columns.Contains("Is_Nouveau"))
                {
                    rows[0]["Is_Nouveau"] = 0;
                }

                if (ds_ListeDoc.Tables[0].Columns.Contains("NPM_IsLu"))
                {
                    rows[0]["NPM_IsLu"] = 0;
                }

                if (ds_ListeDoc.Tables[0].Columns.Contains("Date_Traitement"))
                {
                    rows[0]["Date_Traitement"] = Constantes.ctDATE_MAX;
                }
            }

            // As in the other handlers, the edits are committed so the rows carry no pending
            // modification.
            ds_ListeDoc.AcceptChanges();
        }

        #endregion
    }
}
