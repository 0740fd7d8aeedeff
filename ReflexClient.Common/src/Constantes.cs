using System;

/// <summary>
/// Constants shared by the parts: bounds of dates, names of columns and tables used in DataTable
/// filters, separators, languages, and the texts of the spreadsheet export box.
/// </summary>
public static class Constantes
{
    public static readonly DateTime ctDATE_MIN = new DateTime(1900, 1, 1);
    public static readonly DateTime ctDATE_MAX = new DateTime(9999, 12, 31);
    public const int ctNonInitialise = -1;

    // DataTable filters: "id_table = 5 AND id_enreg = 7"
    public const string ctEgal = " = ";
    public const string ctET = " AND ";
    public const string ctColIdTable = "id_table";
    public const string ctColIdEnreg = "id_enreg";
    public const string ctColIdSociete = "id_societe";
    public const string ctColLibSociete = "lib_societe";
    public const string ctColNom_prenom = "nom_prenom";
    public const string kTableSociete = "crmd_societe";
    /// <summary>Conditions added to the picker's contact filter; none beyond the table.</summary>
    public const string cFiltreContact = "";
    public const string cFiltreDoublonsEmail = "";

    public const string ctChampListIndividu = "list_individu";
    public const string ctChampEstListeFavorisable = "est_liste_favorisable";
    public const string ctChampIdCtTacheLie = "id_ct_tache_lie";
    public const string ctAgendaColJourneeEntiere = "journee_entiere";
    public const string cCSTDepotPtePrinc = "DEPOTPTEPRINC";

    public const string kCodPaysFrance = "FR";
    public const string ctCodDepartemFrVide = "00";

    public const string ctSaut_De_Ligne = "\r\n";
    /// <summary>Separator of the key words of the universal picker (its spaces become %).</summary>
    public const char ctSepMotClesUnivPicker = '%';

    /// <summary>Language choice "as the system"; the settings store the invariant code for it.</summary>
    public const string ctLANGUE_SYSTEME = "iv";
    public const string ctLANGUE_DEFAUT = "fr";

    // Spreadsheet export through the relay
    public const string ctServeurDefautExcel = "05";
    public const string ctVERSION_INDETERMINEE = "?";
    public const string ctNomFeuilleExcelDefaut = "Feuil1";
    public const string ctRepertoireTemporaireExport = "ReflexClientExport";
    public const string ctMessageBoiteExportInitialisation = "Initialisation du document";
    public const string ctMessageBoiteExportHeaders = "Ecriture des entêtes";
    public const string ctMessageBoiteExportDetail = "Ecriture des lignes";
    public const string ctMessageBoiteExportDetailValeurs = "Ecriture des valeurs";
    public const string ctMessageBoiteExportGeneration = "Génération du fichier";
    public const string ctMessageBoiteExportFin = "Fin de l'export";
    public const string ctMessageBoiteExportError = "Erreur de l'export : ";

    public const string ckeyGridAccentBrush = "GridAccentBrush";
    public const string ctTableImageINSERT = "Images/insert.png";
}
