''' <summary>Noms des colonnes communes des listes (colonnes ajoutées pour l'affichage).</summary>
Public NotInheritable Class dicCol
    ''' <summary>Colonne des icônes d'état ajoutée aux listes.</summary>
    Public Const kCol_ColIconesEtats As String = "ColIconesEtats"
    Public Const Devis_CalreVo As String = "devis_calrevo"
    Public Const DateDevis_CalreVo As String = "date_devis_calrevo"
    Public Const Date_Devis As String = "date_devis"
End Class

''' <summary>Colonnes de traçabilité des enregistrements, et expressions de la colonne des icônes d'état.</summary>
Public NotInheritable Class dicColSaveFile
    Public Const kC_Id_user_creat As String = "id_user_creation"
    Public Const kC_Id_user_modif As String = "id_user_modif"
    Public Const kC_Date_creat As String = "date_creation"
    Public Const kC_Date_modif As String = "date_modif"
    Public Const kC_Date_synchro As String = "date_synchro"
    ''' <summary>Parties de l'expression (DataColumn.Expression) de la colonne des icônes d'état.</summary>
    Public Const kC_String_Icone_Etat As String = "''"
    Public Const kC_String_Vide_Etat As String = "''"
End Class

''' <summary>Types .NET des colonnes ajoutées aux tables.</summary>
Public NotInheritable Class dicTypeColonneTable
    Public Const dic_Texte As String = "System.String"
End Class

''' <summary>Textes fixes des messages de la couche application.</summary>
Public NotInheritable Class eLibConst
    ''' <summary>Sépare les parties d'un message sur deux lignes.</summary>
    Public Const MSG_SEPARATEUR_SAUT_LIGNE As String = vbCrLf
End Class

''' <summary>Étendue des documents synchronisés pour un utilisateur (du plus restreint au plus large).</summary>
Public Enum eNiveauFiltre As Short
    ''' <summary>Les documents créés par l'utilisateur.</summary>
    Createur = 0
    ''' <summary>Et ceux des fiches dont il est l'utilisateur ou l'un des commerciaux affectés, et les favoris.</summary>
    AFfaffecteCOMMERCIAUX = 1
End Enum

''' <summary>
''' Colonnes du journal des modifications, et clé des propriétés étendues qui portent l'identifiant
''' d'une colonne de table (donné par IdentifyColumns des tables typées).
''' </summary>
Public NotInheritable Class DmColonne
    Public Const I_PROP_IDCOLONNE As String = "IdColonne"
    Public Const I_FLD_ID_TABLE As String = "id_table"
    Public Const I_FLD_ID_COLONNE As String = "id_colonne"
    Public Const S_FLD_LIB_TABLE As String = "lib_table"
    Public Const S_FLD_LIB_COLONNE As String = "lib_colonne"
End Class

''' <summary>Formats d'affichage des valeurs du journal des modifications.</summary>
Public NotInheritable Class ModifConst
    Public Const S_FMT_DATETIME As String = "dd/MM/yyyy HH:mm:ss"
End Class
