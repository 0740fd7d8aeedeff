/*
 * Builds the two lookup views for configuring an appointment list: agenda users the current user
 * may see, and appointment families with a leading "not specified" entry. It also turns the
 * quick-filter values held in the model into SQL conditions appended to an existing filter string.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using System;
using System.Data;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{

    public class VM_ListeRdvConfig : VM_ListeDonneesConfigBase
    {
        #region Attributs


        private DataView _dv_User;
        private DataView _dv_FamRdv;


        #endregion

        #region Constructeur

        public VM_ListeRdvConfig(claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente, VM_ListeRdv p_VM_Liste)
            : base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {
            // The cache table is copied so that the placeholder row added below stays out of the
            // shared cache.
            var lRdv = (dsFamRdv0.crmp_fam_rdvDataTable)_oBaseCliente.Cache.ds_FamRdv.crmp_fam_rdv.Copy();

            dv_User = new DataView(_oBaseCliente.Cache.ds_Personne.dtPersonne);

            // The parenthesis opened here is closed in one of the branches below. Users pass if
            // their Id_Etat is in the listed set or if t_Permissions_Agenda grants the current
            // user access to their agenda.
            var req = string.Format("(Id_Etat in ({0}) or Id_User in (Select Id_User from t_Permissions_Agenda where Id_User_Source={1})", 42, _oBag.UserInfo.Id_User);

            if (_oBag.UserInfo.Voir_Tous_les_Agendas)
                req += " )";
            else
            {
                var l_Sql_Users = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda();

                if (string.IsNullOrWhiteSpace(l_Sql_Users) == false)
                    req += ") and Id_User in (" + l_Sql_Users;

                req += " )";
            }

            dv_User.RowFilter = req;
            dv_User.Sort = "Lib_User";

            var drRdv = lRdv.Newcrmp_fam_rdvRow();
            // With id -1 and num_ordre -1, the "not specified" row sorts first. The same -1 is the
            // value that filter building treats as no family filter.
            drRdv.id_fam_rdv = -1;
            drRdv.lib_fam_rdv = _oLocal.GetText(Asy.IdRes, "lib_non_renseigne", "Non renseigné");
            drRdv.num_ordre = -1;
            drRdv.annule = false;
            drRdv.mots_cles_debut = "";
            drRdv.mots_cles_milieu = "";
            drRdv.mots_cles_fin = "";
            drRdv.id_env = _oBag.UserInfo.Id_Env;
            lRdv.Rows.Add(drRdv);

            dv_FamRdv = lRdv.DefaultView;
            dv_FamRdv.Sort = "num_ordre";
        }


        #endregion

        #region Propriétés


        public DataView dv_User
        {
            get
            {
                return _dv_User;
            }
            set
            {
                SetProperty(ref _dv_User, value);
            }
        }
        public DataView dv_FamRdv
        {
            get
            {
                return _dv_FamRdv;
            }
            set
            {
                SetProperty(ref _dv_FamRdv, value);
            }
        }


        #endregion

        #region Construire les requêtes SQL

        public void Construire_SQL_Filtres_rapides(ref string p_filtre)
        {
            // Each condition is added through SqlTools.addAnd.
            var modelRdv = (modelListeRdvConfig)Model;

            // An id of -1 or lower means no user filter.
            if (modelRdv.id_user_agenda > -1)
                SqlTools.addAnd(ref p_filtre, string.Format("Id_User={0}", modelRdv.id_user_agenda));

            if (modelRdv.id_fam_rdv > -1)
                SqlTools.addAnd(ref p_filtre, string.Format("Id_Fam_Rdv={0}", modelRdv.id_fam_rdv));

            // A value of 53 or more weeks leaves that side unbounded. For example, 2 gives
            // Date_Debut on or after today minus 14 days.
            if (modelRdv.sld_horizon_passe < 53)
            {
                SqlTools.addAnd(ref p_filtre, "Date_Debut>=" + DateTimeTools.DateToSQLServer(DateTime.Today.AddDays(modelRdv.sld_horizon_passe * -7)));
            }

            if (modelRdv.sld_horizon_futur < 53)
            {
                // For example, 1 week gives Date_Debut on or before today plus 8 days.
                SqlTools.addAnd(ref p_filtre, "Date_Debut<=" + DateTimeTools.DateToSQLServer(DateTime.Today.AddDays(modelRdv.sld_horizon_futur * 7 + 1)));
            }

            if (modelRdv.chk_previsionnel == false)
            {
                SqlTools.addAnd(ref p_filtre, "OUVERT=0");
            }
        }


        #endregion
    }
}
