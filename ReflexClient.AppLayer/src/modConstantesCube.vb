''' <summary>Noms des tables et colonnes techniques des cubes.</summary>
Public Module modConstantesCube
    ''' <summary>Préfixe des noms des tables de cube.</summary>
    Public Const gc_CubePrefixe As String = "Cube"
    ''' <summary>Colonne de l'environnement (base) d'origine d'une ligne de cube, remplie par l'import.</summary>
    Public Const gc_Col_Cle_Cube_DBOrigine As String = "id_env"
    Public Const gc_Col_Id_Bag As String = "id_bag"
    Public Const gc_Col_ID_Utilisateur As String = "id_utilisateur"
    ''' <summary>Préfixes des colonnes standard (1 à 10) et multi-client (1 à 5) des tables de données de cube.</summary>
    Public Const gc_Begin_Column_Standard_Cube As String = "cube_std_"
    Public Const gc_Begin_Column_MultiClient_Cube As String = "cube_mc_"

    ''' <summary>Colonnes configurables (1 à 10 par cube, 1 à 5 par bloc) : ce sont les colonnes standard et multi-client,
    ''' calculées par les conditions SQL lues sous la racine (colonne + abréviation + numéro) du registre.</summary>
    Public Const gc_Racine_Col_DateConfig_Cube As String = gc_Begin_Column_Standard_Cube
    Public Const gc_Racine_Col_DateConfig_Bloc As String = gc_Begin_Column_MultiClient_Cube
    Public Const gc_suff_Col_Cond As String = "_Cond"
    Public Const gc_suff_Col_Valeur As String = "_Valeur_"
    Public Const gc_suff_Col_val_0 As String = "_Cond_"
    Public Const gc_Where_Pram_Bloc As String = "NumLigneBlocDonnee IN ("

    ''' <summary>Racines des indicateurs de colonnes vides / à zéro mémorisés dans le registre d'environnement.</summary>
    Public Const gc_Racine_Cube_Vide As String = "COLONNE_VIDE_"
    Public Const gc_Racine_Cube_AZero As String = "COLONNE_A_ZERO_"
    Public Const Gc_Racine_Cube_GrpAzero As String = "GROUPE_A_ZERO_"
    Public Const Gcl_IdGroupe_TSoc As String = "Societe"
    Public Const Gcl_IdGroupe_TCli As String = "Client"
    Public Const Gcl_ListeCadres As String = "Id_Groupe"
    Public Const Cl_CodeReglement As String = "Code_Reglement"
    Public Const Gcl_Registre_Reshape As String = "Cube_Date_Reorganisation_Index"

    ''' <summary>Table jumelle d'une table de cube.</summary>
    Public Const c_Ext_Tab_Jum As String = "_Jumelle"
    Public Const cst_vs_suffixe_tab_jumelle_excel As String = c_Ext_Tab_Jum
    Public Const cst_suffix_table_mere_for_DataCube_dtb As String = c_Ext_Tab_Jum
    Public Const cst_champ_datastate As String = "datastate"
    Public Const cst_Nom_Colonne_pk_lng_Num_Enr As String = "numligneblocdonnee"
    Public Const cst_vs_export As String = "vs_export"
    Public Const cst_prefixe_col_Calculee As String = "vs_export"

    ''' <summary>Clé de ressource des libellés de catégories (le texte par défaut est le libellé).</summary>
    Public Const cst_Amc_Chrg As String = ""
    Public Const e_mc_syn As String = "ErreurSyntaxeColonneConfigurable"
    Public Const e_mc_synSQL_srce As String = "ErreurSyntaxeSQLColonneConfigurable"

    ''' <summary>Registre : schéma du cube (groupes et champs) par environnement.</summary>
    Public Const cst_REGISTRE_CONFIG_Cube_All As String = "CUBE"
    Public Const cst_REGISTRE_CONFIG_Group As String = "CLG"
    Public Const cst_REGISTRE_CONFIG_Group_Cube As String = "\"
    Public Const cst_REGISTRE_CONFIG_Group_LongName As String = "LongName"
    Public Const cst_REGISTRE_CONFIG_Group_ParentName As String = "ParentGroupLongName"
    Public Const cst_REGISTRE_CONFIG_Group_Position As String = "Postion"
    Public Const cst_REGISTRE_CONFIG_key As String = "cle like "
    Public Const cst_REGISTRE_REF_CodeDefaut As String = "0"
    Public Const cst_Derniere_Config_Cube As String = "Date_Derniere_Config_Cube"
    Public Const cst_Version_Minimale_ERP As String = "Version_Minimale_ERP_"
    Public Const SYSTEM_V4_TABLES_CODES_STYPES_LAST_REFRESH As String = "SYSTEM_V4_TABLES_CODES_STYPES_LAST_REFRESH"
    Public Const SYSTEM_V4_TABLES_CODES_STYPES_LAST_MODIF As String = "SYSTEM_V4_TABLES_CODES_STYPES_LAST_MODIF"
    Public Const Chaine_SYSTEM_V4_TABLES_CODES_CONSOLIDES As String = "SYSTEM_V4_TABLES_CODES_CONSOLIDES"

    ''' <summary>Registre : champs spécifiques, standard et externes des cubes (racine, environnement, type, abréviation, numéro).</summary>
    Public Const CubeChampCrmPath As String = "CM"
    Public Const CrmRegistreSeparateur As String = "\"
    Public Const CrmRegistreSCle As String = "cle"
    Public Const CrmsEnvironnementCubePath As String = "UDX_"
    Public Const CrmsEnvironnementCubeSpecifPath As String = "SPECIF"
    Public Const CrmsEnvironnementCubeStandardPath As String = "STD"
    Public Const CrmsEnvironnementCubeExternalPath As String = "EXT"
    Public Const CrmsEnvironnementCubeRacineCle As String = "_RacineCle"
    Public Const CrmsEnvironnementCubeChampId As String = "_Id"
    Public Const CrmsEnvironnementCubeLongName As String = "_LongName"
    Public Const CrmsEnvironnementCubeShortName As String = "_ShortName"
    Public Const CrmsEnvironnementCubeGroupName As String = "_GroupName"
    Public Const CrmsEnvironnementCubeConfidential As String = "_Confidentiel"
    Public Const CrmsEnvironnementCubeAxis As String = "_Axis"
    Public Const CrmsEnvironnementCubeSelect_Requete_SQL As String = "_SQLSelect"
    Public Const CrmsEnvironnementListField As String = "_ListField"
    Public Const CrmsEnvironnementListSumVisible As String = "_ListSumVisible"
    Public Const CrmsEnvironnementCubeDecimalDigits As String = "_CubeDecimalDigits"
    Public Const CrmsEnvironnementListDecimalDigits As String = "_ListDecimalDigits"
    Public Const CrmsEnvironnementListWidth As String = "_ListWidth"
    Public Const CrmsEnvironnementCubeMeasureStyle As String = "_MeasureStyle"
    Public Const CrmsEnvironnementCubeColorization As String = "_Colorization"
    Public Const CrmsEnvironnementCubeGroupNameDefaut As String = "Caractérisations"
    Public Const CrmsEnvironnementCubeGroupNameOptionnalDefaut As String = "Autres"
    Public Const CrmsEnvironnementListDefaultValue As String = "0"
    Public Const CrmsEnvironnementMeasureValChamp0 As String = "False"
    Public Const CrmsEnvironnementCubeDecimalDigitsDefaut As String = "0"
    Public Const CrmsEnvironnementCubeStyle As String = "0"
    Public Const CrmsEnvironnementCarLength As String = "30"

    ''' <summary>Filtres et tris du schéma des champs (dtCubeChamp).</summary>
    Public Const c_Cube_HiddenChamp_Type As String = "Cube_Axis"
    Public Const c_Cube_SchemaChamp_Max_Position As String = "max([Position])"
    Public Const c_Cube_SchemaChamp_Schema_order_Filtre_ShortName As String = "ShortName"
    Public Const cst_PdtFieldIsDim As String = "Cube_Axis = 1"
    Public Const cst_cubeCHAMP_vue_and_proj_game As String = "Cube_Axis = 0 AND List_Field = False"
    Public Const cst_Format_2chifres As String = "00"
    Public Const cTable As String = "Table"
    Public Const cst_Separateur_Chemin_Groupe As String = " \ "
    Public Const cField_Frequence As String = "Frequence"

    ''' <summary>Libellés des groupes de codes statistiques.</summary>
    Public Const Libelle_Code_Stat As String = "Codes statistiques"
    Public Const Libelle_Code_Stat_PF As String = "Code stat. prest. F."
    Public Const Libelle_Code_Stat_Affret As String = "Code stat. affrètement"
    Public Const c_Cube_Mode_Select_CORP_FACT_Libelle_Prestation_Frais As String = "LIBELLE_PRESTATION_FRAIS"
    Public Const CST_Cube_CORPENCOURS_Champs_NatureDevise_Pays As String = "NATUREDEVISE_PAYS"
    Public Const CST_Cube_CORPENCOURS_Champs_NatureDevise_Monnaie As String = "NATUREDEVISE_MONNAIE"

    ''' <summary>Listes de choix des filtres : tables de codes (nom de la table demandée).</summary>
    Public Const cst_fld_Dept_Code As String = "departement_code"
    Public Const cst_fld_Reg_Code As String = "region_code"
    Public Const cst_fld_Pays_Code As String = "pays_code"
    Public Const cst_fld_Naf_Code As String = "naf_code"
    Public Const cst_fld_Societe_ScenarioVent_Code As String = "societe_scenariovente_code"
    Public Const cst_fld_Societe_FormeJuridique_Code As String = "societe_formejuridique_code"
    Public Const cst_fld_User_Nom As String = "user_nom"
    Public Const cst_fld_Contact_TypeRelation_Code As String = "contact_typerelation_code"
    Public Const cst_fld_Opport_Potentiel_Code As String = "opport_potentiel_code"
    Public Const cst_fld_Opport_EtatOpport_Code As String = "opport_etatopport_code"
    Public Const cst_fld_Opport_Priorite_Code As String = "opport_priorite_code"
    Public Const cst_fld_Contact_Statut_geo As String = "contact_statut_geo"
    Public Const cst_Prefixe_RestritcionViaCommercial As String = "restriction_"
    Public Const cst_Prefixe_ValeurProposee As String = "proposee_"
    ''' <summary>Restriction des valeurs proposées : {0} colonne proposée, {1} table, {2} table du cube, {3} environnement.</summary>
    Public Const cst_Select_Hierarchie_Cube_TableChamp_Autre_que_Restriction As String = "{0} IN (SELECT {0} FROM {2} WHERE Id_env = {3})"

    ''' <summary>Mots clés des requêtes SQL de test (débogage).</summary>
    Public Const EDUC_MOTCLE_APP_AXETEMPOREL As String = "{APP_AXETEMPOREL}"
    Public Const EDUC_MOTCLE_RES_AXETEMPOREL As String = "{RES_AXETEMPOREL}"
    Public Const EDUC_MOTCLE_APP_CAMPUS As String = "{APP_CAMPUS}"
    Public Const EDUC_MOTCLE_APP_MODULE As String = "{APP_MODULE}"
    Public Const EDUC_MOTCLE_CODE_OLDEST As String = "{CODE_OLDEST}"
    Public Const NOM_TABLE_ENV_LIVE_DONNEES_EXTERNES As String = "DonneesExternes"

    ''' <summary>Saut de ligne suivi d'une tabulation, entre un message et son détail.</summary>
    Public ReadOnly Cr_Tab As String = vbCrLf & vbTab

    ''' <summary>Vrai si la valeur est renseignée (ni Nothing, ni DBNull, ni chaîne vide).</summary>
    Public Function nz(ByVal p_Valeur As Object) As Boolean
        Return p_Valeur IsNot Nothing AndAlso Not IsDBNull(p_Valeur) AndAlso CStr(p_Valeur).Length > 0
    End Function
End Module

''' <summary>Axe d'un champ du schéma de cube (colonne Cube_Axis).</summary>
Public Enum eCubeChampAxis As Short
    Aucun = 0
    Categories = 1
    Mesures = 2
    Temps = 3
End Enum

''' <summary>Type de groupe d'un champ du schéma de cube.</summary>
Public Enum enumTypeGroupeCube
    Aucun = 0
    Table = 1
End Enum

''' <summary>Séparateur des libellés composés (code - libellé).</summary>
Public Class clConst
    Public Const SEPARATEUR As String = " - "
End Class

''' <summary>Types des fichiers source des cubes et préfixe des tables temporaires d'import.</summary>
Public Class scConstantes
    Public Const cPrefixeTableTemporaire As String = "tmp_"
    Public Const cTypeFichierExcel As String = "xlsx"
    Public Const cTypeFichierCSV As String = "csv"
    Public Const cTypeFichierTXT As String = "txt"
End Class

''' <summary>Numéros des messages de l'import d'un magasin externe de cube (textes cachés).</summary>
Public Enum eResourcesMsgText
    ImportCube_InputFile_AxisNotFound = 1
    ImportCube_InputFile_MeasureNotFound
    ImportCube_InputFile_MeasureIsNotSQLComputed
    ImportCube_InputFile_DateNotFound
    ImportCube_InputFile_RowDoesNotContainColumn
    ImportCube_InputFile_FieldNameAlreadyRegisteredWithAnotherValue
    ImportCube_JournalType_OK_AutoAjout_Categorie
    ImportCube_JournalType_OK_Ajout_Categorie
    ImportCube_JournalType_OK_Ajout_Mesure
    ImportCube_JournalType_OK_Ajout_Dates
    ImportCube_JournalType_OK_Ajout_Ligne
    ErrorInternal_ImportCube_InputFile_RowNotContainsCat
    ErrorInternal_ImportCube_InputFile_ColumnNotContainsDates
End Enum
