' Reads and writes field layout metadata rows (crmp_meta_champ) for one schema table chosen at
' construction, and builds UPDATE text for other code to run. The constructor stores the table
' enum, then builds two long-lived adapters from the inherited data object provider: one lists
' fields from the token-named table ordered by column then line, and one loads and writes a single
' field row by id. Most other methods create a fresh command or adapter per call, concatenate
' their arguments into SQL, and either fill a caller's typed DataSet or return a value derived
' from a scalar result. Read failures go to f_Throw_Error, while update and delete failures go to
' f_Catch_Error and return False. Two methods build UPDATE statements and return them as text
' without running them.
Partial Public Class claDataMetaConfig
       Inherits claDataAccess

       ''' <summary>
       ''' Built once in the constructor; its FROM clause embeds the value of _eTable at that
       ''' moment, so the table it reads is fixed for the life of the instance.
       ''' </summary>
       Private _oDataAdapterListeChamp As CalreVo.Data.claDataAdapter
       ''' <summary>
       ''' Shared by Fill_Detail_Champ and Update_Detail_Champ, so the id parameter set by the last
       ''' fill stays on the adapter between calls.
       ''' </summary>
       Private _oDataAdapterDetailChamp As CalreVo.Data.claDataAdapter
       ''' <summary>
       ''' Its integer value is appended to the $TABLE_REFLEX$ token in several queries, so it must
       ''' be set before any adapter or command text is built.
       ''' </summary>
       Private _eTable As eSchemaTable

       ''' <summary>
       ''' Convenience overload that passes eSchemaTable.NoTable as the table, so queries using
       ''' _eTable get that enum's integer appended to the token.
       ''' </summary>
       Public Sub New(ByVal p_Id_env As Integer _
                    , ByVal p_Base As claDataBase)
           Me.New(p_Id_env, eSchemaTable.NoTable, p_Base)
       End Sub

       Public Sub New(ByVal p_Id_env As Integer _
                    , ByVal p_Id_Table As eSchemaTable _
                    , ByVal p_Base As claDataBase)
           ' The base constructor must run first, because both adapter builders below read
           ' MyBase._oDataObjectProvider.
           MyBase.New(p_Id_env, p_Base)
           ' Assigned before New_DataAdapterListeChamp, whose select text reads _eTable; reversing
           ' these lines would bake the default enum value into the query.
           Me._eTable = p_Id_Table
           Me.New_DataAdapterListeChamp()
           Me.New_DataAdapterDetailChamp()
       End Sub

       Private Sub New_DataAdapterListeChamp()
           Me._oDataAdapterListeChamp = MyBase._oDataObjectProvider.NewDataAdapter
           With Me._oDataAdapterListeChamp
               .SelectText = "SELECT * "
               ' The table name is the token followed by the enum's integer, for example the token
               ' plus 3 when _eTable has value 3.
               .SelectText &= vbCrLf & "FROM $TABLE_REFLEX$" & CInt(Me._eTable)
               .SelectText &= " " _
             & vbCrLf & "WHERE Id_meta_champ = :Id_meta_champ " _
             & vbCrLf & "ORDER BY num_colonne, num_ligne"
               ' Rows filled through this adapter land in the CRMP_META_CHAMP table of the target
               ' DataSet.
               .AddTableMappings("CRMP_META_CHAMP")
           End With
       End Sub

       Private Sub New_DataAdapterDetailChamp()
           Me._oDataAdapterDetailChamp = MyBase._oDataObjectProvider.NewDataAdapter
           ' The table mapping is registered before any parameter, so fills and updates both
           ' target CRMP_META_CHAMP.
           Me._oDataAdapterDetailChamp.AddTableMappings("CRMP_META_CHAMP")
           With Me._oDataAdapterDetailChamp
               Const C_SELECT_TEXT_LOCAL As String =
                   "SELECT * " _
             & vbCrLf & "FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_champ " _
             & vbCrLf & "WHERE Id_meta_champ = :Id_meta_champ"
               ' Binds the :Id_meta_champ placeholder of the select text to the ID_META_CHAMP
               ' source column.
               .AddSelectParameter("Id_meta_champ", "ID_META_CHAMP", CalreVo.Data.eDataType.Integer, False)
               .SelectText = C_SELECT_TEXT_LOCAL

               ' Write parameters map each named SQL parameter to a source column of the
               ' CRMP_META_CHAMP table; the id uses the ID_META_CHAMP_W column name, distinct from
               ' the select and where parameters.
               .AddWriteParameter("Id_meta_champ", "ID_META_CHAMP_W", CalreVo.Data.eDataType.Decimal, False)
               .AddWriteParameter("Id_meta_onglet", "ID_META_ONGLET", CalreVo.Data.eDataType.Decimal, False)
               .AddWriteParameter("Num_colonne", "NUM_COLONNE", CalreVo.Data.eDataType.Smallint, False)
               .AddWriteParameter("Libelle_long", "LIBELLE_LONG", CalreVo.Data.eDataType.Integer, False)
               .AddWriteParameter("Libelle_court", "LIBELLE_COURT", CalreVo.Data.eDataType.String, False)
               .AddWriteParameter("Joker_long", "JOKER_LONG", CalreVo.Data.eDataType.String, False)
               .AddWriteParameter("Largeur_champ", "LARGEUR_CHAMP", CalreVo.Data.eDataType.String, False)
               .AddWriteParameter("nb_car_visible", "NB_CAR_VISIBLE", CalreVo.Data.eDataType.Date, False)
               .AddWriteParameter("Num_ligne", "NUM_LIGNE", CalreVo.Data.eDataType.String, False)
               .AddWriteParameter("offset_x", "OFFSET_X", CalreVo.Data.eDataType.String, False)
               .AddWriteParameter("offset_y", "OFFSET_Y", CalreVo.Data.eDataType.Integer, False)

               ' Insert-only parameters add the id, the operator code and the modification date to
               ' the write parameters above.
               .AddInsertParameter("Id_meta_champ", "ID_META_CHAMP", CalreVo.Data.eDataType.Integer, False)
               .AddInsertParameter("Codoper", "CODOPER", CalreVo.Data.eDataType.String, False)
               .AddInsertParameter("Date_modif", "DATE_MODIF", CalreVo.Data.eDataType.Date, False)

               ' The where parameter identifies the row to write by its ID_META_CHAMP value.
               .AddWhereParameter("Id_meta_champ", "ID_META_CHAMP", CalreVo.Data.eDataType.Integer, False)
               ' Runs last, after every select, write, insert and where parameter has been
               ' registered on the adapter.
               .BuildWriteCommands()
           End With
       End Sub

       ''' <summary>
       ''' Returns one more than the scalar the query yields for the given tab and column, or 1 when
       ''' that scalar is DBNull. Example: for tab 3, column 2, a result of 4 gives 5.
       ''' </summary>
       Public Function Get_Next_num_ligne(ByVal p_Id_Onglet As Integer, ByVal p_num_colonne As Integer) As Integer
           Dim odc As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand

           With odc
               Dim bOk As Boolean

               ' Values are concatenated directly into the SQL text; the alias t is not used
               ' elsewhere in the query.
               .CommandText = "SELECT num_ligne FROM $TABLE_REFLEX$" & CInt(Me._eTable) & " t" _
                            & " WHERE id_meta_onglet = " & p_Id_Onglet _
                            & " AND Num_colonne = " & p_num_colonne.ToString

               bOk = .ExecuteScalar()
               If Not bOk Then
                   ' The column number is passed as the context value in the error report.
                   f_Throw_Error(.ErrorMsg, .CommandText, "Fct claDataMetaConfig.Get_Next_num_ligne", p_num_colonne.ToString)
               End If

               Dim res As Integer
               ' A DBNull result, as when no value is found, starts numbering at 1.
               If IsDBNull(.Result) Then
                   res = 1
               Else
                   ' Result is added to 1 and implicitly converted to Integer.
                   res = .Result + 1
               End If

               Return res
           End With
       End Function

       ''' <summary>
       ''' Computes the next field id as max(Id_meta_champ) + 1 over the token-named table. Example:
       ''' with a max of 41 it returns 42; on an empty table max is null, so it returns 1.
       ''' </summary>
       Public Function Get_Next_num_champ() As Integer
           Dim odc As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand

           With odc
               Dim bOk As Boolean

               ' Reads the token-named table chosen by _eTable, unlike the write queries below,
               ' which name crmp_meta_champ directly.
               .CommandText = "SELECT max(Id_meta_champ) FROM $TABLE_REFLEX$" & CInt(Me._eTable)

               bOk = .ExecuteScalar()
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .CommandText, "Fct claDataMetaConfig.Get_Next_num_champ", "")
               End If

               Dim res As Integer
               If IsDBNull(.Result) Then
                   res = 1
               Else
                   res = .Result + 1
               End If

               Return res
           End With
       End Function

       ''' <summary>
       ''' Fills the caller's dataset through the adapter built at construction; no parameter value
       ''' is set here before the fill.
       ''' </summary>
       Public Sub Fill_Liste_Champs(ByVal ds As ReflexClient.Common.dsMetaChamp0)
           With Me._oDataAdapterListeChamp
               If Not .Fill(ds) Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "Fct claDataMetaConfig.Fill_Liste_Champs", "")
               End If
           End With
       End Sub

       ''' <summary>
       ''' Loads one field row by id into the CRMP_META_CHAMP table of the dataset, for later saving
       ''' with Update_Detail_Champ through the same adapter.
       ''' </summary>
       Public Sub Fill_Detail_Champ(ByVal ds As ReflexClient.Common.dsMetaChamp0 _
                                  , ByVal p_id_meta_champ As Integer)
           With Me._oDataAdapterDetailChamp
               Dim bOk As Boolean

               ' The value stays on the shared adapter after this call, so later fills without a
               ' new assignment reuse it.
               .SelectParameters(":Id_meta_champ") = p_id_meta_champ
               bOk = .Fill(ds)
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "Fct claDataMetaCofnig.Fill_Detail_Champ", p_id_meta_champ.ToString)
               End If
           End With
       End Sub

       ''' <summary>
       ''' Pushes the dataset's pending changes through the write commands built in
       ''' New_DataAdapterDetailChamp. On failure it reports through f_Catch_Error and returns False
       ''' instead of calling f_Throw_Error.
       ''' </summary>
       Public Function Update_Detail_Champ(ByVal ds As ReflexClient.Common.dsMetaChamp0) As Boolean
           With Me._oDataAdapterDetailChamp
               Dim bOk As Boolean

               bOk = .Update(ds)
               If Not bOk Then
                   ' The id of the first row in crmp_meta_champ is reported as the error context.
                   f_Catch_Error(.ErrorMsg, "", "Fct claDataMetaConfig.Update_Detail_Champ", ds.crmp_meta_champ(0).id_meta_champ)
                   Return False
               End If

               Return True
           End With
       End Function

       ''' <summary>
       ''' Moves a field to another tab and column and places it at the line number from
       ''' Get_Next_num_ligne for that destination. Example: moving to tab 3, column 2, where the
       ''' lookup returns 5, sets num_ligne = 5.
       ''' </summary>
       Public Function Update_Onglet_Colonne_Meta_Champ(ByVal p_id_Meta_champ As Integer,
                                                        ByVal p_id_onglet As Integer,
                                                        ByVal p_nouveau_num_colonne As Integer) As Boolean
           Dim odc As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand

           With odc
               Dim bOk As Boolean

               .CommandText = "UPDATE $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_champ" _
                            & " SET id_meta_onglet = " & p_id_onglet _
                            & ", Num_colonne = " & p_nouveau_num_colonne _
                            & ", num_ligne = " & Get_Next_num_ligne(p_id_onglet, p_nouveau_num_colonne) _
                            & " WHERE id_meta_champ = " & p_id_Meta_champ

               bOk = .ExecuteNonQuery()
               If Not bOk Then
                   ' The context is the field id and new column joined by an underscore, for
                   ' example 12_2.
                   f_Catch_Error(.ErrorMsg, "", "Fct claDataMetaConfig.Update_Onglet_Colonne_Meta_Champ", p_id_Meta_champ.ToString & "_" & p_nouveau_num_colonne.ToString)
                   Return False
               End If

               Return True
           End With
       End Function

       ''' <summary>
       ''' Deletes the field row with the given id; a failed delete is reported through
       ''' f_Catch_Error and gives False.
       ''' </summary>
       Public Function Remove_Champ(ByVal p_id_Meta_champ As Integer) As Boolean
           Dim odc As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand

           With odc
               Dim bOk As Boolean

               .CommandText = "DELETE FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_champ" _
                            & " WHERE id_meta_champ = " & p_id_Meta_champ

               bOk = .ExecuteNonQuery()
               If Not bOk Then
                   f_Catch_Error(.ErrorMsg, "", "Fct claDataMetaConfig.Remove_Champ", p_id_Meta_champ.ToString)
                   Return False
               End If

               Return True
           End With
       End Function

       ''' <summary>
       ''' Returns True when at least one field row references the tab. Example: a count of 0 gives
       ''' False, and a count of 1 or 3 gives True.
       ''' </summary>
       Public Function Exists_1_Champ_ByOnglet(ByVal p_Id_Onglet As Integer) As Boolean
           Dim odc As CalreVo.Data.claDataCommand = Me._oDataObjectProvider.NewDataCommand

           With odc
               Dim bOk As Boolean

               .CommandText = "SELECT count(1) FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_champ" _
                            & " WHERE id_meta_onglet = " & p_Id_Onglet

               bOk = .ExecuteScalar()
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .CommandText, "Fct claDataMetaConfig.Exists_1_Champ_ByOnglet", p_Id_Onglet.ToString)
               End If

               If .Result >= 1 Then
                   Return True
               Else
                   Return False
               End If
           End With
       End Function

       ''' <summary>
       ''' Fills a CODE_LIBELLE table with the code/label pairs of one list, sorted by code, using a
       ''' new adapter on each call.
       ''' </summary>
       Public Sub Fill_Liste_CodeLibelle(ByVal ds As DataSet _
                                       , ByVal p_id_Meta_list As Integer)
           With MyBase._oDataObjectProvider.NewDataAdapter
               Dim bOk As Boolean

               ' Code_string is aliased to Code, so the target table sees the columns Code and
               ' Libelle.
               .SelectText = "SELECT Code_string AS Code, Libelle"
               .SelectText &= " FROM $REFLEX_ADM$.aspr_string"
               .SelectText &= " WHERE id_meta_list = " & p_id_Meta_list.ToString
               .SelectText &= " ORDER BY Code_string"
               .AddTableMappings("CODE_LIBELLE")
               bOk = .Fill(ds)
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "Fct claDataMetaConfig.Fill_Liste_CodeLibelle", p_id_Meta_list.ToString)
               End If
           End With
       End Sub

       ''' <summary>
       ''' Fills CRMP_META_ONGLETS with the table's tabs plus three groups of lists, each given a
       ''' synthetic id so the sources can share one result.
       ''' </summary>
       Public Sub Fill_Liste_Onglets_ByTable(ByVal ds As ReflexClient.Common.dsMetaOnglet0 _
                                           , ByVal p_id_table As Integer _
                                           , ByVal p_trier_par_libelle As Boolean)
           With MyBase._oDataObjectProvider.NewDataAdapter
               Dim bOk As Boolean

               ' Tab rows get id_meta_onglet with a 0 appended and num_tri with a 1 appended.
               ' Example: tab 12 gives id 120 and sort key 121.
               .SelectText = "select id_meta_list" _
                             & ", to_number(id_meta_onglet||'0') as id_meta_onglet" _
                             & ", libelle" _
                             & ", libelle_court" _
                             & ", to_number(id_meta_onglet||'1') as num_tri" _
                             & " from $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_onglets"
               .SelectText &= " where id_meta_table = " & p_id_table.ToString
               ' Plain UNION removes duplicate rows across the four parts. List rows get a leading
               ' digit for their type, 7 for A, 8 for M, 9 for C or H. Example: list 45 of type A
               ' gives id 745.
               .SelectText &= " union" _
                             & " select id_meta_list" _
                             & ", to_number('7'||id_meta_list) as id_meta_onglet" _
                             & ", libellel as Libelle" _
                             & ", libellec as libelle_court" _
                             & ", to_number('7'||id_meta_list) as num_tri" _
                             & " from $REFLEX_ADM$.aspr_list" _
                             & " where type_list = 'A'" _
                             & " and suffixe_champ > 0" _
                             & " and suffixe_champ < 100" _
                             & " union" _
                             & " select id_meta_list" _
                             & ", to_number('8'||id_meta_list) as id_meta_onglet" _
                             & ", libellel as Libelle" _
                             & ", libellec as libelle_court" _
                             & ", to_number('8'||id_meta_list) as num_tri" _
                             & " from $REFLEX_ADM$.aspr_list" _
                             & " where type_list = 'M'" _
                             & " union" _
                             & " select id_meta_list" _
                             & ", to_number('9'||id_meta_list) as id_meta_onglet" _
                             & ", libellel as Libelle" _
                             & ", libellec as libelle_court" _
                             & ", to_number('9'||id_meta_list) as num_tri" _
                             & " from $REFLEX_ADM$.aspr_list" _
                             & " where type_list in ('C','H')"
               ' Sorts by label when the flag is set; otherwise it sorts by the synthetic num_tri
               ' built above.
               .SelectText &= " order by" & IIf(p_trier_par_libelle, " libelle", " num_tri")
               .AddTableMappings("CRMP_META_ONGLETS")
               bOk = .Fill(ds)
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "claDataMetaConfig.Fill_Liste_Onglets_ByTable", p_id_table.ToString)
               End If
           End With
       End Sub

       ''' <summary>
       ''' Fills CRMP_META_LIST_ELT with the elements of one list, ordered by line then column.
       ''' </summary>
       Public Sub Fill_Liste_Meta_Elt_ByList(ByVal ds As ReflexClient.Common.dsMetaListElt0 _
                                           , ByVal p_id_Meta_list As Integer)
           With MyBase._oDataObjectProvider.NewDataAdapter
               Dim bOk As Boolean

               .SelectText = "SELECT id_Meta_list" _
                             & ", Type_Element" _
                             & ", id_Element" _
                             & ", Id_meta_list_Table" _
                             & ", Id_Table" _
                             & ", Id_Champ" _
                             & ", Libelle" _
                             & ", Code_string" _
                             & ", Case when Id_meta_list_table > 0 then" _
                             & " 0" _
                             & " else" _
                             & " Num_ligne" _
                             & " end as Num_ligne" _
                             & ", Num_colonne" _
                             & ", compose" _
                             & ", niveau_indent" _
                             & ", id_meta_bloc" _
                             & " FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_list_elt"
               .SelectText &= " WHERE id_meta_list = " & p_id_Meta_list.ToString
               .SelectText &= " ORDER BY"
               .SelectText &= " Num_ligne"
               .SelectText &= ", Num_colonne"
               .AddTableMappings("CRMP_META_LIST_ELT")
               bOk = .Fill(ds)
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "claDataMetaConfig.Fill_Liste_Meta_Elt_ByList", p_id_Meta_list.ToString)
               End If
           End With
       End Sub

       ''' <summary>
       ''' Like the two-argument overload, but adds rows from crmp_meta_bloc as type B elements with
       ''' the block id as id_Element.
       ''' </summary>
       Public Sub Fill_Liste_Meta_Elt_ByList(ByVal ds As ReflexClient.Common.dsMetaListElt0 _
                                           , ByVal p_id_Meta_list As Integer _
                                           , ByVal p_trier_par_libelle As Boolean)
           With MyBase._oDataObjectProvider.NewDataAdapter
               Dim bOk As Boolean

               .SelectText = "SELECT" _
                             & " Id_meta_list" _
                             & ", Type_Element" _
                             & ", id_Element" _
                             & ", Id_meta_list_Table" _
                             & ", Id_Table" _
                             & ", Id_Champ" _
                             & ", Libelle" _
                             & ", Code_string" _
                             & ", Case when Id_meta_list_table > 0 then" _
                             & " 0" _
                             & " else" _
                             & " Num_ligne" _
                             & " end as Num_ligne" _
                             & ", Num_colonne" _
                             & ", compose" _
                             & ", niveau_indent" _
                             & ", Id_meta_bloc" _
                             & " FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_list_elt"
               .SelectText &= " WHERE id_meta_list = " & p_id_Meta_list.ToString
               ' UNION ALL keeps every row. The block part has no WHERE clause, so blocks are not
               ' limited to p_id_Meta_list, and their Num_ligne is not zeroed by the CASE.
               .SelectText &= " UNION ALL" _
                             & " SELECT null as id_Meta_list" _
                             & ", 'B' as Type_Element" _
                             & ", id_Meta_bloc as id_Element" _
                             & ", 0 as Id_meta_list_Table" _
                             & ", Id_Table" _
                             & ", Id_Champ" _
                             & ", Libelle" _
                             & ", null as Code_string" _
                             & ", Num_ligne" _
                             & ", Num_colonne" _
                             & ", 0 as compose" _
                             & ", niveau_indent" _
                             & ", Id_meta_bloc" _
                             & " FROM $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_bloc"
               ' A True flag orders by line then column; False orders by column then line.
               .SelectText &= " ORDER BY" & IIf(p_trier_par_libelle, " Num_ligne, Num_colonne", " Num_colonne, Num_ligne")
               .AddTableMappings("CRMP_META_LIST_ELT")
               bOk = .Fill(ds)
               If Not bOk Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "claDataMetaConfig.Fill_Liste_Meta_Elt_ByList", p_id_Meta_list.ToString)
               End If
           End With
       End Sub

#Region "Init 1ere colonne->Num_ligne"
       ''' <summary>
       ''' Only builds and returns the UPDATE text. Example: (5, 2, "x") yields "... SET x = null
       ''' WHERE id_meta_onglet = 5 AND num_bloc_centaine = 2", with p_id_table compared to
       ''' id_meta_onglet.
       ''' </summary>
       Public Function Get_Requete_RAZ_Meta_Champ(ByVal p_id_table As Integer _
                                                , ByVal p_num_bloc_centaine As Integer _
                                                , ByVal p_colonne_valeur As String) As String
           Return "UPDATE $REFLEX_BASE$.$REFLEX_OWNER$.crmp_meta_champ SET " & p_colonne_valeur _
                  & " = null WHERE id_meta_onglet = " & p_id_table _
                  & " AND num_bloc_centaine = " & p_num_bloc_centaine
       End Function
#End Region

       ''' <summary>
       ''' Requêtes à rejouer sur chaque base : dans les données des champs liés à la liste p_id_meta_list, l'élément
       ''' annulé est remplacé par son remplaçant.
       ''' </summary>
       Public Function Get_Requetes_RAZ_Meta_Elt(ByVal p_id_meta_list As Integer _
                                               , ByVal p_id_annule As Integer _
                                               , ByVal p_id_remplacement As Integer) As List(Of String)
           ' Stays empty, and is returned empty, when no field row references the list.
           Dim l_Requetes As New List(Of String)
           Dim ds As New ReflexClient.Common.dsMetaChamp0
           Dim l_Colonne As String

           ' Uses a fill adapter with an @-style named parameter and an unqualified
           ' crmp_meta_champ table, unlike the token-qualified names used elsewhere.
           With MyBase._oDataObjectProvider.NewFillAdapter
               .SelectText = "SELECT id_table, num_champ FROM crmp_meta_champ WHERE id_meta_list = @id_meta_list"
               .AddSelectParameter("@id_meta_list", "id_meta_list", CalreVo.Data.eDataType.Integer, False)
               .SelectParameters("@id_meta_list") = p_id_meta_list
               .AddTableMappings("crmp_meta_champ")
               If Not .Fill(ds) Then
                   f_Throw_Error(.ErrorMsg, .SelectText, "claDataMetaConfig.Get_Requetes_RAZ_Meta_Elt", p_id_meta_list.ToString)
               End If
           End With

           ' Builds one UPDATE per field linked to the list, using the column name and block
           ' number derived from each row.
           For Each l_Row As ReflexClient.Common.dsMetaChamp0.crmp_meta_champRow In ds.crmp_meta_champ.Rows
               l_Colonne = l_Row.Get_ColumnName_Champ()
               ' Both ids are written as quoted strings. Example: annulled 12 and replacement 15
               ' give SET col = '15' ... AND col = '12' for the row's table and block.
               l_Requetes.Add("UPDATE $REFLEX_BASE$.$REFLEX_OWNER$.crmd_meta_data SET " & l_Colonne & " = '" & CStr(p_id_remplacement) & "'" _
                              & " WHERE id_table = " & l_Row.id_table & " AND num_bloc_centaine = " & l_Row.Get_Num_Bloc() _
                              & " AND " & l_Colonne & " = '" & CStr(p_id_annule) & "'")
           Next

           Return l_Requetes
       End Function

   End Class
