Imports ReflexClient.Common
Imports CalreVo.Data

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

#Region "Declarations"

    ''' <summary>
    ''' Resolves display table ids to table names for the LEFT OUTER JOIN clauses built in
    ''' SetCubeSelect.
    ''' </summary>
    Dim _oSchema As claSchemaBase
    ''' <summary>
    ''' Cube schema dataset whose dtCubeChamp rows are looked up by column name; each row decides
    ''' how that column is selected and joined.
    ''' </summary>
    Dim _oSchemaCube As dsCubeSchema
    ''' <summary>
    ''' Fact description row; its Def_Measure_FieldName is passed to AjusteFacts for every measure
    ''' expression.
    ''' </summary>
    Dim _oCubeFactRow As dsCubeSchema.dtCubeInfoRow
    ''' <summary>
    ''' Fact table queried as alias cube_0 by ExecRequete. It is also joined a second time on
    ''' AxeTemporelId when grouping is detected.
    ''' </summary>
    Dim _TableName As String
    ''' <summary>
    ''' Scanned case-insensitively for "grouping" after the column loop; a match forces the temporal
    ''' join.
    ''' </summary>
    Dim _TableAlias As String
    ''' <summary>
    ''' Scanned the same way as _TableAlias for "grouping".
    ''' </summary>
    Dim _Group_SQLBy As String
    ''' <summary>
    ''' Columns walked in order by SetCubeSelect; names without a schema row are skipped.
    ''' </summary>
    Dim _ListColumns As List(Of String)


    ''' <summary>
    ''' Supplies NomSQL_AxeTemporel, which AjusteFacts receives together with each measure
    ''' expression.
    ''' </summary>
    Private _oDateFactory As claDataCubeDateFactory

    ''' <summary>
    ''' Select list built by SetCubeSelect, entries ending in commas. It is only appended to here,
    ''' never reset.
    ''' </summary>
    Private _SelectText As String
    ''' <summary>
    ''' Join text appended after the FROM clause by both query forms in ExecRequete.
    ''' </summary>
    Private _Joints As String

    ''' <summary>
    ''' Where clause appended unchanged by ExecRequete after the joins.
    ''' </summary>
    Private _Where As String


#End Region

#Region "Members"

#Region "Constructor"
#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds _SelectText and _Joints from _ListColumns. Precomputed HS_SQLSelect text is reused.
    ''' Data-style columns become dimension columns, with joins to display or generic tables. Every
    ''' other style becomes a measure, summed or passed to GROUPING. A missing mandatory option
    ''' raises f_Throw_Error and exits with partial text kept. After the loop, one temporal join is
    ''' added if grouping was seen.
    ''' </summary>
    Private Sub SetCubeSelect(ByVal ParamIn As eDemandeRequeteSQL)
        ' Construit les clauses Select et Joint
        ' Soit pour la requete Schema, soit pour la requete de "population du cube"


        Dim strAlias As String = "" ' Champ Alias de la requete actuelle
        Dim oCubeChampRow As dsCubeSchema.dtCubeChampRow
        Dim oCubeChampBoolRow As dsCubeSchema.dtCubeChampRow

        Dim strColName As String = "" ' Champ avec le nom utilisé dans la requete actuelle
        Dim strShortAlias As String = "" ' Champ Alias court
        Dim strDefaultJointAlias As String = "" ' Alias par defaut dans le cas de jointures multiples
        Dim strCodColumn As String = ""
        Dim strDisplayColumn As String = ""
        Dim strCodParentColumn As String = ""
        Dim strDisplayParentColumn As String = ""
        Dim strDispColName As String = ""

        Dim strParentExpression As String = ""


        ' Set by any grouping measure, any grouping-prefixed field, or a "grouping" table alias or
        ' group-by. Any of these triggers one temporal join after the loop.
        Dim bFlagAxeTemporel As Boolean = False
        ' Recomputed for every table-backed column, so only the column just processed decides
        ' whether its join gets the TypeCode condition.
        Dim bFlagDem299 As Boolean = False


        For Each strColName In _ListColumns

            oCubeChampRow = _oSchemaCube.dtCubeChamp.FindByFieldName(strColName)

            If oCubeChampRow Is Nothing = False Then

                ' Precomputed text is placed on its own line; a comma is added only if missing,
                ' and its join text is appended as is.
                If Not String.IsNullOrEmpty(oCubeChampRow.HS_SQLSelect) Then
                    _SelectText += vbCrLf + oCubeChampRow.HS_SQLSelect.Trim
                    If Not oCubeChampRow.HS_SQLSelect.TrimEnd.EndsWith(",") Then _SelectText += ","
                    _Joints += vbCrLf + oCubeChampRow.HS_SQLJoin.Trim
                Else
                    ' cube_0 is the alias ExecRequete gives the fact table, so columns without a
                    ' JoinAlias are read from the fact rows.
                    If String.IsNullOrEmpty(oCubeChampRow.JoinAlias.Trim) = True Then
                        strAlias = "cube_0"
                    Else
                        strAlias = oCubeChampRow.JoinAlias 'Alias utiliser pour la requete  
                    End If

                    ' Data is the only dimension style; every other value falls to the measure
                    ' branch under Case Else.
                    Select Case oCubeChampRow.List_Id_Style
                        Case eDicoFieldKind.Data
                            ' A non-empty BoolFieldName marks a true/false column; both labels are
                            ' mandatory before any text is written.
                            If String.IsNullOrEmpty(oCubeChampRow.BoolFieldName.Trim) = False Then
                                ' Champ true false
                                If String.IsNullOrEmpty(oCubeChampRow.TextTrue) Then
                                    f_Throw_Error("Le champ : " & oCubeChampRow.FieldName & " doit avoir une valeur pour l'option 'Texte si vrai'", "", "CHAMP_OBLIGATOIRE", "")
                                    Exit Sub
                                End If
                                If String.IsNullOrEmpty(oCubeChampRow.TextFalse) Then
                                    f_Throw_Error("Le champ : " & oCubeChampRow.FieldName & " doit avoir une valeur pour l'option 'Texte si faux'", "", "CHAMP_OBLIGATOIRE", "")
                                    Exit Sub
                                End If

                                '---- Ajout des champs booleens 
                                oCubeChampBoolRow = _oSchemaCube.dtCubeChamp.FindByFieldName(oCubeChampRow.BoolFieldName)
                                ' The boolean expression is taken from List_SQLSelect, then
                                ' Cube_SQLSelect, then alias.BoolFieldName. CASE has no ELSE, so
                                ' values other than 1 and 0 give NULL. If the bool row is missing,
                                ' nothing is selected.
                                If Not oCubeChampBoolRow Is Nothing Then
                                    If Not String.IsNullOrEmpty(oCubeChampBoolRow.List_SQLSelect.Trim) Then
                                        _SelectText += oCubeChampRow.FieldName + " = CASE " + oCubeChampBoolRow.List_SQLSelect + " WHEN 1 THEN '" + oCubeChampRow.TextTrue.Replace("'", "''") + "' WHEN 0 THEN '" + oCubeChampRow.TextFalse.Replace("'", "''") + "' END,"
                                    ElseIf Not String.IsNullOrEmpty(oCubeChampBoolRow.Cube_SQLSelect.Trim) Then
                                        _SelectText += oCubeChampRow.FieldName + " = CASE " + oCubeChampBoolRow.Cube_SQLSelect + " WHEN 1 THEN '" + oCubeChampRow.TextTrue.Replace("'", "''") + "' WHEN 0 THEN '" + oCubeChampRow.TextFalse.Replace("'", "''") + "' END,"
                                    Else
                                        _SelectText += oCubeChampRow.FieldName + " = CASE " + strAlias + "." + oCubeChampRow.BoolFieldName + " WHEN 1 THEN '" + oCubeChampRow.TextTrue.Replace("'", "''") + "' WHEN 0 THEN '" + oCubeChampRow.TextFalse.Replace("'", "''") + "' END,"
                                    End If

                                End If

                            Else
                                ' Columns outside any display table try the formula, then
                                ' Cube_SQLSelect, then alias.CodColumn renamed to the field name,
                                ' then the raw field.
                                If oCubeChampRow.List_InDisplayTable = False Then
                                    ' Champ calculé generé par l'advantageformula ou champ brut 
                                    If Not String.IsNullOrEmpty(oCubeChampRow.List_SQLSelect.Trim) Then ' avantage formula
                                        _SelectText += oCubeChampRow.List_SQLSelect + " AS " + oCubeChampRow.FieldName + ","

                                    ElseIf Not String.IsNullOrEmpty(oCubeChampRow.Cube_SQLSelect.Trim) Then
                                        _SelectText += oCubeChampRow.Cube_SQLSelect + " AS " + oCubeChampRow.FieldName + ","
                                    ElseIf Not String.IsNullOrEmpty(oCubeChampRow.CodColumn.Trim) Then
                                        _SelectText += vbCrLf + strAlias + "." + oCubeChampRow.CodColumn + " AS " + oCubeChampRow.FieldName + ","
                                    Else
                                        _SelectText += vbCrLf + strAlias + "." + oCubeChampRow.FieldName + ","
                                    End If

                                Else
                                    If oCubeChampRow.DisplayTableId = 109 Then ' axe temporel
                                        If String.IsNullOrEmpty(oCubeChampRow.CodColumn.Trim) = True Then
                                            f_Throw_Error("Le champ : " & oCubeChampRow.FieldName & " doit avoir une valeur pour l'option 'Code'", "", "CHAMP_OBLIGATOIRE", "")
                                            Exit Sub
                                        End If
                                        If String.IsNullOrEmpty(oCubeChampRow.Typ_Generique.Trim) = True Then
                                            f_Throw_Error("Le champ : " & oCubeChampRow.FieldName & " doit avoir une valeur pour l'option 'TypGenerique'", "", "CHAMP_OBLIGATOIRE", "")
                                            Exit Sub
                                        End If
                                        ' Default alias is "disp_" plus the lowercased generic
                                        ' type.
                                        If String.IsNullOrEmpty(oCubeChampRow.DisplayAlias.Trim) = True Then
                                            strShortAlias = "disp_" + oCubeChampRow.Typ_Generique.ToLower
                                        Else
                                            strShortAlias = oCubeChampRow.DisplayAlias
                                        End If

                                        _SelectText += vbCrLf + strShortAlias + "." + oCubeChampRow.FieldName + ","
                                        ' Joins the generic table on TypeCode, Typ_Generique and
                                        ' CodColumn. Typ_Generique and CodColumn are inserted as
                                        ' written, with CodColumn unqualified.
                                        _Joints += vbCrLf + "LEFT OUTER JOIN " + strShortAlias + " ON " + strAlias + ".TypeCode = " + strShortAlias + ".MillesimeLg AND " + strShortAlias + ".MillesimeKind = " + oCubeChampRow.Typ_Generique + " AND " + oCubeChampRow.CodColumn + " = " + strShortAlias + ".MillesimeCode"

                                    Else
                                        ' Champ provenant d'une table
                                        If oCubeChampRow.DisplayTableId <= 255 Then
                                            ' Default alias "disp_" plus the id. The default code
                                            ' column is "Code" plus the field name minus its first
                                            ' four characters, so "Cod_Pays" gives "CodePays".
                                            strDefaultJointAlias = _oSchema.Get_NomTable(oCubeChampRow.DisplayTableId)
                                            If String.IsNullOrEmpty(oCubeChampRow.DisplayAlias.Trim) = True Then
                                                strShortAlias = "disp_" + CStr(oCubeChampRow.DisplayTableId)
                                            Else
                                                strShortAlias = oCubeChampRow.DisplayAlias
                                            End If
                                            ' CodColumn overrides the derived code column, and the
                                            ' display column then defaults to the code column.
                                            If String.IsNullOrEmpty(oCubeChampRow.CodColumn.Trim) = False Then
                                                strCodColumn = oCubeChampRow.CodColumn
                                            Else
                                                strCodColumn = "Code" + oCubeChampRow.FieldName.Substring(4)
                                            End If

                                            If String.IsNullOrEmpty(oCubeChampRow.DisplayColumn.Trim) = False Then
                                                strDisplayColumn = oCubeChampRow.DisplayColumn
                                            Else
                                                strDisplayColumn = strCodColumn
                                            End If

                                            ' "Disp" plus everything from the first underscore, so
                                            ' "Cod_Pays" gives "Disp_Pays". A display column
                                            ' without an underscore, such as the derived
                                            ' "CodePays", makes Substring(-1) throw.
                                            strDispColName = "Disp" + strDisplayColumn.Substring(strDisplayColumn.IndexOf("_"))

                                            ' The AS clause is omitted when the display name
                                            ' already equals the field name. TextNull replaces
                                            ' NULL through ISNULL, with quotes doubled.
                                            If String.IsNullOrEmpty(oCubeChampRow.TextNull.Trim) Then
                                                If strDispColName = oCubeChampRow.FieldName Then
                                                    _SelectText += strShortAlias + "." + strDispColName + ","
                                                Else
                                                    _SelectText += strShortAlias + "." + strDispColName + " AS " + oCubeChampRow.FieldName + ","
                                                End If
                                            Else
                                                _SelectText += vbCrLf + "ISNULL(" + strShortAlias + "." + strDispColName + ",'" + oCubeChampRow.TextNull.Replace("'", "''") + "') AS " + oCubeChampRow.FieldName + ","
                                            End If


                                            ' The parent columns follow the same rule as in
                                            ' AppendSelect: CodParent is the fact side and
                                            ' DisplayParent the display side, and either one alone
                                            ' fills both.
                                            strCodParentColumn = ""
                                            strDisplayParentColumn = ""
                                            If Not String.IsNullOrEmpty(oCubeChampRow.DisplayParent.Trim) Then
                                                strDisplayParentColumn = oCubeChampRow.DisplayParent
                                                If Not String.IsNullOrEmpty(oCubeChampRow.CodParent.Trim) Then
                                                    strCodParentColumn = oCubeChampRow.CodParent
                                                Else
                                                    strCodParentColumn = strDisplayParentColumn
                                                End If
                                            ElseIf Not String.IsNullOrEmpty(oCubeChampRow.CodParent.Trim) Then
                                                strCodParentColumn = oCubeChampRow.CodParent
                                                strDisplayParentColumn = oCubeChampRow.CodParent
                                            End If

                                            ' Without a parent, the join's left side is
                                            ' List_SQLSelect, then Cube_SQLSelect, then alias.code
                                            ' column; vbCrLf between table and alias is plain
                                            ' whitespace in SQL.
                                            If String.IsNullOrEmpty(strCodParentColumn) Then
                                                If Not String.IsNullOrEmpty(oCubeChampRow.List_SQLSelect) Then
                                                    _Joints += vbCrLf + "LEFT OUTER JOIN " + strDefaultJointAlias + vbCrLf + strShortAlias + " ON " + oCubeChampRow.List_SQLSelect + " = " + strShortAlias + "." + strDisplayColumn
                                                ElseIf Not String.IsNullOrEmpty(oCubeChampRow.Cube_SQLSelect) Then
                                                    _Joints += vbCrLf + "LEFT OUTER JOIN " + strDefaultJointAlias + vbCrLf + strShortAlias + " ON " + oCubeChampRow.Cube_SQLSelect + " = " + strShortAlias + "." + strDisplayColumn
                                                Else
                                                    _Joints += vbCrLf + "LEFT OUTER JOIN " + strDefaultJointAlias + vbCrLf + strShortAlias + " ON " + strAlias + "." + strCodColumn + " = " + strShortAlias + "." + strDisplayColumn
                                                End If

                                            Else
                                                ' A parent adds a second equality, so the display
                                                ' row must match both the parent and the code.
                                                _Joints += vbCrLf + "LEFT OUTER JOIN " + strDefaultJointAlias + vbCrLf + strShortAlias + " ON " + strAlias + "." + strCodParentColumn + " = " + strShortAlias + "." + strDisplayParentColumn + " AND " + strAlias + "." + strCodColumn + " = " + strShortAlias + "." + strDisplayColumn

                                            End If

                                            ' Tables whose name starts with TabVolumeFacture also
                                            ' match TypeCode to TypeCod; other joins just get a
                                            ' trailing space.
                                            If strDefaultJointAlias.StartsWith("TabVolumeFacture") = True Then bFlagDem299 = True Else bFlagDem299 = False
                                            If bFlagDem299 = True Then
                                                ' DEM299
                                                _Joints += " AND " + strAlias + ".TypeCode = " + strShortAlias + ".TypeCod"
                                            Else
                                                _Joints += " "
                                            End If
                                        Else
                                            ' Champ d'une table utilisateur
                                            If Not String.IsNullOrEmpty(oCubeChampRow.List_SQLSelect.Trim) Then
                                                ' Ids above 255 get no join: the formula or the bare
                                                ' field name is selected.
                                                _SelectText += oCubeChampRow.List_SQLSelect + ","
                                            Else
                                                _SelectText += vbCrLf + oCubeChampRow.FieldName + ","
                                            End If

                                        End If

                                    End If
                                End If

                            End If
                        ' Every style other than Data is a measure, summed after AjusteFacts
                        ' rewrites it. A "grouping" anywhere in the expression sets the temporal
                        ' flag.
                        Case Else
                            If Not String.IsNullOrEmpty(oCubeChampRow.List_SQLSelect.Trim) Then
                                strParentExpression = AjusteFacts(oCubeChampRow.List_SQLSelect, _oDateFactory.NomSQL_AxeTemporel, _oCubeFactRow.Def_Measure_FieldName)
                                _SelectText += " SUM(" + strParentExpression + ") AS " + oCubeChampRow.FieldName + ","
                                If oCubeChampRow.List_SQLSelect.ToLower.Contains("grouping") Then bFlagAxeTemporel = True
                            Else
                                If Not String.IsNullOrEmpty(oCubeChampRow.Cube_SQLSelect.Trim) Then
                                    strParentExpression = AjusteFacts(oCubeChampRow.Cube_SQLSelect, _oDateFactory.NomSQL_AxeTemporel, _oCubeFactRow.Def_Measure_FieldName)
                                    _SelectText += " SUM(" + strParentExpression + ") AS " + oCubeChampRow.FieldName + ","
                                    If oCubeChampRow.Cube_SQLSelect.ToLower.Contains("grouping") Then bFlagAxeTemporel = True
                                Else
                                    ' Fields named grouping... are emitted as GROUPING(field);
                                    ' other plain measures are selected unaggregated from their
                                    ' alias.
                                    If oCubeChampRow.FieldName.ToLower.StartsWith("grouping") = True Then
                                        _SelectText += " GROUPING(" + oCubeChampRow.FieldName + ") AS " + oCubeChampRow.FieldName + ","
                                        bFlagAxeTemporel = True
                                    Else
                                        If Not String.IsNullOrEmpty(oCubeChampRow.CodColumn.Trim) Then
                                            _SelectText += vbCrLf + strAlias + "." + oCubeChampRow.CodColumn + " AS " + oCubeChampRow.FieldName + ","
                                        Else
                                            _SelectText += vbCrLf + strAlias + "." + oCubeChampRow.FieldName + ","
                                        End If

                                    End If
                                End If
                            End If

                    End Select

                End If


            End If
        Next

        ' Checked once after the loop, so a grouping table alias or group-by needs no grouping
        ' column.
        If _TableAlias.ToLower.Contains("grouping") OrElse _Group_SQLBy.ToLower.Contains("grouping") Then bFlagAxeTemporel = True

        If bFlagAxeTemporel Then
            ' Joins _TableName without an alias on the expression from
            ' GetAxeTemporelSqlExpression; it is added once however many columns set the flag.
            _Joints += vbCrLf + "LEFT OUTER JOIN " + _TableName + " ON AxeTemporelId = " + GetAxeTemporelSqlExpression() + vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Runs the built query. Demande counts rows using only _Joints and _Where. Aucune fills
    ''' as_Schema with the full select. Any other value builds and records the select text without
    ''' running it.
    ''' </summary>
    Private Sub ExecRequete(ByVal as_Schema As DataSet, ByVal ai_Demande As eDemandeRequeteSQL)

        ' Clears earlier results first, so a failed run leaves no stale count or fill.
        f_Raz_Result()

        If ai_Demande = eDemandeRequeteSQL.Demande Then
            Dim ordCommand As claDataCommand = _oDataObjectProvider.NewDataCommand

            ordCommand.CommandText = "SELECT COUNT(*)"
            ordCommand.CommandText += " FROM " + _TableName + " cube_0"
            ordCommand.CommandText += _Joints
            ordCommand.CommandText += " " + _Where

            ' Recorded before execution, so the last text is available even when the command
            ' fails; the error also receives it.
            _LastRequest = ordCommand.CommandText

            'Execute Request
            If ordCommand.ExecuteScalar = True Then
                ' Recupere le resultat de la requete
                _Result_Count = ordCommand.Result
            Else
                f_Throw_Error(ordCommand.ErrorMsg, ordCommand.CommandText, "", "")
            End If
            ordCommand = Nothing

        Else
            ' The full query shares the count's FROM, alias cube_0, joins and where, so both forms
            ' stay consistent.
            Dim odtAdapter As claDataAdapter = _oDataObjectProvider.NewDataAdapter()

            odtAdapter.SelectText = "SELECT " + _SelectText
            odtAdapter.SelectText += " FROM " + _TableName + " cube_0"
            odtAdapter.SelectText += _Joints
            odtAdapter.SelectText += " " + _Where

            odtAdapter.AddTableMappings("TabCube")


            _LastRequest = odtAdapter.SelectText

            'Execute Request
            If ai_Demande = eDemandeRequeteSQL.Aucune Then
                ' A failed fill raises f_Throw_Error with the adapter's message and the select
                ' text.
                If odtAdapter.Fill(as_Schema) = False Then ' Execution de la requete
                    f_Throw_Error(odtAdapter.ErrorMsg, odtAdapter.SelectText, "", "")
                End If
            End If
            odtAdapter = Nothing

        End If


    End Sub


#End Region '-------------------------------- Methods ------------------------------------------------------


End Class
