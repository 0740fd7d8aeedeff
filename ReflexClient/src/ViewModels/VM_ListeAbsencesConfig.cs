/*
 * Builds the two data views that a configuration screen for an absence list binds to, and turns
 * the model's quick-filter choices into SQL conditions. The constructor filters and sorts the
 * cached person table into dv_User. It also copies the cached absence-reason table and adds a
 * leading placeholder row to form dv_MotifAbsence. Construire_SQL_Filtres_rapides later reads the
 * model and appends conditions to a filter string supplied by the caller.
 */
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Models;
using System;
using System.Data;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
    public class VM_ListeAbsencesConfig : VM_ListeDonneesConfigBase
    {
        private DataView mv_dv_User;
        private DataView mv_dv_MotifAbsence;

        #region constructeur
        public VM_ListeAbsencesConfig(claBag p_oBag, ClaAppLayer p_oBaseCliente, VM_ListeAbsences p_VM_Liste)
           : base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {
            ClaAppLayer oBaseCliente = _oBaseCliente;
            //Utilisateur
            dv_User = new DataView(oBaseCliente.Cache.ds_Personne.dtPersonne);
            // The opening parenthesis is left unclosed here, and each branch below closes it, in
            // one case after adding an OR clause for users whose agendas are shared.
            string sFiltreUsers = string.Format("(IsProducteur = True and Supprime = False and EstExterne = False and STATUT={0} and ID_USER <> {1}", 42, (object)_oBag.UserInfo.Id_User);
            string sUsersPartage;
            if (_oBag.UserInfo.Voir_Tous_les_Agendas)
            {
                sFiltreUsers += ")";
            }
            else
            {
                sUsersPartage = _oBag.UserInfo.Construire_SQL_Users_Partage_Agenda();
                if (!string.IsNullOrWhiteSpace(sUsersPartage))
                    sFiltreUsers = sFiltreUsers + ") or ID_USER IN (" + sUsersPartage;
                sFiltreUsers += ")";
            }
            dv_User.RowFilter = sFiltreUsers;
            dv_User.Sort = "LABEL";

            // Works on a copy so that the placeholder row never enters the shared cache table.
            dsMotifAbsence0.crmp_motif_absenceDataTable oMotifAbsenceDataTable = (dsMotifAbsence0.crmp_motif_absenceDataTable)oBaseCliente.Cache.ds_MotifAbsence.crmp_motif_absence.Copy();
            dsMotifAbsence0.crmp_motif_absenceRow oMotifAbsenceRow = oMotifAbsenceDataTable.Newcrmp_motif_absenceRow();
            // A num_ordre of -1 sorts the placeholder first, and its id of -1 is the value
            // Construire_SQL_Filtres_rapides treats as no reason filter.
            oMotifAbsenceRow.num_ordre = -1;
            oMotifAbsenceRow.id_motif_absence = -1;
            oMotifAbsenceRow.id_env = this._oBag.UserInfo.Id_Env;
            oMotifAbsenceRow.annule = false;
            oMotifAbsenceRow.lib_motif_absence = this._oLocal.GetText(Asy.IdRes, "DocumentAdmin", "_label", Array.Empty<string>());
            oMotifAbsenceRow.mots_cles_debut = "";
            oMotifAbsenceRow.mots_cles_milieu = "";
            oMotifAbsenceRow.mots_cles_fin = "";
            oMotifAbsenceDataTable.Rows.Add(oMotifAbsenceRow);
            this.dv_MotifAbsence = oMotifAbsenceDataTable.DefaultView;
            this.dv_MotifAbsence.Sort = "num_ordre";
        }
        #endregion

        #region Properties
        public DataView dv_User
        {
            get
            {
                return this.mv_dv_User;
            }
            set
            {
                this.SetProperty<DataView>(ref this.mv_dv_User, value, "dv_User");
            }
        }

        public DataView dv_MotifAbsence
        {
            get
            {
                return this.mv_dv_MotifAbsence;
            }
            set
            {
                this.SetProperty<DataView>(ref this.mv_dv_MotifAbsence, value, "dv_MotifAbsence");
            }
        }

        #endregion

        /// <summary>
        /// p_filtre is extended in place; an id of -1 on the model adds no condition for that
        /// field.
        /// </summary>
        public void Construire_SQL_Filtres_rapides(ref string p_filtre)
        {
            modelListeAbsencesConfig oModel = (modelListeAbsencesConfig)this.Model;

            if (oModel.id_user_agenda > -1)
                SqlTools.addAnd(ref p_filtre, string.Format("ID_PERSONNE = {0}", (object)oModel.id_user_agenda));

            if (oModel.id_motif_absence > -1)
                SqlTools.addAnd(ref p_filtre, string.Format("ID_MOTIF_ABSENCE = {0}", (object)oModel.id_motif_absence));

            // When past absences are not requested, only absences starting after today's date are
            // kept.
            if (!oModel.chk_passe)
                SqlTools.addAnd(ref p_filtre, "DATE_DEBUT > " + DateTimeTools.DateToSQLServer(DateTime.Today));
        }
    }
}
