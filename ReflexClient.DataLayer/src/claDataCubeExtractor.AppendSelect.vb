Imports ReflexClient.Common
Imports VSData10
Partial Public Class claDataCubeExtractor
    Inherits claDataAccess
#Region "Déclaration des variables"
    ''' <summary>
    ''' Resolves display table ids to table names and reports whether a table has a primary key.
    ''' AppendSelect relies on both lookups for fields shown through an external table.
    ''' </summary>
    Dim m_claSchemaBase As claSchemaBase
    ''' <summary>
    ''' Cube schema dataset. Each name in m_FuncList is looked up in its dtCubeChamp table, and the
    ''' matching row drives all the SQL produced for that field.
    ''' </summary>
    Dim m_pCubeSchemaSet As dsCubeSchema
    ''' <summary>
    ''' Asked whether a field's display name is an external-data category. When it is, the display
    ''' value is emitted in the SELECT DISTINCT form instead of a plain qualified column.
    ''' </summary>
    Dim m_dsXMLCubeExternaldataSchema As claXMLCubeExternaldataSchema
#End Region
#Region "Support des reqêtes"
    ''' <summary>
    ''' Field names processed in order by AppendSelect. A name with no matching dtCubeChamp row is
    ''' skipped silently and contributes no SQL.
    ''' </summary>
    Dim m_FuncList As List(Of String)
    ''' <summary>
    ''' Accumulated select-list text. Neither method here resets it; both only append, so anything
    ''' already in it when AppendSelect starts stays at the front.
    ''' </summary>
    Dim m_FuncSelect As String
    ''' <summary>
    ''' Accumulated LEFT JOIN clauses. They join display tables against the fact alias "ce", or
    ''' against the generic table in AppendSelectTableGenerique.
    ''' </summary>
    Dim m_FuncJoin As String
    ''' <summary>
    ''' Accumulated group-by text, built in step with m_FuncSelect so that each selected
    ''' non-aggregate column also gets a grouping entry.
    ''' </summary>
    Dim m_FuncGroupBy As String
#End Region
#Region "Construction des requêtes SQL"
    ''' <summary>
    ''' Turns each field of m_FuncList into select, group-by and join fragments. A row with a
    ''' precomputed HS_SQLSelect (BuildCubeReq fills these for special fields) is reused as is. Any
    ''' other row is built from its Cube_CatStyle. A misconfigured field raises f_Throw_Error and
    ''' exits, and fragments from earlier fields stay appended.
    ''' </summary>
    Private Sub AppendSelect()
        Dim strBuff As String = ""
        Dim m_dtCubeChampRow As dsCubeSchema.dtCubeChampRow
        Dim nomAlias As String = ""
        Dim nomDisplayTable As String = ""
        Dim nomDisplayColumn As String = ""
        Dim nomAliasDisplay As String = ""
        Dim nomJoinColumnName As String = ""
        Dim nomTableDisplayJoindre As String = ""
        Dim IsPrimaryKey As Boolean = False
        Dim strJoin As String
        ' Go through the field list
        For Each strBuff In m_FuncList
            ' strBuff is both the lookup key and the column name emitted later, so the schema
            ' field name must match the fact column name.
            m_dtCubeChampRow = m_pCubeSchemaSet.dtCubeChamp.FindByFieldName(strBuff)
            If Not m_dtCubeChampRow Is Nothing Then
                ' Precomputed fragments win over every style-based rule. An empty string, as
                ' BuildCubeReq sets for "date", sends the field to the Select Case below instead.
                If Not String.IsNullOrEmpty(m_dtCubeChampRow.HS_SQLSelect) Then
                    m_FuncSelect &= " " & m_dtCubeChampRow.HS_SQLSelect.Trim
                    ' A comma is added only when the fragment does not already end with one.
                    ' "count(x)" becomes " count(x)," while "... as Jour, " from BuildCubeReq
                    ' keeps its single comma.
                    If Not m_dtCubeChampRow.HS_SQLSelect.TrimEnd.EndsWith(",") Then
                        m_FuncSelect &= ","
                    End If
                    ' An empty group-by fragment, as set for nombreLignes, still yields " ,"
                    ' because " " plus "" does not end with a comma.
                    m_FuncGroupBy &= " " & m_dtCubeChampRow.HS_SQLGroupBy.Trim
                    If Not m_dtCubeChampRow.HS_SQLGroupBy.TrimEnd.EndsWith(",") Then
                        m_FuncGroupBy &= ","
                    End If
                    ' The join fragment is appended with no separator logic, so an empty
                    ' HS_SQLJoin adds only a space.
                    m_FuncJoin &= " " & m_dtCubeChampRow.HS_SQLJoin.Trim
                Else
                    ' Only the classique, booleen and datetime styles emit SQL; a row with any
                    ' other style contributes nothing.
                    Select Case m_dtCubeChampRow.Cube_CatStyle
                        Case enumCubeCatStyle.classique
                            ' Display table id 109 goes to the generic-table builder. The table
                            ' name passed is the RAM enum member name, lowercased and run through
                            ' Get_MajusculePremiereLettre, and strBuff is passed as the key.
                            If m_dtCubeChampRow.DisplayTableId = 109 Then
                                AppendSelectTableGenerique(m_dtCubeChampRow, claGestionGeneriqueFichier.Get_MajusculePremiereLettre(enumTablePredefinie.RAM.ToString.ToLower), strBuff)
                            ElseIf String.IsNullOrEmpty(m_dtCubeChampRow.Cube_DisplayFieldName.Trim) Then
                                ' With no display field, a positive display table id is a
                                ' configuration error. Otherwise the raw field is selected and
                                ' grouped on its own.
                                If m_dtCubeChampRow.DisplayTableId > 0 Then
                                    f_Throw_Error("Le champ " & m_dtCubeChampRow.FieldName & " sans champ d'affichage associé", "", "AppendSelect", "")
                                    Exit Sub
                                Else
                                    m_FuncSelect &= "," & strBuff & ","
                                    m_FuncGroupBy &= "," & strBuff & ","
                                End If
                            Else
                                ' Ids above 255 need no join: the raw field plus
                                ' Cube_DisplaySQLSelect are selected, and only the raw field is
                                ' grouped.
                                If m_dtCubeChampRow.DisplayTableId > 255 Then
                                    m_FuncSelect &= "," & strBuff & "," & m_dtCubeChampRow.Cube_DisplaySQLSelect & ","
                                    m_FuncGroupBy &= "," & strBuff & ","

                                Else
                                    If m_dtCubeChampRow.DisplayTableId = 0 Then
                                        f_Throw_Error("Le champ " & m_dtCubeChampRow.FieldName & " sans table externe associée", "", "AppendSelect", "")
                                        Exit Sub
                                    Else
                                        ' Default alias is "T_" plus the id, so table id 12 gives
                                        ' "T_12" unless DisplayAlias is set.
                                        nomDisplayTable = m_claSchemaBase.Get_NomTable(m_dtCubeChampRow.DisplayTableId)
                                        If String.IsNullOrEmpty(m_dtCubeChampRow.DisplayAlias.Trim) Then
                                            nomAlias = "T_" & CType(m_dtCubeChampRow.DisplayTableId, String)
                                        Else
                                            nomAlias = m_dtCubeChampRow.DisplayAlias
                                        End If
                                        ' The display column defaults to the field name itself.
                                        If String.IsNullOrEmpty(m_dtCubeChampRow.DisplayColumn.Trim) Then
                                            nomDisplayColumn = strBuff
                                        Else
                                            nomDisplayColumn = m_dtCubeChampRow.DisplayColumn
                                        End If
                                        ' "ID" plus everything from the first underscore of the
                                        ' display column, so "Cod_Client" gives "ID_Client". A
                                        ' display column with no underscore makes IndexOf return
                                        ' -1, and Substring then throws.
                                        nomJoinColumnName = "ID" & nomDisplayColumn.Substring(nomDisplayColumn.IndexOf("_"))
                                        m_FuncSelect &= "," & strBuff & ","
                                        m_FuncGroupBy &= "," & strBuff & ","
                                        ' Three display forms: an external category is wrapped in
                                        ' SELECT DISTINCT in both lists, no TextNull selects the
                                        ' join column and display field, and a TextNull prefixes
                                        ' the display field with TextNull and "_".
                                        If m_dsXMLCubeExternaldataSchema.ContainsCategorie(m_dtCubeChampRow.Cube_DisplayFieldName) Then
                                            strJoin = ",(SELECT DISTINCT " & nomAlias & "." & nomJoinColumnName & "," & m_dtCubeChampRow.Cube_DisplayFieldName & ")"
                                            m_FuncSelect &= strJoin & "," & m_dtCubeChampRow.Cube_DisplayFieldName & ","
                                            m_FuncGroupBy &= strJoin & ","
                                        ElseIf String.IsNullOrEmpty(m_dtCubeChampRow.TextNull.Trim) Then
                                            m_FuncSelect &= nomAlias & "." & nomJoinColumnName & "," & m_dtCubeChampRow.Cube_DisplayFieldName & ","
                                            m_FuncGroupBy &= nomAlias & "." & nomJoinColumnName & ","
                                        Else
                                            m_FuncSelect &= ",(SELECT DISTINCT " & nomAlias & "." & nomJoinColumnName & ",'" & m_dtCubeChampRow.TextNull & "_'+" & m_dtCubeChampRow.Cube_DisplayFieldName & ","
                                            m_FuncGroupBy &= nomAlias & "." & nomJoinColumnName & ","
                                        End If
                                        ' These are declared outside the loop, so they are cleared
                                        ' for each field to keep an earlier field's parent join
                                        ' out of this one.
                                        nomTableDisplayJoindre = ""
                                        nomAliasDisplay = ""
                                        ' Parent resolution: DisplayParent alone is used on both
                                        ' sides, CodParent alone is used on both sides, and when
                                        ' both are set CodParent is the "ce" column and
                                        ' DisplayParent the display-table column.
                                        If Not String.IsNullOrEmpty(m_dtCubeChampRow.DisplayParent.Trim) Then
                                            nomAliasDisplay = m_dtCubeChampRow.DisplayParent
                                            If Not String.IsNullOrEmpty(m_dtCubeChampRow.CodParent.Trim) Then
                                                nomTableDisplayJoindre = m_dtCubeChampRow.CodParent
                                            Else
                                                nomTableDisplayJoindre = nomAliasDisplay
                                            End If
                                        Else
                                            If Not String.IsNullOrEmpty(m_dtCubeChampRow.CodParent.Trim) Then
                                                nomTableDisplayJoindre = m_dtCubeChampRow.CodParent
                                                nomAliasDisplay = m_dtCubeChampRow.CodParent
                                            End If
                                        End If
                                        ' Without a parent, e.g. "TabClient" aliased T_12 with
                                        ' field Cod_Client gives " LEFT JOIN TabClient T_12 ON
                                        ' ce.Cod_Client=T_12.Cod_Client".
                                        If String.IsNullOrEmpty(nomTableDisplayJoindre) Then
                                            m_FuncJoin &= " LEFT JOIN " & nomDisplayTable & " " & nomAlias & " ON ce." & strBuff & "=" & nomAlias & "." & nomDisplayColumn
                                        Else
                                            m_FuncJoin &= " LEFT JOIN " & nomDisplayTable & " " & nomAlias & " ON ce." & nomTableDisplayJoindre & "=" & nomAlias & "." & nomAliasDisplay & " AND ce." & strBuff & "=" & nomAlias & "." & nomDisplayColumn
                                        End If
                                    End If
                                    ' Reached only after a join was written, since a zero id exits
                                    ' earlier. Tables named T_FILE... are treated as keyed without
                                    ' asking the schema. IsPrimaryKey is not reset per field.
                                    If nomDisplayTable.StartsWith("T_FILE") Then
                                        IsPrimaryKey = True
                                    Else
                                        m_claSchemaBase.Get_PrimaryKeyTable(m_dtCubeChampRow.DisplayTableId, IsPrimaryKey)
                                    End If
                                    ' Keyed tables exclude soft-deleted rows inside the join
                                    ' condition. The " AND 1=1 " alternative keeps every join
                                    ' ending with an AND clause.
                                    If IsPrimaryKey Then
                                        m_FuncJoin &= " AND " & nomAlias & ".DateDeleteRecord IS NULL "
                                    Else
                                        m_FuncJoin &= " AND 1=1 "
                                    End If
                                End If
                            End If
                        ' Booleans need BoolFieldName, TextTrue and TextFalse, checked in that
                        ' order, and stop at the first missing one.
                        Case enumCubeCatStyle.booleen
                            If String.IsNullOrEmpty(m_dtCubeChampRow.BoolFieldName) Then
                                f_Throw_Error("Le champ " & m_dtCubeChampRow.FieldName & " sans champ véritée associé", "", "AppendSelect", "")
                                Exit Sub
                            Else
                                If String.IsNullOrEmpty(m_dtCubeChampRow.TextTrue) Then
                                    f_Throw_Error("Le champ " & m_dtCubeChampRow.FieldName & " sans titre pour le booleen = true", "", "AppendSelect", "")
                                    Exit Sub
                                Else
                                    If String.IsNullOrEmpty(m_dtCubeChampRow.TextFalse) Then
                                        f_Throw_Error("Le champ " & m_dtCubeChampRow.FieldName & " sans titre pour le booleen = false", "", "AppendSelect", "")
                                        Exit Sub
                                    Else
                                        ' Selects the raw field, the bool field, and a CASE
                                        ' mapping 1 to TextTrue and any other value to TextFalse.
                                        ' Quotes are doubled, so it's becomes 'it''s'.
                                        m_FuncSelect &= "," & strBuff & "," & m_dtCubeChampRow.BoolFieldName & ",CASE WHEN " & strBuff & "=1 THEN '" & m_dtCubeChampRow.TextTrue.Replace("'", "''") & "' ELSE '" & m_dtCubeChampRow.TextFalse.Replace("'", "''") & "' END,"
                                        m_FuncGroupBy &= strBuff & "," & strBuff & ","
                                    End If
                                End If
                            End If
                        ' Date-time fields are selected and grouped raw; no join is added.
                        Case enumCubeCatStyle.datetime
                            m_FuncSelect &= "," & strBuff & ","
                            m_FuncGroupBy &= "," & strBuff & ","
                    End Select
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds fragments for a field whose values come from the generic table (display id 109). It
    ''' reports problems through f_Catch_Error rather than f_Throw_Error and returns without
    ''' appending anything.
    ''' </summary>
    Private Sub AppendSelectTableGenerique(pField As dsCubeSchema.dtCubeChampRow, nomTab As String, nomCle As String)
        Dim nomAlias As String = ""
        If String.IsNullOrEmpty(pField.Cube_DisplayFieldName.Trim) Then
            f_Catch_Error("T_" & pField.FieldName & " sans champ d'affichage générique", "", "AppendSelectTableGenerique", "")
            Exit Sub
        End If
        If String.IsNullOrEmpty(pField.Typ_Generique.Trim) Then
            f_Catch_Error("T_" & pField.FieldName & " sans type générique associé", "", "AppendSelectTableGenerique", "")
            Exit Sub
        End If
        ' Default alias is "T_" plus the lowercased generic type, so type "MOIS" gives "T_mois".
        If String.IsNullOrEmpty(pField.DisplayAlias.Trim) Then
            nomAlias = "T_" & pField.Typ_Generique.ToLower
        Else
            nomAlias = pField.DisplayAlias
        End If
        ' Called from AppendSelect, nomCle is the name the row was found by, so this branch runs
        ' whenever the stored field name matches it exactly.
        If nomCle = pField.FieldName Then
            m_FuncSelect &= "," & nomTab & ".Cle" & ",'" & nomCle & "''','," 
        Else
            m_FuncSelect &= "," & nomTab & ".Cle" & ",'" & nomCle & "='''" & pField.FieldName & "''','," 
        End If
        ' Appends the alias and display field name as a further select entry.
        m_FuncSelect &= nomAlias & "'.'" & pField.Cube_DisplayFieldName & "',"
        m_FuncGroupBy &= "," & nomTab & ".Cle" & ",'" & nomCle & "'," & nomAlias & ","
        ' The join matches Cle on both tables and filters the generic rows to this field's
        ' Typ_Generique.
        m_FuncJoin &= " LEFT JOIN " & nomAlias & " ON " & nomTab & ".Cle=" & nomAlias & ".Cle AND " & nomAlias & ".Typ_Generique='" & pField.Typ_Generique & "' AND " & nomTab & ".Cle" & ",'" & nomCle & "'=" & nomAlias & ".Cle "
    End Sub

#End Region
End Class
