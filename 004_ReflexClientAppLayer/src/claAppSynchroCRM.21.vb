Imports System.Xml
Imports System.Windows.Forms
Imports ReflexClient.DataLayer
Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
    Private _AvecArchive As Boolean
    Private Traiter_Que_Phase1 As Boolean
    Private _AvecMiseAJour As Boolean
    Private _Test_CountInsert As Integer
    Private _Test_CountMerge As Integer
    Private _ErrorCount As Integer
    Private _Motif As String
    Private _MessageArchive As String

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
        Tracer("Reparation d'une base client")
        _MessageArchive = ""
        _AvecMiseAJour = p_avec_mise_a_jour
        Do
            If Controler_Synchronisation("") = False Then Reparation_base_Cliente = False : Exit Do
            If Me.GetUidAspNetUser() = False Then Reparation_base_Cliente = False : Exit Do

            'Verrou Synchronisation
            If Poser_Lock_Synchronisation() Then
                Valider_Reparation()
                Supprimer_Lock_Synchronisation()
            End If

            'Avertir l'utilisateur
            If _AvecMiseAJour Then
                Me.Retour_Message(Loc.GetText(Asy.IdRes, "La réparation de la base a eu lieu",
                                            "The database repair occurs"))
            Else
                Me.Retour_Message(Loc.GetText(Asy.IdRes, "Aucune erreur détectée => Pas de réparation",
                                        "No error detected => No repair"))

            End If

            Reparation_base_Cliente = (_ErrorCount = 0)
            Exit Do
        Loop
    End Function


    Private Function Valider_Reparation() As Boolean
        Dim dt0 As Date = Now
        Do
            If Phase1_Reparation_Traitement() = False Then
                _ErrorCount += 1
                _MessageArchive = _ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            'Fermer la base
            If Fermer_Base() = False Then
                _ErrorCount += 1
                _MessageArchive = _ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            Dim oDb As New claDataGenerique(0, m_oReflexDbClientLocale)
            If oDb.Count_NbEnr_Table("contact") = False Then
                _ErrorCount += 1
                _MessageArchive = "Open Base error: " & oDb.ErrorMsg
                Valider_Reparation = False
                If Valider_Reparation = False Then Exit Do
            End If

            If oDb.Result_Count > 0 Then
                _MessageArchive &= Loc.GetText(Asy.IdRes, "La base de données MySQL est corrompue",
                                                 "The MySQL database is corrupted")

                If _AvecMiseAJour Then
                    _ErrorCount += 1
                    Valider_Reparation = False
                    If Valider_Reparation = False Then Exit Do
                End If
            End If

            _Motif = "Réparation base cliente"

            'Backup la DB SQL en Xml
            If _AvecMiseAJour Then
                Me.Retour_Message(Synchronize_ProgressBar.TYPEWORK.PUT_REFERENTIEL,
                                  Loc.GetText(Asy.IdRes, "Back up de la base client",
                                  "Back up the client base"))
                If Backup_BaseCliente_To_XML() = False Then
                    _ErrorCount += 1
                    _MessageArchive &= Loc.GetText(Asy.IdRes, "Erreur lors du back up de la base client",
                                                     "Error while backing up the client base")
                    _MessageArchive &= Environment.NewLine & _ErrorMsg

                    Valider_Reparation = False
                    If Valider_Reparation = False Then Exit Do
                End If
            End If

            Traiter_Que_Phase1 = True

            If Traiter_Reparation() = False Then
                _ErrorCount += 1
                _MessageArchive &= Loc.GetText(Asy.IdRes, "Erreur lors de la réparation de la base client",
                                                 "Error while repairing the client base")
                _MessageArchive &= Environment.NewLine & _ErrorMsg
                _Motif = "Réparation base cliente: échec"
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

            Dim dt As TimeSpan = Now.Subtract(dt0)
            _MessageArchive &= Environment.NewLine & Environment.NewLine & String.Format("Total {0} / {1} / {2}",
                            dt.Hours, dt.Minutes, dt.Seconds)
            _MessageArchive &= Environment.NewLine & String.Format("Insert: {0}", _Test_CountInsert)
            _MessageArchive &= Environment.NewLine & String.Format("Merge: {0}", _Test_CountMerge)

            Valider_Reparation = True
            Exit Do
        Loop
    End Function

End Class
