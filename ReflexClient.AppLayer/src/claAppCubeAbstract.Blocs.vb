Imports CalreVo.Kernel.DateTimeTools
Imports CalreVo.Kernel.SqlTools
Imports CalreVo.Kernel.StringTools
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.Common.dsCubeSchema


Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    Protected _oDataExtractor As claDataCubeExtractor
    Protected _Abreviation As String
    Protected _NomTableCube As String
    Protected _CodeCube As String
    Protected _rowCubeInfo As dtCubeInfoRow

    ''' <summary>
    ''' Applies the registry rules for the cube date-config columns 1 to 10, then for the bloc
    ''' date-config columns 1 to 5. Each column is done under the abbreviation root and, when
    ''' SuffixeMesureERP_DansRegistre is set, again under that suffix root; both passes target the
    ''' same column name. The first failure returns False and leaves later columns untouched. For
    ''' example, K = 3 updates column gc_Racine_Col_DateConfig_Cube &amp; "3" from rules stored
    ''' under gc_Racine_Col_DateConfig_Cube &amp; _Abreviation &amp; "3".
    ''' </summary>
    Public Function Update_Colonnes_Configurables(p_ListeCodeBloc As List(Of String)) As Boolean

        Dim K As Integer
        For K = 1 To 10
            If Not Update_1_Colonne_Configurable(gc_Racine_Col_DateConfig_Cube & K, gc_Racine_Col_DateConfig_Cube & _Abreviation & K, p_ListeCodeBloc) Then
                Return False
            End If

            If Not String.IsNullOrEmpty(SuffixeMesureERP_DansRegistre) Then
                If Not Update_1_Colonne_Configurable(gc_Racine_Col_DateConfig_Cube & K, gc_Racine_Col_DateConfig_Cube & SuffixeMesureERP_DansRegistre & K, p_ListeCodeBloc) Then
                    Return False
                End If
            End If
        Next

        Dim bcl_EnrModif As Integer
        For bcl_EnrModif = 1 To 5
            If (Not Update_1_Colonne_Configurable(gc_Racine_Col_DateConfig_Bloc & bcl_EnrModif, gc_Racine_Col_DateConfig_Bloc & _Abreviation & bcl_EnrModif, p_ListeCodeBloc)) Then
                Return False
            End If
            If Not String.IsNullOrEmpty(SuffixeMesureERP_DansRegistre) Then
                If Not Update_1_Colonne_Configurable(gc_Racine_Col_DateConfig_Bloc & bcl_EnrModif, gc_Racine_Col_DateConfig_Bloc & SuffixeMesureERP_DansRegistre & bcl_EnrModif, p_ListeCodeBloc) Then
                    Return False
                End If
            End If
        Next

        ' The update timestamp is written only for a full-table run; a run limited to a list of
        ' blocs leaves the previous timestamp in place.
        If p_ListeCodeBloc Is Nothing Then
            Registre_WriteKey_Env(_CodeCube & "_Col_Date_Config_MAJ", DateTimeToISO(Now), False)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the rules stored under p_RacineColonne and applies them to one column. If the
    ''' condition key (root plus gc_suff_Col_Cond) is empty, the column counts as not configured and
    ''' True is returned at once. Its content is only tested for emptiness. Value keys are then read
    ''' with i = 1, 2, … until the first empty one. For each value, the matching condition (root
    ''' plus gc_suff_Col_val_0 plus i) is cleaned, ANDed with the bloc restriction and run as an
    ''' update.
    ''' </summary>
    Public Function Update_1_Colonne_Configurable(p_nom_Colonne As String,
                                                   p_RacineColonne As String,
                                                   p_ListeCodeBloc As List(Of String)) As Boolean

        Dim ls_Col_X As String
        Dim l_SQLCmd As String
        Dim ls_Valeur As String
        Dim ls_predicat As String
        Dim i As Integer = 0
        Dim lb_Continuer As Boolean = True

        f_Raz_indicateurs()
        ls_Col_X = p_RacineColonne & gc_suff_Col_Cond

        Dim l_SQL_param_cond As String = Registre_ReadKey_Env(ls_Col_X, "", False)

        If String.IsNullOrEmpty(l_SQL_param_cond) Then
            Return True
        End If

        Dim l_default_predicat As String
        If p_ListeCodeBloc Is Nothing Then
            l_default_predicat = ""
        Else
            ' The bloc codes are joined as given, so {"A","B"} yields gc_Where_Pram_Bloc & "A
            ' ,B)". Any quoting the SQL needs must already be present in the codes.
            l_default_predicat = gc_Where_Pram_Bloc & String.Join(" ,", p_ListeCodeBloc) & ")"
        End If

        Do
            i += 1
            ls_Col_X = p_RacineColonne & gc_suff_Col_Valeur & i
            ls_Valeur = Registre_ReadKey_Env(ls_Col_X, "", False)

            If Not String.IsNullOrEmpty(ls_Valeur) Then
                ls_Col_X = p_RacineColonne & gc_suff_Col_val_0 & i
                ' The predicate is reset on each pass, so every value's condition is combined only
                ' with the bloc restriction and never with earlier values' conditions.
                ls_predicat = l_default_predicat
                l_SQLCmd = Registre_ReadKey_Env(ls_Col_X, String.Empty, False)
                l_SQLCmd = Retirer_Lignes_Commentaire(l_SQLCmd, "")
                ' Comment lines are removed before the date keywords are replaced, so keywords
                ' inside comments are not expanded.
                l_SQLCmd = _oDataExtractor.Remplacer_MotsClesDates_SQL(l_SQLCmd)
                addAnd(ls_predicat, l_SQLCmd)
                Try
                    ' A failure on value i stops the loop. Updates already run for values 1 to i-1
                    ' are not undone here. _ErrorMsg names the table and column, followed by the
                    ' database message.
                    _oDataCube.Update_Colonne_Configurable_TableCube(p_nom_Colonne, ls_Valeur, ls_predicat, eDemandeRequeteSQL.Executer)
                Catch ex As Exception
                    _ErrorMsg = Loc.GetText(Asy.IdRes, e_mc_syn, "Erreur de syntaxe dans {0} [{1}", New String() {_NomTableCube, p_nom_Colonne}) & "] : " & ex.Message
                    Return False
                End Try
            Else
                lb_Continuer = False
            End If
        Loop While lb_Continuer

        Return True
    End Function

    ''' <summary>
    ''' Prepares one condition the same way Update_1_Colonne_Configurable does, but without a bloc
    ''' restriction. The caller's p_Demande decides how the request is handled. Failures use a
    ''' separate resource text for the message.
    ''' </summary>
    Public Function Test_Syntaxe_Colonne_Configurable(p_nom_Colonne As String,
                                                      p_Valeur As String,
                                                      p_Condition As String,
                                                      p_Demande As eDemandeRequeteSQL) As Boolean

        f_Raz_indicateurs()
        p_Condition = Retirer_Lignes_Commentaire(p_Condition, "")
        p_Condition = _oDataExtractor.Remplacer_MotsClesDates_SQL(p_Condition)
        Try
            _oDataCube.Update_Colonne_Configurable_TableCube(p_nom_Colonne, p_Valeur, p_Condition, p_Demande)
        Catch ex As Exception
            _ErrorMsg = Loc.GetText(Asy.IdRes, e_mc_synSQL_srce, "Erreur de syntaxe SQL dans {0} [{1}", New String() {_NomTableCube, p_nom_Colonne}) & "] : " & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Tester un complément de sélection : compter les lignes de la table du cube qui le vérifient (la requête
    ''' reste dans LastExtractorRequest).
    ''' </summary>
    Public Function Tester_Syntaxe_SQL_Restriction(p_Select_Restriction As String) As Boolean

        f_Raz_indicateurs()
        ' Only here are lines marked "--" stripped. A restriction that is blank after stripping is
        ' accepted without any query.
        p_Select_Restriction = Retirer_Lignes_Commentaire(p_Select_Restriction, "--")
        If String.IsNullOrWhiteSpace(p_Select_Restriction) Then Return True

        Dim oResultat As Object = _oDataExtractor.Debug_SQL_ExecuteScalar("select count(*) from " & _NomTableCube & " where " & p_Select_Restriction, Now)
        ' Debug_SQL_ExecuteScalar signals failure by returning a String, which becomes the error
        ' message. Any other result, such as the count, means the restriction ran.
        If TypeOf oResultat Is String Then
            _ErrorMsg = CStr(oResultat)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' When the data layer reports failure, Nothing yields Date.MinValue (01/01/0001). Callers see
    ''' that value instead of an error.
    ''' </summary>
    Public Function Max_Date_Bloc_TableCube(p_CodeBloc As String) As Date
        If _oDataCube.Max_Date_Bloc_TableCube(p_CodeBloc) Then
            Return _oDataCube.Result_Date
        End If
        Return Nothing
    End Function

#Region "Gestion Résultat XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"


    ''' <summary>
    ''' Returns 0 on failure, the same value as for a bloc with no rows.
    ''' </summary>
    Public Function Count_NbEnr_Bloc_TableCube(p_CodeBloc As String) As Integer

        If _oDataCube.Count_NbEnr_Bloc_TableCube(p_CodeBloc) Then
            Return _oDataCube.Result_Count
        End If
        Return 0
    End Function

    ' ----------------------------------------------- Sélectionne (Tables & Vues) -------------------------------------------------------
    Public Function Fill_Bloc(ds As DataSet,
                               p_CodeBloc As String,
                               p_DateMin As Date,
                               p_ListeColonnesSelect As String,
                               p_TableJumelleAGerer As Boolean) As Boolean

        ' The DataSet is cleared first, so rows from an earlier call never mix with the new bloc.
        ds.Clear()

        Return _oDataCube.Fill_Bloc(ds, _rowCubeInfo, p_CodeBloc, p_DateMin, p_ListeColonnesSelect, p_TableJumelleAGerer)
    End Function

    Public Function Delete_Bloc_TableCube(p_CodeBloc As String, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        ' _Result_Count is set to -1 on failure. On success it holds the count reported by the
        ' data layer.
        If Not _oDataCube.Delete_Bloc_TableCube(p_CodeBloc, p_Delete_Aussi_Table_Jumelle) Then
            _Result_Count = -1
            Return False
        End If

        _Result_Count = _oDataCube.Result_Count
        Return True
    End Function

    Public Function Ecriture_Bloc(ds_source As DataSet, p_TableJumelleACreer As Boolean, Optional p_Infos_bloc As String = "") As Boolean

        ' Always writes into the cube table. p_TableJumelleACreer is passed through so that
        ' Enregistrer_Dataset can also create the twin table.
        Return Enregistrer_Dataset(ds_source, _NomTableCube, p_TableJumelleACreer, p_Infos_bloc)
    End Function

    Public Function Fill_Table(ds As DataSet, p_NomTable As String, p_Col_Code As String, p_Avec_NonRenseigne As Boolean) As Boolean

        ' The DataSet is cleared for the same reason as in Fill_Bloc.
        ds.Clear()
        Return _oDataCube.Fill_Table(ds, p_NomTable, p_Col_Code, p_Avec_NonRenseigne)
    End Function

    Public Function Delete_Record_Table(p_SchemaTable As claSchemaTable,
                                          p_Code1 As String,
                                          p_Code2 As String) As Boolean

        ' Uses the same -1 failure convention for _Result_Count as Delete_Bloc_TableCube.
        If Not _oDataCube.Delete_Record_Table(p_SchemaTable, p_Code1, p_Code2) Then
            _Result_Count = -1
            Return False
        End If

        _Result_Count = _oDataCube.Result_Count
        Return True
    End Function

    ''' <summary>
    ''' Returns the cube table name with c_Ext_Tab_Jum appended, or "" when ExisteTableJumelle is
    ''' False.
    ''' </summary>
    Public Function Get_NomTableJumelle() As String

        If ExisteTableJumelle Then
            Return _NomTableCube & c_Ext_Tab_Jum
        End If
        Return ""
    End Function

    Public Function Reorganize_Or_rebuild_All_Indexes() As Boolean

        ' A False result and any exception are both reported as False. The timestamp below is
        ' written only after success, directly through oDataBase.Registre rather than the _Env
        ' helpers.
        Try
            If Not _oDataCube.Reorganize_Or_rebuild_All_Indexes() Then
                Return False
            End If
        Catch
            Return False
        End Try


        oDataBase.Registre.WriteKey(Gcl_Registre_Reshape, DateTimeToISO(Now))
        Return True
    End Function
#End Region

    Public Sub Memoriser_Indicateur_GroupeAZero_TableSociete()
        ' The three constants fill the code, table and column parameters of
        ' f_Memoriser_Indicateur_ColonneAZero in that order.
        f_Memoriser_Indicateur_ColonneAZero(Gcl_IdGroupe_TSoc, Cl_CodeReglement, Gc_Racine_Cube_GrpAzero)
    End Sub
    Protected Function f_Accepter_Colonne_Id_Groupe() As Boolean
        Return f_Accepter_ColonneVide(Gcl_IdGroupe_TCli, Gcl_ListeCadres)
    End Function
    Protected Function f_Memoriser_Indicateur_ColonneVide_TableCube(p_NomColonne As String) As Boolean
        Return f_Memoriser_Indicateur_ColonneVide(_CodeCube, _NomTableCube, p_NomColonne)
    End Function


    ''' <summary>
    ''' A column counts as empty when Count_NbEnrRenseigne_Colonne_Alpha returns 0. The flag key is
    ''' gc_Racine_Cube_Vide &amp; code &amp; "_" &amp; column, so code "VT" with column "X" gives
    ''' gc_Racine_Cube_Vide &amp; "VT_X". The key is written as True while the column is empty and
    ''' deleted otherwise, so it exists only in the empty state.
    ''' </summary>
    Protected Function f_Memoriser_Indicateur_ColonneVide(p_CodeCube As String, p_NomTable As String, p_NomColonne As String) As Boolean

        Dim lb_ColonneVide As Boolean
        Dim ls_KeyName As String

        lb_ColonneVide = (Count_NbEnrRenseigne_Colonne_Alpha(p_NomTable, p_NomColonne) = 0)

        ls_KeyName = gc_Racine_Cube_Vide & p_CodeCube & "_" & p_NomColonne

        If lb_ColonneVide Then
            Registre_WriteKey_Env(ls_KeyName, True, False)

        Else
            Registre_DeleteKey_Env(ls_KeyName)
        End If

        Return lb_ColonneVide
    End Function

    Protected Function f_Memoriser_Indicateur_ColonneAZero_TableCube(p_NomColonne As String) As Boolean
        Return f_Memoriser_Indicateur_ColonneAZero(_CodeCube, _NomTableCube, p_NomColonne)
    End Function

    ''' <summary>
    ''' Same as f_Memoriser_Indicateur_ColonneVide, but for numeric columns. The test is
    ''' Count_NbEnrRenseigne_Colonne_Numerique = 0, and the key root is gc_Racine_Cube_AZero.
    ''' </summary>
    Protected Function f_Memoriser_Indicateur_ColonneAZero(p_CodeCube As String, p_NomTable As String, p_NomColonne As String) As Boolean

        Dim lb_ColonneAZero As Boolean
        Dim ls_KeyName As String

        lb_ColonneAZero = (Count_NbEnrRenseigne_Colonne_Numerique(p_NomTable, p_NomColonne) = 0)

        ls_KeyName = gc_Racine_Cube_AZero & p_CodeCube & "_" & p_NomColonne

        If lb_ColonneAZero Then
            Registre_WriteKey_Env(ls_KeyName, True, False)
        Else
            Registre_DeleteKey_Env(ls_KeyName)
        End If

        Return lb_ColonneAZero
    End Function

End Class
