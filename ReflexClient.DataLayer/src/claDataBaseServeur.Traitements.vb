Imports ReflexClient.Common
Imports CalreVo.Data
Partial Public Class claDataBaseServeur
    Inherits claDataBaseReflex

#Region "Détail référence"

    ''' <summary>
    ''' Prepares _dataAdapter3 over the Reference table, mapped to the Traitement_0 table name. The
    ''' SELECT reads rows by id. Only date_creation and entite are written on update, while id is
    ''' supplied on insert and keys the WHERE clause of the write commands.
    ''' </summary>
    Private Sub InitTreatmentAdapter()

        _dataAdapter3 = _oDataObjectProvider.NewDataAdapter()

        With _dataAdapter3

            '--- création mapping de table ---
            .AddTableMappings("Traitement_0")

            '--- ordre SELECT ---
            Dim sSQL As String
            sSQL = "SELECT * " _
                & " FROM Reference " _
                & " WHERE id = @id_session"
            .SelectText = sSQL

            '--- paramètre du WHERE ---
            .AddSelectParameter("id_session", "Id", eDataType.Integer, False)

            '--- ordre INSERT, WRITE, DELETE ---
            .AddInsertParameter("id_session", "Id", eDataType.Integer, False)
            .AddWriteParameter("date_creation", "date_creation", eDataType.Date, False)
            .AddWriteParameter("entite", "entite", eDataType.Integer, False)
            .AddWhereParameter("id_session", "Id", eDataType.Integer, False)

            '--- construction des commandes écriture par défaut ---
            .BuildWriteCommands()

        End With


    End Sub

    ''' <summary>
    ''' remplit l'objet dataset
    ''' </summary>
    ''' <param name="ds">le dataset à remplir</param>
    ''' <param name="p_Code_traitement">Le code traitement associé</param>
    ''' <returns>un boolean confirmant le succès de l'opération</returns>
    Public Function Fill_Detail_Traitement(ByVal ds As dsTraitement0, _
                                           ByVal p_code_traitement As String) As Boolean
        With _dataAdapter3
            ' The treatment code is placed in the adapter's select parameters before Fill loads
            ' ds.
            .SelectParameters("@code_traitement") = p_code_traitement
            If Not (.Fill(ds)) Then
                ' On failure the SELECT text is reported with the error, and the function returns
                ' False by default.
                f_Throw_Error(.ErrorMsg, .SelectText, "", "")
                Exit Function
            End If
        End With
        Fill_Detail_Traitement = True
    End Function

    ''' <summary>
    ''' Uses _baseAdapter, the generic adapter that InitializeTables builds over the crmx_reference
    ''' table, so Initialize must already have run. ok is False when any change in ds fails to save.
    ''' </summary>
    Public Function Update_Detail_Reference(ByVal ds As dsReference0) As Boolean

        Dim ok As Boolean

        With _baseAdapter
            ok = .Update(ds)

            If Not ok Then
                f_Throw_Error(.ErrorMsg, "", "", "")
                Exit Function
            End If

            Update_Detail_Reference = True
        End With

    End Function

    ''' <summary>
    ''' Removes every Reference row whose id is below the given session id. For example, 120
    ''' produces "Delete from Reference Where id&lt;120". A session id of 0 skips the delete
    ''' entirely and still returns True.
    ''' </summary>
    Public Function Epure_Reference_Anterieure_a_Session(ByVal p_id_session As Integer) As Boolean

        Dim oCmd As claDataCommand

        If p_id_session <> 0 Then

            '--- initialisation de la commande ---
            oCmd = _oDataObjectProvider.NewDataCommand()

            '--- ordre SQL ---
            oCmd.CommandText = "Delete from Reference " _
                                    & "Where id<" _
                                    & CStr(p_id_session)

            '--- EXECUTION DE LA COMMANDE ---
            If Not oCmd.ExecuteNonQuery() Then
                ' The failing SQL text goes with the error, so the exact cutoff value is visible
                ' in the report.
                f_Throw_Error(oCmd.ErrorMsg, oCmd.CommandText, "claDataBaseReflex.Epure_Reference_Anterieure_a_Session(", "")
                Exit Function
            End If
            oCmd = Nothing
        End If
        Epure_Reference_Anterieure_a_Session = True
    End Function

#End Region

#Region "liste des traitements"

    ''' <summary>
    ''' Prepares _detailAdapter2 to read Traitement_0 rows by code_traitement. BuildWriteCommands is
    ''' not called here, so this adapter is only set up for reading.
    ''' </summary>
    Private Sub InitDetailAdapter()

        _detailAdapter2 = _oDataObjectProvider.NewDataAdapter()

        With _detailAdapter2
            '--- création mapping de table ---
            .AddTableMappings("Reference_0")

            '--- ordre SQL : SELECT ---
            Dim sSQL As String
            sSQL = "SELECT  *" _
                & " FROM Traitement_0 " _
                & " WHERE code_traitement=@code_traitement"
            .SelectText = sSQL

            '--- paramètres WHERE ---
            .AddSelectParameter("code_traitement", "code_traitement", eDataType.String, False)
            .AddSelectParameter("", "", eDataType.Date, False)
            .AddSelectParameter("", "", eDataType.Date, False)

        End With

    End Sub
    ''' <summary>
    ''' efface un traitement
    ''' </summary>
    ''' <param name="p_code_traitement">code du traitement à effacer</param>
    Public Function Delete_Traitement(ByVal p_code_traitement As String) As Boolean

        Dim oCmd As claDataCommand

        ' Resets the shared result state (Raz_Result, _Result_Count, _resultLimit) before the
        ' delete runs.
        ConfigureSession()

        With _oDataObjectProvider
            '--- Initialisation de la commande ---
            oCmd = _oDataObjectProvider.NewDataCommand()

            '--- Ordre SQL ---
            oCmd.CommandText = "DELETE FROM Traitement_0" & _
                                " WHERE code_traitement=" & _
                                .SQLvalue_String(p_code_traitement)

            '--- Exécution de la commande ---
            If Not (oCmd.ExecuteNonQuery()) Then
                f_Throw_Error(oCmd.ErrorMsg, oCmd.CommandText, "", "")
                Exit Function
            End If

            Return True

        End With

    End Function

    ''' <summary>
    ''' Builds a fresh adapter on each call, so the shared adapters prepared in Initialize are left
    ''' untouched. Treatments are reached through detail_session, which links a session id to a
    ''' treatment code.
    ''' </summary>
    Public Function Fill_Liste_Traitement_1_Session(ByVal ds As dsTraitement0, _
                                           ByVal p_id As Integer) As Boolean

        Dim da As claDataAdapter

        '------------------------------------------------
        ' collecte des traitements de la session
        '------------------------------------------------
        With _oDataObjectProvider
            da = .NewDataAdapter
            da.AddTableMappings("Traitement_0")

            With da
                '--- ordre SQL SELECT ---
                Dim sSQL As String
                ' The three-table join keeps only treatments attached to session p_id. For
                ' example, p_id = 7 appends " AND s.id = 7". Rows with an empty code are excluded,
                ' and results are sorted by libelle_reference.
                sSQL = "SELECT t.code_traitement, " _
                        & "t.client_nom, " _
                        & "t.nom_medecin, " _
                        & "t.prenom_medecin, " _
                        & "t.code_medecin, " _
                        & "t.veto, " _
                        & "t.race_maitre, " _
                        & "t.date_naissance_client, " _
                        & "t.libelle_reference," _
                        & "t.date_creation," _
                        & "t.date_commande," _
                        & "t.date_modif" _
                        & " FROM traitement_0 t, detail_session dse, session s" _
                        & " WHERE dse.id_session = s.id AND dse.id_traitement=t.code_traitement " _
                        & " AND t.code_traitement <>''" _
                        & " AND s.id = " & p_id.ToString _
                        & " ORDER BY t.libelle_reference"
                .SelectText = sSQL


                '--- EXECUTION DE LA COMMANDE SELECT ---
                If Not .Fill(ds) Then
                    ' On failure the full SELECT, including the session id, is reported and the
                    ' function returns False.
                    f_Throw_Error(.ErrorMsg, .SelectText, "claDataBaseReflex.Fill_Liste_Traitement_1_Session(", "")
                    Exit Function
                End If

            End With

            Return True

        End With

    End Function
    '====================================================================
    ' fonction            : Fill_Liste_Traitement_Complete
    ' action              : renvoie la liste de tous les traitements 
    '====================================================================

    Public Function Fill_Liste_Traitement_Complete(ByVal ds As dsTraitement0) As Boolean

        Dim da As claDataAdapter

        ' Like Fill_Liste_Traitement_1_Session, this uses a throwaway adapter and the same column
        ' list.
        With _oDataObjectProvider
            da = .NewDataAdapter
            da.AddTableMappings("Traitement_0")

            With da
                '--- ordre SQL SELECT ---
                Dim sSQL As String
                ' With no join and no session filter, every treatment with a non-empty code is
                ' returned, ordered by libelle_reference.
                sSQL = "SELECT t.code_traitement, " _
                        & "t.client_nom, " _
                        & "t.nom_medecin, " _
                        & "t.prenom_medecin, " _
                        & "t.code_medecin, " _
                        & "t.veto, " _
                        & "t.race_maitre, " _
                        & "t.date_naissance_client, " _
                        & "t.libelle_reference," _
                        & "t.date_creation," _
                        & "t.date_commande," _
                        & "t.date_modif" _
                        & " FROM traitement_0 t" _
                        & " WHERE code_traitement <>''" _
                        & " ORDER BY libelle_reference"
                .SelectText = sSQL

                '--- EXECUTION DE LA COMMANDE SELECT ---
                If Not .Fill(ds) Then
                    f_Throw_Error(.ErrorMsg, .SelectText, "", "")
                    Exit Function
                End If

            End With

            Return True

        End With

    End Function


#End Region

    ''' <summary>La référence d'une colonne d'une fiche (table, fiche, colonne).</summary>
    Public Function Fill_Detail_Reference(ByVal ds As dsReference0, ByVal p_id_table As Short, ByVal p_id_cle_table As Integer, ByVal p_id_colonne As Short) As Boolean

        ' The three values together (table id, record key, column id) pick the references of one
        ' column of one record. The adapter is created per call and discarded when the With block
        ' ends.
        With _oDataObjectProvider.NewFillAdapter
            .AddTableMappings("crmx_reference")
            .SelectText = "SELECT * FROM crmx_reference WHERE id_table = @id_table AND id_cle_table = @id_cle_table AND id_colonne = @id_colonne"
            .AddSelectParameter("@id_table", "id_table", eDataType.Smallint, False)
            .AddSelectParameter("@id_cle_table", "id_cle_table", eDataType.Integer, False)
            .AddSelectParameter("@id_colonne", "id_colonne", eDataType.Smallint, False)
            ' Values are assigned only after the parameters are declared, because the assignments
            ' address the parameters by the names declared just above.
            .SelectParameters("@id_table") = p_id_table
            .SelectParameters("@id_cle_table") = p_id_cle_table
            .SelectParameters("@id_colonne") = p_id_colonne

            If Not .Fill(ds) Then
                ' Unlike the other fill methods, this one reports through f_Catch_Error and passes
                ' the record key as extra detail, then returns False explicitly.
                f_Catch_Error(.ErrorMsg, .SelectText, "Fill_Detail_Reference", p_id_cle_table.ToString())
                Return False
            End If
        End With

        Return True

    End Function

    ''' <summary>Les traitements enregistrés après une session, jusqu'à une autre (incluse).</summary>
    Public Function Fill_Liste_Traitement_entre_2_Sessions(ByVal ds As dsTraitement0, ByVal p_id_session_debut As Integer, ByVal p_id_session_fin As Integer) As Boolean

        With _oDataObjectProvider.NewFillAdapter
            .AddTableMappings("crmx_traitement")
            ' The range excludes the start session and includes the end session. For example,
            ' start 10 and end 13 returns treatments of sessions 11, 12 and 13. If start is
            ' greater than or equal to end, no rows are returned.
            .SelectText = "SELECT * FROM crmx_traitement WHERE id_session > @id_session_debut AND id_session <= @id_session_fin ORDER BY id_session, code_traitement"
            ' Both parameters are bound to the same id_session column and are told apart only by
            ' their names.
            .AddSelectParameter("@id_session_debut", "id_session", eDataType.Integer, False)
            .AddSelectParameter("@id_session_fin", "id_session", eDataType.Integer, False)
            .SelectParameters("@id_session_debut") = p_id_session_debut
            .SelectParameters("@id_session_fin") = p_id_session_fin

            ' A failed fill is reported with the SELECT text, and the function returns False.
            If Not .Fill(ds) Then
                f_Throw_Error(.ErrorMsg, .SelectText, "Fill_Liste_Traitement_entre_2_Sessions", "")
                Return False
            End If
        End With

        Return True

    End Function

End Class
