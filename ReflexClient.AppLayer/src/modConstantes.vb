''' <summary>Clés de registre, types de session et noms de colonnes de la couche application.</summary>
Public Module modConstantes

#Region "Serveur de bases Reflex"
    ''' <summary>Clés du registre de la base locale menant au serveur de bases.</summary>
    Public Const g_ksDBL_ServeurReflex_Liste_Base_Host As String = "ServeurReflex_Host"
    Public Const g_ksDBL_ServeurReflex_NomBase As String = "ServeurReflex_NomBase"
    ''' <summary>Compte SQL de connexion au serveur de bases.</summary>
    Public Const g_ksDBL_ServeurReflex_Login As String = "reflex"
    Public Const g_ksDBL_ServeurReflex_Password As String = "reflex"

    ''' <summary>Clés du registre du serveur de bases.</summary>
    Public Const g_ksDBL_ConteneurBases_BaseDescription As String = "ConteneurBases_Description"
    Public Const g_ksDBL_ConteneurBases_Organisation As String = "ConteneurBases_Organisation"
    Public Const g_ksDBL_ConteneurBases_Sauvegarde_Dossier As String = "ConteneurBases_Sauvegarde_Dossier"
    Public Const g_ksCleServeur_Application_ConteneurBases_Enabled_Mode As String = "ConteneurBases_Enabled"
    Public Const g_ksCleServeur_Application_ConteneurBases_Enabled_On As String = "1"
    Public Const g_ksCleServeur_Application_ConteneurBases_Enabled_Off As String = "0"

    ''' <summary>Clés (par base cliente) de traçabilité des tables lues par l'ERP.</summary>
    Public Const g_ksCle_Trace_Table_Traitement As String = "Trace_Table_Traitement"
    Public Const g_ksCle_Trace_Table_Contact As String = "Trace_Table_Contact"
    Public Const g_ksCle_Trace_Table_Utilisateurs As String = "Trace_Table_Utilisateurs"
    Public Const g_ksCle_Trace_Table_Adresses As String = "Trace_Table_Adresses"

    ''' <summary>Option d'un cube : clé = préfixe &amp; type de cube.</summary>
    Public Const ksCle_Cube As String = "Cube_"
    Public Const ksCubeDefaultValue As String = "False"
#End Region

#Region "Types de session (crmx_session.type_session)"
    Public Const g_ksSessionLibelleReplication As String = "Session_01"
    Public Const g_ksSessionLibelleActionMasse As String = "Session_02"
    Public Const g_ksSessionLibelleSynchroAgenda As String = "Session_03"
    Public Const g_ksSessionLibelleReplicationDocs As String = "Session_04"
    Public Const g_ksSessionLibelleSynchroContact As String = "Session_05"
    Public Const g_ksSessionLibelleImportCube As String = "Session_06"
    Public Const g_ksSessionSimulation_Libelle As String = "Session_07"
#End Region

#Region "Travaux planifiés SQL Server (colonnes de la liste des jobs)"
    Public Const g_ksJobs_Nom As String = "name"
    Public Const g_ksJobs_Etat As String = "last_run_outcome"
    Public Const g_ksJobs_DateDernierTraitement As String = "last_run_date"
#End Region

#Region "Registre de la base cliente"
    ''' <summary>Version des données de référence (communes) de la base cliente, et sa valeur initiale.</summary>
    Public Const SERVEUR_REGISTRE As String = "Version_Bdd_Client"
    Public Const SERVEUR_REGISTRE_VERSION_BDD_CLIENT As String = "1.0"
#End Region

#Region "Contacts"
    ''' <summary>Recherche libre : ce préfixe suivi d'un numéro cherche un identifiant.</summary>
    Public Const cFirstLetter_Filtre_Soundex_Prefix As String = "#"
    Public Const cCrmd_Contact_Prefix As String = "crmd_contact"
    Public Const csCrmd_Contact_Id_contact As String = "crmd_contact.id_contact"
    Public Const csCrmd_Contact_Prenom As String = "crmd_contact.prenom"
    Public Const cCrmd_Contact_Id_societe As String = "id_societe"
    Public Const cCrmd_Contact_Principal As String = "principal"
    Public Const cCrmd_Contact_Id_etablissement As String = "id_etablissement"
    Public Const cCrmd_Contact_Principal_etablis As String = "principal_etablis"
#End Region

End Module

''' <summary>Colonnes communes des tables de paramètres (crmp_*).</summary>
Public NotInheritable Class claRefTableHelper
    ''' <summary>Début du nom de la colonne clé (première colonne).</summary>
    Public Const Champ_Id As String = "id_"
    Public Const Champ_Id_env As String = "id_env"
    Public Const Champ_Ordre_tri As String = "num_ordre"
End Class

''' <summary>
''' Clés du registre d'un profil pour les types de relation ; INTEGRATION est aussi la valeur "accordé" d'une clé
''' (les valeurs du registre d'un profil sont "0" ou "1").
''' </summary>
Public NotInheritable Class eCleTypeRelation
    Public Const INTEGRATION As String = "1"
    Public Const CONSEIL_AUDIT As String = "conseil_audit"
    Public Const EXPORT As String = "export"
    Public Const TRANSFORMATION_INTEGRATION As String = "transformation_integration"
    Public Const TRANSFORMATION_CONTROLES As String = "transformation_controles"
    Public Const TRANSFORMATION_CONSEIL_AUDIT As String = "transformation_conseil_audit"
    Public Const TRANSFORMATION_EXPORT As String = "transformation_export"
    Public Const TRANSFORMATION_VERIFICATION As String = "transformation_verification"
End Class

''' <summary>Colonnes d'état d'une liste de documents.</summary>
Public NotInheritable Class Consts_col_Xmldoc
    Public Const G_B_EXIST_DOC As String = "exist_doc"
    Public Const G_COL_ID_ETAT As String = "ETAT_DOC"
    Public Const G_COL_STR_ICONE_ETAT As String = "Imgetat"
    Public Const G_COL_URGENT As String = "urgent"
End Class

''' <summary>Colonnes de la liste paramétrable des sociétés.</summary>
Public NotInheritable Class CrmSocieteColumn
    Public Const id_societe As String = "id_societe"
    Public Const favori As String = "favori"
    Public Const id_type_relation As String = "id_type_relation"
    Public Const type_relation As String = "lib_type_relation"
    Public Const fk_potentiel As String = "id_potentiel"
    Public Const potentiel As String = "lib_potentiel"
    Public Const i_statut_geocodage As String = "id_statut_geocod"
    Public Const statut_geocodage As String = "lib_statut_geocod"
    Public Const i_commer_pref As String = "id_commercial"
    Public Const group_id As String = "id_groupe"
    Public Const groupe_attache As String = "lib_groupe"
End Class

''' <summary>Colonnes de la table des sociétés (crmd_societe).</summary>
Public NotInheritable Class CrmdSociete
    Public NotInheritable Class Colonne
        Public ReadOnly Property Name As String
        Public Sub New(ByVal p_Name As String)
            Name = p_Name
        End Sub
    End Class
    Public NotInheritable Class Col
        Public Shared ReadOnly id_type_relation As New Colonne("id_type_relation")
        Public Shared ReadOnly cod_societe_erp As New Colonne("cod_societe_erp")
        Public Shared ReadOnly id_groupe As New Colonne("id_groupe")
        Public Shared ReadOnly lib_societe As New Colonne("lib_societe")
    End Class
End Class

''' <summary>Clés des messages des sociétés (textes par défaut donnés par les appelants).</summary>
Public NotInheritable Class CrmSvrResString
    Public Const MSG_FILL_LISTE_SOCIETE_PREFIXE_COLONNES As String = "crmd_societe"
    Public Const MSG_DATA_ADD_RAISON As String = "Identifiant de société non attribué : "
    Public Const MSG_DATA_ALREADY_CANCELLED As String = "msgSocieteDejaAnnulee"
    Public Const MSG_DATA_NOT_ALREADY_CANCELLED As String = "msgSocieteNonAnnulee"
    Public Const MSG_DATA_OPPORT_ADD_LIB_COPIE As String = "msgSocieteLibelleDefaut"
End Class

''' <summary>Actions journalisées d'une synchronisation (nom donné avec les changements d'un enregistrement).</summary>
Public NotInheritable Class c_ModifAction
    Public Const SYNC_ACTION_DELETE As String = "SYNC_ACTION_DELETE"
End Class
