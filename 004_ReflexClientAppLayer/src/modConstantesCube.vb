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
End Module
