Imports System.Data.SqlClient
Imports ReflexClient.Common

Imports ReflexClient.Controls
Imports ReflexClient.ClientApp.ClientLibs

''' <summary>
''' Classe CubeExtractor
''' </summary>

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

#Region "Private members"

    ''' <summary>
    ''' Schema lookup used to turn a display table id into its table name and to get the primary-key
    ''' flag for joins.
    ''' </summary>
    Private _SchemaBase As Common.claSchemaBase

    ''' <summary>
    ''' Dataset whose dtCubeChamp table holds the field definitions read by FieldName.
    ''' </summary>
    Private _dtCubeInfo As dsCubeSchema

    ''' <summary>
    ''' Field keys to extract; their order fixes the order of the generated columns.
    ''' </summary>
    Private _lstFieldsDef As List(Of String)

    ''' <summary>
    ''' SELECT, JOIN and GROUP BY fragments are built up with &amp;= by the methods here, and
    ''' nothing in this file clears them between builds.
    ''' </summary>
    Private _selectSQL As String
    Private _joinSQL As String
    Private _groupBySQL As String

#End Region


#Region "Datacube Dates.."


    ''' <summary>
    ''' Appends the time-axis column to both the SELECT and GROUP BY buffers. It turns off loading
    ''' when no time-axis field name is set, so an empty name can never produce a fragment.
    ''' </summary>
    Private Sub Build_Axe_Temporel_SQL(ByVal bLoadAxeTemporel As eDemandeRequeteSQL)

        Dim sqlSelect As String
        ' Trimming first means a name made only of spaces counts as empty.
        Dim nCriteresFrom As Integer = _dateFactory.Criteres.NomChamp_AxeTemporel.Trim.Length

        If nCriteresFrom = 0 Then
            ' Forces the load flag off so the check below skips the time axis.
            _dateFactory.Criteres.Charger_AxeTemporel = False
        End If

        If _dateFactory.Criteres.Charger_AxeTemporel Then
            sqlSelect = _dateFactory.Construire_SQL_Select_Axe_Temporel()
            Me._selectSQL &= sqlSelect & cProjectInfos.sAutoCrLf
            ' The same expression goes into GROUP BY because every non-aggregated selected column
            ' has to be grouped.
            Me._groupBySQL &= sqlSelect & cProjectInfos.sAutoCrLf
        End If

    End Sub

#End Region

#Region "Cube columns extraction"

    ''' <summary>
    ''' Walks _lstFieldsDef in order and looks up each key in dtCubeChamp. Each matching row appends
    ''' fragments to _selectSQL, _groupBySQL and _joinSQL, so output column order follows the list
    ''' order. A calculated-field row (HS_SQLSelect set) takes precedence; otherwise Cube_CatStyle
    ''' picks the branch. A validation failure calls f_Throw_Error and then Return, which stops the
    ''' whole loop and leaves the fragments added so far in the buffers.
    ''' </summary>
    Private Sub _DataCubeExtractColumns(ByVal bLoadAxeTemporel As eDemandeRequeteSQL)

        Dim sKey As String = ""
        Dim dtRow As dsCubeSchema.dtCubeChampRow

        'objet table
        Dim sAliasTablePrincipale As String = ""

        'objet table
        Dim sAliasTableAssoc As String = ""
        Dim sTableAssoc As String = ""

        Dim sChampPrincipal As String = ""
        Dim sChampAssoc As String = ""

        'objet table
        Dim sChampSecondaire As String = "" 'parent de la table principale
        ' These locals are declared outside the loop, so their values carry from one field to the
        ' next unless they are reassigned.
        Dim sSecondTableAlias As String = "" 'parent de la table principale

        Dim sAliasChampAssoc As String = ""

        Dim bPk As Boolean = False

        Dim sChaineSelect As String

        For Each sKey In _lstFieldsDef

            ' Keys with no matching row return Nothing and are skipped without any error.
            dtRow = Me._dtCubeInfo.dtCubeChamp.FindByFieldName(sKey)

            If dtRow IsNot Nothing Then

                ' Calculated mode copies the precomputed HS_ fragments as they are and ignores the
                ' category style.
                If Not String.IsNullOrEmpty(dtRow.HS_SQLSelect) Then
                    '***************************************************
                    '* Mode champ calculé
                    '***************************************************

                    Me._selectSQL &= cProjectInfos.sAutoCrLf & dtRow.HS_SQLSelect.Trim

                    ' The test uses TrimEnd, so a trailing semicolon followed by spaces is also
                    ' found and no second semicolon is added.
                    If Not dtRow.HS_SQLSelect.TrimEnd().EndsWith(";") Then
                        Me._selectSQL &= ";"
                    End If

                    Me._groupBySQL &= cProjectInfos.sAutoCrLf & dtRow.HS_SQLGroupBy.Trim

                    If Not dtRow.HS_SQLGroupBy.TrimEnd().EndsWith(";") Then
                        Me._groupBySQL &= ";"
                    End If

                    ' Unlike the select and group-by fragments, the join fragment gets no
                    ' semicolon terminator.
                    Me._joinSQL &= cProjectInfos.sAutoCrLf & dtRow.HS_SQLJoin.Trim

                Else
                    '***************************************************
                    '* Mode champ stocké
                    '***************************************************

                    '*********************************************
                    '* Table 1
                    '*********************************************

                    If String.IsNullOrEmpty(dtRow.JoinAlias.Trim) Then
                        ' With no JoinAlias set, the column is read from the main table under the
                        ' fixed alias T1.
                        sAliasTablePrincipale = "T1"
                    Else
                        sAliasTablePrincipale = dtRow.JoinAlias
                    End If

                    If String.IsNullOrEmpty(dtRow.CodColumn.Trim) Then
                        ' With no CodColumn, the field key itself is used as the SQL column name.
                        sChampPrincipal = sKey
                    Else
                        sChampPrincipal = dtRow.CodColumn
                    End If

                    '*********************************************
                    '* Colonne
                    '*********************************************

                    Select Case dtRow.Cube_CatStyle

                        Case eCubeCatStyle.cciCatDataColumn

                            ' Rows with display table id 109 are handed to
                            ' Build_Extract_Columns_Tracker with the resolved alias and column.
                            ' The loop then moves on, so none of the generic column code runs for
                            ' them.
                            If dtRow.DisplayTableId = 109 Then
                                '****************************************************************************
                                '* Ajouter la liste des champs qui composent le tracker si le cluster 
                                '* est utilisé
                                '****************************************************************************

                                Me.Build_Extract_Columns_Tracker(dtRow, sAliasTablePrincipale, sChampPrincipal)

                                Continue For

                            Else
                                If String.IsNullOrEmpty(dtRow.Cube_DisplayFieldName.Trim) Then

                                    ' A positive display table id with no display field name is a
                                    ' configuration error. Zero or a negative id instead means a
                                    ' plain column with no translation.
                                    If dtRow.DisplayTableId > 0 Then
                                        f_Throw_Error("Champ cube '" & dtRow.FieldName & "' : merci de saisir un champ d'affichage (Display Field Name) !", "", "Extraction du cube", "")
                                        Return
                                    Else
                                        '***************************************************
                                        '* Le champ a été spécifié via la chaîne de sélection
                                        '***************************************************

                                        If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect.Trim) Then
                                            ' The custom expression is aliased with the key in
                                            ' SELECT, but GROUP BY gets it without the alias,
                                            ' since an alias is not valid there.
                                            Me._selectSQL &= dtRow.Cube_SQLSelect & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                            Me._groupBySQL &= dtRow.Cube_SQLSelect & cProjectInfos.sAutoCrLf
                                        Else
                                            ' An alias is added only when the column name differs
                                            ' from the key, because otherwise the result column
                                            ' already carries the key's name.
                                            If sChampPrincipal = sKey Then
                                                Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf
                                            Else
                                                Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                            End If

                                            Me._groupBySQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf

                                        End If

                                        Continue For

                                    End If

                                Else
                                    '***************************************************************
                                    '*  On spécifie une table / Translation
                                    '***************************************************************

                                    If dtRow.DisplayTableId > 255 Then

                                        '***************************************************************
                                        '* Display Table avec translation incluse (Tracker Child Category)
                                        '***************************************************************

                                        If sChampPrincipal = sKey Then
                                            ' Ids above 255 take their translated text from
                                            ' Cube_DisplaySQLSelect, placed after the code column.
                                            ' No join is added, and only the code column is
                                            ' grouped.
                                            Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf & dtRow.Cube_DisplaySQLSelect & cProjectInfos.sAutoCrLf
                                        Else
                                            Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf & dtRow.Cube_DisplaySQLSelect & cProjectInfos.sAutoCrLf
                                        End If

                                        Me._groupBySQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf
                                        Continue For
                                    End If

                                    ' From here on the id is known to be nonzero, because the
                                    ' above-255 case has already continued the loop.
                                    If dtRow.DisplayTableId = 0 Then
                                        f_Throw_Error("Champ cube '" & dtRow.FieldName & "' : merci de saisir une table d'affichage (Display Table Binding name) !", "", "Extraction du cube", "")
                                        Return
                                    End If

                                    sTableAssoc = Me._SchemaBase.Get_NomTable(CInt(dtRow.DisplayTableId))

                                    If String.IsNullOrEmpty(dtRow.DisplayAlias.Trim) Then
                                        ' Without a display alias, one is built from the id, e.g.
                                        ' id 42 gives TMP_T1_42.
                                        sAliasTableAssoc = "TMP_T1_" & CInt(dtRow.DisplayTableId)
                                    Else
                                        sAliasTableAssoc = dtRow.DisplayAlias
                                    End If

                                    If Not String.IsNullOrEmpty(dtRow.DisplayColumn.Trim) Then
                                        sChampAssoc = dtRow.DisplayColumn
                                    Else
                                        ' With no display column given, the associated table is
                                        ' joined on the same column name as the main table.
                                        sChampAssoc = sChampPrincipal 'field name
                                    End If

                                    ' Keeps everything from the first underscore onward,
                                    ' underscore included. For example, CL_Name gives IndexOf 2,
                                    ' then _Name, then TMPS__Name. A name with no underscore gives
                                    ' IndexOf -1, and Substring throws.
                                    sAliasChampAssoc = "TMPS_" & sChampAssoc.Substring(sChampAssoc.IndexOf("_"))

                                    ' The code column is still selected even though a translated
                                    ' label follows, so the result keeps both the code and its
                                    ' text.
                                    If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect.Trim) Then
                                        Me._selectSQL &= dtRow.Cube_SQLSelect & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                    ElseIf sChampPrincipal = sKey Then
                                        Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf
                                    Else
                                        Me._selectSQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                    End If

                                    '***************************************************
                                    '* Ajouter la translation de l'information
                                    '***************************************************

                                    If String.IsNullOrEmpty(dtRow.TextNull.Trim) Then
                                        ' The translated text takes the display field name as its
                                        ' column alias, separate from the key used for the code.
                                        Me._selectSQL &= sAliasTableAssoc & "." & sAliasChampAssoc & " As [" & dtRow.Cube_DisplayFieldName & "]" & cProjectInfos.sAutoCrLf
                                    Else
                                        ' Single quotes in the null text are doubled so it stays a
                                        ' valid SQL literal. For example, N'importe becomes
                                        ' 'N''importe'.
                                        Me._selectSQL &= cProjectInfos.sAutoCrLf & "IsNull ( " & sAliasTableAssoc & "." & sAliasChampAssoc & ",'" & dtRow.TextNull.Replace("'", "''") & "') As [" & dtRow.Cube_DisplayFieldName & "]" & cProjectInfos.sAutoCrLf
                                    End If

                                    ' Both the code expression and the translated column are
                                    ' grouped, matching the two columns just selected.
                                    If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect.Trim) Then
                                        Me._groupBySQL &= cProjectInfos.sAutoCrLf & dtRow.Cube_SQLSelect & cProjectInfos.sAutoCrLf & sAliasTableAssoc & "." & sAliasChampAssoc & cProjectInfos.sAutoCrLf
                                    Else
                                        Me._groupBySQL &= cProjectInfos.sAutoCrLf & sAliasTablePrincipale & "." & sChampPrincipal & cProjectInfos.sAutoCrLf & sAliasTableAssoc & "." & sAliasChampAssoc & cProjectInfos.sAutoCrLf
                                    End If

                                    ' Reset for every field, so a parent link from an earlier
                                    ' field cannot leak into this join.
                                    sChampSecondaire = ""
                                    sSecondTableAlias = ""

                                    ' DisplayParent names the column on the associated table, and
                                    ' CodParent names the one on the main table. If only one is
                                    ' set, the same name is used on both sides.
                                    If Not String.IsNullOrEmpty(dtRow.DisplayParent.Trim) Then
                                        'Code Mgr de la table associée
                                        sSecondTableAlias = dtRow.DisplayParent

                                        If Not String.IsNullOrEmpty(dtRow.CodParent.Trim) Then
                                            sChampSecondaire = dtRow.CodParent
                                        Else
                                            sChampSecondaire = sSecondTableAlias
                                        End If

                                    ElseIf Not String.IsNullOrEmpty(dtRow.CodParent.Trim) Then
                                        'ID SQLDMO
                                        sChampSecondaire = dtRow.CodParent
                                        sSecondTableAlias = dtRow.CodParent
                                    End If

                                    '***************************************************
                                    '* Ajouter la jointure
                                    '***************************************************

                                    If String.IsNullOrEmpty(sChampSecondaire) Then
                                        ' Each join fragment starts with a comma and the table
                                        ' name, then puts the alias and its On condition on the
                                        ' next line.
                                        If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect) Then
                                            Me._joinSQL &= ", " & sTableAssoc & cProjectInfos.sAutoCrLf & sAliasTableAssoc & " On " & dtRow.Cube_SQLSelect & "=" & sAliasTableAssoc & "." & sChampAssoc
                                        Else
                                            Me._joinSQL &= ", " & sTableAssoc & cProjectInfos.sAutoCrLf & sAliasTableAssoc & " On " & sAliasTablePrincipale & "." & sChampPrincipal & "=" & sAliasTableAssoc & "." & sChampAssoc
                                        End If
                                    Else
                                        ' With a parent link, the join matches on the parent
                                        ' column first and then on the code column, so a code is
                                        ' matched only within its parent.
                                        Me._joinSQL &= ", " & sTableAssoc & cProjectInfos.sAutoCrLf & sAliasTableAssoc & " On " & sAliasTablePrincipale & "." & sChampSecondaire & "=" & sAliasTableAssoc & "." & sSecondTableAlias & " And " & sAliasTablePrincipale & "." & sChampPrincipal & "=" & sAliasTableAssoc & "." & sChampAssoc
                                    End If

                                    ' Tables whose name starts with the translation prefix always
                                    ' get the extra Cod condition. For other tables, the flag
                                    ' comes from the schema's primary-key lookup on the display
                                    ' table id.
                                    If sTableAssoc.StartsWith(cCommonSchema.Prefixe_Table_Trans) Then
                                        bPk = True
                                    Else
                                        Me._SchemaBase.Get_PrimaryKeyTable(CInt(dtRow.DisplayTableId), bPk)
                                    End If

                                    If bPk Then
                                        ' Adds Cod equality between the main and associated
                                        ' tables. This branch continues without the trailing line
                                        ' break that the other branch appends.
                                        Me._joinSQL &= " And " & sAliasTablePrincipale & ".Cod=" & sAliasTableAssoc & ".Cod"
                                        Continue For
                                    End If

                                    Me._joinSQL &= cProjectInfos.sAutoCrLf

                                    Continue For

                                End If

                            End If

                        ' Ids are turned into text so they group and sort as labels. Note that
                        ' this branch reads the column named by the key, not by CodColumn.
                        Case eCubeCatStyle.cciCatIdAndDigits

                            If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect.Trim) Then
                                sChaineSelect = dtRow.Cube_SQLSelect
                            ElseIf dtRow.Cube_CatDigits = 0 Then
                                ' Zero digits means no padding, so the value is converted with
                                ' Str.
                                sChaineSelect = "Str( " & sAliasTablePrincipale & "." & sKey & " )"
                            Else
                                ' Left-pads with twenty zeros and keeps the rightmost N
                                ' characters. For example, value 42 with 5 digits becomes 00042.
                                sChaineSelect = "Right( Replicate( '0', 20 ) + Convert( varchar, " & sAliasTablePrincipale & "." & sKey & " ), " & dtRow.Cube_CatDigits & " )"
                            End If

                            Me._selectSQL &= sChaineSelect & " As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                            ' The same expression is grouped without its alias.
                            Me._groupBySQL &= sChaineSelect & cProjectInfos.sAutoCrLf

                            Continue For

                        ' Bit-flag fields need a bit column name and both display texts. A missing
                        ' one stops the whole extraction, not just this field.
                        Case eCubeCatStyle.cciCatBoolBitFlag

                            If String.IsNullOrEmpty(dtRow.BoolFieldName) Then
                                f_Throw_Error("Champ cube '" & dtRow.FieldName & "' : merci de saisir le nom du champ binaire !", "", "Extraction du cube", "")
                                Return
                            End If

                            If String.IsNullOrEmpty(dtRow.TextTrue) Then
                                f_Throw_Error("Champ cube '" & dtRow.FieldName & "' : merci de saisir la valeur True !", "", "Extraction du cube", "")
                                Return
                            End If

                            If String.IsNullOrEmpty(dtRow.TextFalse) Then
                                f_Throw_Error("Champ cube '" & dtRow.FieldName & "' : merci de saisir la valeur False !", "", "Extraction du cube", "")
                                Return
                            End If

                            If Not String.IsNullOrEmpty(dtRow.Cube_SQLSelect.Trim) Then
                                ' The fragment begins with its own comma, unlike the other
                                ' branches. A value of 1 gives the True text, and any other value,
                                ' including NULL, falls to ELSE and gives the False text.
                                Me._selectSQL &= ", CASE WHEN " & dtRow.Cube_SQLSelect & " = 1 THEN '" & dtRow.TextTrue.Replace("'", "''") & "' ELSE '" & dtRow.TextFalse.Replace("'", "''") & "' END As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                Me._groupBySQL &= ", " & dtRow.Cube_SQLSelect & cProjectInfos.sAutoCrLf
                            Else
                                Me._selectSQL &= ", CASE WHEN " & sAliasTablePrincipale & "." & dtRow.BoolFieldName & " = 1 THEN '" & dtRow.TextTrue.Replace("'", "''") & "' ELSE '" & dtRow.TextFalse.Replace("'", "''") & "' END As [" & sKey & "]" & cProjectInfos.sAutoCrLf
                                Me._groupBySQL &= ", " & sAliasTablePrincipale & "." & dtRow.BoolFieldName & cProjectInfos.sAutoCrLf
                            End If

                        ' Any other category style adds nothing to the query, so such fields are
                        ' left out without an error.
                        Case Else

                    End Select

                End If

            End If
        Next

    End Sub

#End Region

End Class
