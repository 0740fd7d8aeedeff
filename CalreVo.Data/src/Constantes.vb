''' <summary>
''' Constantes communes de CalreVo.Data.
''' </summary>
Friend Module Constantes

    ' Colonnes de SqlDataSourceEnumerator.GetDataSources
    Friend Const gx_SERVER_NAME As String = "ServerName"
    Friend Const gx_NOM_DE_L_INSTANCE As String = "InstanceName"
    Friend Const gx_ESTcLUSTER As String = "IsClustered"
    Friend Const gx_NUMERO_VERSION As String = "Version"
    ''' <summary>
    ''' IsClustered value meaning the instance is not clustered.
    ''' </summary>
    Friend Const gx_RETOUR_CLUSTER_NON_DISPONIBLE As String = "No"
    Friend Const gx_SEPARATEUR_SERVEUR_INSTANCE As String = "\"

    ' Fichiers de patch
    Friend Const gc_strSeparateurDossier As String = "\"
    ''' <summary>
    ''' Required name of a patch file's root element, checked by Mise_A_Jour.
    ''' </summary>
    Friend Const gc_strBalisePatch As String = "update"

End Module
