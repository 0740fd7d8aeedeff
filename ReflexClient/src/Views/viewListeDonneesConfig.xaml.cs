/*
 * Code-behind for a WPF control that edits a list view's configuration: quick and advanced
 * filters, up to three sort fields, and sharing. On Loaded it takes its view model from
 * DataContext, hands the bag, client base and document schema to the filter slot list, localizes
 * its labels, subscribes to the model's filter requests and load events, and only then activates
 * the view. Sort pickers, the sharing dialog and the SQL test all read or write the view model's
 * Model. Escape and Cancel both pass the toggle request up to the enclosing viewListeDonnees.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MahApps.Metro.Controls;
using CalreVo.Wpf;
using ReflexCube;
using ReflexClient;
using ReflexClient.Controles;
using ReflexClient.Fenetres;
using ReflexClient.Panels;
using ReflexClient.ViewModels;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour viewListeDonneesConfig.xaml
    /// </summary>
    public partial class viewListeDonneesConfig : ReflexClient.Views.viewBase
    {
        #region Déclarations

        /// <summary>
        /// Stays null until UserControl_Loaded reads DataContext, so handlers that use SubVM_Config
        /// assume Loaded has already run.
        /// </summary>
        private VM_ListeDonneesConfigBase _SubVM_Config = null;

        public VM_ListeDonneesConfigBase SubVM_Config
        {
            get { return _SubVM_Config; }
            set { _SubVM_Config = value; }
        }

        #region FRAMEWORK
        #endregion

        #region ELEMENTS PANELS
        /// <summary>
        /// Binds two-way by default and triggers a re-render on change; the change callback does
        /// nothing. Loaded calls Localiser on this panel, so a value must be in place by then.
        /// </summary>
        public static readonly DependencyProperty panFiltresRapidesProperty = DependencyProperty.Register("panFiltresRapides", typeof(PanelBase), typeof(viewListeDonneesConfig), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnIfPanelChanged)));

        [Description("panFiltresRapides")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public PanelBase panFiltresRapides
        {
            get { return (PanelBase)GetValue(panFiltresRapidesProperty); }
            set { SetValue(panFiltresRapidesProperty, value); }
        }

        private static void OnIfPanelChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {

        }
        #endregion

        #endregion Déclarations

        #region Constructeurs

        public viewListeDonneesConfig() : base()
        {
            InitializeComponent();

        }

        #region USER_CONTROL

        /// <summary>
        /// The cast throws if DataContext is not a VM_ListeDonneesConfigBase. The bag and client
        /// base are stored first because the filter slot list, Charger and the handlers below read
        /// them.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Nécessaire : car le chargement de l'objet est asynchrone et l'avertissement des propritétés peut arriver bien avant le Loaded
            SubVM_Config = (VM_ListeDonneesConfigBase)this.DataContext;

            _oBag = SubVM_Config.Bag;
            _oLocal = _oBag.Local;

            // Le bag dans le localdatacontext
            _oBaseCliente = SubVM_Config.BaseCliente;

            // The slot list needs the environment id from the bag's user info and the document's
            // schema table before any filters are loaded into it.
            lst_Slots_Filtres.Initialiser(_oBag, _oBag.UserInfo.Id_Env, _oBaseCliente, SubVM_Config.VM_Document.SchemaTable);

            // Derived views hook in here after the filter slots exist and before the labels are
            // localized.
            Controle_Initialiser_Heritage();

            Charger();

            panFiltresRapides.Localiser();

            // Connecter les évènements avant l'activation de la vue     
            SubVM_Config.Demande_Liste_Filtres += new RequestEventHandler(lst_Slots_Filtres.ev_Filtres_Construire_Liste_Filtres);
            // Requests for the filter list and the filter SQL go straight to the slot list's
            // builders.
            SubVM_Config.Demande_Expression_Filtres += new RequestEventHandler(lst_Slots_Filtres.ev_Filtres_Construire_SQL_Filtres);
            // The handlers are attached before Activer_vue and Charger_vue, so a load or redisplay
            // raised while the view starts up still reaches RebindObject.
            SubVM_Config.VM_Document.Model_Charge += new EventHandler(RebindObject);
            SubVM_Config.VM_Document.Model_ReAffiche += new EventHandler(RebindObject);

            SubVM_Config.Activer_vue();

            SubVM_Config.VM_Document.Charger_vue();

            // Set only after activation and the first document load have been requested.
            _View_est_Initialisee = true;

        }

        /// <summary>
        /// Fills every visible caption with text looked up through _oLocal by resource key.
        /// </summary>
        private void Charger()
        {
            Title = _oLocal.GetText(Asy.IdRes, "XInit:Nom", "Paramètres de connexion");
            exp_init.Header = _oLocal.GetText(Asy.IdRes, "XInit:Options de démarrage", "Options de démarrage");
            exp_rapide.Header = _oLocal.GetText(Asy.IdRes, "XCustom:FiltresRapides:Libelle:Heading", "Filtres rapides");
            exp_avance.Header = _oLocal.GetText(Asy.IdRes, "XCustom:FiltresAvances:Libelle:Heading", "Filtres avancés");
            exp_tri.Header = _oLocal.GetText(Asy.IdRes, "XCustom:Tri:Libelle:Heading", "Tri des résultats");
            exp_partage.Header = _oLocal.GetText(Asy.IdRes, "XCustom:FicheGeneral:Document:Header", "Partager");

            // The chained assignment gives all three sort toggles the same On/Off labels.
            tsw_Sort0.OnLabel = tsw_Sort1.OnLabel = tsw_Sort2.OnLabel = _oLocal.GetText(Asy.IdRes, "WC_PickerOrder:Croissant:Libelle:Button", "Croissant");
            tsw_Sort0.OffLabel = tsw_Sort1.OffLabel = tsw_Sort2.OffLabel = _oLocal.GetText(Asy.IdRes, "WC_PickerOrder:Décroissant:Libelle:Button", "Décroissant");

            lbl_Sort0.Content = _oLocal.GetText(Asy.IdRes, "WC_PickerChamp:Trié sur :", "Trié sur :");
            lbl_Sort1.Content = _oLocal.GetText(Asy.IdRes, "Affichage:Puis sur:", "Puis sur :");
            lbl_Sort2.Content = _oLocal.GetText(Asy.IdRes, "Affichage:Puis sur:", "Puis sur :");

            // Barre de boutons
            _bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "XWin:YN:ButtonNo_Anuler:Libelle:Button", "Anuler");

            // Dialogue partage
            btn_Partager_text.Text = _oLocal.GetText(Asy.IdRes, "WS_Compte:Sauvegarder:Libelle:Button", "Sauvegarder"); // Sauvegarder la fiche.
           
        }

        // fermeture de fiche par la touche Echap
        private void UserControl_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Only Escape is handled. Marking it handled stops the key from being routed further
            // once the config has been toggled.
            if (e.Key != Key.Escape) return;
            Controle_Basculer_Switch_Config();
            e.Handled = true;
        }

        /// <summary>
        /// Modèle de la liste chargé ou réaffiché : la vue se relie à la configuration et les filtres
        /// avancés sont rechargés dans leur liste
        /// </summary>
        private void RebindObject(object sender, EventArgs e)
        {
            // The model events may be raised off the UI thread. Invoke re-enters this method
            // synchronously on the dispatcher thread, and the early return keeps the body from
            // running twice.
            if (!this.Dispatcher.CheckAccess())
            {
                this.Dispatcher.Invoke(() => RebindObject(sender, e));
                return;
            }

            // Assigning the same object again would not raise a DataContext change, so clearing it
            // first forces every binding to re-read the view model.
            this.DataContext = null;
            this.DataContext = SubVM_Config;

            // Advanced filters are reloaded only when a model exists, using the document's
            // reference field and group tables.
            if (SubVM_Config.Model != null)
                lst_Slots_Filtres.Charger(SubVM_Config.Model.list_filtres, SubVM_Config.VM_Document.dt_ChampRef, SubVM_Config.VM_Document.dt_Groupe);
        }

        private void Controle_Basculer_Switch_Config()
        {
            // Walks up the visual tree to the hosting list view. If there is none, the request is
            // dropped.
            viewListeDonnees ctlListView = CalreVo.Wpf.WpfHelper.FindParent<viewListeDonnees>(this);
            if (ctlListView == null) return;
            ctlListView.Controle_Basculer_Switch_Config();
        }

        /// <summary>
        /// MinWidth only ever grows. For example, widths of 400 then 600 set MinWidth to 600, so
        /// the control can no longer shrink below 600.
        /// </summary>
        private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Fixe la largeur min      
            if (ActualWidth > MinWidth)
                MinWidth = ActualWidth;
        }

        #endregion USER_CONTROL

        #region HERITAGE_FILTRES

        /// <summary>
        /// Empty here, as is the hook below; subclasses override them to add inherited behaviour.
        /// </summary>
        protected virtual void Controle_Initialiser_Heritage()
        {

        }

        protected virtual void Ajouter_Liste_Colonnes_Expert_Heritage(WinDialogEditeurSQL p_frm)
        {

        }

        #endregion HERITAGE_FILTRES

        #region BARRE_EXTERNE
        #endregion

        #region EXPRESSION_EXPERT_AFFICHE_WIN
        #endregion BARRE_EXTERNE

        #region INSTANCIER_LES_FILTRES
        #endregion

        #region AVANCES_ORDER_BY
        /// <summary>
        /// Opens a field picker limited to sort targets and fed the document's field and group
        /// tables. It writes the chosen code and label into the sort slot given by the control's
        /// Index (0, 1 or 2). Any other index, or a cancelled dialog, leaves the model unchanged.
        /// </summary>
        private void txt_Sort_RightButtonClick(object sender, RoutedEventArgs e)
        {
            ctlTextAndButtons ctlSort = sender as ctlTextAndButtons;
            if (ctlSort == null) return;

            WinPickerChamp frmChampPicker = new WinPickerChamp(_oBag, WinPickerChamp.eContexte.ListeParametrable, WinPickerChamp.eCible.Tri);

            frmChampPicker.Owner = ParentWindow;
            
            // Converts the control's position to window coordinates, then adds its height so the
            // picker opens just below it.
            Point groupOrigin = ParentWindow.GetLocation(ctlSort);
            frmChampPicker.Positionner(new Point(groupOrigin.X, groupOrigin.Y + ctlSort.ActualHeight));

            frmChampPicker.dt_Champ_Groupe = SubVM_Config.VM_Document.dt_Groupe;
            frmChampPicker.dt_Champ = SubVM_Config.VM_Document.dt_ChampRef;

            frmChampPicker.Charger();

            bool? frmResult = frmChampPicker.ShowDialog();
            // ShowDialog can return null, so only an explicit true counts as a confirmed choice.
            if (!(frmResult == true)) return;

            switch (ctlSort.Index)
            {
                case 0:
                    SubVM_Config.Model.sort_field0 = frmChampPicker.Code_Choisi;
                    SubVM_Config.Model.sort_label0 = frmChampPicker.Libelle_Choisi;
                    break;
                case 1:
                    SubVM_Config.Model.sort_field1 = frmChampPicker.Code_Choisi;
                    SubVM_Config.Model.sort_label1 = frmChampPicker.Libelle_Choisi;
                    break;
                case 2:
                    SubVM_Config.Model.sort_field2 = frmChampPicker.Code_Choisi;
                    SubVM_Config.Model.sort_label2 = frmChampPicker.Libelle_Choisi;
                    break;
            }

        }

        /// <summary>
        /// Only the secondary sorts (Index 1 and 2) can be cleared. Index 0 falls through the
        /// switch, so the primary sort always keeps its value here.
        /// </summary>
        private void txt_Sort_ClearButtonClick(object sender, RoutedEventArgs e)
        {
            ctlTextAndButtons ctlSort = sender as ctlTextAndButtons;
            if (ctlSort == null) return;
            switch (ctlSort.Index)
            {
                case 1:
                    SubVM_Config.Model.sort_field1 = "";
                    SubVM_Config.Model.sort_label1 = "";
                    break;
                case 2:
                    SubVM_Config.Model.sort_field2 = "";
                    SubVM_Config.Model.sort_label2 = "";
                    break;
            }
        }
        #endregion AVANCES_ORDER_BY
        #region AVANCES_CTL_FILTRES - ACTIONS

        /// <summary>
        /// Tests candidate SQL without keeping it. e.Data must be an object[] holding the filter
        /// string first and an eDemandeRequeteSQL second. The advanced filter is switched on with
        /// that string, the document load is run to get the completion flag, last request and
        /// syntax message, and then both model values are restored.
        /// </summary>
        private void ev_Filtres_Construire_SQL_Filtres(object sender, RequestEventArgs e)
        {
            // Test si SQL correct
            bool old_activation = SubVM_Config.Model.activer_filtre_avance;
            string old_value = SubVM_Config.Model.filtre_avance;
            SubVM_Config.Model.activer_filtre_avance = true;
            SubVM_Config.Model.filtre_avance = (string)((object[])e.Data)[0];

            e.Completed = SubVM_Config.VM_Document.Liste_Heritage_Charger_Donnees(false, (eDemandeRequeteSQL)((object[])e.Data)[1]);
            e.Result = SubVM_Config.VM_Document.LastRequest;
            e.Message = SubVM_Config.VM_Document.Msg_Test_Syntaxe;

            SubVM_Config.Model.activer_filtre_avance = old_activation;
            SubVM_Config.Model.filtre_avance = old_value;

        }

        #endregion AVANCES_CTL_FILTRES - ACTIONS
        #region PARTAGE

        /// <summary>
        /// Opens the sharing dialog with the owner id, sharing level, shared users and edit
        /// permission from the document model.
        /// </summary>
        private void btn_Partager_Click(object sender, RoutedEventArgs e)
        {
            bool? ret;

            var frmPartage = new WinDialogXmldocPartage(_oBag, _oBaseCliente);

            frmPartage.Owner = Window.GetWindow(this);
            frmPartage.Charger(SubVM_Config.VM_Document.Model.Id_user_prop, SubVM_Config.VM_Document.Model.niveau_part, SubVM_Config.VM_Document.Model.list_users_partage, SubVM_Config.VM_Document.Modification_est_autorisee, false);
            ret = frmPartage.ShowDialog();

            // Only a confirmed dialog updates sharing. The view is then re-laid out so it reflects
            // the new level.
            if (ret == true)
            {
                SubVM_Config.VM_Document.Action_MAJ_Partage(frmPartage.niveau_part, frmPartage.list_users_partage);
                SubVM_Config.Agencer_vue();
            }

        }

        #endregion PARTAGE

        #region BOUTONS_BAS_DE_PAGE_EVENTS

        /// <summary>
        /// Same toggle as pressing Escape.
        /// </summary>
        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Controle_Basculer_Switch_Config();
        }

        #endregion BOUTONS_BAS_DE_PAGE_EVENTS
        #endregion Constructeurs
    }
}
