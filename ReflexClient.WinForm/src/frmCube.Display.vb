' Handles the display side of the cube form: opening the window, showing or hiding side panels,
' the export button, the period and sales-stage combos, and setting up the chart panel. The
' toolbar toggle buttons are the source of truth for panel visibility; the two
' Formulaire_Gerer_Affichage_Panels_ methods copy their state onto the panels and menu checks. Any
' change to the table goes through Formulaire_Demande_Recalcul, which disables export and resets
' the chart side through Graph_Configurer(False). Chart setup flows Graph_Configurer →
' Graph_Selectionner → Graph_Agencer → Graph_Agencer_Axes_et_Mesures → Graph_Charger_Combobox_Axes
' → Graph_Fill_cbo_Axe, all reading _WinCube.Doc.ConfigGraphique and the item selected in
' _dic_Graph. Graph_Initialiser must run before any other Graph_ method, because it creates
' flp_Graph_Buttons and both chart dictionaries.
#Region "Imports"

Imports ReflexClient.AppLayer
Imports ReflexClient.AppLayer.Common
Imports ReflexClient.Common
Imports ReflexClient.WinForm.WinType
Imports ReflexClient.WinForm.WinLib
Imports CalreVo.Controls
Imports System.Windows.Forms.DataVisualization.charting

#End Region

Partial Public Class frmCube
    Inherits System.Windows.Forms.Form


#Region "Formulaire - Affichage"

    ''' <summary>
    ''' Shows the form without calculating: the Construction panel is open and every other panel is
    ''' closed. Setting Checked raises CheckedChanged only when the value actually changes, so the
    ''' two panel methods are called explicitly afterwards to make sure the panels match the
    ''' buttons.
    ''' </summary>
    Public Sub Formulaire_Afficher(p_Maximiser As Boolean)
        btn_ts_ChoixPanel_Construction.Checked = True
        btn_ts_ChoixPanel_Selection.Checked = False
        btn_ts_ChoixPanel_FiltresTemporels.Checked = False
        btn_ts_ChoixPanelGraphique_Construction.Checked = False

        Formulaire_Gerer_Affichage_Panels_Tableau()
        Formulaire_Gerer_Affichage_Panels_Graphique()

        If p_Maximiser Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        End If
        MyBase.Show()
        Me.BringToFront()

        Construction_Deplier_Treeview_Categories()
    End Sub

    ''' <summary>
    ''' Runs the opening calculation, then shows the form always maximized. On success it reopens
    ''' the saved tab and closes the table panels to leave room for the result. On failure it stays
    ''' on the table tab with the Construction panel open, so the user can build the cube.
    ''' </summary>
    Public Sub Formulaire_CalculerEtAfficher()
        Try
            If Cube_Calculer_a_l_Ouverture() Then
                ' An Onglet_Ouvert value of 2 selects the chart tab; any other value falls back to
                ' the table tab.
                If _WinCube.Doc.Onglet_Ouvert = 2 Then
                    ongr_Principal.SelectedTab = ong_Graphique
                    ' The saved chart is selected and its controls are laid out before
                    ' Graph_Calculer runs, so the calculation works on the selected chart.
                    Graph_Selectionner(_WinCube.Doc.ConfigGraphique.Id_Graphique)
                    Graph_Calculer()
                Else
                    ongr_Principal.SelectedTab = ong_Tableau
                End If

                btn_ts_ChoixPanel_Construction.Checked = False
                btn_ts_ChoixPanel_Selection.Checked = False
                btn_ts_ChoixPanel_FiltresTemporels.Checked = False
            Else
                ongr_Principal.SelectedTab = ong_Tableau
                btn_ts_ChoixPanel_Construction.Checked = True
                btn_ts_ChoixPanel_Selection.Checked = False
                btn_ts_ChoixPanel_FiltresTemporels.Checked = False
            End If

            ' The chart construction panel is closed on both paths, whatever the result of the
            ' calculation.
            btn_ts_ChoixPanelGraphique_Construction.Checked = False

            Formulaire_Gerer_Affichage_Panels_Tableau()
            Formulaire_Gerer_Affichage_Panels_Graphique()

            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            MyBase.Show()
            Me.BringToFront()

            Construction_Deplier_Treeview_Categories()

        Catch ex As Exception
            ' Any exception, including one from the calculation, only produces an error message.
            ' The form keeps whatever state it had reached and may not have been shown.
            _WinBox.AffMsg_Erreur(ex.Message, "")
        End Try
    End Sub

#End Region

#Region "Formulaire - Gestion des modifications du tableau"

    ''' <summary>
    ''' Marks the table as needing recalculation and disables export. Graph_Configurer(False) then
    ''' selects no chart and disables the chart controls until a new calculation re-enables them.
    ''' </summary>
    Public Sub Formulaire_Demande_Recalcul()
        _WinCube.RecalculerTableau = True
        Formulaire_Signaler_Modification()
        bar_Status_Msg.Text = ""
        Formulaire_Export_Autoriser(False)
        Graph_Configurer(False)
    End Sub

    ''' <summary>
    ''' Only the first change calls Formulaire_Agencer; later calls do nothing until TableauModifie
    ''' is set back to False.
    ''' </summary>
    Public Sub Formulaire_Signaler_Modification()
        If Not _WinCube.TableauModifie Then
            _WinCube.TableauModifie = True
            Formulaire_Agencer()
        End If
    End Sub

#End Region


#Region "Formulaire - Actions"

    ''' <summary>
    ''' Keeps the menu entry and the toolbar button enabled or disabled together.
    ''' </summary>
    Private Sub Formulaire_Export_Autoriser(p_Autoriser As Boolean)
        mnu_ExportTableur.Enabled = p_Autoriser
        btn_ts_Actions_ExportTableur.Enabled = p_Autoriser
    End Sub

    ''' <summary>
    ''' Records the chosen export type, then copies the text, tooltip and image of the dropdown item
    ''' whose Tag equals that type onto the split button and the menu entry. If no item matches, the
    ''' type is still recorded but the button and menu keep their previous look.
    ''' </summary>
    Private Sub Formulaire_Export_Selectionner(p_Id_Export As dicTypeExportFichier.eTypeExportFichier)
        _WinCube.dicTypeExportFichier.Select(p_Id_Export)

        btn_ts_Actions_ExportTableur.HideDropDown()

        For Each oTsi As ToolStripItem In btn_ts_Actions_ExportTableur.DropDownItems
            If oTsi.Tag = p_Id_Export Then
                btn_ts_Actions_ExportTableur.Text = oTsi.Text
                btn_ts_Actions_ExportTableur.ToolTipText = oTsi.ToolTipText
                btn_ts_Actions_ExportTableur.Image = oTsi.Image

                ' For Aucun the menu shows the item text as is; otherwise the text is prefixed by
                ' the localized word, e.g. an item "X" gives "Export X" with the default text.
                If p_Id_Export = dicTypeExportFichier.eTypeExportFichier.Aucun Then
                    mnu_ExportTableur.Text = btn_ts_Actions_ExportTableur.Text
                Else
                    mnu_ExportTableur.Text = _oLocal.GetText(Asy.IdRes, "_#1736", "Export") _
                                           & " " _
                                           & btn_ts_Actions_ExportTableur.Text
                End If
                mnu_ExportTableur.Image = btn_ts_Actions_ExportTableur.Image
                Exit For
            End If
        Next
    End Sub

#End Region


#Region "Formulaire - Filtres période"

    Private Sub Formulaire_Unselect_Panels()
        _AxeCol.Unselect()
        _AxeRow.Unselect()
    End Sub

    Private Sub Formulaire_Charger_Combo_Periode()
        ' The index is read before Clear and put back afterwards. This relies on both variants
        ' keeping the same item order: years or fiscal years, then
        ' quarters, months, weeks, days.
        Dim iSelectedIndex As Integer = cbo_FiltreNbPeriodes.SelectedIndex
        Static bFirstExercice As Boolean = False

        ' _FormulaireCharge is cleared while the list is rebuilt and its index reset, then
        ' restored. Code that checks it therefore sees the form as not loaded during these
        ' changes.
        Dim bSave_FormulaireCharge As Boolean = _FormulaireCharge
        _FormulaireCharge = False

        ' The list is rebuilt only when the fiscal-year mode differs from the one recorded in the
        ' Static flag, which persists for this form instance. Example: Exercice_Mois = 3 with the
        ' flag False rebuilds with "Exercices" first and sets the flag True. A later call with
        ' Exercice_Mois = 3 leaves the list alone, and going back to 0 rebuilds with "Années".
        If _WinCube.Doc Is Nothing OrElse bFirstExercice <> (_WinCube.Doc.ConfigTableau.Exercice_Mois > 0) Then

            cbo_FiltreNbPeriodes.Items.Clear()

            If _WinCube.Doc Is Nothing OrElse _WinCube.Doc.ConfigTableau.Exercice_Mois = 0 Then
                cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#0575", "Années"))
                bFirstExercice = False
            Else
                cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#1059", "Exercices"))
                bFirstExercice = True
            End If

            cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#0686", "Trimestres"))
            cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#0687", "Mois"))
            cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#0753", "Semaines"))
            cbo_FiltreNbPeriodes.Items.Add(item:=_oLocal.GetText(Asy.IdRes, "_#0792", "Jours"))
        End If


        ' -1 means nothing was selected, and the first entry (years or fiscal years) is used.
        If iSelectedIndex = -1 Then
            cbo_FiltreNbPeriodes.SelectedIndex = 0
        Else
            cbo_FiltreNbPeriodes.SelectedIndex = iSelectedIndex
        End If

        _FormulaireCharge = bSave_FormulaireCharge
    End Sub


    ''' <summary>
    ''' Returns False and shows an error when the cached crmp_etape_vente table has no rows, leaving
    ''' the combo unbound. Otherwise it binds the combo to that table, showing lib_etape_vente and
    ''' returning num_ordre as the value, and returns True.
    ''' </summary>
    Private Function Formulaire_Charger_Combo_Opport_Etape() As Boolean
        If _oBaseCliente.Cache.ds_EtapeVente.crmp_etape_vente.Count = 0 Then
            _WinBox.AffMsg_Erreur(_oLocal.GetText(Asy.IdRes, "_#1388", "Vous devez configurer les opportunités avant de pouvoir utiliser ce cube."), "")
            Formulaire_Charger_Combo_Opport_Etape = False
        Else
            cbo_Opport_Etape.DataSource = _oBaseCliente.Cache.ds_EtapeVente.crmp_etape_vente
            cbo_Opport_Etape.DisplayMember = ("lib_etape_vente")
            cbo_Opport_Etape.ValueMember = ("num_ordre")
            cbo_Opport_Etape.Item0ForeColor = Color.Black
            Formulaire_Charger_Combo_Opport_Etape = True
        End If
    End Function

#End Region

#Region "Affichage panels"

    ''' <summary>
    ''' In consultation mode the Construction and Selection2 panels stay hidden whatever their
    ''' buttons say, and their menu checks are left as they were. Selection1 follows its button in
    ''' every mode.
    ''' </summary>
    Private Sub Formulaire_Gerer_Affichage_Panels_Tableau()
        If _WinCube.ModeConsultation Then
            pan_Construction.Visible = False
            pan_Selection2.Visible = False
        Else
            pan_Construction.Visible = btn_ts_ChoixPanel_Construction.Checked
            mnu_PanConstruction.Checked = btn_ts_ChoixPanel_Construction.Checked
            pan_Selection2.Visible = btn_ts_ChoixPanel_FiltresTemporels.Checked
            mnu_PanSelection2.Checked = btn_ts_ChoixPanel_FiltresTemporels.Checked
        End If

        pan_Selection1.Visible = btn_ts_ChoixPanel_Selection.Checked
        mnu_PanSelection1.Checked = btn_ts_ChoixPanel_Selection.Checked
    End Sub

    Private Sub Formulaire_Gerer_Affichage_Panels_Graphique()
        pan_Graph.Visible = btn_ts_ChoixPanelGraphique_Construction.Checked
        mnu_PanGraphique.Checked = btn_ts_ChoixPanelGraphique_Construction.Checked

        ' When the current chart has annotations, the chart is recalculated after showing or
        ' hiding pan_Graph. DoEvents first lets queued window messages, such as the resize caused
        ' by the panel change, be processed.
        If _iChart IsNot Nothing Then
            If _iChart.Contient_Annotations Then  'c'est plutôt un formatage à restaurer
                Windows.Forms.Application.DoEvents()
                Graph_Calculer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Construction, Selection and FiltresTemporels work as a group with at most one checked.
    ''' Checking one unchecks the others, and each uncheck raises that button's own handler, so the
    ''' panel update can run several times per click. Unchecking the checked button leaves no table
    ''' panel open.
    ''' </summary>
    Private Sub btn_ts_ChoixPanel_Construction_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles btn_ts_ChoixPanel_Construction.CheckedChanged
        If btn_ts_ChoixPanel_Construction.Checked Then
            btn_ts_ChoixPanel_Selection.Checked = False
            btn_ts_ChoixPanel_FiltresTemporels.Checked = False
        End If
        Formulaire_Gerer_Affichage_Panels_Tableau()
    End Sub

    Private Sub btn_ts_ChoixPanel_Selection_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles btn_ts_ChoixPanel_Selection.CheckedChanged
        If btn_ts_ChoixPanel_Selection.Checked Then
            btn_ts_ChoixPanel_Construction.Checked = False
            btn_ts_ChoixPanel_FiltresTemporels.Checked = False
        End If
        Formulaire_Gerer_Affichage_Panels_Tableau()
    End Sub

    Private Sub btn_ts_ChoixPanel_FiltresTemporels_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles btn_ts_ChoixPanel_FiltresTemporels.CheckedChanged
        If btn_ts_ChoixPanel_FiltresTemporels.Checked Then
            btn_ts_ChoixPanel_Selection.Checked = False
            btn_ts_ChoixPanel_Construction.Checked = False
        End If
        Formulaire_Gerer_Affichage_Panels_Tableau()
    End Sub

    Private Sub btn_ts_ChoixPanel_Graphique_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles btn_ts_ChoixPanelGraphique_Construction.CheckedChanged
        Formulaire_Gerer_Affichage_Panels_Graphique()
    End Sub

#End Region

#Region "Graphique - Initialiser"

    ''' <summary>
    ''' Creates the strip panel docked inside pan_Graph_Buttons and the group and chart dictionaries
    ''' built from _oBag. The tree and the buttons are then loaded from them, so this order must be
    ''' kept.
    ''' </summary>
    Private Sub Graph_Initialiser()
        flp_Graph_Buttons = New CtlPanelButtonsStrips

        pan_Graph_Buttons.Controls.Add(flp_Graph_Buttons)
        flp_Graph_Buttons.Dock = DockStyle.Fill

        _dic_GraphGroup = New dicGraphGroupCube(_oBag)
        _dic_Graph = New dicGraphCube(_oBag)

        Graph_Charger_TreeView()
        Graph_Charger_Panel_Boutons()
    End Sub

    ''' <summary>
    ''' Builds the fixed list of chart families as top-level nodes. Each Tag holds an eGraphTypeCube
    ''' value that Graph_Positionner_Type_Graphique later finds through SelectNodeByTag. Sorting is
    ''' off so the insertion order shown here is the display order, and BeginUpdate/EndUpdate avoid
    ''' repainting while nodes are added.
    ''' </summary>
    Private Sub Graph_Charger_TreeView()
        tvw_Graph.BeginUpdate()

        tvw_Graph.Nodes.Clear()
        tvw_Graph.Sorted = False
        tvw_Graph.ItemHeight = 22

        _tvw_Graph_DefaultNode = Nothing

        Dim oTn_Histo As TreeNode
        oTn_Histo = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1681", "Histogrammes"))
        oTn_Histo.Tag = dicGraphGroupCube.eGraphTypeCube.Histo
        oTn_Histo.ImageKey = "Histogramme_16.png"

        Dim oTn_Barre As TreeNode
        oTn_Barre = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1682", "Barres"))
        oTn_Barre.Tag = dicGraphGroupCube.eGraphTypeCube.Barre
        oTn_Barre.ImageKey = "Barre_16.png"

        Dim oTn_Courbe As TreeNode
        oTn_Courbe = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1683", "Courbes"))
        oTn_Courbe.Tag = dicGraphGroupCube.eGraphTypeCube.Courbe
        oTn_Courbe.ImageKey = "Courbe_16.png"
        oTn_Courbe.SelectedImageKey = oTn_Courbe.ImageKey

        Dim oTn_Aire As TreeNode
        oTn_Aire = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1684", "Aires"))
        oTn_Aire.Tag = dicGraphGroupCube.eGraphTypeCube.Aire
        oTn_Aire.ImageKey = "Aire_16.png"

        Dim oTn_Secteur As TreeNode
        oTn_Secteur = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1536", "Secteurs"))
        oTn_Secteur.Tag = dicGraphGroupCube.eGraphTypeCube.Secteur
        oTn_Secteur.ImageKey = "Secteur_16.png"

        Dim oTn_Treemap As TreeNode
        oTn_Treemap = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#2038", "Treemap"))
        oTn_Treemap.Tag = dicGraphGroupCube.eGraphTypeCube.Treemap
        oTn_Treemap.ImageKey = "Treemap_16.png"

        Dim oTn_Pyramide As TreeNode
        oTn_Pyramide = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1676", "Pyramides"))
        oTn_Pyramide.Tag = dicGraphGroupCube.eGraphTypeCube.Pyramide
        oTn_Pyramide.ImageKey = "Pyramide_16.png"

        Dim oTn_Radar As TreeNode
        oTn_Radar = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1677", "Radars"))
        oTn_Radar.Tag = dicGraphGroupCube.eGraphTypeCube.Radar
        oTn_Radar.ImageKey = "Radar_16_2.png"

        Dim oTn_Nuage As TreeNode
        oTn_Nuage = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1679", "Nuages de points"))
        oTn_Nuage.Tag = dicGraphGroupCube.eGraphTypeCube.Nuage
        oTn_Nuage.ImageKey = "Nuage_16.png"

        Dim oTn_Bulle As TreeNode
        oTn_Bulle = tvw_Graph.Nodes.Add(_oLocal.GetText(Asy.IdRes, "_#1665", "Bulles"))
        oTn_Bulle.Tag = dicGraphGroupCube.eGraphTypeCube.Bulle
        oTn_Bulle.ImageKey = "Bulle_16.png"

        ' Using the same key for the selected image keeps the icon unchanged when a node is
        ' selected.
        For Each oTn As TreeNode In tvw_Graph.Nodes
            oTn.SelectedImageKey = oTn.ImageKey
        Next

        tvw_Graph.ExpandAll()

        tvw_Graph.EndUpdate()
    End Sub

    ''' <summary>
    ''' Adds one strip per group except Aucun and fills it with every chart whose GraphGroup is that
    ''' group. Button ids are eGraphCube values, and strips and buttons follow the dictionaries'
    ''' enumeration order.
    ''' </summary>
    Private Sub Graph_Charger_Panel_Boutons()
        flp_Graph_Buttons.Controls.Clear()

        For Each oGg As dicGraphGroupCube.claGraphGroupCube In _dic_GraphGroup.Values
            If oGg.Id <> dicGraphGroupCube.eGraphGroupCube.Aucun Then
                flp_Graph_Buttons.AddStrip(oGg.Id, oGg.Description)
                For Each oG As dicGraphCube.claGraphCube In _dic_Graph.Values
                    If oG.GraphGroup = oGg.Id Then
                        flp_Graph_Buttons.AddButton(oG.Id, oG.Image, oG.Description)
                    End If
                Next
            End If
        Next
    End Sub

#End Region

#Region "Graphique - Configurer"

    Private Sub Graph_Positionner_Type_Graphique()
        ' An unknown chart id is reset to Aucun in the document. This relies on _dic_Graph holding
        ' Aucun and on _dic_GraphGroup holding every chart's group; otherwise the lookup below
        ' throws.
        If Not _dic_Graph.ContainsKey(_WinCube.Doc.ConfigGraphique.Id_Graphique) Then
            _WinCube.Doc.ConfigGraphique.Id_Graphique = dicGraphCube.eGraphCube.Aucun
        End If

        ' Goes from chart id to its group, then to the group's GraphType. The tree node and the
        ' visible strips are both chosen by that type.
        Dim oGg As dicGraphGroupCube.claGraphGroupCube = _dic_GraphGroup(_dic_Graph(_WinCube.Doc.ConfigGraphique.Id_Graphique).GraphGroup)

        tvw_Graph.SelectNodeByTag(oGg.GraphType)

        Graph_Positionner_Panel_Boutons(oGg.GraphType)

    End Sub

    ''' <summary>
    ''' Hides every strip, then shows every group whose GraphType matches. Several groups can share
    ''' a type, so several strips can appear; the Aucun type shows none.
    ''' </summary>
    Private Sub Graph_Positionner_Panel_Boutons(p_Id_GraphType As dicGraphGroupCube.eGraphTypeCube)
        flp_Graph_Buttons.HideAllStrips()

        If p_Id_GraphType <> dicGraphGroupCube.eGraphTypeCube.Aucun Then
            For Each oGg As dicGraphGroupCube.claGraphGroupCube In _dic_GraphGroup.Values
                If oGg.GraphType = p_Id_GraphType Then
                    flp_Graph_Buttons.ShowStrip(oGg.Id)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears _Flag_Graph_OK before the selection changes. Any exception from Graph_Agencer is
    ''' swallowed, so the new selection stays in place even if the controls were only partly
    ''' arranged.
    ''' </summary>
    Private Sub Graph_Selectionner(p_Id_Graph As dicGraphCube.eGraphCube)
        _Flag_Graph_OK = False

        _dic_Graph.Select(p_Id_Graph)

        Windows.Forms.Application.DoEvents()

        Try
            Graph_Agencer()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while the form is frozen. Otherwise it freezes the form under its own token and
    ''' destroys the current chart. It then either reloads the measure controls and reselects the
    ''' saved chart (allowed) or selects Aucun (not allowed). Finally it repositions the tree and
    ''' strips and enables or disables every chart control together before unfreezing.
    ''' </summary>
    Private Sub Graph_Configurer(p_Autoriser As Boolean)
        If Not FormulaireGele Then

            lbl_Graphic_Message.Visible = False
            Formulaire_Geler(eJetonGelFormulaire.Graph_Configurer)

            Graph_Detruire()

            If p_Autoriser Then
                ' Measure controls are loaded only when the calculation produced a measure
                ' category, and before Graph_Selectionner, so the layout that follows finds them
                ' loaded.
                If _flag_Calcul_Existe_Categorie_Mesures Then
                    Graph_Charger_Controles_Mesures_1()
                End If
                Graph_Selectionner(_WinCube.Doc.ConfigGraphique.Id_Graphique)
            Else
                Graph_Selectionner(dicGraphCube.eGraphCube.Aucun)
            End If

            Graph_Positionner_Type_Graphique()
            tvw_Graph.Enabled = p_Autoriser
            flp_Graph_Buttons.Enabled = p_Autoriser
            btn_ts_Actions_Graphique.Enabled = p_Autoriser
            mnu_GraphiqueActualiser.Enabled = p_Autoriser

            Formulaire_Degeler(eJetonGelFormulaire.Graph_Configurer)

        End If
    End Sub

#End Region

#Region "Graphique - Agencer"

    ''' <summary>
    ''' Finally releases the freeze token even when a layout step throws. The exception still
    ''' reaches Graph_Selectionner, which swallows it.
    ''' </summary>
    Private Sub Graph_Agencer()
        Formulaire_Geler(eJetonGelFormulaire.Graph_Agencer)

        Try
            Graph_Agencer_Axes_et_Mesures()
            Graph_Agencer_Options()

            ' Overrides the value set in Graph_Agencer_Axes_et_Mesures: the values group stays
            ' visible only when a chart is selected and the row axis has OtherRowIndex above -1.
            grp_Graph_Valeurs.Visible = (_dic_Graph.SelectedItem.Id <> dicGraphCube.eGraphCube.Aucun AndAlso _oCube.RowAxis.OtherRowIndex > -1)
        Finally
            Formulaire_Degeler(eJetonGelFormulaire.Graph_Agencer)
        End Try

        Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Graph_Agencer_Axes_et_Mesures()
        ' With no chart selected, the detail combo is emptied and the axis, option and value
        ' groups are hidden; the measure controls are left as they were.
        If _dic_Graph.SelectedItem.Id = dicGraphCube.eGraphCube.Aucun Then
            cbo_Graph_Detaille.ClearKeys()
            grp_Graph_Axes.Visible = False
            grp_Graph_Options.Visible = False
            grp_Graph_Valeurs.Visible = False
        Else
            grp_Graph_Axes.Visible = True
            grp_Graph_Options.Visible = True
            grp_Graph_Valeurs.Visible = True
            txt_Graph_Selection.Text = _dic_Graph.SelectedItem.Description
            Graph_Charger_Combobox_Axes()

            ' Treemaps label the combo as the data shown. Bar, StackedBar and StackedBar100 series
            ' draw horizontally, with categories on the vertical axis, so the label says ordinate;
            ' every other type says abscissa.
            If _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Treemap Then
                cbo_Graph_Abscisse.LabelText = _oLocal.GetText(Asy.IdRes, "_#2043", "Données affichées") _
                                             & " :"
            ElseIf _dic_Graph.SelectedItem.ChartType = DataVisualization.Charting.SeriesChartType.Bar _
                        OrElse _dic_Graph.SelectedItem.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar _
                        OrElse _dic_Graph.SelectedItem.ChartType = DataVisualization.Charting.SeriesChartType.StackedBar100 Then
                cbo_Graph_Abscisse.LabelText = _oLocal.GetText(Asy.IdRes, "_#1685", "avec en ordonnée") _
                                             & " :"
            Else
                cbo_Graph_Abscisse.LabelText = _oLocal.GetText(Asy.IdRes, "_#1686", "avec en abscisse") _
                                             & " :"
            End If

            If _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille Then
                cbo_Graph_Detaille.Visible = True
            Else
                cbo_Graph_Detaille.Visible = False
            End If

            ' The grouping checkbox appears only for a Treemap whose abscissa has CatIndex above
            ' 0. Its text uses the long name of level 0 of the panel on the abscissa's dimension;
            ' e.g. abscissa on rows at CatIndex 1 gives "Grouper par " followed by the row panel's
            ' Cat(0) name.
            chk_Graph_Groupement.Visible = False
            If _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Treemap AndAlso
                _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CatIndex > 0 Then
                Dim sAxis As String

                If _WinCube.Doc.ConfigGraphique.Axe_Abscisse.CubeDimension = eCubeDimension.Row Then
                    sAxis = _AxeRow.Cat(0).lbl_LongName.Text
                Else
                    sAxis = _AxeCol.Cat(0).lbl_LongName.Text
                End If

                chk_Graph_Groupement.Visible = True
                chk_Graph_Groupement.Text = _oLocal.GetText(Asy.IdRes, "_#2044", "Grouper par %1", {sAxis})
            End If

            ' Chooses the measure controls. DeuxMesures shows both combos only when a measure
            ' category exists and the second-measure controls load. When the abscissa, or the
            ' detail axis of a Detaille chart, is itself the measure axis, the checked list is
            ' shown instead. Otherwise a single combo appears if the cube has a measure category,
            ' and nothing appears if it has none.
            If _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.DeuxMesures Then
                If _flag_Calcul_Existe_Categorie_Mesures Then
                    If Graph_Charger_Controles_Mesures_2() Then
                        cbo_Graph_Mesure1.LabelText = _oLocal.GetText(Asy.IdRes, "_#1687", "Mesure en ordonnée") _
                                                    & " :"
                        Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=True, p_Voir_Mesure2:=True, p_Voir_Liste:=False)
                    Else
                        Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=False, p_Voir_Mesure2:=False, p_Voir_Liste:=False)
                    End If
                Else
                    Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=False, p_Voir_Mesure2:=False, p_Voir_Liste:=False)
                End If
            ElseIf _WinCube.Doc.ConfigGraphique.Axe_Abscisse.IsMeasure _
                        OrElse (_dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille AndAlso _WinCube.Doc.ConfigGraphique.Axe_Detaille.IsMeasure) Then
                Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=False, p_Voir_Mesure2:=False, p_Voir_Liste:=True)
            ElseIf Cube_Existe_Categorie_Mesure() Then
                cbo_Graph_Mesure1.LabelText = _oLocal.GetText(Asy.IdRes, "_#1688", "Mesure à afficher") _
                                            & " :"
                Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=True, p_Voir_Mesure2:=False, p_Voir_Liste:=False)
            Else
                Graph_Agencer_Liste_Mesures(p_Voir_Mesure1:=False, p_Voir_Mesure2:=False, p_Voir_Liste:=False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only toggles visibility; the list's label and line always follow the list.
    ''' </summary>
    Private Sub Graph_Agencer_Liste_Mesures(p_Voir_Mesure1 As Boolean, p_Voir_Mesure2 As Boolean, p_Voir_Liste As Boolean)
        cbo_Graph_Mesure1.Visible = p_Voir_Mesure1
        cbo_Graph_Mesure2.Visible = p_Voir_Mesure2
        chklis_Graph_Mesure.Visible = p_Voir_Liste
        lbl_Graph_Mesure.Visible = p_Voir_Liste
        lin_Graph_Mesure.Visible = p_Voir_Liste
    End Sub

    ''' <summary>
    ''' Fills the abscissa combo from the column panel, then the row panel, and reselects the saved
    ''' code. The abscissa must be filled and selected before the detail combo, because
    ''' Graph_Fill_cbo_Axe reads its selected key to keep the detail axis off the same dimension.
    ''' </summary>
    Private Sub Graph_Charger_Combobox_Axes()
        Dim sCodeMesureCol As String = ""

        cbo_Graph_Abscisse.ClearKeys()
        cbo_Graph_Detaille.ClearKeys()

        Graph_Fill_cbo_Axe(cbo_Graph_Abscisse, _AxeCol, sCodeMesureCol)
        Graph_Fill_cbo_Axe(cbo_Graph_Abscisse, _AxeRow, sCodeMesureCol)

        ' Adds the "Mesures" entry, coded like "C2M", when a measure level was found; DeuxMesures
        ' charts never offer it. If both panels hold a measure level, the row panel's code wins
        ' because it was filled last.
        If _dic_Graph.SelectedItem.Modele <> dicGraphCube.eGraphCubeModele.DeuxMesures Then

            If sCodeMesureCol.Length > 0 Then
                cbo_Graph_Abscisse.AddKey(_oLocal.GetText(Asy.IdRes, "_#1239", "Mesures"), sCodeMesureCol)
            End If

        End If

        With _WinCube.Doc.ConfigGraphique.Axe_Abscisse
            cbo_Graph_Abscisse.SelectKey(.Code)
        End With

        sCodeMesureCol = ""

        ' Only Detaille charts use a detail axis; for every other model the saved detail axis is
        ' cleared.
        If _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille Then
            Graph_Fill_cbo_Axe(cbo_Graph_Detaille, _AxeCol, sCodeMesureCol)
            Graph_Fill_cbo_Axe(cbo_Graph_Detaille, _AxeRow, sCodeMesureCol)
            If sCodeMesureCol.Length > 0 Then
                cbo_Graph_Detaille.AddKey(_oLocal.GetText(Asy.IdRes, "_#1239", "Mesures"), sCodeMesureCol)
            End If

            With _WinCube.Doc.ConfigGraphique.Axe_Detaille
                cbo_Graph_Detaille.SelectKey(.Code)
            End With
        Else
            _WinCube.Doc.ConfigGraphique.Axe_Detaille.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Adds one cumulative entry per non-measure level of the panel, coded with the prefix and
    ''' level index. Example with default texts and levels A, B, a measure, C on columns: "A"→C0, "A
    ''' et B"→C1, "A, B et C"→C3, and the measure code becomes "C2M".
    ''' </summary>
    Private Sub Graph_Fill_cbo_Axe(p_cbo As VSComboBox,
            p_panel As CtlPanelAxeCube,
            ByRef p_code_mesures As String)
        Dim sAxisAbscisse As String = ""
        Dim sAxisPrefix As String = ""
        Dim sAxisCode As String = ""
        Dim bIsEither As Boolean

        Dim sAxisLabel As String = ""
        Dim i As Integer
        Dim iMeasureLevel As Integer = -1

        ' AndAlso binds tighter than OrElse. A DeuxMesures chart skips a panel holding the measure
        ' field. For the abscissa of other models, a panel contributes only when the opposite
        ' panel is a single measure level or shows its sum report. The detail combo accepts either
        ' panel.
        If (_dic_Graph.SelectedItem.Modele <> dicGraphCube.eGraphCubeModele.DeuxMesures OrElse p_panel.Contains_MeasureField = False) _
                AndAlso (p_cbo IsNot cbo_Graph_Abscisse OrElse
                _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.Detaille OrElse
                _dic_Graph.SelectedItem.Modele = dicGraphCube.eGraphCubeModele.DeuxMesures OrElse
                (p_panel.Dimension = eCubeDimension.Column AndAlso
                (_AxeRow.Get_NbLevels = 1 AndAlso _AxeRow.Cat(0).IsMeasureField OrElse _AxeRow.ChkSumReportVisible)) OrElse
                (p_panel.Dimension <> eCubeDimension.Column AndAlso
                (_AxeCol.Get_NbLevels = 1 AndAlso _AxeCol.Cat(0).IsMeasureField OrElse _AxeCol.ChkSumReportVisible))) Then

            If p_panel.Dimension = eCubeDimension.Column Then
                sAxisPrefix = "C"
            Else
                sAxisPrefix = "R"
            End If

            ' For the detail combo, levels are added only when the abscissa's selected key starts
            ' with the other dimension's prefix ("C" or "R"). Otherwise this panel adds nothing
            ' and reports no measure code.
            For i = 0 To p_panel.Get_NbLevels - 1
                If p_cbo Is cbo_Graph_Abscisse Then
                    bIsEither = True
                ElseIf cbo_Graph_Abscisse.SelectedKey.Chars(0) <> sAxisPrefix Then
                    bIsEither = True
                Else
                    bIsEither = False
                End If

                If bIsEither Then
                    If p_panel.Cat(i).IsMeasureField Then
                        iMeasureLevel = i
                    Else
                        sAxisCode = sAxisPrefix & i.ToString
                        sAxisLabel = sAxisAbscisse
                        If sAxisAbscisse.Length > 0 Then
                            sAxisAbscisse = sAxisAbscisse & ", "
                            sAxisLabel = sAxisLabel _
                                       & " " _
                                       & _oLocal.GetText(Asy.IdRes, "_#0637", "et") _
                                       & " "
                        End If
                        sAxisLabel = sAxisLabel _
                                   & p_panel.Cat(i).lbl_LongName.Text
                        sAxisAbscisse = sAxisAbscisse _
                                      & p_panel.Cat(i).lbl_LongName.Text

                        p_cbo.AddKey(sAxisLabel, sAxisCode)
                    End If
                End If
            Next

            ' ByRef output in the form prefix + level + "M", e.g. "R1M". Only the last measure
            ' level of the panel is kept, and a later call overwrites an earlier one.
            If iMeasureLevel > -1 Then p_code_mesures = sAxisPrefix & iMeasureLevel.ToString & "M"
        End If
    End Sub

#End Region

End Class
