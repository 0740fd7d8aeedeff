using System;
using System.Windows;     
using System.Windows.Controls;  
using System.Windows.Input;  
using System.Linq;
using Microsoft.VisualBasic;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using System.Data;
using CalreVo.Wpf;
using CalreVo.Kernel;

namespace ReflexClient.Fenetres
{
    public partial class WinPickerOpport : WindowBase
    {
        protected claAppListeParamOpportunites _App_ListeParam;
        protected claAppOpport _App_Opport;
        
        protected claSoundex _oSoundex;

        #region Attributs 

        private DataSet _dsListe;
        private DataView _dvListe;
        
        private dsListeConfig.dtListeChampDataTable _dtListeChamp;
        
        private int _id_Societe; 

        private bool _bIndicateur;

        private vswDataGridTemplateColumn _ColonneTri { get; set; }

        #endregion Attribute

        #region Proprietes 

        public string Libelle_Choisi { get; set; } = "";

        public int Id_Choisi { get; set; } = 0;

        #endregion

        #region Methodes

        public WinPickerOpport(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            // Ce picker Opport utilise le paramétrage de liste configurable de l'option d'administration des opportunités
            _App_ListeParam = new claAppListeParamOpportunites(_oBag, _oBaseCliente);
            _App_ListeParam.Initialiser();
            _App_Opport = new claAppOpport(_oBag);
            _oSoundex = new claSoundex();
            _dtListeChamp = _App_ListeParam.dsListeConfig.dtListeChamp;
            Initialiser_Windows();
        }

        private void Initialiser_Windows()
        {
            Title = "";
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "Sélectionnez une opportunité dans la liste", "Select an opportunity from the list");
            txt_Rechercher.Watermark = _oLocal.GetText(Asy.IdRes, "Rechercher", "Search") +"...";
            tsw_clotures.OnLabel = _oLocal.GetText(Asy.IdRes, "Oui", "Yes");
            tsw_clotures.OffLabel = tsw_clotures.OnLabel;
            bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Valider", "Save");
            bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "Annuler", "Cancel");
        }

        /// <summary>
        /// Cette procedure est un override car la methode dans la classe parent doit être appelée a la suite 
        /// d'une modification des couleurs de la charte graphique
        /// Ce n'est pas le cas ici donc il n'y a rien à faire.
        /// </summary>
        protected override void Fenetre_Initialiser_heritage()
        { }

        public void Charger(int p_id_societe, string p_lib_societe)
        {
            _id_Societe = p_id_societe;

            txt_Societe.Value = p_lib_societe;
            tsw_clotures.IsChecked = false;
            Construire_Colonnes();//Ajoute les colonnes de la grille
            Remplir_Liste();
            LoadData();
        }

        #region Filtre

        private void txt_Rechercher_Filter_Changed(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
                LoadData();
        }

        private void tsw_clotures_Changed(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
                LoadData();
        }

        private void txt_Societe_RightButtonClick(object sender, System.Windows.RoutedEventArgs e)
        {
            bool? bResultat = null;
            WinPickerSociete oPicker = new WinPickerSociete(_oBag, _oBaseCliente);
            oPicker.Owner = Owner;
            oPicker.Charger();
            bResultat = oPicker.ShowDialog();
            if (bResultat != true)
                return;

            _id_Societe = oPicker.Id_Choisi;
            txt_Societe.Value = oPicker.Libelle_Choisi;
            LoadData();
        }
        #endregion

        #region Actions

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = Select();
            Close();
        }

        #endregion

        #region Fonctions generales protégées

        protected virtual void _Grid_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            bool bSurLigne = _Grid.IsMouseOverRow(e);
            if (!bSurLigne)
                return;

            Select();
            DialogResult = true;
            Close();
        }

        private void _Grid_FilterChanged(object sender, EventArgs e)
        {
            if (_Fenetre_est_Initialisee)
                LoadData();
        }

        #endregion

        #region Fonctions protectées (Métier et SGBD)

        /// <summary>
        /// Traite la sélection
        /// </summary>
        /// <returns>true si une ligne est sélectionnée, sinon false</returns>
        private bool Select()
        {
            DataRow oDt;
            oDt = _Grid.GetSelectedRow();
            if (oDt == null)
                return false;

            Id_Choisi = (int)oDt["id"];
            Libelle_Choisi = (string)oDt["libelle"];

            return true;
        }

        private void Construire_Colonnes()
        {
            // On supprime les colonnes de la grille
            _Grid.Columns.Clear();

            // Colonne cachée contenant la valeur pour le tri
            _ColonneTri = new vswDataGridTemplateColumn("dtemplate_tri")
            {
                CanUserReorder = false,
                CanUserSort = true,
                Width = 80
            };
            _ColonneTri.Header = _oLocal.GetText(Asy.IdRes, "Tri", "Sort"); // Le texte du header (celui de la 1 ere ligne de la grille) sera "Tri"
            _ColonneTri.SortMemberPath = "dtemplate_tri";
            _ColonneTri.CellTemplate = (DataTemplate)_Grid.TryFindResource("dtemplate_tri");
            _ColonneTri.Visibility = Visibility.Collapsed;

            // La colonne est ensuite ajoutée à la grille
            _Grid.Columns.Add(_ColonneTri);

            // Colonne client
            CalreVo.Wpf.vswDataGridTextColumn n1;

            n1 = _Grid.AddTextColumn("1");
            n1.Header = _oLocal.GetText(Asy.IdRes, "Client", "Client");
            n1.Width = new DataGridLength(250);
            n1.MinWidth = 80;
            n1.SetFormat(CalreVo.Wpf.eVswDataType.String, ""); //indique le type de donnée

            CalreVo.Wpf.vswDataGridTextColumn n2;// Colonne opportunité

            n2 = _Grid.AddTextColumn("2");
            n2.Header = _oLocal.GetText(Asy.IdRes, "Opportunité", "Opport");
            n2.Width = new DataGridLength(1, DataGridLengthUnitType.Star);
            n2.MinWidth = 120;
            n2.SetFormat(CalreVo.Wpf.eVswDataType.String, ""); //indique le type de donnée
        }

        /// <summary>
        /// Filtre la liste : la recherche saisie (client, opportunité), la société choisie, les
        /// opportunités clôturées seulement si demandé (comme le filtre des listes d'opportunités),
        /// puis le filtre de la grille
        /// </summary>
        private void LoadData()
        {
            if (_dvListe == null)
                return;

            string sFiltre = "";
            SqlTools.addLikeMidFilter(ref sFiltre, txt_Rechercher.Text, "[1]", "[2]");
            if (_id_Societe > 0 && _dvListe.Table.Columns.Contains("id_societe"))
                SqlTools.addAnd(ref sFiltre, "id_societe = " + _id_Societe);
            if (tsw_clotures.IsChecked != true && _dvListe.Table.Columns.Contains("date_cloture"))
                SqlTools.addAnd(ref sFiltre, "date_cloture is null");

            _Grid.BuildFilter();
            if (!_Grid.SyntaxError)
                SqlTools.addAnd(ref sFiltre, _Grid.FilterExpression);

            try
            {
                _dvListe.RowFilter = sFiltre;
            }
            catch
            {
                _dvListe.RowFilter = "";
            }
        }

        private void Remplir_Liste()
        {
            _dsListe = new DataSet();
            _App_Opport.Fill_Liste(_dsListe, _dtListeChamp, default(eDemandeRequeteSQL)); 

            // Préparer la vue pour le tri
            _dvListe = new DataView();
            _dvListe.Table = _dsListe.Tables[0];
            _dvListe.Sort = "template";
            _Grid.ItemsSource = _dvListe;  // On alimente la grille
        }

        #endregion

        #endregion
    }
}
