/*
 * Builds a flat table of one profile's field rights for a list view, and deletes single rights
 * after the user confirms. Charger_vue has the profile application layer fill the profile dataset,
 * adds restriction lists taken from three form helpers, then copies each crmp_profil_champ row
 * into dt_Liste with labels looked up in the reference tables. The first call also creates
 * ds_Liste and the dv_Liste view over dt_Liste. Later calls refill that same table in place, so
 * the view keeps showing current rows. Deletion marks the dataset row as deleted, sends the
 * dataset to the application layer, and accepts the changes only when that update succeeds.
 */
using System;
using System.Data;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using CalreVo.Kernel;
using System.Windows;
using System.Windows.Forms;

namespace ReflexClient.ViewModels
{
    public class VM_AdminListeProfilChamp : ViewModelBase
    {
        // ---------------------------------------------------------------
        // Membres
        // ---------------------------------------------------------------

        private claAppProfil      _oAppliProfil;

        /// <summary>
        /// Backing field of ds_Liste. It stays null until the first Charger_vue creates it, and it
        /// is passed by ref to the application layer, which may fill or replace it.
        /// </summary>
        private dsProfil1         _dsProfil;
        /// <summary>
        /// Backing field of dv_Liste. The view built in the constructor has no table; the first
        /// Charger_vue replaces it with a view over dt_Liste.
        /// </summary>
        private DataView          _dvProfilChamp;
        private DataTable         _CompleteTable;
        private string            _Titre_Liste       = string.Empty;
        /// <summary>
        /// Backing field of Edition_ligne_est_autorisee, starting at true.
        /// </summary>
        private bool              _Edition_not_lines = true;


        #region Construction/Destruction
        // ---------------------------------------------------------------
        // CONSTRUCTEUR / DESTRUCTEUR
        // ---------------------------------------------------------------

        /// <summary>
        /// Construction 
        /// </summary>
        public VM_AdminListeProfilChamp(claBag         p_oBag, 
                                        ClaAppLayer    p_oBaseCliente = null
                                       )
                                     : base(p_oBag, p_oBaseCliente)
        {
            _oAppliProfil    = new claAppProfil(_oBag);
            _dvProfilChamp   = new DataView();
            // Created with no columns; Charger_dt_Liste adds them on the first fill.
            dt_Liste         = new DataTable();
        }

        #endregion


        #region Méthodes Module

        /// <summary>
        /// Recharge certains types, filtre et mot
        /// </summary>
        /// <param name="p_id_profil"></param>
        public void Charger_vue(int p_id_profil)
        {
            // The first call creates the dataset and the view. Later calls only reload the data,
            // which keeps the existing dv_Liste instance bound to dt_Liste.
            if (!_ViewModel_est_Initialise)
            {
                ds_Liste = new dsProfil1();
                Charger_ds_Liste(p_id_profil);

                Charger_dt_Liste();                         // On transforme le DataSet en Table car en DataSet cela ne fonctionne pas dans la DataList d'ou necessiter de passer en Table.
                
                dv_Liste = new DataView(dt_Liste);
                // An empty RowFilter and Sort show every row of dt_Liste in insertion order.
                dv_Liste.RowFilter = "";
                dv_Liste.Sort      = "";

                _ViewModel_est_Initialise = true;
            }
            else
            {
                Charger_ds_Liste(p_id_profil);

                Charger_dt_Liste();                         // On transforme le DataSet en Table car en DataSet cela ne fonctionne pas dans le DataList d'ou necessiter de passer en Table.
            }
        }

        /// <summary>
        /// Créer/Mise_A_Jour la Table du module
        /// </summary>
        /// <param name="p_id_profil"></param>
        private void Charger_ds_Liste(int p_id_profil)
        {
            // The profile detail is loaded first, then the relation-type and table reference
            // tables, and only then the field numbers for each restriction list.
            this._oAppliProfil.Fill_Detail_Profil(ref this._dsProfil, p_id_profil);

            this._oAppliProfil.Charge_DataTable_Type_Relation(ref this._dsProfil);
            this._oAppliProfil.Charger_DataTable_Table_Profil(ref this._dsProfil);

            Form _frm = null;

            // Each helper is built for the profile, initialised, and asked for its restriction
            // table. That table goes to Charge_DataTable_Num_Champ with a different first argument
            // for each helper (1, 50 and 3).
            ReflexClient.WinForm.claWinProfilChampSociete _frm1 = new WinForm.claWinProfilChampSociete(_oBag, p_id_profil,                ref _frm);
                                                             _frm1.Initialise_Restrictions();
            DataTable _dt_mta_societe = _frm1.GetListeRestrictions();

            this._oAppliProfil.Charge_DataTable_Num_Champ(1, ref this._dsProfil, ref _dt_mta_societe);

            ReflexClient.WinForm.claWinProfilChampMeta _frm3 = new WinForm.claWinProfilChampMeta(_oBag, eSchemaTable.champ_meta, p_id_profil);
                                                       _frm3.Initialise_Restrictions();
            DataTable _dt_mta_meta = _frm3.GetListeRestrictions();

            this._oAppliProfil.Charge_DataTable_Num_Champ(50, ref this._dsProfil, ref _dt_mta_meta);

            // This helper received _frm by ref and may have set it, so it is reset to null before
            // being handed to the establishment helper.
            _frm = null;

            WinForm.claWinProfilChampEtablissement   _frm2 = new WinForm.claWinProfilChampEtablissement  (_oBag, p_id_profil, _frm);
                                             _frm2.Initialise_Restrictions();
            DataTable _dt_mta_etablissement = _frm2.GetListeRestrictions();

            this._oAppliProfil.Charge_DataTable_Num_Champ( 3, ref this._dsProfil, ref _dt_mta_etablissement);         
        }


        /// <summary>
        /// Créer/Mise_A_Jour la Table de la UI
        /// </summary>
        /// <remarks>
        /// On passe par une table car comme cela fonctionne pas avec des DataSet (ils ont besoin d'un DataMember à définir).
        /// </remarks>
        /// <summary>Libellé de la ligne de la table de référence (table, champ, type de relation) du champ de profil</summary>
        private static object Libelle(DataTable p_Table, string p_Filtre, string p_Colonne)
        {
            // Runs a DataTable.Select filter and returns the requested column of the first match,
            // or an empty string when nothing matches. For example, "id_table = 7" with no row for
            // table 7 gives "".
            DataRow[] l_Rows = p_Table.Select(p_Filtre);
            return l_Rows.Length > 0 ? l_Rows[0][p_Colonne] : "";
        }

        private void Charger_dt_Liste()
        {
            // Vider les anciennes lignes :
            dt_Liste.Clear();


            // Clear removes rows but keeps columns. Columns are therefore added only once, because
            // adding an existing column name again would throw.
            if (this.dt_Liste.Columns.Count == 0)
            {
                // Créer les colonnes
                dt_Liste.Columns.Add("id_profil_champ"         , typeof(int));
                dt_Liste.Columns.Add("flag_champ_visible_ok"   , typeof(bool));
                dt_Liste.Columns.Add("flag_champ_edition_ok"   , typeof(bool));
                dt_Liste.Columns.Add("flag_champ_obligatoire_ok", typeof(bool));
                dt_Liste.Columns.Add("lib_type_relation"       , typeof(string));
                dt_Liste.Columns.Add("lib_table"               , typeof(string));
                dt_Liste.Columns.Add("lib_champ"          , typeof(string));
            }


            // Ajouter des lignes :
            foreach(dsProfil1.crmp_profil_champRow row in this._dsProfil.crmp_profil_champ.Rows)
            {
                DataRow dtRow           = dt_Liste.NewRow();
                        dtRow["id_profil_champ"         ] = row["id_profil_champ"];
                        // The filters are built by joining the numeric ids into the expression.
                        // For example, id_table 4 and num_champ 12 give "id_table = 4 AND
                        // num_champ = 12" for the field label.
                        dtRow["lib_table"               ] = Libelle(this._dsProfil.data_Table, "id_table = " + row.id_table, "lib_table");
                        dtRow["lib_champ"               ] = Libelle(this._dsProfil.data_Champ, "id_table = " + row.id_table + " AND num_champ = " + row.num_champ, "lib_champ");
                        dtRow["lib_type_relation"       ] = Libelle(this._dsProfil.data_Type_Relation, "id_type_relation = " + row.id_type_relation, "lib_type_relation");
                        // The three rights flags are copied as is, so DBNull in the dataset stays
                        // DBNull in the list.
                        dtRow["flag_champ_visible_ok"   ] = row["flag_champ_visible_ok"];
                        dtRow["flag_champ_edition_ok"   ] = row["flag_champ_edition_ok"];
                        dtRow["flag_champ_obligatoire_ok"] = row["flag_champ_obligatoire_ok"];
                dt_Liste.Rows.Add(dtRow);
            }     
        }
        #endregion


        #region Propriétés

        /// <summary>
        /// Plain accessors with no change notification, unlike Titre_Liste and
        /// Edition_ligne_est_autorisee, which go through the base SetProperty.
        /// </summary>
        public dsProfil1 ds_Liste
        {
            get { return _dsProfil; }
            set { _dsProfil = value; }
        }

        public DataTable dt_Liste
        {
            get { return this._CompleteTable; }
            set { _CompleteTable = value; }
        }


        public DataView dv_Liste
        {
            get { return this._dvProfilChamp; }
            set { _dvProfilChamp = value; }
        }


        public string Titre_Liste
        {
            get { return this._Titre_Liste; }
            set { base.SetProperty(ref this._Titre_Liste, value); }
        }

        public bool Edition_ligne_est_autorisee
        {
            get { return this._Edition_not_lines; }
            set { base.SetProperty(ref this._Edition_not_lines, value); }
        }

        #endregion


        #region Méthodes : Action

        /// <summary>
        /// Boite de message pour valider la suppression d'un/plusieurs élément(s)
        /// </summary>
        public bool Action_Supprimer_Habilit(int p_id_profil_champ, string p_lib_champ)
        {
            string _Titre;
            string _Text;

            // Title and message come from localized resources. The message takes the field label
            // as an argument, and a second localized line is appended below it.
            _Titre = _oLocal.GetText(Asy.IdRes, "49", null);

            _Text  = _oLocal.GetText(Asy.IdRes, "54", null, p_lib_champ);
            StringTools.ConcatNewLine(ref _Text, _oLocal.GetText(Asy.IdRes, "55", null));

            MessageBoxResult _Rep = MessageBox_Show(_Text, _Titre,
                                                    System.Windows.MessageBoxImage.Question, 
                                                    System.Windows.MessageBoxButton.YesNo, 
                                                    System.Windows.MessageBoxResult.No);
            // The box defaults to No, and only an answer other than No starts the deletion.
            // Otherwise nothing changes and false is returned.
            if (_Rep != System.Windows.MessageBoxResult.No)
            {
                return Model_Supprimer(p_id_profil_champ);
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Prépare les données récupérées par la UI et les envoies à l'AppLayer pour une suppression
        /// </summary>
        /// <param name="p_id_profil_champ">L'identifiant de la ligne à supprimer</param>
        protected bool Model_Supprimer(int p_id_profil_champ)
        {
            bool      _Result = false;
            string _Libelle;
            string _Message;

            try
            {
                // If the id is not in the dataset, FindByid_profil_champ gives null and Delete
                // throws. The catch below then shows an error and returns false.
                DataRow _Row = this.ds_Liste.crmp_profil_champ.FindByid_profil_champ(p_id_profil_champ);

                _Row.Delete();

                if (this._oAppliProfil.Update_Detail_Profil(ref this._dsProfil) == true)
                {
                    // AcceptChanges runs only after a successful update, which drops the deleted
                    // row from the dataset. On failure the row stays marked Deleted. dt_Liste is
                    // not refreshed by this method.
                    this.ds_Liste.AcceptChanges();
                    _Result = true;

                    Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, "76", null), "");
                }
                else
                {
                    _Result  = false;
                    // The failure message joins a localized text with the application layer's
                    // ErrorMsg.
                    _Message = this._oLocal.GetText(Asy.IdRes, "77", null) + " : " + this._oAppliProfil.ErrorMsg;
                    _Libelle = this._oLocal.GetText(Asy.IdRes, "53", null);

                    MessageBox_Show_Error(_Message, _Libelle);
                }
            }
            catch(Exception e)
            {
                _Result = false;
                _Message = this._oLocal.GetText(Asy.IdRes, "36", null) + " : " + e.Message;
                _Libelle = this._oLocal.GetText(Asy.IdRes, "53", null);

                MessageBox_Show_Error(_Message, _Libelle);
            }                  
            return _Result;
        }

        /// <summary>
        /// Prépare le filtre soundex de la recherche saisie au clavier
        /// </summary>
        public string Construire_Filtre_soundex(claSoundex   p_oSoundex, 
                                                string p_Texte_saisi)
        {
            string _Filtre_soundex = string.Empty;

            _Filtre_soundex = string.Empty;

            // The filter applies only to the lib_champ column of dt_Liste.
            string[] _Champ_Mot = new string[] { "lib_champ" };

            // addLikeMidFilter builds the filter into _Filtre_soundex by ref, using the soundex
            // object's Ref_Exactly value for the listed columns. The returned string can then be
            // used as a RowFilter for dv_Liste.
            SqlTools.addLikeMidFilter(ref _Filtre_soundex, p_oSoundex.Ref_Exactly, 
                                        _Champ_Mot);

            return _Filtre_soundex;
        }
        #endregion
    }
}
