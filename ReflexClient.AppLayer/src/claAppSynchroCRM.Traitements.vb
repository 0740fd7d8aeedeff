Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ''' <summary>
    ''' When True, ExecuteTraitementBC_RJ_DEBUG records a failing local command through AddMsgError
    ''' and goes on replaying the remaining rows instead of stopping at the first error.
    ''' </summary>
    Private _dbg_synchro_procedente As Boolean
    ''' <summary>
    ''' One sequence is shared by the DOC_ codes of f_Traitement_Get_Code_Traitement and the BC_
    ''' codes of Traitement_Ajouter_Manuel, so the two kinds never reuse a number within one
    ''' instance.
    ''' </summary>
    Private _compteur_traitement_nomme As Integer

    Public Function Traitement_Ajouter_RAZ_Meta_Champ(p_id_table As Integer, p_num_bloc_centaine As Integer, p_colonne_valeur As String) As Boolean
        Dim metaconfig As New claDataMetaConfig(_Id_env, m_oReflexDbClientLocale)
        ' The name encodes all three arguments: table 12, block 3 and column "val" give
        ' "RAZ_META_12_3_val". Traitement_Ajouter upserts by code, so repeating the same arguments
        ' replaces the stored SQL instead of adding a second row.
        Dim l_nom_traitement As String = "RAZ_META_" & CStr(p_id_table) & "_" & CStr(p_num_bloc_centaine) & "_" & p_colonne_valeur
        Dim l_requete_sql As String = metaconfig.Get_Requete_RAZ_Meta_Champ(p_id_table, p_num_bloc_centaine, p_colonne_valeur)
        Return Traitement_Ajouter(l_nom_traitement, l_requete_sql)
    End Function
    Public Function f_Traitement_Get_Code_Traitement(p_nom_table_reference As String) As String
        ' The counter is incremented before use, so the first code of an instance carries 001.
        ' PadLeft only widens the number, so the 1000th call yields four digits.
        _compteur_traitement_nomme += 1
        ' For example, session 42, the third counted call and reference "soc" give
        ' "DOC_42_003_soc". ExecuterREPERTOIRE_RUN later targets every code with the prefix
        ' "DOC_<session>_".
        Return "DOC_" & CStr(m_oReflexDbServeur.Id_Session) & "_" & _compteur_traitement_nomme.ToString.PadLeft(3, "0"c) & "_" & p_nom_table_reference
    End Function
    Public Function Traitement_Modifier_Manuel(p_code_traitement As String, p_requete_sql As String) As Boolean
        Dim l_BC_manuel As Boolean
        ' Only codes created by Traitement_Ajouter_Manuel carry the BC_ prefix, so any other
        ' treatment is refused and the caller reads the reason from _ErrorMsg.
        If p_code_traitement.StartsWith("BC_") Then
            l_BC_manuel = True
        Else
            l_BC_manuel = False
        End If
        If l_BC_manuel = False Then
            _ErrorMsg = "La modification de ce traitement n'est pas autorisée : " & p_code_traitement
            Return False
        End If
        ' The write goes through the upsert, so an unknown BC_ code is created rather than
        ' rejected, and the row is moved to the current session.
        Return Traitement_Ajouter(p_code_traitement, p_requete_sql)
    End Function
    Public Function Traitement_Supprimer_Manuel(p_code_traitement As String) As Boolean
        Dim l_BC_manuel As Boolean
        ' Deletion is limited to codes with the RJ_ prefix. Anything else sets _ErrorMsg and
        ' returns False before the server is touched.
        If p_code_traitement.StartsWith("RJ_") Then
            l_BC_manuel = True
        Else
            l_BC_manuel = False
        End If
        If l_BC_manuel = False Then
            _ErrorMsg = "Le rejeu de ce traitement n'est pas autorisé : " & p_code_traitement
            Return False
        End If

        ' Success on the server leaves _ErrorMsg unchanged. On failure the server's own message is
        ' copied so the caller sees its cause.
        If m_oReflexDbServeur.Delete_Traitement(p_code_traitement) Then
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Return True
    End Function
    Public Function Traitement_Ajouter_Action_RAZ_Env(p_Id_Env As Byte) As Boolean

        Dim l_code_traitement As String = ""
        ' Environment 3 gives "RAZ_3", and the row is stored with an empty query.
        l_code_traitement = "RAZ_" & CStr(p_Id_Env)

        Return Traitement_Ajouter(l_code_traitement, "")
    End Function
    ' Traitement saisi par l'administrateur : code BC_, seul modifiable ensuite (Traitement_Modifier_Manuel)
    Public Function Traitement_Ajouter_Manuel(p_requete_sql As String) As Boolean
        ' This shares the counter with f_Traitement_Get_Code_Traitement: in session 42, after two
        ' DOC_ codes, the next call yields "BC_42_003".
        _compteur_traitement_nomme += 1
        Return Traitement_Ajouter("BC_" & CStr(m_oReflexDbServeur.Id_Session) & "_" & _compteur_traitement_nomme.ToString.PadLeft(3, "0"c), p_requete_sql)
    End Function
    Private Function Traitement_Ajouter(p_code_traitement As String, p_requete_sql As String) As Boolean

        Dim l_nouveau As Boolean
        Dim l_dsTraitement As New dsTraitement0

        ' Any existing row for this code is read first. A failed read aborts with the server
        ' message, and nothing is written.
        If m_oReflexDbServeur.Fill_Detail_Traitement(l_dsTraitement, p_code_traitement) Then
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If
        ' Zero rows means the code is unknown and a row must be created. Otherwise the first
        ' returned row is reused as the single row for this code.
        If l_dsTraitement.crmx_traitement.Rows.Count = 0 Then
            l_nouveau = True
        Else
            l_nouveau = False
        End If

        Dim Row As dsTraitement0.crmx_traitementRow
        If l_nouveau Then
            Row = l_dsTraitement.crmx_traitement.Newcrmx_traitementRow
            Row.code_traitement = p_code_traitement
            Row.id_session = m_oReflexDbServeur.Id_Session
            Row.requete_sql = p_requete_sql
            l_dsTraitement.crmx_traitement.Addcrmx_traitementRow(Row)
        Else
            Row = CType(l_dsTraitement.crmx_traitement.Rows(0), dsTraitement0.crmx_traitementRow)
            ' Reassigning the session on update moves an existing treatment into the current
            ' session, which is the list ExecuteTraitementBC_RJ reads.
            Row.id_session = m_oReflexDbServeur.Id_Session
            Row.requete_sql = p_requete_sql
        End If

        ' One update call saves either the added row or the modified one, and its failure is
        ' reported through _ErrorMsg.
        If m_oReflexDbServeur.Update_Detail_Traitement(l_dsTraitement) Then
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Return True
    End Function
    Private Function ExecuteTraitementBC_RJ() As Boolean
        Dim l_dsTraitement As New dsTraitement0
        ' Only rows of the current session are replayed. A failed listing returns False before any
        ' command runs.
        If m_oReflexDbServeur.Fill_Liste_Traitement_1_Session(l_dsTraitement, m_oReflexDbServeur.Id_Session) Then
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Dim Row As dsTraitement0.crmx_traitementRow
        For Each Row In l_dsTraitement.crmx_traitement.Rows
            ' RJ_ rows are not SQL to execute but a cleanup request handled by ExecuterDOC_RUN. A
            ' False from it ends the loop.
            If Row.code_traitement.StartsWith("RJ_") Then
                If ExecuterDOC_RUN(Row.code_traitement) Then
                Else
                    Return False
                End If
            Else
                Try
                    ' The server runs the command before the local database does, so if the local
                    ' call then fails, the server has already applied it. The error message comes
                    ' from the database object's ErrorMsg, not from the caught exception.
                    m_oReflexDbServeur.Executer_Commande(Row.requete_sql)
                Catch ex As Exception
                    _ErrorMsg = m_oReflexDbServeur.ErrorMsg
                    Return False
                End Try
                Try
                    m_oReflexDbClientLocale.Executer_Commande(Row.requete_sql)
                Catch ex As Exception
                    _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
                    Return False
                End Try
            End If
        Next
        Return True
    End Function
    Private Function ExecuteTraitementBC_RJ_DEBUG() As Boolean
        ' Unlike ExecuteTraitementBC_RJ, this variant reads every treatment between the previous
        ' and current sessions and runs non-RJ_ commands on the local database only.
        riseProgress(49, Loc.GetText(Asy.IdRes, "Rejeu_en_cours", "Re-jeu en cours", New String() {}))

        Dim l_dsTraitement As New dsTraitement0
        If m_oReflexDbServeur.Fill_Liste_Traitement_entre_2_Sessions(l_dsTraitement, m_oReflexDbServeur.Id_Session_Precedente, m_oReflexDbServeur.Id_Session) Then
        Else
            _ErrorMsg = m_oReflexDbServeur.ErrorMsg
            Return False
        End If

        Dim Row As dsTraitement0.crmx_traitementRow
        For Each Row In l_dsTraitement.crmx_traitement.Rows
            If Row.code_traitement.StartsWith("RJ_") Then
                If ExecuterDOC_RUN(Row.code_traitement) Then
                Else
                    Return False
                End If
            Else
                Try
                    m_oReflexDbClientLocale.Executer_Commande(Row.requete_sql)
                Catch ex As Exception
                    ' With the debug flag set, the error is queued and the loop continues, so the
                    ' method can return True after failed commands.
                    If _dbg_synchro_procedente Then
                        AddMsgError(m_oReflexDbClientLocale.ErrorMsg)
                    Else
                        _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
                        Return False
                    End If
                End Try
            End If
        Next
        Return True
    End Function
    Private Function ExecuterDOC_RUN(p_code_traitement As String) As Boolean
        Dim l_BC_manuel As Boolean
        ' Any code without the RJ_ prefix is rejected with its own message before the session and
        ' folder work starts.
        If p_code_traitement.StartsWith("RJ_") Then
            l_BC_manuel = True
        Else
            l_BC_manuel = False
        End If
        If l_BC_manuel = False Then
            _ErrorMsg = "L'exécution de ce traitement RJ_ n'est pas autorisée : " & p_code_traitement
            Return False
        End If

        Return ExecuterREPERTOIRE_RUN(p_code_traitement)
    End Function
    Private Function ExecuterREPERTOIRE_RUN(p_code_traitement As String) As Boolean

        ' The session id is the text after the last underscore. "RJ_17" gives position 2 and id
        ' 17, while "RJ_" ends with the underscore and is refused.
        Dim i_posdoc As Integer = p_code_traitement.LastIndexOf("_")
        Dim x_id_session As Integer
        Dim x_code_reference As String

        If p_code_traitement.Length - 1 = i_posdoc Then
            _ErrorMsg = "l'id_session n'est pas dans le bon format " & p_code_traitement
            Return False
        Else
            ' Val reads the leading digits and yields 0 when there are none, so "RJ_x" targets
            ' session 0 rather than failing.
            x_id_session = CInt(Val(p_code_traitement.Substring(i_posdoc + 1)))
        End If

        ' The reference matches the DOC_ codes built by f_Traitement_Get_Code_Traitement for that
        ' session, for example "DOC_17_".
        x_code_reference = "DOC_" & CStr(x_id_session) & "_"

        Dim requete_sql As String = m_oReflexDbServeur.Get_Requete_Traitement_Supprime_Reference_Registre(x_code_reference)

        Try
            ' The delete query is built by the server object but executed on the local database.
            ' Its failure stops the method before any folder is deleted.
            m_oReflexDbClientLocale.Executer_Commande(requete_sql)
        Catch
            _ErrorMsg = m_oReflexDbClientLocale.ErrorMsg
            Return False

        End Try

        Try
            ' The folder sits under My Documents in a fixed subfolder, with a localized name
            ' followed by the local base name.
            Dim x_param_rep_client_local As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\CALTANIA\" & Loc.GetText(Asy.IdRes, "Synchro_client", "Synchro_client", New String() {})

            x_param_rep_client_local = x_param_rep_client_local & "_" & m_oReflexDbClientLocale.NomBaseClient
            ' Session 1 uses the folder without a suffix, while session 17 on base "B" gives
            ' "<name>_B_17".
            If x_id_session > 1 Then
                x_param_rep_client_local = x_param_rep_client_local & "_" & CStr(x_id_session)
            End If

            ' Any error while building the path or deleting the folder is caught and ignored, so
            ' once the local query has succeeded the method returns True.
            If My.Computer.FileSystem.DirectoryExists(x_param_rep_client_local) Then
                My.Computer.FileSystem.DeleteDirectory(x_param_rep_client_local, FileIO.DeleteDirectoryOption.DeleteAllContents)

            End If
        Catch
        End Try
        Return True
    End Function

End Class
