''' <summary>
''' Constantes de la couche de données : moteurs, registre de base, requêtes et messages.
''' </summary>
Friend Module ConstantesDataLayer

#Region "Moteurs (crmx_base.type_moteur, claDataBaseInfo.Moteur)"
    ''' <summary>
    ''' Engine codes as kept in the type_moteur column of crmx_base, which Init_Row_Base leaves
    ''' empty for a new row.
    ''' </summary>
    Friend Const CST_Moteur_SQLSERVER As String = "sql"
    Friend Const CST_Moteur_ORACLE As String = "ora"
#End Region

#Region "Messages"
    Friend Const CST_Erreur_Ouverture_transaction_non_abordee As String = "Erreur - Ouverture de transaction non abordée. "
    Friend Const CST_Erreur_PasOrOleDBValide As String = "Erreur - Aucun moteur de base de données valide. "
    ''' <summary>
    ''' The ID constants name the failing operation and the TXT constants begin its message; c_Table
    ''' starts with a comma and a space so that a table name can be joined after a message.
    ''' </summary>
    Friend Const CST_ERROR_ID_FILL_TABLE As String = "Fill_Liste_Generique_CRM"
    Friend Const CST_ERROR_TXT_FILL_TABLE As String = "Lecture impossible dans la base "
    Friend Const CST_ERROR_ID_UPDATE_TABLE As String = "Update_Liste_Generique_CRM"
    Friend Const CST_ERROR_TXT_UPDATE_TABLE As String = "Mise à jour impossible dans la base "
    Friend Const c_Table As String = ", table "
    Friend Const c_cst_Non_determine As String = "Non déterminée"
#End Region

#Region "Registre de base (table crms_registre)"
    ''' <summary>
    ''' The lookup query reads valeur in the database named by {0}, so the caller must double any
    ''' quote in the key before formatting it, e.g. a key O'K becomes O''K.
    ''' </summary>
    Friend Const gc_Table_SYS_REGISTRE As String = "crms_registre"
    Friend Const c_k_BDD_Registre As String = "cle"
    Friend Const c_k_BDD_Value As String = "valeur"
    Friend Const k_VAL_like As String = "racine"
    ' {0} : base, {1} : clé (quotes doublées par l'appelant)
    Friend Const c_k_SYS_RSA_Requete_Recuperer_Cle_Depuis_Base As String = "select valeur from [{0}].dbo.crms_registre where cle = '{1}'"
#End Region

#Region "Bases du serveur"
    Friend Const c_Use As String = "use "
    ''' <summary>
    ''' Counts the user tables named crmx_base in the current database, so a result above zero shows
    ''' that the list of client bases exists there.
    ''' </summary>
    Friend Const c_select_Exist_Table_AxGENEVAPARAM As String = "select count(*) from sysobjects where type = 'U' and name = 'crmx_base'"
    Friend Const c_select_Bases_Serveur_AxGENEVAPARAM As String = "select name from master.dbo.sysdatabases order by name"
    Friend Const c_cst_Prefixe_Base_Client As String = "crm_"
    Friend Const c_cst_Prefixe_Base_AxSERVEUR As String = "crmdoc_"
    Friend Const gcst_table_LISTE_BASES_CLIENTES As String = "crmx_base"
    Friend Const gcst_table_LISTE_BASES_CLIENTES_ERP As String = "crmx_base"
#End Region

#Region "Patches"
    Friend Const c_DirectoryPath As String = "\Patch\"
    Friend Const c_Fichier_Patch As String = ".sql"
    Friend Const c_cst_PATCH_Executed As String = "0"
    Friend Const c_cst_Value_PATCH_Executed As String = "1"
    Friend Const c_cst_Message_PATCH_NOT_PRESENT As String = "Fichier absent"
#End Region

#Region "Dates de synchronisation des utilisateurs"
    ''' <summary>
    ''' These are statement fragments: the caller appends the date, then c_where and the user id,
    ''' giving update crmp_user set dernier_jour_synchro = &lt;date&gt; where id_user = 12.
    ''' </summary>
    Friend Const c_update_Date_dern_synchro_AxGENEVAUSER As String = "update crmp_user set dernier_jour_synchro = "
    Friend Const c_where As String = " where id_user = "
    Friend Const c_select_Date_dern_sync As String = "select id_user, dernier_jour_synchro from crmp_user where dernier_jour_synchro > "
    Friend Const c_select_Max_Date_dern_sync As String = "select max(dernier_jour_synchro) from crmp_user"
#End Region

#Region "Historique des modifications"
    Friend Const csWHE_SELECT_MODIF_HISTO_ID As String = "@id_modif_histo"
    Friend Const csORD_SELECT_MODIF_HISTO As String = "select * from crmx_modif_histo where id_modif_histo = @id_modif_histo"
#End Region

#Region "Sessions du serveur"
    ''' <summary>
    ''' SQL returns NULL when no base is active, and Get_Session_la_plus_vielle_parmis_les_Bases
    ''' turns that NULL into 0.
    ''' </summary>
    Friend Function pcps_SESR_SESSION_REPLICA_la_plus_vielle_parmis_les_bases() As String
        Return "select min(id_session_sync) from crmx_base where actif = 1"
    End Function

    Friend Function pcps_SESR_plus_recnte_avec_modifs_Serveur() As String
        Return "select max(id_session) from crmx_modif_histo"
    End Function

    ''' <summary>
    ''' Set_New_Id_Base adds one to this highest id, or uses 1 when the table is empty.
    ''' </summary>
    Friend Function pcps_Base_Serveur_Get_New_Id() As String
        Return "select max(id_base) from crmx_base"
    End Function
#End Region

End Module
