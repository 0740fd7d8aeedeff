Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing
Imports System.Xml
Imports ReflexClient.Common
Imports ReflexClient.Common.Cube
Imports ReflexClient.Common.dsCubeConfig
Imports ReflexClient.Common.dsCubeRef
Imports ReflexClient.Common.dsCubeSchema
Imports DotNet4.Utilities

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form


    'Module_Decomposition
#Region "Module_Decomposition"
    Public Sub Construction_Deplacer_DispoVersAxe(ByVal p_categorie As String, ByVal p_panel As CtlPanelCategorieCube)
        Dim tree_nodes() As TreeNode

        ' The panel's previous category is returned to the available table before the new one is
        ' removed. ImportRow fails on a duplicate primary key, and Rows.Find requires one, so that
        ' row must not already be present.
        If p_panel.FieldName.Length > 0 Then
            'Replacer l'ancienne catégorie dans l'arbre (si elle existait auparavent)
            _dt_CatDispo.ImportRow(_dt_CatRef.Rows.Find(p_panel.FieldName))
            tree_nodes = tvw_Disponible.Nodes.Find(p_panel.FieldName, True)
            If tree_nodes.Length > 0 Then
                tree_nodes(0).BackColor = Color.Empty
            End If

        End If

        'Retirer la nouvelle catégorie du dataTable des catégories disponibles
        _dt_CatDispo.Rows.Find(p_categorie).Delete()
        ' AcceptChanges commits the Delete, so the row leaves the table rather than staying in the
        ' Deleted state.
        _dt_CatDispo.AcceptChanges()

        'Ajouter la catégorie à l'axe en jouant la construction propre à l'axe
        Construction_Ajouter_Categorie_Axe(p_categorie, p_panel)

        ' The sum, highlight and score changes below are bracketed by freeze and unfreeze with the
        ' same token. The two calls must stay paired.
        Formulaire_Geler(eJetonGelFormulaire.Construction_Deplacer)

        'Une mesure coché regénère normalement le cube en tenant compte du level suivant si celui ci est renseigné
        'mais ici on coche un nouveau sum avant de remplir le suivant
        'On va donc preventivement le generer a 1 ou 2 Groupes à la cde
        Select Case p_panel.Name
            ' Dropping on level n checks the sum of level n-1. The sum of level n is checked as
            ' well when level n+1 is already filled. Level 0 has no level above, so only the
            ' second rule applies there.
            Case "pan_R0"
                'Si on glisse une nouvelle mesure à la cde,le groupe du Dessous deviendra Actif
                If _AxeRow.Cat(1).FieldName.Length > 0 Then _AxeRow.Cat(0).chk_Sum.Checked = True

            Case "pan_R1"
                _AxeRow.Cat(0).chk_Sum.Checked = True
                'Si on glisse une nouvelle mesure à la cde,le groupe du Dessous deviendra Actif
                If _AxeRow.Cat(2).FieldName.Length > 0 Then _AxeRow.Cat(1).chk_Sum.Checked = True

            Case "pan_R2"
                _AxeRow.Cat(1).chk_Sum.Checked = True

            Case "pan_C0"
                If _AxeCol.Cat(1).FieldName.Length > 0 Then _AxeCol.Cat(0).chk_Sum.Checked = True

            Case "pan_C1"
                _AxeCol.Cat(0).chk_Sum.Checked = True
                'Si on glisse une nouvelle mesure à la cde,le goupe du Dessous deviendra Actif
                If _AxeCol.Cat(2).FieldName.Length > 0 Then _AxeCol.Cat(1).chk_Sum.Checked = True

            Case "pan_C2"
                _AxeCol.Cat(1).chk_Sum.Checked = True
        End Select

        ' Highlight and score are inherited from the level above on the row axis only. Columns
        ' keep their own values.
        Select Case p_panel.Name
            Case "pan_R1"
                'Si la mesure est highlightée en amont, repercuter cette valeur sur les groupes en dessous 
                With _AxeRow
                    .Cat(1).chk_Highlight.Checked = .Cat(0).chk_Highlight.Checked
                    .Cat(1).chk_Score.Checked = .Cat(0).chk_Score.Checked
                End With
            Case "pan_R2"
                'Si la mesure est highlightée en amont, repercuter cette valeur sur les groupes en dessous 
                With _AxeRow
                    .Cat(2).chk_Highlight.Checked = .Cat(1).chk_Highlight.Checked
                    .Cat(2).chk_Score.Checked = .Cat(1).chk_Score.Checked
                End With
        End Select
        Formulaire_Degeler(eJetonGelFormulaire.Construction_Deplacer)


        'Reconstruction de tous les tri les au cas ou la categorie ajoutee impacte le tri
        'par exemple:
        ' 1er niveau=commercial et un trieur alpha
        ' On met une mesure en construction
        ' le trieur alpha de la ligne doit etre reconstruit pour en integrer la prise en compte de cette nouvelle mesure en second niveau
        Construction_Agencer_Pan_Construction()
        Formulaire_Demande_Recalcul()

    End Sub
    Public Sub Construction_Deplacer_AxeVersDispo(ByVal p_categorie As String, ByVal p_PanelName As String)
        'Supprimer la catégorie dans l'objet de categorie du control
        Construction_RAZ_Categorie_Axe(p_PanelName)

        'Ajouter la catégorie
        Dim tree_nodes() As TreeNode
        ' Same rule as in DispoVersAxe: the category must not already be in _dt_CatDispo, or
        ' ImportRow violates the primary key.
        _dt_CatDispo.ImportRow(_dt_CatRef.Rows.Find(p_categorie))
        tree_nodes = tvw_Disponible.Nodes.Find(p_categorie, True)

        If tree_nodes.Length > 0 Then
            tree_nodes(0).BackColor = Color.Empty
        End If

        Construction_Agencer_Pan_Construction()
        Formulaire_Demande_Recalcul()

    End Sub


    ''' <summary>
    ''' Swaps categories between two panels. p_categorie is the category the target held before the
    ''' drop. If it is non-empty, it goes back into the source panel, so the two panels trade
    ''' contents. The source panel is found from _DragObjectName, not from a parameter.
    ''' </summary>
    Public Sub Construction_Deplacer_AxeVersAxe(ByVal p_categorie_source As String, ByVal p_panel_cible As CtlPanelCategorieCube)
        Dim p_panel_source As CtlPanelCategorieCube = Nothing
        Dim p_categorie As String

        p_categorie = p_panel_cible.FieldName

        'Supprimer la catégorie dans l'objet de categorie du control
        p_panel_source = Construction_RAZ_Categorie_Axe(_DragObjectName)

        Dim _SortName_source As Integer
        Dim _SortOrder_source As Integer
        Dim _Barre_source As Boolean
        ' The sort-name index is only carried over within the same dimension. On a move between
        ' rows and columns it becomes -1, and Construction_Repositionner_cbo_Sort then leaves
        ' cbo_SortName untouched. Sort order and highlight are carried over in both cases.
        If p_panel_source.Dimension = p_panel_cible.Dimension Then
            _SortName_source = _DragDrop_SortName_Index
            _SortOrder_source = _DragDrop_SortOrder_Index
            _Barre_source = _DragDrop_Barre_Checked
        Else
            'Au cas ou l'on bascule d'un axe a un autre on ne va pas adopter le tri puisqu'il ne sera pas pertinent
            _SortName_source = -1
            _SortOrder_source = _DragDrop_SortOrder_Index
            _Barre_source = _DragDrop_Barre_Checked
        End If


        If p_categorie.Length > 0 Then
            'Appeler la procedure de construction propre à l'axe DE DESTINATION pour y deplacer la categoie source
            Construction_RAZ_Categorie_Axe(p_panel_cible.Name)
            Construction_Ajouter_Categorie_Axe(p_categorie, p_panel_source)
        End If


        'Appeler la procedure de construction propre à l'axe SOURCE pour y ajouter la categoie cible  
        Construction_Ajouter_Categorie_Axe(p_categorie_source, p_panel_cible)

        ' Arrangement reloads the row sort combos, so indexes are applied only after it has run.
        ' Otherwise the selections would be set on lists that are about to be replaced.
        Construction_Agencer_Pan_Construction()

        If p_categorie.Length > 0 Then
            ' At this point the _DragDrop_ fields still hold the values of the drag, and they are
            ' applied to the panel that received the swapped category. They are then overwritten
            ' with the captured values for the target.
            Construction_Repositionner_cbo_Sort(p_panel_source)
        End If

        'Replacer la categoie cible avec son tri d'origine
        _DragDrop_SortName_Index = _SortName_source
        _DragDrop_SortOrder_Index = _SortOrder_source
        _DragDrop_Barre_Checked = _Barre_source
        Construction_Repositionner_cbo_Sort(p_panel_cible)

        Formulaire_Demande_Recalcul()

    End Sub

    Private Sub Construction_Ajouter_Categorie_Axe(ByVal p_categorie As String, ByRef p_panel As CtlPanelCategorieCube)
        Dim tree_nodes() As TreeNode

        'Attaquer le controle dans l'axe qui se charge tout seul
        p_panel.FieldName = p_categorie
        p_panel.lbl_LongName.Text = _dt_CatRef.FindByFieldName(p_categorie).LongName


        'Colorier ou decolorier la catégorie si elle existe dans l'arbre à gauche
        tree_nodes = tvw_Disponible.Nodes.Find(p_categorie, True)
        If tree_nodes.Length > 0 Then
            Select Case p_panel.Name
                Case "pan_R0"
                    tree_nodes(0).BackColor = _oCube.RowLevel0.Style.BackColor
                Case "pan_R1"
                    tree_nodes(0).BackColor = _oCube.RowLevel1.Style.BackColor
                Case "pan_R2"
                    tree_nodes(0).BackColor = _oCube.RowLevel2.Style.BackColor
                Case "pan_C0"
                    tree_nodes(0).BackColor = _oCube.ColumnLevel0.Style.BackColor
                Case "pan_C1"
                    tree_nodes(0).BackColor = _oCube.ColumnLevel1.Style.BackColor
                Case "pan_C2"
                    tree_nodes(0).BackColor = _oCube.ColumnLevel2.Style.BackColor
            End Select
        End If

        ' Placing a category clears the decomposition flag of that panel. This only happens when
        ' the panel already has an entry in the dictionary.
        If _dic_Flag_Decomposition.ContainsKey(p_panel.Name) Then
            _dic_Flag_Decomposition(p_panel.Name) = False
        End If

    End Sub

    Private Sub Construction_Repositionner_cbo_Sort(ByVal p_panel As CtlPanelCategorieCube)
        ' The sort-name index is bounds-checked. The sort-order index is not, so it must be -1 or
        ' a valid index of cbo_SortOrder.
        If p_panel.CboSortNameVisible AndAlso _DragDrop_SortName_Index > -1 AndAlso _DragDrop_SortName_Index < p_panel.cbo_SortName.Items.Count Then p_panel.cbo_SortName.SelectedIndex = _DragDrop_SortName_Index
        p_panel.cbo_SortOrder.SelectedIndex = _DragDrop_SortOrder_Index
        p_panel.chk_Highlight.Checked = _DragDrop_Barre_Checked
    End Sub

    ''' <summary>
    ''' Builds the row sort labels from every combination of column-level values. Each label added
    ''' to list gets exactly one key appended to _RowSortValue, in the same order, so the two stay
    ''' index-aligned. _RowSortValue is appended to and never cleared here, so the caller resets it
    ''' first and calls this at most once per reload.
    ''' </summary>
    Private Function Construction_Charger_Liste_Tri() As String()

        Dim list As New ArrayList
        Dim libelle As String
        Dim liste_tri() As String
        Dim tb_Col0 As New List(Of String)
        Dim tb_Col1 As New List(Of String)
        Dim tb_Col2 As New List(Of String)
        Dim Col0 As String
        Dim Col1 As String
        Dim Col2 As String
        Dim nb_level_Col As Integer = _AxeCol.Get_NbLevels()
        Dim flag_Cum_Col As Boolean = False

        ' Totals are added to the level-1 values only when level 0 is a field whose name starts
        ' with "Date-Y", level 1 is filled, and level 0 has its sum checked.
        If _AxeCol.Cat(0).FieldName.StartsWith("Date-Y") AndAlso _AxeCol.Cat(1).IsFilled AndAlso _AxeCol.Cat(0).chk_Sum.Checked Then
            flag_Cum_Col = True
        End If

        'Cas du premier niveau rempli uniquement
        If nb_level_Col = 1 Then
            'On force la map du second column a vide pour calquer tous les calculs existants avec l'existant Level 1 uniquement 
            'On force la map du column pour calquer tous les calculs existants
            tb_Col0.Add("")
            tb_Col1.Add("")
            ' Keys are right-aligned. With one column level the values sit in the third slot.
            ' Example: column values A and B give keys {"","","A"} and {"","","B"}.
            tb_Col2 = _AxeCol.Cat(0).Get_SortValues

        ElseIf nb_level_Col = 2 Then
            '3eme alternative au cas ou il n'existerait pas de tri premier niveau
            tb_Col0.Add("")
            If _AxeCol.Cat(0).IsMeasureField Then
                tb_Col1.Add("")
            Else
                tb_Col1 = _AxeCol.Cat(0).Get_SortValues
            End If
            'Si la valeur du premier level est nulle alors prendre le second (meme cas que precedement syndrome default en pie tu possibles insolubles)
            If tb_Col1(0).Length > 0 Then
                tb_Col2 = _AxeCol.Cat(1).Get_SortValues
                If flag_Cum_Col Then Call Cube_Get_SortValues_Total(tb_Col2)
                'Pour info cas ou il existe un sort avec cette valeur mais ou l'indicateur n'est pas renseignée
                'On cherche donc à l'identifier pour ne pas avoir une ligne d'info sans information alors que d'autres lignes par contre sont remplies
                'Lorsqu'il n'y a pas de valeur l'arraylist n'est pas vide mais sa premiere valeur est à ""
                'Pourquoi un indicateur pas renseigné? Bah on pense que sort = Activite1 n'existe pas alors que la cat2 a encore d'autre sort disponibles  
                If tb_Col2(0).Length = 0 Then
                    tb_Col1.Clear()
                    tb_Col1.Add(String.Empty)
                End If

            Else
                'En ce cas il faut forcer le 2eme niveau a kk chose puisque c'est lui qui declenche la ligne 
                tb_Col2.Add("")
            End If

        Else
            'Cas de 3 niveaux remplis
            tb_Col0 = _AxeCol.Cat(0).Get_SortValues
            'Si la valeur du premier level est nulle alors prendre le second (meme cas que precedement syndrome default en pie tu possibles insolubles)
            If tb_Col0(0).Length > 0 Then
                If _AxeCol.Cat(1).IsMeasureField Then
                    tb_Col1.Add("")
                Else
                    tb_Col1 = _AxeCol.Cat(1).Get_SortValues
                End If
                'Si la valeur du second level est nulle alors prendre le troisieme (meme cas que precedement syndrome default en pie tu possibles insolubles)
                If tb_Col1(0).Length = 0 Then
                    tb_Col0.Clear()
                    tb_Col0.Add("")
                    tb_Col2.Add("")
                Else

                    If _AxeCol.Cat(2).IsMeasureField Then
                        tb_Col2.Add("")
                    Else
                        tb_Col2 = _AxeCol.Cat(2).Get_SortValues
                    End If

                    If tb_Col2(0).Length = 0 Then
                        tb_Col0.Clear()
                        tb_Col1.Clear()
                        tb_Col0.Add("")
                        tb_Col1.Add("")
                    End If
                End If

            Else
                'En ce cas il faut forcer le 2eme et 3eme niveaux a kk chose puisque c'est lui qui declenche la ligne 
                tb_Col1.Add("")
                tb_Col2.Add("")

            End If
        End If

        For i0 As Integer = 0 To tb_Col0.Count - 1
            Col0 = tb_Col0.Item(i0)
            For i1 As Integer = 0 To tb_Col1.Count - 1
                Col1 = tb_Col1.Item(i1)
                For i2 As Integer = 0 To tb_Col2.Count - 1
                    Col2 = tb_Col2.Item(i2)
                    'Génération du libelle 
                    libelle = _WinCube.Get_libelle_Combo_Tri(Col0, Col1, Col2)
                    ' Combinations whose label is empty are dropped and get no key. This keeps
                    ' list and _RowSortValue aligned.
                    If libelle.Length > 0 Then
                        list.Add(libelle)
                        _RowSortValue.Add(New String() {Col0, Col1, Col2})
                    End If
                Next
            Next
        Next


        'Nouveau Total general entete par clé c'est indispensable
        If _AxeCol.Chk_Sum_Report.Checked Then
            Dim _NewKey() As String
            Dim _OneMeasureDataRow As dsCubeConfig.dtCubeMesureSelectRow = Nothing
            Dim lignes() As DataRow
            Dim _Libelle_Mesure As String
            Dim _Sort_Value_Measure As String

            If _AxeCol.Cat(1).FieldName.Length = 0 Then
                list.Add(_AxeCol.Chk_Sum_Report.Text)
                _NewKey = {"", "", "REPORT-SUM"}
                _RowSortValue.Add(_NewKey)
            Else
                If _AxeCol.Cat(2).FieldName.Length = 0 Then
                    If _AxeCol.Cat(1).FieldName = "measure" Then

                        'Le premier level est une mesure -> Mettre autant de sous total en fonction des mesures affichées en second level (qui sont des sums)
                        lignes = _dt_MesureSelect.Select("", _dt_MesureSelect.PositionColumn.ColumnName)
                        ' One total is added per selected measure, in position order. Measures
                        ' that use cumulative calculation get no total entry.
                        For _i As Integer = 0 To lignes.Length - 1
                            _OneMeasureDataRow = CType(lignes(_i), dsCubeConfig.dtCubeMesureSelectRow)
                            If _dt_MesureRef.IsUsingCumCalc(_OneMeasureDataRow) = False Then
                                _Libelle_Mesure = _AxeCol.Chk_Sum_Report.Text & " " & _dt_MesureRef.GetCondensedMeasureName(_OneMeasureDataRow)
                                list.Add(_Libelle_Mesure)
                                _Sort_Value_Measure = Cube_Parametrer_Code_Total_Mesure(_OneMeasureDataRow.CubeName)
                                _NewKey = {"", _Sort_Value_Measure, "*"}
                                _RowSortValue.Add(_NewKey)
                            End If
                        Next
                    Else
                        'Level 1 est une task modulaire, level2 est vide -> même comportement qu'un sum report classique
                        list.Add(_AxeCol.Chk_Sum_Report.Text)
                        _NewKey = {"", "REPORT-SUM", "*"}
                        _RowSortValue.Add(_NewKey)
                    End If

                Else

                    If _AxeCol.Cat(2).FieldName = "measure" Then

                        'Le level 2 est une mesure 
                        lignes = _dt_MesureSelect.Select("", _dt_MesureSelect.PositionColumn.ColumnName)
                        For _i As Integer = 0 To lignes.Length - 1
                            _OneMeasureDataRow = CType(lignes(_i), dsCubeConfig.dtCubeMesureSelectRow)
                            If _dt_MesureRef.IsUsingCumCalc(_OneMeasureDataRow) = False Then
                                _Libelle_Mesure = _AxeCol.Chk_Sum_Report.Text & " " & _dt_MesureRef.GetCondensedMeasureName(_OneMeasureDataRow)
                                list.Add(_Libelle_Mesure)
                                _Sort_Value_Measure = Cube_Parametrer_Code_Total_Mesure(_OneMeasureDataRow.CubeName)
                                _NewKey = {_Sort_Value_Measure, "*", "*"}
                                _RowSortValue.Add(_NewKey)
                            End If
                        Next

                    Else

                        'Cas ni level 1 ni level 2 ne sont des mesures
                        If (_AxeCol.Cat(0).FieldName <> "measure") AndAlso (_AxeCol.Cat(1).FieldName <> "measure") Then
                            'Cas de base où une seule key sum ("*","*","*")
                            list.Add(_AxeCol.Chk_Sum_Report.Text)
                            _NewKey = {"REPORT-SUM", "*", "*"}
                            _RowSortValue.Add(_NewKey)
                        End If

                    End If

                End If

            End If

        End If


        ' With an empty list this creates a zero-length array, since New String(-1) {} has no
        ' elements.
        liste_tri = New String(list.Count - 1) {}
        For i As Integer = 0 To list.Count - 1
            liste_tri(i) = CStr(list.Item(i))
        Next

        Return liste_tri

    End Function

    ''' <summary>
    ''' Joins the long names of filled, non-measure levels with ", ". Example: levels A, measure, B
    ''' give "A, B".
    ''' </summary>
    Private Function Construction_Get_libelle_Axe(ByVal p_tab_pan() As CtlPanelCategorieCube) As String

        Dim indice As Integer
        Dim libelle As String = ""

        For indice = 0 To p_tab_pan.GetUpperBound(0)
            If p_tab_pan(indice).lbl_LongName.Text.Length > 0 AndAlso p_tab_pan(indice).FieldName <> "measure" Then
                If libelle.Length > 0 Then libelle &= ", "
                libelle &= p_tab_pan(indice).lbl_LongName.Text
            End If
        Next

        Return libelle
    End Function

    Private Sub Construction_Charger_Combobox_Tri_Ligne()

        'Renseignement des valeurs du combo de tri
        Dim flag_Liste_Deja_Chargee As Boolean = False
        Dim liste_tri() As String = New String() {}

        'String(Col0, Col1, Col2)
        _RowSortValue = New ArrayList : _RowSortValue.Add(New String() {"", "", ""})

        'Besoin également de charger les axes précédents
        'Exemple: CAT = Vendeur Client ListCde avec Qte de Cde: Le sort de Client ListCde doit être chargé sur Vendeur et Client car il se mesure par rapport aux qtes totales de client

        If _AxeRow.Cat(0).FieldName.Length > 0 AndAlso _AxeRow.Cat(0).FieldName.ToString <> "measure" AndAlso (_AxeRow.Cat(1).FieldName.Length = 0 Or _AxeRow.Cat(0).chk_Sum.Checked) Then
            ' The same list is reused for all three row levels. flag_Liste_Deja_Chargee keeps
            ' Construction_Charger_Liste_Tri from running twice, because a second run would append
            ' every key to _RowSortValue again.
            liste_tri = Construction_Charger_Liste_Tri()
            flag_Liste_Deja_Chargee = True
            _AxeRow.Cat(0).Charger_Combo_Tri(liste_tri)
        Else
            ' Level 0 gets a list only if it is filled, is not a measure, and either has nothing
            ' below it or has its sum checked. Otherwise its combo is loaded with Nothing.
            _AxeRow.Cat(0).Charger_Combo_Tri(Nothing)
        End If

        If _AxeRow.Cat(1).FieldName.Length > 0 AndAlso _AxeRow.Cat(1).FieldName <> "measure" AndAlso (_AxeRow.Cat(2).FieldName.Length = 0 Or _AxeRow.Cat(1).chk_Sum.Checked) Then
            'Cas du sort de Col 2 qui a besoin du sort de Col 1 et donc du report de calcul
            'le report n'est pas genere alors que le tri est déclenché automatiquement par l'activation du sum. Il faut le declencher 
            'mais en le declenchant ca reconstruit le tri pour REcuperer le sum report
            'Ca ca fonctionne avec le 2eme assignement. Se protéger d'une redondance qui ne sert à rien si le tri de l'axe 0 ne s'est pas automatiquement declenche
            'Mais comment savoir si il va se declencher ou non?
            'trop compliqué.. Si pas declencher alors seul au cas ou on a un calcul avec la valeur du total et que le sort est vide, le sort reconstruit semera un probleme dans le reporting mais la reconstruction du tri implique le fait que le tri aurait pu se declencher automatiquement
            If flag_Liste_Deja_Chargee = False Then
                liste_tri = Construction_Charger_Liste_Tri()
                flag_Liste_Deja_Chargee = True
            End If
            _AxeRow.Cat(1).Charger_Combo_Tri(liste_tri)
        Else
            _AxeRow.Cat(1).Charger_Combo_Tri(Nothing)
        End If

        'Piloter le sort de level2 si vide
        If _AxeRow.Cat(2).FieldName.Length > 0 AndAlso _AxeRow.Cat(2).FieldName <> "measure" Then
            If flag_Liste_Deja_Chargee = False Then
                liste_tri = Construction_Charger_Liste_Tri()
                flag_Liste_Deja_Chargee = True
            End If
            _AxeRow.Cat(2).Charger_Combo_Tri(liste_tri)
        Else
            _AxeRow.Cat(2).Charger_Combo_Tri(Nothing)
        End If


    End Sub

    Private Sub Construction_Charger_Treeview_Categories(ByVal p_ColNodes As TreeNodeCollection, ByVal p_GroupName As String)
        Dim un_Groupe As dtCubeGroupeRow
        Dim une_Categorie As dtCubeCategorieRow
        Dim tree_node As TreeNode
        Dim rows_Groupes() As dtCubeGroupeRow
        Dim rows_Categories() As dtCubeCategorieRow

        'La clause de reperage des categories egrandit le treeview par rapport aux categories de meme champ (but strategique) dans differents groupes 
        rows_Groupes = CType(_dt_CatGroupe.Select("isnull(parentname,'')='" & p_GroupName & "'", "position"), dtCubeGroupeRow())
        rows_Categories = CType(_dt_CatRef.Select("isnull(groupname,'')='" & p_GroupName & "'", "position"), dtCubeCategorieRow())
        For Each un_Groupe In rows_Groupes
            tree_node = p_ColNodes.Add(un_Groupe.GroupName, _
                                       un_Groupe.LongName)
            tree_node.Tag = "groupe"
            Construction_Charger_Treeview_Categories(tree_node.Nodes, un_Groupe.GroupName)
            ' Groups whose subtree ends up empty are removed, after their children are loaded.
            If tree_node.Nodes.Count = 0 Then
                p_ColNodes.Remove(tree_node)
            End If
        Next

        'Affichage des catégories du groupe (qui dépend des droits)
        If p_GroupName = "special" Then
            For Each une_Categorie In rows_Categories
                tree_node = tvw_Disponible.Nodes.Add(une_Categorie.FieldName, une_Categorie.LongName)
                tree_node.Tag = ""
            Next
        Else
            For Each une_Categorie In rows_Categories
                tree_node = p_ColNodes.Add(une_Categorie.FieldName, une_Categorie.LongName)
                tree_node.Tag = ""
            Next
        End If


    End Sub

    Private Sub Construction_Deplier_Treeview_Categories()
        tvw_Disponible.CollapseAll()

        Construction_Deplier_Treeview_Categories_Axe(_AxeCol)
        Construction_Deplier_Treeview_Categories_Axe(_AxeRow)

    End Sub

    Private Sub Construction_Deplier_Treeview_Categories_Axe(ByVal p_PanelAxe As CtlPanelAxeCube)
        Dim a_expand() As TreeNode
        Dim i_Level As Integer

        For i_Level = 0 To 2
            If p_PanelAxe.Cat(i_Level).IsFilled AndAlso p_PanelAxe.Cat(i_Level).IsDateField = False Then
                a_expand = tvw_Disponible.Nodes.Find(p_PanelAxe.Cat(i_Level).FieldName, True)
                If a_expand.Length > 0 AndAlso a_expand(0).Parent IsNot Nothing Then a_expand(0).Parent.Expand()
            End If
        Next
    End Sub

    Public Sub Construction_MAJ_Groupe_Dates_tvw_Categories()
        Dim tree_nodes() As TreeNode

        tree_nodes = tvw_Disponible.Nodes.Find("date_cube", True)
        If tree_nodes.Length > 0 Then tree_nodes(0).Text = _oLocal.GetText(Asy.IdRes, "_#1836", "Dates") & " (" & _App_Cube.Get_Libelle_Categorie_Condense(_WinCube.Doc.ConfigTableau.AxeTemporelName) & ")"

    End Sub

    Private Sub Construction_MAJ_Annees_tvw_Categories(ByVal p_ColNodes As TreeNodeCollection)
        For Each tree_node As TreeNode In p_ColNodes
            ' Relabels every node keyed with the "Date-" prefix, at any depth.
            If tree_node.Name.StartsWith("Date-") Then
                tree_node.Text = _App_Cube.Get_Libelle_Categorie_Condense(tree_node.Name)
            End If
            Construction_MAJ_Annees_tvw_Categories(tree_node.Nodes)
        Next
    End Sub

    Public Sub Construction_Agencer_Pan_Construction()
        'Si il est geré au niveau de l'aixe le niveau inferieur au cas ou il soit modifié meme vide aucated d'un second appel imprévu dans la procedure externe
        'On peut fair slotter le flag d'execution donc on fait ressortir toute la partie commune dans le module d'execution
        'Cad que l'on test si on est déja en modif pour la mesure dans ce cas un retour direct

        If _flag_Agencement_pan_Construction_en_cours Then Exit Sub
        _flag_Agencement_pan_Construction_en_cours = True
        'verif modif colonne
        Construction_Agencer_Pan_Construction_Colonnes()
        'verif modif ligne
        Construction_Agencer_Pan_Construction_Lignes()


        _flag_Agencement_pan_Construction_en_cours = False
    End Sub

    Public Sub Construction_Agencer_Pan_Construction_Colonnes()

        Dim i As Integer

        'Faire agencer les axes au niveau UI
        _AxeCol.Agencer()
        'Activer le sum seulement si un cat suivant est rempli ET pas de mesure en dessous
        For i = 0 To 1
            ' A level's sum is offered only when that level and the next are filled and the next
            ' is not a measure.
            _AxeCol.Cat(i).Activate_Sum(_AxeCol.Cat(i).IsFilled AndAlso _AxeCol.Cat(i + 1).IsFilled AndAlso _AxeCol.Cat(i + 1).IsMeasureField = False) 'Optim: On n'afiche pas les sums qui ne se totalisent pas (ex placement d'une mesure en tant que Level 2 d'une Categorie AvecCalc

        Next

        If _AxeCol.Cat(0).FieldName = "measure" Then
            'INTER RULE - Si une mesure en premier niveau c'trait pour rien et donc on se protege d'un mal fonctionnement
            'Traiter le report sum comme un sum et cacher le total global 
            _AxeCol.Activate_Sum_Report(False, False)
        Else
            _AxeCol.Activate_Sum_Report(True, Mesure_Existe_Mesure_Non_Pourcentage)
        End If

    End Sub

    Public Sub Construction_Agencer_Pan_Construction_Lignes()

        'Initialisation du message d'erreur à l'utilisateur

        _Msg_Sum_R0_NOT_Visible = ""
        _Msg_Sum_R1_NOT_Visible = ""
        _Msg_Sum_R_Report_NOT_Visible = ""

        'Faire agencer les axes au niveau UI
        _AxeRow.Agencer()

        'verif modif ligne

        'Brider les autres group sum lorsqu'une mesure est placer en dessous d'un sum
        'Le msg sera n'existera que pour le group precedent, ex Si on place une mesure directem au niveau 2, seul le msg niveau 1 sera affiche car l'equivalent niveau 2 n'est pas place

        If _AxeRow.Cat(0).FieldName = "measure" Then
            'INTER RULE - Si une mesure est placee en premier Row c'est incorrect donc on pas à se preocuper de la gestion des sum
            'Permet de se premunir de toute bidouillerie de zones dans le layout xml
            _AxeRow.Cat(0).Activate_Sum(False)
            _AxeRow.Cat(1).Activate_Sum(False)
            _Msg_Sum_R0_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "1")
            _Msg_Sum_R1_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "1")
        ElseIf _AxeRow.Cat(1).FieldName = "measure" Then
            'INTER RULE - Si une mesure est placee en deuxieme Row c'est incorrect donc on pas à se preocuper de la gestion des sum
            'Permet de se premunir de toute bidouillerie de zones dans le layout xml
            _AxeRow.Cat(0).Activate_Sum(False)
            _AxeRow.Cat(1).Activate_Sum(False)
            _Msg_Sum_R0_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "2")
            _Msg_Sum_R1_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "2")
        ElseIf _AxeRow.Cat(2).FieldName = "measure" Then
            'Traiter le premier et le second niveau comme d'habitude
            _AxeRow.Cat(0).Activate_Sum(_AxeRow.Cat(0).IsFilled AndAlso _AxeRow.Cat(1).IsFilled)
            'INTER RULE - Si une mesure est placee en Niveau3 de Row c'est incorrect donc on pas à se preocuper de la gestion des sum
            'Permet de se premunir de toute bidouillerie de zones dans le layout xml
            _AxeRow.Cat(1).Activate_Sum(False)
            _Msg_Sum_R1_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "3")

        Else
            _AxeRow.Cat(0).Activate_Sum(_AxeRow.Cat(0).IsFilled AndAlso _AxeRow.Cat(1).IsFilled)
            _AxeRow.Cat(1).Activate_Sum(_AxeRow.Cat(1).IsFilled AndAlso _AxeRow.Cat(2).IsFilled)

        End If

        'Monter le total general si il n'y a qu'un ou un seul niveau de rempli seulement
        'Redescendre le total general si il y entre 1 ou deux niveaux de remplis en fonction de la taille des premiers champs restant en sous total
        If _AxeRow.Cat(0).FieldName = "measure" Then
            'Le check sum toujours cache en mode Jointure
            'ValiderModalite cache deja le sum report qui donc a deja ete cache car on passe en mesure cumulative
            'Double verif ne nuit pas..
            _AxeRow.Activate_Sum_Report(False, False)
            _Msg_Sum_R_Report_NOT_Visible = _oLocal.GetText(Asy.IdRes, "_#0593", "Les mesures ne doivent pas être placées en ligne au niveau %1.", "1")
        Else
            ' Unlike the column axis, the row report sum is always activated with False as its
            ' second argument.
            _AxeRow.Activate_Sum_Report(True, False)
        End If

        Construction_Agencer_Check_Score_Repartition()

        'Charger la combo de tri lignes
        Construction_Charger_Combobox_Tri_Ligne()

    End Sub

    Public Sub Construction_Agencer_Check_Score_Repartition()
        Dim option_Detail_Score_Total As Boolean = False
        Dim option_Detail_Score_Sommant_Col1 As Boolean = False
        Dim option_Detail_Score_Sommant_Col2 As Boolean = False
        Dim option_Detail_Score_Report As Boolean = False

        Dim option_Detail_Surbrillance_Col0 As Boolean = False
        Dim option_Detail_Surbrillance_Col1 As Boolean = False
        Dim option_Detail_Surbrillance_Col2 As Boolean = False

        'Decompte 1 : Décision d'affichage des options score
        If Cube_Existe_Categorie_Date_Score() AndAlso _AxeRow.Cat(0).lbl_LongName.Text.Length > 0 Then
            If _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 Then
                option_Detail_Score_Total = True
                'Afficher le situé sur le premier et deuxième
                option_Detail_Score_Sommant_Col1 = False : option_Detail_Score_Sommant_Col2 = False
            ElseIf _AxeRow.Cat(2).lbl_LongName.Text.Length = 0 Then
                option_Detail_Score_Total = _AxeRow.Cat(0).chk_Sum.Checked
                'Afficher le situé sur le second niveau
                option_Detail_Score_Sommant_Col1 = True : option_Detail_Score_Sommant_Col2 = False
            Else
                option_Detail_Score_Total = _AxeRow.Cat(0).chk_Sum.Checked
                option_Detail_Score_Sommant_Col1 = _AxeRow.Cat(1).chk_Sum.Checked
                'Afficher le situé sur le troisieme niveau
                option_Detail_Score_Sommant_Col2 = True
            End If

            'Afficher le report situé sur le troisieme niveau
            option_Detail_Score_Report = _AxeRow.Chk_Sum_Report.Checked
        End If

        'Décompte 1 : Décision d'affichage des options highlight
        If _AxeRow.Cat(0).lbl_LongName.Text.Length > 0 Then
            If _AxeRow.Cat(1).lbl_LongName.Text.Length = 0 Then
                option_Detail_Surbrillance_Col0 = True
                'Afficher le situé sur le premier et deuxième
                option_Detail_Surbrillance_Col1 = False : option_Detail_Surbrillance_Col2 = False
            ElseIf _AxeRow.Cat(2).lbl_LongName.Text.Length = 0 Then
                option_Detail_Surbrillance_Col0 = _AxeRow.Cat(0).chk_Sum.Checked
                'Afficher le situé sur le second niveau
                option_Detail_Surbrillance_Col1 = True : option_Detail_Surbrillance_Col2 = False
            Else
                option_Detail_Surbrillance_Col0 = _AxeRow.Cat(0).chk_Sum.Checked
                option_Detail_Surbrillance_Col1 = _AxeRow.Cat(1).chk_Sum.Checked
                'Afficher le situé sur le troisieme niveau
                option_Detail_Surbrillance_Col2 = True
            End If

        End If

        'Decompte 2 : Raffraichissement de l'interface
        _AxeRow.Cat(0).Activate_Score(option_Detail_Score_Total)
        _AxeRow.Cat(1).Activate_Score(option_Detail_Score_Sommant_Col1)
        _AxeRow.Cat(2).Activate_Score(option_Detail_Score_Sommant_Col2)

        _AxeRow.Cat(0).Activate_HighLight(option_Detail_Surbrillance_Col0)
        _AxeRow.Cat(1).Activate_HighLight(option_Detail_Surbrillance_Col1)
        _AxeRow.Cat(2).Activate_HighLight(option_Detail_Surbrillance_Col2)

        _AxeRow.Activate_Score_Report(option_Detail_Score_Report)

        'Afficher la repartition report seulement si le reporting est possible
        'Ne peut etre affiche que si seuelement le niveau 0 ou 0 et 1 est une categorie
        'Et Recalculer n'est pas directmement impacté puisette fct view et display permet de le réaliser au moment de l'execution
        'Si on le réalise dès la maj de l'interface.. au moment de valider la state machine du sum report, on se retrouve avec des fausses maj d'affichage

        If _AxeCol.ChkSumReportVisible AndAlso _AxeCol.Cat(1).FieldName <> "measure" AndAlso _AxeCol.Cat(2).FieldName <> "measure" Then
            _AxeCol.Activate_Repartition_Report(True)
        Else
            _AxeCol.Activate_Repartition_Report(False)
        End If


    End Sub

#End Region

#Region "Module_Construction_Filtres"

    Public Sub Construction_Agencer_Filtres()

        'Affichage du bloc des commerciaux  en fonction du layout
        If _App_Cube.Config_FiltreCommerciaux OrElse _App_Cube.Config_FiltreAcheteurs Then
            grp_FiltreRestriction.Visible = True
        Else
            grp_FiltreRestriction.Visible = False
            ' Hiding the restriction group moves the three groups below it up by its height. Each
            ' call moves them again, so this runs once per layout.
            grp_Filtres.Top -= grp_FiltreRestriction.Height
            grp_Opport.Top -= grp_FiltreRestriction.Height
            grp_Opport_Probabilite.Top -= grp_FiltreRestriction.Height
        End If

        'Affichage messages par défaut
        If _App_Cube.Filtre_Commerciaux_ou_Acheteurs.Length = 0 Then
            txt_FiltreCommerciauxAcheteurs.BoxText = "<" & _oLocal.GetText(Asy.IdRes, "_#0515", "Tous") & ">"
        Else
            txt_FiltreCommerciauxAcheteurs.BoxText = _App_Cube.Filtre_Commerciaux_ou_Acheteurs
        End If

        'Decompte 1: Décision d'affichage des boutons  en fonction du layout
        '------------------------------------------------------------------- 
        If _WinCube.ModeConsultation Then
            grp_Commande.Visible = False
            grp_Devis.Visible = False
            grp_PrixRevient.Visible = False
            grp_Affretement.Visible = False
            grp_Opport.Visible = False
            grp_Opport_Probabilite.Visible = False
        Else
            grp_Commande.Visible = _App_Cube.Config_FiltreCommandes
            grp_Devis.Visible = _App_Cube.Config_FiltreDevis
            grp_PrixRevient.Visible = _App_Cube.Config_FiltrePrixRevient
            grp_Affretement.Visible = _App_Cube.Config_FiltreAffretement
            grp_Opport.Visible = _App_Cube.Config_FiltreOpport
            ' The probability group shares the opportunity configuration flag with grp_Opport.
            grp_Opport_Probabilite.Visible = _App_Cube.Config_FiltreOpport

            'Creation d'un filtre opportunite
            If _App_Cube.Config_FiltrePrixRevient Then
                btn_FiltreAvance.Top = grp_PrixRevient.Bottom + 10
            ElseIf _App_Cube.Config_FiltreCommandes Then
                btn_FiltreAvance.Top = grp_Commande.Bottom + 10
            ElseIf _App_Cube.Config_FiltreDevis Then
                btn_FiltreAvance.Top = grp_Devis.Bottom + 10
            ElseIf _App_Cube.Config_FiltreAffretement Then
                btn_FiltreAvance.Top = grp_Affretement.Bottom + 10
            ElseIf _App_Cube.Config_FiltreOpport Then
                btn_FiltreAvance.Top = grp_Opport_Probabilite.Bottom + 10
            Else
                btn_FiltreAvance.Top = grp_Filtres.Bottom + 10
            End If
        End If


    End Sub

#End Region

End Class
