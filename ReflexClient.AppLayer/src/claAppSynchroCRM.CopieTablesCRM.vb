Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.GestionReflex
Imports ReflexClient.Res
Imports ReflexClient.RootLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    '-------------------------------

    '---------------------------
    'Gestion liste des tables
    '---------------------------
    'Données
    Private _dtlRefcli As DataSet
    ''' <summary>
    ''' Both datasets are shared by the per-table copy methods. Each call replaces them and disposes
    ''' them only on success.
    ''' </summary>
    Private _dtgRefcli As DataSet

    ''' <summary>
    ''' Empties the server tables, then the local ones, then each listed server table from index
    ''' m_NbTables down to 1, which is the reverse of the order the copy methods use. The first
    ''' failure copies that base's ErrorMsg and returns False, and the tables after it are left
    ''' untouched.
    ''' </summary>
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

        ' Progress rises as the index falls. For example, with m_NbTables = 5, vl_i = 5 gives 9
        ' and vl_i = 1 gives 13.
        For vl_i = m_NbTables To 1 Step -1
            riseProgress(9 + m_NbTables - vl_i, vl_ServLib & m_Tables(vl_i))
            ' When _Flag_Ignorer_Commune_FR is set, a matching entry is skipped without ending the
            ' loop.
            If _Flag_Ignorer_Commune_FR Then
                If m_Tables(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not m_oReflexDbServeur.Delete_Total_Table(m_Tables(vl_i)) Then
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


    ''' <summary>
    ''' Same reverse-order purge as Purge_Srv_Table_CRM, but on the local client base only. Progress
    ''' starts one step higher, for example at 10 to 14 for five tables.
    ''' </summary>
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

        For vl_i = m_NbTables To 1 Step -1
            riseProgress(10 + m_NbTables - vl_i, vl_ServLib & m_Tables(vl_i))
            If _Flag_Ignorer_Commune_FR Then
                If m_Tables(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not m_oReflexDbClientLocale.Delete_Total_Table(m_Tables(vl_i)) Then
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


    ''' <summary>
    ''' Pushes each listed table, in ascending index order, from the client to the server through
    ''' Copy_DataTableFromClient_ToCRM. It stops at the first table that fails, and _ErrorMsg is
    ''' left as that call set it.
    ''' </summary>
    Private Function Copy_TableFromClient_ToCRM() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Copie des tables de la base client vers le CRM :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_Lib As String

        vl_Lib = Loc.GetText(Asy.IdRes, "", "") & ""

        For vl_i = 1 To m_NbTables
            ' Progress is 50 plus the index. It is not capped, so a list of more than 50 tables
            ' goes past 100.
            riseProgress(50 + vl_i, vl_Lib & m_Tables(vl_i))
            If _Flag_Ignorer_Commune_FR Then
                If m_Tables(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not Copy_DataTableFromClient_ToCRM(m_Tables(vl_i)) Then
                vb_Temoin = False
                GoTo Sortie
            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

Sortie:
        Return vb_Temoin
    End Function


    ''' <summary>
    ''' Pulls each listed table, in ascending order, from the server into the client base, and stops
    ''' at the first failure.
    ''' </summary>
    Private Function Copy_TableFromCRM_ToClient() As Boolean
        '------------------------------------------------------------------------------
        'Objet : Copie des tables du CRM vers la base client :
        '------------------------------------------------------------------------------
        Dim vb_Temoin As Boolean

        Dim vl_i As Short

        Dim vl_Lib As String

        vl_Lib = Loc.GetText(Asy.IdRes, "", "") & ""

        For vl_i = 1 To m_NbTables
            ' Progress is capped: indexes 1 to 39 give 51 to 89, and index 40 and above all show
            ' 90.
            riseProgress(CInt(IIf(vl_i < 40, 50 + vl_i, 90)), vl_Lib & m_Tables(vl_i))
            If _Flag_Ignorer_Commune_FR Then
                If m_Tables(vl_i) = "" Then GoTo Boucle_Suivante
            End If
            If Not Copy_DataTableFromCRM_ToClient(m_Tables(vl_i)) Then
                vb_Temoin = False
                GoTo Sortie
            End If

Boucle_Suivante:
        Next

        vb_Temoin = True

Sortie:
        Return vb_Temoin
    End Function


    ''' <summary>
    ''' Reads the whole local table and then the server table into a dataset with the same schema.
    ''' It reconciles the server copy to match the local one, writes it back and logs a reference
    ''' for each row. The local side is read first because its schema, through Clone, shapes the
    ''' server dataset.
    ''' </summary>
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

        ' Clone copies the schema only, with no rows, so the server fill starts empty and
        ' Rows.Find in MAJ_TableCRM can use the same key.
        _dtgRefcli = _dtlRefcli.Clone()
        m_oReflexDbServeur.Init_Adapter_Generique_CRM(_dtgRefcli, pNomTableCrm)

        If Not m_oReflexDbServeur.Fill_Liste_Generique_CRM(_dtgRefcli, pNomTableCrm) Then
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            vl_Temoin = False
            GoTo Sortie

        End If

        ' Here the local data is the input, so rows missing from the local base are marked for
        ' deletion on the server.
        If Not MAJ_TableCRM(_dtlRefcli, _dtgRefcli) Then
            vl_Temoin = False
            GoTo Sortie
        End If
        ' The Boolean that this update returns is not checked here.
        m_oReflexDbServeur.Update_Liste_Generique_CRM(_dtgRefcli, pNomTableCrm)

        'Journalisation des lignes envoyées
        vl_eTable = m_oReflexDbClientLocale.Schema.Get_eSchemaTable(pNomTableCrm)
        ' Only counter-keyed tables log references. Each row's first column is read as its id and
        ' recorded under column 251 for the current server session.
        If m_oReflexDbClientLocale.Schema.Get_eTypeCleTable(vl_eTable) = eTypeCle.Compteur Then
            For Each vl_Row As DataRow In _dtgRefcli.Tables(0).Rows
                If Not bSynchronize_One_Document_Reference_SensGCV_CRM(CShort(vl_eTable), CInt(vl_Row(0)), 251, m_oReflexDbServeur.Id_Session, 0) Then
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


    ''' <summary>
    ''' Mirror of Copy_DataTableFromClient_ToCRM. The server rows are read through an adapter built
    ''' from the schema table and the local base and environment ids. The local table is then
    ''' brought in line with them and saved.
    ''' </summary>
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

        ' Here the server dataset shapes the local one, so the server's columns and key decide
        ' what is compared.
        _dtlRefcli = _dtgRefcli.Clone()
        m_oReflexDbClientLocale.Init_Adapter_Generique_CRM(_dtlRefcli, pNomTableCrm)

        If Not m_oReflexDbClientLocale.Fill_Liste_Generique_CRM(_dtlRefcli, pNomTableCrm) Then
            _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
            vl_Temoin = False
            GoTo Sortie
        End If

        ' The server rows are the input here, so local rows missing on the server are deleted
        ' locally.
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

    ' La table de sortie est mise au niveau de la table d'entrée, ligne par ligne (clé en première
    ' colonne) : lignes ajoutées, colonnes qui diffèrent recopiées, lignes absentes de l'entrée supprimées
    Private Function MAJ_TableCRM(ByVal dsEntree As DataSet, ByVal dsSortie As DataSet) As Boolean

        ' Each check returns False with its own message, so a caller can tell which dataset was
        ' missing or had no table.
        If dsEntree Is Nothing Then _ErrorMsg = "ds_synchro_entree doit exister.. (fonction : MAJ_TableCRM)" : Return False
        Dim tableEntree As DataTable
        Dim ligneEntree As DataRow
        Dim tableSortie As DataTable
        Dim ligneSortie As DataRow

        If dsSortie Is Nothing Then _ErrorMsg = "Erreur sur ds_synchro_sortie : 1" : Return False

        If dsEntree.Tables.Count = 0 Then _ErrorMsg = "ds_synchro_entree mal formé : vide." : Return False
        tableEntree = dsEntree.Tables(0)

        If dsSortie.Tables.Count = 0 Then _ErrorMsg = "Erreur sur ds_synchro_sortie : 2" : Return False
        tableSortie = dsSortie.Tables(0)

        ' Rows.Find needs a primary key on the output table, and the input's first column is used
        ' as the key value.
        For Each ligneEntree In tableEntree.Rows

            ligneSortie = tableSortie.Rows.Find(ligneEntree.Item(0))

            If ligneSortie Is Nothing Then
                ligneSortie = tableSortie.NewRow
                For Each colonne As DataColumn In tableEntree.Columns
                    ligneSortie.Item(colonne.ColumnName) = ligneEntree.Item(colonne.ColumnName)
                Next
                tableSortie.Rows.Add(ligneSortie)
            Else
                ' Values are compared as text after DBNull checks. Null against non-null in either
                ' direction counts as a change, and null against null does not. For example, 1 and
                ' "1" compare equal and are not rewritten.
                Dim modifiee As Boolean
                For Each colonne As DataColumn In tableEntree.Columns
                    modifiee = False
                    If Not IsDBNull(ligneSortie.Item(colonne.ColumnName)) Then
                        If IsDBNull(ligneEntree.Item(colonne.ColumnName)) Then modifiee = True : GoTo ColonneSuivante
                    Else
                        If Not IsDBNull(ligneEntree.Item(colonne.ColumnName)) Then modifiee = True
                        GoTo ColonneSuivante
                    End If
                    If ligneSortie.Item(colonne.ColumnName).ToString <> ligneEntree.Item(colonne.ColumnName).ToString Then modifiee = True
ColonneSuivante:        If modifiee Then ligneSortie.Item(colonne.ColumnName) = ligneEntree.Item(colonne.ColumnName)
                Next
            End If

        Next

        ' On cherche s'il y a des fiches à supprimer
        If tableSortie.Rows.Count <> tableEntree.Rows.Count Then
            For Each ligneSortie In tableSortie.Rows
                ligneEntree = tableEntree.Rows.Find(ligneSortie.Item(0))
                If ligneEntree Is Nothing Then ligneSortie.Delete()
            Next
        End If

        Return True

    End Function

    ' Deuxième passe : les enregistrements modifiés sur le poste (crms_modif) sont recopiés sur le
    ' serveur, notés dans son historique et ses références, puis retirés des modifications en attente
    Private Function Envoyer_Modifications_Client() As Boolean
        For Each l_Table As claSchemaTable In m_oReflexDbClientLocale.Schema.Tables.Values
            Dim l_Modifs As New dsModif0
            If Not m_oDataSynchroCRM.Fill_Liste_Modif(l_Modifs, l_Table.Id_Table) Then
                _ErrorMsg = m_oDataSynchroCRM.ErrorMsg
                Return False
            End If
            ' Tables without pending modifications are skipped before any table data is loaded.
            If l_Modifs.crms_modif.Rows.Count = 0 Then Continue For

            Dim l_dsClient As New DataSet
            m_oReflexDbClientLocale.Init_Adapter_Generique_CRM(l_dsClient, l_Table.Nom_Table)
            If Not m_oReflexDbClientLocale.Fill_Liste_Generique_CRM(l_dsClient, l_Table.Nom_Table) Then
                _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
                Return False
            End If
            Dim l_dsServeur As DataSet = l_dsClient.Clone()
            m_oReflexDbServeur.Init_Adapter_Generique_CRM(l_dsServeur, l_Table.Nom_Table)
            If Not m_oReflexDbServeur.Fill_Liste_Generique_CRM(l_dsServeur, l_Table.Nom_Table) Then
                _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                Return False
            End If

            ' Chaque enregistrement modifié une fois, dans l'ordre des modifications
            Dim l_Cles As New List(Of Integer)
            ' Sorting by id_modif and keeping only the first time each key appears gives distinct
            ' keys in the order of their first change. For example, keys 7, 3, 7 become 7, 3.
            For Each l_Modif As dsModif0.crms_modifRow In l_Modifs.crms_modif.Select("", "id_modif")
                If Not l_Cles.Contains(l_Modif.id_cle_table) Then l_Cles.Add(l_Modif.id_cle_table)
            Next
            For Each l_Cle As Integer In l_Cles
                Copier_Ligne(l_dsClient.Tables(0), l_dsServeur.Tables(0), l_Cle)
            Next
            ' The server table is saved before the references are written, so references are
            ' created only for rows that reached the server.
            If Not m_oReflexDbServeur.Update_Liste_Generique_CRM(l_dsServeur, l_Table.Nom_Table) Then
                _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                Return False
            End If
            For Each l_Cle As Integer In l_Cles
                If Not Write_Change_Client(l_Table.Id_Table, l_Cle) Then Return False
                If Not bSynchronize_One_Document_Reference_SensGCV_CRM(l_Table.Id_Table, l_Cle, 252, m_oReflexDbServeur.Id_Session, 0) Then Return False
                ' m_Nb_Enr_OUT counts distinct keys sent, not raw modification entries.
                m_Nb_Enr_OUT += 1
            Next
            ' A pass over the document header table raises m_Flag_DocHeader_Creation_Client for
            ' later steps.
            If l_Table.Id_SchemaTable = eSchemaTable.crmd_doc_header Then m_Flag_DocHeader_Creation_Client = True

            ' Select() returns a copy of the rows, so deleting each one does not disturb the loop.
            ' The deletions take effect in Update_Liste_Modif.
            For Each l_Modif As DataRow In l_Modifs.crms_modif.Select()
                l_Modif.Delete()
            Next
            If Not m_oDataSynchroCRM.Update_Liste_Modif(l_Modifs) Then
                _ErrorMsg = m_oDataSynchroCRM.ErrorMsg
                Return False
            End If
        Next
        Return True
    End Function

    ' La ligne de clé p_Cle (clé en première colonne) passe de la table source à la table
    ' destination : ajoutée, mise à jour, ou supprimée si elle n'est plus dans la source
    Private Sub Copier_Ligne(ByVal p_Source As DataTable, ByVal p_Destination As DataTable, ByVal p_Cle As Integer)
        Dim l_Source As DataRow = p_Source.Rows.Find(p_Cle)
        Dim l_Destination As DataRow = p_Destination.Rows.Find(p_Cle)
        If l_Source Is Nothing Then
            If l_Destination IsNot Nothing Then l_Destination.Delete()
        ElseIf l_Destination Is Nothing Then
            p_Destination.Rows.Add(l_Source.ItemArray)
        Else
            For Each l_Colonne As DataColumn In p_Source.Columns
                ' Object.Equals compares boxed values by type and value, so unlike MAJ_TableCRM, 1
                ' and "1" count as different. Only columns whose value differs are written, which
                ' limits what the update sends.
                If Not Equals(l_Destination(l_Colonne.ColumnName), l_Source(l_Colonne)) Then l_Destination(l_Colonne.ColumnName) = l_Source(l_Colonne)
            Next
        End If
    End Sub

End Class
