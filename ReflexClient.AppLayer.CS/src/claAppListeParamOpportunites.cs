/*
 * Builds the list configuration for opportunities: the default visible fields and sort, the
 * ordered table of field groups, and the field catalogue. Two claAppMetaConfig objects, one built
 * with the Opportunites schema and one with the Groupes schema, add their own groups and fields to
 * the tables built here. Completer_Table_Categories fills the field table in a fixed order:
 * date/user fields, then both meta sources with the "NEW_" and "OPP_" prefixes, then labels from
 * the server preferences. The relabelling must come last, because it finds fields by name and
 * skips any that are not there yet.
 */
using ReflexClient.Common;
using System;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer
{
    public partial class claAppListeParamOpportunites : claAppListeParamRoot
    {
        /// <summary>
        /// Built with the Opportunites schema; gives the groups merged under "PosN" and the fields
        /// added with the "NEW_" prefix.
        /// </summary>
        claAppMetaConfig oMeta = null;
        /// <summary>
        /// Built with the Groupes schema; gives the groups merged under "PosO" and the fields added
        /// with the "OPP_" prefix.
        /// </summary>
        private claAppMetaConfig oMetaOpportunites;
        public claAppListeParamOpportunites(claBag p_oBag, ClaAppLayer p_oBaseCliente)
            : base(p_oBag, p_oBaseCliente)
        {
            // The base constructor has already run, so _oBag and _Id_env are set when both meta
            // objects are created.
            oMeta = new claAppMetaConfig(_oBag, this._Id_env, eSchemaTable.Opportunites);

            this.oMetaOpportunites = new claAppMetaConfig(_oBag, this._Id_env, eSchemaTable.Groupes);

            _Nom_Fichier = ("ListeParamOpportunites");
        }

        /// <summary>
        /// Returns a fresh parameter set with twelve visible fields and one sort on
        /// NOM_STATUS_OPPORTUNITE; no filters are added.
        /// </summary>
        public override claXMLListeParamRoot Get_New_ListeParam()
        {
            claXMLListeParamOpportunites _oListeParam = new claXMLListeParamOpportunites();

            //'PosT' : 1 : Champs sans filtre 
            Ajouter_Champ_New_ListeParam(_oListeParam, "NOM_CATEGORIE");
            Ajouter_Champ_New_ListeParam(_oListeParam, "LIB_CATEGORIE");
            Ajouter_Champ_New_ListeParam(_oListeParam, "NOM_STATUS_OPPORTUNITE");
            Ajouter_Champ_New_ListeParam(_oListeParam, "PROBABILITE");
            Ajouter_Champ_New_ListeParam(_oListeParam, "NUMERO_CONTRAT");
            Ajouter_Champ_New_ListeParam(_oListeParam, "MONTANT");
            Ajouter_Champ_New_ListeParam(_oListeParam, "NOM_STATUS");
            Ajouter_Champ_New_ListeParam(_oListeParam, "DATE_CREATION");
            Ajouter_Champ_New_ListeParam(_oListeParam, "LIB_STATUS_OPPORTUNITE");
            Ajouter_Champ_New_ListeParam(_oListeParam, "CHAMP_10");
            Ajouter_Champ_New_ListeParam(_oListeParam, "CHAMP_11");
            Ajouter_Champ_New_ListeParam(_oListeParam, "CHAMP_12");

            //'PosS' : 4 : Tri simple sans filtre
            Ajouter_Tri_New_ListeParam(_oListeParam, "NOM_STATUS_OPPORTUNITE", 0, true);

            return _oListeParam;
        }

        public override dtListeGroupeDataTable Get_table_Groupes()
        {
            dtListeGroupeRow _oGroupe = default(dtListeGroupeRow);
            int _pos = default(int);
            dtListeGroupeDataTable _dtGroupe = new dtListeGroupeDataTable();

            //- Premier groupe général ===========================
            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            // The general group has an empty GroupName and ParentName and is pinned to Position 1
            // directly, without using the _pos counter.
            _oGroupe.GroupName = "";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "à_remplir", "à_remplir");
            _oGroupe.ParentName = "";
            _oGroupe.Position = 1;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_2";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_2", "à_remplir");
            _oGroupe.ParentName = "";
            // _pos starts at zero, so GROUPE_2 gets Position 1 and GROUPE_3 gets Position 2.
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_3";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_3", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            //- Groupe à obtenir de l'autre core =================
            oMetaOpportunites.ListeParam_Get_table_Groupes(
                ref _dtGroupe
                , ""
                , "PosO");
            // Resets the counter to the number of rows whose PARENTNAME is not null, so the next
            // fixed groups follow the merged ones. For example, three local rows plus two merged
            // rows give 5, and GROUPE_4 then gets Position 6.
            _pos = Convert.ToInt32(_dtGroupe.Compute("COUNT(PARENTNAME)", ""));

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_4";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_4", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_5";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_5", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_6";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_6", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_7";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_7", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_8";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_8", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            _oGroupe = _dtGroupe.NewdtListeGroupeRow();
            _oGroupe.GroupName = "GROUPE_9";
            _oGroupe.LongName = _oLocal.GetText(Asy.IdRes, "GROUPE_9", "à_remplir");
            _oGroupe.ParentName = "";
            _pos += 1;
            _oGroupe.Position = _pos;
            _dtGroupe.Rows.Add(_oGroupe);

            //- Groupe à obtenir de l'autre core =================
            oMeta.ListeParam_Get_table_Groupes(
                ref _dtGroupe
                , ""
                , "PosN");
            _pos = Convert.ToInt32(_dtGroupe.Compute("COUNT(PARENTNAME)", ""));

            return _dtGroupe;
        }

        /// <summary>
        /// The order matters: p_Completer_Champs_Specifiques relabels rows that only exist after
        /// the two meta calls above it.
        /// </summary>
        protected override void Completer_Table_Categories()
        {
            f_Completer_table_Champs_Dates_Users(this._dsListeConfig.dtListeChamp, true);

            oMeta.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "NEW_");
            oMetaOpportunites.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "OPP_");
            p_Completer_Champs_Specifiques();
        }

        /// <summary>
        /// Finds a field row by FieldName and sets its header and long name to the given text. If
        /// no row has that name, nothing changes and no error is raised.
        /// </summary>
        private void p_Update_Champ_New_Listeparam(string p_LibChamp
            , string p_Texte
            , Int16 p_id_Style)
        {
            //- Lecture de la ligne à partir de son nom =============
            dsListeConfig.dtListeChampRow _row = _dsListeConfig.dtListeChamp.FindByFieldName(p_LibChamp);

            if ((_row == null))
            {
                return;
            }

            //- Modification d'un libellé ============================
            _row.HeaderText = p_Texte;
            _row.LongName = p_Texte;

            // A style of -1 keeps the row's current id_Style. Any other value is parsed through
            // its string form, so any number is accepted as an eCubeStyleMesure, and is then
            // turned into a list style.
            if ((p_id_Style > -1))
            {
                if ((Enum.TryParse(p_id_Style.ToString(), out eCubeStyleMesure _style)))
                {
                    _row.id_Style = (Int16)claAppCubeAbstract.Convert_CubeStyle_to_ListStyle(_style, 0);
                }
            }

            // Style 7 also makes the column calculated. For "INDICATEUR_CALCULE", SQLSelect
            // becomes "FONCTION_CALC_SQLSELECT(INDICATEUR_CALCULE)" with three decimal digits.
            // This also applies to INDICATEUR if its preferred unit is 7.
            if ((p_id_Style == 7))
            {
                _row.SQLSelect = "FONCTION_CALC_SQLSELECT(" + p_LibChamp + ")";
                _row.DecimalDigits = 3;
            }
        }

        /// <summary>
        /// Libellés et unités des indicateurs d'opportunité choisis dans les préférences du serveur
        /// (champs laissés tels quels quand la préférence n'a pas de libellé).
        /// </summary>
        private void p_Completer_Champs_Specifiques()
        {
            // Without server preferences, every field keeps the label and style it got from the
            // meta sources.
            claAppPrefServeur oPref = _oBaseCliente.Pref_Serveur;
            if (oPref == null) return;

            // Each preference label is used only when it is not empty. In that case the base field
            // takes the label as is, and its weighted twin gets a localized "%1 pondéré" text
            // built from the same label.
            if (oPref.Opport_Indic_Lib.Length > 0)
            {
                p_Update_Champ_New_Listeparam("INDICATEUR", oPref.Opport_Indic_Lib, (Int16)oPref.Opport_Indic_Unite);
                p_Update_Champ_New_Listeparam("INDICATEUR_PONDERE", _oLocal.GetText(Asy.IdRes, "_#1361", "%1 pondéré", oPref.Opport_Indic_Lib), (Int16)oPref.Opport_Indic_Unite);
            }
            if (oPref.Opport_Indic_Calcule_Lib.Length > 0)
            {
                // The calculated indicator always uses style 7, whatever unit the preferences
                // hold.
                p_Update_Champ_New_Listeparam("INDICATEUR_CALCULE", oPref.Opport_Indic_Calcule_Lib, 7);
            }
            if (oPref.Opport_Marge_Lib.Length > 0)
            {
                // The margin fields get new labels but keep their current style.
                p_Update_Champ_New_Listeparam("MARGE", oPref.Opport_Marge_Lib, -1);
                p_Update_Champ_New_Listeparam("MARGE_PONDERE", _oLocal.GetText(Asy.IdRes, "_#1361", "%1 pondéré", oPref.Opport_Marge_Lib), -1);
            }
            if (oPref.Opport_Prix_Mille_Lib.Length > 0)
            {
                p_Update_Champ_New_Listeparam("PRIX_MILLE", oPref.Opport_Prix_Mille_Lib, -1);
            }
        }

        /// <summary>
        /// Leaves the field table unchanged for every kind of request.
        /// </summary>
        protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
        {

        }
    }
}
