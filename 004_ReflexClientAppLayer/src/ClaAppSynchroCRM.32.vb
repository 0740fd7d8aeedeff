Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.GestionReflex
Imports ReflexClient.Res
Imports ReflexClient.RootLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    '-------------------------------

    Private _TableVersClient As Boolean
    '---------------------------
    'Gestion liste des tables
    Private _NbTable As Short ' Nombre de tables de la liste
    Private _ListeTable() As String
    '---------------------------
    'Données
    Private _dtlRefcli As DataSet
    Private _dtgRefcli As DataSet

    Private Function Purge_Srv_Table_CRM() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Purge des tables du serveur CRM :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_ServLib As String


        vl_ServLib = Loc.GetText(Asy.IdRes, "", "") & ""

        '------------------------------ Purge serveur  -------------------------------
        riseProgress(7, vl_ServLib & "")
        If Not m_oReflexDbServeur.Delete_Total_Table("") Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            vb_Temoin = False
            GoTo Sortie

        End If

        riseProgress(7, vl_ServLib & "")
        If Not m_oReflexDbClientLocale.Delete_Total_Table("") Then
            _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
            vb_Temoin = False
            GoTo Sortie

        End If

        For vl_i = _NbTable To 1 Step -1
            riseProgress(9 + _NbTable - vl_i, vl_ServLib & _ListeTable(vl_i))
            If _TableVersClient Then
                If _ListeTable(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not m_oReflexDbServeur.Delete_Total_Table(_ListeTable(vl_i)) Then
                _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                vb_Temoin = False
                GoTo Sortie

            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

        '***************************** Traitement d'erreur  ********************************
Sortie:
        Return vb_Temoin

    End Function


    Private Function Purge_Srv_Table_Client() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Purge des tables de la base client :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_ServLib As String

        vl_ServLib = Loc.GetText(Asy.IdRes, "", "") & ""

        riseProgress(7, vl_ServLib & "")
        If Not m_oReflexDbClientLocale.Delete_Total_Table("") Then
            _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
            vb_Temoin = False
            GoTo Sortie

        End If

        For vl_i = _NbTable To 1 Step -1
            riseProgress(10 + _NbTable - vl_i, vl_ServLib & _ListeTable(vl_i))
            If _TableVersClient Then
                If _ListeTable(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not m_oReflexDbClientLocale.Delete_Total_Table(_ListeTable(vl_i)) Then
                _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
                vb_Temoin = False
                GoTo Sortie

            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

        '***************************** Traitement d'erreur  ********************************
Sortie:
        Return vb_Temoin

    End Function


    Private Function Copy_TableFromClient_ToCRM() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Copie des tables de la base client vers le CRM :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_Lib As String

        vl_Lib = Loc.GetText(Asy.IdRes, "", "") & ""

        For vl_i = 1 To _NbTable
            riseProgress(50 + vl_i, vl_Lib & _ListeTable(vl_i))
            If _TableVersClient Then
                If _ListeTable(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not Copy_DataTableFromClient_ToCRM(_ListeTable(vl_i)) Then
                vb_Temoin = False
                GoTo Sortie
            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

Sortie:
        Return vb_Temoin
    End Function


    Private Function Copy_TableFromCRM_ToClient() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Copie des tables du CRM vers la base client :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_Lib As String

        vl_Lib = Loc.GetText(Asy.IdRes, "", "") & ""

        For vl_i = 1 To _NbTable
            riseProgress(CInt(IIf(vl_i < 40, 50 + vl_i, 90)), vl_Lib & _ListeTable(vl_i))
            If _TableVersClient Then
                If _ListeTable(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not Copy_DataTableFromCRM_ToClient(_ListeTable(vl_i)) Then
                vb_Temoin = False
                GoTo Sortie
            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

Sortie:
        Return vb_Temoin
    End Function


    Private Function Copy_DataTableFromClient_ToCRM(ByVal pNomTableCrm As String) As Boolean
        '---------------------------------------------------------------------------------------------
        'Objet : Envoi des données d'une table client vers le CRM :
        '---------------------------------------------------------------------------------------------
        Dim vl_Temoin As Boolean
        Dim vl_eTable As eSchemaTable

        _dtlRefcli = New DataSet
        m_oReflexDbClientLocale.Init_Adapter_Generique_CRM(_dtlRefcli, pNomTableCrm)

        If Not m_oReflexDbClientLocale.Fill_Liste_Generique_CRM(_dtlRefcli, pNomTableCrm) Then
            _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
            vl_Temoin = False
            GoTo Sortie

        End If

        _dtgRefcli = _dtlRefcli.Clone()
        m_oReflexDbServeur.Init_Adapter_Generique_CRM(_dtgRefcli, pNomTableCrm)

        If Not m_oReflexDbServeur.Fill_Liste_Generique_CRM(_dtgRefcli, pNomTableCrm) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            vl_Temoin = False
            GoTo Sortie

        End If

        If Not MAJ_TableCRM(_dtlRefcli, _dtgRefcli) Then
            vl_Temoin = False
            GoTo Sortie
        End If
        m_oReflexDbServeur.Update_Liste_Generique_CRM(_dtgRefcli, pNomTableCrm)

        'Journalisation des lignes envoyées
        vl_eTable = m_oReflexDbClientLocale.Schema.Get_eSchemaTable(pNomTableCrm)
        If m_oReflexDbClientLocale.Schema.Get_eTypeCleTable(vl_eTable) = eTypeCle.Compteur Then
            For Each vl_Row As DataRow In _dtgRefcli.Tables(0).Rows
                If Not Journalise_Ligne(CShort(vl_eTable), CInt(vl_Row(0)), 251, m_oReflexDbServeur.Id_Session, 0) Then
                    vl_Temoin = False
                    GoTo Sortie
                End If
            Next
        End If

        _dtlRefcli.Dispose()
        _dtgRefcli.Dispose()

        vl_Temoin = True

        '***************************** Traitement d'erreur  ********************************
Sortie:
        Return vl_Temoin
    End Function


    Private Function Copy_DataTableFromCRM_ToClient(ByVal pNomTableCrm As String) As Boolean
        '---------------------------------------------------------------------------------------------
        'Objet : Intégration des données d'une table CRM : 
        '---------------------------------------------------------------------------------------------
        Dim vl_Temoin As Boolean
        Dim vl_eTable As eSchemaTable
        Dim vl_Table As claSchemaTable

        vl_eTable = m_oReflexDbClientLocale.Schema.Get_eSchemaTable(pNomTableCrm)
        vl_Table = m_oReflexDbClientLocale.Schema.Tables(vl_eTable)

        'Récupération des infos contenu dans la table CRM qui arrive en Reflex Client
        _dtgRefcli = New DataSet
        m_oDataSynchroCRM.Serveur.Init_Adapter_Generique_Srv_vers_Client(_dtgRefcli, vl_Table, m_oReflexDbClientLocale.Id_Base, m_oReflexDbClientLocale.Id_Env_Unique)

        If Not m_oDataSynchroCRM.Serveur.Fill_Liste_Generique(_dtgRefcli) Then
            _ErrorMsg = m_oDataSynchroCRM.Serveur.ErrorMsg
            vl_Temoin = False
            GoTo Sortie

        End If

        _dtlRefcli = _dtgRefcli.Clone()
        m_oReflexDbClientLocale.Init_Adapter_Generique_CRM(_dtlRefcli, pNomTableCrm)

        If Not MAJ_TableCRM(_dtgRefcli, _dtlRefcli) Then
            vl_Temoin = False
            GoTo Sortie
        End If
        m_oReflexDbClientLocale.Update_Liste_Generique_CRM(_dtlRefcli, pNomTableCrm)

        _dtlRefcli.Dispose()
        _dtgRefcli.Dispose()

        vl_Temoin = True

        '***************************** Traitement d'erreur  ********************************
Sortie:
        Return vl_Temoin
    End Function

End Class
