/*
 * Code-behind for a tooltip panel that shows one participant's details. Both constructors build
 * the XAML, attach the panel to its host and then call ChargerParticipant, which fills a
 * ViewModelPopupInfoParticip, binds it as DataContext and then runs Charger and Localiser. Charger
 * sets the e-mail hyperlink target and calls AfficherTelephones, which hides empty phone fields.
 * For contacts, it also hides participant numbers that repeat a company number, using
 * MasquerDoublons.
 */
#pragma warning disable 1591

namespace ReflexClient.Panels {
    
    
    /// <summary>
    /// panToolTipParticip
    /// </summary>
    public partial class panToolTipParticip : ReflexClient.Panels.PanelBase {
        
        #region Private Fields
        /// <summary>
        /// Created and filled in ChargerParticipant; Charger and AfficherTelephones read its Model,
        /// so neither may run before it is set.
        /// </summary>
        private ViewModelPopupInfoParticip _oViewModel;
        
        private bool _participEstFavoris = false;
        #endregion
        
        #region Public Properties
        /// <summary>
        /// Copied once from Model.est_favoris after the participant is filled; the private setter
        /// keeps it read-only for callers.
        /// </summary>
        public bool ParticipEstFavoris { get => _participEstFavoris; private set => _participEstFavoris = value; }
        #endregion
        
        #region Public Constructors
        public panToolTipParticip(ReflexClient.WindowBase p_parentWindow, ReflexClient.AppLayer.ClaAppLayer p_baseCliente, ReflexClient.Common.ToolTipRequestEventArgs p_args)
        {
            this.InitializeComponent();
            base.ParentWindow = p_parentWindow;
            this.Initialiser(p_baseCliente);
            this.ChargerParticipant(p_baseCliente, p_args);
        }

        public panToolTipParticip(ReflexClient.Views.viewBase p_viewbase, ReflexClient.AppLayer.ClaAppLayer p_baseCliente, ReflexClient.Common.ToolTipRequestEventArgs p_args)
        {
            this.InitializeComponent();
            // This overload has no parent window, so the panel is hosted through the view passed
            // to Initialiser instead.
            base.ParentWindow = null;
            this.Initialiser(p_viewbase, p_baseCliente);
            this.ChargerParticipant(p_baseCliente, p_args);
        }
        #endregion
        
        #region Public Methods
        public override void Initialiser(ReflexClient.Views.viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);
            // Marks the panel as initialised only after the base initialisation has completed.
            base._Panel_est_Initialise = true;
        }

        public override void Localiser()
        {
            this.txt_lib_groupe.Text = _oLocal.GetText(Asy.IdRes, "", "") + "";
            this.txt_lib_tel1_soc.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_tel2_soc.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_tel1_particip.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_tel2_particip.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_portable_particip.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_tel_perso_particip.Text = _oLocal.GetText(Asy.IdRes, "", "");
            this.txt_lib_portable_perso_particip.Text = _oLocal.GetText(Asy.IdRes, "", "");
        }

        public override void Charger()
        {
            // With no e-mail, NavigateUri is left as declared in the XAML rather than cleared.
            if (!string.IsNullOrEmpty(this._oViewModel.Model.email))
            {
                try
                {
                    this.url_email.NavigateUri = this.GetUriEmail(this._oViewModel.Model.email);
                }
                catch
                {
                    // Any failure while building the link leaves the hyperlink without a target
                    // instead of breaking the tooltip.
                    this.url_email.NavigateUri = null;
                }
            }
            this.AfficherTelephones();
        }
        #endregion
        
        #region Private Methods
        private void ChargerParticipant(ReflexClient.AppLayer.ClaAppLayer p_baseCliente, ReflexClient.Common.ToolTipRequestEventArgs p_args)
        {
            eSchemaTable id_SchemaTable = p_args.Id_SchemaTable;
            // Init_DataSet must run before Fill_Participant, and the model must be filled before
            // DataContext is set and Charger reads it.
            this._oViewModel = new ViewModelPopupInfoParticip(this._oBag, p_baseCliente);
            this._oViewModel.Init_DataSet();
            // The second argument is true only when the request's schema table is AUTRE.
            this._oViewModel.Fill_Participant(p_args.Id_Selected, id_SchemaTable == eSchemaTable.AUTRE);
            ParticipEstFavoris = this._oViewModel.Model.est_favoris;
            this.DataContext = this._oViewModel;
            this.Charger();
            this.Localiser();
        }
        
        private void url_email_RequestNavigate(object sender, System.Windows.Navigation.RequestNavigateEventArgs e)
        {
            // Navigation is dropped when the URI text is blank; otherwise the URI is handed to
            // DialogService.Start_Process.
            if (string.IsNullOrWhiteSpace(e.Uri.AbsoluteUri))
            {
                return;
            }
            DialogService.Start_Process(e.Uri.AbsoluteUri);
        }
        
        /// <summary>
        /// Returns null for a null or empty address, or when the text cannot be parsed as a URI, so
        /// callers get either a usable Uri or null and never an exception.
        /// </summary>
        private System.Uri GetUriEmail(string p_email)
        {
            System.Uri result = null;
            if (!string.IsNullOrEmpty(p_email))
            {
                string text = "" + p_email;
                try
                {
                    result = new System.Uri(text);
                }
                catch
                {
                    result = null;
                }
            }
            return result;
        }
        
        /// <summary>
        /// Visibility is only ever set to Collapsed here, never back to Visible, so the method
        /// hides fields and relies on their XAML defaults for the rest.
        /// </summary>
        private void AfficherTelephones()
        {
            // Pairs each participant phone value with the TextBlock that displays it, so that
            // empty and duplicate checks can run over one list.
            System.Collections.Generic.List<System.Tuple<string, System.Windows.Controls.TextBlock>> list = new System.Collections.Generic.List<System.Tuple<string, System.Windows.Controls.TextBlock>>();
            list.Add(new System.Tuple<string, System.Windows.Controls.TextBlock>(this._oViewModel.Model.tel1_particip, this.txt_tel1_particip));
            list.Add(new System.Tuple<string, System.Windows.Controls.TextBlock>(this._oViewModel.Model.tel2_particip, this.txt_tel2_particip));
            list.Add(new System.Tuple<string, System.Windows.Controls.TextBlock>(this._oViewModel.Model.portable_particip, this.txt_portable_particip));
            list.Add(new System.Tuple<string, System.Windows.Controls.TextBlock>(this._oViewModel.Model.tel_perso_particip, this.txt_tel_perso_particip));
            list.Add(new System.Tuple<string, System.Windows.Controls.TextBlock>(this._oViewModel.Model.portable_perso_particip, this.txt_portable_perso_particip));

            if (string.IsNullOrEmpty(this._oViewModel.Model.tel1_soc))
            {
                this.txt_tel1_soc.Visibility = System.Windows.Visibility.Collapsed;
            }
            if (string.IsNullOrEmpty(this._oViewModel.Model.tel2_soc))
            {
                this.txt_tel2_soc.Visibility = System.Windows.Visibility.Collapsed;
            }

            foreach (System.Tuple<string, System.Windows.Controls.TextBlock> current in list)
            {
                if (string.IsNullOrEmpty(current.Item1))
                {
                    current.Item2.Visibility = System.Windows.Visibility.Collapsed;
                }
            }

            // Only contacts get the duplicate check against company numbers; other participants
            // keep every non-empty number visible.
            if (!this._oViewModel.Model.est_contact)
            {
                return;
            }

            // When at most one company number is set, only that number is used for duplicates;
            // when both are empty, nothing more is hidden.
            if (string.IsNullOrEmpty(this._oViewModel.Model.tel1_soc) || string.IsNullOrEmpty(this._oViewModel.Model.tel2_soc))
            {
                if (!string.IsNullOrEmpty(this._oViewModel.Model.tel1_soc))
                {
                    this.MasquerDoublons(this._oViewModel.Model.tel1_soc, ref list);
                    return;
                }
                if (!string.IsNullOrEmpty(this._oViewModel.Model.tel2_soc))
                {
                    this.MasquerDoublons(this._oViewModel.Model.tel2_soc, ref list);
                }
                return;
            }

            // Example: tel1_soc and tel2_soc both "0102" and portable_particip "0102" collapses
            // txt_tel2_soc and txt_portable_particip, leaving a single "0102" shown.
            if (this._oViewModel.Model.tel1_soc == this._oViewModel.Model.tel2_soc)
            {
                this.txt_tel2_soc.Visibility = System.Windows.Visibility.Collapsed;
                this.MasquerDoublons(this._oViewModel.Model.tel1_soc, ref list);
                return;
            }
            this.MasquerDoublons(this._oViewModel.Model.tel1_soc, ref list);
            this.MasquerDoublons(this._oViewModel.Model.tel2_soc, ref list);
        }
        
        /// <summary>
        /// The comparison is exact string equality, so the same number written with other spacing
        /// or punctuation stays visible; every matching entry is collapsed, not just the first.
        /// </summary>
        private void MasquerDoublons(string p_numero, ref System.Collections.Generic.List<System.Tuple<string, System.Windows.Controls.TextBlock>> p_liste)
        {
            if (string.IsNullOrEmpty(p_numero))
            {
                return;
            }
            foreach (System.Tuple<string, System.Windows.Controls.TextBlock> current in p_liste)
            {
                if (p_numero == current.Item1)
                {
                    current.Item2.Visibility = System.Windows.Visibility.Collapsed;
                }
            }
        }
        #endregion
    }
}
