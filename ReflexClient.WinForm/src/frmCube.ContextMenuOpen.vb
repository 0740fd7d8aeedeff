' Builds the add-level, decomposition, remove-level, remove-decomposition, filter-cancel and
' title-display entries of the cube's context menu cms_Cube, and handles the display choice. Each
' Open_ method maps the clicked axis level and the axis's current NbLevels to panel names such as
' pan_R1 or pan_C2 and to the categories involved. It then hands them to the Items_ builders,
' which add the entries themselves. Candidate categories come from the zoom view _dv_Zoom and from
' the grouped catalogue in _dt_CatGroupe and _dt_CatRef, and each is kept only if it is a key of
' _dt_CatDispo and passes MenuContextuel_Open_Controler_Compatibilite. That check writes a
' projected layout into the FieldName_NEXT slots of _AxeRow and _AxeCol before calling
' Coherence_Compatibilite_Categories, so those slots and the RowFilter of _dv_Zoom are shared
' state that each call overwrites.
Imports CalreVo.Controls
Imports CalreVo.DBTkCtl

Imports ReflexCube
Imports ReflexClient.Common
Imports System.ComponentModel
Imports ClosedXML

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Menu Contextuel"

#Region "Top Menu Contextuel - Open"


#Region "Top Menu Contextuel  - Open - Ajout d'un niveau d'un axe"

    ''' <summary>
    ''' Offers new row levels only when the click is on level 2 or deeper. The target panel depends
    ''' on how many levels the row axis holds: 1 gives pan_R1 and 2 gives pan_R2. Any other count
    ''' returns without touching the menu.
    ''' </summary>
    Private Sub MenuContextuel_Open_Ajout_Niveau_RowAxis( _
    ByVal p_Level As Integer)
        Dim l_CategorieNiv2 As String = ""
        Dim l_PanelName As String = ""

        ' Clicks on level 0 or 1 fall through and add nothing.
        If p_Level >= 2 Then
            If _oCube.RowAxis.NbLevels = 1 Then         ' seul le niveau 1 est en place
                l_PanelName = "pan_R1"
            ElseIf _oCube.RowAxis.NbLevels = 2 Then     ' NbLevels=2, seul le niveau 2 est en place
                l_PanelName = "pan_R2"
            Else
                Exit Sub
            End If

            ' Whichever panel was chosen, the parent category is always read from index 2 of
            ' RowAxisLevel. For example, with NbLevels = 2 a click on level 2 offers children of
            ' that level's field for pan_R2.
            l_CategorieNiv2 = _oCube.RowAxisLevel(2).FieldName
            MenuContextuel_Open_Ajout_Niveaux( _
                l_PanelName, l_CategorieNiv2)
        End If
    End Sub

    ''' <summary>
    ''' Column counterpart of the row method above, with the same level and NbLevels rules,
    ''' targeting pan_C1 or pan_C2.
    ''' </summary>
    Private Sub MenuContextuel_Open_Ajout_Niveau_ColumnAxis( _
    ByVal p_Level As Integer)
        Dim l_CategorieNiv2 As String = ""
        Dim l_PanelName As String = ""

        If p_Level >= 2 Then
            If _oCube.ColumnAxis.NbLevels = 1 Then       ' seul le niveau 1 est en place
                l_PanelName = "pan_C1"
            ElseIf _oCube.ColumnAxis.NbLevels = 2 Then   ' NbLevels= 2, seul le niveau 2 est en place
                l_PanelName = "pan_C2"
            Else
                Exit Sub
            End If

            ' As on the row axis, the parent category is taken from index 2 whatever panel was
            ' chosen.
            l_CategorieNiv2 = _oCube.ColumnAxisLevel(2).FieldName
            MenuContextuel_Open_Ajout_Niveaux( _
                l_PanelName, l_CategorieNiv2)
        End If
    End Sub

    ''' <summary>
    ''' Appends up to three direct zoom children of p_categorie as one-click entries, then an
    ''' "Ajouter le niveau..." submenu. The submenu holds every zoomable category, arranged by
    ''' catalogue group. Both parts keep only categories present in _dt_CatDispo that pass the
    ''' compatibility check for p_PanelName.
    ''' </summary>
    Private Sub MenuContextuel_Open_Ajout_Niveaux( _
      ByVal p_PanelName As String, _
      ByVal p_categorie As String)
        Dim l_dr As dsCubeConfig.dtCubeZoomRow
        Dim l_Item As ToolStripMenuItem
        ' Starting at -1 makes the counter reach 2 on the third added child: the first add gives
        ' 0, the second 1 and the third 2, which ends the loop.
        Dim l_NbItemsAjout As Integer = -1

        ' A separator is added only when earlier Open_ calls already put entries in the menu, so a
        ' menu built from here alone does not start with one.
        If cms_Cube.Items.Count > 0 Then        ' Témoin de non présence du ContextMenuStrip de l'axe
            cms_Cube.Items.Add("-")
        End If

        ' This replaces the RowFilter of the shared _dv_Zoom view, so the view stays filtered on
        ' this parent until another method sets it again.
        _dv_Zoom.RowFilter = "CatParent = '" & p_categorie & "'"
        For Each l_drv As DataRowView In _dv_Zoom
            l_dr = DirectCast(l_drv.Row, dsCubeConfig.dtCubeZoomRow)

            ' Rows.Contains searches the primary key of _dt_CatDispo, so the child's name must be
            ' a key there to be offered.
            If _dt_CatDispo.Rows.Contains(l_dr.CatEnfant) Then
                ' on ajoute le niveau uniquement s'il n'est pas déjà en place
                If MenuContextuel_Open_Controler_Compatibilite(p_PanelName, l_dr.CatEnfant) Then
                    MenuContextuel_Items_Ajout_1_Niveau( _
                        p_PanelName, p_categorie, l_dr.CatEnfant)

                    l_NbItemsAjout += 1
                    If l_NbItemsAjout = 2 Then Exit For     ' les 3 enfants sont déja ajouter que dans le menu, le badge
                End If
            End If
        Next

        ' on affiche d'autre catégorie possible via le badge 
        l_Item = DirectCast(cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0656", "Ajouter le niveau..."), Nothing), ToolStripMenuItem)
        ' An empty group name starts the walk at the root, meaning groups whose parentname is null
        ' or empty.
        MenuContextuel_Open_Ajout_Niveaux_Categories(p_PanelName, p_categorie, l_Item.DropDownItems, "")
    End Sub

    ''' <summary>
    ''' Walks the catalogue tree from p_GroupName down. Child groups come first, sorted by position,
    ''' and each becomes a "LongName..." folder that is filled recursively. The categories of the
    ''' current group follow, also sorted by position, and are added only if they are zoomable, in
    ''' _dt_CatDispo and compatible with p_PanelName. Folders therefore always sit above plain
    ''' entries at each depth.
    ''' </summary>
    Private Sub MenuContextuel_Open_Ajout_Niveaux_Categories(ByVal p_PanelName As String, ByVal p_CategorieParent As String, ByVal p_ItemColl As ToolStripItemCollection, ByVal p_GroupName As String)
        Dim l_CatGroupe() As dsCubeSchema.dtCubeGroupeRow = DirectCast( _
                _dt_CatGroupe.Select("isnull(parentname,'')='" & p_GroupName & "'", "position"), dsCubeSchema.dtCubeGroupeRow())
        Dim l_Group As dsCubeSchema.dtCubeGroupeRow

        Dim l_CatRef() As dsCubeConfig.dtCubeCategorieRow = DirectCast( _
                _dt_CatRef.Select("isnull(groupname,'')='" & p_GroupName & "'", "position"), dsCubeConfig.dtCubeCategorieRow())
        Dim l_CatRefCol As dsCubeConfig.dtCubeCategorieRow

        Dim l_itemGroup As ToolStripMenuItem
        Dim l_Calias As String

        ' The group filter uses isnull(parentname,'') and the category filter uses
        ' isnull(groupname,''), so rows with a null parent or group are treated like the empty
        ' root name.
        For Each l_Group In l_CatGroupe
            l_itemGroup = DirectCast( _
                p_ItemColl.Add(l_Group.LongName & "...", My.Resources.resImages.folder_open), _
                ToolStripMenuItem)

            ' The recursion runs before the emptiness test below. Inner empty folders have already
            ' been removed by then, so a whole branch without any usable category disappears.
            MenuContextuel_Open_Ajout_Niveaux_Categories( _
                p_PanelName, p_CategorieParent, l_itemGroup.DropDownItems, l_Group.GroupName)

            ' On supprime les badge vides 
            If l_itemGroup.HasDropDownItems = False Then
                p_ItemColl.Remove(l_itemGroup)
            End If
        Next

        For Each l_CatRefCol In l_CatRef
            If l_CatRefCol.IsZoomable Then
                If _dt_CatDispo.Rows.Contains(l_CatRefCol.FieldName) Then
                    If MenuContextuel_Open_Controler_Compatibilite(p_PanelName, l_CatRefCol.FieldName) Then
                        ' The entry label is the condensed category wording from _App_Cube, not
                        ' the raw field name.
                        l_Calias = _App_Cube.Get_Libelle_Categorie_Condense(l_CatRefCol.FieldName)
                        MenuContextuel_Items_Ajout_1_Niveau( _
                            p_ItemColl, p_PanelName, p_CategorieParent, _
                            l_CatRefCol.FieldName, l_Calias)
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "Top Menu Contextuel  - Open - Décomposition"

    ''' <summary>
    ''' Prepares decomposition entries for the clicked row element. Categorie0 is the field at the
    ''' clicked level, and the element label is the header Text, or its Code when Text is empty. The
    ''' clicked level and NbLevels then decide which panel pair the decomposition would fill.
    ''' </summary>
    Private Sub MenuContextuel_Open_Decomposition_RowAxis( _
        ByVal p_Level As Integer)
        Dim l_Param As New sMenuCubeParam
        Dim l_Element As String

        l_Param.Level = p_Level
        l_Param.Categorie0 = _oCube.RowAxisLevel(p_Level).FieldName

        ' A field that is not a key of _dt_CatRef gets no decomposition entries at all, not even a
        ' separator.
        If DirectCast(_dt_CatRef.Rows.Find(l_Param.Categorie0), dsCubeConfig.dtCubeCategorieRow) Is Nothing Then
            Return
        End If

        ' récupération de l'élément sélectionné
        l_Element = _RowHeaderClic.Items(p_Level).Key.Text
        ' cas où pas de text, on prend le code 
        If String.IsNullOrEmpty(l_Element) = True Then
            l_Element = _RowHeaderClic.Items(p_Level).Key.Code
        End If

        ' Level 0 fills all three panel slots. Level 1 shifts the pair by NbLevels: 2 gives pan_R0
        ' and pan_R1, and 3 gives pan_R1 and pan_R2. For any other count the panel names stay
        ' unassigned, yet the call below is still made.
        Select Case p_Level
            Case 0
                l_Param.PanelName0 = "pan_R0"
                l_Param.PanelName1 = "pan_R1"
                l_Param.Categorie1 = _oCube.RowAxisLevel(1).FieldName
                l_Param.PanelName2 = "pan_R2"
                l_Param.Categorie2 = _oCube.RowAxisLevel(2).FieldName
                MenuContextuel_Open_Decompositions( _
                    l_Param, l_Element)

            Case 1
                If _oCube.RowAxis.NbLevels = 2 Then         ' seul le niveau 1 et 2 sont en place
                    l_Param.PanelName0 = "pan_R0"
                    l_Param.PanelName1 = "pan_R1"
                    ' In both NbLevels cases Categorie1 is read from index 2 of the row axis.
                    l_Param.Categorie1 = _oCube.RowAxisLevel(2).FieldName
                ElseIf _oCube.RowAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_Param.PanelName0 = "pan_R1"
                    l_Param.PanelName1 = "pan_R2"
                    l_Param.Categorie1 = _oCube.RowAxisLevel(2).FieldName
                End If
                MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)


            ' Level 2 or deeper uses only two panels and leaves Categorie1 and Categorie2
            ' unassigned. For example, NbLevels = 2 tests compatibility against pan_R2, and
            ' NbLevels of 3 or more offers nothing.
            Case Else
                If _oCube.RowAxis.NbLevels = 1 Then         ' seul le niveau 1 est en place
                    l_Param.PanelName0 = "pan_R0"           ' on consuder les blocs 0 & 1 comme réunis ( car il est impossible de décomposer le niveau 1, une fois celui-ci effectuer il devient le niveau 0 avec le niveau 2 comme seul décomposition)
                    l_Param.PanelName1 = "pan_R1"
                    MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)

                ElseIf _oCube.RowAxis.NbLevels = 2 Then     ' seul niveaux 2 et 3 sont en place
                    l_Param.PanelName0 = "pan_R1"
                    l_Param.PanelName1 = "pan_R2"
                    MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)
                End If
                ' pas de décomposition trop 3 niveaux de décomposition en place max par axe.
        End Select

    End Sub

    ''' <summary>
    ''' Column counterpart of the row decomposition. The level-0 panel name here is the literal
    ''' "pan_AxeC.pan_Cat(0)" rather than a pan_C0 name, and it is passed as such to the builders
    ''' and to the compatibility check.
    ''' </summary>
    Private Sub MenuContextuel_Open_Decomposition_ColumnAxis( _
        ByVal p_Level As Integer)
        Dim l_Param As New sMenuCubeParam
        Dim l_Element As String

        l_Param.Level = p_Level
        l_Param.Categorie0 = _oCube.ColumnAxisLevel(p_Level).FieldName

        ' As on the row axis, a field missing from _dt_CatRef returns before any entry or
        ' separator is added.
        If DirectCast(_dt_CatRef.Rows.Find(l_Param.Categorie0), dsCubeConfig.dtCubeCategorieRow) Is Nothing Then
            Return
        End If

        ' récupération de l'élément sélectionné
        l_Element = _ColumnHeaderClic.Items(p_Level).Key.Text
        ' cas où pas de text, on prend le code 
        If String.IsNullOrEmpty(l_Element) = True Then
            l_Element = _ColumnHeaderClic.Items(p_Level).Key.Code
        End If

        ' The level and NbLevels mapping matches the row method, with pan_C1 and pan_C2 in place
        ' of pan_R1 and pan_R2.
        Select Case p_Level
            Case 0
                l_Param.PanelName0 = "pan_AxeC.pan_Cat(0)"
                l_Param.PanelName1 = "pan_C1"
                l_Param.Categorie1 = _oCube.ColumnAxisLevel(1).FieldName
                l_Param.PanelName2 = "pan_C2"
                l_Param.Categorie2 = _oCube.ColumnAxisLevel(2).FieldName
                MenuContextuel_Open_Decompositions( _
                    l_Param, l_Element)

            Case 1
                If _oCube.ColumnAxis.NbLevels = 2 Then         ' seul le niveau 1 et 2 sont en place
                    l_Param.PanelName0 = "pan_AxeC.pan_Cat(0)"
                    l_Param.PanelName1 = "pan_C1"
                    l_Param.Categorie1 = _oCube.ColumnAxisLevel(2).FieldName
                ElseIf _oCube.ColumnAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_Param.PanelName0 = "pan_C1"
                    l_Param.PanelName1 = "pan_C2"
                    l_Param.Categorie1 = _oCube.ColumnAxisLevel(2).FieldName
                End If
                MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)


            Case Else
                If _oCube.ColumnAxis.NbLevels = 1 Then         ' seul le niveau 1 est en placeé
                    l_Param.PanelName0 = "pan_AxeC.pan_Cat(0)"     ' on consuder les blocs 0 & 1 comme réunis ( car il est impossible de décomposer le niveau 1, une fois celui-ci effectuer il devient le niveau 0 avec le niveau 2 comme seul décomposition)
                    l_Param.PanelName1 = "pan_C1"
                    MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)

                ElseIf _oCube.ColumnAxis.NbLevels = 2 Then     ' seul niveaux 2 et 3 sont en place
                    l_Param.PanelName0 = "pan_C1"
                    l_Param.PanelName1 = "pan_C2"
                    MenuContextuel_Open_Decompositions( _
                        l_Param, l_Element)
                End If
                ' pas de décomposition trop 3 niveaux de décomposition en place max par axe.
        End Select

    End Sub

    ''' <summary>
    ''' Same shape as MenuContextuel_Open_Ajout_Niveaux: up to three direct zoom children of
    ''' Categorie0, then a "Décomposer ... par..." submenu of grouped categories. Here compatibility
    ''' is always tested against PanelName1, and each candidate travels to the builder in
    ''' p_Param.CategorieA.
    ''' </summary>
    Private Sub MenuContextuel_Open_Decompositions( _
        ByVal p_Param As sMenuCubeParam, _
        ByVal p_Element As String)
        Dim l_BadgeParent As ToolStripMenuItem
        Dim l_drZoom As dsCubeConfig.dtCubeZoomRow
        ' As in the add-level menu, starting at -1 caps the direct entries at three.
        Dim l_NbItemsAjout As Integer = -1

        If cms_Cube.Items.Count > 0 Then        ' Témoin de non présence du ContextMenuStrip de l'axe
            cms_Cube.Items.Add("-")
        End If

        ' Ajout des catégories de décomposition directe 
        _dv_Zoom.RowFilter = "CatParent = '" & p_Param.Categorie0 & "'"
        For Each lDrZoomView As DataRowView In _dv_Zoom
            l_drZoom = DirectCast(lDrZoomView.Row, dsCubeConfig.dtCubeZoomRow)

            If _dt_CatDispo.Rows.Contains(l_drZoom.CatEnfant) Then
                ' on ajoute le niveau uniquement s'il n'est pas déjà en place
                If MenuContextuel_Open_Controler_Compatibilite(p_Param.PanelName1, l_drZoom.CatEnfant) Then
                    ' CategorieA is overwritten before each builder call, so every call receives
                    ' the current child rather than an earlier one.
                    p_Param.CategorieA = l_drZoom.CatEnfant
                    MenuContextuel_Items_Decomposer( _
                        p_Param, p_Element)

                    l_NbItemsAjout += 1
                    If l_NbItemsAjout = 2 Then Exit For     ' les 3 enfants sont déja ajouter que dans le menu, le badge
                End If
            End If
        Next
        ' Adaptation de la chaine description   E.g. Décomposer DATEMOIS 'Décembre 2009'
        p_Element = VSCube.CondenseText(p_Element)

        ' on affiche d'autre catégorie via le badge 
        l_BadgeParent = DirectCast(cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0657",
                                                                      "Décomposer %1 '%2' par...",
                                                                      _App_Cube.Get_Libelle_Categorie_Condense(p_Param.Categorie0),
                                                                      p_Element),
                                                      Nothing), ToolStripMenuItem)
        MenuContextuel_Open_Decompositions_Categories(p_Param, p_Element, l_BadgeParent.DropDownItems, "")
    End Sub

    ''' <summary>
    ''' Recursive catalogue walk identical to MenuContextuel_Open_Ajout_Niveaux_Categories, with two
    ''' differences. Compatibility is checked against p_Param.PanelName1. Each accepted category is
    ''' placed in CategorieA and labelled with its condensed wording before the decomposition
    ''' builder is called.
    ''' </summary>
    Private Sub MenuContextuel_Open_Decompositions_Categories(ByVal p_Param As sMenuCubeParam, ByVal p_Element As String, ByVal p_ItemColl As ToolStripItemCollection, ByVal p_GroupName As String)
        Dim l_CatGroupe() As dsCubeSchema.dtCubeGroupeRow = DirectCast( _
                _dt_CatGroupe.Select("isnull(parentname,'')='" & p_GroupName & "'", "position"), dsCubeSchema.dtCubeGroupeRow())
        Dim l_Group As dsCubeSchema.dtCubeGroupeRow

        Dim l_CatRef() As dsCubeConfig.dtCubeCategorieRow = DirectCast( _
                _dt_CatRef.Select("isnull(groupname,'')='" & p_GroupName & "'", "position"), dsCubeConfig.dtCubeCategorieRow())
        Dim l_CatRefCol As dsCubeConfig.dtCubeCategorieRow

        Dim l_itemGroup As ToolStripMenuItem
        Dim l_itemName As String

        For Each l_Group In l_CatGroupe
            l_itemGroup = DirectCast( _
                p_ItemColl.Add(l_Group.LongName & "...", My.Resources.resImages.folder_open), _
                ToolStripMenuItem)

            ' The emptiness test below relies on this recursion having run first, so branches
            ' without usable categories vanish from the bottom up.
            MenuContextuel_Open_Decompositions_Categories(p_Param, p_Element, l_itemGroup.DropDownItems, l_Group.GroupName)

            ' On supprime les badge vides 
            If l_itemGroup.HasDropDownItems = False Then
                p_ItemColl.Remove(l_itemGroup)
            End If
        Next

        For Each l_CatRefCol In l_CatRef
            ' Décomposer reste limiter à 1 décomposition/1 niveau donc 1 niveau zommable
            If l_CatRefCol.IsZoomable Then
                If _dt_CatDispo.Rows.Contains(l_CatRefCol.FieldName) Then
                    If MenuContextuel_Open_Controler_Compatibilite(p_Param.PanelName1, l_CatRefCol.FieldName) Then
                        p_Param.CategorieA = l_CatRefCol.FieldName
                        l_itemName = _App_Cube.Get_Libelle_Categorie_Condense(l_CatRefCol.FieldName)
                        MenuContextuel_Items_Decomposer( _
                            p_ItemColl, p_Param, l_itemName)
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "Top Menu Contextuel  - Open - Suppression d'un niveau d'un axe"

    ''' <summary>
    ''' Offers removal of row sub-levels from the clicked level. p_Compteur is passed by reference
    ''' through to every builder, so whatever they do to it reaches the caller. Level 0 targets both
    ''' pan_R1 and pan_R2. Level 1 targets one sub-level and level 2 or deeper targets the last
    ''' level, each chosen by NbLevels. Other NbLevels values add nothing.
    ''' </summary>
    Private Sub MenuContextuel_Open_Suppression_Niveau_RowAxis( _
        ByVal p_Level As Integer, _
        ByRef p_Compteur As Integer)
        Dim l_CategorieNiv1 As String = "", l_PanelName1 As String = ""
        Dim l_CategorieNiv2 As String = "", l_PanelName2 As String = ""

        ' Suppression des niveaux 1 & 2, l'action peux être launcher du niveau 0,1,2
        Select Case p_Level
            Case 0
                l_PanelName1 = "pan_R1"
                ' Level 0 reads the fields at indexes 1 and 2 for the two panels.
                l_CategorieNiv1 = _oCube.RowAxisLevel(1).FieldName

                l_PanelName2 = "pan_R2"
                l_CategorieNiv2 = _oCube.RowAxisLevel(2).FieldName

                MenuContextuel_Items_Suppression_2_SousNiveaux( _
                    l_CategorieNiv1, l_PanelName1, l_CategorieNiv2, l_PanelName2, p_Compteur)

            ' Both NbLevels branches read index 2. NbLevels = 2 pairs it with pan_R1 and NbLevels
            ' = 3 with pan_R2.
            Case 1
                If _oCube.RowAxis.NbLevels = 2 Then         ' seul le niveau 1 est en place
                    l_PanelName1 = "pan_R1"
                    l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_1_SousNiveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                ElseIf _oCube.RowAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_PanelName1 = "pan_R2"
                    l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_1_SousNiveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                End If

            ' Same panel choice as level 1, but the single-level removal builder is used instead
            ' of the sub-level one.
            Case Else
                ' Suppression du dernier niveau 
                If _oCube.RowAxis.NbLevels = 2 Then         ' seul le niveau 1 est en place
                    l_PanelName1 = "pan_R1"
                    l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_Niveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                ElseIf _oCube.RowAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_PanelName1 = "pan_R2"
                    l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_Niveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Column counterpart of the row level removal, with pan_C1 and pan_C2 and the same level and
    ''' NbLevels rules.
    ''' </summary>
    Private Sub MenuContextuel_Open_Suppression_Niveau_ColumnAxis( _
        ByVal p_Level As Integer, _
        ByRef p_Compteur As Integer)
        Dim l_CategorieNiv1 As String = "", l_PanelName1 As String = ""
        Dim l_CategorieNiv2 As String = "", l_PanelName2 As String = ""

        ' Suppression des niveaux 1 & 2, l'action peux être launcher du niveau 0,1,2
        Select Case p_Level
            Case 0
                l_PanelName1 = "pan_C1"
                l_CategorieNiv1 = _oCube.ColumnAxisLevel(1).FieldName

                l_PanelName2 = "pan_C2"
                l_CategorieNiv2 = _oCube.ColumnAxisLevel(2).FieldName

                MenuContextuel_Items_Suppression_2_SousNiveaux( _
                    l_CategorieNiv1, l_PanelName1, l_CategorieNiv2, l_PanelName2, p_Compteur)

            Case 1
                If _oCube.ColumnAxis.NbLevels = 2 Then         ' seul le niveau 1 est en place
                    l_PanelName1 = "pan_C1"
                    l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_1_SousNiveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                ElseIf _oCube.ColumnAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_PanelName1 = "pan_C2"
                    l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_1_SousNiveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                End If

            Case Else
                ' Suppression du dernier niveau 
                If _oCube.ColumnAxis.NbLevels = 2 Then         ' seul le niveau 1 est en place
                    l_PanelName1 = "pan_C1"
                    l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_Niveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                ElseIf _oCube.ColumnAxis.NbLevels = 3 Then     ' seul niveaux 2 et 3 sont en place
                    l_PanelName1 = "pan_C2"
                    l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                    MenuContextuel_Items_Suppression_Niveau( _
                        l_CategorieNiv1, l_PanelName1, p_Compteur)
                End If
        End Select
    End Sub

#End Region

#Region "Top Menu Contextuel  - Open - Suppression d'une décomposition d'un axe"

    ''' <summary>
    ''' Offers undoing a decomposition on the row axis. The clicked element's Code, not its Text, is
    ''' mapped by Get_Categorie_Filtrage together with the level's field to the category that
    ''' carries the filter. Entries follow only if that category is absent from _dt_CatRef, or is
    ''' filtered on exactly one value.
    ''' </summary>
    Private Sub MenuContextuel_Open_Suppression_Decomposition_RowAxis( _
        ByVal p_Level As Integer)
        Dim l_Element As String
        Dim l_Categorie As String = ""
        Dim l_CategorieNiv1 As String = "", l_PanelName1 As String = ""
        Dim l_CategorieNiv2 As String = "", l_PanelName2 As String = ""

        l_Element = _RowHeaderClic.Items(p_Level).Key.Code
        l_Categorie = _App_Cube.Get_Categorie_Filtrage(_oCube.RowAxisLevel(p_Level).FieldName, l_Element)

        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow = DirectCast(_dt_CatRef.Rows.Find(l_Categorie), dsCubeConfig.dtCubeCategorieRow)

        ' OrElse stops at Nothing, so IsFiltered is never read on a missing row.
        If l_CatRef Is Nothing OrElse (l_CatRef.IsFiltered AndAlso l_CatRef.FilterContainsOneValue) Then    ' uniquement si le filtre correspond à l'élément cliquer
            ' Only levels 0 and 1 have a case. A click on level 2 or deeper passes the test but
            ' adds nothing.
            Select Case p_Level
                Case 0
                    l_PanelName1 = "pan_R1"
                    l_CategorieNiv1 = _oCube.RowAxisLevel(1).FieldName

                    l_PanelName2 = "pan_R2"
                    l_CategorieNiv2 = _oCube.RowAxisLevel(2).FieldName

                    MenuContextuel_Items_Suppression_Decomposition_2_Niveaux( _
                        l_Categorie, l_CategorieNiv1, l_PanelName1, l_CategorieNiv2, l_PanelName2)

                ' With NbLevels = 2 the entry targets pan_R1, with 3 it targets pan_R2, and any
                ' other count adds nothing. Both read the field at index 2.
                Case 1
                    If _oCube.RowAxis.NbLevels = 2 Then  ' seul les niveaux 1 et 2 sont en place
                        l_PanelName1 = "pan_R1"
                        l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                        MenuContextuel_Items_Suppression_Decomposition( _
                            l_Categorie, l_CategorieNiv1, l_PanelName1)
                    ElseIf _oCube.RowAxis.NbLevels = 3 Then   ' Seul les niveaux 2 et 3 sont en place 
                        l_PanelName1 = "pan_R2"
                        l_CategorieNiv1 = _oCube.RowAxisLevel(2).FieldName
                        MenuContextuel_Items_Suppression_Decomposition( _
                            l_Categorie, l_CategorieNiv1, l_PanelName1)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Column counterpart of the row decomposition removal, with the same filter test and level
    ''' cases, using pan_C1 and pan_C2.
    ''' </summary>
    Private Sub MenuContextuel_Open_Suppression_Decomposition_ColumnAxis( _
        ByVal p_Level As Integer)
        Dim l_Element As String
        Dim l_Categorie As String = ""
        Dim l_CategorieNiv1 As String = "", l_PanelName1 As String = ""
        Dim l_CategorieNiv2 As String = "", l_PanelName2 As String = ""

        l_Element = _ColumnHeaderClic.Items(p_Level).Key.Code
        l_Categorie = _App_Cube.Get_Categorie_Filtrage(_oCube.ColumnAxisLevel(p_Level).FieldName, l_Element)


        Dim l_CatRef As dsCubeConfig.dtCubeCategorieRow = DirectCast(_dt_CatRef.Rows.Find(l_Categorie), dsCubeConfig.dtCubeCategorieRow)

        ' Same guard as on the row axis: a missing category, or one filtered on a single value.
        If l_CatRef Is Nothing OrElse (l_CatRef.IsFiltered AndAlso l_CatRef.FilterContainsOneValue) Then    ' uniquement si le filtre correspond à l'élément cliquer
            Select Case p_Level
                Case 0
                    l_PanelName1 = "pan_C1"
                    l_CategorieNiv1 = _oCube.ColumnAxisLevel(1).FieldName

                    l_PanelName2 = "pan_C2"
                    l_CategorieNiv2 = _oCube.ColumnAxisLevel(2).FieldName

                    MenuContextuel_Items_Suppression_Decomposition_2_Niveaux( _
                        l_Categorie, l_CategorieNiv1, l_PanelName1, l_CategorieNiv2, l_PanelName2)

                Case 1
                    If _oCube.ColumnAxis.NbLevels = 2 Then  ' seul les niveaux 1 et 2 sont en place
                        l_PanelName1 = "pan_C1"
                        l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                        MenuContextuel_Items_Suppression_Decomposition( _
                            l_Categorie, l_CategorieNiv1, l_PanelName1)
                    ElseIf _oCube.ColumnAxis.NbLevels = 3 Then  ' seul les niveaux 2 et 3 sont en place
                        l_PanelName1 = "pan_C2"
                        l_CategorieNiv1 = _oCube.ColumnAxisLevel(2).FieldName
                        MenuContextuel_Items_Suppression_Decomposition( _
                            l_Categorie, l_CategorieNiv1, l_PanelName1)
                    End If
            End Select
        End If
    End Sub

#End Region


#Region "Top Menu Contextuel  - Open - Annulation"
    ''' <summary>
    ''' Adds one cancel entry per active filter, then a "cancel all" entry. A free filter box is
    ''' active when both its Tag, used as the category key, and its BoxText are non-empty. Each date
    ''' dimension is active when its start or end value is positive. l_ListeCat and l_Free are
    ''' handed to each single-entry builder and read here only at the end.
    ''' </summary>
    Private Sub MenuContextuel_Open_Annulation_Filtres_Actifs()
        Dim l_Free As Integer = 0
        Dim l_ListeCat As String = ""

        ' Ajout listing des filtre actif 
        For l_Idx As Integer = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(CStr(_tab_txt_Filtre(l_Idx).Tag)) AndAlso _
               Not String.IsNullOrEmpty(_tab_txt_Filtre(l_Idx).BoxText) Then
                MenuContextuel_Items_Annulation_1_Filtre_Actif(CStr(_tab_txt_Filtre(l_Idx).Tag), l_ListeCat, l_Free)
            End If
        Next

        ' Ajout des filtre actif de dimension temporelle
        Dim l_AnneeD As Integer = Val(txt_FiltreAnneeDeb.BoxText)
        Dim l_AnneeF As Integer = Val(txt_FiltreAnneeFin.BoxText)
        If l_AnneeD > 0 OrElse l_AnneeF > 0 Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-Y", l_ListeCat, l_Free)
        End If

        Dim l_TrimestreD As Integer = Val(txt_FiltreTrimestreDeb.BoxText)
        Dim l_TrimestreF As Integer = Val(txt_FiltreTrimestreFin.BoxText)
        If l_TrimestreD > 0 OrElse l_TrimestreF > 0 Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-QQ", l_ListeCat, l_Free)
        End If

        Dim l_MoisD As Integer = Val(txt_FiltreMoisDeb.BoxText)
        Dim l_MoisF As Integer = Val(txt_FiltreMoisFin.BoxText)
        If l_MoisD > 0 OrElse l_MoisF > 0 Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-MMM", l_ListeCat, l_Free)
        End If

        Dim l_SemD As Integer = Val(txt_FiltreSemDeb.BoxText)
        Dim l_SemF As Integer = Val(txt_FiltreSemFin.BoxText)
        If l_SemD > 0 OrElse l_SemF > 0 Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-W", l_ListeCat, l_Free)
        End If

        Dim l_JourD As Integer = Val(txt_FiltreJourDeb.BoxText)
        Dim l_JourF As Integer = Val(txt_FiltreJourFin.BoxText)
        If l_JourD > 0 OrElse l_JourF > 0 Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-D", l_ListeCat, l_Free)
        End If

        ' The custom range counts as active as soon as either date control holds a date.
        If dat_FiltreDateDu.IsNullDate = False OrElse _
           dat_FiltreDateAu.IsNullDate = False Then
            MenuContextuel_Items_Annulation_1_Filtre_Actif( _
                "Date-C", l_ListeCat, l_Free)
        End If

        ' The separator and the global cancel entry appear only if l_Free ends above 1 after all
        ' the checks above.
        If l_Free > 1 Then
            cms_Cube.Items.Add("-")
            MenuContextuel_Items_Annulation_Tous_Filtres_Actifs(l_ListeCat)
        End If
    End Sub

    ''' <summary>
    ''' Builds the global cancel entry alone, using the same activity tests and keys as
    ''' MenuContextuel_Open_Annulation_Filtres_Actifs. The two methods must be changed together to
    ''' keep single and global cancel in step.
    ''' </summary>
    Private Sub MenuContextuel_Open_Annulation_Tous_Filtres_Actifs()
        Dim l_ListeCat As String = ""

        For l_Idx As Integer = 0 To _ctMaxFiltre
            If Not String.IsNullOrEmpty(CStr(_tab_txt_Filtre(l_Idx).Tag)) AndAlso _
               Not String.IsNullOrEmpty(_tab_txt_Filtre(l_Idx).BoxText) Then
                ' Every key is prefixed with ";". For example, a box tagged REGION plus a start
                ' year gives ";REGION;Date-Y".
                l_ListeCat &= ";" & _tab_txt_Filtre(l_Idx).Tag
            End If
        Next

        ' Ajout filtre dim temp
        Dim l_AnneeD As Integer = Val(txt_FiltreAnneeDeb.BoxText)
        Dim l_AnneeF As Integer = Val(txt_FiltreAnneeFin.BoxText)
        If l_AnneeD > 0 OrElse l_AnneeF > 0 Then
            l_ListeCat &= ";Date-Y"
        End If

        Dim l_TrimestreD As Integer = Val(txt_FiltreTrimestreDeb.BoxText)
        Dim l_TrimestreF As Integer = Val(txt_FiltreTrimestreFin.BoxText)
        If l_TrimestreD > 0 OrElse l_TrimestreF > 0 Then
            l_ListeCat &= ";Date-QQ"
        End If

        Dim l_MoisD As Integer = Val(txt_FiltreMoisDeb.BoxText)
        Dim l_MoisF As Integer = Val(txt_FiltreMoisFin.BoxText)
        If l_MoisD > 0 OrElse l_MoisF > 0 Then
            l_ListeCat &= ";Date-MMM"
        End If

        Dim l_SemD As Integer = Val(txt_FiltreSemDeb.BoxText)
        Dim l_SemF As Integer = Val(txt_FiltreSemFin.BoxText)
        If l_SemD > 0 OrElse l_SemF > 0 Then
            l_ListeCat &= ";Date-W"
        End If

        Dim l_JourD As Integer = Val(txt_FiltreJourDeb.BoxText)
        Dim l_JourF As Integer = Val(txt_FiltreJourFin.BoxText)
        If l_JourD > 0 OrElse l_JourF > 0 Then
            l_ListeCat &= ";Date-D"
        End If

        If dat_FiltreDateDu.IsNullDate = False OrElse _
           dat_FiltreDateAu.IsNullDate = False Then
            l_ListeCat &= ";Date-C"
        End If

        ' With no active filter no entry is added. Otherwise Substring(1) drops the leading ";",
        ' so the example above becomes "REGION;Date-Y".
        If l_ListeCat.Length > 0 Then
            MenuContextuel_Items_Annulation_Tous_Filtres_Actifs(l_ListeCat.Substring(1))
        End If
    End Sub


#End Region

#End Region

    ''' <summary>
    ''' Predicts whether putting p_categorie into the given panel keeps the axes coherent. It copies
    ''' every current FieldName into FieldName_NEXT, overwrites the slot the panel stands for, and
    ''' returns Coherence_Compatibilite_Categories. The NEXT slots keep this projection after return
    ''' until the next call resets them.
    ''' </summary>
    Private Function MenuContextuel_Open_Controler_Compatibilite( _
        ByVal p_PanelName As String, _
        ByVal p_categorie As String _
       ) As Boolean
        Dim l_Idx As Integer
        Dim l_Up As Integer

        ' reset des catégories suivantes que l'on va affecter ( pour ne pas avoir de chevauchement incohérence )
        l_Up = _AxeRow.Cat.GetUpperBound(0)
        For l_Idx = 0 To l_Up
            _AxeRow.Cat(l_Idx).FieldName_NEXT = _AxeRow.Cat(l_Idx).FieldName
            _AxeCol.Cat(l_Idx).FieldName_NEXT = _AxeCol.Cat(l_Idx).FieldName
        Next

        ' pan_R1 and pan_C1 also blank slot 2, because a new level 1 is projected without the old
        ' level 2. For example, pan_R1 with DATEMOIS gives row slots 1 = DATEMOIS and 2 = "", with
        ' the rest unchanged. Any other panel name, such as pan_R0 or "pan_AxeC.pan_Cat(0)",
        ' leaves the current layout as the projection.
        Select Case p_PanelName
            Case "pan_R1"
                _AxeRow.Cat(1).FieldName_NEXT = p_categorie
                _AxeRow.Cat(2).FieldName_NEXT = ""
            Case "pan_R2"
                _AxeRow.Cat(2).FieldName_NEXT = p_categorie
            Case "pan_C1"
                _AxeCol.Cat(1).FieldName_NEXT = p_categorie
                _AxeCol.Cat(2).FieldName_NEXT = ""
            Case "pan_C2"
                _AxeCol.Cat(2).FieldName_NEXT = p_categorie
        End Select

        Return Coherence_Compatibilite_Categories()
    End Function

#Region "Item Contextuel - Items"


#Region "Item Contextuel - Items - Afficher"

    ''' <summary>
    ''' Adds four display-mode entries for one axis level, all handled by
    ''' MenuContextuel_Action_Afficher. The entry matching the level's current TitleDisplay is
    ''' checked. Each entry's Tag carries the dimension, level, category and the mode it selects.
    ''' </summary>
    Private Sub MenuContextuel_Items_Afficher(ByVal p_ItemColl As ToolStripItemCollection, ByVal p_Dimension As eCubeDimension, ByVal p_Level As Integer, ByVal p_Categorie As String)
        Dim l_Item As ToolStripMenuItem
        Dim l_param As New sMenuCubeParam
        Dim l_Display As eCubeTitleDisplay

        ' Any dimension other than Row reads the column axis.
        If p_Dimension = eCubeDimension.Row Then
            l_Display = _oCube.RowAxisLevel(p_Level).TitleDisplay
        Else
            l_Display = _oCube.ColumnAxisLevel(p_Level).TitleDisplay
        End If

        l_Item = DirectCast(p_ItemColl.Add(_oLocal.GetText(Asy.IdRes, "_#0091", "Code"), Nothing, AddressOf MenuContextuel_Action_Afficher), ToolStripMenuItem)
        If l_Display = eCubeTitleDisplay.CodeOnly Then
            l_Item.Checked = True
        End If
        l_param.Dimension = p_Dimension
        l_param.Level = p_Level
        l_param.Categorie0 = p_Categorie
        l_param.TitleDisplay = eCubeTitleDisplay.CodeOnly
        ' DoubleEffet False makes the click refresh the cube in the handler.
        l_param.DoubleEffet = False
        l_Item.Tag = l_param

        l_Item = DirectCast(p_ItemColl.Add(_oLocal.GetText(Asy.IdRes, "_#0658", "Désignation"), Nothing, AddressOf MenuContextuel_Action_Afficher), ToolStripMenuItem)
        If l_Display = eCubeTitleDisplay.WordingOnly Then
            l_Item.Checked = True
        End If
        l_param.Dimension = p_Dimension
        l_param.Level = p_Level
        l_param.Categorie0 = p_Categorie
        l_param.TitleDisplay = eCubeTitleDisplay.WordingOnly
        l_param.DoubleEffet = False
        l_Item.Tag = l_param

        l_Item = DirectCast(p_ItemColl.Add(_oLocal.GetText(Asy.IdRes, "_#0659", "Code et désignation"), Nothing, AddressOf MenuContextuel_Action_Afficher), ToolStripMenuItem)
        If l_Display = eCubeTitleDisplay.CodeAndWording Then
            l_Item.Checked = True
        End If
        l_param.Dimension = p_Dimension
        l_param.Level = p_Level
        l_param.Categorie0 = p_Categorie
        l_param.TitleDisplay = eCubeTitleDisplay.CodeAndWording
        l_param.DoubleEffet = False
        l_Item.Tag = l_param

        l_Item = DirectCast(p_ItemColl.Add(_oLocal.GetText(Asy.IdRes, "_#0660", "Désignation et code"), Nothing, AddressOf MenuContextuel_Action_Afficher), ToolStripMenuItem)
        If l_Display = eCubeTitleDisplay.WordingandCode Then
            l_Item.Checked = True
        End If
        l_param.Dimension = p_Dimension
        l_param.Level = p_Level
        l_param.Categorie0 = p_Categorie
        l_param.TitleDisplay = eCubeTitleDisplay.WordingandCode
        l_param.DoubleEffet = False
        l_Item.Tag = l_param


    End Sub


#End Region

#End Region

#Region "Menu Contextuel - Action"

    ''' <summary>
    ''' Shows the clicked level as code, wording or both. The choice is kept on the category, so the
    ''' document saves it, and is applied to the axis level at once.
    ''' </summary>
    Private Sub MenuContextuel_Action_Afficher(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender.tag is read late-bound, so the sender must carry a sMenuCubeParam in its Tag, as
        ' the entries built by MenuContextuel_Items_Afficher do.
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)
        Dim dr As Common.dsCubeConfig.dtCubeCategorieRow = CType(_dt_CatRef.Rows.Find(param.Categorie0), Common.dsCubeConfig.dtCubeCategorieRow)

        ' The mode is stored as a Byte on the category row. If the category is missing from
        ' _dt_CatRef, only the axis level is changed.
        If dr IsNot Nothing Then dr.TitleDisplay = CByte(param.TitleDisplay)
        If param.Dimension = eCubeDimension.Row Then
            _oCube.RowAxisLevel(param.Level).TitleDisplay = param.TitleDisplay
        Else
            _oCube.ColumnAxisLevel(param.Level).TitleDisplay = param.TitleDisplay
        End If

        Formulaire_Signaler_Modification()
        ' The refresh is skipped only when DoubleEffet is True. The modification flag is raised in
        ' either case.
        If param.DoubleEffet = False Then Cube_MiseAJour()
    End Sub

#End Region

#End Region

End Class
