Imports ReflexClient.Common
Imports CalreVo.Kernel

Public Interface IAppListeParam

    ''' <summary>
    ''' Propriété permettant de connaître ou de définir un Id unique
    ''' </summary>
    Property Id_Unique As Integer

    ''' <summary>
    ''' Propriété permettant de savoir si on souhaite inclure ou non les dossiers annulés dans le requetage
    ''' </summary>
    Property InclureAnnules As Boolean

    ''' <summary>
    ''' Propriété permettant de connaître ou de définir une condition apportant des valeurs dynamiques
    ''' </summary>
    Property Filtre_DataBase As String

    ''' <summary>
    ''' Propriété permettant de connaître ou de définir une condition apportant des valeurs dynamiques
    ''' </summary>
    Property Filtre_DataSet As String

    ''' <summary>
    ''' Propriété permettant de connaître ou de définir une requete paramétrée
    ''' </summary>
    Property ListeParam_Select As String

    ''' <summary>
    ''' Propriété permettant de connaître le préfixe inserer dans la requete pour chaque colonne
    ''' </summary>
    ReadOnly Property Prefixe_Colonnes As String

    ''' <summary>
    ''' Dernière requete lancée
    ''' </summary>
    ReadOnly Property LastRequest As String

    ''' <summary>
    ''' Liste des tables a inclure afin de garder la cohérence avec le filtre property
    ''' </summary>
    ReadOnly Property Tables_Liees As List(Of eSchemaTable)

    ''' <summary>
    ''' Fonction permettant de connaître le nombre de ligne du requetage
    ''' </summary>
    Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer

    ''' <summary>
    ''' Procédure permettant de remplir la liste des requetes
    ''' </summary>
    Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL)

    ''' <summary>
    ''' Fonction permettant de constuire le filtre à partir de soundex
    ''' </summary>
    Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String

End Interface
