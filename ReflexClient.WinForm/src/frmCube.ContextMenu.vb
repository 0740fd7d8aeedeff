' Handles the cube form's chart settings and the grid's double-click and right-click filtering.
' Each chart control handler runs only while `_FormulaireCharge` is True and `_FormulaireGele` is
' False. It writes the chosen value into `_WinCube.Doc.ConfigGraphique`, recomputes the chart with
' `Graph_Calculer` and flags the form as modified. Grid double-clicks and context-menu builders
' read the click state in `_HeaderBoxClic`, `_CellClic`, `_RowHeaderClic` and `_ColumnHeaderClic`,
' which must be set before they run. Filter actions receive their parameters through a
' `ToolStripMenuItem` whose `Tag` holds an `sMenuCubeParam`, so double-clicks build such an item
' on the fly. A zoom history kept in `_dt_Zoom` is loaded from user settings and written back with
' only the last 60 days kept.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.AppLoader
Imports ReflexClient.AppLayer
Imports ReflexClient.MySettings
Imports Asfw = CalreVo.Framework
Imports ReflexClient.Common.dsCubeConfig
Imports CalreVo.Controls
Imports ReflexCube

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region " Déclaration de variables "

    'Interface

    'Dataset

    'Affichage des bulles d'info des graphiques

    'Menu contextuel

    'Gestion des formulaires

    'Cellule clicée dans la grille

    'Contrôles

#End Region

#Region " Méthodes CubeParam "

    ''' <summary>
    ''' Copies the selected detail-axis key into `ConfigGraphique.Axe_Detaille.Code`. It then calls
    ''' `Graph_Agencer` before `Graph_Calculer`, so the chart is laid out again for the new axis
    ''' before its values are computed. Changes made while the form is loading or frozen are
    ''' ignored, so filling the combo from code neither writes to the document nor marks it
    ''' modified.
    ''' </summary>
    Private Sub cbo_GraphicDetail_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Graph_Detaille.SelectedIndexChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            ' With no chart node selected in `tvw_Graph`, there is no chart to update and the
            ' selection is not stored.
            If tvw_Graph.SelectedNode IsNot Nothing Then
                _WinCube.Doc.ConfigGraphique.Axe_Detaille.Code = CStr(cbo_Graph_Detaille.SelectedKey)
                Graph_Agencer()
                Graph_Calculer()
                Formulaire_Signaler_Modification()
            End If
        End If
    End Sub
    ''' <summary>
    ''' `Graph_Charger_Controles_Mesures_2` runs after `Mesure1` is stored and before the
    ''' calculation, so the second-measure controls are reloaded against the new first measure
    ''' before the chart is recomputed.
    ''' </summary>
    Private Sub cbo_GraphicMesure_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Graph_Mesure1.SelectedIndexChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            If tvw_Graph.SelectedNode IsNot Nothing Then
                _WinCube.Doc.ConfigGraphique.Mesure1 = CStr(cbo_Graph_Mesure1.SelectedKey)
                Graph_Charger_Controles_Mesures_2()
                Graph_Calculer()
                Formulaire_Signaler_Modification()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changing the second measure stores `Mesure2` and recomputes only; the chart is not laid out
    ''' again and no other control is reloaded.
    ''' </summary>
    Private Sub cbo_GraphicMesure2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Graph_Mesure2.SelectedIndexChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            If tvw_Graph.SelectedNode IsNot Nothing Then
                _WinCube.Doc.ConfigGraphique.Mesure2 = CStr(cbo_Graph_Mesure2.SelectedKey)
                Graph_Calculer()
                Formulaire_Signaler_Modification()
            End If
        End If
    End Sub
    ''' <summary>
    ''' `ItemCheck` fires before the item's state changes, so `e.CurrentValue` holds the old state
    ''' and the new selection is computed as `CurrentValue &lt;&gt; Checked`. For example, an
    ''' unchecked item being clicked gives `Unchecked &lt;&gt; Checked` = True and selects the
    ''' measure; a checked item gives False and deselects it.
    ''' </summary>
    Private Sub ckl_GraphicMesure_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chklis_Graph_Mesure.ItemCheck
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            'Sélectionner ou désélectionner la mesure pour l'affichage : jusque là, l'item n'est pas encore selectionné
            _dt_MesureSelect.SelectInGraph(CType(chklis_Graph_Mesure.Items(e.Index), VSCubeMeasure).CubeName, e.CurrentValue <> CheckState.Checked) 'Mesure sélectionnée ?

            'Calculer et raffraichir le graphique
            Graph_Calculer()
            Formulaire_Signaler_Modification()
        End If
    End Sub
    ''' <summary>
    ''' The grouping flag is not copied into the configuration here. Instead, the current chart is
    ''' re-selected by its `Id_Graphique` through `Graph_Selectionner` before recomputing.
    ''' </summary>
    Private Sub chk_Graph_Groupement_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Graph_Groupement.CheckedChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            Graph_Selectionner(_WinCube.Doc.ConfigGraphique.Id_Graphique)
            Graph_Calculer()
            Formulaire_Signaler_Modification()
        End If
    End Sub
    ''' <summary>
    ''' One handler serves five check boxes; `sender` is not inspected, so every one of them takes
    ''' the same path: re-select the current chart, recompute, mark the form modified.
    ''' </summary>
    Private Sub chk_Graphic_xxx_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Graph_Etiquettes.CheckedChanged _
                                                                                 , chk_Graph_EtiquettesDetail.CheckedChanged _
                                                                                 , chk_Graph_Interpol.CheckedChanged _
                                                                                 , chk_Graph_Pourcentages.CheckedChanged _
                                                                                 , chk_Graph_Total.CheckedChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            Graph_Selectionner(_WinCube.Doc.ConfigGraphique.Id_Graphique)
            Graph_Calculer()
            Formulaire_Signaler_Modification()
        End If
    End Sub
    ''' <summary>
    ''' Stores `IgnorerAutres` from `Checked`, which for a WinForms `CheckBox` is also True in the
    ''' Indeterminate state. The current chart is then re-selected and recomputed.
    ''' </summary>
    Private Sub chk_GraphicIgnorerAutres_CheckStateChanged(sender As Object, e As EventArgs) Handles chk_Graph_IgnorerAutres.CheckStateChanged
        If _FormulaireCharge = True _
        AndAlso _FormulaireGele = False _
        Then
            _WinCube.Doc.ConfigGraphique.IgnorerAutres = chk_Graph_IgnorerAutres.Checked
            Graph_Selectionner(_WinCube.Doc.ConfigGraphique.Id_Graphique)
            Graph_Calculer()
            Formulaire_Signaler_Modification()
        End If
    End Sub
    ''' <summary>
    ''' Chart print requests are routed to the same handler as the preview menu.
    ''' </summary>
    Private Sub Graph_evt_Print(sender As Object, e As EventArgs)
        mnu_Apercu_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Shows a tooltip only when the left click hits a data point; clicks on axes, legend or
    ''' background do nothing.
    ''' </summary>
    Private Sub Graph_evt_LeftClick(sender As Object, e As MouseEventArgs)
        Dim Graph As CtlChartCube = CType(sender, CtlChartCube)

        If Graph.HitTestResult.ChartElementType = System.Windows.Forms.DataVisualization.Charting.ChartElementType.DataPoint Then
            ' The clicked point is taken from the hit series at the hit point index.
            Dim oDataPoint As System.Windows.Forms.DataVisualization.Charting.DataPoint = sender.HitTestResult.Series.Points(Graph.HitTestResult.PointIndex)
            Dim Etiquette As String

            'Recalcule les macro-symboles si dispo, sinon affiche les valeurs non formatées
            Etiquette = CtlChartCube.Remplacer_MotsCles(oDataPoint.ToolTip, oDataPoint)
            'Afficher la bulle d'info du point cliqué
            _Graph_ToolTip.Show(Etiquette, Graph, e.Location, 2000)
        End If

    End Sub

#End Region

#Region " Méthodes Menu Contextuel "

    ''' <summary>
    ''' Double-clicking a row header toggles the standard filter of the clicked level; nothing
    ''' happens in consultation mode. The clicked item's code is mapped to a filtering category with
    ''' `Get_Categorie_Filtrage` and looked up in `_dt_CatRef`. Calculated (subtotal) headers and
    ''' codes with no category are ignored. The measure category opens the measure window instead.
    ''' The filter actions read their parameters from the sender's `Tag`, so a new menu item
    ''' carrying an `sMenuCubeParam` is built to call them.
    ''' </summary>
    Private Sub MenuContextuel_DoubleClic_RowAxis()
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim ParamMenu As sMenuCubeParam
        Dim MenuItem As ToolStripMenuItem

        If _WinCube.ModeConsultation = False Then

            'En double clic, on Pose (si pas filtré) ou retire (si filtré) le filtre standard de la catégorie cliquée
            sCodeFiltrage = _RowHeaderClic.Items(_HeaderBoxClic.LevelIndex).Key.Code
            ' The raw item code is converted into the key of its filtering category for this
            ' level's field, and that key is what `_dt_CatRef.Rows.Find` searches.
            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).FieldName, sCodeFiltrage)
            pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
            If (pCategorie IsNot Nothing) AndAlso Not _HeaderBoxClic.Header.IsLevelCalc Then
                If pCategorie.FieldName.ToLower = "measure" Then

                    'Cliquer sur l'entête mesure provoque l'ouverture du gestionnaire de mesure
                    MenuContextuel_Action_Ouvrir_Fenetre_Mesures(New Object(), New EventArgs)

                ElseIf _oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).IsFilterable Then
                    ' A category counts as filtered only when it is filtered to exactly one value.
                    ' A category filtered to several values takes the else branch and gets the
                    ' single-value filter posed on it.
                    If pCategorie.IsFiltered AndAlso pCategorie.FilterContainsOneValue Then
                        'filtré -> restaure le filtre
                        MenuItem = New ToolStripMenuItem
                        ParamMenu = New sMenuCubeParam
                        ' Only `Categorie0` is set, so the restore action is told which category
                        ' to reset, not which level.
                        ParamMenu.Categorie0 = pCategorie.FieldName 'Pour restaurer tous les filtres de la catégorie
                        MenuItem.Tag = ParamMenu
                        MenuContextuel_Action_Restaurer_Filtre(MenuItem, New EventArgs)
                    Else
                        'non filtré --> applique le filtre
                        MenuItem = New ToolStripMenuItem
                        ParamMenu = New sMenuCubeParam
                        ' Only `Level` is set; the pose action finds the value to filter on from
                        ' the clicked header at that level.
                        ParamMenu.Level = _HeaderBoxClic.LevelIndex
                        MenuItem.Tag = ParamMenu
                        MenuContextuel_Action_Poser_Filtre_RowAxis(MenuItem, False)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the row-header double-click for the column axis, reading `_ColumnHeaderClic` and
    ''' `ColumnAxisLevel` and calling the column version of the pose action.
    ''' </summary>
    Private Sub MenuContextuel_DoubleClic_ColumnAxis()
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim ParamMenu As sMenuCubeParam
        Dim MenuItem As ToolStripMenuItem

        If _WinCube.ModeConsultation = False Then

            'En double clic, on Pose (si pas filtré) ou retire (si filtré) le filtre standard de la catégorie cliquée
            sCodeFiltrage = _ColumnHeaderClic.Items(_HeaderBoxClic.LevelIndex).Key.Code
            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).FieldName, sCodeFiltrage)
            pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
            If (pCategorie IsNot Nothing) AndAlso Not _HeaderBoxClic.Header.IsLevelCalc Then
                If pCategorie.FieldName.ToLower = "measure" Then

                    'Cliquer sur l'entête mesure provoque l'ouverture du gestionnaire de mesure
                    MenuContextuel_Action_Ouvrir_Fenetre_Mesures(New Object(), New EventArgs)

                ElseIf _oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).IsFilterable Then
                    If pCategorie.IsFiltered AndAlso pCategorie.FilterContainsOneValue Then
                        'filtré -> restaure le filtre
                        MenuItem = New ToolStripMenuItem
                        ParamMenu = New sMenuCubeParam
                        ParamMenu.Categorie0 = pCategorie.FieldName 'Pour restaurer tous les filtres de la catégorie
                        MenuItem.Tag = ParamMenu
                        MenuContextuel_Action_Restaurer_Filtre(MenuItem, New EventArgs)
                    Else
                        'non filtré --> applique le filtre
                        MenuItem = New ToolStripMenuItem
                        ParamMenu = New sMenuCubeParam
                        ParamMenu.Level = _HeaderBoxClic.LevelIndex
                        MenuItem.Tag = ParamMenu
                        MenuContextuel_Action_Poser_Filtre_ColumnAxis(MenuItem, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a data cell toggles filters on every filterable level of both axes at once.
    ''' A first pass decides the direction: filters are removed only if each level found is already
    ''' filtered to exactly one value. A second pass then restores or poses filters level by level,
    ''' and `Cube_MiseAJour` runs once at the end. Nothing happens in consultation mode.
    ''' </summary>
    Private Sub MenuContextuel_DoubleClic_Data()
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim bFiltreAEnlever As Boolean
        Dim i As Integer

        If _WinCube.ModeConsultation = False Then

            ' Starts at True, so an axis with no filterable level, or with levels whose category
            ' is not found, does not block removal.
            bFiltreAEnlever = True

            'OPTION -> duplication task_20043
            'Evaluation de la possibiltié de poser un filtre au niveau de chaque axe.
            'Si tous les axes sont filtrés pour que la donnée cliquée apparaisse : on enlève les filtres sinon on les replace

            'Axe en ligne
            If _CellClic.RowHeader.IsLevelCalc Then
                'Niveau calculé fermé
                If _CellClic.RowHeader.Calc.Level > 0 Then
                    ' On a closed calculated row, only the level just above the subtotal is
                    ' considered: `Calc.Level` 2 gives level index 1. A `Calc.Level` of 0 skips
                    ' the axis.
                    i = _CellClic.RowHeader.Calc.Level - 1
                    If _oCube.RowAxisLevel(i).IsFilterable Then
                        sCodeFiltrage = _CellClic.RowHeader.Items(i).Key.Code
                        sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(i).FieldName, sCodeFiltrage)
                        pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
                        If (pCategorie IsNot Nothing) AndAlso (pCategorie.IsFiltered = False OrElse pCategorie.FilterContainsOneValue = False) Then
                            'On a trouvé un axe filtrable sur lequel il n'est pas possible de reposer un filtre
                            bFiltreAEnlever = False
                        End If
                    End If
                End If
            Else
                ' Level indexes run from 0 to 2, with an axis's levels placed at the highest
                ' indexes. With `NbLevels` = 2 the loop visits 1 and 2; with 3 it visits 0, 1 and
                ' 2; with 0 it runs from 3 to 2 and does nothing.
                For i = 3 - _oCube.RowAxis.NbLevels To 2
                    If _CellClic.RowHeader.IsLevelCalc = False And _oCube.RowAxisLevel(i).IsFilterable Then
                        sCodeFiltrage = _CellClic.RowHeader.Items(i).Key.Code
                        sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(i).FieldName, sCodeFiltrage)
                        pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
                        If pCategorie IsNot Nothing Then
                            If pCategorie.IsFiltered = False OrElse pCategorie.FilterContainsOneValue = False Then
                                'On a trouvé un axe filtrable sur lequel il n'est pas possible de reposer un filtre
                                bFiltreAEnlever = False
                                ' One level that is unfiltered or filtered to several values is
                                ' enough to switch to posing filters, so the remaining levels need
                                ' not be checked.
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If


            'Axe en colonne
            If bFiltreAEnlever Then
                If _CellClic.ColumnHeader.IsLevelCalc Then
                    'Niveau calculé fermé
                    If _CellClic.ColumnHeader.Calc.Level > 0 Then
                        i = _CellClic.ColumnHeader.Calc.Level - 1
                        If _oCube.ColumnAxisLevel(i).IsFilterable Then
                            sCodeFiltrage = _CellClic.ColumnHeader.Items(i).Key.Code
                            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(i).FieldName, sCodeFiltrage)
                            pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
                            If (pCategorie IsNot Nothing) AndAlso (pCategorie.IsFiltered = False OrElse pCategorie.FilterContainsOneValue = False) Then
                                'On a trouvé un axe filtrable sur lequel il n'est pas possible de reposer un filtre
                                bFiltreAEnlever = False
                            End If
                        End If
                    End If
                Else
                    For i = 3 - _oCube.ColumnAxis.NbLevels To 2
                        If _CellClic.ColumnHeader.IsLevelCalc = False And _oCube.ColumnAxisLevel(i).IsFilterable Then
                            sCodeFiltrage = _CellClic.ColumnHeader.Items(i).Key.Code
                            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(i).FieldName, sCodeFiltrage)
                            pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)
                            If pCategorie IsNot Nothing Then
                                If pCategorie.IsFiltered = False OrElse pCategorie.FilterContainsOneValue = False Then
                                    'On a trouvé un axe filtrable sur lequel il n'est pas possible de reposer un filtre
                                    bFiltreAEnlever = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'Axe en ligne
            If _CellClic.RowHeader.IsLevelCalc Then
                'Niveau calculé fermé
                If _CellClic.RowHeader.Calc.Level > 0 Then
                    ' The second pass visits the same levels as the first, so the decision taken
                    ' above applies to each of them.
                    i = _CellClic.RowHeader.Calc.Level - 1
                    If _oCube.RowAxisLevel(i).IsFilterable Then
                        MenuContextuel_DoubleClic_Data_Action(eCubeDimension.RowAxis, i, bFiltreAEnlever)
                    End If
                End If
            Else
                For i = 3 - _oCube.RowAxis.NbLevels To 2
                    If _oCube.RowAxisLevel(i).IsFilterable Then
                        MenuContextuel_DoubleClic_Data_Action(eCubeDimension.RowAxis, i, bFiltreAEnlever)
                    End If
                Next
            End If

            'Axe en colonne
            If _CellClic.ColumnHeader.IsLevelCalc Then
                'Niveau calculé fermé
                If _CellClic.ColumnHeader.Calc.Level > 0 Then
                    i = _CellClic.ColumnHeader.Calc.Level - 1
                    If _oCube.ColumnAxisLevel(i).IsFilterable Then
                        MenuContextuel_DoubleClic_Data_Action(eCubeDimension.ColumnAxis, i, bFiltreAEnlever)
                    End If
                End If
            Else
                For i = 3 - _oCube.ColumnAxis.NbLevels To 2
                    If _oCube.ColumnAxisLevel(i).IsFilterable Then
                        MenuContextuel_DoubleClic_Data_Action(eCubeDimension.ColumnAxis, i, bFiltreAEnlever)
                    End If
                Next
            End If

            ' The cube is refreshed once, after filters on all levels have been changed, rather
            ' than once per level.
            Cube_MiseAJour()
        End If
    End Sub
    ''' <summary>
    ''' Applies the cell double-click decision to one level of one axis. The category comes from the
    ''' clicked cell's header item at `p_Level` on the given axis. When removing, every filter of
    ''' that category is restored. When posing, only levels not already filtered to a single value
    ''' get a filter, so a level already on the clicked value is left as it is. Both paths set
    ''' `DoubleEffet` True, unlike the header double-click.
    ''' </summary>
    Private Sub MenuContextuel_DoubleClic_Data_Action(ByVal p_Dimension As eCubeDimension _
                                                    , ByVal p_Level As Integer _
                                                    , ByVal p_Retirer_Filtre As Boolean)
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim MenuItem As ToolStripMenuItem
        Dim ParamMenu As sMenuCubeParam

        If p_Dimension = eCubeDimension.RowAxis Then
            sCodeFiltrage = _CellClic.RowHeader.Items(p_Level).Key.Code
            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(p_Level).FieldName, sCodeFiltrage)
        Else 'RowAXisType.Column
            sCodeFiltrage = _CellClic.ColumnHeader.Items(p_Level).Key.Code
            sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(p_Level).FieldName, sCodeFiltrage)
        End If

        pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)

        If pCategorie IsNot Nothing Then
            If p_Retirer_Filtre Then
                MenuItem = New ToolStripMenuItem
                ParamMenu = New sMenuCubeParam
                ParamMenu.Categorie0 = pCategorie.FieldName 'Pour restaurer tous les filtres de la catégorie
                ParamMenu.DoubleEffet = True
                MenuItem.Tag = ParamMenu
                MenuContextuel_Action_Restaurer_Filtre(MenuItem, New EventArgs)
            Else
                ' Same single-value test as in the header double-click. A level already filtered
                ' to one value is skipped here, because posing the same filter again would change
                ' nothing.
                If pCategorie.IsFiltered = False OrElse pCategorie.FilterContainsOneValue = False Then
                    'non filtré --> applique le filtre
                    MenuItem = New ToolStripMenuItem
                    ParamMenu = New sMenuCubeParam
                    ParamMenu.Level = p_Level
                    ParamMenu.DoubleEffet = True
                    MenuItem.Tag = ParamMenu
                    If p_Dimension = eCubeDimension.RowAxis Then
                        MenuContextuel_Action_Poser_Filtre_RowAxis(MenuItem, False)
                    Else 'RowAXisType.Column
                        MenuContextuel_Action_Poser_Filtre_ColumnAxis(MenuItem, False)
                    End If
                End If
            End If
        End If

    End Sub

    '---------------------------------------------------- Menu contextuel: Préférences d'affichage ---------------------------------------------------- 

    Private Sub MenuContextuel_Settings_Lire()
        ' Rebuilds the zoom history from the user settings section. Each stored value is
        ' `parent;child;date`, and it is kept only when it splits into exactly three parts and
        ' both categories exist in `_dt_CatRef`. The view `_dv_Zoom` is sorted on `DateClic DESC`,
        ' so the most recent clicks come first.
        Dim values As ArrayList
        Dim zoom As dtCubeZoomRow
        Dim parts As String()

        ' A fresh table and view replace any previous ones, so calling this again drops in-memory
        ' history that was never saved.
        _dt_Zoom = New dtCubeZoomDataTable
        _dv_Zoom = New DataView
        _dv_Zoom.Table = _dt_Zoom
        _dv_Zoom.Sort = "DateClic DESC"

        'Historique mémorisé dans le user settings
        values = _oBaseCliente.UserBaseSettings.XmlManager.GetValuesInSection(_Settings_Section_MenuContextuel)

        For Each s As String In values
            parts = s.Split(";"c)
            ' A value with two or four semicolon-separated parts, or one naming a category no
            ' longer in `_dt_CatRef`, is skipped silently.
            If (parts.Length = 3) AndAlso (_dt_CatRef.Rows.Contains(parts(0))) AndAlso (_dt_CatRef.Rows.Contains(parts(1))) Then
                zoom = CType(_dt_Zoom.NewRow, dtCubeZoomRow)
                zoom.CatParent = parts(0)
                zoom.CatEnfant = parts(1)
                ' The date text is converted with `CType`; a value that cannot be converted to
                ' `DateTime` throws here and stops loading the entries after it.
                zoom.DateClic = CType(parts(2), DateTime)
                _dt_Zoom.Rows.Add(zoom)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rewrites the whole settings section from `_dt_Zoom`. The old section is deleted first, so
    ''' the rows are not added to earlier ones. Only clicks dated after the limit (today at midnight
    ''' minus 60 days) are written; older rows stay in `_dt_Zoom` but are not saved. The settings
    ''' are saved to storage at the end.
    ''' </summary>
    Private Sub MenuContextuel_Settings_Ecrire()
        Dim pZoom As dtCubeZoomRow
        Dim lstSettings As New List(Of String)
        Dim sSetting As String = ""
        Dim dCeJour As DateTime = Today
        Dim dLimite As DateTime = dCeJour.AddDays(-60)

        'Effacer le cumul des préférences
        _oBaseCliente.UserBaseSettings.XmlManager.DeleteSection(_Settings_Section_MenuContextuel)

        'Lire les préférences récentes pour cumuler
        For Each pZoom In _dt_Zoom.Rows
            ' The comparison is strict: with the limit at midnight 60 days ago, a click dated
            ' exactly at that instant is dropped.
            If pZoom.DateClic > dLimite Then
                sSetting = pZoom.CatParent & ";" _
                         & pZoom.CatEnfant & ";" _
                         & DateTimeTools.DateTimeToISO(pZoom.DateClic)
                lstSettings.Add(sSetting)
            End If
        Next

        'Mémoriser
        _oBaseCliente.UserBaseSettings.XmlManager.SetValuesInSection(_Settings_Section_MenuContextuel, lstSettings)
        ' Without this call the section changes stay in memory only.
        _oBaseCliente.UserBaseSettings.Save()
    End Sub
    ''' <summary>
    ''' Records a parent/child zoom choice: the row for that pair is added, or its `DateClic` is
    ''' moved to now when it already exists. Duplicates are avoided through the two-column key
    ''' search. The settings are then rewritten and saved at once, so every call persists the whole
    ''' history.
    ''' </summary>
    Private Sub MenuContextuel_Maj_PrefAxes(ByVal p_CatParent As String, ByVal p_CatEnfant As String)
        Dim pZoom As dtCubeZoomRow

        pZoom = _dt_Zoom.FindByCatParentCatEnfant(p_CatParent, p_CatEnfant)

        If pZoom Is Nothing Then
            pZoom = CType(_dt_Zoom.NewRow, dtCubeZoomRow)
            pZoom.CatParent = p_CatParent
            pZoom.CatEnfant = p_CatEnfant
            pZoom.DateClic = Now
            _dt_Zoom.Rows.Add(pZoom)
        Else
            pZoom.DateClic = Now
        End If

        MenuContextuel_Settings_Ecrire()
    End Sub

#End Region

#Region " Méthodes graphiques "
    ''' <summary>
    ''' Builds the context menu afresh each time it opens, so it reflects the latest click and mode.
    ''' When no item was added, `e.Cancel` is set, so an empty menu is never shown.
    ''' </summary>
    Private Sub MenuContextuel_Open(sender As Object, e As CancelEventArgs)

        cms_Cube.Items.Clear()

        If _WinCube.ModeConsultation Then
            MenuContextuel_Open_Consultation()
        Else
            MenuContextuel_Open_Modification()
        End If

        e.Cancel = cms_Cube.Items.Count = 0
    End Sub
    ''' <summary>
    ''' Builds the read-only menu. A header click takes precedence over a cell click. A row header
    ''' gets display, sort and copy entries; a column header gets only copy entries. Calculated
    ''' headers get nothing. Fields whose name starts with `date-` use the header-box copy instead
    ''' of the axis copy.
    ''' </summary>
    Private Sub MenuContextuel_Open_Consultation()

        'Menu axe ligne clické
        If _HeaderBoxClic IsNot Nothing Then
            If _HeaderBoxClic.Header.Axis.Dimension = eCubeDimension.RowAxis Then
                If Not _HeaderBoxClic.Header.IsLevelCalc Then
                    ' The display submenu is offered only when the level has a non-empty
                    ' `DisplayFieldName`.
                    If Not String.IsNullOrEmpty(_oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).DisplayFieldName) Then
                        'Axe LIGNE : affichage
                        'l'axe ne dispose pas d'intitulé d'affichage spécifique
                        'on offre la possibilité de le changer
                        MenuContextuel_Open_Afficher(eCubeDimension.RowAxis, _HeaderBoxClic.LevelIndex)
                    End If
                    'Axe LIGNE : tri
                    MenuContextuel_Open_Trier(_HeaderBoxClic.LevelIndex)
                    'Axe LIGNE : items
                    If _oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).FieldName.ToLower.StartsWith("date-") Then
                        MenuContextuel_Items_Copier_HeaderBox()
                    Else
                        MenuContextuel_Items_Copier_RowAxis(_HeaderBoxClic.LevelIndex)
                    End If
                End If
            Else
                If Not _HeaderBoxClic.Header.IsLevelCalc Then
                    'Colonne
                    If _oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).FieldName.ToLower.StartsWith("date-") Then
                        MenuContextuel_Items_Copier_HeaderBox()
                    Else
                        MenuContextuel_Items_Copier_ColumnAxis(_HeaderBoxClic.LevelIndex)
                    End If
                End If
            End If
        ElseIf _CellClic IsNot Nothing Then
            MenuContextuel_Items_Copier_Cellule()
        End If
    End Sub

    ''' <summary>
    ''' Builds the editing menu. For a non-calculated header, it offers the following in order:
    ''' standard filter entries, or only "cancel all filters" when the level is not filterable; add
    ''' or remove levels; display choice; sort (row axis only); measure items for measure levels;
    ''' copy. For a cell, it offers a filter entry per filterable level of each axis, then cancel
    ''' active filters, then copy.
    ''' </summary>
    Private Sub MenuContextuel_Open_Modification()
        Dim iQuantite As Integer = 0

        'Menu axe ligne clické
        If _HeaderBoxClic IsNot Nothing Then
            If _HeaderBoxClic.Header.Axis.Dimension = eCubeDimension.RowAxis Then
                'Axe LIGNE : gestion des filtres standards
                If Not _HeaderBoxClic.Header.IsLevelCalc Then
                    If _oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).IsFilterable Then
                        MenuContextuel_Open_Filtre_RowAxis(_HeaderBoxClic.LevelIndex)
                        MenuContextuel_Open_Annulation_Tous_Filtres_Actifs()
                        MenuContextuel_Open_Suppression_Decomposition_RowAxis(_HeaderBoxClic.LevelIndex)
                        MenuContextuel_Open_Decomposition_RowAxis(_HeaderBoxClic.LevelIndex)
                    Else
                        ' Non-filterable levels still offer cancelling all active filters, but no
                        ' per-level filter or breakdown entries.
                        MenuContextuel_Open_Annulation_Tous_Filtres_Actifs()
                    End If

                    'Axe LIGNE : Ajout/Suppression de niveaux
                    MenuContextuel_Open_Ajout_Niveau_RowAxis(_HeaderBoxClic.LevelIndex)
                    MenuContextuel_Open_Suppression_Niveau_RowAxis(_HeaderBoxClic.LevelIndex, iQuantite)

                    'Axe LIGNE : affichage
                    If Not String.IsNullOrEmpty(_oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).DisplayFieldName) Then
                        'l'axe ne dispose pas d'intitulé d'affichage spécifique
                        'on offre la possibilité de le changer
                        MenuContextuel_Open_Afficher(eCubeDimension.RowAxis, _HeaderBoxClic.LevelIndex)
                    End If

                    'Axe LIGNE : tri
                    MenuContextuel_Open_Trier(_HeaderBoxClic.LevelIndex)

                    'Axe LIGNE : items
                    If _oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).IsMeasure Then
                        MenuContextuel_Items_Mesures()
                    End If

                    If _oCube.RowAxisLevel(_HeaderBoxClic.LevelIndex).FieldName.ToLower.StartsWith("date-") Then
                        MenuContextuel_Items_Copier_HeaderBox()
                    Else
                        MenuContextuel_Items_Copier_RowAxis(_HeaderBoxClic.LevelIndex)
                    End If
                End If

            Else
                'Axe colonne
                If Not _HeaderBoxClic.Header.IsLevelCalc Then
                    'Axe COLONNE : gestion des filtres standards
                    If _oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).IsFilterable Then
                        MenuContextuel_Open_Filtre_ColumnAxis(_HeaderBoxClic.LevelIndex)
                        MenuContextuel_Open_Annulation_Tous_Filtres_Actifs()
                        MenuContextuel_Open_Suppression_Decomposition_ColumnAxis(_HeaderBoxClic.LevelIndex)
                        MenuContextuel_Open_Decomposition_ColumnAxis(_HeaderBoxClic.LevelIndex)
                    Else
                        MenuContextuel_Open_Annulation_Tous_Filtres_Actifs()
                    End If

                    'Axe COLONNE : Ajout/Suppression de niveaux
                    MenuContextuel_Open_Ajout_Niveau_ColumnAxis(_HeaderBoxClic.LevelIndex)
                    MenuContextuel_Open_Suppression_Niveau_ColumnAxis(_HeaderBoxClic.LevelIndex, iQuantite)

                    'Axe COLONNE : affichage
                    If Not String.IsNullOrEmpty(_oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).DisplayFieldName) Then
                        MenuContextuel_Open_Afficher(eCubeDimension.ColumnAxis, _HeaderBoxClic.LevelIndex)
                    End If
                    'Axe COLONNE : items
                    If _oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).IsMeasure Then
                        MenuContextuel_Items_Mesures()
                    End If
                    If _oCube.ColumnAxisLevel(_HeaderBoxClic.LevelIndex).FieldName.ToLower.StartsWith("date-") Then
                        MenuContextuel_Items_Copier_HeaderBox()
                    Else
                        MenuContextuel_Items_Copier_ColumnAxis(_HeaderBoxClic.LevelIndex)
                    End If
                End If
            End If

        Else
            'Clique sur une cellule: et dans ce cas seulement existe une cellule clicée 
            'dont on connait les HeaderBox en 0, 1 et 2 sur chaque axe)
            If _CellClic IsNot Nothing Then 'Cela devrait arriver ...

                'Identification des niveaux pour lesquels il est possible de poser un filtre sur la cellule :
                'on pose les filtres possibles sur les axes 
                For i As Integer = 3 - _oCube.RowAxis.NbLevels To 2 'Correction du 5 octobre 2005
                    ' Uses the same level range as the cell double-click: with `NbLevels` = 2,
                    ' levels 1 and 2 get an entry. Each filterable level adds its own separator
                    ' and filter item.
                    If _CellClic.RowHeader.IsLevelCalc = False _
                    And _oCube.RowAxisLevel(i).IsFilterable Then
                        MenuContextuel_Open_Filtre_RowAxis(i)
                    End If
                Next
                For i As Integer = 3 - _oCube.ColumnAxis.NbLevels To 2   'Correction du 5 octobre 2005
                    If _CellClic.ColumnHeader.IsLevelCalc = False _
                    And _oCube.ColumnAxisLevel(i).IsFilterable Then
                        MenuContextuel_Open_Filtre_ColumnAxis(i)
                    End If
                Next
                MenuContextuel_Open_Annulation_Filtres_Actifs()
                MenuContextuel_Items_Copier_Cellule()
            Else
                'La page charge : on ne connait pas encore les filtres
                '=> raccourci
                MenuContextuel_Open_Annulation_Filtres_Actifs()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a root "Afficher %1 par..." item whose `%1` is the condensed label of the level's
    ''' field; its submenu is filled by `MenuContextuel_Items_Afficher`. A separator is added first
    ''' only when the menu already has items, so the menu never starts with one.
    ''' </summary>
    Private Sub MenuContextuel_Open_Afficher(ByVal p_Dimension As eCubeDimension, ByVal p_Level As Integer)
        Dim sField As String
        Dim pCategorie As dtCubeCategorieRow


        If p_Dimension = eCubeDimension.RowAxis Then
            sField = _oCube.RowAxisLevel(p_Level).FieldName
        Else
            sField = _oCube.ColumnAxisLevel(p_Level).FieldName
        End If

        pCategorie = CType(_dt_CatRef.Rows.Find(sField), dtCubeCategorieRow)

        If cms_Cube.Items.Count > 0 Then
            cms_Cube.Items.Add("-")
        End If

        Dim MenuItem_racine As ToolStripMenuItem = _
                CType(cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0654", "Afficher %1 par...", New String() {_App_Cube.Get_Libelle_Categorie_Condense(sField)})), ToolStripMenuItem)

        MenuContextuel_Items_Afficher(MenuItem_racine.DropDownItems, p_Dimension, p_Level, sField)

    End Sub
    ''' <summary>
    ''' Offers sorting only when `Formulaire_Get_Combos_Sort` leaves the field combo enabled for
    ''' this level. Two temporary combos are filled for that purpose, and the current order is
    ''' passed on as the order combo's `SelectedIndex`. The field is always read from the row axis,
    ''' and no separator is added before the item.
    ''' </summary>
    Private Sub MenuContextuel_Open_Trier(ByVal p_Level As Integer)
        Dim sField As String
        Dim pCategorie As dtCubeCategorieRow
        Dim MenuItem_racine As ToolStripMenuItem
        Dim cboChamp As New VSComboBox
        Dim cboOrder As New VSComboBox

        Formulaire_Get_Combos_Sort(p_Level, cboChamp, cboOrder)

        If cboChamp.Enabled Then

            'Déterminer si possible
            sField = _oCube.RowAxisLevel(p_Level).FieldName
            pCategorie = CType(_dt_CatRef.Rows.Find(sField), dtCubeCategorieRow)

            MenuItem_racine = CType(cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0655", "Trier %1 par...", New String() {_App_Cube.Get_Libelle_Categorie_Condense(sField)})), ToolStripMenuItem)

            MenuContextuel_Items_Trier(MenuItem_racine.DropDownItems, p_Level, cboChamp, cboOrder.SelectedIndex)

        End If

    End Sub
    ''' <summary>
    ''' Adds one filter entry for the row-header item at `p_Level`, using the same rule as the
    ''' double-click. If the category is filtered to a single value, a restore entry is offered;
    ''' otherwise an add-filter entry is offered. Its label is the item's `Key.Text`, or its
    ''' `Key.Code` when the text is empty.
    ''' </summary>
    Private Sub MenuContextuel_Open_Filtre_RowAxis(ByVal p_Level As Integer)
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim sFilteredField As String

        sCodeFiltrage = _RowHeaderClic.Items(p_Level).Key.Code
        sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(p_Level).FieldName, sCodeFiltrage)
        pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)

        If cms_Cube.Items.Count > 0 Then
            cms_Cube.Items.Add("-")
        End If

        ' When no category matches the filtering code, only the separator added above remains for
        ' this level.
        If (pCategorie IsNot Nothing) Then
            If (pCategorie.IsFiltered AndAlso pCategorie.FilterContainsOneValue) Then
                MenuContextuel_Items_Restaurer_1_Filtre(pCategorie.FieldName)
            Else
                sFilteredField = _RowHeaderClic.Items(p_Level).Key.Text
                If String.IsNullOrEmpty(sFilteredField) Then
                    sFilteredField = _RowHeaderClic.Items(p_Level).Key.Code
                End If

                MenuContextuel_Items_Ajout_1_Filtre_RowAxis( _
                       p_Level, _
                       pCategorie.FieldName, _
                       sFilteredField)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Column-axis counterpart of the row filter entry, reading `_ColumnHeaderClic` and
    ''' `ColumnAxisLevel`, with the same restore-or-add rule and text-or-code label.
    ''' </summary>
    Private Sub MenuContextuel_Open_Filtre_ColumnAxis(ByVal p_Level As Integer)
        Dim sCodeFiltrage As String
        Dim pCategorie As dtCubeCategorieRow
        Dim sFilteredField As String

        sCodeFiltrage = _ColumnHeaderClic.Items(p_Level).Key.Code
        sCodeFiltrage = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(p_Level).FieldName, sCodeFiltrage)
        pCategorie = CType(_dt_CatRef.Rows.Find(sCodeFiltrage), dtCubeCategorieRow)

        If cms_Cube.Items.Count > 0 Then
            cms_Cube.Items.Add("-")
        End If

        If (pCategorie IsNot Nothing) Then
            If (pCategorie.IsFiltered AndAlso pCategorie.FilterContainsOneValue) Then
                MenuContextuel_Items_Restaurer_1_Filtre(pCategorie.FieldName)
            Else
                sFilteredField = _ColumnHeaderClic.Items(p_Level).Key.Text
                If String.IsNullOrEmpty(sFilteredField) Then
                    sFilteredField = _ColumnHeaderClic.Items(p_Level).Key.Code
                End If

                MenuContextuel_Items_Ajout_1_Filtre_ColumnAxis( _
                        p_Level, _
                        pCategorie.FieldName, _
                        sFilteredField)

            End If
        End If
    End Sub

#End Region


End Class
