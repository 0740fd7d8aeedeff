Imports System.Globalization
Imports System.Windows
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot


#Region " Mesure Config "
    ''' <summary>
    ''' Turns every field of the loaded cube schema into a standard, generic measure row appended to
    ''' p_dt. Rows already in p_dt are kept. The final AcceptChanges leaves all rows Unchanged, so
    ''' the loaded rows are not later reported as additions.
    ''' </summary>
    Public Sub Mesure_Config_Charger_Calculees_Generiques_Depuis_Schema(ByRef p_dt As dsMesureConfig.dtMesureDataTable)

        Dim w_NewRow As dsMesureConfig.dtMesureRow
        Dim w_RowCubeChamp As dsCubeSchema.dtCubeChampRow
        ' An empty RowFilter and Sort leave the view unfiltered and in the table's own order, so
        ' every schema field is copied.
        Dim w_RowsCubeChamp As DataView = New DataView(_dsCubeSchema.dtCubeChamp)

        w_RowsCubeChamp.RowFilter = ""
        w_RowsCubeChamp.Sort = ""

        For Each w_RowView As DataRowView In w_RowsCubeChamp
            w_RowCubeChamp = w_RowView.Row

            w_NewRow = p_dt.InitNewRow
            w_NewRow.Position = w_RowCubeChamp.Position
            w_NewRow.FieldName = w_RowCubeChamp.FieldName
            w_NewRow.ShortName = w_RowCubeChamp.ShortName
            w_NewRow.LongName = w_RowCubeChamp.Cube_LongName
            w_NewRow.GroupName = w_RowCubeChamp.GroupName
            ' GroupPath is derived from GroupName, so it must be set after GroupName;
            ' MesureRow_Charger keeps the same order for registry measures.
            w_NewRow.GroupPath = Get_Chemin_Groupe("", w_NewRow.GroupName)
            w_NewRow.Cube_Field = True
            w_NewRow.List_Field = False
            w_NewRow.Cube_DecimalDigits = CShort(w_RowCubeChamp.Cube_DecimalDigits)
            w_NewRow.id_Style = w_RowCubeChamp.Cube_MeasureStyle
            w_NewRow.Colorization = CInt(w_RowCubeChamp.Cube_Colorization)
            w_NewRow.OperandA = w_RowCubeChamp.Cube_OperandA
            w_NewRow.OperandB = w_RowCubeChamp.Cube_OperandB
            w_NewRow.Operat = w_RowCubeChamp.Cube_Operat
            w_NewRow.Expression = w_RowCubeChamp.Cube_SQLSelect
            w_NewRow.Standard = True
            w_NewRow.Generic = True
            p_dt.Rows.Add(w_NewRow)
        Next

        p_dt.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Builds one non-standard measure row for each registry entry under p_RacineMesure. The entry
    ''' value gives the index, and the key minus its last three characters gives the root that
    ''' MesureRow_Charger reads the other properties from. p_RacineFieldName then decides whether
    ''' the row is generic and which SetFieldName method builds its FieldName.
    ''' </summary>
    Public Sub Mesure_Config_Charger_Depuis_Registre(ByRef p_dt As dsMesureConfig.dtMesureDataTable, p_RacineMesure As String, p_RacineFieldName As String)

        Dim w_dsRegistre As New dsRegistre0
        Dim w_Rows As dsRegistre0.crms_registreRow()
        Dim w_NewRow As dsMesureConfig.dtMesureRow
        Dim w_NbRecords As Integer
        Dim w_i As Integer

        Call oDataBase.Registre.Fill_Liste_Registre(w_dsRegistre, p_RacineMesure)
        w_Rows = w_dsRegistre.crms_registre.Select("")

        If w_Rows.Length > 0 Then
            w_NbRecords = w_Rows.Length - 1
            For w_i = 0 To w_NbRecords
                w_NewRow = p_dt.InitNewRow
                w_NewRow.Index = Val(w_Rows(w_i).valeur)
                ' Three characters is the length of the "_V7" suffix under which
                ' MesureRow_Enregistrer stores the index, so the key root & "_V7" gives back root;
                ' a key shorter than three characters makes Substring throw.
                w_NewRow.RacineCle = w_Rows(w_i).cle.Substring(0, w_Rows(w_i).cle.Length - 3)
                w_NewRow.Standard = False
                ' MesureRow_Charger blanks FieldName, so the Select below must run after it to set
                ' the final FieldName.
                MesureRow_Charger(w_dsRegistre, w_NewRow)

                Select Case p_RacineFieldName
                    Case "MES-Operand"
                        w_NewRow.Generic = True
                        w_NewRow.SetFieldName_Mesure_Agregee()
                    Case ""
                        w_NewRow.Generic = False
                        w_NewRow.SetFieldName_Mesure_Agregee()
                    Case ""
                        w_NewRow.Generic = False
                        w_NewRow.SetFieldName_Mesure_Agregee()
                    Case ""
                        w_NewRow.Generic = False
                        w_NewRow.SetFieldName_Mesure_ERP()
                    Case ""
                        w_NewRow.Generic = True
                        w_NewRow.SetFieldName_Mesure_Calc()
                    Case ""
                        w_NewRow.Generic = False
                        w_NewRow.SetFieldName_Mesure_Calc()
                    ' An unmatched root shows a message and returns at once. The current row is
                    ' dropped, rows added in earlier passes stay in p_dt in the Added state, and
                    ' AcceptChanges is skipped.
                    Case Else
                        MsgBox("" + p_RacineFieldName)
                        Return
                End Select

                p_dt.Rows.Add(w_NewRow)
            Next
        End If
        p_dt.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Resolves against the loaded cube schema, so _dsCubeSchema must be filled before this is
    ''' called.
    ''' </summary>
    Public Function Mesure_Chercher_Operande(p_FieldName As String) As String

        Return _dsCubeSchema.dtCubeChamp.GetLongNameByOperand(p_FieldName)

    End Function

#End Region
#Region " Context "

#End Region

#Region " CubeSchema "

#End Region
#Region " Mots cles "
    ''' <summary>
    ''' Only rows whose schema short or long name holds a "{" are selected, because '*{*' matches
    ''' any text containing a brace. The resolved text goes into MeasureName and LongName, while the
    ''' Schema columns keep the raw keywords. Rows without a brace keep their current names.
    ''' </summary>
    Public Sub Mesure_Remplacer_MotsCles_Table(ByRef p_dt As dsCubeConfig.dtCubeMesureDataTable)

        Dim w_NewRow As dsCubeConfig.dtCubeMesureRow
        Dim w_Rows As DataRow()
        Dim w_Where As String = ""

        w_Where = p_dt.SchemaShortNameColumn.ColumnName + " like '*{*' or " + p_dt.SchemaLongNameColumn.ColumnName + " like '*{*'"

        w_Rows = p_dt.Select(w_Where)
        For Each w_NewRow In w_Rows
            w_NewRow.MeasureName = Mesure_Remplacer_MotsCles_Nom(w_NewRow.SchemaShortName)
            w_NewRow.LongName = Mesure_Remplacer_MotsCles_Nom(w_NewRow.SchemaLongName)
        Next
    End Sub

    ''' <summary>
    ''' Unlike the cube overload, the resolved text overwrites LongName itself, so once a keyword is
    ''' replaced the row no longer holds it.
    ''' </summary>
    Public Sub Mesure_Remplacer_MotsCles_Table(ByRef p_dt As dsMesureConfig.dtGroupeDataTable)

        Dim w_NewRow As dsMesureConfig.dtGroupeRow
        Dim w_Rows As DataRow()
        Dim w_Where As String = ""

        w_Where = p_dt.LongNameColumn.ColumnName + " like '*{*'"

        w_Rows = p_dt.Select(w_Where)
        For Each w_NewRow In w_Rows
            w_NewRow.LongName = Mesure_Remplacer_MotsCles_Nom(w_NewRow.LongName)
        Next
    End Sub

    Public Sub Mesure_Remplacer_MotsCles_Table(ByRef p_dt As dsCubeSchema.dtCubeGroupeDataTable)

        Dim w_NewRow As dsCubeSchema.dtCubeGroupeRow
        Dim w_Rows As DataRow()
        Dim w_Where As String = ""

        ' The column name is taken from the class's own schema group table, which has the same
        ' typed table class as p_dt, so it names the same column.
        w_Where = _dsCubeSchema.dtCubeGroupe.LongNameColumn.ColumnName + " like '*{*'"

        w_Rows = p_dt.Select(w_Where)
        For Each w_NewRow In w_Rows
            w_NewRow.LongName = Mesure_Remplacer_MotsCles_Nom(w_NewRow.LongName)
        Next
    End Sub

    ''' <summary>
    ''' Walks the braces from left to right and hands each "{...}" span to Mesure_Remplacer_MotCle,
    ''' which rewrites p_Nom in place. A "{" with no later "}" is left as is. Each search restarts
    ''' one character after the current "{", so an unknown keyword left in place is stepped over.
    ''' Example: with the reference date in March, "CA {M} vs {M-1}" becomes "CA 03 vs 02".
    ''' </summary>
    Public Function Mesure_Remplacer_MotsCles_Nom(p_Nom As String) As String

        Dim w_i As Integer
        Dim w_j As Integer

        w_i = p_Nom.IndexOf("{")
        While w_i > -1
            w_j = p_Nom.IndexOf("}", w_i)
            If w_j > -1 Then
                Mesure_Remplacer_MotCle(p_Nom, p_Nom.Substring(w_i, w_j - w_i + 1))
            End If

            w_i = p_Nom.IndexOf("{", w_i + 1)
        End While
        Return p_Nom
    End Function
    ''' <summary>
    ''' Remplacer dans le nom un mot clé de période relatif à la date de référence : {A}, {M}, {S} (année, mois, semaine),
    ''' suivis d'un décalage ({A-1}, {S+2}...). Un mot clé inconnu reste tel quel.
    ''' </summary>
    Private Sub Mesure_Remplacer_MotCle(ByRef p_Nom As String, ByVal p_MotCle As String)
        ' Braces and spaces are removed and the case is raised, so "{ s + 2 }" becomes "S+2": the
        ' letter S with offset 2.
        Dim w_Cle As String = p_MotCle.Trim("{"c, "}"c).Replace(" ", "").ToUpper
        If w_Cle.Length = 0 Then Exit Sub
        Dim w_Decalage As Integer = 0
        ' Everything after the first letter must parse as a signed integer. "A-1" gives offset -1,
        ' "AB" fails and leaves the name unchanged, and a lone letter keeps offset 0.
        If w_Cle.Length > 1 AndAlso Not Integer.TryParse(w_Cle.Substring(1), w_Decalage) Then Exit Sub
        Dim w_Valeur As String
        Select Case w_Cle.Substring(0, 1)
            Case "A" : w_Valeur = _Date_Reference.AddYears(w_Decalage).Year.ToString
            Case "M" : w_Valeur = _Date_Reference.AddMonths(w_Decalage).Month.ToString("00")
            Case "S" : w_Valeur = Mesure_Get_MotCle_Semaine(w_Decalage).ToString("00")
            Case Else : Exit Sub
        End Select
        ' Replace swaps every occurrence of the exact original text, spaces and case included, so
        ' repeats of the same keyword are resolved in one pass.
        p_Nom = p_Nom.Replace(p_MotCle, w_Valeur)
    End Sub

    ''' <summary>
    ''' Shifts the reference date by whole weeks (7 days each, negative for the past) and returns
    ''' that date's week number. Weeks start on Monday, and week 1 is the first week with at least
    ''' four days in the new year, so the result runs from 1 to 53.
    ''' </summary>
    Public Function Mesure_Get_MotCle_Semaine(w_Nb_Semaines As Integer) As Integer


        Dim w_Calendar As New GregorianCalendar
        Dim w_Date As Date

        If w_Nb_Semaines = 0 Then
            w_Date = _Date_Reference
        Else
            w_Date = _Date_Reference.AddDays(7 * w_Nb_Semaines)
        End If

        Return w_Calendar.GetWeekOfYear(w_Date, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
    End Function

#End Region
#Region " Groupes "
    ''' <summary>
    ''' Copies the schema's cube groups into p_dt as standard groups, in CubeGroupe_position order.
    ''' Position is copied too, so the sort only sets the order in which rows are appended.
    ''' </summary>
    Public Sub Groupe_Config_Charger_Standard_Depuis_Schema(ByRef p_dt As dsMesureConfig.dtGroupeDataTable)

        Dim w_NewRow As dsMesureConfig.dtGroupeRow
        Dim w_RowCubeGroupe As dsCubeSchema.dtCubeGroupeRow
        Dim w_RowsCubeGroupe As DataView = New DataView(_dsCubeSchema.dtCubeGroupe)

        w_RowsCubeGroupe.RowFilter = Nothing
        w_RowsCubeGroupe.Sort = "CubeGroupe_position"

        For Each w_RowView As DataRowView In w_RowsCubeGroupe
            w_RowCubeGroupe = w_RowView.Row

            w_NewRow = p_dt.InitNewRow
            w_NewRow.Standard = True
            ' Generic is true only when the schema group name begins with "{", the opening brace
            ' of the period keywords handled above.
            w_NewRow.Generic = w_RowCubeGroupe.GroupName.StartsWith("{")
            w_NewRow.RacineCle = ""
            w_NewRow.GroupName = w_RowCubeGroupe.GroupName
            w_NewRow.ParentName = w_RowCubeGroupe.ParentName
            w_NewRow.LongName = w_RowCubeGroupe.LongName
            w_NewRow.Position = w_RowCubeGroupe.Position
            p_dt.Rows.Add(w_NewRow)
        Next

        p_dt.AcceptChanges()
    End Sub

#End Region


End Class
