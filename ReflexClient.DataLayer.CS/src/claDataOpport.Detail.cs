using CalreVo.Data;
using System;
using System.Data;
using System.Collections.Generic;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Description résumée de claDataOpport.
    /// </summary>
    public partial class claDataOpport : claDataEntity
    {
        private claDataAdapter _daDetail;
        private claDataAdapter _daGroupe;
        private claDataAdapter _daSociete;
        private claDataAdapter _daContact;
        private claDataAdapter _daToolTip;
        private claDataCommand _cmdObjet;
        private int _Id_Opport_Filtre = -1;

        public claDataOpport(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_opport_info)
        {
            var t_Opport = new dsOpport0.crmd_opport_infoDataTable();

            // Détail d'une opportunité
            _daDetail = _oDataObjectProvider.NewDataAdapter();
            _daDetail.AddTableMappings(t_Opport.TableName);
            _daDetail.SelectText = "SELECT * FROM crmd_opport_info WHERE id_opport = @id_opport";
            _daDetail.AddSelectParameter("@id_opport", "id_opport", eDataType.Integer, false);
            _daDetail.AddInsertParameter(t_Opport.id_opportColumn, false);
            foreach (DataColumn colonne in t_Opport.Columns)
                if (colonne != t_Opport.id_opportColumn)
                    _daDetail.AddWriteParameter(colonne, false);
            _daDetail.AddWhereParameter(t_Opport.id_opportColumn, false);
            _daDetail.BuildWriteCommands();

            // Opportunités des sociétés d'un groupe, d'une société, d'un contact ; info-bulle ; objet
            _daGroupe = f_Adapter_Lecture("SELECT opp.* FROM crmd_opport_info opp INNER JOIN crmd_societe soc ON soc.id_societe = opp.id_societe WHERE soc.id_groupe = @id_groupe", "@id_groupe");
            _daSociete = f_Adapter_Lecture("SELECT * FROM crmd_opport_info WHERE id_societe = @id_societe", "@id_societe");
            _daContact = f_Adapter_Lecture("SELECT opp.* FROM crmd_opport_info opp INNER JOIN crmd_opport_part part ON part.id_opport = opp.id_opport WHERE part.id_contact = @id_contact", "@id_contact");
            _daToolTip = f_Adapter_Lecture("SELECT * FROM crmd_opport_info WHERE id_env = @id_env AND id_opport = @id_opport", "@id_env", "@id_opport");

            _cmdObjet = _oDataObjectProvider.NewDataCommand();
            _cmdObjet.CommandText = "SELECT objet FROM crmd_opport_info WHERE id_opport = @id_opport";
            _cmdObjet.AddParameter("@id_opport", "id_opport", eDataType.Integer, false);
        }

        private claDataAdapter f_Adapter_Lecture(string p_Select, params string[] p_Parametres)
        {
            claDataAdapter da = _oDataObjectProvider.NewFillAdapter();
            da.AddTableMappings("crmd_opport_info");
            da.SelectText = p_Select;
            foreach (string parametre in p_Parametres)
                da.AddSelectParameter(parametre, parametre.Substring(1), eDataType.Integer, false);
            return da;
        }

        /// <summary>
        /// Restreint la liste paramétrable à une opportunité (rafraîchissement d'une ligne)
        /// </summary>
        public int ListeParam_Id_Opport
        {
            get { return _Id_Opport_Filtre; }
            set { _Id_Opport_Filtre = value; }
        }

        /// <summary>
        /// Remplit un jeu de données (dsOpport0) avec des informations.
        /// </summary>
        /// <param name="ds"></param>
        public bool Fill_Detail_opport(dsOpport0 ds, int p_id_opport)
        {
            CalreVo.Data.claDataAdapter _da = this._daDetail;
            _da.set_SelectParameters("@id_opport", p_id_opport);
            if (_da.Fill(ds) == false)
            {
                f_Catch_Error(_da.ErrorMsg, _da.SelectText, "Fill_Detail_opport", p_id_opport.ToString());
                return false;
            }
            return true;
        }
        /// <summary>
        /// Met à jour la source de données du dataset en cours 
        /// </summary>
        /// <param name="ds"></param>
        public bool Update_Detail_opport(dsOpport0 ds)
        {
            if (_daDetail.Update(ds) == false)
            {
                f_Catch_Error(_daDetail.ErrorMsg, _daDetail.SelectText, "Update_Detail_opport", ds.crmd_opport_info[0].id_opport.ToString());
                return false;
            }
            return true;
        }
        /// <summary>
        /// Remplit un jeu de données (dsOpport1) avec une info liée à un groupe
        /// </summary>
        /// <param name="ds"></param>
        public void Fill_Opport_Groupe(dsOpport1 ds, int p_id_groupe)
        {
            _daGroupe.set_SelectParameters("@id_groupe", p_id_groupe);
            if (!_daGroupe.Fill(ds)) f_Throw_Error(_daGroupe.ErrorMsg, _daGroupe.SelectText, "Fill_Opport_Groupe", "");
        }
        /// <summary>
        /// Remplit un jeu de données (dsOpport2) avec les infos d'info-bulle d'une opportunité
        /// </summary>
        /// <param name="ds"></param>
        public void Fill_Opport_ToolTip(dsOpport2 ds, int p_id_env, int p_id_opport)
        {
            _daToolTip.set_SelectParameters("@id_env", p_id_env);
            _daToolTip.set_SelectParameters("@id_opport", p_id_opport);
            if (!_daToolTip.Fill(ds)) f_Throw_Error(_daToolTip.ErrorMsg, _daToolTip.SelectText, "Fill_Opport_ToolTip", "");
        }
        /// <summary>
        /// Remplit un jeu de données (dsOpport1) avec une info liée à l'entité Société
        /// </summary>
        /// <param name="ds"></param>
        public void Fill_Xref_Societe(dsOpport1 ds, int p_id_societe)
        {
            _daSociete.set_SelectParameters("@id_societe", p_id_societe);
            if (!_daSociete.Fill(ds)) f_Throw_Error(_daSociete.ErrorMsg, _daSociete.SelectText, "Fill_Xref_Societe", "");
        }
        /// <summary>
        /// Remplit un jeu de données (dsOpport1) avec une info liée à l'entité Contact
        /// </summary>
        /// <param name="ds"></param>
        public void Fill_Xref_Contact(dsOpport1 ds, int p_id_contact)
        {
            _daContact.set_SelectParameters("@id_contact", p_id_contact);
            if (!_daContact.Fill(ds)) f_Throw_Error(_daContact.ErrorMsg, _daContact.SelectText, "Fill_Xref_Contact", "");
        }
        /// <summary>
        /// Remplit un jeu de données (System.Data.DataSet) avec des informations génériques 
        /// </summary>
        /// <param name="ds"></param>
        public void Fill_Liste_CodeLibelle(System.Data.DataSet ds)
        {
            string _Restriction = "";
            string _Liste_Jointures = "";
            claDataAdapter _da = _oDataObjectProvider.NewDataAdapter();
            _da.SelectText = "select ";
            _da.SelectText += "";
            claDataMeta_VB.Construire_SQL_Liste_Jointures(1, "crmr_opport", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref _Liste_Jointures);
            _Restriction = string.Format("", _Id_env);
            fa_Construire_SQL_Restriction_Mes_Societes(ref _Restriction);
            _da.SelectText = _da.SelectText + "" + _Liste_Jointures + "" + _Restriction + "";
            _da.AddTableMappings("crmr_opport");
            if (_da.Fill(ds))
            {
                return;
            }
            f_Throw_Error(_da.ErrorMsg, _da.SelectText, "Fill_Liste_CodeLibelle", "");
        }
        /// <summary>
        /// Compte les opportunités de la société (résultat dans _Result_Count)
        /// </summary>
        /// <param name="id_Societe"></param>
        /// <returns></returns>
        public bool Count_ByIdSociete(int id_Societe)
        {
            CalreVo.Data.claDataCommand _dc = _oDataObjectProvider.NewDataCommand();
            _dc.CommandText = "select count(*) from crmd_opport where id_societe = " + id_Societe.ToString() + " and enregistrement = 1";

            // On compte le nb d'occurrences retournées
            f_Raz_Result();
            if (_dc.ExecuteScalar() == false)
            {
                f_Catch_Error(_dc.ErrorMsg, _dc.CommandText, "Count_ByIdSociete", id_Societe.ToString());
                return false;
            }
            _Result_Count = (int)_dc.Result;
            return true;
        }
        /// <summary>
        /// Compte les opportunités du contact (résultat dans _Result_Count).
        /// Retourne 0 en cas d'erreur, -1 sinon.
        /// </summary>
        /// <param name="id_Contact"></param>
        /// <returns></returns>
        public int Count_ByIdContact(int id_Contact)
        {
            CalreVo.Data.claDataCommand _dc = _oDataObjectProvider.NewDataCommand();
            _dc.CommandText = "select count(*) from crmd_opport where id_contact = " + id_Contact.ToString() + " and enregistrement = 1";

            // On compte le nb d'occurrences retournées
            f_Raz_Result();
            if (_dc.ExecuteScalar() == false)
            {
                f_Catch_Error(_dc.ErrorMsg, _dc.CommandText, "Count_ByIdContact", id_Contact.ToString());
                return 0;
            }
            _Result_Count = (int)_dc.Result;
            return -1;
        }
        /// <summary>
        /// Récupère le libellé d'une opportunité par son ID
        /// </summary>
        /// <param name="p_id_Opport">Identifiant de l'opportunité recherchée</param>
        public bool Get_Objet_Opport(int p_id_Opport)
        {
            f_Raz_Result();
            CalreVo.Data.claDataCommand _dc = this._cmdObjet;
            _dc.set_Parameters("@id_opport", p_id_Opport);
            if (_dc.ExecuteScalar() == false)
            {
                f_Catch_Error(_dc.ErrorMsg, _dc.CommandText, "Get_Objet_Opport", p_id_Opport.ToString());
                return false;
            }
            if (_dc.NotFound)
            {
                return true;
            }
            _Result_Libelle = (string)_dc.Result;
            return true;
        }
        /// <summary>
        /// Ajoute à la liste de sélection les colonnes cochées de la table non encore présentes
        /// </summary>
        /// <param name="p_dt">Table dont on parcourt les colonnes</param>
        /// <param name="p_Liste_Colonnes">Colonnes déjà ajoutées</param>
        /// <param name="p_Select">Liste de sélection complétée</param>
        /// <param name="p_Alias">Préfixe ajouté devant chaque colonne</param>
        private void Ajouter_Champs_Selectionnes(ref System.Data.DataTable p_dt, ref List<string> p_Liste_Colonnes, ref string p_Select, string p_Alias)
        {
            foreach (System.Data.DataColumn _col in p_dt.Columns)
            {
                if (!_dt_Champs.FieldChecked(_col.ColumnName))
                {
                    continue;
                }
                if (p_Liste_Colonnes.Contains(_col.ColumnName))
                {
                    continue;
                }
                p_Select = p_Select + p_Alias + "" + _col.ColumnName + "";
                p_Liste_Colonnes.Add(_col.ColumnName);
            }
        }

        public bool Count_ByIdEtablis(int p_id_etablissement)
        {
            return fa_Compter("Count_ByIdEtablis", p_id_etablissement.ToString(),
                "SELECT COUNT(*) FROM crmd_opport_info WHERE id_etablissement = @id_etablissement",
                ("@id_etablissement", eDataType.Integer, p_id_etablissement));
        }

        public bool Count_ByIdProjet(int p_id_projet)
        {
            return fa_Compter("Count_ByIdProjet", p_id_projet.ToString(),
                "SELECT COUNT(*) FROM crmd_opport_info WHERE id_projet = @id_projet",
                ("@id_projet", eDataType.Integer, p_id_projet));
        }

        /// <summary>Id de l'opportunité de l'environnement qui porte cet objet (casse ignorée), 0 si aucune.</summary>
        public bool GetId_ByObjet(string p_objet)
        {
            return fa_Lire_Id("GetId_ByObjet", p_objet,
                "SELECT TOP 1 id_opport FROM crmd_opport_info WHERE id_env = @id_env AND UPPER(objet) = UPPER(@objet) ORDER BY id_opport",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@objet", eDataType.String, p_objet));
        }
    }
}
