' Lays out and resets the construction panels of the cube form: the selection filters, the time
' filters and the row and column axis panels. Labels and enabled states are recomputed from the
' checked controls and from `_WinCube.Doc.ConfigTableau`, mainly its fiscal-month and
' day-numbering settings. A reset empties the cube, rebuilds the table of available categories
' from the reference table and clears each of the six axis panels. The six panel names
' `pan_C0`..`pan_R2` map onto `_AxeCol.Cat` and `_AxeRow.Cat` slots 0 to 2. Drag-and-drop handlers
' share `_DragObjectName`: `DragStart` sets it, `DragEnter` and `DragDrop` read it, and `DragDrop`
' clears it.
Imports ReflexCube
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports CalreVo.Common.Tools
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports System.IO.Directory
Imports ReflexClient.Common.Tools
Imports ReflexClient.Common.dsCubeConfig

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Structure: sMenuCubeParam"

    ''' <summary>
    ''' Groups a dimension, a title display mode, a level and an index with three panel names, three
    ''' category names plus `CategorieA`, and a Boolean flag, so these values can be passed around
    ''' as one value-type record.
    ''' </summary>
    Private Structure sMenuCubeParam
        Public Dimension As eCubeDimension
        Public TitleDisplay As eCubeTitleDisplay
        Public Level As Integer
        Public Index As Integer
        Public PanelName0 As String
        Public PanelName1 As String
        Public PanelName2 As String
        Public Categorie0 As String
        Public Categorie1 As String
        Public Categorie2 As String
        Public CategorieA As String
        Public DoubleEffet As Boolean
    End Structure

#End Region

#Region "Enumération: eJetonGelFormulaire"

    ''' <summary>
    ''' The Integer values are set explicitly from 0 to 6, so any stored or compared number keeps
    ''' the same member even if the declarations are reordered.
    ''' </summary>
    Public Enum eJetonGelFormulaire As Integer
        Graph_Configurer = 0
        Graph_Agencer = 1
        Graph_Charger_Controles = 2
        Construction_Deplacer = 3
        Initialiser_Tableau = 4
        Fichier_Lire = 5
        Ouvrir_Fenetre = 6
    End Enum

#End Region

#Region "Membres - Propriétés"

    '=====================================================================================
    ' MEMBRES LIÉS AUX COMPOSANTS
    '-------------------------------------------------------------------------------------

#End Region

#Region "Membres - Evènements dispatchés aux classes plus basses"

    ''' <summary>
    ''' Handler signature for events carrying an `ActionRequestEventArgs`; any method with this
    ''' sender/args shape can be attached.
    ''' </summary>
    Public Delegate Sub Recharger_Liste_DocumentsEventHandler(ByVal sender As Object, ByVal e As ActionRequestEventArgs)

#End Region

#Region "Saisie et Traitement"

#Region "Panneau de Construction: Paramétrage axes et mesures"

#Region "Onglet: Temporel"

    ''' <summary>
    ''' Recomputes the selection tab: the label of the commercial/buyer filter, the read-only state
    ''' and side buttons of each filter box, and the warning icon on the advanced filter button.
    ''' </summary>
    Public Sub Construction_Agencer_Pan_Selection()

        Dim I As Integer

        '-------------------------------------------------------------------------------------
        ' LIBELLE DU FILTRE 'COMMERCIAUX / ACHETEURS'
        '-------------------------------------------------------------------------------------
        If _App_Cube.Config_FiltreAcheteurs Then
            ' The label follows the application-wide buyer-filter setting, not the document, so it
            ' is the same for every cube opened in the session.
            txt_FiltreCommerciauxAcheteurs.LabelText = _oLocal.GetText(Asy.IdRes, "_#0838", "Acheteurs")
        Else
            txt_FiltreCommerciauxAcheteurs.LabelText = _oLocal.GetText(Asy.IdRes, "_#0839", "Commerciaux")
        End If

        '-------------------------------------------------------------------------------------
        ' BOUTONS DE LA ZONE DE FILTRES
        '-------------------------------------------------------------------------------------
        For I = 0 To _ctMaxFiltre

            ' A box whose `Tag` is empty has no category bound to it, so it is locked; a bound box
            ' is editable apart from the company case below.
            If String.IsNullOrEmpty(_tab_txt_Filtre(I).Tag) = False Then

                Select Case _tab_txt_Filtre(I).Tag.ToString
                    Case "cod_societe", "id_societe"
                        ' The company filter is locked only when the form is opened from a company
                        ' record and the box is slot 0. For example, a company tag in slot 2 stays
                        ' editable even in that context.
                        _tab_txt_Filtre(I).ReadOnly = _Contexte_AppelDepuisFicheSociete And (I = 0)
                    Case Else
                        _tab_txt_Filtre(I).ReadOnly = False
                End Select

            Else
                _tab_txt_Filtre(I).ReadOnly = True
            End If

            '------------------------------------------------------------------------------------------
            ' Suppression de l'effet miroir pour les zones de filtre : Actif si non lecture seule
            ' dans "Selections de donnÃ©es"
            '------------------------------------------------------------------------------------------
            _tab_txt_Filtre(I).RbtnEnabled = Not _tab_txt_Filtre(I).ReadOnly
            ' Both side buttons follow the read-only state, so a locked box never offers a button
            ' that would change its value.
            _tab_txt_Filtre(I).Rbtn2Enabled = Not _tab_txt_Filtre(I).ReadOnly

        Next

        ' The warning icon needs both conditions: the SQL complement enabled and non-empty. With
        ' `AndAlso`, `Length` is read only once the complement is known to be enabled.
        If (Me._WinCube.Doc.ConfigTableau.Activer_ComplementSQL = True) AndAlso Me._WinCube.Doc.ConfigTableau.Filtre_ComplementSQL.Length > 0 Then
            Me.btn_FiltreAvance.Image = My.Resources.resImages.Warning
        Else
            Me.btn_FiltreAvance.Image = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the time tab from the current check states and from the fiscal-month and
    ''' day-numbering settings; it only changes controls, never the document.
    ''' </summary>
    Public Sub Construction_Agencer_Pan_Temporel()

        Dim p_Libelle_Dimension As String

        ' Each end-of-range box gets its button as soon as either bound holds text. For example, a
        ' start year typed with an empty end year still enables the end button.
        txt_FiltreAnneeFin.RbtnEnabled = txt_FiltreAnneeDeb.Text.Length > 0 Or txt_FiltreAnneeFin.Text.Length > 0
        txt_FiltreTrimestreFin.RbtnEnabled = txt_FiltreTrimestreDeb.Text.Length > 0 Or txt_FiltreTrimestreFin.Text.Length > 0
        txt_FiltreMoisFin.RbtnEnabled = txt_FiltreMoisDeb.Text.Length > 0 Or txt_FiltreMoisFin.Text.Length > 0
        txt_FiltreSemFin.RbtnEnabled = txt_FiltreSemDeb.Text.Length > 0 Or txt_FiltreSemFin.Text.Length > 0
        txt_FiltreJourFin.RbtnEnabled = txt_FiltreJourDeb.Text.Length > 0 Or txt_FiltreJourFin.Text.Length > 0

        ' The automatic option is usable only with year-to-date checked, and the forced-year box
        ' is usable only with the forced radio selected. The read-only flags below mirror the same
        ' conditions.
        chk_AnneeACeJourAuto.Enabled = chk_AnneeACeJour.Checked
        txt_AnneeRef.Enabled = rad_AnneeRef_Forcee.Checked

        dat_AnneeACeJour.ReadOnly = (chk_AnneeACeJour.Checked = False)
        txt_AnneeRef.ReadOnly = (rad_AnneeRef_Forcee.Checked = False)

        upd_FiltreNbPeriodes.Enabled = chk_FiltreNbPeriodes.Checked
        cbo_FiltreNbPeriodes.Enabled = chk_FiltreNbPeriodes.Checked

        ' With the period count active and set to 0, "current period" is forced on and locked.
        ' With the count inactive, it is forced off and locked. Only a count of 1 or more leaves
        ' the user free to choose.
        If chk_FiltreNbPeriodes.Checked = True Then
            If upd_FiltreNbPeriodes.Value = 0 Then
                chk_FiltrePeriodeEnCours.Enabled = False
                chk_FiltrePeriodeEnCours.Checked = True
            Else
                chk_FiltrePeriodeEnCours.Enabled = True
            End If
        Else
            chk_FiltrePeriodeEnCours.Enabled = False
            chk_FiltrePeriodeEnCours.Checked = False
        End If

        ' The combo index picks the period word inserted in the current-period label: 0 gives year
        ' (or fiscal year when `Exercice_Mois` is non-zero), 1 quarter, 2 month, 3 week. Any other
        ' index, including -1 for no selection, falls to day.
        Select Case cbo_FiltreNbPeriodes.SelectedIndex
            Case 0
                If _WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
                    p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#0840", "l'Année")
                Else
                    p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#1062", "l'Exercice")
                End If
            Case 1 : p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#0841", "le Trimestre")
            Case 2 : p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#0842", "le Mois")
            Case 3 : p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#0843", "la Semaine")
            Case Else : p_Libelle_Dimension = _oLocal.GetText(Asy.IdRes, "_#0844", "le Jour")
        End Select

        ' `%1` in the localized template is replaced by the period word chosen above, e.g. "Et
        ' intégrer le Mois en cours".
        chk_FiltrePeriodeEnCours.Text = _oLocal.GetText(Asy.IdRes, "_#0845", "Et intégrer %1 en cours", p_Libelle_Dimension)

        ' `Exercice_Mois` = 0 selects calendar wording; any other value switches every start label
        ' and the reference-year texts to fiscal-year wording.
        If _WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
            txt_FiltreAnneeDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0970", "De l'année")
            txt_FiltreAnneeFin.LabelText = _oLocal.GetText(Asy.IdRes, "_#0976", "à l'année")
            txt_FiltreTrimestreDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0971", "Du trimestre")
            txt_FiltreMoisDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0972", "Du mois")

            chk_AnneeACeJour.Text = _oLocal.GetText(Asy.IdRes, "_#1063", "Année à ce jour") & " :"
            lbl_AnneeRef.Text = _oLocal.GetText(Asy.IdRes, "_#1126", "L'année de référence 'N' est") & " :"
            rad_AnneeRef_Encours.Text = _oLocal.GetText(Asy.IdRes, "_#1127", "l'année en cours")
            rad_AnneeRef_Forcee.Text = _oLocal.GetText(Asy.IdRes, "_#0840", "l'Année") & " :"
            grp_RefDates.Text = _oLocal.GetText(Asy.IdRes, "_#1698", "Redéfinition de l'année N dans les axes")
            lbl_AideAnneeRef.Text = _oLocal.GetText(Asy.IdRes, "_#1547", "Pour les axes de données tels que 'L'année N' ou 'L'année N-1', vous avez la possibilité de redéfinir l'année N.")
        Else
            txt_FiltreAnneeDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0973", "De l'exercice comptable")
            txt_FiltreAnneeFin.LabelText = _oLocal.GetText(Asy.IdRes, "_#1064", "à l'exercice")
            txt_FiltreTrimestreDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0974", "Du trimestre comptable")
            txt_FiltreMoisDeb.LabelText = _oLocal.GetText(Asy.IdRes, "_#0975", "Du mois comptable")

            chk_AnneeACeJour.Text = _oLocal.GetText(Asy.IdRes, "_#1065", "Exercice à ce jour") & " :"
            lbl_AnneeRef.Text = _oLocal.GetText(Asy.IdRes, "_#1128", "L'exercice de référence 'N' est") & " :"
            rad_AnneeRef_Encours.Text = _oLocal.GetText(Asy.IdRes, "_#1129", "l'Exercice en cours")
            rad_AnneeRef_Forcee.Text = _oLocal.GetText(Asy.IdRes, "_#1062", "l'Exercice") & " :"
            grp_RefDates.Text = _oLocal.GetText(Asy.IdRes, "_#1699", "Redéfinition de l'exercice N dans les axes")
            lbl_AideAnneeRef.Text = _oLocal.GetText(Asy.IdRes, "_#1548", "Pour les axes de données tels que 'L'exercice N' ou 'L'exercice N-1', vous avez la possibilité de redéfinir l'exercice N.")
        End If

        ' The quarter and month end labels have no fiscal variant, so they are set once after the
        ' branch.
        txt_FiltreTrimestreFin.LabelText = _oLocal.GetText(Asy.IdRes, "_#0977", "au trimestre")
        txt_FiltreMoisFin.LabelText = _oLocal.GetText(Asy.IdRes, "_#0978", "au mois")

        ' `Val` turns empty or non-numeric text into 0 before `CInt`, so the month lookup always
        ' receives an integer.
        lbl_MoisDeb.Text = _WinCube.Get_Libelle_Mois_Comptable(CInt(Val(txt_FiltreMoisDeb.BoxText)))
        lbl_MoisFin.Text = _WinCube.Get_Libelle_Mois_Comptable(CInt(Val(txt_FiltreMoisFin.BoxText)))

        ' Day numbering sets the upper bound of both day boxes and the help text: 0 gives day of
        ' year (max 366), 1 gives day of month (max 31), any other value gives day of week (max 7,
        ' Monday = 1).
        Select Case _WinCube.Doc.ConfigTableau.Numerotation_Jours
            Case 0
                txt_FiltreJourDeb.MaxValue = 366
                txt_FiltreJourFin.MaxValue = 366
                lbl_AideFiltreJour.Text = "(" & _oLocal.GetText(Asy.IdRes, "_#0846", "Jour dans l'année") & " : 1-->366)"
            Case 1
                txt_FiltreJourDeb.MaxValue = 31
                txt_FiltreJourFin.MaxValue = 31
                lbl_AideFiltreJour.Text = "(" & _oLocal.GetText(Asy.IdRes, "_#0847", "Jour dans le mois") & " : 1-->31)"
            Case Else
                txt_FiltreJourDeb.MaxValue = 7
                txt_FiltreJourFin.MaxValue = 7
                lbl_AideFiltreJour.Text = "(" & _oLocal.GetText(Asy.IdRes, "_#0848", "Jour dans la semaine") & " : 1-->7; " & _oLocal.GetText(Asy.IdRes, "_#0849", "Lundi") & "=1; " & _oLocal.GetText(Asy.IdRes, "_#0850", "Dimanche") & "=7)"
        End Select

        ' Clamps values left over from a wider numbering. For example, 45 entered under
        ' day-of-year becomes 31 after switching to day-of-month. An empty box reads as 0 and is
        ' never changed.
        If Val(txt_FiltreJourDeb.BoxText) > txt_FiltreJourDeb.MaxValue Then
            txt_FiltreJourDeb.BoxText = CStr(txt_FiltreJourDeb.MaxValue)
        End If

        If Val(txt_FiltreJourFin.BoxText) > txt_FiltreJourFin.MaxValue Then
            txt_FiltreJourFin.BoxText = CStr(txt_FiltreJourFin.MaxValue)
        End If

    End Sub

    ''' <summary>
    ''' Copies the reference-year choice from the radio buttons and the text box into the document
    ''' configuration.
    ''' </summary>
    Public Sub Construction_Definir_AnneeRef()

        'Lorsqu'elle est sélectionnée, elle prime sur l'éventuelle sélection 'Année à ce jour' existante.
        _WinCube.Doc.ConfigTableau.AnneeRef_Forcee = rad_AnneeRef_Forcee.Checked

        If rad_AnneeRef_Forcee.Checked Then

            'Forçage de la nouvelle année de référence
            _WinCube.Doc.ConfigTableau.AnneeRef = CInt(Val(txt_AnneeRef.BoxText))

            ' A forced year that reads as 0 (empty or non-numeric text) cancels the forcing, so
            ' the configuration falls back to the non-forced state.
            If (_WinCube.Doc.ConfigTableau.AnneeRef = 0) Then
                _WinCube.Doc.ConfigTableau.AnneeRef_Forcee = False
            End If

        Else

            'Aucun forçage d'année de référence: année en cours.
            _WinCube.Doc.ConfigTableau.AnneeRef = Nothing

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns the whole construction state to empty: the cube contents, the available categories,
    ''' the selected measures, the six axis panels, the report checkboxes, the line limits and the
    ''' default measure. It then rearranges the panel and clears the cube selection.
    ''' </summary>
    Public Sub Construction_RAZ()

        Dim R As DataRow

        '-------------------------------------------------------------------------------------
        ' VIDAGE ET RAFRAICHISSEMENT DU CUBE 
        '-------------------------------------------------------------------------------------
        _oCube.Clear()
        ' The cube is cleared and redrawn before its hosting panel is refreshed, so the panel
        ' shows the empty cube.
        _oCube.Refresh()

        pan_Cube.Refresh()

        '-------------------------------------------------------------------------------------
        ' RÉINITIALISATION DES PANNEAUX DE CONSTRUCTION: axes et mesures
        '-------------------------------------------------------------------------------------
        _dt_CatDispo = New dtCubeCategorieDataTable
        ' A fresh table is filled row by row from `_dt_CatRef` with `ImportRow`, so later removals
        ' from the available list leave the reference table untouched.
        _dt_CatDispo.TableName = "_dt_CatDispo"

        For Each R In _dt_CatRef.Rows
            _dt_CatDispo.ImportRow(R)
        Next
        ' The selected-measure table is recreated empty, while the full selection is dropped to
        ' `Nothing` rather than emptied.
        _dt_MesureSelect = New dtCubeMesureSelectDataTable
        _dt_MesureSelectFull = Nothing

        '-------------------------------------------------------------------------------------
        ' RAZ DES PANNEAUX et Re-Disponibilité dans le TreeView "Dispo"
        '-------------------------------------------------------------------------------------

        Construction_RAZ_Categorie_Axe("pan_C0")
        ' Each panel is reset through the same helper, which also restores its node colour in the
        ' available tree and clears its decomposition flag.
        Construction_RAZ_Categorie_Axe("pan_C1")
        Construction_RAZ_Categorie_Axe("pan_C2")
        Construction_RAZ_Categorie_Axe("pan_R0")
        Construction_RAZ_Categorie_Axe("pan_R1")
        Construction_RAZ_Categorie_Axe("pan_R2")

        _AxeCol.Chk_Sum_Report.Checked = False
        _AxeCol.Chk_Cum_Report.Checked = False
        _AxeRow.Chk_Sum_Report.Checked = False

        ' All three line-limit levels return to "not limited" with a limit of 50, and ranking and
        ' "decompose others" are switched off.
        With _WinCube.Doc.ConfigTableau
            .Classement = False
            .LimiterLignes = False
            .Limite_NbLignes = 50
            .DecomposerAutres = False
            .LimiterLignes_1 = False
            .Limite_NbLignes_1 = 50
            .DecomposerAutres_1 = False
            .LimiterLignes_2 = False
            .Limite_NbLignes_2 = 50
        End With

        ' The default measure becomes the `FieldName` of the first reference measure row, so
        ' `_dt_MesureRef` must hold at least one row when a reset runs.
        _WinCube.Doc.ConfigTableau.DefaultMeasure = Me._dt_MesureRef(0)("FieldName")

        '-------------------------------------------------------------------------------------
        ' RÉINITIALISATION DES CONTRÔLES LIÉS AUX DIMENSIONS
        '-------------------------------------------------------------------------------------
        Construction_Agencer_Pan_Construction()
        ' Arrangement runs before the selection is cleared, so the controls match the emptied axes
        ' when the selection is redrawn.
        Cube_Effacer_Selection()

        lbl_Message_Cube.Text = ""
        lbl_Message_Cube.Visible = False

    End Sub

    '=====================================================================================
    ' REINITIALISATION DES CONTROLES RELATIFS A UNE CATEGORIE DE LA DIMENSION
    ' PARAMETRE IN     : p_PanelName : String
    ' PARAMETRE OUT    : []          CtlPanelCategorieCube
    '-------------------------------------------------------------------------------------
    Private Function Construction_RAZ_Categorie_Axe(ByVal p_PanelName As String) As CtlPanelCategorieCube
        '-------------------------------------------------------------------------------------
        ' DECLARATION DES VARIABLES
        '-------------------------------------------------------------------------------------
        Dim p_ctlPanel As New CtlPanelCategorieCube

        ' The shared drag-drop fields start at 0/False. They then receive the panel's sort-name
        ' index (only when that combo is visible), its sort-order index and its highlight state,
        ' captured before `RAZ` wipes the panel.
        _DragDrop_SortName_Index = 0
        _DragDrop_SortOrder_Index = 0
        _DragDrop_Barre_Checked = False

        p_ctlPanel = Formulaire_Get_Panel(p_PanelName)

        ' The search runs through all levels of the available tree using the panel's field name as
        ' the node key. Only the first match has its background colour reset to the default.
        Dim t_Nodes() As TreeNode = tvw_Disponible.Nodes.Find(p_ctlPanel.FieldName, True)

        If t_Nodes.Length > 0 Then
            t_Nodes(0).BackColor = Nothing
        End If

        If p_ctlPanel.CboSortNameVisible Then _DragDrop_SortName_Index = p_ctlPanel.cbo_SortName.SelectedIndex
        _DragDrop_SortOrder_Index = p_ctlPanel.cbo_SortOrder.SelectedIndex
        _DragDrop_Barre_Checked = p_ctlPanel.chk_Highlight.Checked

        '-------------------------------------------------------------------------------------
        ' REINITIALISATION DU CONTROLE GRAPHIQUE
        '-------------------------------------------------------------------------------------      
        p_ctlPanel.RAZ()

        ' The decomposition flag is cleared only for panels already registered in the dictionary;
        ' no entry is added for others.
        If _dic_Flag_Decomposition.ContainsKey(p_PanelName) Then
            _dic_Flag_Decomposition.Item(p_PanelName) = False
        End If

        Return p_ctlPanel

    End Function

    ''' <summary>
    ''' Maps the six fixed panel names to the column and row axis category slots 0 to 2. Any other
    ''' name, including an empty one, returns `Nothing`.
    ''' </summary>
    Private Function Formulaire_Get_Panel(ByVal p_PanelName As String) As CtlPanelCategorieCube

        Select Case p_PanelName

            Case "pan_C0" : Return _AxeCol.Cat(0)
            Case "pan_C1" : Return _AxeCol.Cat(1)
            Case "pan_C2" : Return _AxeCol.Cat(2)
            Case "pan_R0" : Return _AxeRow.Cat(0)
            Case "pan_R1" : Return _AxeRow.Cat(1)
            Case "pan_R2" : Return _AxeRow.Cat(2)
            Case Else : Return Nothing

        End Select

    End Function

    '=====================================================================================
    ' Retourne le panel associé à un niveau de dimension de la grille d'axes du Cube.
    '   Le niveau de dimension est défini par son numéro d'ordre (p_LevelIndex)
    '   La dimension est fonction du 1er paramètre (p_Dimension) : ligne ou colonne
    ' PARAMETRES IN    : 
    '                    p_Dimension         : eCubeDimension
    '                    p_LevelIndex        : Integer
    ' PARAMETRE OUT    : []          CtlPanelCategorieCube
    '-------------------------------------------------------------------------------------
    Public Function Formulaire_Get_Panel_ByLevelIndex(ByVal p_Dimension As eCubeDimension, ByVal p_LevelIndex As Integer) As CtlPanelCategorieCube

        '-------------------------------------------------------------------------------------
        ' DECLARATION DES VARIABLES
        '-------------------------------------------------------------------------------------
        Dim p_Panel As CtlPanelCategorieCube
        ' The level count is taken from the highest filled slot: a filled slot 2 counts as 3
        ' levels even if slot 1 is empty, and a filled slot 1 counts as 2 regardless of slot 0.
        Dim NbLevels As Integer

        '-------------------------------------------------------------------------------------
        ' CONTRÔLE DE PARAMETRES
        '-------------------------------------------------------------------------------------      
        If p_Dimension = eCubeDimension.Col Then
            If _AxeCol.Cat(2).IsFilled Then
                NbLevels = 3
            ElseIf _AxeCol.Cat(1).IsFilled Then
                NbLevels = 2
            Else
                NbLevels = 1
            End If
        Else
            If _AxeRow.Cat(2).IsFilled Then
                NbLevels = 3
            ElseIf _AxeRow.Cat(1).IsFilled Then
                NbLevels = 2
            Else
                NbLevels = 1
            End If
        End If

        ' Trace of the mapping. With 3 levels, index 0, 1 and 2 give slots 0, 1 and 2. With 2
        ' levels, index 0 and 1 both give slot 0 and index 2 or more gives slot 1. With 1 level,
        ' index 1 gives slot 1 and index 2 or more gives slot 0.
        Select Case p_LevelIndex

            Case 0
                p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(0), _AxeRow.Cat(0))

            Case 1
                If NbLevels = 2 Then
                    p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(0), _AxeRow.Cat(0))
                Else
                    p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(1), _AxeRow.Cat(1))
                End If

            Case Else
                Select Case NbLevels
                    Case 1 : p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(0), _AxeRow.Cat(0))
                    Case 2 : p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(1), _AxeRow.Cat(1))
                    Case Else : p_Panel = IIf(p_Dimension = eCubeDimension.Col, _AxeCol.Cat(2), _AxeRow.Cat(2))
                End Select

        End Select

        Return p_Panel

    End Function

    '#### SUB 'Formulaire_Get_Combos_Sort' -------------------------------------------------
    '
    '----------------------------------------------------------------------------------------
    Private Sub Formulaire_Get_Combos_Sort(ByVal p_LevelIndex As Integer, _
                                           ByRef p_cbo_SortName As VSComboBox, _
                                           ByRef p_cbo_SortOrder As VSComboBox)

        ' Returns, through the two `ByRef` arguments, the sort combos of a row-axis panel. It uses
        ' the same index-to-slot mapping as the function above, but takes the level count from the
        ' cube's row axis rather than from the filled panels.
        Select Case p_LevelIndex

            Case 0

                p_cbo_SortName = _AxeRow.Cat(0).cbo_SortName
                p_cbo_SortOrder = _AxeRow.Cat(0).cbo_SortOrder

            Case 1

                Select Case _oCube.RowAxis.NbLevels
                    Case 2
                        p_cbo_SortName = _AxeRow.Cat(0).cbo_SortName
                        p_cbo_SortOrder = _AxeRow.Cat(0).cbo_SortOrder
                    Case Else
                        p_cbo_SortName = _AxeRow.Cat(1).cbo_SortName
                        p_cbo_SortOrder = _AxeRow.Cat(1).cbo_SortOrder
                End Select

            Case Else
                '#### (2) => 3 ou + niveaux ----------------------------------------------------------
                Select Case _oCube.RowAxis.NbLevels
                    Case 1
                        p_cbo_SortName = _AxeRow.Cat(0).cbo_SortName
                        p_cbo_SortOrder = _AxeRow.Cat(0).cbo_SortOrder
                    Case 2
                        p_cbo_SortName = _AxeRow.Cat(1).cbo_SortName
                        p_cbo_SortOrder = _AxeRow.Cat(1).cbo_SortOrder
                    Case Else
                        p_cbo_SortName = _AxeRow.Cat(2).cbo_SortName
                        p_cbo_SortOrder = _AxeRow.Cat(2).cbo_SortOrder
                End Select

        End Select

    End Sub

#Region "Glisser-déposer des panneaux"

    ''' <summary>
    ''' Starts a drag from a filled axis panel with the left button. The panel's name goes into
    ''' `_DragObjectName` so the enter and drop handlers know the source, and the field name is the
    ''' dragged string payload.
    ''' </summary>
    Private Sub pan_xx_DragStart(ByVal sender As Object, ByVal e As MouseEventArgs)

        Dim p_Panel As CtlPanelCategorieCube = CType(sender, CtlPanelCategorieCube)

        ' Highlights are cleared first, so only the source panel is shown in light blue while it
        ' is dragged.
        Formulaire_Unselect_Panels()

        If e.Button = MouseButtons.Left AndAlso p_Panel.FieldName <> "" Then
            _DragObjectName = p_Panel.Name
            sender.BackColor = Color.LightBlue
            p_Panel.DoDragDrop(p_Panel.FieldName, DragDropEffects.Copy Or DragDropEffects.Move)
        End If

    End Sub

    Private Sub pan_xx_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)

        Dim p_Panel As CtlPanelCategorieCube = CType(sender, CtlPanelCategorieCube)

        ' The source recorded at drag start decides the move: from the available tree it is a new
        ' placement, from another panel it is a move between axes. Any other source is ignored.
        If _DragObjectName = "tvw_Disponible" Then
            Construction_Deplacer_DispoVersAxe(CStr(e.Data.GetData("System.String")), p_Panel)
        ElseIf _DragObjectName.StartsWith("pan_") Then
            Construction_Deplacer_AxeVersAxe(CStr(e.Data.GetData("System.String")), p_Panel)
        End If

        ' Clearing the source name after the drop keeps a later drag from another control from
        ' being treated as a panel move.
        Formulaire_Unselect_Panels()
        _DragObjectName = ""

    End Sub

    ''' <summary>
    ''' Decides whether the dragged field may enter a column panel. When the source is a row panel
    ''' and the target already holds a field, the drop becomes a swap, so the target's field must
    ''' also be allowed into the source row panel.
    ''' </summary>
    Private Sub pan_Cx_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)

        Dim p_Panel As CtlPanelCategorieCube = CType(sender, CtlPanelCategorieCube)

        ' The payload is read as a string field name; the same name is then checked against this
        ' target panel before any highlighting.
        If Construction_AutoriserDeplacement_VersColonne(CStr(e.Data.GetData("System.String")), p_Panel) Then
            If _DragObjectName.StartsWith("pan_R") AndAlso p_Panel.FieldName.Length > 0 Then
                If Construction_AutoriserDeplacement_VersLigne(p_Panel.FieldName, Formulaire_Get_Panel(_DragObjectName)) Then
                    e.Effect = DragDropEffects.Move
                    sender.BackColor = Color.LightBlue
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.Move
                sender.BackColor = Color.LightBlue
            End If
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the column check for row panels. A filled target dragged onto from a column panel
    ''' requires the target's field to be accepted back into that column panel.
    ''' </summary>
    Private Sub pan_Rx_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs)

        Dim p_Panel As CtlPanelCategorieCube = CType(sender, CtlPanelCategorieCube)

        If Construction_AutoriserDeplacement_VersLigne(CStr(e.Data.GetData("System.String")), p_Panel) Then
            If _DragObjectName.StartsWith("pan_C") AndAlso p_Panel.FieldName.Length > 0 Then
                If Construction_AutoriserDeplacement_VersColonne(p_Panel.FieldName, Formulaire_Get_Panel(_DragObjectName)) Then
                    e.Effect = DragDropEffects.Move
                    sender.BackColor = Color.LightBlue
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.Move
                sender.BackColor = Color.LightBlue
            End If
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' Leaving a panel removes every highlight, so a refused or abandoned target does not stay
    ''' light blue.
    ''' </summary>
    Private Sub pan_xx_DragLeave(ByVal sender As Object, ByVal e As EventArgs)
        Formulaire_Unselect_Panels()
    End Sub

#End Region

#Region "Filtres"

    ''' <summary>
    ''' Replaces the caller's `DataSet` with a new one holding one table of three code/label rows.
    ''' The first two rows use the same localized yes and no text for both code and label; the last
    ''' has a single-space code labelled "indifférent".
    ''' </summary>
    Private Sub Construction_Remplir_Liste_CodeLibelle_Boolean(ByRef ds As DataSet)

        Dim R As DataRow

        ds = New DataSet
        ds.Tables.Add("boolean")
        ds.Tables(0).Columns.Add("code")
        ds.Tables(0).Columns.Add("libelle")

        R = ds.Tables(0).NewRow
        R("code") = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
        R("libelle") = _oLocal.GetText(Asy.IdRes, "_#0819", "OUI")
        ds.Tables(0).Rows.Add(R)

        R = ds.Tables(0).NewRow
        R("code") = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
        R("libelle") = _oLocal.GetText(Asy.IdRes, "_#0946", "NON")
        ds.Tables(0).Rows.Add(R)

        R = ds.Tables(0).NewRow
        ' A space rather than an empty string is stored as the code of the "indifférent" row.
        R("code") = " "
        R("libelle") = _oLocal.GetText(Asy.IdRes, "_#0851", "indifférent")
        ds.Tables(0).Rows.Add(R)

    End Sub

    ''' <summary>
    ''' Unbinds a filter box from its category by emptying label, value and `Tag`. With an empty
    ''' `Tag`, the rearrangement that follows makes the box read-only; a recalculation request is
    ''' then raised.
    ''' </summary>
    Private Sub Construction_RAZ_Filtre_Categorie(ByVal p_TextBox As VSFilterTextBox)

        p_TextBox.LabelText = ""
        p_TextBox.BoxText = ""
        p_TextBox.Tag = ""
        p_TextBox.LbtnVisible = True
        p_TextBox.RbtnVisible = True

        Construction_Agencer_Pan_Selection()
        Formulaire_Demande_Recalcul()

    End Sub

    ''' <summary>
    ''' Clears only the filter value and keeps the category binding. The box is rearranged and a
    ''' recalculation is requested so the cube reflects the removed filter.
    ''' </summary>
    Private Sub Construction_RAZ_Filtre_Valeur(ByVal p_TextBox As VSFilterTextBox)

        p_TextBox.BoxText = ""

        Construction_Agencer_Pan_Selection()
        Formulaire_Demande_Recalcul()

    End Sub

#End Region

#End Region

#End Region


End Class
