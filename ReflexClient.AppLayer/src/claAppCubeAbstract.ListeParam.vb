Imports ReflexClient.DataLayer
Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ''' <summary>
    ''' Database filter text handed to the data extractor as Filtre_Selection by
    ''' ListeCat_initFromTable.
    ''' </summary>
    Public ListParam_Filtre_Database As String



    ''' <summary>
    ''' Removes from the first table of p_ds every row whose Date falls outside the week range or
    ''' the weekday range in _criteresDate. Week numbers use the GregorianCalendar rule where week 1
    ''' is the first week with four days, and weeks start on Monday.
    ''' </summary>
    Private Sub FiltrerParJour(ByVal p_ds As DataSet)
        Dim _row As DataRow
        Dim [date] As Date
        Dim _cal As New Globalization.GregorianCalendar()
        Dim semaine As Integer
        Dim weekOfYaer As Integer
        Dim i, j As Integer
        Dim z, k As Integer

        ' An end week of 0 becomes 99, which means no upper limit. A start week of 0 sets no lower
        ' limit because week numbers start at 1. With both at 0, only January dates in week 53
        ' need the special test below, and they are kept.
        i = _criteresDate.Filtre_SemaineDeb
        j = _criteresDate.Filtre_SemaineFin
        If (j = 0) Then
            j = 99
        End If
        z = _criteresDate.Filtre_JourSemDeb
        ' Weekdays run from 1 for Monday to 7 for Sunday. A start of 0 and an end of 99 (set when
        ' the end is 0) accept every day.
        If _criteresDate.Filtre_JourSemFin = 0 Then k = 99 Else k = _criteresDate.Filtre_JourSemFin

        ' Select() returns a separate array of rows. Removing rows from the table therefore does
        ' not shift the indices this loop walks.
        Dim _dt() As DataRow = p_ds.Tables(0).Select()
        Dim Index As Integer
        While Index < _dt.Length
            _row = _dt(Index)
            [date] = _row.Item("Date")

            weekOfYaer = _cal.GetWeekOfYear([date], Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)

            ' A January date in week 53 belongs to the last week of the previous year. It is kept
            ' only when no start week is set or the range is exactly 53 to 53. For example, with
            ' weeks 1 to 10 such a date is removed.
            If [date].Month = 1 AndAlso weekOfYaer >= 53 Then
                If i > 0 AndAlso (i <> 53 OrElse j <> 53) Then
                    GoTo removeCurRow
                End If
            ElseIf weekOfYaer < i OrElse weekOfYaer > j Then
                GoTo removeCurRow
            End If

            semaine = CType([date].DayOfWeek, Integer)
            ' DayOfWeek counts Sunday as 0. It is moved to 7 so the range check sees Sunday as the
            ' last day.
            If [date].DayOfWeek = 0 Then semaine = 7
            If semaine < z OrElse semaine > k Then
                GoTo removeCurRow
            End If
            GoTo next_column

removeCurRow:
            p_ds.Tables(0).Rows.Remove(_row)
next_column:
            Index += 1

        End While
    End Sub

    ''' <paramref="p_ColumnName">FrLivraisons.CodCommerc</paramref>
    Protected Function f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(p_ColumnName As String) As String
        ' Builds " AND (col In ('a','b'))" from the list in Filtre_Commerciaux_ou_Acheteurs, whose
        ' entries are split on | or ;. For example, "A1|B2; C3" gives " AND (col In
        ' ('A1','B2','C3'))". An empty filter returns "", so no condition is added.
        Dim sep() As Char = "|;".ToCharArray
        Dim ListCommerciauxPostes() As String, IndexPoste As Integer

        Dim Filtre_SQL_Where As String
        Dim CodDePoste As String

        If Filtre_Commerciaux_ou_Acheteurs.Length = 0 Then Return ""
        ListCommerciauxPostes = Filtre_Commerciaux_ou_Acheteurs.Split(sep)
        Filtre_SQL_Where = " AND (" & p_ColumnName & " In ("
        For IndexPoste = 0 To ListCommerciauxPostes.Length - 1
            CodDePoste = ListCommerciauxPostes(IndexPoste)
            CodDePoste = CodDePoste.TrimStart.TrimEnd
            ' A comma is added before every code except the first, which is found by the text
            ' still ending with the opening parenthesis.
            If Not Filtre_SQL_Where.TrimEnd.EndsWith("(") Then Filtre_SQL_Where &= ","
            ' Single quotes inside a code are doubled so it stays one SQL string literal. An empty
            ' entry, such as one after a trailing ;, yields ''.
            Filtre_SQL_Where &= "'" & CodDePoste.Replace("'", "''") & "'"
        Next
        Filtre_SQL_Where &= "))"
        Return Filtre_SQL_Where
    End Function

    ''' <summary>Les groupes de champs du cube, pour les listes.</summary>
    Public Function ListeParam_Get_table_Groupes() As dsListeConfig.dtListeGroupeDataTable
        Dim dt As New dsListeConfig.dtListeGroupeDataTable
        ' Copies every cube group into a list group row. A null LongName falls back to the
        ' GroupName, a null ParentName to an empty parent, and a null Position to 0.
        For Each oRowGroupe As Common.dsCubeSchema.dtCubeGroupeRow In _dsCubeSchema.dtCubeGroupe.Rows
            Dim oRow As dsListeConfig.dtListeGroupeRow = dt.NewdtListeGroupeRow
            oRow.GroupName = oRowGroupe.GroupName
            oRow.LongName = If(oRowGroupe.IsNull("LongName"), oRowGroupe.GroupName, oRowGroupe.LongName)
            oRow.ParentName = If(oRowGroupe.IsNull("ParentName"), "", oRowGroupe.ParentName)
            oRow.Position = If(oRowGroupe.IsNull("Position"), 0, oRowGroupe.Position)
            dt.AdddtListeGroupeRow(oRow)
        Next
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Builds the list field table from cube fields that have a list SQL select or are shown in the
    ''' cube table, ordered by List_Sort_Ordre. Each field's join target, names and SQL are
    ''' resolved, and the list-only attributes are reset.
    ''' </summary>
    Public Function ListeParam_Get_table_Champs() As dsListeConfig.dtListeChampDataTable

        Dim new_Champ As dsListeConfig.dtListeChampRow
        Dim level As Boolean
        Dim ListColRow As Common.dsCubeSchema.dtCubeChampRow

        ListeParam_Get_table_Champs = New dsListeConfig.dtListeChampDataTable
        Dim vwChamps As New DataView(_dsCubeSchema.dtCubeChamp) With {.RowFilter = "List_SQLSelect is not null OR Cube_InDisplayTable <> False"}
        vwChamps.Sort = "List_Sort_Ordre"
        For Each rowView As DataRowView In vwChamps
            ListColRow = CType(rowView.Row, Common.dsCubeSchema.dtCubeChampRow)

            new_Champ = ListeParam_Get_table_Champs.AddNewRow(ListColRow.FieldName)
            new_Champ.GroupName = ListColRow.GroupName
            new_Champ.id_Style = ListColRow.List_Id_Style
            new_Champ.GridEnabled = ListColRow.List_GridEnabled
            new_Champ.FilterEnabled = ListColRow.List_FilterEnabled
            new_Champ.SumVisible = ListColRow.List_SumVisible
            new_Champ.Width = ListColRow.List_Width
            new_Champ.DecimalDigits = ListColRow.List_DecimalDigits
            new_Champ.PickerPosition = ListColRow.Position
            new_Champ.Typ_Generique = ListColRow.Typ_Generique
            new_Champ.Order = -1

            ' level is the inverse of List_InDisplayTable. The False branch handles fields shown
            ' through the display table; the True branch handles fields marked IsCubeTableField.
            If ListColRow.List_InDisplayTable Then
                level = False
            Else
                level = True
            End If
            If level = False Then
                If ListColRow.DisplayTableId > 0 Then
                    new_Champ.JoinTable = oDataBase.Schema.Get_NomTable(ListColRow.DisplayTableId)
                Else
                    new_Champ.JoinTable = ""
                End If


                new_Champ.TableAlias = ListColRow.DisplayAlias

                new_Champ.IsCubeTableField = False
            Else
                ' For cube table fields, DisplayTableId wins over JoinTableId. JoinAlias is used
                ' as the alias in every case, even when no join table applies.
                If ListColRow.DisplayTableId > 0 Then
                    new_Champ.JoinTable = oDataBase.Schema.Get_NomTable(ListColRow.DisplayTableId)
                    new_Champ.TableAlias = ListColRow.JoinAlias
                Else
                    If ListColRow.JoinTableId > 0 Then
                        new_Champ.JoinTable = oDataBase.Schema.Get_NomTable(ListColRow.JoinTableId)
                        new_Champ.TableAlias = ListColRow.JoinAlias
                    Else
                        new_Champ.TableAlias = ListColRow.JoinAlias
                        new_Champ.JoinTable = ""
                    End If
                End If

                new_Champ.IsCubeTableField = True
            End If
            new_Champ.CodColumn = ListColRow.CodColumn

            new_Champ.JoinColumn = ListColRow.DisplayColumn
            new_Champ.CodParent = ListColRow.CodParent
            new_Champ.JoinParent = ListColRow.DisplayParent
            ' CodParent and JoinParent each fall back to the other when empty. A field that has
            ' only one parent value gets it on both sides.
            If String.IsNullOrEmpty(new_Champ.JoinParent) Then
                new_Champ.JoinParent = ListColRow.CodParent
            End If

            If String.IsNullOrEmpty(new_Champ.CodParent) Then
                new_Champ.CodParent = ListColRow.DisplayParent

            End If

            ' Empty list texts fall back to the cube's CondensedShortName and Cube_LongName.
            ' Keywords are replaced further down, after this choice.
            If String.IsNullOrEmpty(ListColRow.List_HeaderText) Then
                new_Champ.HeaderText = ListColRow.CondensedShortName
            Else
                new_Champ.HeaderText = ListColRow.List_HeaderText
            End If

            If String.IsNullOrEmpty(ListColRow.List_LongName) Then
                new_Champ.LongName = ListColRow.Cube_LongName
            Else
                new_Champ.LongName = ListColRow.List_LongName
            End If
            ' The list SQL select wins over the cube one. When both are blank or only spaces, the
            ' field gets an empty select.
            If String.IsNullOrEmpty(ListColRow.List_SQLSelect.Trim) = False Then
                new_Champ.SQLSelect = ListColRow.List_SQLSelect
            ElseIf String.IsNullOrEmpty(ListColRow.Cube_SQLSelect.Trim) = False Then
                new_Champ.SQLSelect = ListColRow.Cube_SQLSelect

            Else

                new_Champ.SQLSelect = ""
            End If


            new_Champ.SQLTrue = ""
            new_Champ.SQLFalse = ""
            new_Champ.DateTimeKind = 0
            new_Champ.Operat = ListColRow.Cube_Operat
            new_Champ.OperandA = ListColRow.Cube_OperandA
            new_Champ.OperandB = ListColRow.Cube_OperandB
            new_Champ.Expression = ListColRow.Cube_Expression
            new_Champ.HeaderText = Mesure_Remplacer_MotsCles_Nom(new_Champ.HeaderText)
            new_Champ.LongName = Mesure_Remplacer_MotsCles_Nom(new_Champ.LongName)
            new_Champ.Num_Champ = 0
            new_Champ.Id_Meta_List = 0
            new_Champ.Checked = False
            ' Required starts False here. Verifier_FROM_Champs sets it later for fields used as
            ' operands when the list is filled.
            new_Champ.Required = False
            new_Champ.ColumnName = ""
            new_Champ.ColumnCast = False
            new_Champ.FilterText = ""

        Next
    End Function

    ''' <summary>
    ''' Marks the cube's default list columns in p_dt_Champs through SelectField, with 0-based
    ''' indices in Display_Order. Three columns get 0, 1 and 2.
    ''' </summary>
    Public Sub ListeParam_Init_table_Champs(ByRef p_dt_Champs As dsListeConfig.dtListeChampDataTable)

        Dim vw As DataView
        Dim row As dsCubeSchema.dtListColumnsRow
        Dim idx As Integer = -1

        vw = New DataView(_dsCubeSchema.dtListColumns)
        vw.RowFilter = ""
        vw.Sort = "Display_Order"
        For Each rowView As DataRowView In vw
            row = CType(rowView.Row, dsCubeSchema.dtListColumnsRow)
            idx += 1
            p_dt_Champs.SelectField(row.FieldName, idx)
        Next

    End Sub

    ''' <summary>
    ''' Always returns exactly three entries, one per sort level. An unset level stays empty, so
    ''' each index keeps its meaning as first, second or third key.
    ''' </summary>
    Public Function ListeParam_Get_SortFieldName() As String()
        Dim Fields() As String = {"", "", ""}
        If String.IsNullOrEmpty(_rowCubeInfo.List_Sort_FieldName1) = False Then
            Fields(0) = _rowCubeInfo.List_Sort_FieldName1
        End If
        If String.IsNullOrEmpty(_rowCubeInfo.List_Sort_FieldName2) = False Then
            Fields(1) = _rowCubeInfo.List_Sort_FieldName2
        End If
        If String.IsNullOrEmpty(_rowCubeInfo.List_Sort_FieldName3) = False Then
            Fields(2) = _rowCubeInfo.List_Sort_FieldName3
        End If
        Return Fields
    End Function

    ''' <summary>Les champs de la liste par défaut du cube, dans leur ordre d'affichage.</summary>
    Public Function ListeParam_Get_SelectFieldName() As String()
        ' Uses the same Display_Order as ListeParam_Init_table_Champs, so both give the default
        ' columns in the same sequence.
        Dim vw As New DataView(_dsCubeSchema.dtListColumns) With {.Sort = "Display_Order"}
        Return (From rowView As DataRowView In vw Select CStr(rowView("FieldName"))).ToArray()
    End Function

    Public Function ListeParam_Get_BreakFieldName() As String
        If String.IsNullOrEmpty(_rowCubeInfo.List_Break_FieldName) = False Then
            Return _rowCubeInfo.List_Break_FieldName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Counts rows without loading them. The category list is set first, then the extractor runs
    ''' with no target dataset in CompterLignes mode, and the count is read from
    ''' _oDataCube.Result_Count.
    ''' </summary>
    Public Function ListeParam_Get_RowCount(dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer

        Dim _dt_Champs As dsListeConfig.dtListeChampDataTable
        _dt_Champs = dt_Champs
        ListeCat_initFromTable(_dt_Champs)
        _oDataExtractor.ListParam_Fill_Cube(Nothing, dt_Champs, eDemandeRequeteSQL.CompterLignes)
        Return _oDataCube.Result_Count
    End Function

    ''' <summary>
    ''' The order matters. Operand fields are flagged Required before the extractor builds its
    ''' query, and computed columns are added to ds_Liste only after it has been filled.
    ''' </summary>
    Public Overridable Sub ListeParam_Fill_Liste(ds_Liste As DataSet, dt_Champs As dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)

        Verifier_FROM_Champs(dt_Champs)
        ListeCat_initFromTable(dt_Champs)
        _oDataExtractor.ListParam_Fill_Cube(ds_Liste, dt_Champs, p_Demande_Requete)
        Ajouter_Table_manquante(ds_Liste, dt_Champs)

    End Sub
    ''' <summary>
    ''' Prepares _oDataExtractor for one query. The category list is replaced with the field names
    ''' in Display_Order, filters and date criteria are copied, and localized placeholder texts are
    ''' set.
    ''' </summary>
    Private Sub ListeCat_initFromTable(p_dt_Champs As dsListeConfig.dtListeChampDataTable)
        Dim ligneChamp As dsListeConfig.dtListeChampRow
        Dim ChampView As DataView
        ' New lists are created on each call, so fields or filters from an earlier request do not
        ' carry over.
        _oDataExtractor.ListeCat = New List(Of String)
        _oDataExtractor.ListeCatFilter = New List(Of String)

        ChampView = New DataView(p_dt_Champs)
        ChampView.RowFilter = ""
        ChampView.Sort = "Display_Order"
        For Each champRowView As DataRowView In ChampView
            ligneChamp = CType(champRowView.Row, dsListeConfig.dtListeChampRow)
            _oDataExtractor.ListeCat.Add(ligneChamp.FieldName)
        Next

        _oDataExtractor.Filtre_Selection = ListParam_Filtre_Database
        _oDataExtractor.Filtre_Specifique = Filtre_Specifique
        _oDataExtractor.DateFactory.Criteres = _criteresDate

        ' Aucun, Inconnu and NR are wrapped in square brackets around the localized text. Non
        ' Clôturé is used as returned.
        _oDataExtractor.Text_Aucun = "[" & Loc.GetText(Asy.IdRes, "[Aucun]", "", New String() {}) & "]"
        _oDataExtractor.Text_Inconnu = "[" & Loc.GetText(Asy.IdRes, "[Inconnu]", "", New String() {}) & "]"
        _oDataExtractor.Text_NonRenseigne = "[" & Loc.GetText(Asy.IdRes, "[NR]", "[NR]", New String() {}) & "]"
        _oDataExtractor.Text_NonCloture = Loc.GetText(Asy.IdRes, "[Non Clôturé]", "", New String() {})

    End Sub
End Class
