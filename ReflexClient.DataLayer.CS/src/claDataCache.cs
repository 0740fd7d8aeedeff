/*
 * Builds the SQL text of a set of fill adapters for people and companies, then runs those adapters
 * into typed datasets on request. The constructor calls the initialisers. They create the adapters
 * from _oDataObjectProvider and compose each select from constants, the environment id _Id_env, a
 * privilege name and a group restriction from fa_Construire_SQL_Restriction_Mes_Groupes. The list
 * methods fill one dataset from several adapters in turn. The detail methods bind one id before
 * filling. Every failed fill is reported through f_Throw_Error with the adapter's message and SQL.
 */
using ReflexClient.Common;
using System;
using System.Reflection;
using CalreVo.Data;
using CalreVo.Kernel;

namespace ReflexClient.DataLayer
{
    public partial class claDataCache : claDataAccessUser
    {
        /// <summary>
        /// Filled in this order by Fill_Liste_Personnes into one dsPersonne. Adapters 1 and 3
        /// filter on _Id_env written into their text. Adapter 2 gets no WHERE here. Adapter 4 is a
        /// UNION ALL of users and contacts.
        /// </summary>
        private CalreVo.Data.claDataAdapter _daPersonnes1;
        private CalreVo.Data.claDataAdapter _daPersonnes2;
        private CalreVo.Data.claDataAdapter _daPersonnes3;
        private CalreVo.Data.claDataAdapter _daPersonnes4;
        /// <summary>
        /// Takes the user half of _daPersonnes4's query but ends it with a condition on one user
        /// id, bound as a smallint parameter at fill time, instead of the environment filter.
        /// </summary>
        private CalreVo.Data.claDataAdapter _daDetailUser;
        /// <summary>
        /// Takes the contact half of the union, ended by a condition on one contact id bound as an
        /// integer parameter.
        /// </summary>
        private CalreVo.Data.claDataAdapter _daDetailContact;
        /// <summary>
        /// Run in order by Fill_Liste_Societes into one dsSociete; they must hold adapters by then,
        /// since the list method calls Fill on each without a check.
        /// </summary>
        private CalreVo.Data.claDataAdapter _daSocietes1;
        private CalreVo.Data.claDataAdapter _daSocietes2;
        private CalreVo.Data.claDataAdapter _daSocietes3;
        private CalreVo.Data.claDataAdapter _daSocietes4;

        /// <summary>
        /// The base constructor runs first. The adapters are then built once, so the environment
        /// id, privilege name and group restriction are fixed into their SQL as they stand at
        /// construction, and later fills only execute that text.
        /// </summary>
        public claDataCache(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base) : base(p_Id_env, p_UserInfo, p_Base)
        {
            InitialiserAdaptateursPersonnes();
            InitialiserAdaptateursSocietes();
        }

        private void InitialiserAdaptateursPersonnes()
        {
            string where_Groupe;
            string sqlCommand;
            string InnerJoinGroupe;
            string nomPrivilege;
            byte id_SchemaColonneGESTIONGROUPE;
            byte id_SchemaColonneTIERSGROUPE;
            string p_EnveloppeColonneSelection = "";

            // The enum member name, e.g. "ConsulterPersonnes", is placed between AND_CLE_PROFIL
            // and QUOTE below, so the user query keeps only profiles carrying this privilege.
            nomPrivilege = Enum.GetName(typeof(eClePrivilegeProfilRegis), eClePrivilegeProfilRegis.ConsulterPersonnes);

            _daPersonnes1 = _oDataObjectProvider.NewFillAdapter();
            _daPersonnes2 = _oDataObjectProvider.NewFillAdapter();
            _daPersonnes3 = _oDataObjectProvider.NewFillAdapter();
            _daPersonnes4 = _oDataObjectProvider.NewFillAdapter();
            _daDetailUser = _oDataObjectProvider.NewFillAdapter();
            _daDetailContact = _oDataObjectProvider.NewFillAdapter();

            // recupérer les id des colonnes virtuelles Groupes
            id_SchemaColonneGESTIONGROUPE = System.Convert.ToByte(eSchemaTable.GESTIONGROUPE);
            id_SchemaColonneTIERSGROUPE = System.Convert.ToByte(eSchemaTable.TIERSGROUPE);

            //construction des options de filtrage par groupe
            fa_Construire_SQL_Restriction_Mes_Groupes(ref p_EnveloppeColonneSelection);

            _daPersonnes1.SelectText = SELECT_GROUPE_USER;
            _daPersonnes1.SelectText += FROM_GROUPE_USER;
            _daPersonnes1.SelectText += WHERE;
            // The environment id is concatenated as text, so this adapter needs no select
            // parameter.
            _daPersonnes1.SelectText += GROUPE_USER_ID_ENV + _Id_env.ToString() + AND_GROUPE_USER_NON_ANNULE;
            _daPersonnes1.SelectText += ORDER_BY_LIB_GROUPE_USER;
            _daPersonnes1.AddTableMappings(TABLE_GROUPE_USER);

            _daPersonnes2.SelectText = SELECT_GROUPE_USER_DET;
            _daPersonnes2.AddTableMappings(TABLE_GROUPE_USER_DET);

            _daPersonnes3.SelectText = SELECT_PERSONNE_GROUPE;
            _daPersonnes3.SelectText += SELECT_PERSONNE_GROUPE_FROM_GROUPE;
            // filtre env
            where_Groupe = GROUPE_NON_ANNULE_ID_ENV + _Id_env.ToString();
            // Only a non-blank restriction is passed to SqlTools.addAnd, which updates
            // where_Groupe by ref before it follows WHERE.
            if (!string.IsNullOrWhiteSpace(p_EnveloppeColonneSelection))
            {
                CalreVo.Kernel.SqlTools.addAnd(ref where_Groupe, p_EnveloppeColonneSelection);
            }
            _daPersonnes3.SelectText += WHERE + where_Groupe;
            _daPersonnes3.SelectText += GROUP_BY_GROUPE;
            _daPersonnes3.AddTableMappings(TABLE_PERSONNE);

            //INNER JOIN de la jointure GROUPE
            sqlCommand = string.Format(SELECT_PERSONNE_USER, id_SchemaColonneGESTIONGROUPE);
            // The GESTIONGROUPE id fills the placeholder of SELECT_PERSONNE_USER. The shared user
            // text ends with the privilege condition, so both _daPersonnes4 and _daDetailUser keep
            // it.
            sqlCommand += COLONNES_EMAIL_USER;
            sqlCommand += COLONNES_SOCIETE_USER;
            sqlCommand += COLONNES_ORDRE_USER;
            sqlCommand += FROM_USER;
            sqlCommand += INNER_JOIN_PROFIL_REGIS;
            sqlCommand += ON_PROFIL_USER;
            sqlCommand += WHERE;
            sqlCommand += USER_ACTIF;
            sqlCommand = sqlCommand + AND_CLE_PROFIL + nomPrivilege + QUOTE;

            // Same base text, two endings: the list adds the environment id, the detail adds the
            // user id condition bound through PARAM_ID_USER.
            _daPersonnes4.SelectText = sqlCommand + AND_USER_ID_ENV + _Id_env.ToString();
            _daDetailUser.SelectText = sqlCommand + AND_USER_ID_USER;
            _daDetailUser.AddSelectParameter(PARAM_ID_USER, eDataType.Smallint, false);
            _daDetailUser.AddTableMappings(TABLE_PERSONNE);

            //INNER JOIN de la jointure TIERSGROUPE
            InnerJoinGroupe = string.Format(SELECT_PERSONNE_CONTACT, id_SchemaColonneTIERSGROUPE) + COLONNES_EMAIL_CONTACT;
            //INNER JOIN de la colonne virtuelle GROUPE à la table TIERS
            fa_Construire_SQL_Colonne_Mes_Societes(ref InnerJoinGroupe, COLONNE_FILTRE_MES_SOCIETES);
            // The column added by fa_Construire_SQL_Colonne_Mes_Societes sits before the company
            // and order columns. The contact select must keep as many columns, in matching order,
            // as the user select, because SQL requires this for UNION ALL.
            InnerJoinGroupe += COLONNES_SOCIETE_CONTACT;
            InnerJoinGroupe += COLONNES_ORDRE_CONTACT;
            InnerJoinGroupe += FROM_CONTACT;
            InnerJoinGroupe += LEFT_JOIN_SOCIETE_CONTACT;

            // UNION ALL appends contact rows after user rows and keeps duplicates; the contact
            // half carries its own environment filter.
            _daPersonnes4.SelectText += UNION_ALL + InnerJoinGroupe + WHERE_CONTACT_ID_ENV + _Id_env.ToString();
            _daPersonnes4.AddTableMappings(TABLE_PERSONNE);

            // Same contact select as the union half, restricted by the contact id instead of the
            // environment.
            _daDetailContact.SelectText = InnerJoinGroupe + WHERE_ID_CONTACT;
            _daDetailContact.AddSelectParameter(PARAM_ID_CONTACT, eDataType.Integer, false);
            _daDetailContact.AddTableMappings(TABLE_PERSONNE);
        }

        ///<summary>récupérer la liste des personnes.</summary>
        ///<param name="ds">datasource agaénrique qui contiendra les résultat de la recherche</param>                        
        public void Fill_Liste_Personnes(dsPersonne ds)
        {
            // Each adapter fills the same dataset in turn; after a failed fill the next adapter
            // runs only if f_Throw_Error returns.
            f_Raz_Result();
            {
                // The ternary just turns a false Fill result into a non-zero value; the test is
                // the same as !Fill(ds).
                if ((!_daPersonnes1.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daPersonnes1.ErrorMsg, _daPersonnes1.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daPersonnes2.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daPersonnes2.ErrorMsg, _daPersonnes2.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daPersonnes3.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daPersonnes3.ErrorMsg, _daPersonnes3.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daPersonnes4.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daPersonnes4.ErrorMsg, _daPersonnes4.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }
            }
        }

        /// <summary>
        /// The user id is bound to U_ID_USER before Fill, so each call reads one user with the
        /// privilege and active conditions built in the constructor.
        /// </summary>
        public void Fill_Detail_User(dsPersonne ds, Int16 p_id_user)
        {
            f_Raz_Result();
            {
                //détail d'un Personne/user
                _daDetailUser.set_SelectParameters(Edata.U_ID_USER, p_id_user);
                if ((!_daDetailUser.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daDetailUser.ErrorMsg, _daDetailUser.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                    return;
                }
            }
        }

        /// <summary>
        /// Same pattern for one contact: the id is bound to U_ID_CONTACT, then the contact select
        /// alone fills ds.
        /// </summary>
        public void Fill_Detail_Contact(dsPersonne ds, Int32 p_id_Contact)
        {
            f_Raz_Result();
            {
                //-- détail d'un Personne/user
                _daDetailContact.set_SelectParameters(Edata.U_ID_CONTACT, p_id_Contact);
                if ((!_daDetailContact.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daDetailContact.ErrorMsg, _daDetailContact.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                    return;
                }
            }
        }

        //------------Gestion des sociétés---------------------
        ///<summary>récupérer la liste des sociétés.</summary>
        ///<param name="ds">datasource agaénrique qui contiendra les résultat de la recherche</param>                        
        public void Fill_Liste_Societes(dsSociete ds)
        {
            // The four company adapters fill ds in sequence with the same error handling as the
            // people list.
            f_Raz_Result();
            {
                if ((!_daSocietes1.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daSocietes1.ErrorMsg, _daSocietes1.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daSocietes2.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daSocietes2.ErrorMsg, _daSocietes2.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daSocietes3.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daSocietes3.ErrorMsg, _daSocietes3.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }

                if ((!_daSocietes4.Fill(ds) ? 1 : 0) != 0)
                {
                    f_Throw_Error(_daSocietes4.ErrorMsg, _daSocietes4.SelectText,
                        MethodBase.GetCurrentMethod().Name, string.Empty);
                }
            }
        }
    }
}
