' Builds the entries of the cube's right-click menu and handles the clicks on some of them. Each
' builder adds an item to cms_Cube, or to a given submenu collection, with localized text, an icon
' and a click handler, and stores what the handler needs in the item's Tag, usually an
' sMenuCubeParam. The handlers read that Tag back and then copy text to the clipboard, drive the
' sort combos, or clear and restore filters through the category rows of _dt_CatRef and
' Cube_Filtrer_Donnees. Most handlers then refresh with Cube_MiseAJour only when DoubleEffet is
' False. Builders that take a ByRef counter share it across a run of calls, so one separator opens
' each group and the filter-removal builders can collect a category list for the "remove all"
' entry.
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Ceres.ChartFactory
Imports ClosedXML.Excel
Imports ExcelAddInVSTO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.CompilerServices
Imports ReflexClient.AppLayer
Imports ReflexClient.Common.dsCubeConfig
Imports CalreVo.Controls
Imports CalreVo.Documents
Imports CalreVo.Kernel

Imports VS = ReflexCube.VSCube

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "MenuContextuel"

#Region "Items"

    ''' <summary>
    ''' Adds the entry that opens the measures window. A separator comes first only when the menu
    ''' already holds items, so the menu never starts with a separator.
    ''' </summary>
    Private Sub MenuContextuel_Items_Mesures()

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim msg As String = _oLocal.GetText(Asy.IdRes, "_#1239", "Mesures")
        ' The "..." is appended to the localized label, which marks an entry that opens a window.
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(msg & "...", My.Resources.resImages.mesure_std, AddressOf MenuContextuel_Action_Ouvrir_Fenetre_Mesures)

    End Sub

    ''' <summary>
    ''' Copies the clicked header box's text. MenuContextuel_Action_Copier_HeaderBox reads
    ''' _HeaderBoxClic, so this entry is only meaningful when that field holds the clicked box.
    ''' </summary>
    Private Sub MenuContextuel_Items_Copier_HeaderBox()

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0777", "Copier le contenu de la cellule"), My.Resources.resImages.copier, AddressOf MenuContextuel_Action_Copier_HeaderBox)

    End Sub

    ''' <summary>
    ''' Same label as the header-box copy, but it is wired to MenuContextuel_Action_Copier_Cellule,
    ''' which reads _CellClic instead.
    ''' </summary>
    Private Sub MenuContextuel_Items_Copier_Cellule()

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0777", "Copier le contenu de la cellule"), My.Resources.resImages.copier, AddressOf MenuContextuel_Action_Copier_Cellule)

    End Sub

    ''' <summary>
    ''' Adds a "Copy..." parent with two sub-entries, one for the cell text and one for the member
    ''' code. Only the code entry gets a Tag, because the content handler reads _HeaderBoxClic and
    ''' needs no level.
    ''' </summary>
    Private Sub MenuContextuel_Items_Copier_ColumnAxis(ByVal p_Level As Integer)
        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim itParent As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0780", "Copier..."), My.Resources.resImages.copier) 'copier "..."

        Dim itContenu As ToolStripMenuItem = itParent.DropDownItems.Add(_oLocal.GetText(Asy.IdRes, "_#0782", "Le contenu de la cellule"), Nothing, AddressOf MenuContextuel_Action_Copier_HeaderBox) 'le contenu de la cellule
        Dim itCode As ToolStripMenuItem = itParent.DropDownItems.Add(_oLocal.GetText(Asy.IdRes, "_#0796", "Le code"), Nothing, AddressOf MenuContextuel_Action_Copier_Code_ColumnAxis) 'le code

        ' Level is later used as an index into _ColumnHeaderClic.Items, so it must lie within the
        ' clicked header's item count.
        param.Level = p_Level
        param.DoubleEffet = False
        itCode.Tag = param
    End Sub

    ''' <summary>
    ''' Row-axis twin of MenuContextuel_Items_Copier_ColumnAxis. The code entry reads _RowHeaderClic
    ''' instead of _ColumnHeaderClic.
    ''' </summary>
    Private Sub MenuContextuel_Items_Copier_RowAxis(ByVal p_Level As Integer)
        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim itParent As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0780", "Copier..."), My.Resources.resImages.copier) 'copier "..."

        Dim itContenu As ToolStripMenuItem = itParent.DropDownItems.Add(_oLocal.GetText(Asy.IdRes, "_#0782", "Le contenu de la cellule"), Nothing, AddressOf MenuContextuel_Action_Copier_HeaderBox) 'le contenu de la cellule
        Dim itCode As ToolStripMenuItem = itParent.DropDownItems.Add(_oLocal.GetText(Asy.IdRes, "_#0796", "Le code"), Nothing, AddressOf MenuContextuel_Action_Copier_Code_RowAxis) 'le code

        param.Level = p_Level
        param.DoubleEffet = False
        itCode.Tag = param
    End Sub

    ''' <summary>
    ''' Adds one split entry per sort name listed in p_cbo_SortName to p_ItemColl. Each entry has an
    ''' Asc area (index 0) and a Desc area (index 1). The entry matching the combo's current
    ''' selection is checked, and its area is set to p_Order_Index.
    ''' </summary>
    Private Sub MenuContextuel_Items_Trier(ByVal p_ItemColl As System.Windows.Forms.ToolStripItemCollection, ByVal p_Level As Integer, ByVal p_cbo_SortName As VSComboBox, ByVal p_Order_Index As Integer)
        Dim it As VSToolStripAreaMenuItem
        Dim param As sMenuCubeParam

        param = New sMenuCubeParam

        For i1 As Integer = 0 To p_cbo_SortName.Items.Count - 1

            it = New VSToolStripAreaMenuItem
            ' Pads the label with 35 spaces, which widens the item beside its two areas.
            it.Text = p_cbo_SortName.Items.Item(i1) & Space(35)
            it.Area(0).Image = My.Resources.resImages.trier
            it.Area(1).Image = My.Resources.resImages.trier_desc
            it.Area(0).Text = "Asc"
            it.Area(1).Text = "Desc"
            AddHandler it.Click, AddressOf MenuContextuel_Action_Trier

            p_ItemColl.Add(it)

            ' The first sort name defaults to area 0 (Asc) and every other name defaults to area 1
            ' (Desc). For example, with three names the defaults are 0, 1, 1.
            it.DefaultIndex = IIf(i1 = 0, 0, 1)
            If i1 = p_cbo_SortName.SelectedIndex Then
                it.Checked = True
                it.AreaIndex = p_Order_Index
            End If

            ' Index records the combo position i1, which MenuContextuel_Action_Trier later writes
            ' back as SelectedIndex of the sort-name combo.
            param.Level = p_Level
            param.Index = i1
            param.DoubleEffet = False
            it.Tag = param

        Next

    End Sub

    ''' <summary>
    ''' Adds the entry that puts back the previous filter on p_Categorie. It adds no separator of
    ''' its own, so it joins whatever group precedes it.
    ''' </summary>
    Private Sub MenuContextuel_Items_Restaurer_1_Filtre(ByVal p_Categorie As String)
        Dim libelle As String

        libelle = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        ' The string after the resource key is the default text. %1 takes the condensed category
        ' label given as the next argument.
        Dim it As ToolStripMenuItem = cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0661", "Restaurer le filtre précédent sur %1", libelle), My.Resources.resImages.filtre_restaurer, AddressOf MenuContextuel_Action_Restaurer_Filtre)
        param.Categorie0 = p_Categorie
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Offers include and exclude filters on the clicked row member at p_Level. The method returns
    ''' before adding anything when no slot in the selection accepts a filter on p_Categorie.
    ''' </summary>
    Private Sub MenuContextuel_Items_Ajout_1_Filtre_RowAxis(ByVal p_Level As Integer, ByVal p_Categorie As String, ByVal p_Element As String)
        Dim libelle As String
        Dim it As ToolStripMenuItem

        libelle = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        'la sélection contient au moins un slot qui accepte le filtre
        If Selection_Chercher_Slot_Filtre(p_Categorie) = False Then Return

        ' Condenses the member text before it is placed inside the quotes of the label.
        p_Element = VS.CondenseText(p_Element)

        ' The first item carries Level so the row-axis filter handler can find the clicked member
        ' at that depth.
        it = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0662", "Filtrer sur %1 '%2'", libelle, p_Element), My.Resources.resImages.filtre_ajouter, AddressOf MenuContextuel_Action_Poser_Filtre_Inclure_RowAxis)
        param.Level = p_Level
        param.DoubleEffet = False
        it.Tag = param

        'on ne propose jamais d'exclure une date car dans ce cas il n'y aurait plus d'information à afficher
        If p_Categorie.ToLower.StartsWith("date") = False Then
            it = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0808", "Exclure %1 '%2'", libelle, p_Element), My.Resources.resImages.filtre_supprimer, AddressOf MenuContextuel_Action_Poser_Filtre_Exclure_RowAxis)
        End If
        ' When the exclude entry was skipped, "it" still points at the include entry, so that
        ' entry gets its Tag set again with the same values.
        param.Level = p_Level
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Column-axis twin of the row version. It wraps the work in an If instead of returning early,
    ''' and it condenses the element before testing the slot.
    ''' </summary>
    Private Sub MenuContextuel_Items_Ajout_1_Filtre_ColumnAxis(ByVal p_Level As Integer, ByVal p_Categorie As String, ByVal p_Element As String)
        Dim libelle As String
        Dim it As ToolStripMenuItem

        libelle = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        p_Element = VS.CondenseText(p_Element)

        If Me.Selection_Chercher_Slot_Filtre(p_Categorie) = True Then

            ' Routed to the column-axis include handler, which reads param.Level to pick the
            ' clicked column member.
            it = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0662", "Filtrer sur %1 '%2'", libelle, p_Element), My.Resources.resImages.filtre_ajouter, AddressOf MenuContextuel_Action_Poser_Filtre_Inclure_ColumnAxis)
            param.Level = p_Level
            param.DoubleEffet = False
            it.Tag = param

            'on ne propose jamais d'exclure une date car dans ce cas il n'y aurait plus d'information à afficher
            If p_Categorie.ToLower.StartsWith("date") = False Then
                it = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0808", "Exclure %1 '%2'", libelle, p_Element), My.Resources.resImages.filtre_supprimer, AddressOf MenuContextuel_Action_Poser_Filtre_Exclure_ColumnAxis)
            End If
            param.Level = p_Level
            param.DoubleEffet = False
            it.Tag = param

        End If

    End Sub

    ''' <summary>
    ''' Adds a top-level "add level" entry. Categorie0 holds the parent category, CategorieA holds
    ''' the child to add, and PanelName1 holds the panel that receives it. The label shows the
    ''' condensed child category label.
    ''' </summary>
    Private Sub MenuContextuel_Items_Ajout_1_Niveau(ByVal p_PanelName As String, ByVal p_CategorieParent As String, ByVal p_CategorieEnfant As String)
        Dim libelleCategorie As String

        libelleCategorie = _App_Cube.Get_Libelle_Categorie_Condense(p_CategorieEnfant)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0663", "Ajouter le niveau %1", libelleCategorie), My.Resources.resImages.niveau_ajouter, AddressOf MenuContextuel_Action_Ajouter_Niveau)
        param.Categorie0 = p_CategorieParent
        param.CategorieA = p_CategorieEnfant
        param.PanelName1 = p_PanelName
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Submenu variant of the previous overload. It adds to p_ItemColl and shows the raw child
    ''' label p_LibelleEnfant as the text, with the same Tag fields.
    ''' </summary>
    Private Sub MenuContextuel_Items_Ajout_1_Niveau(ByVal p_ItemColl As System.Windows.Forms.ToolStripItemCollection, ByVal p_PanelName As String, ByVal p_CategorieParent As String, ByVal p_CategorieEnfant As String, ByVal p_LibelleEnfant As String)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam
        ' A label of exactly "-" would be turned into a separator by the item collection, and the
        ' cast to ToolStripMenuItem needs a real menu item, so "_" is shown instead.
        If (p_LibelleEnfant = "-") Then p_LibelleEnfant = "_" 'Cas où le libellé enfant est une date (slot date vide), on ne supprime pas le "-" car c'est un séparateur défini par le format de date

        Dim it As ToolStripMenuItem = p_ItemColl.Add(p_LibelleEnfant, My.Resources.resImages.niveau_ajouter, AddressOf MenuContextuel_Action_Ajouter_Niveau)
        param.Categorie0 = p_CategorieParent
        param.CategorieA = p_CategorieEnfant
        param.PanelName1 = p_PanelName
        param.DoubleEffet = False
        it.Tag = param
    End Sub

    ''' <summary>
    ''' Adds a "break down" entry whose label names both categories and the condensed member. The
    ''' caller fills Categorie0 (the filtered category) and CategorieA (the breakdown category) in
    ''' p_Param.
    ''' </summary>
    Private Sub MenuContextuel_Items_Decomposer(ByVal p_Param As sMenuCubeParam, ByVal p_Element As String)
        Dim MenuItemText As String
        Dim libelleCat1 As String
        Dim libelleCat2 As String

        libelleCat1 = _App_Cube.Get_Libelle_Categorie_Condense(p_Param.Categorie0)
        libelleCat2 = _App_Cube.Get_Libelle_Categorie_Condense(p_Param.CategorieA)

        p_Element = VS.CondenseText(p_Element)
        MenuItemText = _oLocal.GetText(Asy.IdRes, "_#0664", "Décomposer %1 '%2' par %3", libelleCat1, p_Element, libelleCat2)

        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(MenuItemText, My.Resources.resImages.decomposer, AddressOf MenuContextuel_Action_Decomposer)
        ' With DoubleEffet True, handlers in this file that check it skip their own Cube_MiseAJour
        ' call.
        p_Param.DoubleEffet = True 'dans ce cas, 2 effets : filtre + décomposition
        it.Tag = p_Param

    End Sub

    ''' <summary>
    ''' Submenu variant of the breakdown entry that shows the child label directly. It applies the
    ''' same "-" to "_" rule to keep the entry a menu item.
    ''' </summary>
    Private Sub MenuContextuel_Items_Decomposer(ByVal p_ItemColl As System.Windows.Forms.ToolStripItemCollection, ByVal p_Param As sMenuCubeParam, ByVal p_LibelleEnfant As String)
        If (p_LibelleEnfant = "-") Then p_LibelleEnfant = "_" 'Cas où le libellé enfant est une date (slot date vide), on ne supprime pas le "-" car c'est un séparateur défini par le format de date

        Dim it As ToolStripMenuItem = p_ItemColl.Add(p_LibelleEnfant, My.Resources.resImages.decomposer, AddressOf MenuContextuel_Action_Decomposer)
        p_Param.DoubleEffet = True 'dans ce cas, 2 effets : filtre + décomposition
        it.Tag = p_Param
    End Sub

    ''' <summary>
    ''' Adds "remove level" for p_Categorie on p_PanelName. The shared p_compteur puts one separator
    ''' before the first removal entry of a menu build and counts the removal entries added so far.
    ''' </summary>
    Private Sub MenuContextuel_Items_Suppression_Niveau(ByVal p_Categorie As String, ByVal p_PanelName As String, ByRef p_compteur As Integer)
        Dim libelleCategorie As String

        libelleCategorie = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        ' For example, on the first call the counter is 0, so the separator is added (if the menu
        ' is not empty) and the counter becomes 1. A later call sees 1 and adds no separator.
        If p_compteur = 0 AndAlso Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        p_compteur += 1
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0665", "Supprimer le niveau %1", libelleCategorie), My.Resources.resImages.niveau_suprimer, AddressOf MenuContextuel_Action_Supprimer_Niveau)
        param.Categorie1 = p_Categorie
        param.PanelName1 = p_PanelName
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Same group and handler as MenuContextuel_Items_Suppression_Niveau, but the label speaks of
    ''' the lower level and no category label is looked up.
    ''' </summary>
    Private Sub MenuContextuel_Items_Suppression_1_SousNiveau(ByVal p_Categorie As String, ByVal p_PanelName As String, ByRef p_compteur As Integer)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If p_compteur = 0 AndAlso Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        p_compteur += 1
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0666", "Supprimer le niveau inférieur"), My.Resources.resImages.niveau_suprimer, AddressOf MenuContextuel_Action_Supprimer_Niveau)
        param.Categorie1 = p_Categorie
        param.PanelName1 = p_PanelName
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Removes two lower levels in one click. Each category is paired with its own panel through
    ''' Categorie1/PanelName1 and Categorie2/PanelName2.
    ''' </summary>
    Private Sub MenuContextuel_Items_Suppression_2_SousNiveaux(ByVal p_Categorie1 As String, ByVal p_PanelName1 As String, ByVal p_Categorie2 As String, ByVal p_PanelName2 As String, ByRef p_compteur As Integer)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If p_compteur = 0 AndAlso Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        p_compteur += 1
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0667", "Supprimer les niveaux inférieurs"), My.Resources.resImages.niveau_suprimer, AddressOf MenuContextuel_Action_Supprimer_2_SousNiveaux)
        param.Categorie1 = p_Categorie1
        param.Categorie2 = p_Categorie2
        param.PanelName1 = p_PanelName1
        param.PanelName2 = p_PanelName2
        param.DoubleEffet = False
        it.Tag = param

    End Sub

    ''' <summary>
    ''' Undoes a breakdown. It restores the filter on p_Categorie0 and removes level p_Categorie1.
    ''' DoubleEffet is True because the click combines two effects.
    ''' </summary>
    Private Sub MenuContextuel_Items_Suppression_Decomposition(ByVal p_Categorie0 As String, ByVal p_Categorie1 As String, ByVal p_PanelName1 As String)
        Dim libelleCat As String

        libelleCat = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie0)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        ' This entry always opens its own group, regardless of any removal counter.
        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0668", "Restaurer le filtre précédent sur %1 et supprimer le niveau inférieur", libelleCat), My.Resources.resImages.decomposer_annuler, AddressOf MenuContextuel_Action_Supprimer_Decomposition)
        param.Categorie0 = p_Categorie0
        param.Categorie1 = p_Categorie1
        param.PanelName1 = p_PanelName1
        param.DoubleEffet = True
        it.Tag = param
    End Sub

    ''' <summary>
    ''' Two-level form of the breakdown undo. It carries both lower categories and their panels
    ''' along with the filtered category.
    ''' </summary>
    Private Sub MenuContextuel_Items_Suppression_Decomposition_2_Niveaux(ByVal p_Categorie0 As String, ByVal p_Categorie1 As String, ByVal p_PanelName1 As String, ByVal p_Categorie2 As String, ByVal p_PanelName2 As String)
        Dim libelleCat As String

        libelleCat = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie0)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0669", "Restaurer le filtre précédent sur %1 et supprimer les niveaux inférieurs", libelleCat), My.Resources.resImages.decomposer_annuler, AddressOf MenuContextuel_Action_Supprimer_Decomposition_2_Niveaux)
        param.Categorie0 = p_Categorie0
        param.Categorie1 = p_Categorie1
        param.Categorie2 = p_Categorie2
        param.PanelName1 = p_PanelName1
        param.PanelName2 = p_PanelName2
        param.DoubleEffet = True
        it.Tag = param
    End Sub

    ''' <summary>
    ''' Adds "remove filter on" p_Categorie and appends the category to p_Toutes_Categories, a
    ''' semicolon-separated list that the caller passes to
    ''' MenuContextuel_Items_Annulation_Tous_Filtres_Actifs.
    ''' </summary>
    Private Sub MenuContextuel_Items_Annulation_1_Filtre_Actif(ByVal p_Categorie As String, ByRef p_Toutes_Categories As String, ByRef p_compteur As Integer)
        Dim libelleCategorie As String

        libelleCategorie = _App_Cube.Get_Libelle_Categorie_Condense(p_Categorie)

        Dim param As sMenuCubeParam
        param = New sMenuCubeParam

        If p_compteur = 0 AndAlso Me.cms_Cube.Items.Count > 0 Then Me.cms_Cube.Items.Add("-")

        p_compteur += 1
        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0670", "Supprimer le filtre sur %1", libelleCategorie), My.Resources.resImages.filtre_supprimer, AddressOf MenuContextuel_Action_Retirer_Filtre_Actif)
        param.Categorie0 = p_Categorie
        param.DoubleEffet = False
        it.Tag = param

        ' The first entry replaces whatever the string held before, and later entries append. For
        ' example, calls for "Pays" then "Produit" leave "Pays;Produit".
        If p_compteur = 1 Then
            p_Toutes_Categories = p_Categorie
        Else
            p_Toutes_Categories &= ";" & p_Categorie
        End If

    End Sub

    ''' <summary>
    ''' The Tag here is the plain category list string, not an sMenuCubeParam.
    ''' MenuContextuel_Action_Retirer_Tous_Filtres_Actifs splits that string on ';'.
    ''' </summary>
    Private Sub MenuContextuel_Items_Annulation_Tous_Filtres_Actifs(ByVal p_Toutes_Categories As String)

        Dim it As ToolStripMenuItem = Me.cms_Cube.Items.Add(_oLocal.GetText(Asy.IdRes, "_#0671", "Supprimer tous les filtres"), My.Resources.resImages.filtre_supprimer, AddressOf MenuContextuel_Action_Retirer_Tous_Filtres_Actifs)
        it.Tag = p_Toutes_Categories

    End Sub

#End Region 'Items

#Region "Actions"
    Private Sub MenuContextuel_Action_Ouvrir_Fenetre_Mesures(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Passes True to Formulaire_Ouvrir_Fenetre_Mesures.
        Formulaire_Ouvrir_Fenetre_Mesures(True)

    End Sub

    ''' <summary>
    ''' Copies only non-empty text. Any clipboard exception is caught and ignored, so a failed copy
    ''' has no visible effect.
    ''' </summary>
    Private Sub MenuContextuel_Action_Copier_HeaderBox(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not String.IsNullOrEmpty(_HeaderBoxClic.Text) Then
            Try
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(_HeaderBoxClic.Text)
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the header-box copy, applied to the clicked cell's text.
    ''' </summary>
    Private Sub MenuContextuel_Action_Copier_Cellule(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not String.IsNullOrEmpty(_CellClic.Text) Then
            Try
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(_CellClic.Text)
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the level from the clicked item's Tag and copies the Key.Code of the column header
    ''' item at that level. An empty code copies nothing.
    ''' </summary>
    Private Sub MenuContextuel_Action_Copier_Code_ColumnAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)

        If Not String.IsNullOrEmpty(_ColumnHeaderClic.Items(param.Level).Key.Code) Then
            Try
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(_ColumnHeaderClic.Items(param.Level).Key.Code)
            Catch

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Row-axis twin that reads _RowHeaderClic at the stored level.
    ''' </summary>
    Private Sub MenuContextuel_Action_Copier_Code_RowAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)

        If Not String.IsNullOrEmpty(_RowHeaderClic.Items(param.Level).Key.Code) Then
            Try
                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(_RowHeaderClic.Items(param.Level).Key.Code)
            Catch

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Applies a sort choice. It gets the sort combos for param.Level through
    ''' Formulaire_Get_Combos_Sort, selects the sort name at param.Index, and selects the order from
    ''' the clicked area (0 Asc, 1 Desc).
    ''' </summary>
    Private Sub MenuContextuel_Action_Trier(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim it As VSToolStripAreaMenuItem = sender
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)
        Dim cboName As VSComboBox
        Dim cboOrder As VSComboBox
        cboName = New VSComboBox
        cboOrder = New VSComboBox

        Formulaire_Get_Combos_Sort(param.Level, cboName, cboOrder)

        cboName.SelectedIndex = param.Index
        cboOrder.SelectedIndex = it.AreaIndex

        ' Sort entries are built with DoubleEffet False, so a click from them refreshes the cube.
        If param.DoubleEffet = False Then
            Cube_MiseAJour()
        End If
    End Sub

    ''' <summary>
    ''' Clears both the old and new filter text on the category row, then filters the category with
    ''' an empty new filter. The cube refreshes only if that filtering reports True and DoubleEffet
    ''' is False.
    ''' </summary>
    Private Sub MenuContextuel_Action_Retirer_Filtre_Actif(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)
        Dim Field As String = ""
        Dim AutoFilterNew As String = ""

        Dim dr As dtCubeCategorieRow
        ' Rows.Find uses the table's primary key, so it returns Nothing when the category is not
        ' present; the row fields are then left untouched.
        dr = _dt_CatRef.Rows.Find(param.Categorie0)
        If dr Is Nothing = False Then
            dr.AutoFilterOld = ""
            dr.AutoFilterNew = ""
        End If

        If Cube_Filtrer_Donnees(param.Categorie0, Field, AutoFilterNew) = True Then
            If param.DoubleEffet = False Then Cube_MiseAJour()
        End If
    End Sub

    ''' <summary>
    ''' Clears the filter on every category in the semicolon list from Tag. The result of each
    ''' filter call is not checked, and one refresh runs at the end.
    ''' </summary>
    Private Sub MenuContextuel_Action_Retirer_Tous_Filtres_Actifs(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ArrayToutesCategories() As String
        Dim Field As String
        Dim AutoFilterNew As String = ""
        Dim AutoFilterOld As String = ""
        Dim dr As dtCubeCategorieRow

        ' Split on ';' gives at least one element, so an empty Tag yields one empty name. Find on
        ' that name returns no row unless the key matches it.
        ArrayToutesCategories = sender.tag.ToString.Split(";"c)

        For i1 As Integer = 0 To ArrayToutesCategories.GetUpperBound(0)

            Field = ArrayToutesCategories(i1)

            dr = _dt_CatRef.Rows.Find(Field)
            If dr Is Nothing = False Then
                dr.AutoFilterOld = ""
                dr.AutoFilterNew = ""
            End If

            Cube_Filtrer_Donnees(Field, AutoFilterNew, AutoFilterOld)
        Next

        Cube_MiseAJour()
    End Sub

    ''' <summary>
    ''' Restores a category's previous filter. It saves AutoFilterOld from the row before clearing
    ''' both fields, filters with an empty string, and then reapplies the saved filter.
    ''' </summary>
    Private Sub MenuContextuel_Action_Restaurer_Filtre(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim param As sMenuCubeParam = CType(sender.tag, sMenuCubeParam)
        Dim Field As String = ""
        Dim AutoFilterOld As String = ""

        Dim dr As dtCubeCategorieRow
        dr = _dt_CatRef.Rows.Find(param.Categorie0)
        If dr Is Nothing = False Then
            AutoFilterOld = dr.AutoFilterOld
            dr.AutoFilterOld = ""
            dr.AutoFilterNew = ""
        End If

        ' Both filter calls must return True before the refresh runs. When no row was found, the
        ' saved value stays empty, so both calls filter with an empty string.
        If Cube_Filtrer_Donnees(param.Categorie0, Field, "") = True Then
            If Cube_Filtrer_Donnees(param.Categorie0, Field, AutoFilterOld) = True Then
                If param.DoubleEffet = False Then Cube_MiseAJour()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Include entry for the row axis. It passes False as the second argument to the shared
    ''' row-axis filter routine.
    ''' </summary>
    Private Sub MenuContextuel_Action_Poser_Filtre_Inclure_RowAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        MenuContextuel_Action_Poser_Filtre_RowAxis(sender, False)
    End Sub

    ''' <summary>
    ''' Exclude entry for the row axis. It passes True to the same routine, which is the only
    ''' difference from the include handler.
    ''' </summary>
    Private Sub MenuContextuel_Action_Poser_Filtre_Exclure_RowAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        MenuContextuel_Action_Poser_Filtre_RowAxis(sender, True)
    End Sub

#End Region 'Action
#End Region 'MenuContextuel

End Class
