/*
 * Holds the state of the signed-in user: environment, salesperson id, rights and visibility flags,
 * identity details, two restriction objects each carrying an SQL text and table aliases, and lists
 * of user ids with whom opportunities and agendas are shared. The constructor resets the fields
 * through Initialiser and then builds the claUserPrivilege with a reference to this object. One
 * private helper turns either sharing list into a WHERE fragment on t.userid for the caller's
 * query.
 */
using System;
using System.Collections.Generic;

namespace ReflexClient.Common
{
    #region CLASSE INFOS
    public class claUserInfo
    {
        #region CLASSE restriction
        /// <summary>
        /// Pairs an id and an SQL text with a list of table aliases; Merge_Liste_TableAliasMeta
        /// lets a caller fold those aliases into a list it already holds.
        /// </summary>
        public class ClaUserInfoRestriction
        {
            private int _Id = 0;
            private string _SQL = "";
            private List<string> _listeTableAlias = new List<string>();
            public int Id { get => _Id; set => _Id = value; }
            public string SQL { get => _SQL; set => _SQL = value; }

            public List<string> Liste_TableAliasMeta { get => _listeTableAlias; set => _listeTableAlias = value; }
            // fonction permettant d'ajouter les tables en tenant compte des doublons
            public void Merge_Liste_TableAliasMeta(ref List<string> p_tab_alias)
            {
                // Each alias is added only when absent, which keeps the caller's order and also
                // collapses repeats within this list; for example own aliases [a, a, b] merged
                // into [b, c] give [b, c, a].
                foreach (string item in Liste_TableAliasMeta)
                {
                    if (!p_tab_alias.Contains(item)) p_tab_alias.Add(item);
                }
            }
        }
        #endregion

        private claUserPrivilege _Privilege;
        private bool _Environnement_Defini = false;
        private byte _Id_Env = 0;
        private string _Lib_Env = "";
        private int _Id_Commercial = 0;
        private bool _Modification_CRM_Autorisee;
        private bool _Modification_CUBE_Autorisee;
        private bool _Voir_Enregistrements_Annules;
        private bool _Voir_Toutes_les_Societes;
        private bool _Voir_Toutes_les_Opportunites;
        private bool _Voir_Tous_les_Agendas;

        /// <summary>
        /// -1 marks that no user is loaded and Initialiser restores it, whereas for Id_Commercial
        /// the unset value is 0.
        /// </summary>
        private short _Id_User = -1;
        private string _Login = "";
        private string _Nom_Prenom = "";
        private string _Email = "";
        private string _Telephone = "";
        private bool _SuperUser = false;
        private int _Id_Profil = 0;

        private DateTime _Date_Maj_Password = DateTime.MinValue;
        private bool _BackDoor_Password_Entered = false;
        /// <summary>
        /// Initialiser replaces both restriction objects with fresh instances, so a reference taken
        /// earlier no longer reflects this user.
        /// </summary>
        private claUserInfo.ClaUserInfoRestriction _Restriction_Societe;
        private claUserInfo.ClaUserInfoRestriction _Restriction_Etablis;

        /// <summary>
        /// Read by Construire_SQL_Users_Partage_Opport and Construire_SQL_Users_Partage_Agenda; the
        /// public setters accept any list, including null, which the SQL helper dereferences.
        /// </summary>
        private List<short> _Liste_Users_Partage_Opport = new List<short>();
        private List<short> _Liste_Users_Partage_Agenda = new List<short>();

        private bool _Profil_CRM_Acceder;
        private List<eModuleCRM> _Profil_Liste_Modules_CRM = new List<eModuleCRM>();

        public claUserInfo()
        {
            // Initialiser runs first, so this object is already reset when it is handed to the
            // claUserPrivilege constructor; the backdoor flag is cleared here because Initialiser
            // leaves it alone.
            Initialiser();
            _BackDoor_Password_Entered = false;
            this._Privilege = new claUserPrivilege(this);
        }
        public claUserPrivilege Privilege { get => _Privilege; set => _Privilege = value; }

        public bool Environnement_Defini { get => _Environnement_Defini; set => _Environnement_Defini = value; }
        public byte Id_Env { get => _Id_Env; set => _Id_Env = value; }
        public string Lib_Env { get => _Lib_Env; set => _Lib_Env = value; }
        /// <summary>
        /// Derived, not stored: true only when Id_Commercial is above 0, so the reset value 0 and
        /// any negative id both count as no salesperson.
        /// </summary>
        public bool Commercial_Defini { get => _Id_Commercial > 0; }
        public bool Modification_CRM_Autorisee { get => _Modification_CRM_Autorisee; set => _Modification_CRM_Autorisee = value; }
        public bool Modification_CUBE_Autorisee { get => _Modification_CUBE_Autorisee; set => _Modification_CUBE_Autorisee = value; }
        public bool Voir_Enregistrements_Annules { get => _Voir_Enregistrements_Annules; set => _Voir_Enregistrements_Annules = value; }
        public bool Voir_Toutes_les_Societes { get => _Voir_Toutes_les_Societes; set => _Voir_Toutes_les_Societes = value; }
        public bool Voir_Toutes_les_Opportunites { get => _Voir_Toutes_les_Opportunites; set => _Voir_Toutes_les_Opportunites = value; }
        public bool Voir_Tous_les_Agendas { get => _Voir_Tous_les_Agendas; set => _Voir_Tous_les_Agendas = value; }
        public int Id_Commercial { get => _Id_Commercial; set => _Id_Commercial = value; }

        public short Id_User { get => _Id_User; set => _Id_User = value; }
        public string Login { get => _Login; set => _Login = value; }
        public string Nom_Prenom { get => _Nom_Prenom; set => _Nom_Prenom = value; }
        public string Email { get => _Email; set => _Email = value; }
        public string Telephone { get => _Telephone; set => _Telephone = value; }
        public bool SuperUser { get => _SuperUser; set => _SuperUser = value; }
        public int Id_Profil { get => _Id_Profil; set => _Id_Profil = value; }
        public DateTime Date_Maj_Password { get => _Date_Maj_Password; set => _Date_Maj_Password = value; }
        public bool BackDoor_Password_Entered { get => _BackDoor_Password_Entered; set => _BackDoor_Password_Entered = value; }
        public List<short> Liste_Users_Partage_Opport { get => _Liste_Users_Partage_Opport; set => _Liste_Users_Partage_Opport = value; }
        public List<short> Liste_Users_Partage_Agenda { get => _Liste_Users_Partage_Agenda; set => _Liste_Users_Partage_Agenda = value; }
        public bool Profil_CRM_Acceder { get => _Profil_CRM_Acceder; set => _Profil_CRM_Acceder = value; }
        public List<eModuleCRM> Profil_Liste_Modules_CRM { get => _Profil_Liste_Modules_CRM; set => _Profil_Liste_Modules_CRM = value; }
        #region Restriction sociétés, etablis
        public ClaUserInfoRestriction Restriction_Societe { get => _Restriction_Societe; set => _Restriction_Societe = value; }
        public ClaUserInfoRestriction Restriction_Etablis { get => _Restriction_Etablis; set => _Restriction_Etablis = value; }
        #endregion
        /// <summary>
        /// Resets environment, salesperson, identity, password date, restrictions, sharing lists
        /// and the two see-all opportunity and agenda flags; the CRM and CUBE modification flags,
        /// Voir_Enregistrements_Annules, Voir_Toutes_les_Societes, the profile access flag and
        /// module list, the backdoor flag and Privilege keep their values.
        /// </summary>
        public void Initialiser()
        {
            _Environnement_Defini = false;
            _Id_Env = 0;
            _Lib_Env = "";
            _Id_Commercial = 0;

            _Id_User = -1;
            _Login = "";
            _Nom_Prenom = "";
            _Email = "";
            _Telephone = "";
            _SuperUser = false;
            _Id_Profil = 0;

            _Date_Maj_Password = DateTime.MinValue;
            _Restriction_Societe = new ClaUserInfoRestriction();
            _Restriction_Etablis = new ClaUserInfoRestriction();

            _Liste_Users_Partage_Opport = new List<short>();
            _Liste_Users_Partage_Agenda = new List<short>();

            _Voir_Toutes_les_Opportunites = false;
            _Voir_Tous_les_Agendas = false;
        }
        // construire la clause where des users liées à un partage d'opportunités ou d'agendas
        public string Construire_SQL_Users_Partage_Opport()
        {
            return Construire_SQL_Users_Partage(this._Liste_Users_Partage_Opport);
        }
        public string Construire_SQL_Users_Partage_Agenda()
        {
            return Construire_SQL_Users_Partage(this._Liste_Users_Partage_Agenda);
        }
        /// <summary>
        /// Plain membership test on the profile module list, so an empty list denies every module.
        /// </summary>
        public bool Profil_Autorise_Acces_Module(eModuleCRM p_module)
        {
            return this._Profil_Liste_Modules_CRM.Contains(p_module);
        }

        /// <summary>
        /// Builds a condition on column userid of a table aliased t, so the caller's query must use
        /// that alias. Examples: [] gives "", [7] gives "t.userid=7", [3, 5] gives "t.userid
        /// in(3,5)". The empty result is not a condition, so a caller must test for it before
        /// joining it to others.
        /// </summary>
        private string Construire_SQL_Users_Partage(List<short> p_liste_users)
        {
            string clauseWhere = "";
            if (p_liste_users.Count > 0)
            {
                if (p_liste_users.Count == 1)
                {
                    clauseWhere = "t.userid=" + p_liste_users[0].ToString();
                }
                else
                {
                    clauseWhere = "t.userid in(" + string.Join(",", p_liste_users.ToArray()) + ")";
                }
            }

            return clauseWhere;
        }
    }
    #endregion
}
