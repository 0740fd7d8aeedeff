#Region "Imports"

Imports System.Runtime.InteropServices
Imports ReflexCube

Imports VSSDK110.VSData
Imports VSSDK110.VSControls.Common.CtlWebInfo

Imports CalreVo.Kernel
Imports CalreVo.Kernel.VSCstWForm
Imports CalreVo.Kernel.VSValString
Imports CalreVo.Kernel.VSValNumber
Imports CalreVo.Kernel.VSControls.Common
Imports CalreVo.Kernel.VSWForm

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

#End Region

Partial Public Class frmCube
    Inherits Form

#Region "Moteur de calcul graphique"

    '=================================================================================
    ' Modèle simple //((calculer)) 
    'Début
    '=================================================================================
    Private Function Graph_Calculer_Modele_Simple() As Boolean
        ' Both arrays start as Nothing and are filled by Graph_Charger_Points_Simple: aXSerie
        ' holds the abscissa labels and aYSerie the value at the same index.
        Dim aXSerie() As String = Nothing
        Dim aYSerie() As Double = Nothing

        Dim oChart As CtlChartCube
        Dim oCourbe As Series

        '-------------------------------------------------------------------
        ' Vérifier si le tableau de résultat est valide (tableau simple)
        '-------------------------------------------------------------------
        If Not (Graph_Controler_Tableau(True)) Then
            ' The table check failed, so any chart already built is destroyed before returning
            ' False, leaving no stale graph on screen.
            Graph_Detruire()
            Graph_Calculer_Modele_Simple = False
            Exit Function
        End If

        '----------------------------------------------------------------------
        ' Initialiser le graphique ReflexGraph 
        '----------------------------------------------------------------------
        If Not Graph_Nouveau() Then
            ' When Graph_Nouveau fails the function returns False at once, without calling
            ' Graph_Detruire or showing a message.
            Return False
        End If
        ' _iChart is the control Graph_Nouveau just created; DirectCast throws
        ' InvalidCastException if the selected graph type produced something other than a
        ' CtlChartCube.
        oChart = DirectCast(_iChart, CtlChartCube)

        '---------------------------------------------------------
        ' Paramétrer les axes
        '---------------------------------------------------------
        If _dic_Graph.SelectedItem.Option_Interpol AndAlso chk_Graph_Interpol.Checked Then
            ' Interpolation is switched on only when the selected graph type allows it and the
            ' user ticked the box; otherwise the flag keeps the value the new chart started with.
            oChart.Flag_Interpolation = True
        End If
        'Alimenter les abscisses et les ordonnées
        Graph_Charger_Points_Simple(aXSerie, aYSerie)

        'Paramétrer les axes
        oChart.Unite1.Corriger_Unite(aYSerie)

        ' Radar charts get only Configurer_Axe_Radar and no axis titles; every other type gets an
        ' X title from the abscissa combo text and a Y title from the unit label.
        If _dic_Graph.SelectedItem.ChartType = SeriesChartType.Radar Then
            'Paramétrer les axes
            oChart.Configurer_Axe_Radar()
        Else
            'Paramétrer les axes
            oChart.Configurer_Axe_Horizontal(CStr(cbo_Graph_Abscisse.SelectedItem))
            ' Lib_Unite is read after Corriger_Unite has run on the raw values, so the title names
            ' the unit that was chosen for those values.
            oChart.Configurer_Axe_Vertical(oChart.Unite1.Lib_Unite)
        End If
        ' The vertical scale is computed from aYSerie as it stands before Corriger_Valeurs, which
        ' runs only after the series has been set up below.
        oChart.Configurer_Graduation_Verticale(aYSerie)

        '--------------------------------------------------------------
        ' Modèle courbe
        '--------------------------------------------------------------
        If _dic_Graph.SelectedItem.ChartType = SeriesChartType.Line Then
            ' Line charts are drawn with the total-curve series and its colour; every other chart
            ' type gets a plain series from Ajouter_Serie.
            oCourbe = oChart.Ajouter_Serie_Courbe_Total()
            'Couleur de la courbe
            oChart.Ajouter_couleur_courbe_total()
        Else
            oCourbe = oChart.Ajouter_Serie()
        End If

        '-------------------------------------------------------------------
        ' Préparer l'affichage des données
        '-------------------------------------------------------------------
        oCourbe.ToolTip = "#VALX" & vbCrLf & "= " & oChart.Get_Label_VALY_Avec_Unite()
        ' Point labels follow the labels checkbox directly in this model; the detailed model
        ' derives them from two checkboxes instead.
        oChart.Dessiner_Etiquettes = chk_Graph_Etiquettes.Checked

        'Corriger les valeurs
        oChart.Unite1.Corriger_Valeurs(aYSerie)

        '-------------------------------------------------------------------
        ' Charger les points dans le graphique 
        '-------------------------------------------------------------------
        If Not oChart.Ajouter_Points(oCourbe, aXSerie, aYSerie) Then
            ' When the points cannot be added, the chart's own error text is shown, the half-built
            ' chart is destroyed and the caller gets False.
            Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
            Graph_Detruire()
            Return False
        End If

        ' On success the chart stays in _iChart for display.
        Return True

    End Function

    '=================================================================================
    ' Modèle simple //((calculer)) 
    'Fin
    '=================================================================================

    '=================================================================================
    ' Modèle détaillé //((calculer)) 
    'Début
    '=================================================================================
    Private Function Graph_Calculer_Modele_Detaille() As Boolean
        ' Builds a detailed chart: one series per detail header, named by aBarres, each holding
        ' one value per abscissa label, with an optional total curve added before the bars and
        ' optional total annotations on the last bar series.
        Dim oChart As CtlChartCube
        Dim oSerie As Series = Nothing
        Dim oLine As Series = Nothing
        Dim oListeHeader As List(Of ReflexCube.VSCubeHeader) = Nothing
        Dim aXSerie() As String = Nothing
        Dim aBarres() As String = Nothing
        Dim aYSerie() As Double
        Dim aSerieTotal() As Double
        Dim sUnit As String
        Dim sMsg As String
        ' The abscissa and detail dimensions both come from the document's graph configuration,
        ' and each can be on the rows or on the columns.
        Dim eDimAbscisse As eCubeDimension = _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension
        Dim eDimDetaille As eCubeDimension = _WinCube.Doc.ConfigGraphique.Axe_Detaille.CubeDimension
        Dim iCatIndex_Abscisse As Integer
        Dim iCatIndex_Detaille As Integer
        Dim aListMeasureNames As List(Of String)

        Dim flag_etiquettes_total As Boolean = False
        Dim Flag_etiquettes_detail As Boolean = False

        '-------------------------------------------------------------------
        ' Vérifier si le tableau de résultat est valide (tableau détaillé)
        '-------------------------------------------------------------------
        If eDimAbscisse = eCubeDimension.Row Then
            ' The configured CatIndex is converted to a level index by the axis of the same
            ' dimension: Row uses _AxeRow, any other dimension uses _AxeCol.
            iCatIndex_Abscisse = _AxeRow.Convert_CatIndex_2_LevelIndex(_WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        Else
            iCatIndex_Abscisse = _AxeCol.Convert_CatIndex_2_LevelIndex(_WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex)
        End If
        If eDimDetaille = eCubeDimension.Row Then
            iCatIndex_Detaille = _AxeRow.Convert_CatIndex_2_LevelIndex(_WinCube.Doc.ConfigGraphique.Axe_Detaille.CatIndex)
        Else
            iCatIndex_Detaille = _AxeCol.Convert_CatIndex_2_LevelIndex(_WinCube.Doc.ConfigGraphique.Axe_Detaille.CatIndex)
        End If
        ' When _Flag_Graph_Etiquettes_detail is set, chk_Graph_Etiquettes controls the total
        ' labels and detail labels also need chk_Graph_EtiquettesDetail; e.g. first box ticked and
        ' second clear gives annotated totals over unlabelled bars. When the flag is clear, totals
        ' are never annotated and chk_Graph_Etiquettes alone drives the detail labels.
        If _Flag_Graph_Etiquettes_detail Then
            flag_etiquettes_total = chk_Graph_Etiquettes.Checked
            If flag_etiquettes_total Then
                Flag_etiquettes_detail = chk_Graph_EtiquettesDetail.Checked
            Else
                Flag_etiquettes_detail = False
            End If
        Else
            flag_etiquettes_total = False
            Flag_etiquettes_detail = chk_Graph_Etiquettes.Checked
        End If

        ' The total checkbox is passed to the table check, so the check knows whether a total will
        ' be drawn.
        If Not Graph_Controler_Tableau(chk_Graph_Total.Checked) Then
            Graph_Detruire()
            Graph_Calculer_Modele_Detaille = False
            Exit Function
        End If

        '----------------------------------------------------------------------
        ' Initialiser le graphique ReflexGraph 
        '----------------------------------------------------------------------
        If Not Graph_Nouveau() Then
            Return False
        End If
        oChart = DirectCast(_iChart, CtlChartCube)

        If _dic_Graph.SelectedItem.Option_Interpol AndAlso chk_Graph_Interpol.Checked Then
            oChart.Flag_Interpolation = True
        End If

        'Barres empilées Réflexe
        oChart.Ajouter_Legende()

        'Alimenter les abscisses
        Graph_Charger_Points_Detaille(aXSerie, aBarres, oListeHeader)
        ' oListeHeader is filled by Graph_Charger_Points_Detaille together with aXSerie and
        ' aBarres, one header per series; 101 headers are accepted and 102 are refused with a
        ' compatibility message.
        If oListeHeader.Count > 101 Then
            sMsg = _oLocal.GetText(Asy.IdRes, "_#0651", "Le nombre de barres de détail par élément de l'axe horizontal ne doit pas dépasser %1.", {101})
            ' True selects the "not compatible with this model" wording, which also suggests
            ' trying another graph type.
            Graph_Afficher_Message_Echec(sMsg, True)
            Graph_Detruire()
            Graph_Calculer_Modele_Detaille = False
            Exit Function
        End If

        'Slices
        If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure Then
            ' When the measures sit on the abscissa, values are fetched for every measure selected
            ' for the graph; otherwise only Mesure1 from the configuration is used, wrapped in a
            ' one-element list.
            aListMeasureNames = _dt_MesureSelect.Get_SelectedInGraph_MeasureList()
        Else
            aListMeasureNames = New List(Of String)(New String() {_WinCube.Doc.ConfigGraphique.Mesure1})
        End If

        'Corriger les valeurs des graduations
        If chk_Graph_Total.Checked OrElse flag_etiquettes_total Then
            ' When a total will be drawn, as a curve or as labels, the unit and vertical scale
            ' come from the summed series. Otherwise Corriger_Unite sees each header's values in
            ' turn and the scale is set per series in the bar loop below.
            aSerieTotal = Graph_GetValues_Total(iCatIndex_Abscisse, aListMeasureNames, oListeHeader)
            oChart.Unite1.Corriger_Unite(aSerieTotal)
            oChart.Configurer_Graduation_Verticale(aSerieTotal)
        Else
            For Each bHeader As ReflexCube.VSCubeHeader In oListeHeader
                aYSerie = Graph_GetValues_Header(iCatIndex_Abscisse, aListMeasureNames, bHeader)
                oChart.Unite1.Corriger_Unite(aYSerie)
            Next
        End If

        '---------------------------------------------------------------------------------
        ' Mise en forme du graphique
        '---------------------------------------------------------------------------------

        'En profondeur
        If _dic_Graph.SelectedItem.En_Profondeur Then
            'Paramétrer les axes
            oChart.Configurer_Detail_en_Profondeur()
            oChart.Incliner_3D(40)
        End If

        ' Radar charts skip the axis titles; for other types the vertical title is the localized
        ' percentage text for percentage charts and the unit label otherwise.
        If _dic_Graph.SelectedItem.ChartType = SeriesChartType.Radar Then
            'Paramétrer les axes
            oChart.Configurer_Axe_Radar()
        Else
            'Paramétrer les axes
            oChart.Configurer_Axe_Horizontal(CStr(cbo_Graph_Abscisse.SelectedItem))
            'Option Pourcentage 
            If _dic_Graph.SelectedItem.En_Pourcentage Then
                'Case irréprochable!!
                sUnit = _oLocal.GetText(Asy.IdRes, "_#0551", "Pourcentage", {})
            Else
                'Case irréprochable!!
                sUnit = oChart.Unite1.Lib_Unite
            End If
            oChart.Configurer_Axe_Vertical(sUnit)
        End If

        'Afin d'ajouter la dernière série avant les annotations
        If chk_Graph_Total.Checked Then
            'Paramétrer les axes
            sUnit = _oLocal.GetText(Asy.IdRes, "_#0719", "Total général", {}) & " (" & oChart.Unite1.Lib_Unite & ")"
            ' With the total shown, the vertical axis call flagged True is titled with the
            ' localized total text followed by the unit label in parentheses.
            oChart.Configurer_Axe_Vertical(sUnit, True)
            'Couleur de la courbe
            oChart.Ajouter_couleur_courbe_total()

            '-------------------------------------------------------------------
            ' Préparer l'affichage des données
            '-------------------------------------------------------------------
            oLine = oChart.Ajouter_Serie_Courbe_Total(True)
            ' The total curve's tooltip starts with the localized total text instead of the #VALX
            ' abscissa keyword that the bar series use.
            oLine.ToolTip = _oLocal.GetText(Asy.IdRes, "_#0719", "Total général", {}) & vbCrLf & "= " & oChart.Get_Label_VALY_Avec_Unite()

            'Calculer et corriger les valeurs
            aSerieTotal = Graph_GetValues_Total(iCatIndex_Abscisse, aListMeasureNames, oListeHeader)
            ' The total is computed again here even when it was already computed for the scale
            ' above; it is converted by Unite1 before its graduation is set with the True flag.
            oChart.Unite1.Corriger_Valeurs(aSerieTotal)
            oChart.Configurer_Graduation_Verticale(aSerieTotal, True)

            'Alimenter les valeurs
            If Not oChart.Ajouter_Points_Courbe_Total(oLine, aSerieTotal) Then
                ' When the total points cannot be added, the whole chart is abandoned before any
                ' bar series is created.
                Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
                Graph_Detruire()
                Graph_Calculer_Modele_Detaille = False
                Exit Function
            End If
        End If

        ' Bar point labels need the detail-label flag, and they are never drawn on percentage
        ' charts.
        oChart.Dessiner_Etiquettes = Flag_etiquettes_detail AndAlso Not _dic_Graph.SelectedItem.En_Pourcentage

        '--------------------------------------------------------------
        'Modèle barres
        '--------------------------------------------------------------
        For iRow As Integer = 0 To oListeHeader.Count - 1
            ' Row iRow of oListeHeader gives one bar series, and aBarres(iRow) supplies its
            ' legend; both lists come from the same loading call, so their order lines up.
            aYSerie = Graph_GetValues_Header(iCatIndex_Abscisse, aListMeasureNames, oListeHeader(iRow))

            'Paramétrer les axes liés aux données
            oSerie = oChart.Ajouter_Serie()
            'Légende de la série
            oSerie.LegendText = aBarres(iRow)
            'Préparer l'affichage des données
            oSerie.ToolTip = "#VALX" & vbCrLf & _oLocal.GetText(Asy.IdRes, "_#1694", "Pour", {}) & " " & oSerie.LegendText & vbCrLf & "= " & oChart.Get_Label_VALY_Avec_Unite()

            'Corriger les valeurs
            oChart.Unite1.Corriger_Valeurs(aYSerie)
            ' In the bar loop the graduation is updated after Corriger_Valeurs, so the vertical
            ' scale sees each series' converted values.
            oChart.Configurer_Graduation_Verticale(aYSerie)

            'Alimenter les valeurs
            If Not oChart.Ajouter_Points(oSerie, aXSerie, aYSerie) Then

                ' One failing series aborts the whole chart; series already added are discarded
                ' with Graph_Detruire.
                Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
                Graph_Detruire()
                Graph_Calculer_Modele_Detaille = False
                Exit Function

            End If

        Next

        '--------------------------------------------------------------
        ' Si "Afficher total" est activé
        '--------------------------------------------------------------
        If flag_etiquettes_total Then

            'Corriger les valeurs des graduations
            aSerieTotal = Graph_GetValues_Total(iCatIndex_Abscisse, aListMeasureNames, oListeHeader)
            ' The total annotations are attached to oSerie, the last series created by the bar
            ' loop above, after the totals have been converted by Unite1.
            oChart.Unite1.Corriger_Valeurs(aSerieTotal)
            oChart.Ajouter_Annotation_Column(oSerie, aSerieTotal)
        End If

        ' Reaching this point means every series, and the total curve if requested, was added.
        Graph_Calculer_Modele_Detaille = True

    End Function

    ''' <summary>
    ''' Fetches one detail header's values along the abscissa: when the abscissa is on the rows the
    ''' cube's column-axis getter is called, passing IgnorerAutres, and otherwise the row-axis
    ''' getter is called without it.
    ''' </summary>
    Private Function Graph_GetValues_Header(ByVal p_CatIndex_abscisse As Integer, ByVal p_liste_mesures As List(Of String), ByVal p_Header As ReflexCube.VSCubeHeader) As Double()
        Dim aResult() As Double
        If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension = eCubeDimension.Row Then
            aResult = _oCube.GetValues_ColumnAxis(p_CatIndex_abscisse, p_liste_mesures, p_Header, _WinCube.Doc.ConfigGraphique.IgnorerAutres)
        Else
            aResult = _oCube.GetValues_RowAxis(p_CatIndex_abscisse, p_liste_mesures, p_Header)
        End If
        Return aResult
    End Function

    ''' <summary>
    ''' Returns one total per abscissa element, either by summing the detail headers' series here or
    ''' by asking the cube for its report sum along the abscissa.
    ''' </summary>
    Private Function Graph_GetValues_Total(ByVal p_CatIndex_abscisse As Integer, ByVal p_liste_mesures As List(Of String), ByVal p_liste_Header_Barres As List(Of ReflexCube.VSCubeHeader)) As Double()
        Dim aResult() As Double
        Dim aTempo() As Double
        Dim flag_report_somme As Boolean = False

        'En cas d'un report de la somme le calcul est fait sur une Column fictive
        If _Flag_Graph_Etiquettes_total OrElse _Flag_Graph_Etiquettes_detail Then
            'Cas où votre dimension d'empilage coincide avec la dimension de report (ne pas afficher les valeurs individuelles)
            If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension = eCubeDimension.Row Then
                ' Summing is chosen when either label flag is set and, on the axis opposite the
                ' abscissa, the sum report box is unticked or the measures lie on that dimension.
                ' Example: abscissa on rows, column sum report ticked and measures on rows, so the
                ' cube's report sum is used.
                If Not _AxeCol.Chk_Sum_Report.Checked OrElse _oCube.MeasureDimension = eCubeDimension.Column Then
                    flag_report_somme = True
                End If
            Else
                If Not _AxeRow.Chk_Sum_Report.Checked OrElse _oCube.MeasureDimension = eCubeDimension.Row Then
                    flag_report_somme = True
                End If
            End If

        End If

        'CELA EST RARE ici;; Pour le report on utilise les totaux pour chaque élément du sélecteur d'empilage
        'Cas où on additionne les données pour chaque dimension. Ex On affiche la somme
        If flag_report_somme Then
            ' The first header's array seeds the result and each other header is added index by
            ' index; headers A = [1, 2] and B = [3, 4] give [4, 6]. This needs at least one
            ' header, and every array must be no longer than the first.
            aResult = Graph_GetValues_Header(p_CatIndex_abscisse, p_liste_mesures, p_liste_Header_Barres(0))

            For iBarre As Integer = 1 To p_liste_Header_Barres.Count - 1
                aTempo = Graph_GetValues_Header(p_CatIndex_abscisse, p_liste_mesures, p_liste_Header_Barres(iBarre))
                For iLine As Integer = 0 To aTempo.Length - 1
                    aResult(iLine) += aTempo(iLine)
                Next
            Next

        Else
            'Ex On affiche la somme du report 
            If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension = eCubeDimension.Row Then
                ' The cube's report sum is used, following the same row/column switch as
                ' Graph_GetValues_Header; only the row-abscissa case passes IgnorerAutres.
                aResult = _oCube.GetValues_ColumnAxis_ReportSum(p_CatIndex_abscisse, p_liste_mesures, _WinCube.Doc.ConfigGraphique.IgnorerAutres)
            Else
                aResult = _oCube.GetValues_RowAxis_ReportSum(p_CatIndex_abscisse, p_liste_mesures)
            End If

        End If
        Return aResult
    End Function

    '=================================================================================
    ' Modèle détaillé //((calculer)) 
    'fin
    '=================================================================================

    '=================================================================================
    ' Graphique secteur
    '=================================================================================
    Private Function Graph_Calculer_Modele_Secteurs() As Boolean
        ' Builds a pie chart from the same simple label/value pair as the simple model, with one
        ' series whose points are the slices.
        Dim aXSerie() As String = Nothing
        Dim aYSerie() As Double = Nothing

        Dim oCourbe As Series
        Dim oChart As CtlChartCube

        '-------------------------------------------------------------------
        ' Vérifier si le tableau de résultat est valide (tableau simple)
        '-------------------------------------------------------------------
        If Not (Graph_Controler_Tableau(True)) Then
            Graph_Detruire()
            Graph_Calculer_Modele_Secteurs = False
            Exit Function
        End If

        '----------------------------------------------------------------------
        ' Initialiser le graphique ReflexGraph 
        '----------------------------------------------------------------------
        If Not Graph_Nouveau() Then
            Return False
        End If
        oChart = DirectCast(_iChart, CtlChartCube)

        '------------------------------------------------------
        ' Paramétrer les axes liés aux données
        '------------------------------------------------------
        'Alimenter les abscisses et les ordonnées
        Graph_Charger_Points_Simple(aXSerie, aYSerie)

        'Corriger les valeurs des graduations
        oChart.Unite1.Corriger_Unite(aYSerie)
        ' The graduation is set from the raw values, before Corriger_Valeurs converts them further
        ' down.
        oChart.Configurer_Graduation_Verticale(aYSerie)

        '------------------------------------------------------
        ' Paramétrer la première courbe liée aux données 
        '------------------------------------------------------
        oCourbe = oChart.Ajouter_Serie()
        ' #VALX and #PERCENT{P1} are chart keywords for the point label and its share of the total
        ' with one decimal; a slice holding a quarter of the total reads its label followed by
        ' 25.0 %.
        oCourbe.Label = "#VALX : #PERCENT{P1}"
        If chk_Graph_Etiquettes.Checked Then
            ' The value with its unit is appended to the slice label only when the labels checkbox
            ' is ticked; this model does not set Dessiner_Etiquettes.
            oCourbe.Label &= " (" & oChart.Get_Label_VALY_Avec_Unite() & ")"
        End If
        oCourbe.LegendText = "#VALX : #PERCENT{P1}"
        oCourbe.ToolTip = "#VALX" & vbCrLf & "= " & oChart.Get_Label_VALY_Avec_Unite()

        'Corriger les valeurs
        oChart.Unite1.Corriger_Valeurs(aYSerie)

        '-------------------------------------------------------------------
        ' Charger les points dans le graphique 
        '-------------------------------------------------------------------
        If Not oChart.Ajouter_Points(oCourbe, aXSerie, aYSerie) Then
            Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
            Graph_Detruire()
            Graph_Calculer_Modele_Secteurs = False
            Exit Function
        End If

        Return True

    End Function

    '=================================================================================
    ' Graphique 2 Mesures
    ' Modèle courbes, barres, aires et radar
    '=================================================================================
    Private Function Graph_Calculer_Modele_2Mesures() As Boolean
        ' aYSerie and aY2Serie hold the first and second measure at the same index as the shared
        ' aXSerie labels.
        Dim aXSerie() As String = Nothing
        Dim aYSerie() As Double = Nothing
        Dim aY2Serie() As Double = Nothing

        Dim sMesure As String

        Dim oCourbe As Series
        Dim oChart As CtlChartCube

        '-------------------------------------------------------------------
        ' Vérifier si le tableau de résultat est valide (tableau simple)
        '-------------------------------------------------------------------
        If Not (Graph_Controler_Tableau(True)) Then
            Graph_Detruire()
            Graph_Calculer_Modele_2Mesures = False
            Exit Function
        End If

        '----------------------------------------------------------------------
        ' Initialiser le graphique ReflexGraph 
        '----------------------------------------------------------------------
        If Not Graph_Nouveau() Then
            Return False
        End If
        oChart = DirectCast(_iChart, CtlChartCube)

        '------------------------------------------------------
        ' Paramétrer les axes liés aux données
        '------------------------------------------------------
        'Alimenter les abscisses et les ordonnées
        Graph_Charger_Points_2Mesures(aXSerie, aYSerie, aY2Serie)

        'Corriger les valeurs des graduations
        'Paramétrage graphique Unite 1 et Unite 2
        oChart.Unite1.Corriger_Unite(aYSerie)
        ' Each measure gets its own unit from its own values, so the two series can be scaled
        ' differently.
        oChart.Unite2.Corriger_Unite(aY2Serie)

        'Paramétrer les axes
        oChart.Configurer_Axe_Horizontal(CStr(cbo_Graph_Abscisse.SelectedItem))
        sMesure = CStr(cbo_Graph_Mesure1.SelectedItem)
        ' The unit is appended to the first measure's title unless that measure is styled as a
        ' percentage; e.g. a percentage measure is titled with its name alone.
        If oChart.Unite1.Id_Style <> eCubeStyleMesure.Pourcentage Then
            sMesure &= " (" & oChart.Unite1.Lib_Unite & ")"
        End If
        oChart.Configurer_Axe_Vertical(sMesure)

        'Corriger les valeurs des graduations
        oChart.Configurer_Graduation_Verticale(aYSerie)
        ' The second measure's scale is set through the call flagged True, separately from the
        ' first measure's scale.
        oChart.Configurer_Graduation_Verticale(aY2Serie, True)

        '------------------------------------------------------
        ' Paramétrer la première courbe liée aux données 
        '------------------------------------------------------
        oCourbe = oChart.Ajouter_Serie()
        'Affecter titre de la courbe
        oCourbe.LegendText = _oLocal.GetText(Asy.IdRes, "_#0719", "Total général", {})
        ' The tooltip names both selected measures, each followed by its value with its own unit.
        oCourbe.ToolTip = "#VALX" & vbCrLf & cbo_Graph_Mesure1.SelectedItem & " = " & oChart.Get_Label_VALY_Avec_Unite() & vbCrLf & cbo_Graph_Mesure2.SelectedItem & " = " & oChart.Get_Label_VALY2_Avec_Unite()

        oChart.Dessiner_Etiquettes = chk_Graph_Etiquettes.Checked
        'Corriger les valeurs
        oChart.Unite1.Corriger_Valeurs(aYSerie)
        ' Each series is converted by its own unit, matching the units chosen from the raw values
        ' above.
        oChart.Unite2.Corriger_Valeurs(aY2Serie)

        '-------------------------------------------------------------------
        ' Charger les points dans le graphique 
        '-------------------------------------------------------------------
        If Not oChart.Ajouter_Points_2Mesures(oCourbe, aXSerie, aYSerie, aY2Serie) Then
            Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
            Graph_Detruire()
            Graph_Calculer_Modele_2Mesures = False
            Exit Function
        End If

        Return True

    End Function

    '=================================================================================
    ' Graphique treemap
    '=================================================================================
    Private Function Graph_Calculer_Modele_Treemap() As Boolean

        ' Treemaps use CtlTreemapCube rather than CtlChartCube; the cast below throws if
        ' Graph_Nouveau built a different control.
        Dim oChart As CtlTreemapCube

        Dim flag_GroupLevel As Boolean = False
        ' Unlike the other models, the labels are collected into a VSCubeItemList so that they can
        ' carry their grouping level.
        Dim p_LevelWithGroup As VSCubeItemList = New VSCubeItemList
        Dim aYSerie() As Double = Nothing

        '-------------------------------------------------------------------
        ' Vérifier si le tableau de résultat est valide (tableau simple)
        '-------------------------------------------------------------------
        If Not (Graph_Controler_Tableau(True)) Then
            Graph_Detruire()
            Graph_Calculer_Modele_Treemap = False
            Exit Function
        End If

        '----------------------------------------------------------------------
        ' Initialiser le graphique ReflexGraph 
        '----------------------------------------------------------------------
        If Not Graph_Nouveau() Then
            Return False
        End If

        oChart = DirectCast(_iChart, CtlTreemapCube)

        '------------------------------------------------------
        ' Paramétrer les axes liés aux données
        '------------------------------------------------------
        'Alimenter les abscisses et les ordonnées
        If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex > 0 Then
            'Il faut activer le groupement
            If chk_Graph_Groupement.Checked Then
                ' Grouping is used only when the abscissa CatIndex is above 0 and the grouping box
                ' is ticked; at CatIndex 0 a single level is built even with the box ticked.
                flag_GroupLevel = True
            End If
        End If

        ' This overload of Graph_Charger_Points_Simple fills the item list and values and receives
        ' the grouping flag.
        Graph_Charger_Points_Simple(p_LevelWithGroup, aYSerie, flag_GroupLevel)
        'Paramétrer les axes
        oChart.Unite1.Corriger_Unite(aYSerie)

        ' The number format is set from the values after Corriger_Unite; this model does not call
        ' Corriger_Valeurs before adding points.
        oChart.Configurer_Format(aYSerie)

        oChart.Afficher_Valeurs = chk_Graph_Etiquettes.Checked
        oChart.Afficher_Pourcentages = chk_Graph_Pourcentages.Checked

        ' The level layout must match the grouping flag used to load the items: grouped levels for
        ' grouped items, one level otherwise.
        If flag_GroupLevel Then
            oChart.Ajouter_Levels_Groupement()
        Else
            oChart.Ajouter_Level_Unique()
        End If

        '-------------------------------------------------------------------
        ' Charger les points dans le graphique 
        '-------------------------------------------------------------------
        If Not oChart.Ajouter_Points(p_LevelWithGroup, aYSerie) Then
            ' When the points cannot be added, the treemap is destroyed and False is returned, as
            ' in the other models.
            Graph_Afficher_Message_Echec(_iChart.Message_Erreur)
            Graph_Detruire()
            Return False
        End If

        ' An exception from BuildSlices is shown as a failure message, but the chart is neither
        ' destroyed nor reported as failed, so the method still returns True.
        Try
            'Puisque le traitement se fait dans le temps destroy cause des centaines d'exceptions 
            oChart.BuildSlices()
        Catch ex As Exception
            Graph_Afficher_Message_Echec(ex.Message)
        End Try

        Return True

    End Function

#End Region

#Region "Affichage Aide"

    ''' <summary>
    ''' Shows a localized failure message whose title is the chart-construction text;
    ''' p_Compatibilite selects the "not compatible with this model" wording plus a hint to change
    ''' graph type, otherwise the message is prefixed with "cannot be displayed".
    ''' </summary>
    Private Sub Graph_Afficher_Message_Echec(ByVal p_Msg As String, Optional ByVal p_Compatibilite As Boolean = False)
        Dim sTitle As String = _oLocal.GetText(Asy.IdRes, "_#1540", "Construction du graphique", {})

        If p_Compatibilite Then
            '_#1541 Ce graphique n'est pas compatible avec ce modèle
            p_Msg = _oLocal.GetText(Asy.IdRes, "_#1541", "Ce graphique n'est pas compatible avec ce modèle", {}) & " : " & p_Msg & vbCrLf & vbCrLf
            '_#1542 Vous pouvez essayer de changer de type de graphique
            p_Msg &= _oLocal.GetText(Asy.IdRes, "_#1542", "Vous pouvez essayer de changer de type de graphique", {}) & " "
        Else
            '_#1695 Ce graphique ne peut pas être affiché
            p_Msg = _oLocal.GetText(Asy.IdRes, "_#1695", "Ce graphique ne peut pas être affiché", {}) & " : " & p_Msg
        End If

        ' Before the error box, the graph tab and its construction panel are brought forward so
        ' the user sees where the chart settings are.
        ongr_Principal.SelectedTab = ong_Graphique
        btn_ts_ChoixPanelGraphique_Construction.Checked = True
        Formulaire_Gerer_Affichage_Panels_Graphique()

        ' DoEvents lets the tab and panel changes paint before the modal error box blocks the
        ' form.
        Application.DoEvents()
        _WinBox.AffMsg_Erreur(p_Msg, sTitle)
    End Sub

#End Region

#Region "Menus Connexes"

    ''' <summary>
    ''' Prints or previews the chart with the document's own graph print settings; p_Direct is True
    ''' from the print commands and False from the preview commands.
    ''' </summary>
    Private Sub Graph_Imprimer(ByVal p_Direct As Boolean)

        ' When MarginTop equals -1, Landscape is forced to True before printing; any other margin
        ' leaves the stored orientation unchanged.
        If _WinCube.Doc.Graph_PrintSettings.MarginTop = -1 Then
            _WinCube.Doc.Graph_PrintSettings.Landscape = True
        End If

        Formulaire_Imprimer(_WinCube.Doc.Graph_PrintSettings, p_Direct)

    End Sub

    ''' <summary>
    ''' Runs once per printed page and serves both tabs: the table tab may span several pages, while
    ''' the graph tab prints one page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
                                            ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim iCourant As Integer

        _WinPrint.Reinitialiser_Echelle_et_Marges(e)

        ' The shared page counter is advanced before use, and iCourant carries the updated number
        ' to _oCube.Print.
        _WinPrint.PageNum += 1
        iCourant = _WinPrint.PageNum

        'Les tableaux
        If ongr_Principal.SelectedTab Is ong_Tableau Then

            ' Table pages are printed as footer, then scale fitted to the cube's size, then
            ' header, then the cube page itself.
            _WinPrint.Imprimer_bas_page(e, True)

            'Début
            _WinPrint.Ajuster_Echelle_Impression(e, _oCube.CubeWidth, _oCube.CubeHeight)

            _WinPrint.Imprimer_haut_page(e, _WinCube.Doc.Nom_Doc, "")
            ' _oCube.Print reports whether pages remain, which drives further PrintPage calls; the
            ' last argument is True only for the Paysage_Portrait adjustment.
            e.HasMorePages = _oCube.Print(e.Graphics, PrintDocument1.DefaultPageSettings, iCourant, _WinPrint.PrintScale, (_WinPrint.PrintAdjustment = CalreVo.Kernel.ePrintAdjustment.Paysage_Portrait))

            'Fin

        ElseIf ongr_Principal.SelectedTab Is ong_Graphique AndAlso Not (_iChart Is Nothing) Then

            ' The graph branch runs only when a chart exists, and it never sets HasMorePages,
            ' which defaults to False, so one page is printed.
            _WinPrint.Reinitialiser_Echelle_et_Marges(e)
            If PrintDocument1.DefaultPageSettings.Landscape Then
                _Pan_Graph_Impression.Bounds = _WinPrint.MarginBounds
            Else
                _Pan_Graph_Impression.Bounds = _WinPrint.MarginBounds
                _Pan_Graph_Impression.Width = _WinPrint.MarginBounds.Width
                ' In portrait the print panel keeps the margin width and its height is width ×
                ' (width / height); e.g. margins 700 × 1000 give a height of 490.
                _Pan_Graph_Impression.Height = CInt(_WinPrint.MarginBounds.Width * (_WinPrint.MarginBounds.Width / _WinPrint.MarginBounds.Height))
            End If

            'Recalculer le graphique et ajuster les options (taille du texte, police de l'aire de dessin (positionnement))
            _Flag_Graph_Impression = True
            ' The chart is rebuilt with print flags set and markers off so its sizes suit the
            ' print area; the flags must be restored and the chart rebuilt again afterwards, or
            ' the screen version stays in print mode.
            _Flag_Graph_Dessiner_Marqueurs = False
            Graph_Calculer()

            'Imprimer le graphique
            _iChart.Imprimer(e, _Pan_Graph_Impression.Bounds)

            ' Restores the screen flags and rebuilds the chart for display after the page has been
            ' drawn.
            _Flag_Graph_Impression = False
            _Flag_Graph_Dessiner_Marqueurs = True
            Graph_Calculer()

        End If

    End Sub

#End Region

#Region "Panel Construction"

    ''' <summary>
    ''' Recomputes the cube from the construction panel.
    ''' </summary>
    Private Sub btn_Construction_Calculer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Construction_Calculer.Click
        Cube_MiseAJour()
    End Sub

    Private Sub btn_FiltreAvance_Click(sender As Object, e As EventArgs) Handles btn_FiltreAvance.Click
        Selection_Ouvir_Fenetre_FiltreAvance()
    End Sub

#End Region

#Region "Toolbar Actions"

    ''' <summary>
    ''' Focus moves to the compute button first, then the document is reset to an empty table and
    ''' the form is redisplayed with False.
    ''' </summary>
    Private Sub btn_ts_Actions_Nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Nouveau.Click
        btn_Construction_Calculer.Select()

        _WinCube.Fichier_Initialiser_Tableau_Vide()
        Formulaire_Afficher(False)
    End Sub

    Private Sub btn_ts_Actions_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Ouvrir.Click
    End Sub

    Private Sub btn_ts_Actions_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Enregistrer.Click
        ' Focus moves to the compute button before saving, so the edit control that had focus gets
        ' its Leave and Validating events first.
        btn_Construction_Calculer.Select()

        _WinCube.Base_Enregistrer(True)
    End Sub

    Private Sub btn_ts_Actions_Recharger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Recharger.Click
        btn_Construction_Calculer.Select()

        ' The model is recomputed and shown only when the reload succeeds.
        If Formulaire_ReCharger_Modele() Then
            Formulaire_CalculerEtAfficher()
        End If

    End Sub

    ''' <summary>
    ''' The split button's main click and its import item both rebuild the external-measures file.
    ''' </summary>
    Private Sub btn_ts_Actions_Externe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Externe.ButtonClick
        btn_Construction_Calculer.Select()
        Formulaire_Reconstruire_Fichier_MesuresExternes()
    End Sub

    Private Sub btn_ts_Actions_Externe_Importer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Externe_Importer.Click
        btn_Construction_Calculer.Select()
        Formulaire_Reconstruire_Fichier_MesuresExternes()
    End Sub

    Private Sub btn_ts_Actions_Externe_Ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Externe_Ouvrir.Click
        btn_Construction_Calculer.Select()
        Formulaire_Ouvrir_Fichier_Source_MesuresExternes()
    End Sub

    ''' <summary>
    ''' Preview follows the visible tab: the graph tab previews the chart, any other tab previews
    ''' the cube table.
    ''' </summary>
    Private Sub btn_ts_Actions_Apercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Apercu.Click
        If ongr_Principal.SelectedTab Is ong_Graphique Then
            Graph_Imprimer(False)
        Else
            btn_Construction_Calculer.Select()
            Cube_Imprimer(False)
        End If
    End Sub

    ''' <summary>
    ''' Printing follows the visible tab in the same way as preview, passing True for direct
    ''' printing.
    ''' </summary>
    Private Sub btn_ts_Actions_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Imprimer.Click
        If ongr_Principal.SelectedTab Is ong_Graphique Then
            Graph_Imprimer(True)
        Else
            btn_Construction_Calculer.Select()
            Cube_Imprimer(True)
        End If
    End Sub

    Private Sub btn_ts_Actions_Configurer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Configurer.Click
        btn_Construction_Calculer.Select()

        Formulaire_Ouvrir_Fenetre_Configuration()
    End Sub

    Private Sub btn_ts_Actions_Mesures_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Mesures.Click
        btn_Construction_Calculer.Select()

        Formulaire_Ouvrir_Fenetre_Mesures(True)
    End Sub

    Private Sub btn_ts_Actions_Calculer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Calculer.Click
        btn_Construction_Calculer.Select()

        Cube_MiseAJour()
    End Sub

    Private Sub btn_ts_Actions_Graphique_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_Graphique.Click
        btn_Construction_Calculer.Select()

        ' The stored graph id is cast to the graph enum to reselect the graph type, the chart is
        ' rebuilt, and only then is the graph tab shown.
        Graph_Selectionner(CType(_WinCube.Doc.ConfigGraphique.Id_Graphique, dicGraphCube.eGraphCube))
        Graph_Calculer()

        ongr_Principal.SelectedTab = ong_Graphique

        ' DoEvents lets the newly selected tab paint before the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub btn_ts_Actions_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ts_Actions_ExportTableur.ButtonClick
        btn_Construction_Calculer.Select()

        _WinCube.Tableur_Exporter()

    End Sub

    ''' <summary>
    ''' The clicked item's Tag is converted with CType to the export type, so every drop-down item
    ''' must carry a value convertible to eTypeExportFichier; the type is selected before the export
    ''' runs.
    ''' </summary>
    Private Sub btn_ts_Actions_Export_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles btn_ts_Actions_ExportTableur.DropDownItemClicked
        btn_Construction_Calculer.Select()

        Formulaire_Export_Selectionner(CType(e.ClickedItem.Tag, dicTypeExportFichier.eTypeExportFichier))
        _WinCube.Tableur_Exporter()
    End Sub
#End Region

#Region "Selection - Raz filtres temporels"

    ''' <summary>
    ''' The right button of the end box clears both the start and end boxes, then re-lays out the
    ''' time panel and flags a recalculation; the same pattern repeats for quarter, month, week and
    ''' day.
    ''' </summary>
    Private Sub btn_Raz_FiltreAnnee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FiltreAnneeFin.RightButtonClick
        txt_FiltreAnneeDeb.BoxText = ""
        txt_FiltreAnneeFin.BoxText = ""
        Construction_Agencer_Pan_Temporel()
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub btn_Raz_FiltreTrimestre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FiltreTrimestreFin.RightButtonClick
        txt_FiltreTrimestreDeb.BoxText = ""
        txt_FiltreTrimestreFin.BoxText = ""
        Construction_Agencer_Pan_Temporel()
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub btn_Raz_FiltreMois_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FiltreMoisFin.RightButtonClick
        txt_FiltreMoisDeb.BoxText = ""
        txt_FiltreMoisFin.BoxText = ""
        Construction_Agencer_Pan_Temporel()
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub btn_Raz_FiltreSem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FiltreSemFin.RightButtonClick
        txt_FiltreSemDeb.BoxText = ""
        txt_FiltreSemFin.BoxText = ""
        Construction_Agencer_Pan_Temporel()
        Formulaire_Demande_Recalcul()
    End Sub

    Private Sub btn_Raz_Filtrejour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_FiltreJourFin.RightButtonClick
        txt_FiltreJourDeb.BoxText = ""
        txt_FiltreJourFin.BoxText = ""
        Construction_Agencer_Pan_Temporel()
        Formulaire_Demande_Recalcul()
    End Sub

#End Region

#Region "Menu principal - Tables"

    ''' <summary>
    ''' Exports the table directly, with no focus change before it.
    ''' </summary>
    Private Sub mnu_ExportExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ExportTableur.Click
        _WinCube.Tableur_Exporter()
    End Sub

#End Region

#Region "Menu principal - Fichier"

    ''' <summary>
    ''' Saves with the same argument as the toolbar save, but without moving focus first.
    ''' </summary>
    Private Sub mnu_Enregistrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Enregistrer.Click
        _WinCube.Base_Enregistrer(True)
    End Sub

    Private Sub mnu_Recharger_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Recharger.Click
        ' As with the toolbar reload, the recomputation runs only when the reload succeeds.
        If Formulaire_ReCharger_Modele() Then
            Formulaire_CalculerEtAfficher()
        End If
    End Sub

    ''' <summary>
    ''' Print and preview from the menu follow the visible tab, as the toolbar versions do, but skip
    ''' the focus change.
    ''' </summary>
    Private Sub mnu_Imprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Imprimer.Click
        If ongr_Principal.SelectedTab Is ong_Graphique Then
            Graph_Imprimer(True)
        Else
            Cube_Imprimer(True)
        End If
    End Sub

    Private Sub mnu_Apercu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Apercu.Click
        If ongr_Principal.SelectedTab Is ong_Graphique Then
            Graph_Imprimer(False)
        Else
            Cube_Imprimer(False)
        End If
    End Sub

    ''' <summary>
    ''' Opens the print configuration held by _WinPrint.
    ''' </summary>
    Private Sub mnu_ConfigImpression_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ConfigImpression.Click
        _WinPrint.Configurer_Impression()
    End Sub

#End Region

#Region "Menu principal - Affichage"

    Private Sub mnu_PanConstruction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_PanConstruction.Click
        ' Each display menu item sets its toolbar button to the opposite of the item's current
        ' check mark, so the button state drives the panel shown.
        btn_ts_ChoixPanel_Construction.Checked = Not mnu_PanConstruction.Checked
    End Sub

    Private Sub mnu_PanSelection1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_PanSelection1.Click
        btn_ts_ChoixPanel_Selection.Checked = Not mnu_PanSelection1.Checked
    End Sub

    Private Sub mnu_PanSelection2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_PanSelection2.Click
        btn_ts_ChoixPanel_FiltresTemporels.Checked = Not mnu_PanSelection2.Checked
    End Sub

    Private Sub mnu_PanGraphique_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_PanGraphique.Click
        btn_ts_ChoixPanelGraphique_Construction.Checked = Not mnu_PanGraphique.Checked
    End Sub

    Private Sub mnu_AllerGraphique_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_AllerGraphique.Click
        ' Switches tabs only; the chart is not rebuilt here.
        ongr_Principal.SelectedTab = ong_Graphique
    End Sub

    Private Sub mnu_AllerTableau_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_AllerTableau.Click
        ongr_Principal.SelectedTab = ong_Tableau
    End Sub

#End Region

#Region "Menu principal - Graphique"

    Private Sub mnu_GraphiqueActualiser_Click(sender As Object, e As EventArgs) Handles mnu_GraphiqueActualiser.Click
        ' The graph tab is shown and the message queue pumped before the rebuild, then selected
        ' and pumped again once the chart is computed.
        ongr_Principal.SelectedTab = ong_Graphique
        Application.DoEvents()

        Graph_Selectionner(CType(_WinCube.Doc.ConfigGraphique.Id_Graphique, dicGraphCube.eGraphCube))
        Graph_Calculer()

        ongr_Principal.SelectedTab = ong_Graphique
        Application.DoEvents()
    End Sub

#End Region

#Region "Menu principal - Tableau"

    Private Sub mnu_TableauCalculer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_TableauCalculer.Click
        Cube_MiseAJour()
    End Sub

    Private Sub mnu_TableauConfigurer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_TableauConfigurer.Click
        Formulaire_Ouvrir_Fenetre_Configuration()
    End Sub

    Private Sub mnu_TableauMesures_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_TableauMesures.Click
        Formulaire_Ouvrir_Fenetre_Mesures(True)
    End Sub

    Private Sub mnu_TableauExterneImporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_TableauExterneImporter.Click
        Formulaire_Reconstruire_Fichier_MesuresExternes()
    End Sub
    Private Sub mnu_TableauExterneOuvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_TableauExterneOuvrir.Click
        Formulaire_Ouvrir_Fichier_Source_MesuresExternes()
    End Sub

    ''' <summary>
    ''' Shared by the menu item and the toolbar clear button: clears the selection, flags a
    ''' recalculation, then recomputes the cube at once.
    ''' </summary>
    Private Sub mnu_TableauRAZ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_TableauRAZ.Click, btn_ts_Actions_EffacerSelection.Click
        Cube_Effacer_Selection()
        Formulaire_Demande_Recalcul()
        Cube_MiseAJour()
    End Sub

#End Region

#Region "Menu principal - Aide & Quitter"

    Private Sub mnu_Quitter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Quitter.Click
        ' Closing goes through the form's normal Close path, so its closing events still run.
        Me.Close()
    End Sub

#End Region

#Region "Menus contextuels"

    ''' <summary>
    ''' The cube context menu's opening event is forwarded unchanged, including its cancel argument,
    ''' to MenuContextuel_Open.
    ''' </summary>
    Private Sub cms_Cube_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cms_Cube.Opening
        MenuContextuel_Open(sender, e)
    End Sub

#End Region

End Class
