Imports System.Xml
Imports System.Windows.Forms
Imports ReflexClient.DataLayer
Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
    ''' <summary>
    ''' When True, Archiver writes the motive and the report to the trace after a repair pass,
    ''' whether the pass failed or succeeded.
    ''' </summary>
    Private _AvecArchive As Boolean
    ''' <summary>
    ''' Set to True by Valider_Reparation just before it calls Traiter_Reparation.
    ''' </summary>
    Private Traiter_Que_Phase1 As Boolean
    ''' <summary>
    ''' False in consultation mode: differences are only reported, no backup is made and no client
    ''' row is changed.
    ''' </summary>
    Private _AvecMiseAJour As Boolean
    ''' <summary>
    ''' Printed as the Insert count in the repair summary.
    ''' </summary>
    Private _Test_CountInsert As Integer
    ''' <summary>
    ''' Number of client rows that Traiter_Reparation left in the Modified state; it is printed as
    ''' the Merge count.
    ''' </summary>
    Private _Test_CountMerge As Integer
    ''' <summary>
    ''' Set by Valider_Reparation at each stage and read by Archiver.
    ''' </summary>
    Private _Motif As String

    ''' <summary>
    ''' Copies the single row of a table of oDsBase into the matching, still empty table of
    ''' oDsArchive; without TableName, the first table of each is used. Each check sets _ErrorMsg
    ''' and leaves through Exit Do, so the Do...Loop runs once as a block with early exits.
    ''' </summary>
    Private Function Backup_XMLBase(ByVal oDsBase As DataSet, oDsArchive As DataSet, Optional TableName As String = "") As Boolean
        Dim oTableBase As DataTable
        Dim oTableArchive As DataTable

        Do
            If oDsBase Is Nothing Then
                _ErrorMsg = "Backup_XMLBase: Argument null: oDsBase"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If
            If oDsArchive Is Nothing Then
                _ErrorMsg = "Backup_XMLBase: Argument null: oDsArchive"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If
            If oDsBase.Tables.Count = 0 Then
                _ErrorMsg = "Backup_XMLBase: No tables in oDsBase"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If
            If oDsArchive.Tables.Count = 0 Then
                _ErrorMsg = "Backup_XMLBase: No tables in oDsArchive"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If

            If String.IsNullOrWhiteSpace(TableName) Then
                oTableBase = oDsBase.Tables(0)
                oTableArchive = oDsArchive.Tables(0)
            Else
                If (oDsBase.Tables.Contains(TableName) = False) Then
                    _ErrorMsg = "Backup_XMLBase. Unknown table '" & TableName & "' in oDsBase"
                    Backup_XMLBase = False
                    If Backup_XMLBase = False Then Exit Do
                Else
                    If oDsArchive.Tables.Contains(TableName) = False Then
                        _ErrorMsg = "Backup_XMLBase. Unknown table '" & TableName & "' in oDsArchive"
                        Backup_XMLBase = False
                        If Backup_XMLBase = False Then Exit Do
                    Else
                        oTableBase = oDsBase.Tables(TableName)
                        oTableArchive = oDsArchive.Tables(TableName)
                    End If
                End If
            End If

            ' Exactly one source row and zero archive rows are required; two source rows or a
            ' non-empty archive both return False.
            If oTableBase.Rows.Count <> 1 Then
                _ErrorMsg = "Backup_XMLBase: No row to backup"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If
            If oTableArchive.Rows.Count <> 0 Then
                _ErrorMsg = "Backup_XMLBase: We find row to backup"
                Backup_XMLBase = False
                If Backup_XMLBase = False Then Exit Do
            End If

            Dim oRowBase As DataRow = oTableBase.Rows(0)

            ' AcceptChanges commits any pending edit on the source row and makes it Unchanged.
            ' ImportRow keeps that state, and SetAdded, which only accepts an Unchanged row, then
            ' marks the copy as a row to insert.
            oRowBase.AcceptChanges()
            oTableArchive.ImportRow(oRowBase)
            oTableArchive.Rows(0).SetAdded()

            'Bon c'est chaud mais tout est finalement OK !
            Backup_XMLBase = True
            Exit Do
        Loop
    End Function

    ''' <summary>
    ''' p_avec_mise_a_jour: Faux si on est en Consultation
    ''' </summary>
    Public Function Reparation_base_Cliente(ByVal p_avec_mise_a_jour As Boolean) As Boolean
        ' Runs the init and the connection check, then repairs only while holding the server
        ' synchronisation lock, which is released right after. A refused lock counts as one error.
        AddMsg("Reparation d'une base client")
        m_CompteRendu_Session = ""
        _AvecMiseAJour = p_avec_mise_a_jour
        Do
            ' A failed init or a disabled connection returns False before any lock is taken.
            If Pb_init("") = False Then Reparation_base_Cliente = False : Exit Do
            If Me.Is_Connexion_SynchroCRM_Enabled() = False Then Reparation_base_Cliente = False : Exit Do

            'Verrou Synchronisation
            If Poser_Lock_Synchronisation() Then
                Valider_Reparation()
                Supprimer_Lock_Synchronisation()
            Else
                Nb_Erreurs += 1
            End If

            'Avertir l'utilisateur
            If _AvecMiseAJour Then
                ' The message shown is chosen by the update mode, not by whether errors were
                ' found.
                ChangeActionCodeProgress(Loc.GetText(Asy.IdRes, "La réparation de la base a eu lieu",
                                            "The database repair occurs"))
            Else
                ChangeActionCodeProgress(Loc.GetText(Asy.IdRes, "Aucune erreur détectée => Pas de réparation",
                                        "No error detected => No repair"))

            End If

            ' Nb_Erreurs is not reset in this method, so errors counted earlier also make it
            ' return False.
            Reparation_base_Cliente = (Nb_Erreurs = 0)
            Exit Do
        Loop
    End Function


    ''' <summary>
    ''' Checks the base pairing, reopens the local connection, counts contact rows, then backs up
    ''' and repairs, adding to m_CompteRendu_Session at each step. Every failure adds one error and
    ''' leaves through Exit Do.
    ''' </summary>
    Private Function Valider_Reparation() As Boolean
        Dim dt0 As Date = Now
        Do
            If Verifier_Cohérence_Base_En_Cours() = False Then
                Nb_Erreurs += 1
                m_CompteRendu_Session = _ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            'Fermer la base
            If Fermer_Base() = False Then
                Nb_Erreurs += 1
                m_CompteRendu_Session = _ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            Dim oDb As New claDataGenerique(0, m_oReflexDbClientLocale)
            ' A failed count reports an open error, so this also checks that the reopened local
            ' base can be read.
            If oDb.Count_NbEnr_Table("contact") = False Then
                Nb_Erreurs += 1
                m_CompteRendu_Session = "Open Base error: " & oDb.ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            ' Any contact row adds the corruption text to the report. In update mode this also
            ' stops the pass with an error; in consultation mode the pass continues.
            If oDb.Result_Count > 0 Then
                m_CompteRendu_Session &= Loc.GetText(Asy.IdRes, "La base de données MySQL est corrompue",
                                                 "The MySQL database is corrupted")

                If _AvecMiseAJour Then
                    Nb_Erreurs += 1
                    Valider_Reparation = False
                    If Valider_Reparation = False Then Exit Do
                End If
            End If

            _Motif = "Réparation base cliente"

            'Backup la DB SQL en Xml
            If _AvecMiseAJour Then
                ' The backup runs before any change and only in update mode; a failed backup stops
                ' the pass before Traiter_Reparation.
                riseProgress(20,
                                  Loc.GetText(Asy.IdRes, "Back up de la base client",
                                  "Back up the client base"))
                If Backup_BaseCliente_To_XML() = False Then
                    Nb_Erreurs += 1
                    m_CompteRendu_Session &= Loc.GetText(Asy.IdRes, "Erreur lors du back up de la base client",
                                                     "Error while backing up the client base")
                    m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg

                    Valider_Reparation = False
                    If Valider_Reparation = False Then Exit Do
                End If
            End If

            Traiter_Que_Phase1 = True

            If Traiter_Reparation() = False Then
                Nb_Erreurs += 1
                m_CompteRendu_Session &= Loc.GetText(Asy.IdRes, "Erreur lors de la réparation de la base client",
                                                 "Error while repairing the client base")
                m_CompteRendu_Session &= Environment.NewLine & _ErrorMsg
                _Motif = "Réparation base cliente: échec"
                ' On failure the motive is changed before archiving, so the trace records which
                ' outcome it describes.
                If _AvecArchive Then
                    Archiver()
                End If

                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            _Motif = "Réparation base cliente: succès"
            If _AvecArchive Then
                Archiver()
            End If

            ' For example, a run of 1 h 2 min 5 s adds "Total 1 / 2 / 5". Days are not shown,
            ' since TimeSpan.Hours stays below 24.
            Dim dt As TimeSpan = Now.Subtract(dt0)
            m_CompteRendu_Session &= Environment.NewLine & Environment.NewLine & String.Format("Total {0} / {1} / {2}",
                            dt.Hours, dt.Minutes, dt.Seconds)
            m_CompteRendu_Session &= Environment.NewLine & String.Format("Insert: {0}", _Test_CountInsert)
            m_CompteRendu_Session &= Environment.NewLine & String.Format("Merge: {0}", _Test_CountMerge)

            Valider_Reparation = True
            Exit Do
        Loop
    End Function

    ' La connexion à la base du poste est refermée puis rouverte avant la relecture des données
    Private Function Fermer_Base() As Boolean
        ' Closes and then reopens the connection; returns True only when Open succeeds, otherwise
        ' the connection's message goes to _ErrorMsg.
        m_oReflexDbClientLocale.Connection.Close()
        If m_oReflexDbClientLocale.Connection.Open() Then Return True
        _ErrorMsg = m_oReflexDbClientLocale.Connection.ErrorMsg
        Return False
    End Function

    ' Sauvegarde XML des tables de la base du poste (dossier des données de l'application)
    Private Function Backup_BaseCliente_To_XML() As Boolean
        ' Tables are taken from m_Tables at indexes 1 to m_NbTables. The first fill error stops
        ' the loop, so later tables are not dumped.
        For i As Integer = 1 To m_NbTables
            Dim l_ds As New DataSet(m_Tables(i))
            m_oReflexDbClientLocale.Init_Adapter_Generique_CRM(l_ds, m_Tables(i))
            If m_oReflexDbClientLocale.Fill_Liste_Generique_CRM(l_ds, m_Tables(i)) = False Then
                _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
                Return False
            End If
            ' Each dump is named after the client base and the table; for example, base "B" and
            ' table "contact" give "B_contact".
            f_Dump_Dataset(l_ds, m_oReflexDbClientLocale.NomBaseClient & "_" & m_Tables(i))
        Next
        Return True
    End Function

    ' Compare, table par table, les données du poste à celles du serveur (sommes de contrôle) ; en
    ' réparation, les lignes du poste qui diffèrent prennent les valeurs du serveur, les lignes
    ' absentes du poste ne sont pas ajoutées
    Private Function Traiter_Reparation() As Boolean
        ' The client and server checksums are computed with identical arguments, so both sides are
        ' measured over the same scope.
        Dim l_Env As Short = m_oReflexDbClientLocale.Id_Env_Unique
        For Each l_Table As Common.claSchemaTable In m_oReflexDbClientLocale.Schema.Tables.Values
            With m_oDataSynchroCRM
                If .Client.Calculer_CheckSum_Integrite(l_Table.Id_SchemaTable, -1, l_Env) = False Then
                    _ErrorMsg = .Client.ErrorMsg
                    Return False
                End If
                If .Serveur.Calculer_CheckSum_Integrite(l_Table.Id_SchemaTable, -1, l_Env) = False Then
                    _ErrorMsg = .Serveur.ErrorMsg
                    Return False
                End If
                ' An equal row count and two equal sums mean the table is treated as identical and
                ' skipped.
                If .Client.Integrite_Count = .Serveur.Integrite_Count AndAlso .Client.Integrite_Sum_1 = .Serveur.Integrite_Sum_1 _
                   AndAlso .Client.Integrite_Sum_2 = .Serveur.Integrite_Sum_2 Then Continue For
                m_Flag_Generer_Fichier_Log = True
                ' For example, a table named contact with 10 local rows and 12 server rows adds
                ' "contact : 10 ligne(s) sur le poste, 12 sur le serveur".
                m_CompteRendu_Session &= Environment.NewLine & String.Format("{0} : {1} ligne(s) sur le poste, {2} sur le serveur", l_Table.Nom_Table, .Client.Integrite_Count, .Serveur.Integrite_Count)
                ' In consultation mode the work on a table stops once its difference is reported.
                If Not _AvecMiseAJour Then Continue For

                Dim l_dsServeur As New DataSet, l_dsClient As New DataSet
                .Serveur.Init_Adapter_Generique_Srv_vers_Client(l_dsServeur, l_Table, CShort(m_oReflexDbClientLocale.Id_Base), l_Env)
                If .Serveur.Fill_Liste_Generique(l_dsServeur) = False Then
                    _ErrorMsg = .Serveur.ErrorMsg
                    Return False
                End If
                Dim l_tServeur As DataTable = l_dsServeur.Tables(l_Table.Nom_Table)
                ' All server columns except the key are copied, and the client is loaded with the
                ' same column list so the names line up.
                Dim l_Colonnes As String() = (From c As DataColumn In l_tServeur.Columns Where c.ColumnName <> l_Table.Col_Cle Select c.ColumnName).ToArray()
                If .Client.Init_Adapter_Generique_Reparation_Client(l_dsClient, l_Table, -1, l_Env, l_Colonnes, True) = False _
                   OrElse .Client.Fill_Liste_Generique(l_dsClient) = False Then
                    _ErrorMsg = .Client.ErrorMsg
                    Return False
                End If
                For Each l_Ligne As DataRow In l_dsClient.Tables(l_Table.Nom_Table).Rows
                    ' The key value goes into the filter unquoted, so it must be a value written
                    ' without quotes, such as a number. A client row with no server match is left
                    ' as it is, and server rows missing on the client are never added.
                    Dim l_Serveur As DataRow() = l_tServeur.Select(String.Format("[{0}] = {1}", l_Table.Col_Cle, l_Ligne(l_Table.Col_Cle)))
                    If l_Serveur.Length = 0 Then Continue For
                    For Each l_Colonne As String In l_Colonnes
                        ' Object.Equals treats two DBNull values as equal, so only values that
                        ' really differ are assigned.
                        If Not Equals(l_Ligne(l_Colonne), l_Serveur(0)(l_Colonne)) Then l_Ligne(l_Colonne) = l_Serveur(0)(l_Colonne)
                    Next
                    If l_Ligne.RowState = DataRowState.Modified Then _Test_CountMerge += 1
                Next
                ' Saves one table at a time, so a failure returns False with the earlier tables
                ' already saved.
                If .Client.Update_Liste_Generique(l_dsClient, l_Table.Nom_Table) = False Then
                    _ErrorMsg = .Client.ErrorMsg
                    Return False
                End If
            End With
        Next
        Return True
    End Function

    ' Motif et compte rendu de la réparation gardés dans la trace de l'application
    Private Sub Archiver()
        ' Writes a level 0 trace entry with the motive on its first line, followed by the report.
        _oBag.AddTrace(_Motif & Environment.NewLine & m_CompteRendu_Session, 0)
    End Sub

End Class
