Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot


#Region "Schema"
    ''' <summary>
    ''' Collects the schema fields whose Cube_Axis is 3, in Position order, into a new table that
    ''' keeps only their field name and their long name as display name.
    ''' </summary>
    Public Function Get_table_AxeTemporel() As Common.dsCubeConfig.dtCubeAxeTemporelDataTable

        Dim oTableAxeTempo As New Common.dsCubeConfig.dtCubeAxeTemporelDataTable
        Dim oViewChamp As DataView
        Dim oRowChamp As Common.dsCubeSchema.dtCubeChampRow
        Dim oRowNew As Common.dsCubeConfig.dtCubeAxeTemporelRow

        oViewChamp = New DataView(_dsCubeSchema.dtCubeChamp)
        With oViewChamp
            .RowFilter = _dsCubeSchema.dtCubeChamp.Cube_AxisColumn.ColumnName & "=" & 3
            .Sort = _dsCubeSchema.dtCubeChamp.PositionColumn.ColumnName
            For Each oRowView As DataRowView In oViewChamp
                oRowChamp = oRowView.Row
                oRowNew = oTableAxeTempo.NewRow
                oRowNew.FieldName = oRowChamp.FieldName
                oRowNew.DisplayName = oRowChamp.Cube_LongName
                oTableAxeTempo.Rows.Add(oRowNew)
            Next
        End With

        Return oTableAxeTempo
    End Function
    ''' <summary>
    ''' Builds the display path of a group by walking up ParentName recursively, prepending each
    ''' group's long name with the separator. Group B named Ventes whose parent A is named
    ''' Commercial gives "Commercial&lt;separator&gt;Ventes". A group name not found in the schema
    ''' returns the path built so far, which is empty on the first call.
    ''' </summary>
    Public Function Get_Chemin_Groupe(ByVal p_Chemin As String, ByVal p_GroupName As String) As String
        Dim oRowGroupe As Common.dsCubeSchema.dtCubeGroupeRow
        Dim bIsFirstParent As Boolean

        oRowGroupe = _dsCubeSchema.dtCubeGroupe.FindByGroupName(p_GroupName)
        If oRowGroupe Is Nothing Then
            Return (p_Chemin)
        End If


        ' An empty path means this is the starting group, so no separator is added.
        bIsFirstParent = String.IsNullOrEmpty(p_Chemin)
        If bIsFirstParent Then
            p_Chemin = oRowGroupe.LongName
        Else
            p_Chemin = oRowGroupe.LongName & cst_Separateur_Chemin_Groupe & p_Chemin
        End If

        If String.IsNullOrEmpty(oRowGroupe.ParentName) Then
            Return (p_Chemin)
        End If

        Return (Get_Chemin_Groupe(p_Chemin, oRowGroupe.ParentName))
    End Function
    ''' <summary>
    ''' Returns a copy of the schema groups plus three fixed groups, leaving the schema table itself
    ''' unchanged.
    ''' </summary>
    Public Function Get_table_Groupe() As Common.dsCubeSchema.dtCubeGroupeDataTable
        Dim oTableGroupe As Common.dsCubeSchema.dtCubeGroupeDataTable
        Dim oRow As Common.dsCubeSchema.dtCubeGroupeRow
        Dim xPosition As Integer

        oTableGroupe = _dsCubeSchema.dtCubeGroupe.Copy
        xPosition = oTableGroupe.Rows.Count

        ' The next free position is the highest Position plus one, or 0 when there are no groups;
        ' Compute returns an object that is converted here to Integer.
        If xPosition <> 0 Then
            xPosition = oTableGroupe.Compute("Max(" & oTableGroupe.PositionColumn.ColumnName & ")+1", "")
        End If


        '-- Création des groupes particuliers --
        oRow = oTableGroupe.NewRow
        With oRow
            .GroupName = "DATE_VALID"
            .LongName = Loc.GetText(Asy.IdRes, "decision_validation_sql", "", New String() {})
            .ParentName = ""
            ' The negative positions place the two standard groups ahead of those copied from the
            ' schema.
            .Position = -200
            .Standard = True
            oTableGroupe.Rows.Add(oRow)
        End With

        oRow = oTableGroupe.NewRow
        With oRow
            .GroupName = "NB_DAY"
            .LongName = Loc.GetText(Asy.IdRes, "nb_jour_production", "", New String() {})
            .ParentName = ""
            .Position = -100
            .Standard = True
            oTableGroupe.Rows.Add(oRow)
        End With

        oRow = oTableGroupe.NewRow
        With oRow
            .GroupName = "NB_MIN"
            .LongName = Loc.GetText(Asy.IdRes, "temps_passe_total", "", New String() {})
            .ParentName = ""
            ' NB_MIN goes 100 after the next free position: a highest position of 7 gives 108, and
            ' no groups gives 100.
            xPosition += 100
            .Position = xPosition
            .Standard = False
            oTableGroupe.Rows.Add(oRow)
        End With

        ' Marks the added rows as unchanged, so the returned copy carries no pending changes.
        oTableGroupe.AcceptChanges()

        Return oTableGroupe

    End Function
    ''' <summary>
    ''' Finds the plain cube columns that hold no data and records them in the registry. Only some
    ''' fields are checked: they must be non-external, have no operator, join alias or SQL
    ''' expressions, and exist in the cube table. One aggregate query over the cube table then
    ''' returns one value per checked field.
    ''' </summary>
    Public Sub Memoriser_Colonnes_Non_Renseignees()
        Dim oDs As New DataSet
        Dim oView As DataView
        Dim oRowChamp As Common.dsCubeSchema.dtCubeChampRow
        Dim oRead As DataRow
        Dim sCmd As String

        Dim xAxis As Short
        Dim xCatStyle As Short
        Dim x_measureStyle As Short
        Dim xField As DataColumn

        sCmd = ""

        Dim oField As ArrayList = Get_Liste_Colonnes_TableCube()

        oView = New DataView(_dsCubeSchema.dtCubeChamp)
        oView.RowFilter = _dsCubeSchema.dtCubeChamp.ExternalColumn.ColumnName & " = False"
        oView.Sort = _dsCubeSchema.dtCubeChamp.FieldNameColumn.ColumnName
        For Each oRowView As DataRowView In oView
            oRowChamp = oRowView.Row

            If Not String.IsNullOrEmpty(oRowChamp.Cube_Operat) _
                OrElse Not String.IsNullOrEmpty(oRowChamp.JoinAlias) _
                OrElse Not String.IsNullOrEmpty(oRowChamp.Cube_SQLSelect) _
                OrElse Not String.IsNullOrEmpty(oRowChamp.List_SQLSelect) _
                OrElse Not oField.Contains(oRowChamp.FieldName) Then
                Continue For
            End If

            xAxis = oRowChamp.Cube_Axis
            ' Counted as dates through GetCommandFindFieldDate: axis 1 with category style 0, and
            ' axis 0 with style 0 or 11. Summed: axis 1 with style 2, axis 2, and the other axis 0
            ' styles. Other axis 1 styles and other axes add nothing.
            Select Case xAxis
                Case 1
                    xCatStyle = oRowChamp.Cube_CatStyle
                    If xCatStyle = 0 Then
                        sCmd &= GetCommandFindFieldDate(oRowChamp.FieldName)
                    ElseIf xCatStyle = 2 Then
                        sCmd &= GetCommandFindField(oRowChamp.FieldName)
                    End If

                Case 2
                    sCmd &= GetCommandFindField(oRowChamp.FieldName)

                Case 0
                    x_measureStyle = oRowChamp.List_Id_Style
                    If x_measureStyle = 0 OrElse x_measureStyle = 11 Then
                        sCmd &= GetCommandFindFieldDate(oRowChamp.FieldName)
                    Else
                        sCmd &= GetCommandFindField(oRowChamp.FieldName)
                    End If
            End Select

        Next


        If sCmd.Length = 0 Then Exit Sub
        ' Each fragment ends with a comma, so the trailing one is trimmed before the query runs.
        sCmd = sCmd.TrimEnd(" "c, ","c)

        ' If the query fails or returns no table or no row, the registry is left untouched.
        If Not _oDataCube.Calculer_Sum_TableCube(oDs, sCmd) Then Exit Sub

        If oDs.Tables.Count Then
            If oDs.Tables(0).Rows.Count Then
                oRead = oDs.Tables(0).Rows(0)
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        For Each xField In oDs.Tables(0).Columns
            ' One key per returned column, named from the empty-cube root, the cube code and the
            ' column name.
            sCmd = gc_Racine_Cube_Vide & _CodeCube & "_" & xField.ColumnName
            ' A null or zero aggregate writes the key with True and any other value deletes it, so
            ' the keys reflect the latest run only.
            If oRead.IsNull(xField) OrElse oRead.Item(xField) = 0 Then
                Registre_WriteKey_Env(sCmd, True, False)
            Else
                Registre_DeleteKey_Env(sCmd)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Sum of the column with nulls counted as 0, aliased by the field name and followed by a
    ''' comma.
    ''' </summary>
    Private Function GetCommandFindField(ByVal x As String) As String

        Return "NVL(SUM(" & x & "),0) as " & x & ","
    End Function
    ''' <summary>
    ''' Counts the rows whose value equals '99991231', aliased by the field name; a count of 0 makes
    ''' Memoriser_Colonnes_Non_Renseignees record the column.
    ''' </summary>
    Private Function GetCommandFindFieldDate(ByVal x As String) As String
        Return "SUM(CASE WHEN " & x & "='99991231' THEN 1 Else 0 END) As " & x & ","
    End Function


    ''' <summary>
    ''' Returns False and overwrites p_FieldName with the first other field whose short name matches
    ''' p_Nom, ignoring case. The field named by p_FieldName is skipped, so keeping a field's own
    ''' name passes. True leaves p_FieldName unchanged.
    ''' </summary>
    Public Function Controle_Doublon_ShortName(ByVal p_Nom As String, ByRef p_FieldName As String) As Boolean

        Dim bVal As Boolean = True 'OK

        For Each oRow As Common.dsCubeSchema.dtCubeChampRow In _dsCubeSchema.dtCubeChamp.Rows
            If String.Compare(oRow.ShortName, p_Nom, True) <> 0 Then
                Continue For
            ElseIf oRow.FieldName = p_FieldName Then
                Continue For
            End If

            p_FieldName = oRow.FieldName
            bVal = False
            Exit For
        Next

        Return bVal
    End Function
    ''' <summary>
    ''' Same check as Controle_Doublon_ShortName, applied to Cube_LongName.
    ''' </summary>
    Public Function Controle_Doublon_LongName(ByVal p_Nom As String, ByRef p_FieldName As String) As Boolean
        Dim bVal As Boolean = True 'OK


        For Each oRow As Common.dsCubeSchema.dtCubeChampRow In _dsCubeSchema.dtCubeChamp.Rows
            If String.Compare(oRow.Cube_LongName, p_Nom, True) <> 0 Then
                Continue For
            ElseIf oRow.FieldName = p_FieldName Then
                Continue For
            End If

            p_FieldName = oRow.FieldName
            bVal = False
            Exit For
        Next

        Return bVal

    End Function
#End Region

#Region "MesureConfig"
    ''' <summary>Nombre de décimales proposé pour un style de mesure, dans le cube ou dans une liste (montants à 2 décimales).</summary>
    Public Function Get_Default_DecimalDigits(ByVal p_Style As Common.eCubeStyleMesure, ByVal p_Liste As Boolean) As Integer
        Select Case p_Style
            Case Common.eCubeStyleMesure.Pourcentage, Common.eCubeStyleMesure.Heure
                Return 2
            Case Common.eCubeStyleMesure.Quantite
                Return 3
            Case Common.eCubeStyleMesure.Monetaire
                Return If(p_Liste, 2, 0)
            Case Else
                Return 0
        End Select
    End Function

    Public Function Mesure_Config_GetNewPosition(ByVal p_GroupName As String) As Integer
        Return _dsCubeSchema.GetNewPosition(p_GroupName)
    End Function
    ''' <summary>
    ''' Appends one generic, standard measure row per schema field on the measures axis, in Position
    ''' order. The changes are accepted at the end, so the rows are not reported as new.
    ''' </summary>
    Public Sub Mesure_Config_Charger_Generiques_Depuis_Schema(ByRef p_dt As Common.dsMesureConfig.dtMesureDataTable)
        Dim oRowMesure As Common.dsMesureConfig.dtMesureRow
        Dim oViewChamp As New DataView(_dsCubeSchema.dtCubeChamp)
        Dim oRowChamp As Common.dsCubeSchema.dtCubeChampRow

        With oViewChamp
            .RowFilter = _dsCubeSchema.dtCubeChamp.Cube_AxisColumn.ColumnName & "=" & eCubeChampAxis.Mesures
            .Sort = _dsCubeSchema.dtCubeChamp.PositionColumn.ColumnName
        End With
        For Each oRowView As DataRowView In oViewChamp
            oRowChamp = oRowView.Row
            oRowMesure = p_dt.InitNewRow
            oRowMesure.Position = oRowChamp.Position
            oRowMesure.FieldName = oRowChamp.FieldName
            oRowMesure.ShortName = oRowChamp.ShortName
            oRowMesure.LongName = oRowChamp.Cube_LongName
            oRowMesure.GroupName = oRowChamp.GroupName
            oRowMesure.GroupPath = Get_Chemin_Groupe("", oRowMesure.GroupName)
            ' Cube_Field is true only for fields whose Cube_Axis is 2.
            oRowMesure.Cube_Field = (oRowChamp.Cube_Axis = 2)
            oRowMesure.List_Field = oRowChamp.List_Field
            oRowMesure.List_SumVisible = oRowChamp.List_SumVisible
            oRowMesure.List_Width = oRowChamp.List_Width
            oRowMesure.List_DecimalDigits = oRowChamp.List_DecimalDigits
            oRowMesure.Cube_DecimalDigits = oRowChamp.Cube_DecimalDigits
            oRowMesure.id_Style = oRowChamp.Cube_MeasureStyle
            oRowMesure.Colorization = oRowChamp.Cube_Colorization
            oRowMesure.Expression = oRowChamp.Cube_SQLSelect
            oRowMesure.Standard = True
            oRowMesure.Generic = True
            p_dt.Rows.Add(oRowMesure)
        Next

        p_dt.AcceptChanges()
    End Sub

#End Region

End Class
