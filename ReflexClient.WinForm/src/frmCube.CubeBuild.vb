' Builds and shows a pivot-style cube from a loaded data table, and handles printing and the
' settings dialogs around it. Cube_MiseAJour either recalculates in full through Cube_Calculer or
' only re-sorts through Cube_Trier. Cube_Calculer validates the input, then opens a waiting window
' on a second thread and blocks until that window signals through _EventHandle. It then loads the
' data and calls Cube_Build, which sets texts, date rules, axis levels, measures, subtotals, sort
' and title on _oCube before calling Build. The routines share _oCube, _AxeCol/_AxeRow,
' _frmAttente, lbl_Message_Cube and _LevelIndex_MesuresCalculees_Report, so the order of calls
' inside Cube_Build matters.
Imports ReflexClient.Common
Imports ReflexCube
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Threading
Imports CalreVo.Kernel

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Déclarations"


#End Region


#Region "Construction du Cube"

    ''' <summary>
    ''' Returns the result of _oCube.Build(). The column axis must be built before the report
    ''' subtotals, because Cube_Build_ColumnAxis sets _LevelIndex_MesuresCalculees_Report and the
    ''' column subtotal calls below read it.
    ''' </summary>
    Private Function Cube_Build() As Boolean

        ' _frmAttente runs its message loop on its own thread, so progress updates go through
        ' Invoke. The number is the percentage shown, here 35.
        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, "Paramètrage du cube", 35)

        ' -1 means no calculated-measure level. Cube_Build_ColumnAxis overwrites it with 2, 1 or 0
        ' only when a measure sits on the column axis.
        _LevelIndex_MesuresCalculees_Report = -1

        With _oCube

            ' Clears the previous run first, so levels, subtotals and options from an earlier
            ' build do not carry over.
            Call .Clear()

            ' The table comes from ds_Cube, which the data-loading step fills before Cube_Build is
            ' called. Its date_cube column drives all the date groupings.
            .CubeTable = ds_Cube.Tables("dt_cube")
            .DateFieldName = "date_cube"

            ' Cube_Parametrer_Initialiser (inclus dans Cube_Build)
            .ForeColor = Color.DarkBlue
            Cube_Parametrer_Polices()

            ' Each GetText call takes a resource id and a French fallback text used when no
            ' translation is found.
            .EmptyCubeText.Text = _oLocal.GetText(Asy.IdRes, "_#0536", "Aucune donnée n'a été trouvée.")
            .AxisTitle.Label1 = _oLocal.GetText(Asy.IdRes, "_#1171", "Par")
            .AxisTitle.Label2 = _oLocal.GetText(Asy.IdRes, "_#0637", "et")

            ' Cube_Parametrer_Dates
            .CubeDate.DateTimeInfo = _oLocal.DateTimeInfo
            .CubeDate.YearLongText = _oLocal.GetText(Asy.IdRes, "_#0595", "Année")
            .CubeDate.QuarterShortText = _oLocal.GetText(Asy.IdRes, "_#1452", "Trim.")
            .CubeDate.QuarterLongText = _oLocal.GetText(Asy.IdRes, "_#0794", "Trimestre")
            .CubeDate.MonthLongText = _oLocal.GetText(Asy.IdRes, "_#0687", "Mois")
            .CubeDate.WeekLongText = _oLocal.GetText(Asy.IdRes, "_#0795", "Semaine")
            .CubeDate.WeekShortText = _oLocal.GetText(Asy.IdRes, "_#1453", "Sem.")
            .CubeDate.DayLongText = _oLocal.GetText(Asy.IdRes, "_#0775", "Jour")
            .CubeDate.DateLongText = _oLocal.GetText(Asy.IdRes, "_#1815", "Date")

            ' Cube_Parametrer_Progression
            .InitStepMessage = _oLocal.GetText(Asy.IdRes, "_#0965", "Initialisation du cube")
            .AxesStepMessage = _oLocal.GetText(Asy.IdRes, "_#0966", "Calcul des axes")
            .CubeStepMessage = _oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube")
            .CalcStepMessage = _oLocal.GetText(Asy.IdRes, "_#0967", "Calculs complexes")
            .SortStepMessage = _oLocal.GetText(Asy.IdRes, "_#0968", "Tri du cube")


            .ColorOrderDimension = eCubeDimension.Rows
            .ImageList = iml_Scorecards

            ' IIf evaluates both branches and returns Object, so CType turns the result back into
            ' the enum. With bar colouring enabled, highlighting follows the layout mask;
            ' otherwise it follows the value.
            .HighlightType = CType(IIf(_WinCube.Doc.ConfigTableau.ColorisationBarres, eCubeHighlightType.ByLayoutMask, eCubeHighlightType.ByValue), eCubeHighlightType)

            ' Cube_Parametrer_Dates
            .CubeDate.MonthLag = _WinCube.Doc.ConfigTableau.Exercice_Mois
            ' 0 numbers by day. 1 numbers by weekday when week/day categories exist, otherwise by
            ' day of month. Any other value numbers by All. DisplayDayAndMonth is only ever set to
            ' True here, and only when the data spans a single year.
            Select Case _WinCube.Doc.ConfigTableau.Numerotation_Jours
                Case 0
                    ' Par jour
                    .CubeDate.DayNumbering = eCubeDayNumbering.ByDay
                    If Cube_Est_Sur_Annee_Unique() Then .CubeDate.DisplayDayAndMonth = True
                Case 1
                    If Cube_Existe_Categories_Semaine_Jour() Then
                        .CubeDate.DayNumbering = eCubeDayNumbering.ByWeekDay
                        If Cube_Est_Sur_Annee_Unique() Then .CubeDate.DisplayDayAndMonth = True
                    Else
                        .CubeDate.DayNumbering = eCubeDayNumbering.ByMonthDay
                    End If
                Case Else
                    ' Défaut
                    .CubeDate.DayNumbering = eCubeDayNumbering.All
                    If Cube_Existe_Categories_Semaine_Jour() AndAlso Cube_Est_Sur_Annee_Unique() Then .CubeDate.DisplayDayAndMonth = True
            End Select

            ' A forced reference year starts on 1 January and is shifted by the fiscal month
            ' offset. For example, AnneeRef Y with Exercice_Mois 3 gives 1 April of Y.
            If _WinCube.Doc.ConfigTableau.AnneeRef_Forcee AndAlso _WinCube.Doc.ConfigTableau.AnneeRef > 0 Then
                .CubeDate.BaseYearDate = New Date(_WinCube.Doc.ConfigTableau.AnneeRef, 1, 1)
                .CubeDate.BaseYearDate = .CubeDate.BaseYearDate.AddMonths(_WinCube.Doc.ConfigTableau.Exercice_Mois)
            Else
                ' Without a forced year (or with a year of 0 or less), the base date is the user
                ' base's current-day setting.
                .CubeDate.BaseYearDate = _oBaseCliente.UserBaseSettings.Date_jour_base
            End If


            ' Cube_Parametrer_Formats
            Cube_Parametrer_Formats()

            ' Runs before the axes are built. Cube_Build_RowAxis then reads TopRows on the row
            ' levels to decide whether to add n-first settings.
            Cube_Parametrer_Limite_NbLignes()

            ' The column axis is built first because it sets the calculated-measure level index
            ' that the report subtotal calls below need.
            Call Cube_Build_ColumnAxis()

            Call Cube_Build_RowAxis()

            ' Cube_Parametrer_mesures (inclus dans la construction du tableau)
            If _flag_Calcul_Existe_Categorie_Mesures Then
                ' With a measures category, the measures come from the prepared list; otherwise a
                ' default measure is set.
                Call Cube_Parametrer_Mesure_Liste()
            Else
                Call Cube_Parametrer_Mesure_Defaut()
            End If


            ' Cube_Parametrer_Sous_Total (inclus dans la construction du cube)
            Call Cube_Parametrer_Largeur_Cellules()
            Call Cube_Parametrer_Score_Barre_General()


            ' Cube_Parametrer_Ecart
            If _AxeCol.Cat(0).FieldName = "Date-GAP-Y0-Y1" Then
                ' When the first column category is the year gap field, the gap is attached to the
                ' column report field at level 0.
                Call Cube_Parametrer_Ecart(_oCube.ColumnAxis.ReportFieldName, 0)
            End If


            '------------------------------------ NOUVELLE GESTION DES MESURES EXTERNES ---------------------------
            Dim flag_Calcul_Mesure_Externe_Sur_Axe_Colonnes As Boolean = (_AxeCol.Cat(1).FieldName = "measure") OrElse (_AxeCol.Cat(2).FieldName = "measure")
            ' Both flags look only at categories 1 and 2. A measure placed in category 0 does not
            ' switch the report subtotals to their list variant.
            Dim flag_Calcul_Mesure_Externe_Sur_Axe_Lignes As Boolean = (_AxeRow.Cat(1).FieldName = "measure") OrElse (_AxeRow.Cat(2).FieldName = "measure")


            ' The column report subtotal is visible when its Sum box is checked. Otherwise it is
            ' built invisible whenever a distribution or cumulative option needs it as a base.
            If _AxeCol.Chk_Sum_Report.Checked Then
                If flag_Calcul_Mesure_Externe_Sur_Axe_Colonnes Then
                    Call Cube_Parametrer_SousTotal_ColumnAxis_Liste("REPORT-COLUMNAXIS", _LevelIndex_MesuresCalculees_Report)
                Else
                    Call Cube_Parametrer_SousTotal_ColumnAxis_Defaut("REPORT-COLUMNAXIS")
                End If
            ElseIf _AxeCol.chk_Repartition_Report.Checked OrElse _AxeCol.Chk_Cum_Report.Checked OrElse _AxeCol.chk_RepartitionCum_Report.Checked Then
                ' il faut calculer les sous-totaux (invisibles) car le cumul a besoin du sous-total
                If flag_Calcul_Mesure_Externe_Sur_Axe_Colonnes Then
                    Call Cube_Parametrer_SousTotal_ColumnAxis_Liste_Invisible("REPORT-COLUMNAXIS", _LevelIndex_MesuresCalculees_Report)
                Else
                    Call Cube_Parametrer_SousTotal_ColumnAxis_Defaut_Invisible("REPORT-COLUMNAXIS")
                End If
            End If

            ' The cumulative report subtotal is added on top of the report subtotal created just
            ' above.
            If _AxeCol.Chk_Cum_Report.Checked Then
                If flag_Calcul_Mesure_Externe_Sur_Axe_Colonnes Then
                    Call Cube_Parametrer_SousTotal_Cumule_ColumnAxis_Liste("REPORT-COLUMNAXIS", _LevelIndex_MesuresCalculees_Report)
                Else
                    Call Cube_Parametrer_SousTotal_Cumule_ColumnAxis_Defaut("REPORT-COLUMNAXIS")
                End If
            End If


            ' False and True select a plain or a cumulative distribution. Both are added when both
            ' boxes are checked.
            If _AxeCol.chk_Repartition_Report.Checked Then
                Call Cube_Parametrer_Repartition_Generale(False)
            End If

            If _AxeCol.chk_RepartitionCum_Report.Checked Then
                Call Cube_Parametrer_Repartition_Generale(True)
            End If
            Cube_Parametrer_nPremiers_Report()


            ' The row report subtotal passes the Score checkbox and never highlights (False). When
            ' Sum is unchecked but _flag_Calcul_Forcer_Sum_R_Report is set, an invisible one is
            ' built instead.
            If _AxeRow.Chk_Sum_Report.Checked Then
                If flag_Calcul_Mesure_Externe_Sur_Axe_Lignes Then
                    Call Cube_Parametrer_SousTotal_RowAxis_Liste("REPORT-ROWAXIS", _AxeRow.chk_Score_Report.Checked, False)
                Else
                    Call Cube_Parametrer_SousTotal_RowAxis_Defaut("REPORT-ROWAXIS", _AxeRow.chk_Score_Report.Checked, False)
                End If
            ElseIf _flag_Calcul_Forcer_Sum_R_Report Then
                If flag_Calcul_Mesure_Externe_Sur_Axe_Lignes Then
                    Call Cube_Parametrer_SousTotal_RowAxis_Liste_Invisible("REPORT-ROWAXIS")
                Else
                    Call Cube_Parametrer_SousTotal_RowAxis_Defaut_Invisible("REPORT-ROWAXIS")
                End If
            End If


            ' Ranking is configured only when the table settings ask for it.
            If _WinCube.Doc.ConfigTableau.Classement Then
                Call Cube_Parametrer_Classement()
            End If

            ' Sort and title are applied last, once every level and subtotal exists, just before
            ' Build.
            Call Cube_Parametrer_Sort()
            Call Cube_Parametrer_Titre()

            ' The return value is assigned by function name, so the label check after the With
            ' block still runs.
            Cube_Build = .Build()

        End With


        ' Cube_Calculer clears the label before each run and Cube_Build_RowAxis may fill it, so it
        ' is shown only when this run produced a message.
        If lbl_Message_Cube.Text.Length > 0 Then
            lbl_Message_Cube.Visible = True
        End If

    End Function

    ''' <summary>
    ''' The number of filled categories picks the levels, always filling the deepest level first:
    ''' one category gives level 2, two give levels 1 and 2, three give levels 0, 1 and 2. The
    ''' calculated-measure index then becomes 2, 1 or 0.
    ''' </summary>
    Private Sub Cube_Build_ColumnAxis()

        ' On construit les niveaux de l'axe des colonnes
        With _oCube

            ' Categories are tested in order, so a filled Cat(2) is ignored when Cat(1) is empty.
            If Not _AxeCol.Cat(1).IsFilled Then

                Cube_Parametrer_Level(.ColumnLevel2, _AxeCol.Cat(0).FieldName)
                If _AxeCol.Cat(0).FieldName = "measure" Then _LevelIndex_MesuresCalculees_Report = 2  'mesure pas encore créée MAIS ds la LEVEL2 logiquement

            ElseIf Not _AxeCol.Cat(2).IsFilled Then

                Cube_Parametrer_Level(.ColumnLevel1, _AxeCol.Cat(0).FieldName)
                Cube_Parametrer_Level(.ColumnLevel2, _AxeCol.Cat(1).FieldName)
                ' A measure in either of the two categories puts the calculated measures at level
                ' 1.
                If _AxeCol.Cat(0).IsMeasureField OrElse _AxeCol.Cat(1).IsMeasureField Then _LevelIndex_MesuresCalculees_Report = 1

                ' Cube_Parametrer_Score_AP
                Cube_Parametrer_Score_Annee_Periode(.ColumnLevel2, _AxeCol.Cat(0).FieldName)

                ' Cube_Parametrer_Ecart
                If _AxeCol.Cat(1).IsGapField Then
                    ' A gap in category i is attached to the field of category i-1 at level i.
                    Call Cube_Parametrer_Ecart(_AxeCol.Cat(0).FieldName, 1)
                End If

                ' S/TOTAUX éventuels
                If _AxeCol.Cat(0).chk_Sum.Checked Then
                    ' Subtotals on category 0 are computed per measure when that category holds
                    ' the measures; otherwise a plain subtotal is used.
                    If _AxeCol.Cat(0).IsMeasureField Then
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Liste_Par_Mesure(_AxeCol.Cat(0).FieldName, 1)
                    Else
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Defaut(_AxeCol.Cat(0).FieldName)
                    End If
                End If

            Else

                Cube_Parametrer_Level(.ColumnLevel0, _AxeCol.Cat(0).FieldName)
                Cube_Parametrer_Level(.ColumnLevel1, _AxeCol.Cat(1).FieldName)
                Cube_Parametrer_Level(.ColumnLevel2, _AxeCol.Cat(2).FieldName)
                ' With three levels, a measure in any category puts the calculated measures at
                ' level 0.
                If _AxeCol.Contains_MeasureField Then _LevelIndex_MesuresCalculees_Report = 0

                ' Cube_Parametrer_Score_AP
                Cube_Parametrer_Score_Annee_Periode(.ColumnLevel1, _AxeCol.Cat(0).FieldName)
                ' Level 1 is scored against category 0, and level 2 against both category 0 and
                ' category 1.
                Cube_Parametrer_Score_Annee_Periode(.ColumnLevel2, _AxeCol.Cat(0).FieldName)
                Cube_Parametrer_Score_Annee_Periode(.ColumnLevel2, _AxeCol.Cat(1).FieldName)

                ' Cube_Parametrer_Ecart
                For i As Integer = 1 To 2
                    ' Example: a gap in Cat(2) calls Cube_Parametrer_Ecart(Cat(1).FieldName, 2); a
                    ' gap in Cat(1) uses Cat(0) and level 1.
                    If _AxeCol.Cat(i).IsGapField Then
                        Call Cube_Parametrer_Ecart(_AxeCol.Cat(i - 1).FieldName, i)
                    End If
                Next

                ' S/TOTAUX éventuels
                If _AxeCol.Cat(0).chk_Sum.Checked Then
                    ' si Catégorie 0 = les mesures
                    If _AxeCol.Cat(0).IsMeasureField Then
                        ' On affiche un sous-total pour chaque mesure
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Liste_Par_Mesure(_AxeCol.Cat(0).FieldName, 0)

                        ' si Categorie 2 = les mesures
                    ElseIf _AxeCol.Cat(2).IsMeasureField Then
                        ' On affiche le même sous-total pour chaque mesure
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Liste(_AxeCol.Cat(0).FieldName, 1)
                    Else
                        ' Sinon, on affiche un sous-total par axe normal (sans mesure)
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Defaut(_AxeCol.Cat(0).FieldName)
                    End If
                End If

                ' si Categorie 0 = les mesures
                If _AxeCol.Cat(1).chk_Sum.Checked Then
                    ' The level index passed is 0 when the measures are in category 0 and 1 when
                    ' they are in category 1. Measures in category 2 fall to the plain subtotal.
                    If _AxeCol.Cat(0).IsMeasureField Then
                        ' On affiche un sous-total pour chaque mesure
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Liste_Par_Mesure(_AxeCol.Cat(1).FieldName, 0)
                    ElseIf _AxeCol.Cat(1).IsMeasureField Then
                        ' On affiche un sous-total pour chaque mesure
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Liste_Par_Mesure(_AxeCol.Cat(1).FieldName, 1)
                    Else
                        ' Sinon, on affiche un sous-total par axe normal (sans mesure)
                        Call Cube_Parametrer_SousTotal_ColumnAxis_Defaut(_AxeCol.Cat(1).FieldName)
                    End If
                End If

            End If


        End With


    End Sub

    ''' <summary>
    ''' Row levels follow the same placement as the column axis, but this routine does not touch the
    ''' calculated-measure index. It adds n-first limits and visible or forced invisible subtotals.
    ''' It also writes a message when measures sit on the rows and a calculated measure exists.
    ''' </summary>
    Private Sub Cube_Build_RowAxis()

        ' On construit les niveaux de l'axe des lignes
        With _oCube

            ' Categories are tested in order, so a filled Cat(2) is ignored when Cat(1) is empty.
            If Not _AxeRow.Cat(1).IsFilled Then

                Call Cube_Parametrer_Level(.RowLevel2, _AxeRow.Cat(0).FieldName)

            ElseIf Not _AxeRow.Cat(2).IsFilled Then

                Cube_Parametrer_Level(.RowLevel1, _AxeRow.Cat(0).FieldName)
                Cube_Parametrer_Level(.RowLevel2, _AxeRow.Cat(1).FieldName)

                ' Cube_Parametrer_nPremiers
                If _oCube.RowLevel2.TopRows > 0 Then
                    ' With two levels, the n-first limit applies to category 0's field using
                    ' Limite_NbLignes_1. The list variant is used when the inner category holds
                    ' the measures.
                    If _AxeRow.Cat(1).IsMeasureField Then
                        Call Cube_Parametrer_nPremiers_Liste(_AxeRow.Cat(0).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_1)
                    Else
                        Call Cube_Parametrer_nPremiers_Defaut(_AxeRow.Cat(0).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_1)
                    End If
                End If

                ' S/TOTAUX éventuels
                If _AxeRow.Cat(0).chk_Sum.Checked Then
                    ' When Sum is unchecked, _flag_Calcul_Forcer_Sum_R0 still forces an invisible
                    ' subtotal on category 0.
                    If _AxeRow.Cat(1).IsMeasureField Then
                        Call Cube_Parametrer_SousTotal_RowAxis_Liste(_AxeRow.Cat(0).FieldName, _AxeRow.Cat(0).chk_Score.Checked, _AxeRow.Cat(0).chk_Highlight.Checked)
                    Else
                        Call Cube_Parametrer_SousTotal_RowAxis_Defaut(_AxeRow.Cat(0).FieldName, _AxeRow.Cat(0).chk_Score.Checked, _AxeRow.Cat(0).chk_Highlight.Checked)
                    End If
                ElseIf _flag_Calcul_Forcer_Sum_R0 Then
                    If _AxeRow.Cat(1).IsMeasureField Then
                        Call Cube_Parametrer_SousTotal_RowAxis_Liste_Invisible(_AxeRow.Cat(0).FieldName)
                    Else
                        Call Cube_Parametrer_SousTotal_RowAxis_Defaut_Invisible(_AxeRow.Cat(0).FieldName)
                    End If
                End If


            Else

                Call Cube_Parametrer_Level(.RowLevel0, _AxeRow.Cat(0).FieldName)
                Call Cube_Parametrer_Level(.RowLevel1, _AxeRow.Cat(1).FieldName)
                Call Cube_Parametrer_Level(.RowLevel2, _AxeRow.Cat(2).FieldName)

                ' Cube_Parametrer_nPremiers
                If _oCube.RowLevel1.TopRows > 0 Then
                    ' The level 1 limit applies to category 0 using Limite_NbLignes_1, and the
                    ' level 2 limit applies to category 1 using Limite_NbLignes_2. Each uses the
                    ' list variant when measures sit below it.
                    If _AxeRow.Cat(1).FieldName = "measure" OrElse _AxeRow.Cat(2).FieldName = "measure" Then
                        Call Cube_Parametrer_nPremiers_Liste(_AxeRow.Cat(0).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_1)
                    Else
                        Call Cube_Parametrer_nPremiers_Defaut(_AxeRow.Cat(0).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_1)
                    End If
                End If
                If _oCube.RowLevel2.TopRows > 0 Then
                    If _AxeRow.Cat(2).FieldName = "measure" Then
                        Call Cube_Parametrer_nPremiers_Liste(_AxeRow.Cat(1).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_2)
                    Else
                        Call Cube_Parametrer_nPremiers_Defaut(_AxeRow.Cat(1).FieldName, _WinCube.Doc.ConfigTableau.Limite_NbLignes_2)
                    End If
                End If

                ' S/TOTAUX éventuels
                If _AxeRow.Cat(0).chk_Sum.Checked Then
                    ' No subtotal is built when category 0 holds the measures. The list variant is
                    ' chosen only when category 2 holds them, so measures in category 1 take the
                    ' default variant.
                    If Not _AxeRow.Cat(0).IsMeasureField Then
                        If _AxeRow.Cat(2).IsMeasureField Then
                            Call Cube_Parametrer_SousTotal_RowAxis_Liste(_AxeRow.Cat(0).FieldName, _AxeRow.Cat(0).chk_Score.Checked, _AxeRow.Cat(0).chk_Highlight.Checked)
                        Else
                            Call Cube_Parametrer_SousTotal_RowAxis_Defaut(_AxeRow.Cat(0).FieldName, _AxeRow.Cat(0).chk_Score.Checked, _AxeRow.Cat(0).chk_Highlight.Checked)
                        End If
                    End If
                ElseIf _flag_Calcul_Forcer_Sum_R0 Then
                    If Not _AxeRow.Cat(0).IsMeasureField Then
                        If _AxeRow.Cat(2).IsMeasureField Then
                            Call Cube_Parametrer_SousTotal_RowAxis_Liste_Invisible(_AxeRow.Cat(0).FieldName)
                        Else
                            Call Cube_Parametrer_SousTotal_RowAxis_Defaut_Invisible(_AxeRow.Cat(0).FieldName)
                        End If
                    End If
                End If
                ' Category 1 follows the same rules, with _flag_Calcul_Forcer_Sum_R1 forcing an
                ' invisible subtotal.
                If _AxeRow.Cat(1).chk_Sum.Checked Then
                    If Not _AxeRow.Cat(0).IsMeasureField Then
                        If _AxeRow.Cat(2).IsMeasureField Then
                            Call Cube_Parametrer_SousTotal_RowAxis_Liste(_AxeRow.Cat(1).FieldName, _AxeRow.Cat(1).chk_Score.Checked, _AxeRow.Cat(1).chk_Highlight.Checked)
                        Else
                            Call Cube_Parametrer_SousTotal_RowAxis_Defaut(_AxeRow.Cat(1).FieldName, _AxeRow.Cat(1).chk_Score.Checked, _AxeRow.Cat(1).chk_Highlight.Checked)
                        End If
                    End If
                Else
                    If _flag_Calcul_Forcer_Sum_R1 Then
                        If Not _AxeRow.Cat(0).IsMeasureField Then
                            If _AxeRow.Cat(2).IsMeasureField Then
                                Call Cube_Parametrer_SousTotal_RowAxis_Liste_Invisible(_AxeRow.Cat(1).FieldName)
                            Else
                                Call Cube_Parametrer_SousTotal_RowAxis_Defaut_Invisible(_AxeRow.Cat(1).FieldName)
                            End If
                        End If
                    End If
                End If

            End If


        End With

        ' This message is set after the levels are built and is displayed by Cube_Build once Build
        ' has run.
        If _AxeRow.Contains_MeasureField AndAlso Mesure_Existe_Mesure_Calculee() Then
            lbl_Message_Cube.Text = _oLocal.GetText(Asy.IdRes, "_#0633", "Les mesures calculées ne peuvent pas être affichées%/car les mesures sont sur l'axe des lignes")
        End If

        Return

    End Sub

    ''' <summary>
    ''' Holding Ctrl forces a full recalculation. Otherwise the cube is only re-sorted unless the
    ''' document already asks for a recalculation. The table tab is selected first, so the result is
    ''' visible.
    ''' </summary>
    Private Sub Cube_MiseAJour()

        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the long work blocks the UI thread.
        Application.DoEvents()

        bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0634", "Calcul en cours, merci de patienter ...")

        If My.Computer.Keyboard.CtrlKeyDown Then
            _WinCube.RecalculerTableau = True
        End If

        ongr_Principal.SelectedTab = ong_Tableau

        ' A full recalculation reloads the data and rebuilds the cube. Cube_Trier only reapplies
        ' the sort to the existing cube.
        If _WinCube.RecalculerTableau Then
            Call Cube_Calculer()
        Else
            Call Cube_Trier()
        End If

        Cursor.Current = Cursors.Default
        Application.DoEvents()
        ' Brings this form back to the front after the waiting window on the other thread has
        ' closed.
        Me.Show()
        Me.BringToFront()


    End Sub

    ''' <summary>
    ''' Same wrapper as Cube_MiseAJour, but it always recalculates and returns Cube_Calculer's
    ''' result.
    ''' </summary>
    Private Function Cube_Calculer_a_l_Ouverture() As Boolean

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#0634", "Calcul en cours, merci de patienter ...")

        Cube_Calculer_a_l_Ouverture = Cube_Calculer()

        Cursor.Current = Cursors.Default
        Application.DoEvents()
        Me.Show()
        Me.BringToFront()


    End Function

    ''' <summary>
    ''' Returns True only after every step succeeds. Each failure stops the stopwatch, clears the
    ''' status bar and returns False. Once the waiting window is open, a failure also has to close
    ''' it and show the panel again. On success the result is either exported (NoDraw) or displayed.
    ''' </summary>
    Public Function Cube_Calculer() As Boolean

        Dim v_Titre As String = _oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube")

        _Titre_Filtre = ""
        _Titre_Mesure = ""

        ' Clearing the label here means Cube_Build only shows messages raised during this run.
        lbl_Message_Cube.Text = ""
        lbl_Message_Cube.Visible = False

        _Msg_Controle = ""

        ' Times the whole run, validation included. The elapsed time is shown through
        ' Formulaire_Afficher_Chrono on success.
        _Chrono = New Stopwatch
        _Chrono.Start()


        ' -----------------------------------------------------------------------------------------------------
        ' VERIFICATION de la SAISIE globale de l'utilisateur
        ' -----------------------------------------------------------------------------------------------------

        If Not Formulaire_Saisie_Valider() Then
            ' The waiting window does not exist yet, so there is nothing to close on this path.
            _Chrono.Stop()
            bar_Status_Msg.Text = ""
            Return False
        End If

        ' An error box appears only when the control left a message in _Msg_Controle; otherwise it
        ' fails silently.
        If Not Cube_Controle_global_saisie() Then
            _Chrono.Stop()
            bar_Status_Msg.Text = ""
            If _Msg_Controle.Length > 0 Then
                _WinBox.AffMsg_Erreur(_Msg_Controle, v_Titre)
            End If
            Return False
        End If


        ' -----------------------------------------------------------------------------------------------------
        ' FENETRE d'ATTENTE - CHARGEMENT de la RST
        ' -----------------------------------------------------------------------------------------------------
        pan_Cube.Visible = False
        ' The panel stays hidden while it is rebuilt, and scrolling is reset to the top-left
        ' corner.
        pan_Cube.AutoScrollPosition = New Point(0, 0)

        ' A new auto-reset event is stored in _EventHandle(0) on each run. The waiting window
        ' receives the same array and signals it.
        _EventHandle(0) = New Threading.EventWaitHandle(False, Threading.EventResetMode.AutoReset)

        ' The waiting window runs its own ShowDialog loop on this second thread, so it can repaint
        ' and take a cancel request while the UI thread computes.
        Dim v_trd_AfficherFenetreAttente As New System.Threading.Thread(AddressOf Cube_Thread_Fenetre_Attente)

        v_trd_AfficherFenetreAttente.Start(v_Titre)

        'Attente du Shown du frmSynchro
        System.Threading.WaitHandle.WaitAny(_EventHandle)

        ' The waiting window has signalled by this point, so _frmAttente is set and can be used
        ' through Invoke below.
        Call Mesure_Preparer_Liste()


        If _flag_Calcul_Existe_Mesure_Externe Then
            ' External measures are checked after the window opens, so a failure here must close
            ' it and show the panel again.
            If Not Cube_Controle_mesures_externes() Then
                pan_Cube.Visible = True
                Call Formulaire_Fermer_Fenetre_Attente()
                _Chrono.Stop()
                bar_Status_Msg.Text = ""
                _WinBox.AffMsg_Erreur(_Msg_Controle, v_Titre)
                Return False
            End If
        End If


        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, _oLocal.GetText(Asy.IdRes, "_#0969", "Lecture des données"), 10)


        ' -----------------------------------------------------------------------------------------------------
        ' LECTURE des DONNEES
        ' -----------------------------------------------------------------------------------------------------


        If Not Cube_Charger_Dataset_Donnees(eDemandeRequeteSQL.Standard) Then
            pan_Cube.Visible = True
            Call Formulaire_Fermer_Fenetre_Attente()
            ' A default error text is used only when the loader left _Msg_Controle empty.
            If _Msg_Controle.Length = 0 Then _Msg_Controle = _oLocal.GetText(Asy.IdRes, "_#0835", "Echec de la lecture des données")
            _Chrono.Stop()
            bar_Status_Msg.Text = ""
            _WinBox.AffMsg_Erreur(_Msg_Controle, v_Titre)
            Return False
        End If


        ' The cancel request is read once, after loading. The run stops without any message.
        If _frmAttente.ArretDemande Then
            pan_Cube.Visible = True
            Call Formulaire_Fermer_Fenetre_Attente()
            _Chrono.Stop()
            bar_Status_Msg.Text = ""
            Return False
        End If


        ' -----------------------------------------------------------------------------------------------------
        ' CONSTRUCTION du CUBE
        ' -----------------------------------------------------------------------------------------------------

        If Not Cube_Build() Then
            ' No error box is shown here. The form is brought back to the front because the
            ' waiting window may have held focus.
            pan_Cube.Visible = True
            Call Formulaire_Fermer_Fenetre_Attente()
            _Chrono.Stop()
            bar_Status_Msg.Text = ""
            Application.DoEvents()
            Me.Show()
            Me.BringToFront()
            Return False
        End If


        ' -----------------------------------------------------------------------------------------------------
        ' FIN TRAITEMENT
        ' -----------------------------------------------------------------------------------------------------

        _Chrono.Stop()

        Call Formulaire_Afficher_Chrono(_Chrono.Elapsed)

        pan_Cube.Visible = True
        Call Formulaire_Fermer_Fenetre_Attente()

        ' In NoDraw mode the result goes straight to the spreadsheet export, and the recalculation
        ' flag is left as it was.
        If _oCube.NoDraw Then
            ' On lance l'export
            _WinCube.Tableur_Exporter()
        Else
            ' On masque l'alerte de Recalcul Nécessaire
            _WinCube.RecalculerTableau = False
            ' Export and graph settings are enabled only after a displayed, successful build.
            Call Formulaire_Export_Autoriser(True)
            Graph_Configurer(True)
        End If

        Cube_Calculer = True


    End Function

    ''' <summary>
    ''' Re-sorts the cube already built, without reading data again. It uses the same waiting-window
    ''' handshake as Cube_Calculer, but has no failure or cancel path.
    ''' </summary>
    Private Sub Cube_Trier()

        ' Fenetre d'attente
        Dim v_Titre As String = _oLocal.GetText(Asy.IdRes, "_#0539", "Calcul du cube")

        Cursor.Current = Cursors.WaitCursor

        pan_Cube.AutoScrollPosition = New Point(0, 0)

        _EventHandle(0) = New Threading.EventWaitHandle(False, Threading.EventResetMode.AutoReset)

        Dim v_trd_AfficherFenetreAttente As New System.Threading.Thread(AddressOf Cube_Thread_Fenetre_Attente)

        v_trd_AfficherFenetreAttente.Start(v_Titre)

        'Attente du Shown du frmSynchro
        System.Threading.WaitHandle.WaitAny(_EventHandle)

        _frmAttente.Invoke(_frmAttente.Delegate_Attente_Progression, "Tri", 10)

        ' The sort settings are read again from the form before _oCube.Sort applies them.
        Cube_Parametrer_Sort()

        _oCube.Sort()

        Call Formulaire_Export_Autoriser(True)
        Graph_Configurer(True)

        Call Formulaire_Fermer_Fenetre_Attente()

        bar_Status_Msg.Text = ""

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs on the waiting-window thread. It publishes the new frmSynchro in _frmAttente and
    ''' _WinCube.frmAttente before showing it, then hands it the shared _EventHandle to signal.
    ''' ShowDialog blocks this thread until Delegate_Attente_Fermer closes the window, and only then
    ''' is the window disposed.
    ''' </summary>
    Public Sub Cube_Thread_Fenetre_Attente(p_Titre As Object)

        _frmAttente = New frmSynchro

        _WinCube.frmAttente = _frmAttente


        With _frmAttente

            .StartPosition = FormStartPosition.CenterScreen

            .EventHandle = _EventHandle
            .AfficherBoutonAnnuler = True

            ' The title arrives as Object because Thread.Start passes a single Object argument.
            .TitreProgression = CStr(p_Titre)
            .EtatProgression = ""
            .PourcentageProgression = 0

            .Formulaire_Configurer()

            .ShowDialog()

            .Dispose()

        End With

    End Sub


    ''' <summary>
    ''' Prints with the print settings saved in the document, so any changes made while printing are
    ''' written back there.
    ''' </summary>
    Private Sub Cube_Imprimer(p_Direct As Boolean)

        Call Formulaire_Imprimer(_WinCube.Doc.Tableau_PrintSettings, p_Direct)

    End Sub

    ''' <summary>
    ''' Copies the saved page settings into _WinPrint, prints directly or opens a preview, then
    ''' copies the possibly changed settings back into p_PageSettings. This lets the next print
    ''' start from the user's last choices.
    ''' </summary>
    Private Sub Formulaire_Imprimer(p_PageSettings As claXMLCubePrintSettings, p_Direct As Boolean)

        With p_PageSettings

            _WinPrint.PageSettings.Landscape = .Landscape

            ' A MarginTop of -1 marks margins that were never saved. In that case _WinPrint keeps
            ' its own margins, and only the top value is tested.
            If .MarginTop <> -1 Then
                _WinPrint.PageSettings.Margins.Top = .MarginTop
                _WinPrint.PageSettings.Margins.Bottom = .MarginBottom
                _WinPrint.PageSettings.Margins.Left = .MarginLeft
                _WinPrint.PageSettings.Margins.Right = .MarginRight
            End If

            _WinPrint.PrintAdjustment = .Adjustment

            If p_Direct Then
                Call _WinPrint.Impression_Directe_Preferences()
            Else
                Call _WinPrint.Ouvrir_Apercu()
            End If

            .Landscape = _WinPrint.PageSettings.Landscape
            .MarginTop = _WinPrint.PageSettings.Margins.Top
            .MarginBottom = _WinPrint.PageSettings.Margins.Bottom
            .MarginLeft = _WinPrint.PageSettings.Margins.Left
            .MarginRight = _WinPrint.PageSettings.Margins.Right
            .Adjustment = _WinPrint.PrintAdjustment

        End With

    End Sub

#End Region

#Region "Formulaire"

    ''' <summary>
    ''' Whatever the dialog result, the form is frozen, date groups, year names and panels are
    ''' rebuilt, a recalculation is requested, and the form is unfrozen. The cube is recalculated
    ''' straight away only when the dialog returns Retry.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Fenetre_Configuration()

        Dim v_Frm As New frmCubeConfig
        v_Frm.Formulaire_Configurer(_oBag, Me)

        Dim v_return As DialogResult

        v_return = v_Frm.ShowDialog(Me)
        v_Frm.Dispose()

        ' Formulaire_Geler and Formulaire_Degeler take the same token, so this freeze is released
        ' only by the matching call below.
        Call Formulaire_Geler(eJetonGelFormulaire.Ouvrir_Fenetre)

        Call Construction_MAJ_Groupe_Dates_tvw_Categories()
        Call Cube_Basculer_Noms_Annee_Exercice()

        Call Construction_Agencer_Pan_Construction()
        Call Construction_Agencer_Pan_Selection()
        Call Construction_Agencer_Pan_Temporel()

        Call Formulaire_Demande_Recalcul()

        ' The graph option checkbox is refreshed from the document, which the dialog may have
        ' changed.
        chk_Graph_IgnorerAutres.Checked = _WinCube.Doc.ConfigGraphique.IgnorerAutres

        Call Formulaire_Degeler(eJetonGelFormulaire.Ouvrir_Fenetre)
        Call Formulaire_Agencer()

        If v_return = DialogResult.Retry Then
            Call Cube_MiseAJour()
        End If


    End Sub

    ''' <summary>
    ''' Keeps the row sort choices across the measures dialog: they are saved per category index
    ''' before the dialog opens and selected again after the panels are rebuilt. Recalculation on
    ''' Retry happens only when p_Avec_Recalcul is True.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Fenetre_Mesures(p_Avec_Recalcul As Boolean)

        Dim v_Frm As New frmCubeMesures

        For i As Integer = 0 To _AxeRow.Cat.GetUpperBound(0)
            ' The key is the row category index, and the value is the sort value mapped through
            ' _RowSortValue from the combo's selected index.
            v_Frm.SortName_Selected.Add(i, _RowSortValue(_AxeRow.Cat(i).cbo_SortName.SelectedIndex))

        Next i

        v_Frm.Formulaire_Configurer(Me)

        Dim v_return As DialogResult

        v_return = v_Frm.ShowDialog()
        v_Frm.Dispose()


        Call Formulaire_Geler(eJetonGelFormulaire.Ouvrir_Fenetre)

        ' Keywords in the measure tables are replaced before the panels are laid out again.
        Mesure_Remplacer_MotsCles_Tables()

        Call Construction_Agencer_Pan_Construction()
        Call Construction_Agencer_Pan_Selection()

        'Permet de récupérer les tris des colonnes
        For i As Integer = 0 To _AxeRow.Cat.GetUpperBound(0)
            ' The values come from the dialog's SortName_Selected after it closed, so the dialog
            ' may have changed the sort selected for a category.
            _AxeRow.Cat(i).Select_Combo_Tri(v_Frm.SortName_Selected(i))
        Next i

        Call Formulaire_Demande_Recalcul()

        Call Formulaire_Degeler(eJetonGelFormulaire.Ouvrir_Fenetre)

        If v_return = DialogResult.Retry Then
            If p_Avec_Recalcul Then
                Call Cube_MiseAJour()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the waiting window through Invoke, so the close runs on the window's own thread.
    ''' Nothing happens if the window was never created or has no handle. Any exception is
    ''' swallowed, and the cursor is always reset.
    ''' </summary>
    Public Sub Formulaire_Fermer_Fenetre_Attente()

        Try
            If _frmAttente Is Nothing = False Then
                If _frmAttente.IsHandleCreated Then
                    _frmAttente.Invoke(_frmAttente.Delegate_Attente_Fermer)
                End If
            End If
        Catch
        End Try

        Cursor.Current = Cursors.Default

    End Sub

#End Region

End Class
