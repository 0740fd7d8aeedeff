/*
 * Configures the opportunity list's quick filters and turns them into one SQL condition. The
 * constructor prepares two views from the client cache for the user and sales-step drop-downs.
 * Construire_SQL_Filtres_rapides reads the settings model and ANDs one clause onto the caller's
 * filter string for each active setting: user, minimum step, priorities, closed state, probability
 * bounds and signature horizon.
 */
#region Using

#region Using Standards

using System;
 
using System.Data;

#endregion Using Standards

#region Using ReflexCube

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.ViewModels;

using CalreVo.Kernel;
using CalreVo.Wpf;

#endregion Using ReflexCube

#endregion Using

namespace ReflexClient.ViewModels
{
    #region Informations

    /// <summary>
    /// Informations permettant le paramétrage de la liste des Opportunités.
    /// </summary>
    #endregion Informations

    public class VM_ListeOpportunitesConfig : VM_ListeDonneesConfigBase
    {
        #region Constructeur

        /// <summary>
        /// Constructeur 
        /// </summary>
        public VM_ListeOpportunitesConfig
        (
            claBag p_oBag, 
            ClaAppLayer p_oBaseCliente,
            VM_ListeOpportunites p_VM_Liste
        ) :
        base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {
            dv_User = new DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne);

            dv_User.RowFilter = "" + 42;
            dv_EtapeVente = _oBaseCliente.Cache.ds_EtapeVente.crmp_etape_vente.DefaultView;
            // Steps are ordered by num_ordre, the same column the minimum-step filter compares on.
            dv_EtapeVente.Sort = "num_ordre";
        }

        #endregion Constructeur

        #region Listes déroulantes


        /// <summary>
        /// Format pour les options de sélection de durée dans le filtre du prévisionnel (positions du curseur)
        /// </summary>
        private readonly int[] _tab_Slider_Horizon = new int[]
                {
                  0,  //0
                  1,  //1
                  2,  //2
                  3,  //3
                  6,  //6
                  9,  //9
                 12, //12
                 18, //18
                 24, //24
                999
                };

        /// <summary>
        /// Months offered by the horizon sliders, indexed by slider position; the final 999 marks
        /// the "no limit" end.
        /// </summary>
        public int[] tab_Slider_Horizon
        {
            get
            {
                return _tab_Slider_Horizon;
            }
        }


        private DataView _dv_User;
        public DataView dv_User
        {
            get { return _dv_User; }
            set { SetProperty<DataView>(ref this._dv_User, value, "dv_User"); }
        }
        private DataView _dv_EtapeVente;
        public DataView dv_EtapeVente
        {
            get { return _dv_EtapeVente; }
            set { SetProperty<DataView>(ref this._dv_EtapeVente, value, "dv_EtapeVente"); }
        }

        #endregion Listes déroulantes

        #region Méthodes

        #region Constructeur Filtre

        /// <summary>
        /// Construit les SQL pour les filtres rapides
        /// </summary>
        /// <param name="p_filtre">pour ajouter les paramètres</param>
        public void Construire_SQL_Filtres_rapides(
            ref string p_filtre) 
        {
            int numeroSignallement;

            string priorite;
            // The base class's Model is expected to be a modelListeOpportunitesConfig; any other
            // type makes this cast throw.
            modelListeOpportunitesConfig vmc = (modelListeOpportunitesConfig)Model;

            #region Utilisateur

            // A value of 0 or less means no user is selected and adds no clause.
            if (vmc.id_user_resp > 0)
            {
                // id_user_commercial holds semicolon-delimited ids, so the id is wrapped in
                // semicolons. For id 7, '%;7;%' matches ";3;7;12;" but not ";17;". The opportunity
                // also matches when 7 is its responsible user.
                string tmp_ddl_user = "" + "(id_user_commercial like '%;" + vmc.id_user_resp +
                    ";%' or id_user_resp = " + vmc.id_user_resp + ")";

                SqlTools.addAnd(ref p_filtre, tmp_ddl_user);
            }
            #endregion Utilisateur

            #region Initialisation

            #region Etape

            if (vmc.etape_vente_min > 0)
            {
                dsEtapeVente0.crmp_etape_venteRow dra;
                // The setting holds a step id, which is translated to its num_ordre so that later
                // steps qualify by order. An id missing from the cache adds no clause.
                dra = _oBaseCliente.Cache.ds_EtapeVente.crmp_etape_vente.FindByid_etape_vente(vmc.etape_vente_min);
 
                if (dra != null)
                    SqlTools.addAnd(ref p_filtre, "" + "num_ordre >= "+ dra.num_ordre);
            }
            #endregion Etape

            #region Priorites
            // Checking none or all three priorities selects every row, so both cases add no
            // priority clause.
            if (!vmc.chk_priorite_basse && !vmc.chk_priorite_normale && !vmc.chk_priorite_haute ||
                vmc.chk_priorite_basse && vmc.chk_priorite_normale && vmc.chk_priorite_haute)
            {
                priorite = "";   // pas de filtre porité
            }
            else
            {
                string or = "";
                priorite = "";
                string prio = "priorite ";

                // Each checked box contributes a condition on priorite for its level: 0 low, 1
                // normal, 2 high.
                SqlTools.addCheckedFilter(ref priorite , ref or, vmc.chk_priorite_basse, prio, 0);
                SqlTools.addCheckedFilter(ref priorite , ref or, vmc.chk_priorite_normale, prio, 1);
                SqlTools.addCheckedFilter(ref priorite , ref or, vmc.chk_priorite_haute, prio, 2);

                SqlTools.addAnd(ref p_filtre, priorite);
                SqlTools.addAnd(ref p_filtre, or);
            }
            #endregion Priorites

            #region Clôturés

            // Unless closed opportunities are requested, only rows without a closing date are
            // kept.
            if (!vmc.chk_clotures)
            {
                SqlTools.addAnd(ref p_filtre, "" + "date_cloture is null");
            }
            #endregion Clôturés

            #region Probabilités

            // Bounds of 0 and 100 span the whole probability range, so each side is added only
            // when narrowed.
            if (vmc.sld_probabilite_min > 0)
            {
                SqlTools.addAnd(ref p_filtre, "" + "(probabilite >= "+ vmc.sld_probabilite_min +")");
            }

            if (vmc.sld_probabilite_max < 100)
            {
                SqlTools.addAnd(ref p_filtre, "" + "(probabilite <= "+ vmc.sld_probabilite_max +")");
            }
            #endregion Probabilités

            #region Horizon de Signature

            // The slider position is converted to months through tab_Slider_Horizon. A positive
            // result keeps forecasts dated at least that many months from today.
            numeroSignallement = WpfHelper.Convert_Slider_Index_To_Value(vmc.sld_horizon_sign_min, tab_Slider_Horizon);

            if (numeroSignallement > 0)
            {
                SqlTools.addAnd(ref p_filtre,
                "" + "date_previsionnelle >= " + DateTimeTools.DateToSQLServer(DateTime.Today.AddMonths(numeroSignallement)) );
            }

            numeroSignallement = WpfHelper.Convert_Slider_Index_To_Value(vmc.sld_horizon_sign_max, tab_Slider_Horizon);

            // The top slider position's 999 fails this test and leaves no upper bound. For a value
            // of 6, the bound is today plus six months plus one day, which includes that whole
            // final day.
            if (numeroSignallement < 99)
            {
                SqlTools.addAnd(ref p_filtre,
                "" + "date_previsionnelle <= " + DateTimeTools.DateToSQLServer(DateTime.Today.AddMonths(numeroSignallement) .AddDays(1)))   ;
            }
            #endregion Horizon de Signature

            #endregion Initialisation
        }

        #endregion Constructeur Filtre

        #endregion Méthodes
    }
}
