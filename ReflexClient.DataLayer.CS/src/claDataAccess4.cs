using ReflexClient.Common;
using System;
using System.Data;
using CalreVo.Data;
using CalreVo.Kernel;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Classe abstraite pour les classes DataAccess
    /// </summary>
    public abstract partial class claDataAccess4 : claDataRoot4
    {
        /// <summary>
        /// Identifiant d'environnement 
        /// </summary>
        protected byte _Id_env;
        /// <summary>
        /// Base de données concernée
        /// </summary>
        protected claDataBase _oBase;
        /// <summary>
        /// Connexion
        /// </summary>
        protected claDataConnection _oCnx;
        /// <summary>
        /// Unité de travail
        /// </summary>
        protected claDataObjectProvider _oDataObjectProvider;
        /// <summary>
        /// Id correspondant à un résultat de type entier pour une fonction GenereXXX
        /// </summary>
        protected int _Result_Id;
        /// <summary>
        /// Libellé correspondant à un retour de message pour une fonction GenereXXX
        /// </summary>
        protected string _Result_Libelle;
        /// <summary>
        /// Nombre correspondant à un retour de valeurs de type entier pour une fonction GenereXXX
        /// </summary>
        protected int _Result_Count;
        /// <summary>
        /// Date correspondant à un retour de date pour une fonction GenereXXX
        /// </summary>
        protected DateTime _Result_Date;

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="p_Id_env">Id de l'environnement</param>
        /// <param name="p_Base">Base de données</param>
        public claDataAccess4(byte p_Id_env, claDataBase p_Base)
        {
            // Init paramètres
            f_Raz_Result();

            // Réussite Init
            _Id_env = p_Id_env;
            _oBase = p_Base;
            _oCnx = _oBase.Connection;
            _oDataObjectProvider = new claDataObjectProvider(_oCnx);
        }

        /// <summary>
        /// Lecture seule de la connexion
        /// </summary>
        public claDataConnection Cnx { get { return _oCnx; } }

        /// <summary>
        /// Id correspondant à un résultat de type entier pour une fonction GenereXXX
        /// </summary>
        public int Result_Id { get { return _Result_Id; } }

        /// <summary>
        /// message correspondant à un retour de message pour une fonction GenereXXX
        /// </summary>
        public string Result_Libelle { get { return _Result_Libelle; } }

        /// <summary>
        /// Date correspondant à un retour de date pour une fonction GenereXXX
        /// </summary>
        public DateTime Result_Date { get { return _Result_Date; } }

        /// <summary>
        /// Valeurs correspondant à un retour de valeurs de type entier pour une fonction GenereXXX
        /// </summary>
        public int Result_Count { get { return _Result_Count; } }
    }

    /// <summary>
    /// Classe abstraite pour les classes DataAccess - Gestion des droits d'accès avec claUserInfo
    /// </summary>
    public abstract partial class claDataAccessUser : claDataAccess4
    {
        /// <summary>
        /// Info sur l'utilisateur qui se connecte
        /// </summary>
        protected claUserInfo _oUserInfo;

        /// <summary>
        /// Identifiant de l'utilisateur courant
        /// </summary>
        /// <remarks>
        /// Copié depuis _oUserInfo: permet d'avoir accès direct dans les méthodes
        /// </remarks>
        protected Int16 _Id_User;

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="p_Id_env">Id de l'environnement</param>
        /// <param name="p_UserInfo">Info sur l'utilisateur qui se connecte</param>
        /// <param name="p_Base">Base de données</param>
        public claDataAccessUser(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base) : base(p_Id_env, p_Base)
        {
            _oUserInfo = p_UserInfo;
            _Id_User = p_UserInfo.Id_User;
        }

        /// <summary>
        /// Construit la colonne SQL indiquant si la société appartient ou non à l'utilisateur connecté 
        /// </summary>
        /// <param name="p_sql_select">Requête SQL active</param>
        /// <param name="p_nom_colonne">Nom du champ à construire</param>
        /// <remarks>
        /// Cet champ sera ajouté au champ Id_Societe dans une requête SQL pour valoiriser le champ crée
        /// </remarks>
        protected void fa_Construire_SQL_Colonne_Mes_Societes(ref string p_sql_select, string p_nom_colonne = "filtre_mes")
        {
            claRequeteSQL oRequete = new claRequeteSQL();

            fa_Construire_SQL_Colonne_Mes_Societes(ref oRequete, p_nom_colonne);
            p_sql_select = p_sql_select + oRequete.Select;
        }

        /// <summary>
        /// Construit la colonne SQL indiquant si la société appartient ou non à l'utilisateur connecté,
        /// dans la requête et dans sa requête interne
        /// </summary>
        protected void fa_Construire_SQL_Colonne_Mes_Societes(ref string p_sql_select, ref string p_sql_select_interne, string p_nom_colonne)
        {
            string sColonne = "";

            fa_Construire_SQL_Colonne_Mes_Societes(ref sColonne, p_nom_colonne);
            p_sql_select += sColonne;
            p_sql_select_interne += sColonne;
        }

        /// <summary>
        ///  Construit la colonne SQL indiquant si la société appartient ou non à l'utilisateur connecté 
        /// </summary>
        /// <param name="p_requete">Requête active</param>
        /// <param name="p_nom_colonne">Nom du champ à construire</param>
        /// <remarks>
        /// Cet champ sera ajouté au champ Id_Societe dans une requête SQL pour valoiriser le champ crée
        /// </remarks>
        protected void fa_Construire_SQL_Colonne_Mes_Societes(ref claRequeteSQL p_requete, string p_nom_colonne = "filtre_mes")
        {
            // controlez bien que l'utilisateur courant
            if (_oUserInfo.Id_Commercial == 0)
            {
                p_requete.AddSelectAlias("NULL", p_nom_colonne, false);
            }
            else
            {
                // Colonne pour savoir si la société m'appartient ou pas
                string sLib = string.Format("(CASE when Soc.Id_Commercial1 =0 THEN NULL WHEN  Soc.Id_Commercial1 = {0} THEN 1     WHEN  Soc.Id_Commercial2 = {1} THEN 2     ELSE 3 END )", _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial);
                p_requete.AddSelectAlias(sLib, p_nom_colonne, true);
            }

        }

        /// <summary>
        /// Ajoute la restriction pour accéder aux sociétés de l'utilisateur connecté à une clause where
        /// </summary>
        /// <param name="p_sql_where">la clause where en cours de construction</param>
        protected void fa_Construire_SQL_Restriction_Mes_Societes(ref string p_sql_where)
        {
            claRequeteSQL sqlRequete = new claRequeteSQL();

            fa_Construire_SQL_Restriction_Mes_Societes(ref sqlRequete);
            SqlTools.addAnd(ref p_sql_where, sqlRequete.Where);
        }

        /// <summary>
        /// Ajoute la restriction pou accéder aux sociétés de l'utilisateur connecté : soit rien, soit dans les commerciaux ou dans la restriciton par groupe
        /// </summary>
        /// <param name="p_requete">la requete en cours de construction</param>
        protected void fa_Construire_SQL_Restriction_Mes_Societes(ref claRequeteSQL p_requete)
        {
            string sql_where = "";
            // 1 - si l'utilisateur voit toutes les sociétés, on ne fait rien
            if (_oUserInfo.Voir_Toutes_les_Societes == false)
            {
                // 2 - cas standard : il voit ses sociétés et celles de ses commerciaux
                sql_where = string.Format("(Soc.Id_Commercial1 = {0} OR Soc.Id_Commercial2 = {1} OR Soc.Id_Commercial3 = {2}", _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial);
                sql_where += ")";
                p_requete.AddWhere(sql_where);
            }
            if (string.IsNullOrWhiteSpace(_oUserInfo.Restriction_Societe.SQL) == false)
            {
                p_requete.AddWhere(_oUserInfo.Restriction_Societe.SQL);
            }
        }

        /// <summary>
        /// Ajoute la restriction pou accéder aux sociétés de l'utilisateur connecté : soit rien, soit dans les commerciaux ou dans la restriciton par groupe
        /// </summary>
        /// <param name="p_sql_where">la requete en cours de construction</param>
        /// <param name="p_avec_id_zero">True : Access aux établissements avec Id_Etablis=0</param>
        protected void fa_Construire_SQL_Restriction_Mes_Etablissements(ref string p_sql_where, bool p_avec_id_zero)
        {
            claRequeteSQL sqlRequete = new claRequeteSQL();

            fa_Construire_SQL_Restriction_Mes_Etablissements(ref sqlRequete, p_avec_id_zero);
            SqlTools.addAnd(ref p_sql_where, sqlRequete.Where);
        }


        /// <summary>
        /// Ajoute la restriction pour accéder aux sociétés de l'utilisateur connecté : soit rien, soit dans les commerciaux ou dans la restriciton par groupe
        /// </summary>
        /// <param name="p_requete">la requete en cours de construction</param>
        /// <param name="p_avec_id_zero">True : Access aux établissements avec Id_Etablis=0</param>
        protected void fa_Construire_SQL_Restriction_Mes_Etablissements(ref claRequeteSQL p_requete, bool p_avec_id_zero)
        {
            // 1 - si l'utilisateur voit toutes les sociétés, on ne fait rien
            if (string.IsNullOrWhiteSpace(_oUserInfo.Restriction_Etablis.SQL) == false)
            {
                string req_sql_etablis = _oUserInfo.Restriction_Etablis.SQL;
                if (p_avec_id_zero)
                {
                    SqlTools.addOr(ref req_sql_etablis, "ett.Id_Etablissement = 0");
                }

                p_requete.AddWhere(req_sql_etablis);
            }

        }

        /// <summary>
        /// Construit la colonne SQL indiquant si la société appartient ou non à l'utilisateur connecté  dans le cas d'un group by
        /// </summary>
        /// <param name="p_sql_select">Requête SQL active</param>
        /// <param name="p_sql_groupby">Requête SQL active</param>
        /// <param name="p_nom_colonne">Nom de champ à ajouter sur la requête  (exemple:filtre_mes)</param>
        /// <remarks>
        /// Cet champ sera ajouté au champ Id_Societe dans une requête SQL pour valoiriser le champ crée
        /// </remarks>
        protected void fa_Construire_SQL_Colonne_Mes_Groupes(ref string p_sql_select, ref string p_sql_groupby, string p_nom_colonne = "filtre_mes")
        {
            // controlez bien que l'utilisateur courant
            if (_oUserInfo.Id_Commercial == 0)
            {
                p_sql_select = p_sql_select + " NULL as " + p_nom_colonne + " ";
            }
            else
            {
                // Colonne pour savoir si la société m'appartient ou pas
                string sLib = string.Format("(CASE when max(Soc.Id_Commercial1) =0 THEN NULL WHEN max(Soc.Id_Commercial1) = {0} THEN 1 WHEN max(Soc.Id_Commercial2) = {1} THEN 2 ELSE 3 END )", _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial);
                p_sql_select = p_sql_select + sLib + " as " + p_nom_colonne + " ";
                p_sql_groupby = p_sql_groupby + sLib + " ";
            }

        }

        /// <summary>
        /// Ajoute la restriction pou accéder aux sociétés de l'utilisateur connecté dans the cas d'un group by: soit rien, soit dans les commerciaux ou dans la restriciton par groupe
        /// </summary>
        /// <param name="p_sql_where">la requete en cours de construction</param>
        protected void fa_Construire_SQL_Restriction_Mes_Groupes(ref string p_sql_where)
        {
            // 1 - si l'utilisateur voit toutes les sociétés sans restriction, ok en phase de pilotage
            if (_oUserInfo.Voir_Toutes_les_Societes == false || string.IsNullOrWhiteSpace(_oUserInfo.Restriction_Societe.SQL) == false)
            {
                string sql_where = "(";
                string sql_restr = "";

                // Construction de la liste de jointur  pour les table des filtres par société 
                claDataMeta_VB.Construire_SQL_Liste_Jointures(1, "Soc", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref sql_restr);
                sql_where = sql_where + " " + sql_restr + " ";

                // 2 - cas standard : il voit ses sociétés et celles de ses commerciaux
                if (_oUserInfo.Voir_Toutes_les_Societes == false)
                {
                    sql_where += string.Format("(Soc.Id_Commercial1 = {0} OR Soc.Id_Commercial2 = {1} OR Soc.Id_Commercial3 = {2}", _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial, _oUserInfo.Id_Commercial);
                    sql_where += ")";
                }
                if (string.IsNullOrWhiteSpace(_oUserInfo.Restriction_Societe.SQL) == false)
                {
                    SqlTools.addAnd(ref sql_where, _oUserInfo.Restriction_Societe.SQL);
                }

                sql_where = "( " + sql_where + ")";
                SqlTools.addOr(ref sql_where, "Soc.Id_Societe=0");
                SqlTools.addAnd(ref p_sql_where, sql_where);

            }
        }

        /// <summary>
        /// Construit la colonne SQL indiquant si l'opportunité est adressée à l'utilisateur connecté,
        /// dans la requête et dans sa requête interne
        /// </summary>
        protected void fa_Construire_SQL_Colonne_Mes_Opportunites(ref string p_sql_select, ref string p_sql_select_interne, string p_nom_colonne)
        {
            string sColonne = string.Format("(CASE WHEN opp.Id_Addressee_User = {0} OR opp.Id_Addressee_User_Init = {0} THEN 1 ELSE 0 END) as {1} ", _oUserInfo.Id_User, p_nom_colonne);

            p_sql_select += sColonne;
            p_sql_select_interne += sColonne;
        }

        /// <summary>
        /// Ajoute la restriction pou accéder aux opportunites de l'utilisateur connecté : soit rien, soit dans les addressee ou dans la restriciton par groupe de société
        /// </summary>
        /// <param name="p_sql_where">la requete en cours de construction</param>
        protected void fa_Construire_SQL_Restriction_Mes_Opportunites(ref string p_sql_where)
        {
            string sql_where = string.Empty;
            string sql_restr = null;
            // 1 - si l'utilisateur voit toutes les opportunités, ok en phase de pilotage
            if (_oUserInfo.Voir_Toutes_les_Opportunites == false)
            {
                // 2 - cas standard : il voit ses opportunites et celles des user avec qui il partage des opportunités
                sql_where = string.Format("(opp.Id_Addressee_User = {0} or opp.Id_Addressee_User_Init = {1} ", _oUserInfo.Id_User, _oUserInfo.Id_User);
                sql_restr = _oUserInfo.Construire_SQL_Users_Partage_Opport();
                if (string.IsNullOrWhiteSpace(sql_restr) == false)
                    sql_where = sql_where + " or opp.Id_Addressee_User in " + sql_restr;
                sql_where += ")";

                SqlTools.addAnd(ref p_sql_where, sql_where);
            }


            // Restriction sur les sociétés
            fa_Construire_SQL_Restriction_Mes_Societes(ref p_sql_where);
        }
    }
}
