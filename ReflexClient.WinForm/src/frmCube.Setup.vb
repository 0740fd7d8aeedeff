' Sets up and runs the cube analysis window. Formulaire_Configurer first stores the caller's bag,
' user and client base, then creates the cube engine and the window-side wrapper and checks the
' preconditions. It then loads the reference tables and builds the axis panels, filters, exports
' and settings, and finally loads a saved model or an empty grid. Later calls read this shared
' state (_oBag, _App_Cube, _WinCube, the filter array) to show or hide commands for consultation
' or edit mode, validate filter input, load or reload a model under a freeze token, and reimport
' external measure files. Formulaire_Configurer must therefore run first.
#Region "Imports"

Imports CalreVo.Kernel
Imports CalreVo.Controls

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube

#End Region

Partial Public Class frmCube
    Inherits Form

    ''' <summary>
    ''' Returns False at the first failed step and leaves the form partly configured;
    ''' _FormulaireCharge becomes True only after every step succeeds. The _Contexte_* fields are
    ''' read here but not assigned, so the caller must set them beforehand.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, p_oUser As claWinUser,
                                           p_oBaseCliente As ClaAppLayer) As Boolean

        ' These fields are stored before anything else because Formulaire_Localiser, the cube
        ' factory and every later step read them.
        _oBag = p_Bag
        _oLocal = _oBag.Local
        _oBaseCliente = p_oBaseCliente
        _oUser = p_oUser

        Formulaire_Localiser()

        ' The cube is built from the cube type and from whether the form was opened from a company
        ' record; a Nothing result stops configuration before the wrapper exists.
        _App_Cube = claAppCubeProvider.NewCube(_oBag, _Contexte_TypeCube, False, _Contexte_AppelDepuisFicheSociete)
        If _App_Cube Is Nothing Then Return False

        _WinCube = New claWinCube(Me, _oBag, _oBaseCliente, _App_Cube)

        ' This check runs after the cube and wrapper are created, so a False return here leaves
        ' both already assigned.
        If Not _oBag.UserInfo.Environnement_Defini Then
            _WinBox.AffMsg(_oLocal.GetText(Asy.IdRes, "_#0620", "Vous devez être connecté avec un utilisateur associé à un environnement."),
                           "", MessageBoxIcon.Information)
            Return False
        End If

        ' A call from a company record needs either an Id other than -1 or a non-empty code. For
        ' example, Id -1 with a zero-length code shows the message and stops, while Id -1 with
        ' code "A1" continues.
        If _Contexte_AppelDepuisFicheSociete AndAlso _Contexte_IdSociete = -1 AndAlso _Contexte_CodeSociete.Length = 0 Then
            _WinBox.AffMsg(_oLocal.GetText(Asy.IdRes, "_#0621", "Cette fiche n'est associée à aucun 'code société ERP'."),
                           "", MessageBoxIcon.Information)
            Return False
        End If

        ' Only a consolidation base needs its consolidation context initialized; Aucune skips the
        ' call.
        If _oBaseCliente.Type_Base_Consolidation = eTypeBaseConsolidation.Aucune Then
            'good
        Else
            _App_Cube.Initialiser_Contexte_Consolidation()
        End If

        ' The reference tables are fetched once and kept in fields; the category panels and the
        ' treeview built below depend on them.
        _dt_CatGroupe = _App_Cube.Get_table_Groupe()
        _dt_CatRef = _App_Cube.Get_table_Categorie()
        _dt_MesureRef = _App_Cube.Get_table_Mesure(True)
        _dt_AxeTemporel = _App_Cube.Get_table_AxeTemporel()

        ' Child categories are the rows whose ParentFieldName is still non-blank after trimming;
        ' Select returns an empty array when there are none.
        _tab_CatEnfant = _dt_CatRef.Select("TRIM(ParentFieldName) <> ''")

        Formulaire_Initialiser_Panel_Categories()

        Formulaire_Charger_Combo_Periode()
        ' The opportunity stage combo is loaded only when the cube has an opportunity filter, and
        ' a load failure aborts configuration.
        If _App_Cube.Config_FiltreOpport Then
            If Not Formulaire_Charger_Combo_Opport_Etape() Then
                Return False
            End If
        End If

        Graph_Initialiser()

        Formulaire_Configurer_Export()
        Construction_Charger_Treeview_Categories(tvw_Disponible.Nodes, "")
        Construction_Agencer_Filtres()
        ' Settings are read after the panels, tree and filters exist, so the saved context-menu
        ' state can apply to them.
        Formulaire_Lire_Settings()

        ' A positive Id loads that saved model; zero or a negative value starts an empty grid
        ' instead.
        If _Contexte_Id_xmldoc > 0 Then
            If Not Formulaire_Charger_Modele(_Contexte_Id_xmldoc) Then
                Return False
            End If
        Else
            _WinCube.Fichier_Initialiser_Tableau_Vide()
        End If

        ' The period combo is loaded a second time now that the model or empty grid is in place.
        Formulaire_Charger_Combo_Periode()

        Graph_Configurer(False)

        ' The journal entry uses the current form title, which a model load has just set.
        _oBaseCliente.Ajouter_Info_Journal(String.Format("Ouverture cube {0} ", Text))

        _FormulaireCharge = True

        Return True

    End Function

    ''' <summary>
    ''' Sets fixed labels for the opportunity probability scale; unlike other texts, these do not go
    ''' through the localisation lookup.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        lbl_Opport_Probabilite.Text = "50 %"
        lbl_Opport_0.Text = "0"
        lbl_Opport_50.Text = "50"
        lbl_Opport_100.Text = "100"

    End Sub

    ''' <summary>
    ''' Builds the column and row axis panels, docks them to fill their containers and initializes
    ''' each with its dimension, then wires the category events back to this form. Every handler
    ''' added here must also be removed in Formulaire_Debrancher_Panel_Categories with the same
    ''' target, so the two lists must change together.
    ''' </summary>
    Private Sub Formulaire_Initialiser_Panel_Categories()

        _AxeCol = New CtlPanelAxeCube
        _AxeRow = New CtlPanelAxeCube

        pan_container_C.Controls.Add(_AxeCol)
        pan_Container_R.Controls.Add(_AxeRow)

        _AxeCol.Dock = DockStyle.Fill
        _AxeRow.Dock = DockStyle.Fill

        _AxeCol.Initialiser(Me, eCubeDimension.DIM_COLONNE)
        _AxeRow.Initialiser(Me, eCubeDimension.DIM_LIGNE)

        ' Row categories get three extra kinds of handler: score and bar checkboxes, plus
        ' row-specific drag-enter and sort handlers.
        For Each oUc As CtlPanelCategorieCube In _AxeRow.Cat

            AddHandler oUc.DragStart, AddressOf pan_xx_DragStart

            AddHandler oUc.DragDrop, AddressOf pan_xx_DragDrop
            AddHandler oUc.DragEnter, AddressOf pan_Rx_DragEnter
            AddHandler oUc.DragLeave, AddressOf pan_xx_DragLeave
            AddHandler oUc.btn_RAZ_Click, AddressOf btn_RAZ_Cat_Click
            AddHandler oUc.btn_Configurer_Click, AddressOf btn_Configurer_Cat_Click
            AddHandler oUc.chk_Sum_CheckedChanged, AddressOf Chk_Sum_Cat_CheckedChanged
            AddHandler oUc.chk_Score_CheckedChanged, AddressOf Chk_Score_Cat_R_CheckedChanged
            AddHandler oUc.chk_Barre_CheckedChanged, AddressOf Chk_Barre_Cat_R_CheckedChanged
            AddHandler oUc.cbo_SortName_SelectedIndexChanged, AddressOf cbo_SortName_Cat_R_SelectedIndexChanged
            AddHandler oUc.cbo_SortOrder_SelectedIndexChanged, AddressOf cbo_SortOrder_Cat_R_SelectedIndexChanged

        Next

        ' Column categories have no score or bar handlers; drag-enter and sort go to the
        ' column-specific handlers.
        For Each oUc As CtlPanelCategorieCube In _AxeCol.Cat

            AddHandler oUc.DragStart, AddressOf pan_xx_DragStart

            AddHandler oUc.DragDrop, AddressOf pan_xx_DragDrop
            AddHandler oUc.DragEnter, AddressOf pan_Cx_DragEnter
            AddHandler oUc.DragLeave, AddressOf pan_xx_DragLeave
            AddHandler oUc.btn_RAZ_Click, AddressOf btn_RAZ_Cat_Click
            AddHandler oUc.btn_Configurer_Click, AddressOf btn_Configurer_Cat_Click
            AddHandler oUc.chk_Sum_CheckedChanged, AddressOf Chk_Sum_Cat_CheckedChanged
            AddHandler oUc.cbo_SortName_SelectedIndexChanged, AddressOf cbo_SortName_Cat_C_SelectedIndexChanged
            AddHandler oUc.cbo_SortOrder_SelectedIndexChanged, AddressOf cbo_SortOrder_Cat_C_SelectedIndexChanged

        Next

        ' All four column report checkboxes and the row sum checkbox share
        ' Chk_Sum_xx_CheckedChanged; only the row score checkbox has its own handler.
        AddHandler _AxeCol.Chk_Sum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
        AddHandler _AxeCol.chk_Repartition_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
        AddHandler _AxeCol.Chk_Cum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
        AddHandler _AxeCol.chk_RepartitionCum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged

        AddHandler _AxeRow.Chk_Sum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
        AddHandler _AxeRow.chk_Score_Report.CheckedChanged, AddressOf Chk_Score_xx_CheckedChanged

    End Sub

    ''' <summary>
    ''' Mirrors the wiring list one for one. Exceptions are swallowed, so detaching never fails; for
    ''' example, if configuration stopped before the panels were built, the NullReferenceException
    ''' from _AxeRow.Cat is caught here.
    ''' </summary>
    Private Sub Formulaire_Debrancher_Panel_Categories()
        Try

            For Each oUc As CtlPanelCategorieCube In _AxeRow.Cat

                RemoveHandler oUc.DragStart, AddressOf pan_xx_DragStart

                RemoveHandler oUc.DragDrop, AddressOf pan_xx_DragDrop
                RemoveHandler oUc.DragEnter, AddressOf pan_Rx_DragEnter
                RemoveHandler oUc.DragLeave, AddressOf pan_xx_DragLeave
                RemoveHandler oUc.btn_RAZ_Click, AddressOf btn_RAZ_Cat_Click
                RemoveHandler oUc.btn_Configurer_Click, AddressOf btn_Configurer_Cat_Click
                RemoveHandler oUc.chk_Sum_CheckedChanged, AddressOf Chk_Sum_Cat_CheckedChanged
                RemoveHandler oUc.chk_Score_CheckedChanged, AddressOf Chk_Score_Cat_R_CheckedChanged
                RemoveHandler oUc.chk_Barre_CheckedChanged, AddressOf Chk_Barre_Cat_R_CheckedChanged
                RemoveHandler oUc.cbo_SortName_SelectedIndexChanged, AddressOf cbo_SortName_Cat_R_SelectedIndexChanged
                RemoveHandler oUc.cbo_SortOrder_SelectedIndexChanged, AddressOf cbo_SortOrder_Cat_R_SelectedIndexChanged

            Next

            For Each oUc As CtlPanelCategorieCube In _AxeCol.Cat

                RemoveHandler oUc.DragStart, AddressOf pan_xx_DragStart

                RemoveHandler oUc.DragDrop, AddressOf pan_xx_DragDrop
                RemoveHandler oUc.DragEnter, AddressOf pan_Cx_DragEnter
                RemoveHandler oUc.DragLeave, AddressOf pan_xx_DragLeave
                RemoveHandler oUc.btn_RAZ_Click, AddressOf btn_RAZ_Cat_Click
                RemoveHandler oUc.btn_Configurer_Click, AddressOf btn_Configurer_Cat_Click
                RemoveHandler oUc.chk_Sum_CheckedChanged, AddressOf Chk_Sum_Cat_CheckedChanged
                RemoveHandler oUc.cbo_SortName_SelectedIndexChanged, AddressOf cbo_SortName_Cat_C_SelectedIndexChanged
                RemoveHandler oUc.cbo_SortOrder_SelectedIndexChanged, AddressOf cbo_SortOrder_Cat_C_SelectedIndexChanged

            Next

            RemoveHandler _AxeCol.Chk_Sum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
            RemoveHandler _AxeCol.chk_Repartition_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
            RemoveHandler _AxeCol.Chk_Cum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
            RemoveHandler _AxeCol.chk_RepartitionCum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged

            RemoveHandler _AxeRow.Chk_Sum_Report.CheckedChanged, AddressOf Chk_Sum_xx_CheckedChanged
            RemoveHandler _AxeRow.chk_Score_Report.CheckedChanged, AddressOf Chk_Score_xx_CheckedChanged

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds one dropdown item per registered exporter, named by GetName and tagged with the
    ''' exporter Id so a click can be matched back to its entry.
    ''' </summary>
    Private Sub Formulaire_Configurer_Export()
        For Each oExporter As dicTypeExportFichier.claTypeExportFichier In _WinCube.dicTypeExportFichier.Values
            Dim oItem As ToolStripItem = btn_ts_Actions_ExportTableur.DropDownItems.Add(oExporter.Description)
            oItem.Name = oExporter.GetName()
            oItem.ToolTipText = oItem.Text
            oItem.Image = oExporter.Image
            oItem.Tag = oExporter.Id
        Next

        'Corriger le 1° Exporter
        Dim oItemExp As ToolStripItem = btn_ts_Actions_ExportTableur.DropDownItems(0)
        ' %1 is replaced by the software name from the user's global settings.
        oItemExp.Text = _oLocal.GetText(Asy.IdRes, "_#1031", "Export %1", _oBag.UserGlobalSettings.Tableur.NomLogiciel)
        ' OpenOffice gets the Calc icon; any other software gets the Excel image.
        Select Case _oBag.UserGlobalSettings.Tableur.Logiciel
            Case CalreVo.Kernel.eVSLogicielTableur.OpenOffice
                oItemExp.Image = My.Resources.resImages.OpenOffice_Calc_16
            Case Else
                oItemExp.Image = My.Resources.resImages.excel
        End Select


        ' The new label is written back into the Tableur entry, so the dictionary and the menu
        ' show the same text.
        _WinCube.dicTypeExportFichier(dicTypeExportFichier.eTypeExportFichier.Tableur).Description = oItemExp.Text

        ' The spreadsheet export is preselected but starts disabled.
        Formulaire_Export_Selectionner(dicTypeExportFichier.eTypeExportFichier.Tableur)
        Formulaire_Export_Autoriser(False)

    End Sub

    ''' <summary>
    ''' Recomputes command visibility from _WinCube state and can be called repeatedly. Consultation
    ''' mode hides every editing, construction and temporal-filter command. Edit mode shows them,
    ''' and shows Save only when the model may be saved. New, Save As and Rename are hidden in both
    ''' modes.
    ''' </summary>
    Public Sub Formulaire_Agencer()

        If _WinCube.ModeConsultation Then
            btn_ts_Actions_Nouveau.Visible = False
            btn_ts_Actions_Enregistrer.Visible = False
            ts_Actions_Sep_Configurer.Visible = False
            btn_ts_Actions_Configurer.Visible = False
            btn_ts_Actions_Mesures.Visible = False
            btn_ts_Actions_EffacerSelection.Visible = False

            mnu_Nouveau.Visible = False
            mnu_Enregistrer.Visible = False
            mnu_EnregistrerSous.Visible = False
            mnu_Renommer.Visible = False
            mnu_TableauConfigurer.Visible = False
            mnu_TableauMesures.Visible = False
            mnu_TableauRAZ.Visible = False

            btn_ts_ChoixPanel_Construction.Visible = False
            btn_ts_ChoixPanel_Selection.Visible = True
            btn_ts_ChoixPanel_FiltresTemporels.Visible = False
            btn_FiltreAvance.Visible = False
            ' The loop bound is inclusive, so it covers indexes 0 to _ctMaxFiltre of the array
            ' filled by Formulaire_Grouper_Controles.
            For i = 0 To _ctMaxFiltre
                _tab_txt_Filtre(i).LbtnVisible = False
            Next

            mnu_SepConstruction.Visible = False
            mnu_PanConstruction.Visible = False
            mnu_PanSelection1.Visible = True
            mnu_PanSelection2.Visible = False
        Else
            btn_ts_Actions_Nouveau.Visible = False
            ts_Actions_Sep_Configurer.Visible = True
            btn_ts_Actions_Configurer.Visible = True
            btn_ts_Actions_Mesures.Visible = True
            btn_ts_Actions_EffacerSelection.Visible = True

            mnu_TableauConfigurer.Visible = True
            mnu_TableauMesures.Visible = True
            mnu_TableauRAZ.Visible = True

            mnu_Nouveau.Visible = False
            mnu_EnregistrerSous.Visible = False
            mnu_Renommer.Visible = False

            If _WinCube.Peut_sauvegarder_modele_cube Then
                btn_ts_Actions_Enregistrer.Visible = True
                mnu_Enregistrer.Visible = True
            Else
                btn_ts_Actions_Enregistrer.Visible = False
                mnu_Enregistrer.Visible = False
            End If

            btn_ts_ChoixPanel_Construction.Visible = True
            btn_ts_ChoixPanel_Selection.Visible = True
            btn_ts_ChoixPanel_FiltresTemporels.Visible = True
            btn_FiltreAvance.Visible = True
            For i = 0 To _ctMaxFiltre
                _tab_txt_Filtre(i).LbtnVisible = True
            Next

            mnu_SepConstruction.Visible = True
            mnu_PanConstruction.Visible = True
            mnu_PanSelection1.Visible = True
            mnu_PanSelection2.Visible = True
        End If

        ' Reload is available only in edit mode and for a document that already exists, and it is
        ' enabled only once the table has been modified. Inside the Else branch ModeConsultation
        ' is already False, so Est_Nouveau_Document alone decides.
        If _WinCube.ModeConsultation Then
            btn_ts_Actions_Recharger.Visible = False
            mnu_Recharger.Visible = False
        Else
            ' The reload menu stays visible but disabled for a new document, while the toolbar
            ' button is hidden.
            mnu_Recharger.Visible = True
            If _WinCube.ModeConsultation OrElse _WinCube.Doc.Est_Nouveau_Document Then
                btn_ts_Actions_Recharger.Visible = False
                mnu_Recharger.Enabled = False
            Else
                btn_ts_Actions_Recharger.Visible = True
                If _WinCube.TableauModifie Then
                    btn_ts_Actions_Recharger.Enabled = True
                    mnu_Recharger.Enabled = True
                Else
                    btn_ts_Actions_Recharger.Enabled = False
                    mnu_Recharger.Enabled = False
                End If
            End If
        End If

        ' External measure commands are hidden in consultation mode. For a new document the button
        ' is hidden and the menus are disabled. Otherwise they are enabled only when the licence
        ' has the external-measures option and the document has at least one source.
        If _WinCube.ModeConsultation Then
            btn_ts_Actions_Externe.Visible = False
            sep_TableauExterne.Visible = False
            mnu_TableauExterneOuvrir.Visible = False
            mnu_TableauExterneImporter.Visible = False
        Else
            sep_TableauExterne.Visible = True
            mnu_TableauExterneOuvrir.Visible = True
            mnu_TableauExterneImporter.Visible = True

            If _WinCube.Doc.Est_Nouveau_Document Then
                btn_ts_Actions_Externe.Visible = False
                mnu_TableauExterneImporter.Enabled = False
                mnu_TableauExterneOuvrir.Enabled = False
            Else
                btn_ts_Actions_Externe.Visible = True
                If _oBag.UserLicence.Option_Mesures_Externes AndAlso _WinCube.Doc.tab_sources.Count > 0 Then
                    btn_ts_Actions_Externe.Enabled = True
                    mnu_TableauExterneImporter.Enabled = True
                    mnu_TableauExterneOuvrir.Enabled = True
                Else
                    btn_ts_Actions_Externe.Enabled = False
                    mnu_TableauExterneImporter.Enabled = False
                    mnu_TableauExterneOuvrir.Enabled = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the filter array in fixed order 0 to 9; it must run before any loop over
    ''' _tab_txt_Filtre, such as those in Formulaire_Agencer and Formulaire_Charger_Images.
    ''' </summary>
    Private Sub Formulaire_Grouper_Controles()
        _tab_txt_Filtre(0) = txt_Filtre0
        _tab_txt_Filtre(1) = txt_Filtre1
        _tab_txt_Filtre(2) = txt_Filtre2
        _tab_txt_Filtre(3) = txt_Filtre3
        _tab_txt_Filtre(4) = txt_Filtre4
        _tab_txt_Filtre(5) = txt_Filtre5
        _tab_txt_Filtre(6) = txt_Filtre6
        _tab_txt_Filtre(7) = txt_Filtre7
        _tab_txt_Filtre(8) = txt_Filtre8
        _tab_txt_Filtre(9) = txt_Filtre9
    End Sub

    ''' <summary>
    ''' Each filter box's left button takes the image already set on its right button; the five
    ''' end-date boxes get the first image of iml_Textbox.
    ''' </summary>
    Private Sub Formulaire_Charger_Images()
        For i = 0 To _ctMaxFiltre
            _tab_txt_Filtre(i).LbtnImage = _tab_txt_Filtre(i).RbtnImage
        Next

        txt_FiltreJourFin.RbtnImage = iml_Textbox.Images(0)
        txt_FiltreSemFin.RbtnImage = iml_Textbox.Images(0)
        txt_FiltreMoisFin.RbtnImage = iml_Textbox.Images(0)
        txt_FiltreTrimestreFin.RbtnImage = iml_Textbox.Images(0)
        txt_FiltreAnneeFin.RbtnImage = iml_Textbox.Images(0)
    End Sub

    Private Sub Formulaire_Lire_Settings()

        ' The section name is the prefix plus the enum member name of the cube type. It must be
        ' assigned before MenuContextuel_Settings_Lire runs.
        _Settings_Section_MenuContextuel = "decomposition_cube_" & [System].Enum.GetName(GetType(eTypeCube), _Contexte_TypeCube)
        MenuContextuel_Settings_Lire()

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: order types, then opportunity states, then the text boxes in
    ''' pan_Selection2. The first failure focuses the checkbox concerned and returns False, and each
    ''' checkbox group is tested only when the cube enables that filter.
    ''' </summary>
    Private Function Formulaire_Saisie_Valider() As Boolean

        If _App_Cube.Config_FiltreCommandes AndAlso chk_Cde_commerciale.Checked = False AndAlso chk_Cde_production.Checked = False AndAlso chk_Cde_Autre.Checked = False Then
            _WinBox.AffMsg_Warning(_oLocal.GetText(Asy.IdRes, "_#0572", "Il faut cocher au moins un type de commande"), "")
            chk_Cde_commerciale.Select()
            Return False
        End If

        If _App_Cube.Config_FiltreOpport AndAlso chk_Opport_Ouvert.Checked = False AndAlso chk_Opport_Gagne.Checked = False AndAlso chk_Opport_Perdu.Checked = False AndAlso chk_Opport_Abandon.Checked = False Then
            _WinBox.AffMsg_Warning(_oLocal.GetText(Asy.IdRes, "_#1339", "Il faut cocher au moins un état d'opportunité"), "")
            chk_Opport_Ouvert.Select()
            Return False
        End If

        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(pan_Selection2.Controls) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' A zero TimeSpan clears the status text. Any other value shows its seconds with three
    ''' decimals in the current culture; for example, 1.5 seconds gives 1.500 or 1,500.
    ''' </summary>
    Private Sub Formulaire_Afficher_Chrono(p_temps As TimeSpan)
        If p_temps = New TimeSpan Then
            bar_Status_Msg.Text = ""
        Else
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, "_#2020", "Calculé en %1 secondes", String.Format("{0:0.000}", p_temps.TotalSeconds))
        End If
    End Sub

    ''' <summary>
    ''' Freezes the form with the Fichier_Lire token, and every return path unfreezes it with the
    ''' same token.
    ''' </summary>
    Public Function Formulaire_Charger_Modele(p_Id_xmldoc As Integer) As Boolean

        Formulaire_Geler(eJetonGelFormulaire.Fichier_Lire)

        If Not _WinCube.Base_Lire_Document(p_Id_xmldoc) Then
            Formulaire_Degeler(eJetonGelFormulaire.Fichier_Lire)
            Return False
        End If

        ' A new document is titled as a new model with an empty status Id; a saved one shows its
        ' name, and the status reads, for example, Modèle #12 for Id 12.
        If _WinCube.Doc.Est_Nouveau_Document Then
            Me.Text = _App_Cube.Info.TitreCube & " - " & _oLocal.GetText(Asy.IdRes, "_#0545", "Nouveau modèle")
            bar_Status_Id.Text = ""
        Else
            Me.Text = _App_Cube.Info.TitreCube & " - " & _WinCube.Doc.Nom_Doc
            bar_Status_Id.Text = _oLocal.GetText(Asy.IdRes, "_#2083", "Modèle") & " #" & p_Id_xmldoc
        End If
        ' The client base description is appended in both cases.
        Text = Text & " - " & _oBaseCliente.Registry_Cli_Base_Description

        Formulaire_Degeler(eJetonGelFormulaire.Fichier_Lire)

        Return True

    End Function

    ''' <summary>
    ''' If the user answers No, nothing is touched and the function returns False.
    ''' </summary>
    Public Function Formulaire_ReCharger_Modele() As Boolean

        Dim l_msg As String = _oLocal.GetText(Asy.IdRes, "_#0502", "Attention, toutes les modifications apportées au modèle seront définitivement perdues.")
        l_msg = l_msg & ControlChars.CrLf & _oLocal.GetText(Asy.IdRes, "_#0563", "Voulez-vous continuer et recharger le modèle dans son état initial ?")
        If _WinBox.AffMsg_Question_YesNo(l_msg, "", MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.No Then
            Return False
        End If

        Formulaire_Geler(eJetonGelFormulaire.Fichier_Lire)

        ' If the reload fails, the grid is reset to empty before the form is unfrozen.
        If Not _WinCube.Base_Recharger_Document() Then
            _WinCube.Fichier_Initialiser_Tableau_Vide()
            Formulaire_Degeler(eJetonGelFormulaire.Fichier_Lire)
            Return False
        End If

        Formulaire_Degeler(eJetonGelFormulaire.Fichier_Lire)

        Return True

    End Function


    ''' <summary>
    ''' Opens only the first source. A filename key is resolved against RepertoireMesuresExternes, a
    ''' filepath key is used as given, and a source with neither key exits silently.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Fichier_Source_MesuresExternes()

        If _WinCube.Doc.tab_sources.Count = 0 Then
            Exit Sub
        End If

        Dim dico_source As Dictionary(Of String, String) = _WinCube.Doc.tab_sources(0)
        Dim l_filepath As String = ""

        ' For example, filename data.xlsx with directory D gives D\data.xlsx.
        If dico_source.TryGetValue("filename", l_filepath) Then
            l_filepath = _App_Cube.RepertoireMesuresExternes & "\" & l_filepath
        ElseIf dico_source.TryGetValue("filepath", l_filepath) Then
            'good
        Else
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists(l_filepath) = False Then
            _WinBox.AffMsg_Erreur(_oLocal.GetText(Asy.IdRes, "_#1133", "Ce fichier n'existe pas.  Veuillez choisir un chemin valide."), "")
            Exit Sub
        End If

        ' The file path itself is started as the process, with no arguments.
        Dim p As New Process()

        p.StartInfo.FileName = l_filepath
        p.StartInfo.Arguments = ""
        p.StartInfo.CreateNoWindow = True
        p.Start()
    End Sub

    ''' <summary>
    ''' Runs a chain of stages: permission check, open the store, import every source, push measures
    ''' into the datamart, serialise the store, then save the document data. The flag ok carries
    ''' success from one stage to the next, so each stage runs only if the previous one succeeded,
    ''' while le_compte_rendu collects the messages.
    ''' </summary>
    Private Sub Formulaire_Reconstruire_Fichier_MesuresExternes()

        Dim l_FichierExt As String = ""
        Dim le_compte_rendu As String = ""
        Dim ok As Boolean = False

        If Not _WinCube.Peut_sauvegarder_modele_cube Then
            Dim titre As String = _oLocal.GetText(Asy.IdRes, "_#1948", "Import d'un fichier source")
            Dim msg As String = _oLocal.GetText(Asy.IdRes, "_#2105", "Seul le propriétaire du modèle peut importer un fichier de mesures externes")
            _WinBox.AffMsg_Erreur(msg, titre)
            Exit Sub
        End If

        If _WinCube.Doc.tab_sources.Count = 0 Then
            Exit Sub
        End If

        ' The progress window is shown modelessly, and DoEvents lets it repaint during the
        ' synchronous work that follows.
        Dim o_Progr As New frmProgression
        With o_Progr
            .Titre = _oLocal.GetText(Asy.IdRes, "_#1948", "Import d'un fichier source")
            .ConfigurerMinimum()
            .Show()
            .ModifierProgression1(10, "")
            Windows.Forms.Application.DoEvents()
        End With

        ' If opening fails, the method returns here and Fermer_Magasin is never reached.
        If Not _App_Cube.External.Ouvrir_Magasin(_WinCube.Doc, True) Then
            o_Progr.Close()
            o_Progr.Dispose()
            _WinBox.AffMsg_Erreur(_App_Cube.External.ErrorMsg, _oLocal.GetText(Asy.IdRes, "_#1948", "Import d'un fichier source"))
            Exit Sub
        End If

        With _WinCube
            ' Paths are resolved as in Formulaire_Ouvrir_Fichier_Source_MesuresExternes, and
            ' sources with neither key are skipped. Each import is requested as xlsx, its report
            ' is appended, and the first failure ends the loop.
            For Each dico_source As Dictionary(Of String, String) In .Doc.tab_sources
                If dico_source.TryGetValue("filename", l_FichierExt) Then
                    l_FichierExt = _App_Cube.RepertoireMesuresExternes & "\" & l_FichierExt
                ElseIf dico_source.TryGetValue("filepath", l_FichierExt) Then
                    'good
                Else
                    Continue For
                End If
                ok = _App_Cube.External.Importer_Fichier_Source(l_FichierExt, "xlsx")
                le_compte_rendu = le_compte_rendu & _App_Cube.External.CompteRendu & ControlChars.CrLf
                If Not ok Then Exit For
            Next
        End With

        ' If every source lacked both keys, ok is still False here, so all later stages are
        ' skipped and the error path below runs.
        If ok Then
            o_Progr.ModifierProgression1(30, "")
            o_Progr.BringToFront()
            Windows.Forms.Application.DoEvents()

            ' The datamart push reports failure through _App_Cube.ErrorMsg rather than through the
            ' store's message.
            ok = _App_Cube.Push_Measures_in_Datamart

            If Not ok Then
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & _App_Cube.ErrorMsg
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & _oLocal.GetText(Asy.IdRes, "_#1949", "L'ajout des données complémentaires dans le fichier des mesures externes a échoué.")

            End If
        End If

        If ok Then
            o_Progr.ModifierProgression1(80, "")
            o_Progr.BringToFront()
            Windows.Forms.Application.DoEvents()

            ok = _App_Cube.External.Serialiser_Magasin()

            If Not ok Then
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & _App_Cube.External.ErrorMsg
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & _oLocal.GetText(Asy.IdRes, "_#1950", "L'enregistrement du fichier des mesures externes a échoué.")
            End If
        End If


        ' Permission is checked again before the document's serial data, version and date are
        ' written under its Id.
        If ok AndAlso _WinCube.Peut_sauvegarder_modele_cube Then
            o_Progr.ModifierProgression1(90, "")
            o_Progr.BringToFront()
            Windows.Forms.Application.DoEvents()

            ok = _WinCube.AppXmldoc.Update_Serial_Data(_WinCube.Doc.Id_Doc, _WinCube.Doc.Serial_Data, _WinCube.Doc.Version_data, _WinCube.Doc.Date_maj_data)
            If Not ok Then
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & _WinCube.AppXmldoc.ErrorMsg
                le_compte_rendu = le_compte_rendu & ControlChars.Lf & g_Local.GetText(Asy.IdRes, "_#1969", "L'enregistrement du fichier des données externes a échoué.")
            End If
        End If

        ' Runs whenever the store was opened, whether or not the later stages succeeded.
        _App_Cube.External.Fermer_Magasin()

        o_Progr.Close()
        o_Progr.Dispose()

        ' On success, the collected reports are replaced by one success message. A recalculation
        ' is requested before Cube_MiseAJour refreshes the cube.
        If ok Then
            ' modele modifié
            ' le mettre à jour
            Formulaire_Demande_Recalcul()

            le_compte_rendu = _oLocal.GetText(Asy.IdRes, "_#1951", "Le fichier des mesures externes a été importé avec succès.")

            _WinBox.AffMsg(le_compte_rendu, _oLocal.GetText(Asy.IdRes, "_#1948", "Import d'un fichier source"), MessageBoxIcon.Information)

            Cube_MiseAJour()
        Else
            ' An empty report means no source produced output, as in the case where every source
            ' lacked both keys, so a fixed message is shown instead.
            If String.IsNullOrEmpty(le_compte_rendu) Then
                le_compte_rendu = "Internal error - no source file found."
            End If
            _WinBox.AffMsg_Erreur(le_compte_rendu, _oLocal.GetText(Asy.IdRes, "_#1948", "Import d'un fichier source"))

        End If

    End Sub

End Class
