using System;

using System.Data;
using System.Windows;

using CalreVo.Data;

using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public abstract class claDataEntity : claDataAccessUser
    {
        protected claSchemaTable _oSchemaTable;

        protected DateTime _Date_Recent;
        protected DateTime _Date_Nouveau;
        protected dsListeConfig.dtListeChampDataTable _dt_Champs;

        protected bool _ListeParam_InclureAnnules;
        protected string _ListeParam_Select = "";
        protected string _ListeParam_Filtre = "";
        protected int _ListeParam_Id_ToRefresh = -1;

        /// <summary>
        /// Initialisation des DataEntity, avec mise en place du schéma de la table
        /// </summary>
        /// <param name="p_Id_env"></param>
        /// <param name="p_UserInfo"></param>
        /// <param name="p_Base"></param>
        /// <param name="p_eSchemaTable"></param>
        public claDataEntity(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base, eSchemaTable p_eSchemaTable)
            : base(p_Id_env, p_UserInfo, p_Base)
        {
            _oSchemaTable = p_Base.Schema.Find_Schema(p_eSchemaTable);
            _Date_Recent = DateTime.Now;
            _Date_Nouveau = DateTime.Now;
        }

        /// <summary>
        /// Date utilisée pour rechercher les versions valides à la date spécifiée
        /// </summary>
        public DateTime Date_Recent
        {
            get { return _Date_Recent; }
            set { _Date_Recent = value; }
        }

        /// <summary>
        /// Date utilisée pour rechercher les versions inscrites depuis une date minimum
        /// </summary>
        public DateTime Date_Nouveau
        {
            get { return _Date_Nouveau; }
            set { _Date_Nouveau = value; }
        }

        public dsListeConfig.dtListeChampDataTable dt_Champs
        {
            get { return _dt_Champs; }
            set { _dt_Champs = value; }
        }

        /// <summary>
        /// Indique si oui ou non on inclue les entités annulées, ce qui permet de les voir, mais pas de les remettre en service
        /// </summary>
        public bool ListeParam_InclureAnnules
        {
            get { return _ListeParam_InclureAnnules; }
            set { _ListeParam_InclureAnnules = value; }
        }

        public string ListeParam_Select
        {
            get { return _ListeParam_Select; }
            set { _ListeParam_Select = value; }
        }

        public string ListeParam_Filtre
        {
            get { return _ListeParam_Filtre; }
            set { _ListeParam_Filtre = value; }
        }

        public int ListeParam_Id_ToRefresh
        {
            get { return _ListeParam_Id_ToRefresh; }
            set { _ListeParam_Id_ToRefresh = value; }
        }

        /// <summary>
        /// Construction d'un filtrage sur une date utile "récente"; pour une liste
        /// Retourne la liste d'expression SQL à mettre en WHERE, pour ne sélectionner que les version des enregistrements supérieures ou égales à p_Date_Recent 
        /// </summary>
        /// <param name="p_alias">Alias de l'nregistrement à utiliser en construction</param>
        /// <returns>Liste des lignes à ajouter au WHERE</returns>
        protected string fa_Construire_SQL_Recent(string p_alias)
        {
            return "(" + p_alias + "._Debut < " + _oDataObjectProvider.SQLvalue_Date(_Date_Recent) + " AND " + p_alias + "._Fin > " + _oDataObjectProvider.SQLvalue_Date(_Date_Recent) + ")";
        }

        /// <summary>
        /// Construction d'un filtrage sur une date utile "nouvelle"; pour les nouveautés
        /// Retourne la liste d'expression SQL à mettre en WHERE, pour ne sélectionner que les versions inscrites par l'utilisateur actuel et dont la date d'insertion est supérieure ou égale à p_Date_Nouveau 
        /// </summary>
        /// <param name="p_alias">Alias de l'nregistrement à utiliser en construction</param>
        /// <returns>Liste des lignes à ajouter au WHERE</returns>
        protected string fa_Construire_SQL_Nouveau(string p_alias)
        {
            return String.Format("({0}._User_Ins = {1} AND {0}._Previous_Id_{0} IS NULL AND {2}._Debut >= {3}",
                p_alias, _Id_User,
                p_alias, _oDataObjectProvider.SQLvalue_Date(_Date_Nouveau)
            ) + " AND " + p_alias + "._Fin = " + _oDataObjectProvider.SQLvalue_Date(Constantes.ctDATE_MIN) + ")";
        }

        /// <summary>
        /// Ajoute les SelectAlias "récent" et "nouveau" dans la requête passée en référence 
        /// </summary>
        /// <param name="p_requete"></param>
        /// <param name="p_alias"></param>
        protected void fa_Construire_SQL_Recent_Nouveau(ref claRequeteSQL p_requete, string p_alias)
        {
            string sWhereAdd;

            sWhereAdd = fa_Construire_SQL_Recent(p_alias);
            p_requete.AddSelectAlias(sWhereAdd, "CPS_RECENT", true);

            sWhereAdd = fa_Construire_SQL_Nouveau(p_alias);
            p_requete.AddSelectAlias(sWhereAdd, "CPS_NOUVEAU", true);
        }

        /// <summary>
        /// Ajoute les colonnes "récent" et "nouveau" à la requête et à sa requête interne
        /// </summary>
        protected void fa_Construire_SQL_Recent_Nouveau(ref string p_sql_select, ref string p_sql_select_interne, string p_alias)
        {
            claRequeteSQL oRequete = new claRequeteSQL();

            fa_Construire_SQL_Recent_Nouveau(ref oRequete, p_alias);
            p_sql_select += oRequete.Select;
            p_sql_select_interne += oRequete.Select;
        }

        /// <summary>
        /// Ajout de la liste des expression SQL de SELECT et de WHERE selon les valeur des paramètres:
        /// p_dt_Champs
        /// </summary>
        /// <param name="p_requete"></param>
        protected void fa_ListeParam_Construire_SQL_Commun(ref claRequeteSQL p_requete)
        {
            if (_dt_Champs.FieldChecked("_Id"))
            {
                p_requete.AddSelectAlias(_oSchemaTable.Alias_Table + "." + _oSchemaTable.Col_Cle, "_Id", true);
                p_requete.AddJoin("INNER JOIN " + _oSchemaTable.Alias_Table + " ON " + _oSchemaTable.Alias_Table + "." + _oSchemaTable.Col_Cle + " = " +
                _oSchemaTable.Alias_Table + "._Id");
            }

            if (_dt_Champs.FieldChecked("_Cle"))
            {
                p_requete.AddSelectAlias(_oSchemaTable.Alias_Colonne, "_Cle", true);
                p_requete.AddJoin("INNER JOIN " + _oSchemaTable.Alias_Table + " ON " + _oSchemaTable.Alias_Table + "." + _oSchemaTable.Col_Cle + " = " +
                _oSchemaTable.Alias_Table + "._Id");
            }

            p_requete.AddWhere(String.Format("({0}._Id_env = {1})", _oSchemaTable.Alias_Table, _Id_env));

            if (!_ListeParam_InclureAnnules)
            {
                p_requete.AddWhere(_oSchemaTable.Alias_Table + "._Is_Actif = 1");
            }

            p_requete.AddWhere(_ListeParam_Filtre);

            if (_ListeParam_Id_ToRefresh > 0)
            {
                p_requete.AddWhere(String.Format("({0}.{1} = {2})", _oSchemaTable.Alias_Table, _oSchemaTable.Col_Cle, _ListeParam_Id_ToRefresh));
            }
        }

        protected void fa_ListeParam_Lancer_Requete(DataSet ds, eDemandeRequeteSQL p_Demande_Requete, claRequeteSQL p_requete)
        {
            claDataCommand oCommand;

            p_requete.ListeParam_Construire_Requete(p_Demande_Requete, false, _oSchemaTable);

            if (p_Demande_Requete == eDemandeRequeteSQL.Count)
            {
                oCommand = _oDataObjectProvider.NewDataCommand();
                oCommand.CommandText = p_requete.Command;
                _LastRequest = oCommand.CommandText;
                if (!oCommand.ExecuteScalar())
                {
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                    this.f_Throw_Error(oCommand.ErrorMsg, oCommand.CommandText, "", "");
                    return;
                }
                if (!Convert.IsDBNull(oCommand.Result))
                {
                    _Result_Count = (int)(oCommand.Result == null ? 0 : oCommand.Result);
                }
            }
            else
            {
                claDataAdapter oAdapter;

                oAdapter = _oDataObjectProvider.NewDataAdapter();
                oAdapter.SelectText = p_requete.Command;
                _LastRequest = oAdapter.SelectText;

                oAdapter.AddTableMappings(_oSchemaTable.NomPhysique);

                if (p_Demande_Requete != eDemandeRequeteSQL.Prepare) //Si Prepare, la requete est inutile, car elle ne tournera pas
                {
                    if (!oAdapter.Fill(ds))
                    {
                        System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                        this.f_Throw_Error(oAdapter.ErrorMsg, oAdapter.SelectText, "Chargement de la liste (requête copiée dans le presse-papier)", "");
                        return;
                    }
                }
            }
        }
    }
}
