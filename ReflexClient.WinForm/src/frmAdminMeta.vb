Imports CalreVo.Controls

Public Class frmAdminMeta
    ''' <summary>
    ''' Set only in Param_Modifier when an edit required a meta reset.
    ''' </summary>
    Public _Flag_Synchro_Necessaire As Boolean = False


    '-- La liste des containeur données
    Private _oBag As Common.claBag

    Private ds_Filtre As DataSet
    Private ds_Onglets As Common.dsMetaOnglet0
    Private ds_ListeMetaChamp As Common.dsMetaChamp0
    Private dv_ListeMetaChamp1 As DataView
    Private dv_ListeMetaChamp2 As DataView

    '-- (référence) Objets propres à cette form
    Private _App_Cache As AppLayer.claAppCache
    Private _App_MetaConfig As AppLayer.claAppMetaConfig
    Private _App_Generique As AppLayer.claAppGenerique
    Private _dic_TypeMetaChamp As AppLayer.dicTypeMetaChamp

    ''' <summary>
    ''' While true, cbo_Onglet_SelectedIndexChanged and the prev/next buttons do nothing. Rebinding
    ''' the tab combo then does not load a tab per intermediate index, and
    ''' Formulaire_Charger_Contexte loads it once at the end.
    ''' </summary>
    Private _Flag_Chargement_Contexte As Boolean = False
    Private _Flag_Liste_Modifiee As Boolean = False
    ''' <summary>
    ''' Set only at the end of Formulaire_Configurer. Combo events raised while the combos are first
    ''' bound, before the grids are initialised, are therefore ignored.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False

    Private _Pen_Bordure As Pen = New Pen(Color.Blue, 2)
    ''' <summary>
    ''' Set in Formulaire_Localiser and drawn in place of the label on blank lines.
    ''' </summary>
    Private _Text_Ligne_Vide As String

    Private _ToolTip As New ToolTip

  Private _Flag_Debute_Administration_Parametres_OK As Boolean
  Private WithEvents _AppSynchro As AppLayer.claAppSynchroCRM
  Private _frmSynchro As frmSynchro

  Public Sub New()

    ' Cet appel est requis par le concepteur.
    InitializeComponent()

    '-- Initialiser les objets propres à la form
    Formulaire_Initialiser()

  End Sub

#Region "Evénements Forms"

    ''' <summary>
    ''' Ends the administration session first, sending whether the list was modified. It then
    ''' unhooks the cell formatters before disposing the pen they use for the focused border.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

		' EN MULTI-UTILISATEUR : l'administration doit débuter pour mettre toutes les tables associées en exclusion
		' (Car il faut s'assurer que les metac de toutes les fiches associées sont libérées avant la modif meta d'une
		'  fiche et qu'aucune acctivité ne se déclante le temps de la modif meta).
		If _Flag_Debute_Administration_Parametres_OK Then
			' Only reached when Debute_Administration_Parametres succeeded.
			Termine_Administration_Parametres()
		End If

    gri_paramX_Deconnecter_Evenements()

    '-- Libérer les objets pour accélerer le GC
    _Pen_Bordure.Dispose()

  End Sub

  ''' <summary>
  ''' KeyPreview is set on the form, so Escape closes it even when a grid has focus.
  ''' </summary>
  Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
    If (e.KeyCode = Keys.Escape) Then
      Me.Close()
    End If
  End Sub

#End Region


#Region "Initialiser / charger les données de la form"

    Private Sub Formulaire_Initialiser()

    _ToolTip.AutomaticDelay = 300
    _ToolTip.ShowAlways = True

    _App_MetaConfig = Nothing
    _App_Cache = Nothing
    _App_Generique = Nothing
    End Sub

    Public Function Formulaire_Configurer(ByVal p_oBag As Common.claBag) As Boolean

    '-- (paramètres) récupérer l'instance du container de propriétés d'appel de la form
    _oBag = p_oBag

        '-- Localisation des libellés
        Formulaire_Localiser()

    '-- Instancier le dictionnaire des types de champs meta
    _dic_TypeMetaChamp = New AppLayer.dicTypeMetaChamp(_oBag)

    ' OnClosing reads this flag. It is reset on failure so that closing does not try to end a
    ' session that never started.
    _Flag_Debute_Administration_Parametres_OK = True

	' When the session cannot start, the form closes and False is returned before any data is
	' loaded.
	If Not Debute_Administration_Parametres() Then
      _Flag_Debute_Administration_Parametres_OK = False
      Me.Close()
			Return False
		End If

    '-- Instancier les objets de base de l'application
    _App_Generique = New AppLayer.claAppGenerique(0, g_WinUser.Id_User)
    _App_Cache = New AppLayer.claAppCache(0, _oBag.UserInfo, False)
    _App_MetaConfig = New AppLayer.claAppMetaConfig(_oBag, 0, 0)

    '-- Instancier les entités métier
    ds_ListeMetaChamp = New Common.dsMetaChamp0

    '-- Charger tous les sous formulaires (contrôles)
    Formulaire_Charger_cbo_Contexte()
    Param_Initialiser_grille(Me.gri_Param1)
    Param_Initialiser_grille(Me.gri_Param2)

		'-- Charger le contexte
		Formulaire_Charger_Contexte()

    '-- OK pour utiliser la form
    _FormulaireCharge = True
		Return True
	End Function

	Private Sub Formulaire_Localiser()

    '-- Champs réservés à la form
    Me.Text = g_Local.GetText(Asy.IdRes, "_#0285", "Administration des champs paramétrables")
    Me.lbl_ts_Param1_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0290", "Colonne de gauche")
    Me.lbl_ts_Param2_Titre.Text = g_Local.GetText(Asy.IdRes, "_#0292", "Colonne de droite")
    Me.btn_ts_Param1_LigneVide.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1215", "Ajouter une ligne vide")
    Me.btn_ts_Param1_Separateur.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1216", "Ajouter un séparateur de section")
    Me.btn_ts_Param1_Nouveau.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1217", "Ajouter un champ de donnée")
    Me.btn_ts_Param1_Modifier.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1218", "Modifier un champ de donnée ou un séparateur de section")
    Me.btn_ts_Param1_Supprimer.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1219", "Supprimer une ligne vide ou un séparateur de section")
    Me.btn_ts_Param1_Monter.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1257", "Monter d'une ligne")
    Me.btn_ts_Param1_Descendre.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1273", "Descendre d'une ligne")
    Me.btn_ts_Param1_Droite.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1301", "Déplacer dans la colonne de droite")
    Me.btn_ts_Param2_LigneVide.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1215", "Ajouter une ligne vide")
    Me.btn_ts_Param2_Separateur.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1216", "Ajouter un séparateur de section")
    Me.btn_ts_Param2_Nouveau.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1217", "Ajouter un champ de donnée")
    Me.btn_ts_Param2_Modifier.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1218", "Modifier un champ de donnée ou un séparateur de section")
    Me.btn_ts_Param2_Supprimer.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1219", "Supprimer une ligne vide ou un séparateur de section")
    Me.btn_ts_Param2_Monter.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1257", "Monter d'une ligne")
    Me.btn_ts_Param2_Descendre.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1273", "Descendre d'une ligne")
    Me.btn_ts_Param2_Gauche.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1302", "Déplacer dans la colonne de gauche")
    Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0409", "Terminer")
    Me._Text_Ligne_Vide = "( " & g_Local.GetText(Asy.IdRes, "_#1303", "Ligne vide") & " )"

  End Sub

#End Region

  '-----------------------------------------
  '-- MANAGEMENT DES CONTROLES
  '-----------------------------------------
#Region "Charger les contrôles : traitement"

  Private Sub Formulaire_Charger_cbo_Contexte()

    With cbo_Contexte

      .LabelText = g_Local.GetText(Asy.IdRes, "_#0287", "Champs paramétrables de la fiche") & " :"
      .DataSource = _App_MetaConfig.dt_Contexte
      .DisplayMember = "libelle"
      .ValueMember = "id"
      .Visible = True

      ' Raises SelectedIndexChanged, which is ignored here because _FormulaireCharge is still
      ' false.
      .SelectedIndex = 0

    End With

  End Sub

  Private Sub Formulaire_Charger_Contexte()

    '-- Sécurité ...
    _Flag_Chargement_Contexte = True

    '-- Rafraichir la config à partir de la table
    _App_MetaConfig = New AppLayer.claAppMetaConfig(Me._oBag, 0, cbo_Contexte.SelectedValueMember)

    '-- Charger la liste des onglets correspondant à l'entité (table/fiche) choisie
    Formulaire_Charger_cbo_Onglet()

    '-- Sécurité ...
    _Flag_Chargement_Contexte = False

    '-- Charger l'onglet sélectionné
    Formulaire_Charger_Onglet()

  End Sub

  Private Sub Formulaire_Charger_cbo_Onglet()

    Me.ds_Onglets = New Common.dsMetaOnglet0
    Me._App_MetaConfig.Fill_Liste_Onglets_ByTable(Me.ds_Onglets, Me.cbo_Contexte.SelectedValueMember, False)

    With cbo_Onglet

      .LabelText = g_Local.GetText(Asy.IdRes, "_#0760", "Onglet") & " :"
      .DataSource = Me.ds_Onglets.crmp_meta_onglet
      .DisplayMember = Me.ds_Onglets.crmp_meta_onglet.lib_meta_ongletColumn.ColumnName
      .ValueMember = Me.ds_Onglets.crmp_meta_onglet.id_meta_ongletColumn.ColumnName
      .Visible = True

      ' With no tab, the combo is unselected and read-only and navigation is disabled.
      ' Formulaire_Charger_Onglet then locks the input.
      If Me.ds_Onglets.crmp_meta_onglet.Rows.Count > 0 Then
        .SelectedIndex = 0
        .ReadOnly = False
      Else
        .SelectedIndex = -1
        .ReadOnly = True
        Me.btn_Onglet_Prev.Enabled = False
        Me.btn_Onglet_Next.Enabled = False
      End If

    End With

  End Sub

  Private Sub Formulaire_Naviguer_Onglet(ByVal p_precedant As Boolean)

    ' Navigation stops at the first and last tab. Changing SelectedIndex raises
    ' SelectedIndexChanged, which loads the tab.
    If p_precedant Then
      If Me.cbo_Onglet.SelectedIndex > 0 Then
        cbo_Onglet.SelectedIndex -= 1
      End If
    Else
      If Me.cbo_Onglet.SelectedIndex < (Me.cbo_Onglet.Items.Count - 1) Then
        cbo_Onglet.SelectedIndex += 1
      End If
    End If
  End Sub

  Private Sub Formulaire_Charger_Onglet()

    '-- Agencer les prev/next
    Me.btn_ts_Param1_Supprimer.Enabled = False
    Me.btn_ts_Param2_Supprimer.Enabled = False
    ' With no tab, SelectedIndex is -1 and Items.Count is 0, so both tests give False.
    Me.btn_Onglet_Prev.Enabled = cbo_Onglet.SelectedIndex > 0
    Me.btn_Onglet_Next.Enabled = cbo_Onglet.SelectedIndex < (cbo_Onglet.Items.Count - 1)

    ' Both grids are cleared and disabled when the entity has no tab.
    If ds_Onglets.crmp_meta_onglet.Rows.Count = 0 Then

      Formulaire_Verrouiller_Saisie()

    Else
      Param_Charger_Dataset()
    End If

    ' Called on every reload so Modifier and Supprimer follow the new current row's type.
    Param_Agencer_Boutons_Grille_1()
    Param_Agencer_Boutons_Grille_2()

  End Sub

#End Region

  '-------------------------------------------------------------------------------
  '-- OPERATION 1 : Charge le formulaire avec le contexte défini dans le combobox
  '-------------------------------------------------------------------------------
#Region "CONTEXTE / ONGLET / COLONNES"

  Private Sub Formulaire_Verrouiller_Saisie()

    '-- Afficher un message
    Me.gri_Param1.DataSource = Nothing
    Me.gri_Param2.DataSource = Nothing

    Me.Panel1.Enabled = False
    Me.Panel2.Enabled = False

    Me.lbl_cpt_1.Text = ""
    Me.lbl_cpt_2.Text = ""

    Me.lbl_Warning.Text = g_Local.GetText(Asy.IdRes, "_#1304", "Aucun onglet n'a été défini pour la fiche %1.", cbo_Contexte.SelectedDisplayMember)

  End Sub

  '-------------------------------------------------------------------------------
  '-- OPERATION 2 :
  '--o1 Charge le formulaire avec le contexte défini dans le combobox
  '--o3 Charge le formulaire avec le contexte défini dans le combobox
  '-------------------------------------------------------------------------------
  Private Sub Formulaire_Raffraichir_Compteurs(p_num_Colonne As Integer)

    ' Display lines a column can hold before the warning below. The count sums ecran_nb_lignes of
    ' active rows only. For example, 18 one-line fields plus one three-line field give 21, which
    ' is above 20 and shows the warning.
    Const CINT_MAX_LIGNES = 20

    Dim l_000_Row As Common.dsMetaChamp0.crmp_meta_champRow
    Dim li_nb_Lignes As Integer = 0
    Dim ls_Libelle As String = ""

    '-- Initialiser les variables de cpt selon la colonne à actualiser
    Dim l_000_DataView As DataView
    If p_num_Colonne = 1 Then
      l_000_DataView = Me.dv_ListeMetaChamp1
    Else
      l_000_DataView = Me.dv_ListeMetaChamp2
    End If

    '-- Fournit le nb de lignes consommées dans la colonne à partir de la Meta (pour éviter de relire le gri_XX)
    '-- Attention, il y a un champ ECRAN_NB_LIGNES dans la meta, mais on fait cela pour avoir une info plus brute 
    '--  et éviter les données erronées
    For Each l_DataRowView As DataRowView In l_000_DataView
      l_000_Row = CType(l_DataRowView.Row, Common.dsMetaChamp0.crmp_meta_champRow)
      If l_000_Row.actif Then
        li_nb_Lignes += l_000_Row.ecran_nb_lignes
      End If
    Next

		'-- Informer le nombre de lignes dans la colonne
		If li_nb_Lignes = 1 Then
			ls_Libelle = g_Local.GetText(Asy.IdRes, "_#1305", "1 ligne / %1", CINT_MAX_LIGNES)
		Else
			ls_Libelle = g_Local.GetText(Asy.IdRes, "_#1306", "%1 lignes / %2", li_nb_Lignes, CINT_MAX_LIGNES)
		End If

		'-- Informer le nb de lignes  
		If p_num_Colonne = 1 Then
      Me.lbl_cpt_1.Text = ls_Libelle
    Else
      Me.lbl_cpt_2.Text = ls_Libelle
    End If

    '-- Avertir s'il y a apparition du scroll-bar  ....
    If p_num_Colonne = 1 Then
      lbl_Warning.Text = ""
      If li_nb_Lignes > CINT_MAX_LIGNES Then
        Me.lbl_Warning.Text = g_Local.GetText(Asy.IdRes, "_#0288", "Attention, la colonne de gauche contient plus de %1 lignes !", CINT_MAX_LIGNES)
      End If
    Else
      If li_nb_Lignes > CINT_MAX_LIGNES Then
        If Me.lbl_Warning.Text = "" Then
          Me.lbl_Warning.Text = g_Local.GetText(Asy.IdRes, "_#0289", "Attention, la colonne de droite contient plus de %1 lignes !", CINT_MAX_LIGNES)
        End If
      End If
    End If

  End Sub

#End Region

  '-------------------------------------------------------------------------------
  '-- OPERATION 3 : Charge le dataset sui sert de source de données pour le gri_ParamX
  '-------------------------------------------------------------------------------
#Region "COLONNES GRID"

  '-- Charger le dataset en mode normal (préparatoire à un nouveau settings de colonne / libelle)
  Private Sub Param_Charger_Dataset()

    Dim ls_NewPrefix_Texte As String = "---( " & g_Local.GetText(Asy.IdRes, "_#1303", "Ligne vide") & " )---"

    '-- Vider les libellés de compteurs de lignes
    Me.lbl_cpt_1.Text = ""
    Me.lbl_cpt_2.Text = ""
    Me.lbl_Warning.Text = ""

    '-- Rendre le controle "modifiable"
    Me.gri_Param1.DataSource = Nothing
    Me.gri_Param2.DataSource = Nothing

    '-- Demander à remplir le dataset avec des lignes reellement importées en base
    Me._App_MetaConfig.Fill_Liste_Champs(Me.ds_ListeMetaChamp)

    '-- Charger la première colonne de la grille
    Me.dv_ListeMetaChamp1 = New DataView
    Me.dv_ListeMetaChamp2 = New DataView
    ' Both views share one table, so an edit made through either view changes the same rows.
    Me.dv_ListeMetaChamp1.Table = Me.ds_ListeMetaChamp.Tables(0)
    Me.dv_ListeMetaChamp2.Table = Me.ds_ListeMetaChamp.Tables(0)

    '-- Ajouter le filtre dans chacune des lignes
    If Me.ds_Onglets.crmp_meta_onglet.Rows.Count > 0 Then
      ' Each view keeps only the selected tab and one screen column. The tab id is concatenated
      ' into the filter as a number.
      Me.dv_ListeMetaChamp1.RowFilter = "id_meta_onglet=" & Me.cbo_Onglet.SelectedValueMember & " AND ecran_num_colonne=1"
      Me.dv_ListeMetaChamp2.RowFilter = "id_meta_onglet=" & Me.cbo_Onglet.SelectedValueMember & " AND ecran_num_colonne=2"
    Else
      ' A filter that matches nothing, so both grids show empty views when the entity has no tab.
      Me.dv_ListeMetaChamp1.RowFilter = "1=2"
      Me.dv_ListeMetaChamp2.RowFilter = "1=2"
    End If
    ' The display order, the index arithmetic in Param_Echanger_Ordre and the renumbering all rely
    ' on this sort.
    Me.dv_ListeMetaChamp1.Sort = "ecran_num_ligne"
    Me.dv_ListeMetaChamp2.Sort = "ecran_num_ligne"

    '-- Rendre le controle "modifiable"
    Me.gri_Param1.DataSource = Me.dv_ListeMetaChamp1
    Me.gri_Param2.DataSource = Me.dv_ListeMetaChamp2
    Me.gri_Param1.DataMember = ""
    Me.gri_Param2.DataMember = ""

    Me.Panel1.Enabled = True
    Me.Panel2.Enabled = True

    '-- Renseigner l'objet de sélection courante pour l'autoscroll
    If dv_ListeMetaChamp1.Count > 0 Then
      Me.gri_Param1.Select(0)
    ElseIf dv_ListeMetaChamp2.Count > 0 Then
      Me.gri_Param2.Select(0)
    End If

    '-- Initialiser les informations du nb de lignes de chaque colonne
    Formulaire_Raffraichir_Compteurs(1)
    ' Must follow column 1. See the warning precedence in Formulaire_Raffraichir_Compteurs.
    Formulaire_Raffraichir_Compteurs(2)

  End Sub

  '-- Retourne la row sélectionnée dans la grille adéquate
  Private Function Param_Get_Selected_Row(ByVal p_num_Colonne As Integer) As Common.dsMetaChamp0.crmp_meta_champRow

    Dim l_Curr_DataRowView As DataRowView

    If p_num_Colonne = 1 Then
      If Me.gri_Param1.CurrentRowIndex = -1 Then
        Return Nothing
      End If
      ' The grid is bound to this view, so CurrentRowIndex is a position in the view's filtered
      ' and sorted order.
      l_Curr_DataRowView = Me.dv_ListeMetaChamp1.Item(Me.gri_Param1.CurrentRowIndex)
    Else
      If gri_Param2.CurrentRowIndex = -1 Then
        Return Nothing
      End If
      l_Curr_DataRowView = Me.dv_ListeMetaChamp2.Item(Me.gri_Param2.CurrentRowIndex)
    End If

    Return l_Curr_DataRowView.Row

  End Function

#Region "Ajouter une ligne blanche"

  '------------------------------------------------------------------------------
  '-- Ajouter simplement une ligne vide (simple saut de ligne). Pas de poppup de saisie
  '------------------------------------------------------------------------------
  Private Sub Param_Nouvelle_Ligne_blanche(ByVal p_num_Colonne As Integer)

    ' A blank line is stored as a separator row of type empty. On failure nothing is flagged as
    ' modified and the grids are not reloaded.
    If Not Me._App_MetaConfig.Add_Splitter(CInt(Me.cbo_Onglet.SelectedValueMember), p_num_Colonne, eTypeMetaChamp.empty) Then
      Dim l_msg As String = g_Local.GetText(Asy.IdRes, "_#1307", "Création d'une ligne vide")
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & Me._App_MetaConfig.ErrorMsg, MsgBoxStyle.Critical, l_msg)
      Exit Sub
    End If

    _Flag_Liste_Modifiee = True
    Formulaire_Charger_Onglet()

  End Sub

#End Region

#Region "Ajouter / modifier / supprimer / monter / descendre / changer de colonne"

  '------------------------------------------------------------------------------
  '-- Ajouter une ligne de type TYPE :C/D/S
  '------------------------------------------------------------------------------
  Private Sub Param_Nouveau(ByVal p_num_Colonne As Integer, p_type_champ As eTypeMetaChamp)

    '-- Adapter la form pour éfectuer un ajout
    Dim noForm As New frmAdminMetaSaisie
    noForm.StartPosition = FormStartPosition.CenterParent

    '-- Configurer la Form
    noForm.Id_Meta_champ = 0
    noForm.Id_Table = cbo_Contexte.SelectedValueMember
    noForm.Lib_Table = cbo_Contexte.SelectedDisplayMember
    noForm.Init_Id_Onglet = cbo_Onglet.SelectedValueMember
    noForm.Init_Ecran_num_colonne = p_num_Colonne
    noForm.Init_Type_Champ = p_type_champ

		'-- Configurer le formulaire (charger les objets)
		If Not noForm.Formulaire_Configurer(Me._oBag, eModeSaisie.ajouter) Then
      noForm.Dispose()
      noForm = Nothing
      Exit Sub
    End If

    '-- Afficher la sous frame
    If noForm.ShowDialog() = DialogResult.OK Then
      _Flag_Liste_Modifiee = True
      Formulaire_Charger_Onglet()
    End If

    '-- KILL the window
    noForm.Dispose()
    noForm = Nothing

  End Sub

  ''' <summary>
  ''' Edits the selected row of the given column. Blank lines and an empty selection are ignored.
  ''' </summary>
  Private Sub Param_Modifier(ByVal p_num_Colonne As Integer)

    Dim noForm As New frmAdminMetaSaisie

    '-- Retourne la row sélectionnée dans la grille adéquate
    Dim l_000_Row As Common.dsMetaChamp0.crmp_meta_champRow = Me.Param_Get_Selected_Row(p_num_Colonne)
    If (l_000_Row Is Nothing) Then
      Exit Sub
    End If

    '-- Contrôle d'intégrité des actions
    If l_000_Row.type_champ = eTypeMetaChamp.empty Then
      Exit Sub
    End If

    '-- Adapter la form pour éfectuer un ajout
    With noForm

      .StartPosition = FormStartPosition.CenterParent

      '-- Configurer la Form
      .Id_Meta_champ = l_000_Row.id_meta_champ
      .Id_Table = l_000_Row.id_table
      .Lib_Table = cbo_Contexte.SelectedDisplayMember
      .Init_Id_Onglet = cbo_Onglet.SelectedValueMember
      .Init_Type_Champ = l_000_Row.type_champ


      '-- sauvegarder les informations à partir desquelles le no_champ est calculé (changement possibles dans la saisie)
      Dim i_Num_Bloc_Centaine As Integer = l_000_Row.Get_Num_Bloc()
      Dim s_ColumnName_Champ As String = l_000_Row.Get_ColumnName_Champ()

			'-- Configurer le formulaire (charger les objets)
			If Not .Formulaire_Configurer(Me._oBag, eModeSaisie.modifier) Then
        noForm.Dispose()
        noForm = Nothing
        Exit Sub
      End If


      '-- Afficher la sous frame
      If .ShowDialog() = DialogResult.OK Then

        _Flag_Liste_Modifiee = True
        Formulaire_Charger_Onglet()

        ' The reload must come first so the column view no longer contains a field that moved to
        ' another tab before it is renumbered.
        If .Flag_changement_onglet Then
          Param_Renumeroter_Colonne(.Init_Ecran_num_colonne)
				End If


				' The RAZ is recorded on the synchronization session, which only exists between
				' Debute_ and Termine_Administration_Parametres.
				If .Flag_RAZ_Meta_Necessaire Then
					Mise_a_jour_Traitement_RAZ_Meta(.Id_Table, i_Num_Bloc_Centaine, s_ColumnName_Champ)
					_Flag_Synchro_Necessaire = True
				End If


      End If

      '-- KILL the window
      .Dispose()

    End With

  End Sub

  ''' <summary>
  ''' Deletes the selected separator or blank line, then renumbers its column.
  ''' </summary>
  Private Sub Param_Supprimer(ByVal p_num_Colonne As Integer)
    '-- Supprimer une ligne
    Dim l_msg As String

    '-- Retourne la row sélectionnée dans la grille adéquate
    Dim l_000_Row As Common.dsMetaChamp0.crmp_meta_champRow = Me.Param_Get_Selected_Row(p_num_Colonne)
    If l_000_Row Is Nothing Then
      Exit Sub
    End If

    '-- Constitution du dicTypeMetaChamp (instancié dans le constructeur de la form)
    Me._dic_TypeMetaChamp.Select(l_000_Row.type_champ)

    With Me._dic_TypeMetaChamp.SelectedItem

      '-- Vérifier l'intégrité du contrôle (doit être un séparateur)
      If Not .EstSeparateur Then
        Exit Sub
      End If

      '-- Demander confirmation (uniquement si plus d'une ligne ???
      If l_000_Row.type_champ = eTypeMetaChamp.splitter Then
        l_msg = g_Local.GetText(Asy.IdRes, "_#1308", "Suppression d'un séparateur")
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1309", "Le séparateur de section < %1 > va être supprimé.", l_000_Row.lib_champ) & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, l_msg) = MsgBoxResult.No Then
          Exit Sub
        End If
      End If

      '-- Supprimer la ligne
      If Not Me._App_MetaConfig.Remove_Splitter(l_000_Row.id_meta_champ) Then
        l_msg = g_Local.GetText(Asy.IdRes, "_#1308", "Suppression d'un séparateur")
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & Me._App_MetaConfig.ErrorMsg, MsgBoxStyle.Critical, l_msg)
        Exit Sub
      End If
      _Flag_Liste_Modifiee = True

      '-- Re-charger le contexte
      Formulaire_Charger_Onglet()

      '-- Renumeroter            
      Param_Renumeroter_Colonne(p_num_Colonne)

    End With

  End Sub

  Public Sub Param_Echanger_Ordre(ByVal p_num_Colonne As Integer, ByVal p_Descendre As Boolean)

    '--p_Descendre = true, on déscend
    '--p_Descendre = false, on monte

    Dim l_000_Row_Source As DataRowView
    Dim l_000_Row_Target As DataRowView
    Dim l_000_Row_Source2 As Common.dsMetaChamp0.crmp_meta_champRow
    Dim l_000_Row_Target2 As Common.dsMetaChamp0.crmp_meta_champRow

    Dim i_num_TargetId As Integer
    Dim i_num_tampon As Integer

    If p_num_Colonne = 1 Then
      '-- Verifier l'intégrité des index
      If Not (Me.gri_Param1.CurrentRowIndex = -1 OrElse (Me.gri_Param1.CurrentRowIndex = 0 And Not p_Descendre) OrElse (Me.gri_Param1.CurrentRowIndex = (Me.dv_ListeMetaChamp1.Count - 1) And p_Descendre)) Then
        '-- Recuperer l'objet ROW de la source
        l_000_Row_Source = Me.dv_ListeMetaChamp1.Item(Me.gri_Param1.CurrentRowIndex)
        '-- Calculer l'index de target
        i_num_TargetId = IIf(p_Descendre, Me.gri_Param1.CurrentRowIndex + 1, Me.gri_Param1.CurrentRowIndex - 1)
        '-- Recuperer l'objet ROW de la target
        l_000_Row_Target = Me.dv_ListeMetaChamp1.Item(i_num_TargetId)
        '-- Ici, on a tout !!!
      Else
        Exit Sub
      End If
    Else
      '-- Verifier l'intégrité des index
      If Not (Me.gri_Param2.CurrentRowIndex = -1 OrElse (Me.gri_Param2.CurrentRowIndex = 0 And Not p_Descendre) OrElse (Me.gri_Param2.CurrentRowIndex = (Me.dv_ListeMetaChamp2.Count - 1) And p_Descendre)) Then
        '-- Recuperer l'objet ROW de la source
        l_000_Row_Source = Me.dv_ListeMetaChamp2.Item(Me.gri_Param2.CurrentRowIndex)
        '-- Calculer l'index de target
        i_num_TargetId = IIf(p_Descendre, Me.gri_Param2.CurrentRowIndex + 1, Me.gri_Param2.CurrentRowIndex - 1)
        '-- Recuperer l'objet ROW de la target
        l_000_Row_Target = Me.dv_ListeMetaChamp2.Item(i_num_TargetId)
        '-- Ici, on a tout !!!
      Else
        Exit Sub
      End If
    End If

    ' The swap works on the typed rows behind the two view entries, so both columns share one
    ' table and the change reaches ds_ListeMetaChamp directly.
    l_000_Row_Source2 = l_000_Row_Source.Row
    l_000_Row_Target2 = l_000_Row_Target.Row

    '-- Permuter les ordres d'affichage 
    i_num_tampon = l_000_Row_Source2.ecran_num_ligne
    l_000_Row_Source2.ecran_num_ligne = l_000_Row_Target2.ecran_num_ligne
    l_000_Row_Target2.ecran_num_ligne = i_num_tampon

    '-- Sauvegarder
    Me._App_Generique.Update_Liste_Generique(Me.ds_ListeMetaChamp.GetChanges)
    _Flag_Liste_Modifiee = True

    '-- Re-charger le contexte
    Formulaire_Charger_Onglet()

    '-- Identifier la selected Row
    If p_num_Colonne = 1 Then
      Me.gri_Param1.Select(i_num_TargetId)
    Else
      Me.gri_Param2.Select(i_num_TargetId)
    End If

  End Sub

  ''' <summary>
  ''' Moves the selected row to the other column, then renumbers the column it left.
  ''' </summary>
  Private Sub Param_Changer_Colonne(ByVal p_Ancien_num_Colonne As Integer)
    '-- Changer de colonne (droite <-> gauche)

    '-- Settings
    Dim l_msg As String

    '-- Declarations    
    Dim l_000_Row_Source As Common.dsMetaChamp0.crmp_meta_champRow
    Dim i_Nouveau_num_Colonne As Integer

    If p_Ancien_num_Colonne = 1 Then
      i_Nouveau_num_Colonne = 2
    Else
      i_Nouveau_num_Colonne = 1
    End If

    '-- Retourne la row sélectionnée dans la grille adéquate
    l_000_Row_Source = Me.Param_Get_Selected_Row(p_Ancien_num_Colonne)
    If l_000_Row_Source Is Nothing Then
      Exit Sub
    End If

    '-- Effectuer le changement de colonne
    If Not Me._App_MetaConfig.Update_Onglet_Colonne_Champ(l_000_Row_Source.id_meta_champ, l_000_Row_Source.id_meta_onglet, i_Nouveau_num_Colonne) Then
      l_msg = g_Local.GetText(Asy.IdRes, "_#0293", "Changement de colonne d'un champ")
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0162", "Déplacement impossible") & " : " & Me._App_MetaConfig.ErrorMsg, MsgBoxStyle.Critical, l_msg)
      Exit Sub
    End If

    _Flag_Liste_Modifiee = True

    '-- Rafraichier l'affichage
    Formulaire_Charger_Onglet()

    '-- Renumeroter l'ordre d'affichage de l'ancienne colonne
    Param_Renumeroter_Colonne(p_Ancien_num_Colonne)

  End Sub

  ''' <summary>
  ''' Rewrites ecran_num_ligne as 1..n for the given column, saves it and reloads.
  ''' </summary>
  Private Sub Param_Renumeroter_Colonne(ByVal p_num_Colonne As Integer)
    '-- Renumeroter les lignes de la colonne 1,2,3 ... à partir de vuide (et y compris tous les séparateurs)
    '-- Mettre à jour l'affichage et la base de données.

    '-- Settings
    Dim l_000_Row As Common.dsMetaChamp0.crmp_meta_champRow

    '-- Declarations    
    Dim i_num_Ligne As Integer = 0

    '-- Remplir les champs [ecran_num_ligne] (même avec les champs invisibles)
    Dim l_000_DataView As DataView
    If p_num_Colonne = 1 Then
      l_000_DataView = Me.dv_ListeMetaChamp1
    Else
      l_000_DataView = Me.dv_ListeMetaChamp2
    End If

    For Each l_DataRowView As DataRowView In l_000_DataView
      l_000_Row = CType(l_DataRowView.Row, Common.dsMetaChamp0.crmp_meta_champRow)
      With l_000_Row
        '-- +1 ligne consommée en écran
        i_num_Ligne += 1
        '-- Renumeroter (y compris pour les lignes "invisibles"
        .ecran_num_ligne = i_num_Ligne
      End With
    Next

    '-- Sauvegarder
    Me._App_Generique.Update_Liste_Generique(Me.ds_ListeMetaChamp)

    '-- Re-charger le contexte
    Formulaire_Charger_Onglet()

  End Sub

#End Region

#End Region

  '-------------------------------------------------------------------------------
  '-- Initialiser les colonnes du datagrid
  '-------------------------------------------------------------------------------
#Region "GRIDS"

  ' Columns index declaarations
  Private Const _iCol_id_meta_champ As Integer = 0
  Private Const _iCol_actif As Integer = 1
  Private Const _iCol_type_champ As Integer = 2
  Private Const _iCol_couleur As Integer = 3

  ''' <summary>
  ''' Builds the style for one grid. It is called once per grid in Formulaire_Configurer, because
  ''' each call adds another table style and another set of handlers.
  ''' </summary>
  Private Sub Param_Initialiser_grille(ByVal p_grille As VSDataGrid)

    ' Create Tablestyle
    Dim l_TableStyle As New DataGridTableStyle

    ' Create Columns
    Dim l_ColStyle(4) As VSDataGridTextBoxColumn
    ' Five column styles, 0 to 4. Indices 0–3 match the _iCol_ constants and 4 is the label. Every
    ' style raises CellFormat into the same handler.
    For i As Integer = 0 To l_ColStyle.GetUpperBound(0)
      l_ColStyle(i) = New VSDataGridTextBoxColumn(i)
      AddHandler l_ColStyle(i).CellFormat, AddressOf gri_ParamX_FormatterCellules
    Next i

    ' Add to Grid's TableStyle
    p_grille.TableStyles.Add(l_TableStyle)

    With l_TableStyle
      .GridColumnStyles.AddRange(l_ColStyle)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = SystemColors.ControlText
      ' Must match the name of the table behind the DataViews, otherwise the grid ignores this
      ' style.
      .MappingName = "crmp_meta_champ"
      .ReadOnly = True
      .RowHeadersVisible = False
      .ColumnHeadersVisible = False
      .AllowSorting = False
    End With

    ' Hidden columns have width 0 but stay bound, so the formatter and the button logic can read
    ' id, actif, type_champ and cod_couleur by column index.
    With l_ColStyle(_iCol_id_meta_champ)
      .MappingName = "id_meta_champ"
      .ColumnType = eTextBoxColumnType.Text
      .Width = 0
    End With

    With l_ColStyle(_iCol_actif)
      .MappingName = "actif"
      .ColumnType = eTextBoxColumnType.[Boolean]
      .Width = 0
    End With

    With l_ColStyle(_iCol_type_champ)
      .MappingName = "type_champ"
      .ColumnType = eTextBoxColumnType.Text
      .Width = 0
    End With

    With l_ColStyle(_iCol_couleur)
      .HeaderText = "couleur"
      .MappingName = "cod_couleur"
      .Width = 0
    End With

    With l_ColStyle(4)
      .HeaderText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
      .MappingName = "lib_champ"
      .Width = 132
      .Autosize = True
    End With

    p_grille.CalcAutosize()

  End Sub


  Private Sub Param_Agencer_Boutons_Grille_1()

    If Me.gri_Param1.CurrentRowIndex = -1 Then
      Me.btn_ts_Param1_Modifier.Enabled = False
      Me.btn_ts_Param1_Supprimer.Enabled = False
      Exit Sub
    End If

    ' The type is read from hidden grid column _iCol_type_champ of the current row. Moving that
    ' column breaks this lookup.
    Me._dic_TypeMetaChamp.Select(CType(Me.gri_Param1.Item(Me.gri_Param1.CurrentRowIndex, _iCol_type_champ), eTypeMetaChamp))

    With Me._dic_TypeMetaChamp.SelectedItem

      If .Id <> eTypeMetaChamp.empty Then
        Me.btn_ts_Param1_Modifier.Enabled = True
      Else
        Me.btn_ts_Param1_Modifier.Enabled = False
      End If

      If .EstSeparateur Then
        Me.btn_ts_Param1_Supprimer.Enabled = True
      Else
        Me.btn_ts_Param1_Supprimer.Enabled = False
      End If

    End With

  End Sub

  Private Sub Param_Agencer_Boutons_Grille_2()

    If Me.gri_Param2.CurrentRowIndex = -1 Then
      Me.btn_ts_Param2_Modifier.Enabled = False
      Me.btn_ts_Param2_Supprimer.Enabled = False
      Exit Sub
    End If

    Me._dic_TypeMetaChamp.Select(CType(Me.gri_Param2.Item(Me.gri_Param2.CurrentRowIndex, _iCol_type_champ), eTypeMetaChamp))

    With Me._dic_TypeMetaChamp.SelectedItem

      If .Id <> eTypeMetaChamp.empty Then
        Me.btn_ts_Param2_Modifier.Enabled = True
      Else
        Me.btn_ts_Param2_Modifier.Enabled = False
      End If

      If .EstSeparateur Then
        Me.btn_ts_Param2_Supprimer.Enabled = True
      Else
        Me.btn_ts_Param2_Supprimer.Enabled = False
      End If

    End With

  End Sub


  Private Sub gri_ParamX_FormatterCellules(sender As Object, e As VSFormatCellEventArgs)

    '-- WARNING : ne pas effacer ça !!!
    e.Grid.SetRowBrushes(e)

    '-- Regulariser l'affichage
    If e.Grid.Item(e.Row, _iCol_type_champ) = (eTypeMetaChamp.empty) Then

      '-- Lignes vides
      e.BackBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.Gainsboro, Color.White)
      e.ForeBrush = Brushes.DarkGray
      e.NewText = _Text_Ligne_Vide

      e.Centered = True

    ElseIf e.Grid.Item(e.Row, _iCol_type_champ) = (eTypeMetaChamp.splitter) Then

      '-- Séparateur de section
      e.Centered = True
      ' cod_couleur is read as an ARGB integer for the separator background.
      e.BackBrush = New SolidBrush(Color.FromArgb(CInt(e.Grid.Item(e.Row, _iCol_couleur))))
      e.ForeBrush = Brushes.Black

    Else

      '-- Lignes normales
      e.BackBrush = Brushes.White
      e.ForeBrush = Brushes.Black

      ' Inactive fields are shown grey and struck through but still listed and counted in the
      ' numbering.
      If Not e.Grid.Item(e.Row, _iCol_actif) Then
        e.ForeBrush = Brushes.Gray
        e.TextFont = New Font(e.TextFont, FontStyle.Strikeout)
      End If

    End If

    '-- Cadrage de la ligne
    If e.RowState = eDataGridRowState.Current Then
      e.ShowBorder = True
      e.BorderPen = Me._Pen_Bordure
    End If

  End Sub

  ''' <summary>
  ''' Each grid is unhooked in its own Try, so an error on one grid neither stops the other nor
  ''' interrupts closing.
  ''' </summary>
  Private Sub gri_paramX_Deconnecter_Evenements()
    '-- Libérer les objets

    Try
      If Me.gri_Param1.TableStyles.Count > 0 Then
        For Each l_DataGridColumnStyle As DataGridColumnStyle In Me.gri_Param1.TableStyles.Item(0).GridColumnStyles
          If TypeOf l_DataGridColumnStyle Is VSDataGridTextBoxColumn Then
            RemoveHandler DirectCast(l_DataGridColumnStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf gri_ParamX_FormatterCellules
          End If
        Next
      End If
    Catch
    End Try

    Try
      If Me.gri_Param2.TableStyles.Count > 0 Then
        For Each l_DataGridColumnStyle As DataGridColumnStyle In Me.gri_Param2.TableStyles.Item(0).GridColumnStyles
          If TypeOf l_DataGridColumnStyle Is VSDataGridTextBoxColumn Then
            RemoveHandler DirectCast(l_DataGridColumnStyle, VSDataGridTextBoxColumn).CellFormat, AddressOf gri_ParamX_FormatterCellules
          End If
        Next
      End If
    Catch
    End Try

  End Sub

#End Region


  '-------------------------------------------------------------------------------
  '-- HANDLES dans la form ....
  '-------------------------------------------------------------------------------
#Region "HANDLES"

  Private Sub gri_Param1_CurrentCellChanged(sender As Object, e As EventArgs) Handles gri_Param1.CurrentCellChanged
    Me.Param_Agencer_Boutons_Grille_1()
  End Sub

  Private Sub gri_Param2_CurrentCellChanged(sender As Object, e As EventArgs) Handles gri_Param2.CurrentCellChanged
    Me.Param_Agencer_Boutons_Grille_2()
  End Sub

  Private Sub gri_Param1_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_Param1.DoubleClick
    Me.Param_Modifier(1)
  End Sub

  Private Sub gri_Param2_DoubleClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_Param2.DoubleClick
    Me.Param_Modifier(2)
  End Sub

  ''' <summary>
  ''' A double-click on the empty area adds a data field to that column.
  ''' </summary>
  Private Sub gri_Param1_BackgroundDoubleClick() Handles gri_Param1.BackgroundDoubleClick
    ' Create a new record
    Me.Param_Nouveau(1, eTypeMetaChamp.none)
  End Sub

  Private Sub gri_Param2_BackgroundDoubleClick() Handles gri_Param2.BackgroundDoubleClick
    ' Create a new record
    Me.Param_Nouveau(2, eTypeMetaChamp.none)
  End Sub

  Private Sub gri_Param1_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_Param1.KeyDown
    ' Delete follows the same rules as the Supprimer button, so data fields are not removed.
    If (e.KeyCode = Keys.Delete) Then
      Param_Supprimer(1)
    End If
  End Sub

  Private Sub gri_Param2_KeyDown(sender As Object, e As KeyEventArgs) Handles gri_Param2.KeyDown
    If (e.KeyCode = Keys.Delete) Then
      Param_Supprimer(2)
    End If
  End Sub

  Private Sub gri_Param1_DragDrop(Source As CalreVo.Controls.VSGridDragEventArgs, Target As CalreVo.Controls.VSGridDragEventArgs) Handles gri_Param1.DragDrop

    ' Exit if no valid source selected or if target is nothing
    If Source.Grid Is Nothing OrElse Source.HitType <> DataGrid.HitTestType.Cell OrElse Source.Grid IsNot Me.gri_Param2 Then Exit Sub

    '-- Verifier que l'on vient de l'autre grille
    Param_Changer_Colonne(2)

    ' Unselect all selected rows
    Source.Grid.UnSelectAllRows()

  End Sub

  Private Sub gri_Param2_DragDrop(Source As CalreVo.Controls.VSGridDragEventArgs, Target As CalreVo.Controls.VSGridDragEventArgs) Handles gri_Param2.DragDrop

    ' Exit if no valid source selected or if target is nothing
    If Source.Grid Is Nothing OrElse Source.HitType <> DataGrid.HitTestType.Cell OrElse Source.Grid IsNot Me.gri_Param1 Then Exit Sub

    '-- Verifier que l'on vient de l'autre grille
    Param_Changer_Colonne(1)

    ' Unselect all selected rows
    Source.Grid.UnSelectAllRows()

  End Sub

#Region "Toolbar"

#Region "modif de meta du projet Reflex"

  ''' <summary>
  ''' Opens the progress window before starting the session so progress events have a window to
  ''' update. Returns False when the session start failed.
  ''' </summary>
  Private Function Debute_Administration_Parametres() As Boolean

    Dim blnOK As Boolean

		' ___1 OUVERTURE de la fenêtre de synchronisation
		_AppSynchro = New AppLayer.claAppSynchroCRM(_oBag, g_WinUser.Option_CRM_Acceder_Admin_Uniquement)
		' Progress events update _frmSynchro through f_Rafraichir_Fenetre_Progression.
		AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression
		_frmSynchro = New frmSynchro

		With _frmSynchro
			.Text = g_Local.GetText(Asy.IdRes, "_#0418", "Progression de la synchronisation")
			.Formulaire_Configurer()
			.StartPosition = FormStartPosition.CenterScreen
			.Show()
		End With


		' ___2 DEBUT de session : on informe l'AppSynchro que le traitement va commencer
		blnOK = _AppSynchro.Debute_Administration_Parametres()

		' ___3 Affichage du CR
		Me.Refresh()


		' ___3 Terminaison
		If Not blnOK Then
			_frmSynchro.Close()
			_frmSynchro.Dispose()
			MsgBox(g_Local.GetText(Asy.IdRes, "_#2088", "L'initialisation de l'administration des paramètres s'est terminée en erreur !") & Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
		End If

		Return blnOK

  End Function

	Private Sub Mise_a_jour_Traitement_RAZ_Meta(ByVal p_id_table As Integer, ByVal p_num_bloc_centaine As Integer, ByVal p_colonne_valeur As String)

		' No session exists if the start failed or the session has already ended.
		If _AppSynchro Is Nothing Then
			MsgBox("Internal error : _AppSynchro n'est pas initialisé.")
			Exit Sub
		End If

		_AppSynchro.Traitement_Ajouter_RAZ_Meta_Champ(p_id_table, p_num_bloc_centaine, p_colonne_valeur)

	End Sub

	Private Sub Termine_Administration_Parametres()

		Dim blnOK As Boolean

		If _AppSynchro Is Nothing Then
			MsgBox("Internal error : _AppSynchro n'est pas initialisé.")
			Exit Sub
		End If


		' ___1 OUVERTURE de la fenêtre de synchronisation

		_frmSynchro.Show()


		' ___2 DEBUT de session : on informe l'AppSynchro que le traitement va commencer
		blnOK = _AppSynchro.Termine_Administration_Parametres(_Flag_Liste_Modifiee)


		' ___3 Terminaison
		_frmSynchro.Close()
		_frmSynchro.Dispose()
		Me.Refresh()
		If Not blnOK Then
			MsgBox(g_Local.GetText(Asy.IdRes, "_#2089", "La sauvegarde des parametres sur le serveur s'est terminée en erreur !") & Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
		End If

		' Cleared so later progress events return early at the check in
		' f_Rafraichir_Fenetre_Progression.
		_AppSynchro = Nothing

	End Sub

	Private Sub f_Rafraichir_Fenetre_Progression()
		If _AppSynchro Is Nothing Then Exit Sub

		With _frmSynchro
			.TitreProgression = _AppSynchro.BasesProgression
			.PourcentageProgression = _AppSynchro.PourcentageProgression
			.EtatProgression = _AppSynchro.EtatProgression
			.ModifieEtatProgression()
		End With
	End Sub

#End Region

  '----------------------------------------------------
  '-- handles liés aux controles de la form
  '----------------------------------------------------

#Region "COMBOS"

  Private Sub cbo_Contexte_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Contexte.SelectedIndexChanged
    If _FormulaireCharge Then
      Me.Formulaire_Charger_Contexte()
    End If
  End Sub

  Private Sub cbo_Onglet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Onglet.SelectedIndexChanged
    '-- Changer d'onglet
    If Me._FormulaireCharge And Not Me._Flag_Chargement_Contexte Then
      Me.Formulaire_Charger_Onglet()
    End If
  End Sub


#End Region

#Region "Boutons Previous/Next Ongllet"

  Private Sub btn_Onglet_Prev_Click(sender As Object, e As EventArgs) Handles btn_Onglet_Prev.Click
    If Not Me._Flag_Chargement_Contexte Then
      Me.Formulaire_Naviguer_Onglet(True)
    End If
  End Sub

  Private Sub btn_Onglet_Next_Click(sender As Object, e As EventArgs) Handles btn_Onglet_Next.Click
    If Not Me._Flag_Chargement_Contexte Then
      Me.Formulaire_Naviguer_Onglet(False)
    End If
  End Sub

  Private Sub btn_Onglet_Prev_MouseHover(sender As Object, e As EventArgs) Handles btn_Onglet_Prev.MouseHover
    Me._ToolTip.SetToolTip(DirectCast(sender, Control), g_Local.GetText(Asy.IdRes, "_#1310", "Voir l'onglet précédent"))
  End Sub

  Private Sub btn_Onglet_Next_MouseHover(sender As Object, e As EventArgs) Handles btn_Onglet_Next.MouseHover
    Me._ToolTip.SetToolTip(DirectCast(sender, Control), g_Local.GetText(Asy.IdRes, "_#1537", "Voir l'onglet suivant"))
  End Sub

#End Region

#Region "Grids et Toolbar"

  '-- Boutons gris_Paramx
  Private Sub btn_ts_Param1_Separateur_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Separateur.Click
    Me.Param_Nouveau(1, eTypeMetaChamp.splitter)
  End Sub

  Private Sub btn_ts_Param2_Separateur_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Separateur.Click
    Me.Param_Nouveau(2, eTypeMetaChamp.splitter)
  End Sub


  Private Sub btn_ts_Param1_LigneVide_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_LigneVide.Click
    Me.Param_Nouvelle_Ligne_blanche(1)
  End Sub

  Private Sub btn_ts_Param2_LigneVide_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_LigneVide.Click
    Me.Param_Nouvelle_Ligne_blanche(2)
  End Sub


  Private Sub btn_ts_Param1_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Nouveau.Click
    Me.Param_Nouveau(1, eTypeMetaChamp.none)
  End Sub

  Private Sub btn_ts_Param2_Nouveau_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Nouveau.Click
    Me.Param_Nouveau(2, eTypeMetaChamp.none)
  End Sub

  Private Sub btn_ts_Param1_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Modifier.Click
    Param_Modifier(1)
  End Sub

  Private Sub btn_ts_Param2_Modifier_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Modifier.Click
    Param_Modifier(2)
  End Sub

  Private Sub btn_ts_Param1_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Supprimer.Click
    Param_Supprimer(1)
  End Sub

  Private Sub btn_ts_Param2_Supprimer_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Supprimer.Click
    Param_Supprimer(2)
  End Sub


  Private Sub btn_ts_Param1_Monter_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Monter.Click
    Me.Param_Echanger_Ordre(1, False)
  End Sub

  Private Sub btn_ts_Param2_Monter_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Monter.Click
    Me.Param_Echanger_Ordre(2, False)
  End Sub

  Private Sub btn_ts_Param1_Descendre_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Descendre.Click
    Me.Param_Echanger_Ordre(1, True)
  End Sub

  Private Sub btn_ts_Param2_Descendre_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Descendre.Click
    Me.Param_Echanger_Ordre(2, True)
  End Sub


  Private Sub btn_ts_Param1_droite_Click(sender As Object, e As EventArgs) Handles btn_ts_Param1_Droite.Click
    Me.Param_Changer_Colonne(1)
  End Sub

  Private Sub btn_ts_Param2_gauche_Click(sender As Object, e As EventArgs) Handles btn_ts_Param2_Gauche.Click
    Me.Param_Changer_Colonne(2)
  End Sub


#End Region

#End Region

  Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
    Me.Close()
  End Sub

#End Region

End Class
