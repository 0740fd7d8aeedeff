/*
 * Reads rows loaded through the app layer and copies their columns into the tooltip Model of an
 * opportunity, a group, a participant or a company. Lire is the shared reader: it returns a typed
 * column value, or the type's default when the row, the column or the value is missing. Each view
 * model must create its dataset first (Init_DataSet or PostChargement) and then call its load
 * method, which refills that dataset and then fills Model. When nothing is found, the load method
 * shows an error with the lg.Erreur_load key and leaves Model as a new, empty instance.
 */
using System;
using System.Data;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// Textes des bulles d'information : leurs clés (aucun texte n'en est connu dans les sources ; la
/// clé tient lieu de texte) et le séparateur du nom et de l'extension d'un fichier.
/// </summary>
static class lg
{
    public const string Erreur_load = "Erreur_load";
    public const string Opport_no_exist = "Opport_no_exist {0}";
    public const string PiecesJointes_Fichier_Extension_separator = ".";
}

/// <summary>Valeur d'une colonne de la ligne lue, ou la valeur par défaut si elle manque ou est vide.</summary>
static class ViewModelPopupInfoTools
{
    /// <summary>
    /// Returns default(T) for a null row, an absent column or a DBNull value: 0 for int, null for
    /// string, false for bool. This lets callers read columns that a query may not return.
    /// </summary>
    public static T Lire<T>(DataRow p_Row, string p_Colonne)
    {
        if (p_Row == null || !p_Row.Table.Columns.Contains(p_Colonne) || p_Row.IsNull(p_Colonne))
            return default(T);
        // Convert.ChangeType performs the conversion, so a stored value that cannot be converted
        // to T throws instead of falling back to the default.
        return (T)Convert.ChangeType(p_Row[p_Colonne], typeof(T));
    }
}

partial class ViewModelPopupInfoOpport
{
    /// <summary>Rempli le Model du ToolTip avec l'opportunité lue</summary>
    private void Fill_Model()
    {
        Model.id_opport = ViewModelPopupInfoTools.Lire<int>(_Row, "id_opport");
        // An id of 42 gives "#42". A zero or negative id, including the 0 returned for a missing
        // column, gives an empty label.
        Model.lib_id_opport = Model.id_opport > 0 ? string.Format("#{0}", Model.id_opport) : "";
        Model.objet = ViewModelPopupInfoTools.Lire<string>(_Row, "objet");
        Model.id_societe = ViewModelPopupInfoTools.Lire<int>(_Row, "id_societe");
        Model.lib_societe = ViewModelPopupInfoTools.Lire<string>(_Row, "lib_societe");
        Model.id_groupe = ViewModelPopupInfoTools.Lire<int>(_Row, "id_groupe");
        Model.lib_groupe = ViewModelPopupInfoTools.Lire<string>(_Row, "lib_groupe");
        // The state is read through typed properties of _Row rather than through Lire, so the
        // default fallback does not apply to these two fields.
        Model.id_etat_opport = _Row.id_etat_opport;
        Model.lib_etat_opport = _Row.lib_etat_opport;
        Model.id_etape_vente = ViewModelPopupInfoTools.Lire<int>(_Row, "id_etape_vente");
        Model.lib_etape_vente = ViewModelPopupInfoTools.Lire<string>(_Row, "lib_etape_vente");
        Model.memo_etape = ViewModelPopupInfoTools.Lire<string>(_Row, "memo_etape");
        Model.id_commercial = ViewModelPopupInfoTools.Lire<int>(_Row, "id_commercial");
        Model.lib_commercial = ViewModelPopupInfoTools.Lire<string>(_Row, "lib_commercial");
        // The explicit decimal-to-int cast truncates toward zero, so 1234.99 becomes 1234. A value
        // outside the int range throws OverflowException.
        Model.montant = (int)ViewModelPopupInfoTools.Lire<decimal>(_Row, "montant");
        Model.pourcentage = (int)ViewModelPopupInfoTools.Lire<decimal>(_Row, "probabilite");
        Model.est_favoris = ViewModelPopupInfoTools.Lire<bool>(_Row, "favori");
    }
}

partial class ViewModelPopupInfoGroupe
{
    /// <summary>Rempli le Model du ToolTip avec le groupe lu</summary>
    private void Fill_Model()
    {
        Model.id_groupe = ViewModelPopupInfoTools.Lire<int>(_crmd_groupeRow, "id_groupe");
        Model.lib_id_groupe = Model.id_groupe > 0 ? string.Format("#{0}", Model.id_groupe) : "";
        Model.lib_groupe = ViewModelPopupInfoTools.Lire<string>(_crmd_groupeRow, "lib_groupe");
        Model.lib_nationalite = ViewModelPopupInfoTools.Lire<string>(_crmd_groupeRow, "lib_nationalite");
        Model.nb_sites = ViewModelPopupInfoTools.Lire<int>(_crmd_groupeRow, "nb_sites");
        Model.nb_salaries = ViewModelPopupInfoTools.Lire<int>(_crmd_groupeRow, "nb_salaries");
        Model.est_favoris = ViewModelPopupInfoTools.Lire<bool>(_crmd_groupeRow, "favori");
        Model.site_web = ViewModelPopupInfoTools.Lire<string>(_crmd_groupeRow, "site_web");
    }
}

partial class ViewModelPopupInfoParticip
{
    /// <summary>
    /// Must run before Fill_Participant, which fills these three datasets.
    /// </summary>
    public void Init_DataSet()
    {
        _dsContact = new dsContact0();
        _dsUser = new dsUser0();
        _dsSociete = new dsSociete0();
    }

    /// <summary>
    /// Charge le participant : un contact (et sa société) ou un utilisateur
    /// </summary>
    public void Fill_Participant(int pId_Participant, bool pEst_Contact)
    {
        // Model and _SocieteRow are reset before any early return. A failed load therefore shows
        // an empty tooltip, and a contact without a company does not keep the company from an
        // earlier call.
        Model = new modelParticipToolTip();
        _SocieteRow = null;

        if (pEst_Contact)
        {
            // The return value of this call is not tested. An empty contact table is the only sign
            // of failure here.
            _appContact.Fill_Detail_Contact(_dsContact, new dsMetaData0(), pId_Participant);
            if (_dsContact.crmd_contact.Rows.Count == 0)
            {
                MessageBox_Show_Error(_appContact.ErrorMsg, lg.Erreur_load);
                return;
            }
            _ContactRow = _dsContact.crmd_contact[0];
            // The company is looked up only for a positive id. If it is not found, _SocieteRow
            // stays null and no error is shown.
            if (_ContactRow.id_societe > 0)
            {
                _appSociete.Fill_Detail_Societe(_dsSociete, new dsMetaData0(), _ContactRow.id_societe);
                if (_dsSociete.crmd_societe.Rows.Count > 0)
                    _SocieteRow = _dsSociete.crmd_societe[0];
            }
        }
        else
        {
            // The user branch stops on either a false return or an empty result table.
            if (!_appUser.Fill_Detail_User(_dsUser, pId_Participant) || _dsUser.crmp_user.Rows.Count == 0)
            {
                MessageBox_Show_Error(_appUser.ErrorMsg, lg.Erreur_load);
                return;
            }
            _UserRow = _dsUser.crmp_user[0];
        }

        // The flag tells Fill_Model which of the loaded rows to read.
        Fill_Model(pEst_Contact);
    }
}

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// ViewModel de la bulle d'information d'une société
    /// </summary>
    public class VM_ToolTipSocie : ViewModelBase
    {
        private readonly claAppSociete _appSociete;
        private readonly claAppGroupe _appGroupe;
        private dsSociete0 _dsSociete;
        private modelSocieteToolTip _model;

        public VM_ToolTipSocie(claBag pBag, ClaAppLayer pBaseCliente)
            : base(pBag, pBaseCliente)
        {
            _appSociete = new claAppSociete(_oBag);
            _appGroupe = new claAppGroupe(_oBag);
        }

        /// <summary>Model du ToolTip</summary>
        public modelSocieteToolTip Model
        {
            get { return _model; }
            set { SetProperty(ref _model, value); }
        }

        /// <summary>Le dataset de la société, prêt à être lu</summary>
        public void PostChargement()
        {
            // Charger fills _dsSociete, so this must run before the first Charger call.
            _dsSociete = new dsSociete0();
        }

        /// <summary>Charge la société demandée dans le Model</summary>
        public void Charger(int pId_Societe)
        {
            Model = new modelSocieteToolTip();
            _appSociete.Fill_Detail_Societe(_dsSociete, new dsMetaData0(), pId_Societe);
            if (_dsSociete.crmd_societe.Rows.Count == 0)
            {
                MessageBox_Show_Error(_appSociete.ErrorMsg, lg.Erreur_load);
                return;
            }

            dsSociete0.crmd_societeRow row = _dsSociete.crmd_societe[0];
            Model.id_societe = row.id_societe;
            Model.lib_id_societe = row.id_societe > 0 ? string.Format("#{0}", row.id_societe) : "";
            Model.lib_societe = row.lib_societe;
            // The group label comes from a separate app-layer call, made only when the company has
            // a positive group id.
            Model.lib_groupe = row.id_groupe > 0 ? _appGroupe.Get_Lib_Groupe(row.id_groupe) : "";
            Model.code_departem_fr = row.code_departem_fr;
            Model.ville = row.ville;
            Model.lib_pays = row.cod_pays;
            Model.tel_princip = row.teleph_princip;
            Model.tel_second = row.teleph_second;
            Model.email = row.email;
            Model.site_web = row.site_web;
            // Read through Lire, so a row without a favori column gives false.
            Model.est_favoris = ViewModelPopupInfoTools.Lire<bool>(row, "favori");
        }
    }
}
