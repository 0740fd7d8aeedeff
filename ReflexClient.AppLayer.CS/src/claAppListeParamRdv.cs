/*
 * Supplies the list-parameter setup for appointment (Rdv) lists on top of claAppListeParamRoot.
 * The constructor builds two meta-config helpers, one for the Rdv schema and one for Adresse, from
 * the bag and environment id held by the base class. Initialiser then loads the Rdv schema.
 * Get_table_Groupes builds the ordered group table, and Completer_Table_Categories fills the field
 * table. Fill_DataTable_Primaire adds nothing.
 */
using ReflexClient.Common;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;


namespace ReflexClient.AppLayer
{
    public class claAppListeParamRdv: claAppListeParamRoot
    {
        #region Variable

        /// <summary>
        /// Meta-config over the Rdv schema; both Get_table_Groupes and Completer_Table_Categories
        /// read their groups and fields through it.
        /// </summary>
        claAppMetaConfig _oMetaConfigRdv;
        claAppMetaConfig _oMetaConfigAdresse;

        #endregion

        #region Propriétés

        #endregion

        #region Constructeurs / Destructeurs

        public claAppListeParamRdv(claBag p_oBag, ClaAppLayer p_oBaseCliente): base(p_oBag, p_oBaseCliente)
        {
            // Both helpers are built after the base constructor has run, so they use the _oBag and
            // _Id_env values it left.
            _oMetaConfigRdv = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.Rdv);
            _oMetaConfigAdresse = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.Adresse);
            _Nom_Fichier = "";
        }

        public override void Initialiser()
        {
            ////Initialisation de la position de base:
            base.Initialiser();

            //Chargement des schemas
            f_Schema_Lire_Fichier_XML_Entite(eSchemaTable.Rdv);
        }

        public override claXMLListeParamRoot Get_New_ListeParam()
        {
            // Delegates to the base helper, typed to claXMLListeParamRdv.
            return New_ListeParam_Champs_Coches<claXMLListeParamRdv>();
        }

        public override dsListeConfig.dtListeGroupeDataTable Get_table_Groupes()
        {
            dsListeConfig.dtListeGroupeDataTable dt_Groupes = new dsListeConfig.dtListeGroupeDataTable();

            //Nom et Info de Groupe
            dsListeConfig.dtListeGroupeRow drGroupeBase = null;
            // Counts Position for the rows appended below; the first row gets Position 1 directly,
            // and the next one also ends up at 1 after the first increment.
            int position = 0;

            //Groupe de base
            drGroupeBase = dt_Groupes.NewdtListeGroupeRow();
            drGroupeBase.GroupName = "GS_RDV";
            drGroupeBase.LongName = _oLocal.GetText(Asy.IdRes, "Priec", "Rendez-vous", new string[0]);
            drGroupeBase.ParentName = "";
            drGroupeBase.Position = 1;
            dt_Groupes.Rows.Add(drGroupeBase);

            drGroupeBase = dt_Groupes.NewdtListeGroupeRow();
            drGroupeBase.GroupName = "";
            drGroupeBase.LongName = _oLocal.GetText(Asy.IdRes, "", "", new string[0]);
            drGroupeBase.ParentName = "";
            position++;
            drGroupeBase.Position = position;
            dt_Groupes.Rows.Add(drGroupeBase);

            drGroupeBase = dt_Groupes.NewdtListeGroupeRow();
            drGroupeBase.GroupName = "";
            drGroupeBase.LongName = _oLocal.GetText(Asy.IdRes, "", "", new string[0]);
            drGroupeBase.ParentName = "";
            position++;
            drGroupeBase.Position = position;
            dt_Groupes.Rows.Add(drGroupeBase);

            // The meta-config appends its own groups to the same table, with Position values this
            // method does not track.
            _oMetaConfigRdv.ListeParam_Get_table_Groupes(ref dt_Groupes, "", "ARDV");
            // Resets the counter to the highest Position now in the table, so the rows added after
            // the meta-config groups sort after them; if the maximum is 7, the next row gets 8 and
            // the container 9.
            position = (int)dt_Groupes.Compute("MAX(Position)", "");

            drGroupeBase = dt_Groupes.NewdtListeGroupeRow();
            drGroupeBase.GroupName = "";
            drGroupeBase.LongName = _oLocal.GetText(Asy.IdRes, "", "", new string[0]);
            drGroupeBase.ParentName = "";
            position = position + 1;
            drGroupeBase.Position = position;
            dt_Groupes.Rows.Add(drGroupeBase);

            // The container group is added only when the user's profile grants access to the Rdv
            // module; otherwise the table ends with the row above.
            if (_oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Rdv) == true)
            {
                drGroupeBase = dt_Groupes.NewdtListeGroupeRow();
                drGroupeBase.GroupName = "GRDVContainer";
                drGroupeBase.LongName = _oLocal.GetText(Asy.IdRes, "Priec", "Rendez-vous", new string[0]);
                drGroupeBase.ParentName = "";
                position++;
                drGroupeBase.Position = position;
                dt_Groupes.Rows.Add(drGroupeBase);
            }

            return dt_Groupes;
        }

        #endregion

        #region Methodes

        ///<summary>
        ///Surcharge des editeurs
        ///</summary>
        protected override void Completer_Table_Categories()
        {
            // The call order sets the order of the field rows: date and user fields first, then
            // the Rdv meta-config fields for the given key, then the calendar duration fields.
            f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, true);
            _oMetaConfigRdv.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "Rdv=CFG06");
            f_Completer_table_Champs_Duree_calendrier(_dsListeConfig.dtListeChamp);
        }


        #endregion

        /// <summary>
        /// Adds no rows for any request kind, because the method returns at once.
        /// </summary>
        protected override void Fill_DataTable_Primaire(dsListeConfig.dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
        {
            return;

        }
    }
}
