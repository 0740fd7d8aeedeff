' Builds the cube's calculated rows and columns: subtotals, gaps, cumulative totals,
' distributions, ranking and top-N/others. Each method creates a VSCubeCalc and fills in its
' localized name (parts joined by "///"), code, operator and operand codes at levels 0 to 2. It
' then sets style and visibility and registers the calc through _oCube.AddCalc. Measure data comes
' from _dt_MesureRef (the default measure or rows found by FindSelectedMeasures) and from
' _dt_MesureSelectFull, read in position order. Calcs refer to each other by code ("REPORT-SUM",
' "LEVEL-SUM-<cube name>"), so the per-measure cumulative list only adds calcs whose total already
' exists. Cube_Parametrer_Level fills one axis level from a category row.
Imports CalreVo.Kernel
Imports ReflexCube
Imports ReflexClient
Imports ReflexClient.Common
Partial Public Class frmCube
    Inherits Form

#Region " SOUS-TOTAUX "

    ''' <summary>
    ''' Adds one total calc for a selected measure that has operand A, with operands pointing at the
    ''' operands' own total codes. It writes the resulting style id back into p_row_mesure_select. A
    ''' level of -1 means no calculated-measure level, so nothing is added.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_Liste_Mesure_Calc(ByVal p_row_mesure_select As Common.dsCubeConfig.dtCubeMesureSelectRow,
                                                            ByVal p_UpFieldName As String,
                                                            ByVal p_Level_MesuresCalculees As Integer,
                                                            ByVal p_flag_AvecScore As Boolean,
                                                            ByVal p_flag_AvecHighlight As Boolean,
                                                            ByVal p_flag_Visible As Boolean,
                                                            ByVal p_flag_Par_Mesure As Boolean)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim v_row_mesure_Typ As Common.dsCubeConfig.dtCubeMesureRow = Nothing

        Dim v_calc As VSCubeCalc
        Dim v_OperandA As String = ""
        Dim v_OperandB As String = ""

        If p_Level_MesuresCalculees = -1 Then Exit Sub

        ' Fills v_row_mesure and v_row_mesure_Typ from the selected row; the typed row is tested
        ' for Nothing below, so it can stay empty.
        Call Me._dt_MesureRef.FindSelectedMeasures(p_row_mesure_select, v_row_mesure, v_row_mesure_Typ)

        ' Pas de cumul par mesure si axe colonne mesure
        If Me._AxeCol.Get_NbLevels <= 1 OrElse Me._AxeCol.Cat(0).IsMeasureField = False Then
            ' Traced, the method exits when the column axis has more than one level and category 0
            ' is a measure field, or has exactly three levels and category 1 is a measure field.
            ' Example: 2 levels with measure at Cat(0) exits; 3 levels with no measure field
            ' continues.
            If Me._AxeCol.Get_NbLevels <> 3 OrElse Me._AxeCol.Cat(1).IsMeasureField = False Then
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' A measure without operand A gets no calc at all; operand B is optional and stays "" when
        ' absent.
        If p_row_mesure_select.CubeName_OperandA.Length > 0 Then

            v_OperandA = Me.Cube_Parametrer_Code_Total_Mesure(p_row_mesure_select.CubeName_OperandA)

            If p_row_mesure_select.CubeName_OperandB.Length > 0 Then
                v_OperandB = Me.Cube_Parametrer_Code_Total_Mesure(p_row_mesure_select.CubeName_OperandB)
            End If

            v_calc = New VSCubeCalc
            With v_calc
                ' The calc's own code is "LEVEL-SUM-" plus the cube name, the same code the
                ' cumulative list later looks up with ExistsCalc.
                .CalcCode = Me.Cube_Parametrer_Code_Total_Mesure(p_row_mesure_select.CubeName)
                .CalcName = Me.Cube_Parametrer_SousTotal_Liste_Texte(v_row_mesure,
                                                                     v_row_mesure_Typ,
                                                                     p_UpFieldName)
                .MeasureCubeName = p_row_mesure_select.CubeName
                .UpFieldName = p_UpFieldName
                ' In per-measure mode the calc is restricted to its own measure at level 0 or 1;
                ' any other non-zero level uses WantedCode1.
                If p_flag_Par_Mesure = True Then
                    If p_Level_MesuresCalculees = 0 Then
                        .WantedCode0 = p_row_mesure_select.CubeName
                    Else
                        .WantedCode1 = p_row_mesure_select.CubeName
                    End If
                End If

                ' Operand codes go at the calculated-measure level, and each deeper level gets "*"
                ' when that operand exists. Example: level 1, operand A "LEVEL-SUM-X" and no
                ' operand B gives A.WantedCode1 = "LEVEL-SUM-X", A.WantedCode2 = "*", and "" for
                ' both B codes. Levels above 2 set no operand codes.
                Select Case p_Level_MesuresCalculees
                    Case 0
                        .OperandA.WantedCode0 = v_OperandA
                        .OperandB.WantedCode0 = v_OperandB
                        .OperandA.WantedCode1 = IIf(v_OperandA.Length > 0, "*", "")
                        .OperandB.WantedCode1 = IIf(v_OperandB.Length > 0, "*", "")
                        .OperandA.WantedCode2 = IIf(v_OperandA.Length > 0, "*", "")
                        .OperandB.WantedCode2 = IIf(v_OperandB.Length > 0, "*", "")

                    Case 1
                        .OperandA.WantedCode1 = v_OperandA
                        .OperandB.WantedCode1 = v_OperandB
                        .OperandA.WantedCode2 = IIf(v_OperandA.Length > 0, "*", "")
                        .OperandB.WantedCode2 = IIf(v_OperandB.Length > 0, "*", "")

                    Case 2
                        .OperandA.WantedCode2 = v_OperandA
                        .OperandB.WantedCode2 = v_OperandB
                End Select
                .IsTotal = True
                ' The operator and expression come from the measure row, else from the typed row.
                ' When neither has an operator, the VSCubeCalc default is kept.
                If v_row_mesure.Operat.Length > 0 Then
                    .Operat = v_row_mesure.Operat
                    .Expression = v_row_mesure.Expression
                ElseIf Not v_row_mesure_Typ Is Nothing AndAlso v_row_mesure_Typ.Operat.Length > 0 Then
                    .Operat = v_row_mesure_Typ.Operat
                    .Expression = v_row_mesure_Typ.Expression
                End If
                ' Generic measures take their style from the typed row, others from their own row.
                If v_row_mesure.Generic = True Then
                    p_row_mesure_select.id_Style = Me.Cube_Parametrer_Style_Mesure_Calculee_Typee(v_row_mesure_Typ, v_calc)
                Else
                    p_row_mesure_select.id_Style = Me.Cube_Parametrer_Style_Mesure_Calculee_Typee(v_row_mesure, v_calc)
                End If

                .ScoreVisible = p_flag_AvecScore
                .HighlightVisible = p_flag_AvecHighlight
                ' On the grand-total axes, highlighting is grouped by operator.
                If p_UpFieldName = "REPORT-COLUMNAXIS" OrElse p_UpFieldName = "REPORT-ROWAXIS" Then
                    .HighlightGroup = .Operat
                End If
                ' Visible only when both the caller's flag and the selected measure's own flag
                ' allow it.
                .Visible = p_flag_Visible AndAlso p_row_mesure_select.Visible
            End With
            Call Me._oCube.AddCalc(v_calc)
        End If

    End Sub

    ''' <summary>
    ''' Column-axis default total: no score, highlighted, visible, category label not appended.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_ColumnAxis_Defaut(ByVal p_UpFieldName As String)
        Call Cube_Parametrer_SousTotal_Defaut(p_UpFieldName,
                                              False,
                                              True, True,
                                              False)
    End Sub

    ''' <summary>
    ''' Same total as the column-axis default, but with score, highlight and visibility all off.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_ColumnAxis_Defaut_Invisible(ByVal p_UpFieldName As String)
        Call Cube_Parametrer_SousTotal_Defaut(p_UpFieldName,
                                              False,
                                              False,
                                              False,
                                              False)
    End Sub

    ''' <summary>
    ''' Row-axis default total: visible, with the category label appended and caller-chosen score
    ''' and highlight.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_RowAxis_Defaut(ByVal p_UpFieldName As String,
                                                         ByVal p_flag_AvecScore As Boolean,
                                                         ByVal p_flag_AvecHighlight As Boolean)
        Call Cube_Parametrer_SousTotal_Defaut(p_UpFieldName,
                                              p_flag_AvecScore,
                                              p_flag_AvecHighlight,
                                              True, True)
    End Sub

    ''' <summary>
    ''' Row-axis total kept hidden, but its label still gets the category name appended.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_RowAxis_Defaut_Invisible(ByVal p_UpFieldName As String)
        Call Cube_Parametrer_SousTotal_Defaut(p_UpFieldName,
                                              False,
                                              False,
                                            False, True)
    End Sub

    ''' <summary>
    ''' Adds one SUM total based on the default measure. The name and code depend on the up field. A
    ''' field starting with "date" (any case) gets "Total"/LEVEL-SUM. The report axes get "Total
    ''' général"/REPORT-SUM with a highlight group. Any other field gets "Total"/LEVEL-SUM,
    ''' optionally followed by the category label.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_Defaut(ByVal p_UpFieldName As String,
                                                 ByVal p_flag_AvecScore As Boolean,
                                                 ByVal p_flag_AvecHighlight As Boolean,
                                                 ByVal p_flag_Visible As Boolean,
                                                 ByVal p_flag_RepriseLibelle As Boolean)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow
        Dim v_calc As VSCubeCalc

        v_row_mesure = Me._dt_MesureRef.Rows.Find(Me._WinCube.Doc.ConfigTableau.DefaultMeasure)

        v_calc = New VSCubeCalc
        With v_calc
            .UpFieldName = p_UpFieldName
            .Operat = "SUM"
            .IsTotal = True
            ' The date test runs first, so "Date_Mois" lowers to "date_mois" and never gets the
            ' category label, whatever p_flag_RepriseLibelle says.
            If p_UpFieldName.ToLower.StartsWith("date") Then
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0472", "Total")
                .CalcCode = "LEVEL-SUM"
            Else
                If p_UpFieldName = "REPORT-COLUMNAXIS" OrElse p_UpFieldName = "REPORT-ROWAXIS" Then
                    .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0719", "Total général")
                    .CalcCode = "REPORT-SUM"
                    .HighlightGroup = .Operat
                Else
                    .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0472", "Total")
                    If p_flag_RepriseLibelle = True Then
                        .CalcName += " " & Me._App_Cube.Get_Libelle_Categorie(p_UpFieldName)
                    End If
                    .CalcCode = "LEVEL-SUM"
                End If
            End If
            ' The format is chosen by the default measure's style id. DecimalDigits of -1 keeps
            ' the format's digits; 0 or more overrides them and rebuilds the Excel format string
            ' with the export separators.
            .Style.Format = Me._CubeFormat(v_row_mesure.id_Style).Clone()
            If v_row_mesure.DecimalDigits > -1 Then
                .Style.Format.DecimalDigits = v_row_mesure.DecimalDigits
                .Style.Format.Set_ExcelFormatString(Me._WinCube.Export_SepMilliers, Me._WinCube.Export_PointDecimal)
            End If
            .Style.Colorization = v_row_mesure.Colorization
            .ScoreVisible = p_flag_AvecScore
            .HighlightVisible = p_flag_AvecHighlight
            .Visible = p_flag_Visible
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

    Private Sub Cube_Parametrer_Ecart(ByVal p_UpFieldName As String,
                                      ByVal p_Level_Tableau As Integer)

        ' The combo key on the column category at this level is read as eCubeEcart flags.
        Dim v_type_ecart As eCubeEcart = CShort(Me._AxeCol.Cat(p_Level_Tableau).cbo_SortName.SelectedItem.key)

        ' The flags are tested independently, so a value holding both Absolu and Pourcentage adds
        ' two calcs, the absolute gap first.
        If v_type_ecart.HasFlag(eCubeEcart.Absolu) = True Then
            Call Me.Cube_Parametrer_Ecart_Calcul(p_UpFieldName, p_Level_Tableau, False)
        End If
        If v_type_ecart.HasFlag(eCubeEcart.Pourcentage) = True Then
            Call Me.Cube_Parametrer_Ecart_Calcul(p_UpFieldName, p_Level_Tableau, True)
        End If

    End Sub

    ''' <summary>
    ''' Adds a gap calc between operands "Y0" and "Y1". The absolute gap is GAP with "-", and its
    ''' style is duplicated. The percentage gap is %GAP with "%MAR/B", format 0 with both signs, and
    ''' a priority format. Neither calc appears in graphs.
    ''' </summary>
    Private Sub Cube_Parametrer_Ecart_Calcul(ByVal p_UpFieldName As String,
                                             ByVal p_Level_Tableau As Integer,
                                             ByVal p_Pourcentage As Boolean)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow
        Dim v_calc As VSCubeCalc

        v_row_mesure = Me._dt_MesureRef.Rows.Find(Me._WinCube.Doc.ConfigTableau.DefaultMeasure)

        v_calc = New VSCubeCalc
        With v_calc
            .UpFieldName = p_UpFieldName
            .MustBeDuplicated = True
            If p_Pourcentage = True Then
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1593", "% Ecart")
                .CalcCode = "%GAP"
                .Operat = "%MAR/B"
                .StyleMustBeDuplicated = False
                .Style.Format = Me._CubeFormat(0).Clone()
                .Style.Format.Sign = eCubeSign.SignesPlusEtMoins
                .Style.Colorization = v_row_mesure.Colorization
                .IsPriorityFormat = True
                .IsVisibleInGraph = False
            Else
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1580", "Ecart")
                .CalcCode = "GAP"
                .Operat = "-"
                .StyleMustBeDuplicated = True
                .IsVisibleInGraph = False
            End If
            ' Where Y0/Y1 are placed depends on how many column categories have a label. With one,
            ' they go at level 2. With two, tableau level 1 maps to level 2 and any other level to
            ' level 1. With three, they go at p_Level_Tableau itself.
            If Me._AxeCol.Cat(1).lbl_LongName.Text.Length = 0 Then
                .OperandA.WantedCode2 = "Y0"
                .OperandB.WantedCode2 = "Y1"
            ElseIf Me._AxeCol.Cat(2).lbl_LongName.Text.Length = 0 Then
                If p_Level_Tableau = 1 Then
                    .OperandA.WantedCode2 = "Y0"
                    .OperandB.WantedCode2 = "Y1"
                Else
                    .OperandA.WantedCode1 = "Y0"
                    .OperandB.WantedCode1 = "Y1"
                End If
            Else
                .OperandA.WantedCode(p_Level_Tableau) = "Y0"
                .OperandB.WantedCode(p_Level_Tableau) = "Y1"
            End If
            .ScoreVisible = False
            .HighlightVisible = True
            ' Grouping by code keeps GAP and %GAP highlighting apart.
            .HighlightGroup = .CalcCode
            .Visible = True
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

    ''' <summary>
    ''' For each visible selected measure in position order, adds a CUM calc over that measure's
    ''' "LEVEL-SUM-&lt;cube name&gt;" total. Measures with style id 0 are skipped. So are measures
    ''' whose total calc is not registered yet, which makes this depend on those totals having been
    ''' added first.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_Cumule_ColumnAxis_Liste(ByVal p_UpFieldName As String,
                                                                  ByVal p_Level_MesuresCalculees As Integer)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim v_row_mesure_Typ As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim v_row_mesure_select As Common.dsCubeConfig.dtCubeMesureSelectRow = Nothing
        Dim v_filter_select As String = "Visible=True"
        Dim v_sort_select As String = Me._dt_MesureSelectFull.PositionColumn.ColumnName
        Dim v_dr_mesures_select() As DataRow = Me._dt_MesureSelectFull.Select(v_filter_select,
                                                                              v_sort_select)

        Dim v_calc As VSCubeCalc
        Dim v_MeasureCubeName As String

        For Each v_dr_mesure_select As DataRow In v_dr_mesures_select
            v_row_mesure_select = v_dr_mesure_select

            Call Me._dt_MesureRef.FindSelectedMeasures(v_row_mesure_select, v_row_mesure, v_row_mesure_Typ)

            If v_row_mesure.id_Style = 0 Then Continue For

            v_MeasureCubeName = Me.Cube_Parametrer_Code_Total_Mesure(v_row_mesure_select.CubeName)
            If Not Me._oCube.ExistsCalc(v_MeasureCubeName) Then Continue For

            v_calc = New VSCubeCalc
            With v_calc
                .UpFieldName = p_UpFieldName
                If v_row_mesure.Generic = True Then
                    ' "Total%1cumulé" gets " " as %1, then "///" and the measure name; generic
                    ' measures also append "///" and the typed measure name.
                    .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1201", "Total%1cumulé", " ") & "///" & v_row_mesure.MeasureName & "///" & v_row_mesure_Typ.MeasureName
                Else
                    .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1201", "Total%1cumulé", " ") & "///" & v_row_mesure.MeasureName
                End If
                .CalcCode = "LEVEL-CUM-" & v_row_mesure_select.CubeName
                .Operat = "CUM"
                ' Operand placement follows the count of labelled column categories. One puts the
                ' total at level 2. Two put it at level 1 with "*" at level 2. Three put it at
                ' level 0 with "*" at levels 1 and 2.
                If Me._AxeCol.Cat(1).lbl_LongName.Text.Length = 0 Then
                    .OperandA.WantedCode2 = v_MeasureCubeName
                ElseIf Me._AxeCol.Cat(2).lbl_LongName.Text.Length = 0 Then
                    .OperandA.WantedCode1 = v_MeasureCubeName
                    .OperandA.WantedCode2 = "*"
                Else
                    .OperandA.WantedCode0 = v_MeasureCubeName
                    .OperandA.WantedCode1 = "*"
                    .OperandA.WantedCode2 = "*"
                End If
                .MeasureCubeName = v_row_mesure_select.CubeName
                If v_row_mesure.Generic = True Then
                    ' The style id is written back to the selected measure row, taken from the
                    ' typed row for generic measures.
                    v_row_mesure_select.id_Style = Me.Cube_Parametrer_Style_Mesure_Calculee_Typee(v_row_mesure_Typ, v_calc)
                Else
                    v_row_mesure_select.id_Style = Me.Cube_Parametrer_Style_Mesure_Calculee_Typee(v_row_mesure, v_calc)
                End If
                .ScoreVisible = False
                .HighlightVisible = False
                .Visible = v_row_mesure_select.Visible
                .HighlightVisible = True
                .HighlightGroup = .Operat
            End With
            Call Me._oCube.AddCalc(v_calc)

        Next

    End Sub

    ''' <summary>
    ''' Adds one cumulative total over "REPORT-SUM" using the default measure's format. Nothing is
    ''' added when that measure's style id is 0.
    ''' </summary>
    Private Sub Cube_Parametrer_SousTotal_Cumule_ColumnAxis_Defaut(ByVal p_UpFieldName As String)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow
        Dim v_calc As VSCubeCalc

        v_row_mesure = Me._dt_MesureRef.Rows.Find(Me._WinCube.Doc.ConfigTableau.DefaultMeasure)
        If v_row_mesure.id_Style = 0 Then Exit Sub

        v_calc = New VSCubeCalc
        With v_calc
            .UpFieldName = p_UpFieldName
            ' %1 becomes " " plus the category label plus "///".
            .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1201", "Total%1cumulé", " " & Me._App_Cube.Get_Libelle_Categorie(p_UpFieldName) & "///")
            ' Only the column report axis gets REPORT-CUM; every other up field gets LEVEL-CUM.
            If p_UpFieldName = "REPORT-COLUMNAXIS" Then
                .CalcCode = "REPORT-CUM"
            Else
                .CalcCode = "LEVEL-CUM"
            End If
            .Operat = "CUM"
            ' Same level placement as the per-measure cumulative: one labelled category puts the
            ' operand at level 2, two at level 1 plus "*", three at level 0 plus "*" below.
            If Me._AxeCol.Cat(1).lbl_LongName.Text.Length = 0 Then
                .OperandA.WantedCode2 = "REPORT-SUM"
            ElseIf Me._AxeCol.Cat(2).lbl_LongName.Text.Length = 0 Then
                .OperandA.WantedCode1 = "REPORT-SUM"
                .OperandA.WantedCode2 = "*"
            Else
                .OperandA.WantedCode0 = "REPORT-SUM"
                .OperandA.WantedCode1 = "*"
                .OperandA.WantedCode2 = "*"
            End If
            .Style.Format = Me._CubeFormat(v_row_mesure.id_Style).Clone()
            If v_row_mesure.DecimalDigits > -1 Then
                .Style.Format.DecimalDigits = v_row_mesure.DecimalDigits
                .Style.Format.Set_ExcelFormatString(Me._WinCube.Export_SepMilliers, Me._WinCube.Export_PointDecimal)
            End If
            .Style.Colorization = v_row_mesure.Colorization
            .ScoreVisible = False
            .HighlightVisible = True
            .HighlightGroup = .Operat
            .Visible = True
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

#End Region

#Region " CALCUL GENERAUX "

    ''' <summary>
    ''' Adds a distribution calc on the column report axis, cumulative (%CUM) or plain (%SUM), over
    ''' "REPORT-SUM". It uses format 0 and the usual level placement by labelled category count.
    ''' </summary>
    Private Sub Cube_Parametrer_Repartition_Generale(ByVal p_Cumule As Boolean)

        Dim v_calc As New VSCubeCalc
        With v_calc
            .UpFieldName = "REPORT-COLUMNAXIS"
            If p_Cumule = True Then
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1203", "Répartition%1cumulée", "///")
                .CalcCode = "REPORT-%CUM"
                .Operat = "%CUM"
            Else
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0525", "Répartition")
                .CalcCode = "REPORT-%SUM"
                .Operat = "%SUM"
            End If
            .Style.Format = Me._CubeFormat(0).Clone()
            ' Force le format au niveau du calcul pour ne pas l'afficher dans le grand total global
            .IsPriorityFormat = True
            .ScoreVisible = False
            .HighlightVisible = True
            .HighlightGroup = .Operat
            .Visible = True
            If Me._AxeCol.Cat(1).lbl_LongName.Text.Length = 0 Then
                .OperandA.WantedCode2 = "REPORT-SUM"
            ElseIf Me._AxeCol.Cat(2).lbl_LongName.Text.Length = 0 Then
                .OperandA.WantedCode1 = "REPORT-SUM"
                .OperandA.WantedCode2 = "*"
            Else
                .OperandA.WantedCode0 = "REPORT-SUM"
                .OperandA.WantedCode1 = "*"
                .OperandA.WantedCode2 = "*"
            End If
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

#End Region

#Region " LISTES DE MESURES "

    ''' <summary>
    ''' Builds the total code for a measure, e.g. "M1" gives "LEVEL-SUM-M1". Both the totals and the
    ''' lookups of those totals use it, so the codes always match.
    ''' </summary>
    Public Function Cube_Parametrer_Code_Total_Mesure(ByVal p_CubeName As String) As String
        Return "LEVEL-SUM-" & p_CubeName
    End Function

    ''' <summary>
    ''' Builds a total's label. The report axes always get "Total général" followed by the measure
    ''' name. Other fields get "Total", followed by the measure name only when the last column
    ''' category or the row axis holds the measure field.
    ''' </summary>
    Private Function Cube_Parametrer_SousTotal_Liste_Texte(ByVal p_row_mesure As Common.dsCubeConfig.dtCubeMesureRow,
                                                           ByVal p_row_mesure_Typ As Common.dsCubeConfig.dtCubeMesureRow,
                                                           ByVal p_UpFieldName As String) As String

        Dim v_RetVal_Libelle As String
        Dim v_flag_reprise_libelle_mesure As Boolean = False
        Dim v_sous_total_libelle As String
        Dim v_libelle_Mesure As String
        If p_UpFieldName = "REPORT-COLUMNAXIS" OrElse p_UpFieldName = "REPORT-ROWAXIS" Then
            v_sous_total_libelle = Me._oLocal.GetText(Asy.IdRes, "_#0719", "Total général")
            v_flag_reprise_libelle_mesure = True
        Else
            v_sous_total_libelle = Me._oLocal.GetText(Asy.IdRes, "_#0472", "Total")
            If Me._AxeCol.Contains_MeasureField_LAST_CAT() = True OrElse Me._AxeRow.Contains_MeasureField = True Then
                v_flag_reprise_libelle_mesure = True
            End If
        End If

        If v_flag_reprise_libelle_mesure = True Then
            If p_row_mesure.Generic = True Then
                ' For a generic measure the typed measure name is added unless
                ' Contains_OnlyGen_WithSameTyp is true. Example: "Total///M///T" versus
                ' "Total///M".
                If Me._dt_MesureSelectFull.Contains_OnlyGen_WithSameTyp = True Then
                    v_libelle_Mesure = p_row_mesure.MeasureName
                Else
                    v_libelle_Mesure = p_row_mesure.MeasureName & "///" & p_row_mesure_Typ.MeasureName
                End If
            Else
                v_libelle_Mesure = p_row_mesure.MeasureName
            End If
            v_RetVal_Libelle = v_sous_total_libelle & "///" & v_libelle_Mesure
        Else
            v_RetVal_Libelle = v_sous_total_libelle
        End If

        Return v_RetVal_Libelle

    End Function

#End Region

#Region " CALCULS PARTICULIERS "

    ''' <summary>
    ''' Adds the ranking column "#" on the column report axis. It is an integer with no sign, shows
    ''' a label for zero, uses a priority format and is 70 wide.
    ''' </summary>
    Private Sub Cube_Parametrer_Classement()

        Dim v_calc As New VSCubeCalc
        With v_calc
            .UpFieldName = "REPORT-COLUMNAXIS"
            .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0523", "Classement")
            .CalcCode = "#"
            .Operat = "#"
            .Style.Format.DecimalDigits = 0
            .Style.Format.Sign = eCubeSign.AucunSigne
            .Style.Format.Zero = eCubeZero.LibelleZero
            .IsPriorityFormat = True
            .CellWidth = 70
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

    ''' <summary>
    ''' The top-N setting is read from the row level matching how many row categories have a field.
    ''' One category reads RowLevel2, two read RowLevel1, three read RowLevel0. TopRows 0 adds
    ''' nothing.
    ''' </summary>
    Private Sub Cube_Parametrer_nPremiers_Report()

        If Me._AxeRow.Cat(1).FieldName.Length = 0 Then
            If Me._oCube.RowLevel2.TopRows = 0 Then Exit Sub
        ElseIf Me._AxeRow.Cat(2).FieldName.Length = 0 Then
            If Me._oCube.RowLevel1.TopRows = 0 Then Exit Sub
        Else
            If Me._oCube.RowLevel0.TopRows = 0 Then Exit Sub
        End If

        ' A "measure" field in row category 1 or 2 switches to one TOP/OTHER pair per measure;
        ' category 0 is not tested.
        If Me._AxeRow.Cat(1).FieldName = "measure" OrElse Me._AxeRow.Cat(2).FieldName = "measure" Then
            Call Me.Cube_Parametrer_nPremiers_Liste("REPORT-ROWAXIS", Me._WinCube.Doc.ConfigTableau.Limite_NbLignes)
        Else
            Call Me.Cube_Parametrer_nPremiers_Defaut("REPORT-ROWAXIS", Me._WinCube.Doc.ConfigTableau.Limite_NbLignes)
        End If

    End Sub


    ''' <summary>
    ''' Adds a TOP calc only when the limit exceeds 1, and always adds the OTHER calc. Example: a
    ''' limit of 1 yields only "Autres". The codes get the REPORT- prefix only for the row report
    ''' axis.
    ''' </summary>
    Private Sub Cube_Parametrer_nPremiers_Defaut(ByVal p_UpFieldName As String,
                                                 ByVal p_Limite_NbLignes As Integer)

        Dim v_calc As VSCubeCalc
        If p_Limite_NbLignes > 1 Then
            v_calc = New VSCubeCalc
            With v_calc
                .UpFieldName = p_UpFieldName
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1204", "Les %1 premiers", p_Limite_NbLignes)
                If p_UpFieldName = "REPORT-ROWAXIS" Then
                    .CalcCode = "REPORT-TOP"
                Else
                    .CalcCode = "LEVEL-TOP"
                End If
                .Operat = "TOP"
                .Style.Format.DecimalDigits = 0
                .Style.Format.Sign = eCubeSign.SeulementSigneMoins
                .Style.Format.Zero = eCubeZero.NonRenseigne
            End With
            Call Me._oCube.AddCalc(v_calc)
        End If

        v_calc = New VSCubeCalc
        With v_calc
            .UpFieldName = p_UpFieldName
            .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0526", "Autres")
            If p_UpFieldName = "REPORT-ROWAXIS" Then
                .CalcCode = "REPORT-OTHER"
            Else
                .CalcCode = "LEVEL-OTHER"
            End If
            .Operat = "OTHER"
            .Style.Format.DecimalDigits = 0
            .Style.Format.Sign = eCubeSign.SeulementSigneMoins
            .Style.Format.Zero = eCubeZero.NonRenseigne
        End With
        Call Me._oCube.AddCalc(v_calc)

    End Sub

    ''' <summary>
    ''' Per-measure variant of the top-N calcs. The empty filter takes every selected measure,
    ''' visible or not, in position order. All TOP calcs (only when the limit exceeds 1) are added
    ''' before any OTHER calc. Each calc uses its measure's format and colorization.
    ''' </summary>
    Private Sub Cube_Parametrer_nPremiers_Liste(ByVal p_UpFieldName As String, ByVal p_Limite_NbLignes As Integer)

        Dim v_row_mesure As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim v_row_mesure_Typ As Common.dsCubeConfig.dtCubeMesureRow = Nothing
        Dim v_row_mesure_select As Common.dsCubeConfig.dtCubeMesureSelectRow = Nothing
        Dim v_filter_select As String = ""
        Dim v_sort_select As String = Me._dt_MesureSelectFull.PositionColumn.ColumnName
        Dim v_dr_mesures_select() As DataRow
        Dim v_ind_mes As Integer

        Dim v_calc As VSCubeCalc

        If p_Limite_NbLignes > 1 Then

            v_dr_mesures_select = Me._dt_MesureSelectFull.Select(v_filter_select, v_sort_select)

            For v_ind_mes = 0 To v_dr_mesures_select.Length - 1
                v_row_mesure_select = v_dr_mesures_select(v_ind_mes)
                Me._dt_MesureRef.FindSelectedMeasures(v_row_mesure_select, v_row_mesure, v_row_mesure_Typ)

                v_calc = New VSCubeCalc
                With v_calc
                    .UpFieldName = p_UpFieldName
                    ' %1 is the row limit, and the measure name follows in brackets.
                    .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#1204", "Les %1 premiers", p_Limite_NbLignes) & " (" & v_row_mesure.MeasureName & ")"
                    If p_UpFieldName = "REPORT-ROWAXIS" Then
                        .CalcCode = "REPORT-TOP-" & v_row_mesure_select.CubeName
                    Else
                        .CalcCode = "LEVEL-TOP-" & v_row_mesure_select.CubeName
                    End If
                    .Operat = "TOP"
                    .MeasureCubeName = v_row_mesure_select.CubeName
                    .Style.Format = Me._CubeFormat(v_row_mesure.id_Style).Clone()
                    If v_row_mesure.DecimalDigits > -1 Then
                        .Style.Format.DecimalDigits = v_row_mesure.DecimalDigits
                        .Style.Format.Set_ExcelFormatString(Me._WinCube.Export_SepMilliers, Me._WinCube.Export_PointDecimal)
                    End If
                    .Style.Colorization = v_row_mesure.Colorization
                End With
                Call Me._oCube.AddCalc(v_calc)
            Next

        End If

        ' A second Select is run so the OTHER calcs are added even when the TOP loop was skipped.
        Dim v_dr_mesures_selects() As DataRow = Me._dt_MesureSelectFull.Select(v_filter_select, v_sort_select)
        For Each v_dr_mesure_select As DataRow In v_dr_mesures_selects
            v_row_mesure_select = v_dr_mesure_select

            Call Me._dt_MesureRef.FindSelectedMeasures(v_row_mesure_select, v_row_mesure, v_row_mesure_Typ)

            v_calc = New VSCubeCalc
            With v_calc
                .UpFieldName = p_UpFieldName
                .CalcName = Me._oLocal.GetText(Asy.IdRes, "_#0526", "Autres") & " (" & v_row_mesure.MeasureName & ")"
                If p_UpFieldName = "REPORT-ROWAXIS" Then
                    .CalcCode = "REPORT-OTHER-" & v_row_mesure_select.CubeName
                Else
                    .CalcCode = "LEVEL-OTHER-" & v_row_mesure_select.CubeName
                End If
                .Operat = "OTHER"
                .MeasureCubeName = v_row_mesure_select.CubeName
                .Style.Format = Me._CubeFormat(v_row_mesure.id_Style).Clone()
                If v_row_mesure.DecimalDigits > -1 Then
                    .Style.Format.DecimalDigits = v_row_mesure.DecimalDigits
                    .Style.Format.Set_ExcelFormatString(Me._WinCube.Export_SepMilliers, Me._WinCube.Export_PointDecimal)
                End If
                .Style.Colorization = v_row_mesure.Colorization
            End With
            Call Me._oCube.AddCalc(v_calc)

        Next

    End Sub

#End Region

#Region " CATEGORIES "

    ''' <summary>
    ''' Fills the passed axis level from the category row whose key is p_Code. That row's display
    ''' name, filterable flag and title display are copied, and the singular label comes from
    ''' _App_Cube.
    ''' </summary>
    Private Sub Cube_Parametrer_Level(ByRef p_Level As VSCubeAxisLevel, ByVal p_Code As String)

        Dim v_row As Common.dsCubeConfig.dtCubeCategorieRow = Me._dt_CatRef.Rows.Find(p_Code)

        p_Level.FieldName = p_Code
        p_Level.DisplayFieldName = v_row.DisplayName
        p_Level.LongName = Me._App_Cube.Get_Libelle_Categorie_Singulier(p_Code)
        p_Level.IsFilterable = v_row.IsFilterable
        p_Level.IsFiltered = False
        ' The level counts as filtered when any category in the filter list for the row's
        ' FieldName is filtered; the loop stops at the first one.
        Dim v_listeCategoriesFiltrage As List(Of String) = Me._App_Cube.Get_Liste_Categories_Filtrage(v_row.FieldName)
        For Each v_category_code As String In v_listeCategoriesFiltrage
            If CType(Me._dt_CatRef.Rows.Find(v_category_code), Common.dsCubeConfig.dtCubeCategorieRow).IsFiltered = True Then
                p_Level.IsFiltered = True
                Exit For
            End If
        Next
        p_Level.TitleDisplay = CType(v_row.TitleDisplay, eCubeTitleDisplay)
        ' Date/score categories force IsScoreGroup off; for others it is left as it was.
        If Me.Cube_Est_Categorie_Date_Score(p_Code) = True Then
            p_Level.IsScoreGroup = False
        End If

    End Sub

#End Region

End Class
