/*
 * Builds the filter settings for a task list. The constructor prepares two DataViews for pick
 * lists: one of the users whose agendas the current user may see, and one of task types headed by
 * an extra "all" row. The Construire_SQL_* methods turn the checkboxes and values of the
 * modelListeTachesConfig held in Model into SQL condition text. Construire_SQL_Filtres_rapides
 * calls Construire_SQL_User, Construire_SQL_Statut and Construire_SQL_Priorite in turn, and each
 * adds its conditions to the same p_filtre string through SqlTools. Every method casts Model to
 * modelListeTachesConfig, so Model must hold that type when they run.
 */
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Kernel;

using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Models;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// _oBag, _oBaseCliente, _oLocal and Model are not declared here, so they come from
    /// VM_ListeDonneesConfigBase, whose constructor receives the bag, the client layer and the list
    /// view model.
    /// </summary>
    public class VM_ListeTachesConfig : VM_ListeDonneesConfigBase
    {
        /// <summary>
        /// Backing field of dv_User; the constructor sets its RowFilter and Sort after assigning
        /// it.
        /// </summary>
        private DataView _UserView;
        /// <summary>
        /// Backing field of dv_TypeTache, which wraps a private copy of the cached task type table.
        /// </summary>
        private DataView _TypeTacheView;

        public VM_ListeTachesConfig(claBag p_oBag, ClaAppLayer p_oBaseCliente, VM_ListeTaches p_VM_Liste ) :
          base ( p_oBag,p_oBaseCliente, p_VM_Liste)
        {
            // The view is built over the cached person table, so the filter and sort set below
            // change this view only, not the cached rows.
            dv_User = new DataView(this._oBaseCliente.Cache.ds_Personne.dtPersonne);
            // The text opens a parenthesis before Id_User={1}, and both branches below must close
            // it or the RowFilter expression will not parse.
            string lst_filtreUser = string.Format("TypeUser={0} AND chk_tous<>'false' AND Id_User>=0 AND (Id_User={1}", 42, this._oBag.UserInfo.Id_User);

            /// Filtre User Tous
            if (this._oBag.UserInfo.Voir_Tous_les_Agendas)
            {
                /// Acces à tous les agendas
                lst_filtreUser += " OR Id_User>=0)";
            }

            else
            {
                /// Acces à son agenda et aux agendas partagés
                string lcst_usersFiltre = this._oBag.UserInfo.Construire_SQL_Users_Partage_Agenda();
                // With an empty share list nothing is added, and only the user's own Id_User stays
                // inside the parentheses.
                if (false == string.IsNullOrWhiteSpace(lcst_usersFiltre))
                {
                    lst_filtreUser = lst_filtreUser + " OR Id_User IN " + lcst_usersFiltre;
                }

                lst_filtreUser += ")";
            }
            dv_User.RowFilter = lst_filtreUser;

            /// filtre liste type de tache
            dsTypeTache0.crmp_type_tacheDataTable lTable = (dsTypeTache0.crmp_type_tacheDataTable)this._oBaseCliente.Cache.ds_TypeTache.crmp_type_tache.Copy();
            ///nouvelle ligne 
            dsTypeTache0.crmp_type_tacheRow lRowtaches = lTable.Newcrmp_type_tacheRow();
            // The row is added to a Copy of the cached table, so the cache never gets it. Its
            // id_type_tache of -1 fits the -1 test in Construire_SQL_Filtres_rapides, where a
            // model value of -1 adds no type condition. Its num_ordre of -1 puts it first once the
            // view is sorted on num_ordre.
            lRowtaches.mots_cles_debut = "";
            lRowtaches.id_type_tache = -1;
            lRowtaches.id_env = this._oBag.UserInfo.Id_Env;
            lRowtaches.mots_cles_fin = "";
            lRowtaches.num_ordre = -1;
            // The label is looked up through _oLocal.GetText, with "-- Tout --" as the default
            // text.
            lRowtaches.lib_type_tache = _oLocal.GetText(Asy.IdRes, "003110", "-- Tout --");
            lRowtaches.annule = false;
            lRowtaches.mots_cles_milieu = "";
            /// On insert la nouvelle ligne avant le tri
            lTable.Rows.Add(lRowtaches);
            ////donnée de la nouvelle Table
             dv_TypeTache = lTable.DefaultView;

            /// Tri par code user 
            dv_User.Sort = "chk_tous";
            /// Tri par code type de tache 
            dv_TypeTache.Sort = "num_ordre";
        }
        /// <summary>
        /// Vue par défaut de la table User (NomUser, Id_User)
        /// </summary>
        public DataView dv_User
        {
            get { return _UserView; }
            set { SetProperty(ref _UserView, value, "dv_User"); }
        }

        /// <summary>
        /// Vue par défaut de la table type de tache 
        /// </summary>

        public DataView dv_TypeTache
        {
            get { return _TypeTacheView; }
            set { SetProperty(ref _TypeTacheView, value, "dv_TypeTache"); }
        }

        /// <summary>
        /// Adds every quick filter to p_filtre in a fixed order: ownership, agenda owner, creator,
        /// due date and planning presence, task type, status, priority, then the two horizons.
        /// </summary>
        public void Construire_SQL_Filtres_rapides(ref string p_filtre)
        {
            modelListeTachesConfig lModel = (modelListeTachesConfig)Model;

            Construire_SQL_User(ref p_filtre);

            // A value of -1 or below means no agenda owner was chosen, so no condition is added;
            // the creator test below works the same way.
            if (lModel.id_user_agenda > -1)
            {
                SqlTools.addAnd(ref p_filtre, string.Format("(xtgi.Id_User_agenda={0})", lModel.id_user_agenda));
            }

            if (lModel.id_user_creation > -1)
            {
                SqlTools.addAnd(ref p_filtre, string.Format("(xtgi.Id_User_Creation={0})", lModel.id_user_creation));
            }


            // With chk_sans_echeance unchecked, rows whose due date is not after
            // Constantes.ctDATE_MIN are left out.
            if (false == lModel.chk_sans_echeance)
            {
                SqlTools.addAnd(ref p_filtre, "xtgi.Date_Echeance>"
                    + DateTimeTools.DateToSQLServer(Constantes.ctDATE_MIN));
            }

            // With chk_non_planifie unchecked, only rows planned after '1900-01-01' are kept.
            if (false == lModel.chk_non_planifie)
            {
                SqlTools.addAnd(ref p_filtre, "xtgi.Date_Planification > '1900-01-01'");
            }

            if (lModel.id_type_tache > -1)
            {
                SqlTools.addAnd(ref p_filtre, string.Format("(xart.id_type_tache ={0})", lModel.id_type_tache));
            }

            Construire_SQL_Statut(ref p_filtre);

            Construire_SQL_Priorite(ref p_filtre);

            ///<summary>
            ///Construction du filtre sur les dates d'échéance
            ///</summary>
            if (lModel.sld_horizon_echeance < 53)
            {
                // A horizon of 53 or more adds no limit. Below that, the value counts weeks: for
                // example, 2 gives Today plus 15 days as the latest due date.
                SqlTools.addAnd( ref p_filtre
                               , "xtgi.Date_Echeance <= "
                                 + DateTimeTools.DateToSQLServer(DateTime.Today.AddDays((lModel.sld_horizon_echeance * 7) +1)));
            }

            // Works like the due date horizon, but on xtgi.Date_Planification.
            if (lModel.sld_horizon_planif < 53)
            {
                SqlTools.addAnd( ref p_filtre
                               , "xtgi.Date_Planification <= "
                                 + DateTimeTools.DateToSQLServer(DateTime.Today.AddDays((lModel.sld_horizon_planif * 7) + 1)));
            }
        }

        ///<remarks>
        ///Préparation du filtre sur le propriétaire et le créateur de la tache
        /// </remarks>
        ///<param name="p_filtre">Variable de sortie contenant les critères de sélection pour la requête</param>
        public void Construire_SQL_User(ref string p_filtre)
        {
            modelListeTachesConfig lModel = (modelListeTachesConfig)Model;

            // When all four ownership boxes are checked, every combination is wanted, so no
            // condition is added at all.
            if ((false == lModel.chk_prop_moi_cree_moi)
                || (false == lModel.chk_prop_moi_cree_autre)
                || (false == lModel.chk_prop_autre_cree_moi)
                || (false == lModel.chk_prop_autre_cree_autre))
            {
                string lstFilterUser = "";
                string lst_res = "TGAT.Id_Resource";
                string lst_user = "perso.Id_User";

                // Each checked box ORs in one case that compares TGAT.Id_Resource and
                // perso.Id_User with the current user's Id_User. The four cases together cover
                // every row, which is why the all-checked case can be skipped.
                if (false != lModel.chk_prop_moi_cree_moi)
                {
                    //Prop par moi, affecter à moi mm
                    SqlTools.addOr(ref lstFilterUser, string.Format("({0}={1} AND {2}={1})", lst_res, _oBag.UserInfo.Id_User, lst_user, _oBag.UserInfo.Id_User));
                }

                if (false != lModel.chk_prop_moi_cree_autre)
                {
                    //Prop par moi, affecter à autres que moi
                    SqlTools.addOr(ref lstFilterUser, string.Format("({0}={1} AND {2}<>{1})", lst_res, _oBag.UserInfo.Id_User, lst_user, _oBag.UserInfo.Id_User));
                }

                if (false != lModel.chk_prop_autre_cree_moi)
                {
                    //Prop par autres, affecter à moi
                    SqlTools.addOr(ref lstFilterUser, string.Format("({0}<>{1} AND {2}={1})", lst_res, _oBag.UserInfo.Id_User, lst_user, _oBag.UserInfo.Id_User));
                }

                if (false != lModel.chk_prop_autre_cree_autre)
                {
                    //Prop par autres, affecter à d'autres que moi
                    SqlTools.addOr(ref lstFilterUser, string.Format("({0}<>{1} AND {2}<>{1})", lst_res, _oBag.UserInfo.Id_User, lst_user, _oBag.UserInfo.Id_User));
                }

                // The OR group is wrapped in parentheses so it joins p_filtre as one term.
                SqlTools.addAnd(ref p_filtre, "(" + lstFilterUser + ")");
            }
        }
     
        
        ///<remarks>
        ///Préparation du filtre pour la recherche des états de la tache
        /// </remarks>
        ///<param name="p_filtre">Variable de sortie contenant les critères de sélection pour la requête</param>
        public void Construire_SQL_Statut(ref string p_filtre)
        {
            string lst_champ = "";

            string lstFilter = "";

            modelListeTachesConfig lModel = (modelListeTachesConfig)Model;
            
            ///<Remarque>
            ///Non commencé '0'
            ///</Remarque>
            if ((false == lModel.chk_statut_non_commence)
                || (false == lModel.chk_statut_en_cours)
                  || (false == lModel.chk_statut_en_attente)
                    || (false == lModel.chk_statut_termine)
                      || (false == lModel.chk_statut_abandonne))
            {
                // Reached only when at least one of the five status boxes is unchecked; with all
                // five checked, no status condition is added. Codes 0 to 4 belong, in order, to
                // non commencé, en cours, en attente, terminé and abandonné.
                string lst_filtreTemp = "";
                lstFilter = "";
                lst_champ = "xtgi.Statut";
                // lstFilter and lst_filtreTemp are passed by ref to every addCheckedFilter call,
                // so the checked statuses build up in one shared pair of strings.
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_non_commence, lst_champ, 0);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_en_cours, lst_champ, 1);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_en_attente, lst_champ, 2);

                // With chk_non_consulte set, an unchecked terminé (3) or abandonné (4) box still
                // lets in rows of that status whose xtgi.Date_Fin is '1900-01-01'. A checked box
                // adds its status just as the else branch does.
                if (false != lModel.chk_non_consulte)
                {
                    ///<remarque>
                    ///Pour la fonction terminé il faut avoir à la fois le statut a jour et la date de fin
                    ///</remarque> 
                    string lStrComparDateFin = "xtgi.Date_Fin";
                    if (false != lModel.chk_statut_termine)
                    {
                        SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_termine, lst_champ, 3);
                    }

                    else
                    {
                        SqlTools.addOr(ref lstFilter, string.Format("{0}={1} AND {2}='1900-01-01'", lst_champ, 3, lStrComparDateFin));
                    }

                    if (false != lModel.chk_statut_abandonne)
                    {
                        SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_abandonne, lst_champ, 4);
                    }

                    else
                    {
                        SqlTools.addOr(ref lstFilter, string.Format("{0}={1} AND {2}='1900-01-01'", lst_champ, 4, lStrComparDateFin));
                    }
                }

                else
                {
                    SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_termine, lst_champ, 3);
                    SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_statut_abandonne, lst_champ, 4);
                }
                // The combined status text is added to p_filtre as one term.
                SqlTools.addAnd(ref p_filtre, lstFilter);
            }
        }

        ///<remarks>
        ///Préparation du filtre pour la recherche des priorités de la tache
        /// </remarks>
        ///<param name="p_filtre">Variable de sortie contenant les critères de sélection pour la requête</param>
        public void Construire_SQL_Priorite(ref string p_filtre)
        {
            string lst_champ = "";

            modelListeTachesConfig lModel = (modelListeTachesConfig)Model;

            ///<Remarque>
            ///Urgentissimes '1'
            /// </Remarque>
            if ((false == lModel.chk_priorite_1)
                || (false == lModel.chk_priorite_2)
                  || (false == lModel.chk_priorite_3)
                    || (false == lModel.chk_priorite_4)
                      || (false == lModel.chk_priorite_5))
            {
                // Reached only when at least one priority box is unchecked. Each box maps to the
                // xtgi.Priorite value of its own number, 1 to 5.
                string lst_filtreTemp = "";
                string lstFilter = "";
                lst_champ = "xtgi.Priorite";
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_priorite_1, lst_champ, 1);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_priorite_2, lst_champ, 2);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_priorite_3, lst_champ, 3);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_priorite_4, lst_champ, 4);
                SqlTools.addCheckedFilter(ref lstFilter, ref lst_filtreTemp, lModel.chk_priorite_5, lst_champ, 5);

                // The selected priorities join p_filtre as a single term, after the status term
                // added just before.
                SqlTools.addAnd(ref p_filtre, lstFilter);
            }
        }
        
    }
}
