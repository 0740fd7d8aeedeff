using ReflexClient.Common;
using System;
using System.Reflection;
using CalreVo.Data;
using CalreVo.Kernel;

namespace ReflexClient.DataLayer
{
    public partial class claDataCache : claDataAccessUser
    {
        private CalreVo.Data.claDataAdapter _daPersonnes1;
        private CalreVo.Data.claDataAdapter _daPersonnes2;
        private CalreVo.Data.claDataAdapter _daPersonnes3;
        private CalreVo.Data.claDataAdapter _daPersonnes4;
        private CalreVo.Data.claDataAdapter _daDetailUser;
        private CalreVo.Data.claDataAdapter _daDetailContact;
        private CalreVo.Data.claDataAdapter _daSocietes1;
        private CalreVo.Data.claDataAdapter _daSocietes2;
        private CalreVo.Data.claDataAdapter _daSocietes3;
        private CalreVo.Data.claDataAdapter _daSocietes4;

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

            _daPersonnes1.SelectText = PIC00208;
            _daPersonnes1.SelectText += PIC00086;
            _daPersonnes1.SelectText += PIC00014;
            _daPersonnes1.SelectText += PIC00272 + _Id_env.ToString() + PIC00278;
            _daPersonnes1.SelectText += PIC00414;
            _daPersonnes1.AddTableMappings(PIC00555);

            _daPersonnes2.SelectText = PIC00035;
            _daPersonnes2.AddTableMappings(PIC00036);

            _daPersonnes3.SelectText = PIC00037;
            _daPersonnes3.SelectText += PIC00038;
            // filtre env
            where_Groupe = PIC00303 + _Id_env.ToString();
            if (!string.IsNullOrWhiteSpace(p_EnveloppeColonneSelection))
            {
                CalreVo.Kernel.SqlTools.addAnd(ref where_Groupe, p_EnveloppeColonneSelection);
            }
            _daPersonnes3.SelectText += PIC00500 + where_Groupe;
            _daPersonnes3.SelectText += PIC00039;
            _daPersonnes3.AddTableMappings(PIC00040);

            //INNER JOIN de la jointure GROUPE
            sqlCommand = string.Format(PIC00248, id_SchemaColonneGESTIONGROUPE);
            sqlCommand += PIC00190;
            sqlCommand += PIC00222;
            sqlCommand += PIC00238;
            sqlCommand += PIC00489;
            sqlCommand += PIC00155;
            sqlCommand += PIC00144;
            sqlCommand += PIC00014;
            sqlCommand += PIC00095;
            sqlCommand = sqlCommand + PIC00611 + nomPrivilege + PIC00079;

            _daPersonnes4.SelectText = sqlCommand + PIC00582 + _Id_env.ToString() + PIC00547;
            _daDetailUser.SelectText = sqlCommand + PIC00527;
            _daDetailUser.AddSelectParameter(PIC00476, eDataType.Smallint, false);
            _daDetailUser.AddTableMappings(PIC00007);

            //INNER JOIN de la jointure TIERSGROUPE
            InnerJoinGroupe = string.Format(PIC00265, id_SchemaColonneTIERSGROUPE) + PIC00261;
            //INNER JOIN de la colonne virtuelle GROUPE à la table TIERS
            fa_Construire_SQL_Colonne_Mes_Societes(ref InnerJoinGroupe, PIC00348);
            InnerJoinGroupe += PIC00090;
            InnerJoinGroupe += PIC00126;
            InnerJoinGroupe += PIC00157;
            InnerJoinGroupe += PIC00189;

            _daPersonnes4.SelectText += PIC00197 + InnerJoinGroupe + PIC00305 + _Id_env.ToString() + PIC00521;
            _daPersonnes4.AddTableMappings(PIC00007);

            _daDetailContact.SelectText = InnerJoinGroupe + PIC00386;
            _daDetailContact.AddSelectParameter(PIC00317, eDataType.Integer, false);
            _daDetailContact.AddTableMappings(PIC00007);
        }

        ///<summary>récupérer la liste des personnes.</summary>
        ///<param name="ds">datasource agaénrique qui contiendra les résultat de la recherche</param>                        
        public void Fill_Liste_Personnes(dsPersonne ds)
        {
            f_Raz_Result();
            {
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
