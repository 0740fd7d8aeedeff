' Builds and drives the cube's graph tab: it fills the measure pickers and option checkboxes,
' checks that the table layout suits the chosen chart model, and creates the chart control with
' its titles and units. It also pulls labels and values out of the cube axes for each model.
' Graph_Calculer is the entry point: it resets _Flag_Graph_OK, falls back to a default graph type
' when none is chosen, destroys the previous chart and hands off to the method for the selected
' model. Most steps share state through _iChart, _dt_MesureSelect and
' _WinCube.Doc.ConfigGraphique. Order matters in two places: Graph_Charger_Controles_Mesures_1
' must run before Graph_Charger_Controles_Mesures_2, which reads the first combo's selection, and
' Graph_Detruire detaches the chart's events before a new chart is built.
Imports ReflexClient.Common
Imports ReflexCube
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Library

Partial Public Class frmCube
    Inherits Form

#Region "Fields prives"

#End Region

#Region "Methodes privees"

    ''' <summary>
    ''' Fills the first measure combo and the measure checklist from the cube's visible measures,
    ''' ticking those that _dt_MesureSelect flags as shown in the graph. Returns False when no
    ''' measure is visible, so callers can tell that there is nothing to plot.
    ''' </summary>
    Private Function Graph_Charger_Controles_Mesures_1() As Boolean

        Dim objMesure As VSCubeMeasure
        Dim Flag_Visible As Boolean
        Dim FlagSelection As Boolean = False

        ' Formulaire_Geler and Formulaire_Degeler take the same token and bracket the whole
        ' reload; any early return added between them must also call Formulaire_Degeler with that
        ' token.
        Me.Formulaire_Geler(eJetonGelFormulaire.Graph_Charger_Controles)

        Me.cbo_Graph_Mesure1.ClearKeys()
        Me.chklis_Graph_Mesure.Items.Clear()
        For Each objMesure In _oCube.MeasureList
            If objMesure.Visible Then
                Me.cbo_Graph_Mesure1.AddKey(
                    Item:=objMesure.CondensedMeasureName,
                    Key:=objMesure.CubeName)

                ' The selection table, not the combo, decides the checked state; FlagSelection
                ' records whether at least one visible measure came back ticked.
                Flag_Visible = Me._dt_MesureSelect.IsSelectedInGraph(objMesure.CubeName)

                Me.chklis_Graph_Mesure.Items.Add(
                    item:=objMesure,
                    isChecked:=Flag_Visible)

                If Flag_Visible Then FlagSelection = True
            End If
        Next

        ' Guarantees at least one measure in the graph. For example, with three visible measures
        ' and none flagged, item 0 is ticked and written back through SelectInGraph, so
        ' Get_SelectedInGraph_MeasureList later returns exactly that one name instead of an empty
        ' list.
        If Me.chklis_Graph_Mesure.Items.Count > 0 AndAlso Not FlagSelection Then
            Me.chklis_Graph_Mesure.SetItemChecked(0, True)
            Me._dt_MesureSelect.SelectInGraph(
                p_CubeName:=CType(Me.chklis_Graph_Mesure.Items.Item(0), VSCubeMeasure).CubeName,
                p_IsSelected:=True)
        End If

        ' The saved Mesure1 is selected here, and Graph_Charger_Controles_Mesures_2 reads
        ' SelectedKey from this combo, so this call has to finish before the second combo is
        ' filled.
        Me.cbo_Graph_Mesure1.SelectKey(Me._WinCube.Doc.ConfigGraphique.Mesure1)

        Me.Formulaire_Degeler(eJetonGelFormulaire.Graph_Charger_Controles)

        Return (Me.cbo_Graph_Mesure1.Items.Count > 0)

    End Function

    ''' <summary>
    ''' Fills the second measure combo with every visible measure except the one selected in the
    ''' first combo, so the two-measure model never offers the same measure twice. For example, with
    ''' visible measures A, B and C and A selected in combo 1, combo 2 holds B and C. Returns False
    ''' when no other visible measure is left.
    ''' </summary>
    Private Function Graph_Charger_Controles_Mesures_2() As Boolean

        Dim objMesure As VSCubeMeasure

        Me.Formulaire_Geler(eJetonGelFormulaire.Graph_Charger_Controles)

        Me.cbo_Graph_Mesure2.ClearKeys()

        For Each objMesure In _oCube.MeasureList
            ' Compares cube names, the same keys that AddKey stored in combo 1, not the condensed
            ' display names.
            If objMesure.Visible AndAlso objMesure.CubeName <> Me.cbo_Graph_Mesure1.SelectedKey Then
                Me.cbo_Graph_Mesure2.AddKey(
                    Item:=objMesure.CondensedMeasureName,
                    Key:=objMesure.CubeName)
            End If
        Next

        Me.cbo_Graph_Mesure2.SelectKey(Me._WinCube.Doc.ConfigGraphique.Mesure2)

        Me.Formulaire_Degeler(eJetonGelFormulaire.Graph_Charger_Controles)

        Return (Me.cbo_Graph_Mesure2.Items.Count > 0)

    End Function

    ''' <summary>
    ''' Shows or hides the option checkboxes according to the selected graph definition, and unticks
    ''' every option it hides so a hidden option cannot still change the chart. The "Aucun" graph
    ''' hides the whole options group.
    ''' </summary>
    Private Sub Graph_Agencer_Options()

        Dim Flag_Interpol As Boolean = False
        Dim Flag_Etiquette As Boolean = False
        Dim Flag_Pourcentage As Boolean = False

        ' Leaves grp_Graph_Axes untouched on this early exit; only the options group is hidden.
        If Me._dic_Graph.SelectedItem.Id = dicGraphCube.eGraphCube.Aucun Then
            Me.grp_Graph_Options.Visible = False
            Exit Sub
        End If

        Flag_Interpol = Me._dic_Graph.SelectedItem.Option_Interpol
        Flag_Etiquette = True
        ' The percentage option is offered only for the treemap model.
        Flag_Pourcentage = (Me._dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Treemap)
        ' Both _Flag_Graph_Etiquettes_total and _Flag_Graph_Etiquettes_detail are form fields, so
        ' the values computed here remain readable after the method returns.
        Me._Flag_Graph_Etiquettes_total = Me._dic_Graph.SelectedItem.Option_CourbeTotal

        Me._Flag_Graph_Etiquettes_detail = Me._dic_Graph.SelectedItem.Option_EtiqDetail
        If Me._Flag_Graph_Etiquettes_detail AndAlso Not Me.chk_Graph_Etiquettes.Checked Then
            ' Inutile d'afficher les options de détail si les étiquettes ne sont pas cochées
            Me._Flag_Graph_Etiquettes_detail = False
        End If

        ' On Layout les flowLayoutPanel (Autinag_Layout = False)
        Me.flp_Graph_Options.SuspendLayout()

        Me.chk_Graph_Interpol.Visible = Flag_Interpol
        Me.chk_Graph_Etiquettes.Visible = Flag_Etiquette
        ' Detail labels show only when the definition allows them and the main labels box is
        ' ticked, because of the reset just above.
        Me.chk_Graph_EtiquettesDetail.Visible = Me._Flag_Graph_Etiquettes_detail
        Me.chk_Graph_Pourcentages.Visible = Flag_Pourcentage
        Me.chk_Graph_Total.Visible = Me._Flag_Graph_Etiquettes_total

        If Not Me._Flag_Graph_Etiquettes_total Then
            Me.chk_Graph_Total.Checked = False
        End If

        If Not Flag_Etiquette Then
            Me.chk_Graph_Etiquettes.Checked = False
            Me.chk_Graph_EtiquettesDetail.Checked = False
        End If

        ' Keeps the checked state consistent with visibility: a hidden detail-labels box is always
        ' unticked.
        If Not Me._Flag_Graph_Etiquettes_detail Then Me.chk_Graph_EtiquettesDetail.Checked = False

        ' With detail labels hidden, the flow breaks after the labels box and the next visible
        ' option starts a new row; with detail labels shown, the detail box follows the labels box
        ' on the same row.
        Me.flp_Graph_Options.SetFlowBreak(Me.chk_Graph_Etiquettes, Not Me._Flag_Graph_Etiquettes_detail)

        ' Repositionner les controles dans l'ordre qui nous convient
        Me.flp_Graph_Options.Controls.SetChildIndex(Me.chk_Graph_Interpol, 1)
        ' Child indexes fix the visual order inside the flow panel, since visibility changes alone
        ' do not reorder controls.
        Me.flp_Graph_Options.Controls.SetChildIndex(Me.chk_Graph_Etiquettes, 2)
        Me.flp_Graph_Options.Controls.SetChildIndex(Me.chk_Graph_EtiquettesDetail, 3)
        Me.flp_Graph_Options.Controls.SetChildIndex(Me.chk_Graph_Pourcentages, 4)
        Me.flp_Graph_Options.Controls.SetChildIndex(Me.chk_Graph_Total, 5)

        ' Paired with SuspendLayout above, so the panel lays out once after all visibility,
        ' flow-break and index changes.
        Me.flp_Graph_Options.ResumeLayout()

        Me.grp_Graph_Options.Visible = True
        Me.grp_Graph_Axes.Visible = True

    End Sub

    ''' <summary>
    ''' Releases the tooltip and the chart control, then clears the screen panel and marks the graph
    ''' as not built. It can run when nothing was built, because both fields are tested for Nothing
    ''' first.
    ''' </summary>
    Private Sub Graph_Detruire()

        ' Libere les objets graphiques
        If Me._Graph_ToolTip IsNot Nothing Then
            Me._Graph_ToolTip.Dispose()
            Me._Graph_ToolTip = Nothing
        End If

        If Me._iChart IsNot Nothing Then

            Try
                ' Handlers are removed before Dispose so the form stops receiving Print and
                ' LeftClick events from a chart it no longer owns.
                RemoveHandler Me._iChart.Print, AddressOf Me.Graph_evt_Print
                RemoveHandler Me._iChart.LeftClick, AddressOf Me.Graph_evt_LeftClick

                Me._iChart.Dispose()
                ' Setting the field to Nothing is what lets the next Graph_Nouveau and the Nothing
                ' test above tell that no chart exists.
                Me._iChart = Nothing

            Catch ex As Exception

            End Try

        End If

        Me.pan_Chart.Controls.Clear()
        ' Any caller that tears down the chart also loses the "graph OK" state, and Graph_Calculer
        ' sets it again only on success.
        Me._Flag_Graph_OK = False

    End Sub

    ''' <summary>
    ''' Creates the chart control for the selected model, wires its events, passes it the style ids
    ''' that define units, builds the multi-line title and places the control in either the print
    ''' panel or the screen panel. Returns False only when the measure-axis case finds no selected
    ''' measure; the partial chart is then destroyed.
    ''' </summary>
    Private Function Graph_Nouveau() As Boolean

        Dim DTS_MesureSelect As dsCubeConfig.dtCubeMesureSelectRow = Nothing
        Dim DTS_MesureDeux As dsCubeConfig.dtCubeMesureSelectRow = Nothing
        Dim DT_Mesure As dsCubeConfig.dtCubeMesureRow = Nothing
        Dim lst_Measure As List(Of String)

        Dim Titre_General As String = ""
        Dim Titre_Sous As String = ""

        Dim GraphType As dicGraphCube.eGraphCubeModele = Me._dic_Graph.SelectedItem.Modele

        If GraphType = dicGraphCube.eGraphCubeModele.Treemap Then
            ' The treemap and standard charts are both driven through _iChart with the same
            ' members (Initialiser, titles, Print, LeftClick), so the rest of the method does not
            ' depend on the model.
            Me._iChart = New CtlTreemapCube(Me._oBag)
        Else
            Me._iChart = New CtlChartCube(Me._oBag)
        End If

        AddHandler Me._iChart.Print, AddressOf Me.Graph_evt_Print
        AddHandler Me._iChart.LeftClick, AddressOf Me.Graph_evt_LeftClick

        Me._Graph_ToolTip = New ToolTip

        ' Recuperation des unites pour l'etiquetage
        If Me._dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.DeuxMesures Then
            ' Two-measure model: Mesure1 gives the first style (y axis) and Mesure2 the second
            ' (bubble size), and the title gets one line for each.
            DTS_MesureSelect = Me._dt_MesureSelectFull.FindByCubeName(Me._WinCube.Doc.ConfigGraphique.Mesure1)
            Titre_General = Me._oLocal.GetText(Asy.IdRes, "_#1687", "Mesure en ordonnée", New String() {}) & " : " & Me._oCube.GetCondensedMeasureName(DTS_MesureSelect.CubeName)
            DTS_MesureDeux = Me._dt_MesureSelectFull.FindByCubeName(Me._WinCube.Doc.ConfigGraphique.Mesure2)
            Titre_General &= vbCrLf & Me._oLocal.GetText(Asy.IdRes, "_#1689", "Taille des bulles", New String() {}) & " : " & Me._oCube.GetCondensedMeasureName(DTS_MesureDeux.CubeName)

            Me._iChart.Initialiser(Me._dic_Graph.SelectedItem, DTS_MesureSelect.id_Style, DTS_MesureDeux.id_Style, Me._App_Cube.Parametre_Devise)
        Else
            ' Picks the style source in three cases: a measure axis uses the first measure
            ' selected in the graph; a cube with a measure category uses Mesure1; otherwise the
            ' table's default measure is looked up in the reference table.
            If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure OrElse
                (Me._dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille AndAlso Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure) Then

                ' Cas des graphiques avec la presence d'un axe de mesures (tous modeles)
                lst_Measure = Me._dt_MesureSelect.Get_SelectedInGraph_MeasureList

                ' Graph_Controler_Tableau tests the same condition and rejects an empty selection
                ' with a user message; reaching this branch is reported as an internal error and
                ' the half-built chart is released.
                If lst_Measure.Count = 0 Then
                    Me.Graph_Afficher_Message_Echec(
                        p_Msg:="Internal error : Graphique_Nouveau -> Selected Measure List is empty",
                        p_Compatibilite:=False)
                    Me.Graph_Detruire()
                    Return False
                End If

                ' With several selected measures no measure name is added to the title.
                If lst_Measure.Count = 1 Then
                    Titre_General = Me._oLocal.GetText(Asy.IdRes, "_#0757", "Mesure", New String() {}) & " : " & Me._oCube.GetCondensedMeasureName(lst_Measure(0))
                End If

                ' Passing the first measure's style for both units relies on the rule kept in
                ' Graph_Controler_Tableau that all selected measures share one id_Style.
                DTS_MesureSelect = Me._dt_MesureSelectFull.FindByCubeName(lst_Measure(0))

                Me._iChart.Initialiser(Me._dic_Graph.SelectedItem, DTS_MesureSelect.id_Style, DTS_MesureSelect.id_Style, Me._App_Cube.Parametre_Devise)
            ElseIf Me.Cube_Existe_Categorie_Mesure() Then
                ' Cas des graphiques avec la presence de la categorie des mesures
                ' = option "Toutes les mesures" ou "2 mesures"
                DTS_MesureSelect = Me._dt_MesureSelectFull.FindByCubeName(Me._WinCube.Doc.ConfigGraphique.Mesure1)
                Titre_General = Me._oLocal.GetText(Asy.IdRes, "_#0757", "Mesure", New String() {}) & " : " & Me._oCube.GetCondensedMeasureName(DTS_MesureSelect.CubeName)

                Me._iChart.Initialiser(Me._dic_Graph.SelectedItem, DTS_MesureSelect.id_Style, DTS_MesureSelect.id_Style, Me._App_Cube.Parametre_Devise)
            Else
                ' Toutes les mesures sont presentes dans le tableau
                DT_Mesure = Me._dt_MesureRef.FindByFieldName(Me._WinCube.Doc.ConfigTableau.DefaultMeasure)
                Me._iChart.Initialiser(Me._dic_Graph.SelectedItem, DT_Mesure.id_Style, DT_Mesure.id_Style, Me._App_Cube.Parametre_Devise)
            End If
        End If

        ' Title lines are appended in a fixed order. Example: cube title "Sales", abscissa on a
        ' category shown as "Region" and one measure "Amount" give "Sales", then "par Region",
        ' then "Mesure : Amount", each on its own line; a radar chart adds " (unit)" to the first
        ' line.
        Me._iChart.Nom_Diagramme = Me._oCube.Title.Text
        Me._iChart.Titre_General = Me._oCube.Title.Text

        ' Reads Unite1 from the chart, so it stays after the Initialiser calls above.
        If Me._dic_Graph.SelectedItem.ChartType = SeriesChartType.Radar Then
            ' Radar chart : add the measure title in main title as we don't see Y axis values
            Me._iChart.Titre_General &= " (" & Me._iChart.Unite1.Lib_Unite & ")"
        End If

        If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure = False Then
            ' The abscissa line is added only when the abscissa is a category, using the text
            ' currently shown in cbo_Graph_Abscisse.
            Me._iChart.Titre_General &= vbCrLf & Me._oLocal.GetText(Asy.IdRes, "_#1171", "Par", New String() {}).ToLower & " " & Me.cbo_Graph_Abscisse.SelectedItem
        End If

        If Titre_General.Length > 0 Then
            Me._iChart.Titre_General &= vbCrLf & Titre_General
        End If

        Titre_Sous = Me._oCube.SubTitle.Text

        ' An empty cube subtitle adds no subtitle.
        If Titre_Sous.Length > 0 Then Me._iChart.Ajouter_Sous_Titre(Titre_Sous)

        Me._iChart.Dessiner_Marqueurs = Me._Flag_Graph_Dessiner_Marqueurs

        Me._iChart.Impression_Active = True

        ' In print mode the print panel is emptied and receives the chart instead, and pan_Chart
        ' is left as it is.
        If Me._Flag_Graph_Impression Then
            Me._Pan_Graph_Impression.Controls.Clear()
            Me._Pan_Graph_Impression.Controls.Add(Me._iChart)
        Else
            Me.pan_Chart.Controls.Add(Me._iChart)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks that the table layout can feed the selected chart model and shows a message for each
    ''' blocking problem. It also collects the subtotals and grand totals the graph needs. In
    ''' consultation mode missing totals block the graph; otherwise the user may let the form tick
    ''' them and recalculate. Returns True both when nothing was missing and after the changes have
    ''' been applied.
    ''' </summary>
    Private Function Graph_Controler_Tableau(p_Controler_TotalGeneral As Boolean) As Boolean

        Dim Titre As String = Me._oLocal.GetText(Asy.IdRes, "_#1540", "Construction du graphique", New String() {})
        Dim Message As String
        ' Each array has two slots (indexes 0 and 1), indexed by the category index of the
        ' abscissa or detail axis: Bas for row categories, Haut for column categories.
        Dim Flag_TotauxBas(1), Flag_TotauxHaut(1) As Boolean
        Dim Flag_TotalLigne As Boolean = False
        Dim Flag_TotalColonne As Boolean = False
        Dim Flag_Modif_Necessaire As Boolean = False
        Dim Conf_Axe As claXMLCubeAxeGraphique
        Dim lst_Measure As List(Of String)
        Dim Mesure As String
        Dim Mesure_DT As dsCubeConfig.dtCubeMesureSelectRow = Nothing
        Dim Id_Style As Short = -1

        ' Measures placed in the middle of three levels are rejected on whichever axis holds them,
        ' since the categories would split around them.
        If Me._oCube.MeasureDimension = eCubeDimension.Column Then

            ' Cas de la présence des mesures en colonne

            ' Verification de l'absence de 2 niveaux de categories en ligne
            If Me._oCube.ColumnAxis.NbLevels = 3 AndAlso Me._oCube.ColumnAxis.Level(1).IsMeasure Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#0642", "Les mesures ne doivent pas être placées entre 2 autres catégories.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)
                Return False
            End If

            ' Verification de la presence d'un totaux de colonne
            If Me._oCube.ColumnAxis.NbLevels > 1 AndAlso Me._oCube.ColumnAxis.Level(2).IsMeasure Then
                ' A grand total on the measure axis is needed only when measures appear on the
                ' abscissa, or on the detail axis while level 1 carries several keys.
                If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure OrElse (Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure AndAlso Me._oCube.ColumnAxis.Exists_Several_Keys_OnLevel(1)) Then
                    ' Uniquement si l'abscisse ou le detail comporte des mesures
                    If Not Me._AxeCol.Chk_Sum_Report.Checked Then Flag_TotalColonne = True
                End If
            End If

        ElseIf Me._oCube.MeasureDimension = eCubeDimension.Row Then

            ' Cas de la présence des mesures en ligne

            ' Verification de l'absence de 2 niveaux de categories en colonne
            If Me._oCube.RowAxis.NbLevels = 3 AndAlso Me._oCube.RowAxis.Level(1).IsMeasure Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#0642", "Les mesures ne doivent pas être placées entre 2 autres catégories.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)
                Return False
            End If

            ' Verification de la presence d'un totaux ligne
            If Me._oCube.RowAxis.NbLevels > 1 AndAlso Me._oCube.RowAxis.Level(2).IsMeasure Then
                If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure OrElse (Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure AndAlso Me._oCube.RowAxis.Exists_Several_Keys_OnLevel(1)) Then
                    ' Uniquement si l'abscisse ou le detail comporte des mesures
                    If Not Me._AxeRow.Chk_Sum_Report.Checked Then Flag_TotalLigne = True
                End If
            End If

        End If

        ' Same condition Graph_Nouveau uses to take the first selected measure's style, so both
        ' the empty-list check and the unit check below protect that step.
        If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure OrElse (Me._dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille AndAlso Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure) Then

            ' Recherche des mesures à afficher
            lst_Measure = Me._dt_MesureSelect.Get_SelectedInGraph_MeasureList

            If lst_Measure.Count = 0 Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#1690", "Veuillez sélectionner au moins une mesure.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)
                Return False
            End If

            ' Verifier la meme unite pour les mesures devant apparaitre sur le graphique
            For Each Mesure In lst_Measure

                Mesure_DT = Me._dt_MesureSelectFull.FindByCubeName(Mesure)

                ' -1 marks "no style seen yet". Example: styles 3, 3, 5 pass the first two
                ' measures and fail on the third with the unit message.
                If Id_Style = -1 Then
                    Id_Style = Mesure_DT.id_Style
                ElseIf Mesure_DT.id_Style <> Id_Style Then
                    Message = Me._oLocal.GetText(Asy.IdRes, "_#1691", "Les mesures sélectionnées doivent être de la même unité.", New String() {})
                    Me.Graph_Afficher_Message_Echec(
                        p_Msg:=Message,
                        p_Compatibilite:=False)
                    Return False
                End If

            Next

        End If

        ' The two-measure model needs the measure category on an axis and at least two visible
        ' measures, matching the two style lookups in Graph_Nouveau.
        If Me._dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.DeuxMesures Then

            If Not Me._flag_Calcul_Existe_Categorie_Mesures Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#1692", "La catégorie des mesures doit être présente sur l'un des axes.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)
                Return False
            End If

            If Me._oCube.GetVisibleMeasureCount < 2 Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#1693", "Il faut au moins 2 mesures sélectionnées.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)
                Return False
            End If

        End If

        ' Recherche des totaux d'axes
        For i As Integer = 0 To Flag_TotauxHaut.GetUpperBound(0)

            Flag_TotauxHaut(i) = False
            Flag_TotauxBas(i) = False

        Next

        ' Pass 1 checks the abscissa axis and pass 2 the detail axis. A category needs a subtotal
        ' only if it is not the last level of its axis and its subtotal box is visible but
        ' unticked.
        For cpt As Integer = 1 To 2

            ' IIf evaluates both configuration properties before choosing; the CType is needed
            ' because IIf returns Object.
            Conf_Axe = CType(IIf(cpt = 1, Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse, Me._WinCube.Doc.ConfigGraphique.Axe_Detaille), claXMLCubeAxeGraphique)

            If Conf_Axe.CubeDimension = eCubeDimension.Row Then

                ' Axe laterale dans le tableau
                If Conf_Axe.CatIndex < (Me._AxeRow.Get_NbLevels - 1) Then
                    If Me._AxeRow.Cat(Conf_Axe.CatIndex).ChkSumVisible AndAlso Not Me._AxeRow.Cat(Conf_Axe.CatIndex).chk_Sum.Checked Then
                        Flag_TotauxBas(Conf_Axe.CatIndex) = True
                        Flag_Modif_Necessaire = True
                    End If
                End If

            ElseIf Conf_Axe.CubeDimension = eCubeDimension.Column Then

                ' Axe vertical dans le tableau
                If Conf_Axe.CatIndex < (Me._AxeCol.Get_NbLevels - 1) Then
                    If Me._AxeCol.Cat(Conf_Axe.CatIndex).ChkSumVisible AndAlso Not Me._AxeCol.Cat(Conf_Axe.CatIndex).chk_Sum.Checked Then
                        Flag_TotauxHaut(Conf_Axe.CatIndex) = True
                        Flag_Modif_Necessaire = True
                    End If
                End If

            End If

        Next

        ' The grand total required lies on the opposite axis: an abscissa on rows needs the column
        ' report total, and any other placement needs the row report total.
        If p_Controler_TotalGeneral Then

            If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension = eCubeDimension.Row Then

                ' Axe laterale dans le tableau
                If Me._AxeCol.ChkSumReportVisible AndAlso Not Me._AxeCol.Chk_Sum_Report.Checked Then
                    Flag_TotalColonne = True
                End If

            Else

                ' Axe vertical dans le tableau
                If Me._AxeRow.ChkSumReportVisible AndAlso Not Me._AxeRow.Chk_Sum_Report.Checked Then
                    Flag_TotalLigne = True
                End If

            End If

        End If

        If Flag_Modif_Necessaire OrElse Flag_TotalLigne OrElse Flag_TotalColonne Then

            ' Consultation mode cannot change the table, so missing totals simply block the graph.
            If Me._WinCube.ModeConsultation Then
                Message = Me._oLocal.GetText(Asy.IdRes, "_#0548", "Cette représentation graphique nécessite la présence de totaux ou de sous-totaux dans le tableau.", New String() {})
                Me.Graph_Afficher_Message_Echec(
                    p_Msg:=Message,
                    p_Compatibilite:=False)

                Return False
            Else
                Message = Me._oLocal.GetText(Asy.IdRes, "_#0548", "Cette représentation graphique nécessite la présence de totaux ou de sous-totaux dans le tableau.", New String() {})
                Message &= vbCrLf & Me._oLocal.GetText(Asy.IdRes, "_#0549", "Voulez-vous que ReflexClient effectue cette opération pour vous et recalcule le tableau ?", New String() {})

                ' Answering No leaves the table untouched and returns False.
                If Me._WinBox.AffMsg_Question_YesNo(Message, Titre, MessageBoxIcon.Question) = DialogResult.No Then
                    Return False
                End If

                ' Applies exactly the flags gathered above, one slot per category index on each
                ' axis.
                For i As Integer = 0 To Flag_TotauxHaut.GetUpperBound(0)

                    If Flag_TotauxBas(i) Then Me._AxeRow.Cat(i).chk_Sum.Checked = True
                    If Flag_TotauxHaut(i) Then Me._AxeCol.Cat(i).chk_Sum.Checked = True

                Next

                If Flag_TotalLigne Then Me._AxeRow.Chk_Sum_Report.Checked = True
                If Flag_TotalColonne Then Me._AxeCol.Chk_Sum_Report.Checked = True

                ' The recalculation request and cube update come after all boxes are ticked so the
                ' new totals are computed in one pass, then the graph tab is brought back to the
                ' front.
                Me.Formulaire_Demande_Recalcul()
                Me.Cube_MiseAJour()
                Me.ongr_Principal.SelectedTab = Me.ong_Graphique

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the graph for the current settings. _Flag_Graph_OK is cleared first and set again
    ''' only when the model's calculation succeeds; a model outside the five cases leaves it False.
    ''' </summary>
    Private Sub Graph_Calculer()

        Dim FlagOk As Boolean = False

        Me._Flag_Graph_OK = False

        ' Verification de la presence d'un graphique
        If Me._dic_Graph.SelectedItem.Id = dicGraphCube.eGraphCube.Aucun Then
            ' With no graph chosen, the document configuration is set to graph id 1, and the
            ' selection and the type control are realigned to it before any model is dispatched.
            Me._WinCube.Doc.ConfigGraphique.Id_Graphique = 1
            Me.Graph_Selectionner(CType(Me._WinCube.Doc.ConfigGraphique.Id_Graphique, dicGraphCube.eGraphCube))
            Me.Graph_Positionner_Type_Graphique()
        End If

        If Not Me._Flag_Graph_Impression Then
            ' On ne detruit pas en impression multi fenetres
            Me.Graph_Detruire()
        End If

        ' Calcul suivant le type de graphique choisi
        Select Case Me._dic_Graph.SelectedItem.Modele
            Case dicGraphCube.eGraphCubeModele.Simple
                FlagOk = Me.Graph_Calculer_Modele_Simple()
            Case dicGraphCube.eGraphCubeModele.Detaille
                FlagOk = Me.Graph_Calculer_Modele_Detaille()
            Case dicGraphCube.eGraphCubeModele.Secteurs
                FlagOk = Me.Graph_Calculer_Modele_Secteurs()
            Case dicGraphCube.eGraphCubeModele.DeuxMesures
                FlagOk = Me.Graph_Calculer_Modele_2Mesures()
            Case dicGraphCube.eGraphCubeModele.Treemap
                FlagOk = Me.Graph_Calculer_Modele_Treemap()
        End Select

        If FlagOk Then
            Me._Flag_Graph_OK = True
        End If

        ' Restores the default cursor whatever the outcome, then repaints the form.
        Cursor.Current = Cursors.Default

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Convenience overload that returns plain labels: it asks for an ungrouped item list and turns
    ''' it into a string array.
    ''' </summary>
    Private Sub Graph_Charger_Points_Simple(ByRef p_Labels As String(), ByRef p_Valeurs As Double())

        Dim itmList As New VSCubeItemList

        Me.Graph_Charger_Points_Simple(itmList, p_Valeurs, False)
        p_Labels = itmList.ToLabelArray

    End Sub

    ''' <summary>
    ''' Loads the labels and values for a single-series chart along the abscissa category. The
    ''' configured category index is converted into the cube's level index on the axis that holds
    ''' it. Values come from the opposite axis's report sums: an abscissa on rows reads column-axis
    ''' report sums, and an abscissa on columns reads row-axis report sums.
    ''' </summary>
    Private Sub Graph_Charger_Points_Simple(
                                           ByRef p_ItemList As VSCubeItemList,
                                           ByRef p_Valeurs() As Double,
                                           ByVal p_Grouper As Boolean)

        Dim CubeDimension As eCubeDimension = Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension
        Dim CatIndex As Integer
        Dim lst_Mesures As List(Of String)

        ' Récupération de l'index de la catégorie à afficher
        If CubeDimension = eCubeDimension.Row Then
            ' Cas de la catégorie visualisée en ligne
            CatIndex = Me._AxeRow.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        Else
            ' Cas de la catégorie visualisée en colonne
            CatIndex = Me._AxeCol.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        End If

        ' Positionne la liste des clés à afficher en mode "Une seule mesure" (AxeMesure ou Cat mesure)
        If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure Then

            ' Standard format: the abscissa shows measures, so labels and values are restricted to
            ' the measures selected in the graph.
            lst_Mesures = Me._dt_MesureSelect.Get_SelectedInGraph_MeasureList
            ' Cas de format standard
            If CubeDimension = eCubeDimension.Row Then
                p_ItemList = Me._oCube.RowAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres, p_Grouper)
                p_Valeurs = Me._oCube.GetValues_ColumnAxis_ReportSum(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_ItemList = Me._oCube.ColumnAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres, p_Grouper)
                p_Valeurs = Me._oCube.GetValues_RowAxis_ReportSum(CatIndex, lst_Mesures)
            End If

        Else

            ' Pivot format: the abscissa is a category, so only Mesure1 is plotted, wrapped in a
            ' one-item list for GetLabelList.
            lst_Mesures = New List(Of String)({Me._WinCube.Doc.ConfigGraphique.Mesure1})
            ' Cas de format pivot
            If CubeDimension = eCubeDimension.Row Then
                p_ItemList = Me._oCube.RowAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres, p_Grouper)
                p_Valeurs = Me._oCube.GetValues_ColumnAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure1, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_ItemList = Me._oCube.ColumnAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres, p_Grouper)
                p_Valeurs = Me._oCube.GetValues_RowAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure1)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the labels for a detailed chart: the abscissa labels, plus the titles and headers of
    ''' the bars along the detail axis. Each axis's configured category index is converted to a
    ''' level index on the axis that holds it.
    ''' </summary>
    Private Sub Graph_Charger_Points_Detaille(ByRef p_Labels_Abscis() As String, ByRef p_Titres_Barres() As String, ByRef p_Header_Barres As List(Of VSCubeHeader))

        Dim CubeDimension_Abscis As eCubeDimension = Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension
        Dim CubeDimension_Barres As eCubeDimension = Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.CubeDimension
        Dim CatIndex_Abscis As Integer
        Dim CatIndex_Barres As Integer
        Dim lst_Mesures As List(Of String)

        ' Récupération de l'index de la catégorie à afficher
        If CubeDimension_Abscis = eCubeDimension.Row Then
            ' Cas de la catégorie visualisée en ligne
            CatIndex_Abscis = Me._AxeRow.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        Else
            ' Cas de la catégorie visualisée en colonne
            CatIndex_Abscis = Me._AxeCol.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        End If

        If CubeDimension_Barres = eCubeDimension.Row Then
            ' Cas de la catégorie visualisée en ligne
            CatIndex_Barres = Me._AxeRow.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.CatIndex)
        Else
            ' Cas de la catégorie visualisée en colonne
            CatIndex_Barres = Me._AxeCol.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.CatIndex)
        End If

        ' Positionne la liste des clés à afficher en mode "Une seule mesure" (AxeMesure ou Cat mesure)
        If Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure Then
            ' The abscissa holds measures, so its labels are filtered with the measures selected
            ' in the graph.
            lst_Mesures = Me._dt_MesureSelect.Get_SelectedInGraph_MeasureList
            ' Cas de format standard
            If CubeDimension_Abscis = eCubeDimension.Row Then
                p_Labels_Abscis = Me._oCube.RowAxis.GetLabelList(CatIndex_Abscis, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_Labels_Abscis = Me._oCube.ColumnAxis.GetLabelList(CatIndex_Abscis, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            End If

            ' The list is then narrowed to Mesure1 for the detail axis, so each abscissa point
            ' gets one series per detail key and not one per measure.
            lst_Mesures = New List(Of String)({Me._WinCube.Doc.ConfigGraphique.Mesure1})

            If CubeDimension_Barres = eCubeDimension.Column Then
                p_Titres_Barres = Me._oCube.ColumnAxis.GetLabelList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
                p_Header_Barres = Me._oCube.ColumnAxis.GetHeaderList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_Titres_Barres = Me._oCube.RowAxis.GetLabelList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
                p_Header_Barres = Me._oCube.RowAxis.GetHeaderList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            End If

        Else

            ' Pivot case: the abscissa is a category and is filtered on Mesure1.
            lst_Mesures = New List(Of String)({Me._WinCube.Doc.ConfigGraphique.Mesure1})

            ' Cas de format pivot
            If CubeDimension_Abscis = eCubeDimension.Row Then
                p_Labels_Abscis = Me._oCube.RowAxis.GetLabelList(CatIndex_Abscis, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_Labels_Abscis = Me._oCube.ColumnAxis.GetLabelList(CatIndex_Abscis, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            End If

            ' When the detail axis is the measure axis, the bars become the selected measures,
            ' replacing the Mesure1 filter.
            If Me._WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure Then lst_Mesures = Me._dt_MesureSelect.Get_SelectedInGraph_MeasureList

            If CubeDimension_Barres = eCubeDimension.Column Then
                p_Titres_Barres = Me._oCube.ColumnAxis.GetLabelList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
                p_Header_Barres = Me._oCube.ColumnAxis.GetHeaderList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                p_Titres_Barres = Me._oCube.RowAxis.GetLabelList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
                p_Header_Barres = Me._oCube.RowAxis.GetHeaderList(CatIndex_Barres, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the shared labels and the two value series for the two-measure model: Mesure1 goes to
    ''' p_Valeurs1 and Mesure2 to p_Valeurs2, matching the "Taille des bulles" title line built in
    ''' Graph_Nouveau.
    ''' </summary>
    Private Sub Graph_Charger_Points_2Mesures(
                                             ByRef p_Labels() As String,
                                             ByRef p_Valeurs1() As Double,
                                             ByRef p_Valeurs2() As Double)

        Dim CubeDimension As eCubeDimension = Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension
        Dim CatIndex As Integer
        Dim lst_Mesures As List(Of String)

        ' Récupération de l'index de la catégorie à afficher
        If CubeDimension = eCubeDimension.Row Then
            ' Cas de la catégorie visualisée en ligne
            CatIndex = Me._AxeRow.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        Else
            ' Cas de la catégorie visualisée en colonne
            CatIndex = Me._AxeCol.Convert_CatIndex_2_LevelIndex(Me._WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        End If

        ' Labels are filtered on Mesure1 only; Mesure2 affects values, not labels.
        lst_Mesures = New List(Of String)({Me._WinCube.Doc.ConfigGraphique.Mesure1})

        ' Positionne la liste des clés à afficher en mode "Une seule mesure" (AxeMesure ou Cat mesure)
        If CubeDimension = eCubeDimension.Row Then
            ' Cas de format standard
            p_Labels = Me._oCube.RowAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            ' An abscissa on rows reads the column-axis report sums for each measure, with
            ' IgnorerAutres passed through.
            p_Valeurs1 = Me._oCube.GetValues_ColumnAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure1, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            p_Valeurs2 = Me._oCube.GetValues_ColumnAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure2, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
        Else
            ' Cas de format pivot
            p_Labels = Me._oCube.ColumnAxis.GetLabelList(CatIndex, lst_Mesures, Me._WinCube.Doc.ConfigGraphique.IgnorerAutres)
            ' An abscissa on columns reads the row-axis report sums for each measure.
            p_Valeurs1 = Me._oCube.GetValues_RowAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure1)
            p_Valeurs2 = Me._oCube.GetValues_RowAxis_ReportSum(CatIndex, Me._WinCube.Doc.ConfigGraphique.Mesure2)
        End If

    End Sub

#End Region

End Class
