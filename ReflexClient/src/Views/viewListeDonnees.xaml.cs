/*
 * Code-behind of a WPF list view. On load it takes a VM_ListeDonneesBase from DataContext, wires
 * the view model's events and shows its data in the grid of a standard list panel. Events for
 * model load, redisplay and list refresh come back to the UI thread first. Each then clears the
 * grid, regenerates its columns or re-runs Filtrer_Liste. Filtrer_Liste merges a soundex search
 * filter with the grid's column filter into the DataView RowFilter, can score and sort rows by
 * rank, then updates the status bar and scrolls to the first row. A toolbar toggle opens and
 * closes an animated configuration panel, and several clicks and keys commit the list-name entry
 * mode.
 */
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.ViewModels;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Views {
    public partial class viewListeDonnees : viewBase {

        #region "DependencyProperty"


        /// <summary>
        /// Backing store for NomListe_est_en_Saisie. It defaults to false and binds two-way by
        /// default, so a XAML binding and the code-behind share the name-entry state. Its change
        /// callback has an empty body, so changing the value runs no extra code in this class.
        /// </summary>
        public static readonly DependencyProperty NomListe_est_en_SaisieProperty = DependencyProperty.Register(global::ar.a("", 60476), typeof(bool), typeof(viewListeDonnees), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender
                       | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(fa_NomListe_est_en_Saisie)));
        #endregion


        #region Declaration des variables

        /// <summary>
        /// Set from DataContext in UserControl_Loaded and null until then, which is why
        /// Filtrer_Liste tests it for null before doing anything.
        /// </summary>
        protected ReflexClient.ViewModels.VM_ListeDonneesBase _oVM_Document;
        /// <summary>
        /// Created once at load. InitSearchRank in Construire_Filtre_Recherche must run before
        /// CalcSearchRank in Filtrer_Liste, so both calls use the same search text.
        /// </summary>
        protected claSoundex _oSoundex;

        /// <summary>
        /// Cached grid of pan_ListeStandard. Its ItemsSource, column filter expression and
        /// scrolling are driven from this class.
        /// </summary>
        private vswDataGrid _Grid;

        /// <summary>
        /// Both storyboards come from the control's resources. Only the closing one has a Completed
        /// handler, so the panel is hidden only once the close animation ends.
        /// </summary>
        private Storyboard _sb_Ouvrir_Config;
        private Storyboard _sb_Fermer_Config;

        /// <summary>
        /// Written by Construire_Filtre_Recherche and read later in the same Filtrer_Liste pass. It
        /// is true only when the search text is non-empty, a soundex column is defined and the text
        /// does not start with '#'.
        /// </summary>
        protected bool _flag_Afficher_rang = false;

        #endregion


        #region Constantes

        // Controles
        public const string key_btn_config = "btn_config";
        /// <summary>
        /// Names under which toolbar controls are identified.
        /// </summary>
        public const string key_btn_modifier_nom_liste = "btn_Modifier_Nom_liste";
        public const string key_txt_nom_liste = "txt_Nom_liste";
        #endregion


        #region Constructeur et Chargement controle

        /// <summary>
        /// Constructeur 
        /// </summary>
        public viewListeDonnees() {
            // Nothing else is wired here because the view model only becomes available through
            // DataContext in UserControl_Loaded.
            InitializeComponent();
        }
        /// <summary>
        /// Evenement : Initialisation controle
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs args)
        {
            // Direct cast: a DataContext of another type throws InvalidCastException, and a null
            // DataContext makes the next line throw.
            _oVM_Document = (VM_ListeDonneesBase)DataContext; 

            // The bag, localisation object and client base come from the view model, so the panel,
            // dialogs and labels work on the same context as the document.
            _oBag = _oVM_Document.Bag;
            _oLocal = _oBag.Local;
            _oBaseCliente = _oVM_Document.BaseCliente;

            // A new soundex helper per load keeps each loaded view's search state apart.
            _oSoundex = new claSoundex();

            // The grid is taken from the panel after InitializeComponent, so it already exists
            // here.
            _Grid = pan_ListeStandard.Grid; 

            // Paired with DialogService_Desabonner in UserControl_Unloaded.
            DialogService_Abonner(_oVM_Document); 

            // Every handler subscribed here is removed in UserControl_Unloaded. If one is raised
            // off the UI thread, it re-invokes itself through the Dispatcher.
            _oVM_Document.Model_Charge += new EventHandler(ev_Model_Charge); 
            _oVM_Document.Model_ReAffiche += new EventHandler(ev_Model_ReAffiche); 

            _oVM_Document.Demande_Liste_Colonnes += new EventHandler(ev_Demande_Liste_Colonnes); 
            _oVM_Document.ListeDonnees_Actualisation += new EventHandler(ev_ListeDonnees_Actualisation); 
            _oVM_Document.ListeDonnees_Actualisee += new EventHandler(ev_ListeDonnees_Actualisee); 
            _oVM_Document.ListeDonnees_Raffraichie += new EventHandler(ev_ListeDonnees_Raffraichie); 

            // Fetched with 'as'. If a resource is absent the field stays null, and the Completed
            // subscription below would throw.
            this._sb_Ouvrir_Config = this.Resources[global::ar.a("", 63687)] as Storyboard;
            this._sb_Fermer_Config = this.Resources[global::ar.a("", 62890)] as Storyboard;

            // Clearing the panel's visibility and telling the view model is left to this callback,
            // so the panel stays on screen during the close animation.
            this._sb_Fermer_Config.Completed += new EventHandler(ev_Config_Fermee); 

            // The panel is set up with the schema table id before its button flags are set and
            // before the view model loads. This way list events raised during loading find the
            // panel ready.
            pan_ListeStandard.Initialiser(_oBag, _oBaseCliente, _oVM_Document.SchemaTable.Id_SchemaTable, this); 

            pan_ListeStandard.btn_Dupliquer_est_visible = false; 
            pan_ListeStandard.btn_Visualiser_est_visible = true; 
            pan_ListeStandard.btn_MarquerLu_est_visible = true; 
            pan_ListeStandard.btn_Colonnes_est_visible = true; 
            pan_ListeStandard.btn_Favori_est_visible = true; 
    
            // Hook for derived views. It runs after the panel is configured and before labels and
            // loading, so overrides can adjust controls first.
            Controle_Initialiser_Heritage(); 

            this.Controle_MAJ_Libelles(); 

            // Activer_vue runs before Charger_vue. Loading may raise Model_Charge or
            // ListeDonnees_Actualisee, which the subscriptions above already handle.
            _oVM_Document.Activer_vue(); 

            _oVM_Document.Charger_vue(); 

            // Set last, so filter and selection events the panel raises while loading are ignored
            // by ev_ListeStandard_Filter_Changed and ev_ListeStandard_Selection_Changed.
            _View_est_Initialisee = true; 
        }

        /// <summary>
        /// Teardown mirrors UserControl_Loaded. Clearing the status bar sits in its own try with an
        /// empty catch, so a failure there does not stop the unsubscriptions.
        /// </summary>
        private void UserControl_Unloaded(object sender, RoutedEventArgs args) {

            
            // Clears the status bar text written by Filtrer_Liste and Afficher_Statut_Liste.
            try {
                RAZ_Barre_Statut();
            } catch  {
            }

            try {
                DialogService_Desabonner(_oVM_Document);

                // Removing with a new EventHandler works because delegate equality compares target
                // and method, so the handler added at load is found.
                _oVM_Document.Model_Charge -= new EventHandler(ev_Model_Charge);
                _oVM_Document.Model_ReAffiche -= new EventHandler(ev_Model_ReAffiche);
                _oVM_Document.Demande_Liste_Colonnes -= new EventHandler(ev_Demande_Liste_Colonnes);
                _oVM_Document.ListeDonnees_Actualisation -= new EventHandler(ev_ListeDonnees_Actualisation);
                _oVM_Document.ListeDonnees_Actualisee -= new EventHandler(ev_ListeDonnees_Actualisee);
                _oVM_Document.ListeDonnees_Raffraichie -= new EventHandler(ev_ListeDonnees_Raffraichie);
            } catch  {
            }

        }

        /// <summary>
        /// Evenement exterieur : Initialisation controle spécifique
        /// </summary>
        protected virtual void Controle_Initialiser_Heritage() {
        }

        #endregion


        #region Gestion des filtres Types de listes

        /// <summary>
        /// Sets up a "my companies" filter checkbox for derived views. Example: with
        /// Commercial_Defini true, Voir_Toutes_les_Societes false and p_societe_est_obligatoire
        /// true, the box is labelled, checked and locked. With Voir_Toutes_les_Societes true it is
        /// only labelled and keeps its state. With Commercial_Defini false it is collapsed whatever
        /// the other flags are.
        /// </summary>
        protected void fa_Initialiser_filtre_Mes_societes(CheckBox p_checkbox, string p_lib_filtre, bool p_societe_est_obligatoire)
        {
            if (_oBag.UserInfo.Commercial_Defini)
            {
                p_checkbox.Content = p_lib_filtre;
                if ((!(_oBag.UserInfo.Voir_Toutes_les_Societes) && p_societe_est_obligatoire))
                {
                    p_checkbox.IsChecked = true;
                    p_checkbox.IsEnabled = false;
                }
            }
            else
            {
                p_checkbox.Visibility = Visibility.Collapsed;
            }
        }

        #endregion


        #region Gestion des controles

        /// <summary>
        /// Mise a jour des boutons
        /// </summary>
        private void Controle_MAJ_Libelles() {
            // Toolbar texts are set by control key, and labels are read from the localisation
            // object with the resource id and a default text.
            _ToolBar1.SetText(global::ar.a("", 62383), (_oLocal.GetText(Asy.IdRes, global::ar.a("", 60947), global::ar.a("", 62896), Array.Empty<string>()) + global::ar.a("", 59464)));


            lbl_recents.Text = _oLocal.GetText(Asy.IdRes, global::ar.a("", 59505), global::ar.a("", 62912), Array.Empty<string>());
            lbl_favoris.Text = _oLocal.GetText(Asy.IdRes, global::ar.a("", 59312), global::ar.a("", 58784), Array.Empty<string>());
            lbl_nouveaux.Text = _oLocal.GetText(Asy.IdRes, global::ar.a("", 58337), global::ar.a("", 62345), Array.Empty<string>());

            // The search watermark comes from the view model with a fixed suffix appended.
            txt_Rechercher.Watermark = _oVM_Document.Lib_Watermark_Recherche + global::ar.a("", 58980);
            _ToolBar1.SetText(global::ar.a("", 58301), _oLocal.GetText(Asy.IdRes, global::ar.a("", 60122), global::ar.a("", 60978), Array.Empty<string>()));

            _ToolBar1.SetText(global::ar.a("", 63299), _oLocal.GetText(Asy.IdRes, global::ar.a("", 60312), global::ar.a("", 57489), Array.Empty<string>()));
        }

        /// <summary>
        /// Interface publique pour reception ordre externe
        /// Basculer le panneau de config
        /// </summary>
        public void Controle_Basculer_Switch_Config() {
            // SwitchButton flips the toolbar toggle first, so Config_Basculer_Affichage then reads
            // the new checked state. Swapping the two calls would open when it should close.
            _ToolBar1.SwitchButton(global::ar.a("", 61618));
            Config_Basculer_Affichage();
        }

        /// <summary>
        /// Interne : Basculer le panneau de config
        /// </summary>
        private void Config_Basculer_Affichage() {
            // The checked state decides the direction. Opening shows the panel and informs the
            // view model at once, while closing only starts the animation and leaves the rest to
            // ev_Config_Fermee.
            if (_ToolBar1.IsChecked(global::ar.a("", 59543))) {
                _sb_Ouvrir_Config.Begin(_Boite_Config);
                _Panel_Config.Visibility = Visibility.Visible;
                _oVM_Document.Action_Basculer_Vue_Config(true);
                return;
            }
            _sb_Fermer_Config.Begin(_Boite_Config);
        }

        /// <summary>
        /// Evenement : Apres la fermeture de la boite de config, on reaffiche la liste
        /// </summary>
        private void ev_Config_Fermee(object sender, EventArgs args) {
            // Hidden rather than Collapsed, so the panel keeps its layout space while out of view.
            _Panel_Config.Visibility = Visibility.Hidden;
            _oVM_Document.Action_Basculer_Vue_Config(false);
        }

        /// <summary>
        /// Interface publique pour reception ordre externe
        /// Fermer la saisie du nom en cours
        /// </summary>
        public void Controle_Fermer_Saisie_Nom_Liste() {
            // Only acts while name entry is active, so the many callers can invoke it without
            // checking. It leaves entry mode, unchecks the toolbar button to match, and asks the
            // view model to save the name.
            if (NomListe_est_en_Saisie) {
                NomListe_est_en_Saisie = false;
                _ToolBar1.UncheckButton(global::ar.a("", 59665));
                _oVM_Document.Action_MAJ_Nom_Liste();
            }
        }

        #endregion


        #region "NomListe_est_en_Saisie"

        /// <summary>
        /// If (True) le texte de la muse à jour est en cours de saisie 
        /// </summary>
        [Description("NomListe_est_en_Saisie")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool NomListe_est_en_Saisie {
            // Reads and writes the dependency property, so a binding and this class share one
            // value.
            get { return (bool)GetValue(NomListe_est_en_SaisieProperty); }
            set { SetValue(NomListe_est_en_SaisieProperty, value); }
        }

        /// <summary>
        /// Empty change callback: changing NomListe_est_en_Saisie triggers no code here.
        /// </summary>
        private static void fa_NomListe_est_en_Saisie(System.Windows.DependencyObject sender, System.Windows.DependencyPropertyChangedEventArgs args) {
        }
        #endregion


        #region Interface (Mmessenger et DialogService)

        /// <summary>
        /// Evènement : reaffichage du modele, on ferme la configuration si elle est ouverte
        /// </summary>
        private void ev_Model_ReAffiche(object sender, System.EventArgs args)
        {
            // Marshals to the UI thread with a synchronous Invoke, then returns so the body runs
            // only once, on the UI thread.
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_Model_ReAffiche(sender, args)));
                return;
            }

            // When the configuration is open, it is closed through the same toggle path as the
            // button, so the toolbar state, the animation and the view model stay in step.
            if (_ToolBar1.IsChecked(global::ar.a("", 63012))) {
                Controle_Basculer_Switch_Config();
            }
            return;
        }

        /// <summary>
        /// Evènement : modèle chargé, la barre et les filtres reprennent le document
        /// </summary>
        private void ev_Model_Charge(object sender, System.EventArgs args)
        {
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_Model_Charge(sender, args)));
                return;
            }

            // A pending list name is committed first, before the newly loaded model's values
            // replace the controls.
            Controle_Fermer_Saisie_Nom_Liste();
            // Restores the search text and checkbox states that Construire_Filtre_Recherche saved
            // into the model.
            txt_Rechercher.Text = _oVM_Document.Model.txt_rechercher;
            chk_filtre1.IsChecked = _oVM_Document.Model.chk_filtre1;
            chk_filtre2.IsChecked = _oVM_Document.Model.chk_filtre2;
            chk_favoris.IsChecked = _oVM_Document.Model.chk_favoris;
        }

        /// <summary>
        /// Evènement : la liste va être relue, la grille lâche ses données
        /// </summary>
        private void ev_ListeDonnees_Actualisation(object sender, System.EventArgs args)
        {
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_ListeDonnees_Actualisation(sender, args)));
                return;
            }

            // The grid lets go of its data before the list is read again, so it does not show the
            // view being replaced.
            _Grid.ItemsSource = null;
        }

        /// <summary>
        /// Evènement : la liste déjà lue est réaffichée
        /// </summary>
        private void ev_ListeDonnees_Raffraichie(object sender, System.EventArgs args)
        {
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_ListeDonnees_Raffraichie(sender, args)));
                return;
            }

            // Re-applies search, column filter, ranking and sort to the data already loaded.
            Filtrer_Liste();
        }

        /// <summary>
        /// Evènement : reception ordre memoriser les colonnes de la grille
        /// </summary>
        private void ev_Demande_Liste_Colonnes(object sender, System.EventArgs args)
        {
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_Demande_Liste_Colonnes(sender, args)));
                return;
            }

            // Lets the panel record the current grid columns on the view model's request.
            pan_ListeStandard.Grille_Memoriser_Colonnes();
        }

        /// <summary>
        /// Evènement : reception liste de données actualisée
        /// </summary>
        private void ev_ListeDonnees_Actualisee(object sender, EventArgs args)
        {
            if ((!this.Dispatcher.CheckAccess()))
            {
                this.Dispatcher.Invoke(new System.Action(() => ev_ListeDonnees_Actualisee(sender, args)));
                return;
            }

            // Order matters: the data and field table go first, columns are generated from
            // dt_ChampRef, the filter and sort are applied, and only then is the view bound to the
            // grid.
            pan_ListeStandard.ds_Liste = _oVM_Document.ds_Liste;
            pan_ListeStandard.dt_ChampRef = _oVM_Document.dt_ChampRef;
            pan_ListeStandard.Grille_Generer_Colonnes();
            Filtrer_Liste();
            _Grid.ItemsSource = _oVM_Document.dv_Liste;
        }

        #endregion

        #region "Evenemnts"

        private bool Ctrl_est_Enfonce() {
            // Only the left Ctrl key counts, so the Ctrl shortcuts below do not fire with right
            // Ctrl alone.
            return Keyboard.IsKeyDown(Key.LeftCtrl);
        }

        /// <summary>
        /// Evenement : Gestion des raccourcis claviers
        /// </summary>
        private void UserControl_PreviewKeyDown(object sender, KeyEventArgs args) {

            // Handled in the Preview phase, so these keys reach this view before the focused child
            // control.
            switch (args.Key) {
                case Key.Escape: {
                        //Echap : Fermer la configuration des listes
                        //------------------------------
                        if (_ToolBar1.IsChecked(global::ar.a("", 60091))) {
                            Controle_Basculer_Switch_Config();
                        }
                        break;
                    }

                case Key.F5: {
                        //F5 : Recharger la liste
                        //------------------------------
                        _oVM_Document.Action_Recharger_Liste();
                        break;
                    }

                case Key.F11: {
                        //F11 : Afficher la table des données
                        //------------------------------
                        if (Ctrl_est_Enfonce()) {
                            // Ctrl+F11 opens a viewer on the DataView's underlying table. That
                            // shows every row of the table, not only the filtered ones.
                            if ((_oVM_Document.dv_Liste != null)) {
                                var xViewer = new frmTableViewer();
                                xViewer.Formulaire_Configurer(_oVM_Document.dv_Liste.Table);
                                xViewer.Show();
                            }
                        }
                        break;
                    }

                case Key.F12: {
                        //F12: Afficher la requete
                        //----------------------------
                        if (Ctrl_est_Enfonce()) {
                            // Ctrl+F12 joins the view model's last request, the current RowFilter
                            // and the Sort into one text, copies it to the clipboard and shows it.
                            var xTexte = (_oVM_Document.LastRequest + Environment.NewLine + global::ar.a("", 57632) + Environment.NewLine + global::ar.a("", 62174) + _oVM_Document.dv_Liste.RowFilter + Environment.NewLine + global::ar.a("", 62761) + _oVM_Document.dv_Liste.Sort);

                            Clipboard.Clear();
                            Clipboard.SetText(xTexte);
                            MessageBox_Show(xTexte, "", MessageBoxImage.None, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
                        }
                        break;
                    }

                case Key.F9: {
                        //F9  : Afficher le serial
                        //----------------------------
                        if (Ctrl_est_Enfonce()) {
                            // Ctrl+F9 acts only when a serial is present. It fills a debug
                            // document from the serial, writes its text to a fixed path and opens
                            // that file through the shell.
                            if (!(string.IsNullOrWhiteSpace(_oVM_Document.Serial))) {
                                var xStream = new claXmlStream();
                                var xChemin = (global::ar.a("", 60106));
                                object xDocument = _oVM_Document.Creer_Document_Debug();
                                xStream.Deserialiser(_oVM_Document.Serial, ref xDocument);
                                File.WriteAllText(xChemin, xStream.ToText());
                                Process.Start(xChemin);
                            }
                        }
                        break;
                    }
            }
        }


        /// <summary>
        /// Evenement souris gauche haut
        /// Si on est pas dans la zone des boutons de controle, on ferme la boite de saisie du nom de la liste
        /// Si la souris est hors de la boite de config, on ferme la configuration
        /// </summary>
        private void UserControl_PreviewMouseDown(object sender, MouseButtonEventArgs args) {
            // A click outside both name-entry toolbar controls commits the name. This runs before
            // the config-box test, so it also happens for clicks inside the configuration box.
            if (!(_ToolBar1.IsMouseOverControl(global::ar.a("", 57973)) || _ToolBar1.IsMouseOverControl(global::ar.a("", 60949)))) {
                Controle_Fermer_Saisie_Nom_Liste();
            }
            // Clicks inside the configuration box must not close it.
            if ((_Boite_Config.IsMouseOver)) {
                return;
            }
            // A click elsewhere closes an open configuration. Clicks on the config button itself
            // are left to btn_Config_Click, so the toggle is not applied twice.
            if (!(_ToolBar1.IsMouseOverControl(global::ar.a("", 63000)))) {
                if (_ToolBar1.IsChecked(global::ar.a("", 63000))) {
                    Controle_Basculer_Switch_Config();
                }
            }
        }
        #endregion

        #region "Evenements : controles standards"

        #region "Boutons"


        /// <summary>
        /// Evenement bouton cliqué : Partager / Supprimer partage
        /// </summary>
        private void btn_Partager_Click(object sender, RoutedEventArgs args)
        {
            // Commits any name being entered before the share dialog opens.
            Controle_Fermer_Saisie_Nom_Liste();
            Action_Partager();
        }


        #endregion


        #region Bouton favoris

        /// <summary>
        /// Evenement bouton cliqué : Marquer favoris
        /// </summary>
        private void btn_Favori_Click(object sender, RoutedEventArgs args)
        {
            // Commits any name being entered before the favourite state is toggled.
            Controle_Fermer_Saisie_Nom_Liste();
            Action_Favori();
        }

        #endregion


        #region "Saisie du nom d'une liste"


        /// <summary>
        /// Evenement Bouton cliqué : Activer la zone de saisie du nom d'une liste
        /// </summary>
        private void btn_Modifier_Nom_Liste_Click(object sender, RoutedEventArgs args)
        {
            // Only a MetroToolButton sender is handled, and the entry state mirrors its checked
            // state.
            var xBouton = (sender) as MetroToolButton;
            if ((xBouton == null)) {
                return;
            }
            NomListe_est_en_Saisie = xBouton.IsChecked;

            // Entering edit mode selects the name control. Leaving it through the button saves the
            // name.
            if (NomListe_est_en_Saisie) {
                _ToolBar1.SelectControl(global::ar.a("", 59424));
            }
            else {
                _oVM_Document.Action_MAJ_Nom_Liste();
            }
        }

        /// <summary>
        /// Evenement : Appui touche dans la zone de saisie du nom d'une liste
        /// </summary>
        private void txt_Nom_Liste_KeyDown(object sender, KeyEventArgs args)
        {
            // Return and Tab both commit and move focus to the grid. Other keys reach the text box
            // as usual.
            switch (args.Key) {
                case Key.Return:
                case Key.Tab: {
                        Controle_Fermer_Saisie_Nom_Liste();
                        _Grid.Focus();
                        break;
                    }
            }
        }


        #endregion


        #region Affichage

        /// <summary>
        /// Evenement bouton cliqué : Affichage de la configuration
        /// </summary>
        private void btn_Config_Click(object sender, RoutedEventArgs args)
        {
            // No SwitchButton call here, because the click has already toggled the button's
            // checked state.
            Config_Basculer_Affichage();
        }
        #endregion

        #region "Recherche et filtres"
        /// <summary>
        /// Evenement txt_Recherche : Filtre modifié
        /// </summary>
        private void txt_Rechercher_Filter_Changed(object sender, EventArgs args)
        {
            // Header sorting is cleared so that, after filtering, the rank or the view model's
            // sort decides the order.
            pan_ListeStandard.HeaderColumnSortClear();
            Filtrer_Liste();
        }

        /// <summary>
        /// Evenement checkbox filtre1 et filtre2 Cliqué : Filtrer les données
        /// </summary>
        private void chk_filtre_Click(object sender, RoutedEventArgs args)
        {
            Filtrer_Liste();
        }


        /// <summary>
        /// Evenement ListeStandard : Filtre modifié
        /// </summary>
        private void ev_ListeStandard_Filter_Changed(object sender, EventArgs args)
        {
            // The guard ignores filter events raised by the panel while the view is still loading.
            if (_View_est_Initialisee)
                Filtrer_Liste();
        }

        /// <summary>
        /// Evenement ListeStandard : Selection modifié
        /// </summary>
        private void ev_ListeStandard_Selection_Changed(object sender, EventArgs args)
        {
            // Refreshes only the status bar on selection changes, without filtering again.
            if (_View_est_Initialisee)
                Afficher_Statut_Liste();
        }


        /// <summary>
        /// Evenement ListeStandard : Clic bouton colonnes
        /// </summary>
        private void ev_ListeStandard_OpenPickerButtonClick(object sender, GenericEventArgs<Point> args)
        {
            // The click position is passed on so the picker window opens near the button.
            Afficher_Picker_Colonnes(args.value);
        }

        /// <summary>
        /// Evenement ListeStandard : Demande Action simple (Envoi signalement vers mise a jour du controle principal gérant la ribbon)
        /// </summary>
        private void ev_ListeStandard_Demande_Action(object sender, ReflexClient.Common.ActionRequestEventArgs args)
        {
            // The schema table id is stamped on the request so receivers know which list sent it.
            // ModifierEtat goes to its own messenger context, and every other action goes to
            // ControleListeDemandeAction.
            args.Id_SchemaTable = _oVM_Document.SchemaTable.Id_SchemaTable;

            switch (args.Action) {
                case Common.eActionRequest.ModifierEtat: {
                        Messenger.Default.Send(args, ReflexClient.Common.eMessengerContext.ModifierEtat);
                        break;
                    }

                default: {
                        Messenger.Default.Send(args, ReflexClient.Common.eMessengerContext.ControleListeDemandeAction);
                        break;
                    }
            }
        }

        /// <summary>
        /// Afficher la fenetre de sélection des colonnes
        /// </summary>
        private void Afficher_Picker_Colonnes(Point p_position)
        {
            // The picker is owned by the hosting window and given the field and group tables.
            var xPicker = new WinPickerChamp(_oBag, WinPickerChamp.eContexte.ListeParametrable, WinPickerChamp.eCible.Colonnes) { Owner = Window.GetWindow(this) };
            xPicker.Positionner(p_position);
            xPicker.dt_Champ = _oVM_Document.dt_ChampRef;
            xPicker.dt_Champ_Groupe = _oVM_Document.dt_Groupe;
            xPicker.Charger();
            // Only a confirmed dialog leads to a reload, and only when the command can execute, so
            // the chosen columns are read again from the source.
            if ((xPicker.ShowDialog() == true)) {
                if ((_oVM_Document.cmd_Recharger_Liste.CanExecute(null))) {
                    _oVM_Document.cmd_Recharger_Liste.Execute(null);
                }
            }
        }
        #endregion

        #endregion


        #region Fonctions courantes et evenements generiques

        /// <summary>
        /// Action sur la boite de dialogue du gestion de partage
        /// </summary>
        public void Action_Partager() {
            // The share dialog starts from the model's owner, share level and user list. Editing
            // depends on Modification_est_autorisee.
            var xDialogue = new WinDialogXmldocPartage(_oBag, _oBaseCliente);
            xDialogue.Owner = Window.GetWindow(this);
            xDialogue.Charger(_oVM_Document.Model.Id_user_prop, _oVM_Document.Model.niveau_part, _oVM_Document.Model.list_users_partage, _oVM_Document.Modification_est_autorisee, false);
            var xResultat = xDialogue.ShowDialog();
            // Only a confirmed dialog updates sharing, after which the configuration view is laid
            // out again so it shows the new sharing.
            if (xResultat == true) {
                _oVM_Document.Action_MAJ_Partage(xDialogue.niveau_part, xDialogue.list_users_partage);
                this._oVM_Document.Agencer_vue_Config();
            }
        }


        /// <summary>
        /// Basculer le favori de la liste et signaler l'ajout ou le retrait sur l'ecran d'accueil
        /// </summary>
        private void Action_Favori() {
            // The selection targets the Liste table, with no source table and an id of -1.
            var xSelection = new claMessengerSelection(global::eSchemaTable.Aucun, -1){ Id_Table = global::eSchemaTable.Liste};

            // The model's Favori is toggled first, then the new value is sent, so the home screen
            // adds the list when it becomes a favourite and removes it otherwise.
            _oVM_Document.Model.Favori = !_oVM_Document.Model.Favori;
            xSelection.Checked = _oVM_Document.Model.Favori;
            xSelection.ItemList.Add(_oVM_Document.Model.Id_liste, global::ar.a("", 59627), xSelection.Checked);
            Messenger.Default.Send(xSelection, ReflexClient.Common.eMessengerContext.SelectionMultipleAddRemoveHomeScreen);
        }


        /// <summary>
        /// Filtre de la zone de recherche (soundex de la liste) ; un texte cherché classe les lignes par rang
        /// </summary>
        private string Construire_Filtre_Recherche()
        {
            // Null text becomes empty and is trimmed. Text and checkbox states are stored into the
            // model on every call, so ev_Model_Charge can restore them later.
            string xTexte = (txt_Rechercher.Text ?? "").Trim();
            _oVM_Document.Model.txt_rechercher = xTexte;
            _oVM_Document.Model.chk_filtre1 = chk_filtre1.IsChecked == true;
            _oVM_Document.Model.chk_filtre2 = chk_filtre2.IsChecked == true;
            _oVM_Document.Model.chk_favoris = chk_favoris.IsChecked == true;
            // The rank flag is reset on each call, so ranking stays off unless this pass turns it
            // on.
            _flag_Afficher_rang = false;
            // Empty text or no soundex column gives an empty filter, which the caller's addAnd
            // merges with the grid filter.
            if (xTexte.Length == 0 || string.IsNullOrEmpty(_oVM_Document.Nom_colonne_Soundex)) {
                return "";
            }
            _oSoundex.InitSearchRank(xTexte);
            // A leading '#' still builds the filter but turns ranking off. Example: "  dupont "
            // becomes "dupont" with ranking on, while "#12" gives a filter with no rank.
            _flag_Afficher_rang = !xTexte.StartsWith("#");
            return _oVM_Document.App_ListeParam.Construire_Filtre_soundex(_oSoundex, xTexte, _oVM_Document.Nom_colonne_Soundex);
        }

        /// <summary>
        /// Barre d'état : nombre de lignes de la liste et statistiques de la sélection
        /// </summary>
        private void Afficher_Statut_Liste()
        {
            // The status shows the row count of the filtered view, formatted with a format string,
            // plus the view model's statistics for the selected rows.
            var xCompStat = _oVM_Document.Construire_Message_Statut(pan_ListeStandard.Get_Liste_Datarow_Selectionnes());
            MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, global::ar.a("", 60480), global::ar.a("", 58440), _oVM_Document.dv_Liste.Count.ToString(global::ar.a("", 58503))), xCompStat);
        }

        /// <summary>
        /// Filtre la liste, recherche les points dans les colonnes string pour classer les resultats et met a jour le statut
        /// </summary>
        private void Filtrer_Liste() {
            // With no view model, no table, no columns or no rows, the status is cleared and the
            // RowFilter and Sort stay as they are.
            if (_oVM_Document == null || _oVM_Document.ds_Liste == null || _oVM_Document.ds_Liste.Tables.Count == 0 || _oVM_Document.ds_Liste.Tables[0].Columns.Count == 0 || _oVM_Document.ds_Liste.Tables[0].Rows.Count == 0 || _oVM_Document.dv_Liste.Table == null) {
                RAZ_Barre_Statut();
                return;
            }


            //
            //Filtre Complementaire
            //
            string xFilter = "";
            // Once the grid reports a syntax error, the RowFilter is cleared and the final filter
            // assignment is skipped.
            bool xFiltre_Valide = true;

            //Filtre 1
            if (xFiltre_Valide) {
                // addAnd merges conditions into xFilter, and the search condition is added first.
                CalreVo.Kernel.SqlTools.addAnd(ref xFilter, Construire_Filtre_Recherche());
            }

            if (xFiltre_Valide) {
                // The grid builds its own expression from its column filters. A syntax error shows
                // all rows instead of a partial filter.
                _Grid.BuildFilter();
                if (_Grid.SyntaxError) {
                    xFiltre_Valide = false;
                    _oVM_Document.dv_Liste.RowFilter = "";
                }
                else {
                    CalreVo.Kernel.SqlTools.addAnd(ref xFilter, _Grid.FilterExpression);
                }
            }

            if (xFiltre_Valide) {
                try {
                    // Comparisons are made case-insensitive before the filter is applied. An
                    // expression the DataView rejects falls back to an empty filter.
                    _oVM_Document.dv_Liste.Table.CaseSensitive = false;
                    _oVM_Document.dv_Liste.RowFilter = xFilter;
                }
                catch  {
                    _oVM_Document.dv_Liste.RowFilter = "";
                }
            }


            //
            //Lecture du filtre et recherche
            //
            if (_flag_Afficher_rang) {
                // Maps each row's key value, cast to int, to its rank. Two visible rows with the
                // same key would make Add throw.
                Dictionary<int, int> xDic = new Dictionary<int, int>();
                int xMaxPoints = 0;
                int xSimilarity = 0;
                //On balaye toutes les colonnes soundex
                var xColsSoundex = _oVM_Document.Nom_colonne_Soundex.Split(';');
                // When the soundex column setting contains the marker string after its first
                // character, it is treated as a ';'-separated list. Each row then keeps its best
                // score, so scores of 40 and 75 give 75.
                if ((_oVM_Document.Nom_colonne_Soundex.IndexOf(global::ar.a("", 59056)) > 0)) {
                    //Cas de soundex IN 
                    foreach (DataRowView xRow in _oVM_Document.dv_Liste) {
                        xMaxPoints = 0;
                        for (int i = 0; i < xColsSoundex.Count(); i++) {
                            xSimilarity = _oSoundex.CalcSearchRank((string)xRow.Row[xColsSoundex[i]]);
                            if (xSimilarity > xMaxPoints)
                                xMaxPoints = xSimilarity;
                        }

                        xDic.Add((int)xRow.Row[_oVM_Document.SchemaTable.Col_Cle], xMaxPoints);
                    }
                }
                else {
                    //Cas soundex classique
                    foreach (DataRowView xRow in _oVM_Document.dv_Liste) {
                        xDic.Add((int)xRow.Row[_oVM_Document.SchemaTable.Col_Cle], _oSoundex.CalcSearchRank((string)xRow.Row[_oVM_Document.Nom_colonne_Soundex]));
                    }
                }

                foreach (System.Collections.Generic.KeyValuePair<int, int> xKeyPair in xDic) {
                    // Rows.Find needs a primary key on the table. Ranks go into the table's rank
                    // column, and deleted rows are skipped.
                    DataRow xRow = _oVM_Document.ds_Liste.Tables[0].Rows.Find(xKeyPair.Key);
                    if ((xRow != null) && xRow.RowState != DataRowState.Deleted) {
                        xRow[global::ar.a("", 58955)] = xKeyPair.Value;
                    }
                }

                try {
                    // The sort is a fixed prefix followed by the view model's sort. If the
                    // DataView rejects it, the view is left unsorted.
                    _oVM_Document.dv_Liste.Sort = (global::ar.a("", 62923) + _oVM_Document.Construire_SQL_Tri());
                }
                catch  {
                    _oVM_Document.dv_Liste.Sort = "";
                }

                // The rank column is shown only while ranking is active, and is collapsed
                // otherwise.
                if ((pan_ListeStandard.col_rang != null)) {
                    pan_ListeStandard.col_rang.Visibility = Visibility.Visible;
                }
            }
            else {
                if ((pan_ListeStandard.col_rang != null)) {
                    pan_ListeStandard.col_rang.Visibility = Visibility.Collapsed;
                }

                try {
                    // Without ranking, only the view model's sort applies, and an invalid one
                    // leaves the view unsorted.
                    _oVM_Document.dv_Liste.Sort = _oVM_Document.Construire_SQL_Tri();
                }
                catch  {
                    _oVM_Document.dv_Liste.Sort = "";
                }
            }


            //Statistiques de liste
            //--------------------------
            var selection = pan_ListeStandard.Get_Liste_Datarow_Selectionnes();
            var xCompStat = _oVM_Document.Construire_Message_Statut(selection);
            // More than one row gives a message with the formatted count, exactly one row gives a
            // singular message, and no row gives a third message. All three include the selection
            // statistics.
            if ((_oVM_Document.dv_Liste.Count > 1)) {
                MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, global::ar.a("", 60480), global::ar.a("", 58440), _oVM_Document.dv_Liste.Count.ToString(global::ar.a("", 58503))), xCompStat);
            }
            else if ((_oVM_Document.dv_Liste.Count == 1)) {
                MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, global::ar.a("", 60480), global::ar.a("", 59627), Array.Empty<string>()), xCompStat);
            }
            else {
                MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, global::ar.a("", 62805), global::ar.a("", 58341), Array.Empty<string>()), xCompStat);
            }

            //Se positionner eventuellement sur le premier item
            //-------------------------------------------------
            if ((_oVM_Document.dv_Liste.Count > 0)) {
                // Scrolls to the first row of the filtered, sorted view, and UpdateLayout makes
                // the layout pass happen now.
                _Grid.ScrollIntoView(_oVM_Document.dv_Liste[0]);
                _Grid.UpdateLayout();
            }

        }



        #endregion

    }
}
