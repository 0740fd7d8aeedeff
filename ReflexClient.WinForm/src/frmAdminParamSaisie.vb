Imports CalreVo.Controls
Imports System.ComponentModel
Imports CalreVo.Kernel

''' <summary>
''' Dialog that builds one field per column of ds_ListeParam.Tables(0), then creates or edits one
''' row of it. It validates the entry and saves it when the form closes.
''' </summary>
Public Class frmAdminParamSaisie

    'Propriétés publiques servant à transmettre les infos nécessaires lorsque le formulaire est affiché.
    Public ds_ListeParam As DataSet
    ''' <summary>
    ''' Used in modification mode, and also while the fields are generated for
    ''' cod_env_consolidation.
    ''' </summary>
    Public _Idx_Param As Integer = 0        'Index du paramètre dans le DataTable si MODIFICATION 
    Public _Titre As String = ""            'Titre de la fenêtre
    Public _Id_Env As Integer = 0           'ID de l'environnement
    Public _Column_Filtre As String = ""    'Code de la colonne servant de filtre
    Public _Id_Filtre As Integer = 0        'Valeur de la colonne servant de filtre
    Public _Flag_Table_ERPable As Boolean = False       'True si la table concernée est une table ERPable
    Public _Num_colonne As Integer = 1      'Numéro de colonne si l'on souhaite généner le paramètre dans une colonne différente de Une
    Public _Num_ordre As Integer = 1        'Numéro de ligne généré par défaut
    'Propriétés locales.
    Private _oBag As Common.claBag
    Private _App_Cache As AppLayer.claAppCache
    Private _App_Generique As AppLayer.claAppGenerique
    Private _App_OpportConfig As AppLayer.claAppOpportConfig
    Private _App_Geo As AppLayer.claAppGeo
    Private _App_Env As AppLayer.claAppEnv
    Private row_ListeParam As DataRow
    Private ds_ListeEtape As New Common.dsEtapeVente0
    Private _Controls() As Control  'Contient la liste des contrôles créés sur le formulaire de saisie
    Private _Flag_NumOrdre As Boolean = False
    Private _Flag_ScenarioDet As Boolean = False
    Private _Flag_Commune_fr As Boolean = False
    Private _Flag_Titre As Boolean = False
    Private _Flag_CategorieMem As Boolean = False
    Private _Flag_Meta_Onglet As Boolean = False
    Private _Flag_Meta_List_Elt As Boolean = False
    Private _Flag_Relation As Boolean = False
    Private _Flag_Env As Boolean = False
    Private _Flag_Mots_Cles As Boolean = False
    Private _idx_Control As Integer = -1
    Private _idx_Annule As Integer = -1
    Private _idx_EtapeVente As Integer = -1
    Private _idx_Priorite As Integer = -1
    Private _idx_Service As Integer = -1
    Private _idx_Couleur As Integer = -1
    Private _idx_Focus As Integer = -1
    Private _idx_Icone As Integer = -1
    Private _FormulaireCharge As Boolean = False        'Indique que le formulaire est chargé
    Private _ModeSaisie As eModeSaisie                  'Indique si la saisie est une création ou une modification
    Private _SaisieEnregistree As Boolean = False       'Passe à True si la saisie a été sauvegardée
    Private _Btn_OK_clic As Boolean = False             'Indique si l'utilisateur a cliqué sur le bouton OK
    Private _Btn_Escape_clic As Boolean = False         'Indique que l'utilisateur a fait Echap
    Private _ToolTip As New ToolTip
    Private _oVSCtlManager As New VSCtlManager
    Private _oSoundex As New claSoundex
    Private _Ima_Icones As ImageList

    'Largeurs des contrôles de saisie utilisés
    Private Const _ct_BoxWidth = 276
    Private Const _ct_ControlWidth = 416

    ''' <summary>
    ''' Maps each lowercase keyword of the other parameters to "table 'label'", for the conflict
    ''' message.
    ''' </summary>
    Private _dic_MotsCles_Agenda As New Dictionary(Of String, String)


#Region "Constructeurs"

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Initialise le formulaire pour affichage
        Formulaire_Initialiser()

    End Sub

#End Region

#Region "Form_Events"

    ''' <summary>
    ''' KeyPreview is set on the form, so Escape reaches it even when a child control has the focus.
    ''' The flag makes OnClosing abandon instead of save.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The order of the branches decides what closing means. Escape and Annuler abandon. The window
    ''' cross abandons in creation without asking. OK saves without asking. The cross in
    ''' modification saves after asking. DialogResult is OK if any save happened while the dialog
    ''' was open, including earlier "OK et suivant" saves.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'Fermeture du formulaire.
        If _Btn_Escape_clic Then
            'Si Echap : abandonne toutes les modifications
            Param_Saisie_Abandonner()
            Formulaire_Deconnecter_Evenements()
            'Déclare OK uniquement si sauvegarde effectuée préalablement
            Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort)
            Return   'Quitte le formulaire
        ElseIf Not _Btn_OK_clic AndAlso _ModeSaisie = eModeSaisie.MODE_CREATION Then
            'Croix de fermeture de la fenêtre : abandonner toutes les modifications en cours
            Param_Saisie_Abandonner()
            Formulaire_Deconnecter_Evenements()
            'Déclare OK uniquement si sauvegarde effectuée préalablement
            Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort)
            Return   'Quitte le formulaire
        ElseIf Param_Saisie_Enregistrer(Not _Btn_OK_clic) Then
            'Sauvegarde avec demande de confirmation de l'utilisateur
            Formulaire_Deconnecter_Evenements()
            'Déclare OK uniquement si sauvegarde effectuée préalablement
            Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort)
            Return   'Quitte le formulaire
        Else
            'Si enregistrement non fait : considère que l'utilisateur a cliqué sur la croix de fermeture
            _Btn_OK_clic = False
            ' The close is refused when validation or saving fails. Resetting the OK flag means
            ' the next cross is handled as a cross and not as OK.
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Sub_Initialiser"

    Private Sub Formulaire_Initialiser()
        'Prépare le tooltip
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True  'Visible même si la fenêtre n'est pas active

        'Ajuste les libellés.
        Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' This must be called after the public fields are set and before the form is shown. It returns
    ''' False when creation is refused (no sales step available, or no list selected). The table
    ''' flags must be set before the fields are generated, and the fields before the row is loaded,
    ''' because both steps use them.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As Common.claBag, ByVal p_Mode As eModeSaisie) As Boolean

        _oBag = p_oBag
        _ModeSaisie = p_Mode
        _SaisieEnregistree = False

        _App_Cache = New AppLayer.claAppCache(_Id_Env, _oBag.UserInfo, False)
        _App_Generique = New AppLayer.claAppGenerique(_Id_Env, g_WinUser.Id_User)
        ' Only the table name selects the special handling, and at most one flag is set. Other
        ' tables get generic handling only.
        If ds_ListeParam.Tables(0).TableName = "crmp_scenario_det" Then
            _Flag_ScenarioDet = True
            _App_OpportConfig = New AppLayer.claAppOpportConfig(_oBag, _Id_Env)
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_commune_fr" Then
            _Flag_Commune_fr = True
            _App_Geo = New AppLayer.claAppGeo(_Id_Env)
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_titre" Then
            _Flag_Titre = True
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_categorie_mem" Then
            _Flag_CategorieMem = True
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_meta_onglet" Then
            _Flag_Meta_Onglet = True
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_meta_list_elt" Then
            _Flag_Meta_List_Elt = True
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_relation" Then
            _Flag_Relation = True
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_env" Then
            _Flag_Env = True
            _App_Env = New AppLayer.claAppEnv(_oBag)
        ElseIf ds_ListeParam.Tables(0).TableName = "crmp_fam_rdv" OrElse ds_ListeParam.Tables(0).TableName = "crmp_motif_absence" OrElse ds_ListeParam.Tables(0).TableName = "crmp_type_tache" Then
            _Flag_Mots_Cles = True
        End If

        'Bouton OK + suivant ne disponible qu'en cas de mode de saisie en INSERTION.
        Me.btn_Suivant.Visible = (p_Mode = eModeSaisie.MODE_CREATION)
        'Génération dynamique des contrôles
        Formulaire_Generer_Champs()

        'Charge les données.
        Dim blnOK As Boolean
        If p_Mode = eModeSaisie.MODE_CREATION Then
            blnOK = Param_Saisie_Initialiser()
        Else
            blnOK = Param_Saisie_Charger()
        End If
        ' This runs after the row is created or loaded, because the current row is left out of the
        ' list by its first column.
        If _Flag_Mots_Cles Then f_Preparer_Mots_Cles_Agenda()

        Return blnOK

    End Function

#End Region

#Region "Localiser"

    Private Sub Formulaire_Localiser()

        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

    End Sub

#End Region

#Region "Génération_Dynamique"

    ''' <summary>
    ''' Step 1 sizes _Controls so that it matches exactly what step 2 creates. A column that step 2
    ''' skips must take 1 off idx_Add, and a column that makes extra controls must add them. idx_Add
    ''' starts at -1 because ReDim takes an upper bound, not a count.
    ''' </summary>
    Private Sub Formulaire_Generer_Champs()

        Dim ds_Table As DataTable
        Dim ds_Col As DataColumn
        Dim nb_Ctls, nb_Flds As Integer
        Dim l_Height As Integer
        Dim idx_Add As Integer = -1
        ds_Table = Me.ds_ListeParam.Tables(0)

        '1- Compte le nombre de champs à afficher.
        '-----------------------------------------
        _Flag_NumOrdre = False
        For Each ds_Col In ds_Table.Columns
            Select Case ds_Col.ColumnName
                Case "num_ordre"
                    'Un VSTextbox
                    _Flag_NumOrdre = True
                    idx_Add -= 1
                Case "soundex_ville", "id_equipecom", "id_table"
                    'Champ masqué
                    idx_Add -= 1
                Case "lib_etape_vente"
                    If _Flag_ScenarioDet Then
                        'Un VSComboBox
                        idx_Add -= 1
                    End If
                Case "cod_env_consolidation"
                    If g_AppLayer.Registry_Srv_Option_Consolidation Then
                        If _ModeSaisie <> eModeSaisie.MODE_CREATION AndAlso ds_Table.Rows(_Idx_Param)("id_env") <= 1 Then
                            idx_Add -= 1
                        End If
                    End If
                Case "annule"
                    'Un VSCheckbox
                    idx_Add -= 1
                ' Formulaire_Generer_Couleur advances the index by 3 slots: one empty row, the
                ' label, then the picture box.
                Case "code_couleur"
                    '1 Titre + 1 picture + 1 libellé
                    idx_Add += 2
                ' The title and the four text lines advance the index by 7 slots in all, and the
                ' keyword field itself takes 1 more. That makes 8 slots for this column.
                Case "mots_cles_debut"
                    'Un bloc Libellé + Titre + Libellés pour les 7 colonnes
                    idx_Add += 7
            End Select
        Next

        'Nbr de contrôles possibles = nbr de champs non masqués + nbr contrôles supplémentaires
        nb_Ctls = ds_Table.Columns.Count + idx_Add
        ' Upper bound, so there are nb_Ctls + 1 slots. Example: 6 columns with "num_ordre" and
        ' "annule" give idx_Add = -3, nb_Ctls = 3 and slots 0 to 3.
        ReDim _Controls(nb_Ctls)     'Dimensionne pour Count contrôles.
        _idx_Control = -1            'Initialise l'index sur le premier item disponible
        _idx_Annule = -1
        _idx_EtapeVente = -1
        _idx_Focus = -1
        _idx_Icone = -1
        '2- Génère les champs nécessaires.
        '---------------------------------

        For Each ds_Col In ds_Table.Columns
            'Génère les champs nécessaires.
            Select Case ds_Col.ColumnName
                Case "num_ordre"
                    'PASS : généré ultérieurement par la procédure spécifique pour num_ordre
                Case "soundex_ville", "id_equipecom", "id_table"
                    'PASS : ne pas voir dans le formulaire
                Case "lib_etape_vente"
                    If Not _Flag_ScenarioDet Then
                        Formulaire_Generer_1_Champ(ds_Table, ds_Col)
                    End If
                Case "id_env"
                    If _Flag_Env Then
                        Formulaire_Generer_1_Champ(ds_Table, ds_Col)
                    End If
                Case "cod_env_consolidation"
                    If g_AppLayer.Registry_Srv_Option_Consolidation Then
                        Formulaire_Generer_Champ_Cod_Env_Consolidation(ds_Table, ds_Col)
                    End If
                Case "annule"
                    'PASS : généré ultérieurement pour satisfaire l'ordre de tabulation
                Case "mots_cles_debut"
                    Formulaire_Generer_Titre(g_Local.GetText(Asy.IdRes, "_#2095", "Import automatique d'évènements depuis Outlook ou Google Calendar"), "titre_mots_cles", 1)
                    Formulaire_Generer_Libelle(g_Local.GetText(Asy.IdRes, "_#2096", "Listes de mots-clés permettant la détection d'évenements à importer."), "lbl_mots_cles_1", 2)
                    Formulaire_Generer_Libelle(g_Local.GetText(Asy.IdRes, "_#2097", "Les mots-clés doivent être séparés par des points-virgules."), "lbl_mots_cles_2", 3)
                    Formulaire_Generer_Libelle(g_Local.GetText(Asy.IdRes, "_#2098", "Si le mot-clé est entouré de guillemets la recherche se fera par mot entier."), "lbl_mots_cles_3", 4)
                    Formulaire_Generer_Libelle(g_Local.GetText(Asy.IdRes, "_#2099", "La recherche ne tient compte ni de la casse, ni des accents."), "lbl_mots_cles_4", 5)
                    Formulaire_Generer_1_Champ(ds_Table, ds_Col)
                Case Else
                    Formulaire_Generer_1_Champ(ds_Table, ds_Col)
            End Select

        Next

        'Défini la hauteur de la fenêtre.
        nb_Flds = nb_Ctls
        ' One 24-pixel row per slot (nb_Ctls + 1), an 8-pixel top margin, then a 12-pixel gap and
        ' the buttons. Example: nb_Ctls = 4 gives 8 + 120 + 12 + 23 = 163. The buttons are
        ' anchored to the bottom, so they follow the new height.
        l_Height = 8 + 24 * (nb_Flds + 1)
        l_Height += 12 + btn_OK.Height
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, l_Height)

        'Rajoute tous les contrôles à la collection Controls du formulaire (==> à l'affichage).
        Me.Controls.AddRange(_Controls)

    End Sub

    'Ne génère pas de champ pour cod_env_consolidation si: - l'option n'est pas activée, ou bien -l'environnement est le CENTRAL, ou bien -le champ est salisable (création)
    Private Sub Formulaire_Generer_Champ_Cod_Env_Consolidation(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)
        If _ModeSaisie = eModeSaisie.MODE_CREATION Then
            Formulaire_Generer_1_Champ(p_ds_Table, p_ds_Col)
            Exit Sub
        End If

        'Sinon: seulement si non central
        row_ListeParam = ds_ListeParam.Tables(0).Rows(_Idx_Param)
        ' In modification mode a row with an id_env of 1 or less gets no field. This reads the row
        ' by _Idx_Param before Param_Saisie_Charger runs, so the index must already be valid here.
        If row_ListeParam("id_env") > 1 Then
            Formulaire_Generer_1_Champ(p_ds_Table, p_ds_Col)
        End If

    End Sub

    ''' <summary>
    ''' Column names are checked before data types, so the named columns get their own control
    ''' whatever their type. Each special branch keeps the index of the control it just created, and
    ''' the load and save code later addresses that control by this index.
    ''' </summary>
    Private Sub Formulaire_Generer_1_Champ(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)

        If p_ds_Col.ColumnName = "id_etape_vente" AndAlso _Flag_ScenarioDet Then
            Formulaire_Generer_ComboBox(p_ds_Table, p_ds_Col)
            _idx_EtapeVente = _idx_Control
        ElseIf p_ds_Col.ColumnName = "id_priorite" Then
            Formulaire_Generer_ComboBox(p_ds_Table, p_ds_Col)
            _idx_Priorite = _idx_Control
        ElseIf p_ds_Col.ColumnName = "id_service" AndAlso _Flag_Titre Then
            Formulaire_Generer_ComboBox(p_ds_Table, p_ds_Col)
            _idx_Service = _idx_Control
        ElseIf p_ds_Col.ColumnName = "code_couleur" Then
            Formulaire_Generer_Couleur(p_ds_Table, p_ds_Col)
            ' The index now points to the picture box, which is the slot that holds the colour.
            _idx_Couleur = _idx_Control
        ElseIf p_ds_Col.ColumnName = "num_icone" Then
            Formulaire_Generer_ComboBox_Icone(p_ds_Table, p_ds_Col)
            _idx_Icone = _idx_Control
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Boolean") Then
            Formulaire_Generer_CheckBox(p_ds_Table, p_ds_Col)
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Byte") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Int16") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Int32") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Int64") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Decimal") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.Double") Then
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[Decimal])
        ElseIf p_ds_Col.DataType Is Type.GetType("System.DateTime") Then
            Formulaire_Generer_DateTimeBox(p_ds_Table, p_ds_Col, eDateTimeBoxDataType.[Date])
        Else
            Formulaire_Generer_TextBox(p_ds_Table, p_ds_Col, eTextBoxDataType.[String])
        End If

    End Sub

    Private Sub Formulaire_Generer_TextBox(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn, ByVal p_DataType As eTextBoxDataType)
        Dim ctl As VSTextBox

        ' The hide list does not apply to the first generated control, so the first column always
        ' gets a box. Hidden columns return before the index moves, so they take no slot and no
        ' row.
        If _idx_Control > -1 Then
            Select Case p_ds_Col.ColumnName
                Case "id_env", "id_scenario_vente", "id_famille_action", "id_meta_list", "cod_sect_naf"
                    'Ne pas voir
                    Exit Sub
                Case "cod_erp"
                    'Voir que si l'entité est "ERPable"
                    If _Flag_Table_ERPable = False Then Exit Sub
            End Select
        End If

        _idx_Control += 1
        _Controls(_idx_Control) = New VSTextBox
        ctl = CType(_Controls(_idx_Control), VSTextBox)
        ctl.BorderStyle = BorderStyle.FixedSingle
        ctl.BoxWidth = _ct_BoxWidth
        ctl.BoxLeft = 140
        ctl.Size = New Size(_ct_ControlWidth, 20)
        ctl.BoxBackColor = SystemColors.Window
        ctl.BoxForeColor = SystemColors.WindowText
        ctl.BoxRoBackColor = Color.LemonChiffon
        ctl.BoxRoForeColor = Color.Black
        ctl.LabelAlignment = StringAlignment.Near
        ctl.Name = "txt_" & p_ds_Col.ColumnName
        ctl.LabelText = frmAdminParam.Formulaire_Get_Lib_Colonne(p_ds_Col.ColumnName, True)
        ctl.BoxDataType = p_DataType
        ctl.TextAlign = HorizontalAlignment.Left
        ctl.DecimalDigits = 2       'v5.2, force 2 décimales au lieu de 0
        ctl.ZeroValue = eTextBoxZero.ZeroYes  'v5.2 Affiche les valeurs à 0.
        ctl.Location = New Point(8, 8 + 24 * _idx_Control)

        ctl.BindData(ds_ListeParam, p_ds_Table.TableName & "." & p_ds_Col.ColumnName)

        If p_DataType = eTextBoxDataType.[String] Then
            ' The control limit is lowered only when the column defines a smaller positive limit.
            If p_ds_Col.MaxLength > 0 And p_ds_Col.MaxLength < ctl.MaxLength Then
                ctl.MaxLength = p_ds_Col.MaxLength
            End If
        End If

        ' The first generated control holds the key. It is read-only, except id_env in creation,
        ' so that a new environment's id can be typed in.
        If _idx_Control = 0 Then
            'Si ID_ : devient grisé une fois passé le test ""
            If Not (p_ds_Col.ColumnName = "id_env" AndAlso _ModeSaisie = eModeSaisie.MODE_CREATION) Then
                ctl.ReadOnly = True
            End If
        ElseIf p_ds_Col.ColumnName = _Column_Filtre Or p_ds_Col.ColumnName = "id_equipecom" Or p_ds_Col.ColumnName = "colonne" Then
            'Si colonne de filtrage ou autres champs devant être générés automatiquement : lecture seule
            ctl.ReadOnly = True
        Else
            'Si pas encore définit : positionne le champ de focus.
            If _idx_Focus = -1 Then
                _idx_Focus = _idx_Control
            End If
        End If

        'Appliquer des masques selon les champs saisie
        If p_ds_Col.ColumnName = "id_env" Then
            ' id_env is limited to the range 1 to 250 by the control.
            ctl.MinValue = 1
            ctl.MaxValue = 250
        End If

        If p_ds_Col.ColumnName = "cod_erp" Then
            ctl.CharacterCasing = CharacterCasing.Upper
        End If

        If p_ds_Col.ColumnName = "cod_env_consolidation" Then
            ctl.CharacterCasing = CharacterCasing.Upper
            ' This limit of 3 replaces any limit taken from the column above.
            ctl.MaxLength = 3
        End If

        ctl = Nothing

    End Sub

    Private Sub Formulaire_Generer_DateTimeBox(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn, ByVal p_DataType As eDateTimeBoxDataType)
        Dim ctl As VSDateTimeBox

        _idx_Control += 1
        Me._Controls(_idx_Control) = New VSDateTimeBox
        ctl = CType(Me._Controls(_idx_Control), VSDateTimeBox)
        ctl.BorderStyle = BorderStyle.FixedSingle
        ctl.BoxWidth = _ct_BoxWidth
        ctl.Size = New Size(_ct_ControlWidth, 20)
        ctl.BoxBackColor = SystemColors.Window
        ctl.BoxForeColor = SystemColors.WindowText
        ctl.BoxRoBackColor = Color.LemonChiffon
        ctl.BoxRoForeColor = Color.Black
        ctl.LabelAlignment = StringAlignment.Near
        ctl.Name = "dat_" & p_ds_Col.ColumnName
        ctl.LabelText = frmAdminParam.Formulaire_Get_Lib_Colonne(p_ds_Col.ColumnName, True)
        ctl.BoxDataType = p_DataType
        ctl.TextAlign = HorizontalAlignment.Left
        ctl.Location = New Point(8, 8 + 24 * _idx_Control)

        ctl.BindData(ds_ListeParam, p_ds_Table.TableName & "." & p_ds_Col.ColumnName)

        'Si pas encore définit : positionne le champ de focus.
        If _idx_Focus = -1 Then _idx_Focus = _idx_Control
    End Sub

    Private Sub Formulaire_Generer_CheckBox(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)
        Dim ctl As VSCheckBox

        _idx_Control += 1
        Me._Controls(_idx_Control) = New VSCheckBox
        ctl = CType(Me._Controls(_idx_Control), VSCheckBox)
        ctl.Size = New Size(_ct_ControlWidth, 20)
        ctl.LabelAlignment = StringAlignment.Near
        ctl.Name = "chk_" & p_ds_Col.ColumnName
        ctl.LabelText = frmAdminParam.Formulaire_Get_Lib_Colonne(p_ds_Col.ColumnName, True)
        ctl.Location = New Point(8, 8 + 24 * _idx_Control)

        ctl.BindData(ds_ListeParam, p_ds_Table.TableName & "." & p_ds_Col.ColumnName)

        ' The index is kept so that Param_Saisie_Charger can grey out the cancel box.
        If p_ds_Col.ColumnName.ToLower = "annule" Then _idx_Annule = _idx_Control
    End Sub

    ''' <summary>
    ''' The combo is not bound to the dataset. Param_Saisie_Charger sets its value, and
    ''' Param_Saisie_Completer copies it back into the row.
    ''' </summary>
    Private Sub Formulaire_Generer_ComboBox(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)
        Dim ctl As VSComboBox

        _idx_Control += 1
        Me._Controls(_idx_Control) = New VSComboBox
        ctl = CType(Me._Controls(_idx_Control), VSComboBox)
        ctl.BoxWidth = _ct_BoxWidth
        ctl.Size = New Size(_ct_ControlWidth, 20)
        ctl.BoxBackColor = SystemColors.Window
        ctl.BoxForeColor = SystemColors.WindowText
        ctl.LabelAlignment = StringAlignment.Near
        ctl.Name = "cbo_" & p_ds_Col.ColumnName
        ctl.LabelText = frmAdminParam.Formulaire_Get_Lib_Colonne(p_ds_Col.ColumnName, True)
        ctl.Location = New Point(8, 8 + 24 * _idx_Control)

        'Si pas encore définit : positionne le champ de focus.
        If _idx_Focus = -1 Then
            _idx_Focus = _idx_Control
        End If

    End Sub

    ''' <summary>
    ''' The stored num_icone is the position of the image in this list. Reordering or inserting
    ''' images changes the meaning of saved rows.
    ''' </summary>
    Private Sub Formulaire_Generer_ComboBox_Icone(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)

        Dim ctl As VSComboBox
        Dim icono As Integer

        'Generation du VSComboBox
        _idx_Control += 1
        Me._Controls(_idx_Control) = New VSComboBox
        ctl = CType(Me._Controls(_idx_Control), VSComboBox)
        ctl.BoxWidth = 80
        ctl.Size = New Size(220, 20)
        ctl.BoxBackColor = SystemColors.Window
        ctl.BoxForeColor = SystemColors.WindowText
        ctl.LabelAlignment = StringAlignment.Near
        ctl.Name = "cbo_" & p_ds_Col.ColumnName
        ctl.LabelText = frmAdminParam.Formulaire_Get_Lib_Colonne(p_ds_Col.ColumnName, True)
        ctl.Location = New Point(8, 8 + 24 * _idx_Control)

        'Generation de la ImageList en parallele
        _Ima_Icones = New ImageList
        _Ima_Icones.ImageSize = New Size(16, 16)
        With _Ima_Icones.Images
            .Add(My.Resources.resImages.vide)
            .Add(My.Resources.resImages.crm_proximite)
            .Add(My.Resources.resImages.restaurant)
            .Add(My.Resources.resImages.hotel)
            .Add(My.Resources.resImages.crm_concurrent)
            .Add(My.Resources.resImages.crm_partenaire)
            .Add(My.Resources.resImages.concurrent_du_client)
            .Add(My.Resources.resImages.partenaire_du_client)
            .Add(My.Resources.resImages.fournisseur_du_client)
        End With

        'Change le comportement standard du VSComboBox en proposant des icones au lieu
        'du numero de l'icone dans la liste de selection
        icono = 8
        ctl.ImageList = _Ima_Icones
        ctl.ImageItemVisible = True
        For index As Integer = 0 To icono
            ctl.AddKey("  " & index, index)
        Next

        ctl = Nothing

        'Si pas encore définit : positionne le champ de focus.
        If _idx_Focus = -1 Then
            _idx_Focus = _idx_Control
        End If

    End Sub

    Private Sub Formulaire_Generer_Couleur(ByVal p_ds_Table As DataTable, ByVal p_ds_Col As DataColumn)
        Dim lbl As Label
        Dim pic As PictureBox

        ' Moving by 2 leaves one empty row before the label. The picture box then takes the next
        ' slot.
        _idx_Control += 2
        Me._Controls(_idx_Control) = New Label
        lbl = CType(Me._Controls(_idx_Control), Label)
        lbl.Size = New Size(_ct_ControlWidth, 20)
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.Name = "lbl_" & p_ds_Col.ColumnName
        lbl.BackColor = Color.Transparent
        lbl.Text = g_Local.GetText(Asy.IdRes, "_#0512", "Cliquez ci-dessous pour modifier la couleur associée :")
        lbl.Location = New Point(8, 8 + 24 * _idx_Control)
        lbl = Nothing

        _idx_Control += 1
        Me._Controls(_idx_Control) = New PictureBox
        pic = CType(Me._Controls(_idx_Control), PictureBox)
        pic.Size = New Size(200, 20)
        pic.BackColor = Color.White
        pic.Name = "pic_" & p_ds_Col.ColumnName
        pic.BorderStyle = BorderStyle.FixedSingle
        pic.Location = New Point(8 + 108, 8 + 24 * _idx_Control)

        ' The handler is removed in Formulaire_Deconnecter_Evenements when the form closes.
        AddHandler Me._Controls(_idx_Control).Click, AddressOf Couleur_Click

    End Sub

    Private Sub Formulaire_Generer_Titre(ByVal p_lib As String, ByVal p_nom As String, ByVal p_num_ligne As Integer)

        ' Moving by 2 leaves an empty row before the title. The increment at the end reserves one
        ' more slot, so the first text line after it skips a row.
        _idx_Control += 2
        Me._Controls(_idx_Control) = New Label
        Dim lbl As Label = CType(Me._Controls(_idx_Control), Label)
        lbl.Size = New Size(_ct_ControlWidth, 20)
        lbl.AutoSize = False
        lbl.Name = p_nom
        lbl.BackColor = Color.Gainsboro
        lbl.Text = p_lib
        lbl.TextAlign = ContentAlignment.MiddleCenter
        Dim pos_Y As Integer
        pos_Y = 8 + 24 * _idx_Control
        pos_Y -= (p_num_ligne - 1) * 6
        lbl.Location = New Point(8, pos_Y)
        _idx_Control += 1

    End Sub

    Private Sub Formulaire_Generer_Libelle(ByVal p_lib As String, ByVal p_nom As String, ByVal p_num_ligne As Integer)

        _idx_Control += If(p_num_ligne = 1, 2, 1)
        Me._Controls(_idx_Control) = New Label
        Dim lbl As Label = CType(Me._Controls(_idx_Control), Label)
        lbl.Size = New Size(_ct_ControlWidth, 20)
        lbl.AutoSize = True
        lbl.Name = p_nom
        lbl.BackColor = Color.Transparent
        lbl.Text = p_lib
        Dim pos_Y As Integer
        pos_Y = 8 + 24 * _idx_Control
        pos_Y -= (p_num_ligne - 1) * 6
        lbl.Location = New Point(8, pos_Y)

    End Sub

#End Region


    ''' <summary>
    ''' Only the colour picture boxes have a Click handler. Empty slots of _Controls fail the TypeOf
    ''' test, and any exception here is ignored.
    ''' </summary>
    Private Sub Formulaire_Deconnecter_Evenements()
        Dim ctrl As Control

        Try
            For Each ctrl In Me._Controls
                If TypeOf ctrl Is PictureBox Then
                    RemoveHandler ctrl.Click, AddressOf Couleur_Click
                End If
            Next
        Catch
        End Try

    End Sub

#Region "Saisie_Enregistrement"

#Region "Saisie_Initialiser|Charger|Completer|Valider"

    ''' <summary>
    ''' This runs on the first display and again after each "OK et suivant". The refusal checks
    ''' return before a new row is added, so a refusal leaves the dataset unchanged.
    ''' </summary>
    Private Function Param_Saisie_Initialiser() As Boolean
        Dim msg As String

        If _Flag_ScenarioDet Then
            _App_OpportConfig.Fill_Liste_EtapeDispo_ByScenario(ds_ListeEtape, _Id_Filtre, -1)

            'Vérifie qu'il y a au moins 1 étape de vente de disponible.
            If ds_ListeEtape.crmp_etape_vente.Rows.Count = 0 Then
                msg = g_Local.GetText(Asy.IdRes, "_#0214", "Création d'un paramètre")
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & g_Local.GetText(Asy.IdRes, "_#0215", "Aucune étape de vente disponible"), MsgBoxStyle.Critical, msg)
                Return False
            Else
                'S'il n'y a qu'une seule étape disponible : bouton "ok+suivant" grisé, sinon ça ne sert à rien (coquille)
                If ds_ListeEtape.crmp_etape_vente.Rows.Count = 1 Then Me.btn_Suivant.Enabled = False
            End If

            'Plug les combobox qui en ont besoin
            ScenarioDet_Plug_Combos()
        End If


        If _Flag_Titre Then
            Titre_Plug_Combos()
        End If

        If _Flag_Relation Then
            'Par defaut : le premier element
            CType(_Controls(_idx_Icone), VSComboBox).SelectedIndex = 0
        End If

        If _Flag_Meta_List_Elt AndAlso _Id_Filtre = 0 Then
            msg = g_Local.GetText(Asy.IdRes, "_#0214", "Création d'un paramètre")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & g_Local.GetText(Asy.IdRes, "_#0308", "Sélectionnez d'abord une liste"), MsgBoxStyle.Critical, msg)
            Return False
        End If


        'Flag qui indique au code que les valeurs affichées à l'utilisateur ne 
        'viennent pas de l'utilisateur mais sont générées automatiquement par le code.
        _FormulaireCharge = False

        'Création de la nouvelle ligne dans le dataset ==> le formulaire se met à jour via BindingContext.
        row_ListeParam = _App_Generique.Add_Row_Liste_Generique(ds_ListeParam, -1)
        'Renseigne l'Id du filtre si filtre utilisé
        If _Column_Filtre.Length > 0 Then row_ListeParam(_Column_Filtre) = _Id_Filtre

        _FormulaireCharge = True

        'Passe sur le dernier enregistrement.
        Me.BindingContext(ds_ListeParam, ds_ListeParam.Tables(0).TableName).Position = ds_ListeParam.Tables(0).Rows.Count - 1
        'Cherche le premier control disponible et lui passe le focus.
        If _idx_Focus > -1 Then
            Me.ActiveControl = _Controls(_idx_Focus)
            _Controls(_idx_Focus).Focus()
        End If

        'Définit le titre du formulaire
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0216", "Nouveau paramètre")

        Return True
    End Function

    ''' <summary>
    ''' In modification mode, _Idx_Param must be a valid row index. The combos are plugged before
    ''' their values are set.
    ''' </summary>
    Private Function Param_Saisie_Charger() As Boolean
        row_ListeParam = ds_ListeParam.Tables(0).Rows(_Idx_Param)

        If _Flag_ScenarioDet Then
            _App_OpportConfig.Fill_Liste_EtapeDispo_ByScenario(ds_ListeEtape, row_ListeParam("id_scenario_vente"), row_ListeParam("id_etape_vente"))

            'Plug les combobox qui en ont besoin
            ScenarioDet_Plug_Combos()
        End If


        If _Flag_Titre Then
            Titre_Plug_Combos()
        End If

        _FormulaireCharge = True     'Flag utilisé lors de la génération de dataset

        'Binding data sur le dataset contenant la liste des données.
        ds_ListeParam.AcceptChanges()

        'Fait pointer le BindingContext sur le paramètre sélectionné, ce qui déclenche l'affichage automatique des valeurs.
        Me.BindingContext(ds_ListeParam, ds_ListeParam.Tables(0).TableName).Position = _Idx_Param

        'Plug le code de la combo sur la valeur du champ, puis la combo auto générera le libellé correspondant.
        If _Flag_ScenarioDet Then
            CType(_Controls(_idx_EtapeVente), VSComboBox).SelectedValue = row_ListeParam("id_etape_vente")
        End If

        'Plug le code de la combo sur la valeur du champ, puis la combo auto générera le libellé correspondant.
        If _Flag_Titre Then
            CType(_Controls(_idx_Service), VSComboBox).SelectedValue = row_ListeParam("id_service")
        End If

        'Affiche la couleur associée. 
        If _Flag_CategorieMem Then
            ' code_couleur holds an ARGB integer. It makes a round trip with ToArgb in
            ' Param_Saisie_Completer.
            CType(_Controls(_idx_Couleur), PictureBox).BackColor = Color.FromArgb(row_ListeParam("code_couleur"))
        End If

        If _Flag_Relation Then
            'positionne la bonne ligne
            CType(_Controls(_idx_Icone), VSComboBox).SelectedIndex = row_ListeParam("num_icone")
        End If

        'Affiche la checkbox Actif ou annulé en grisé si variable initialisable
        If ds_ListeParam.Tables(0).Columns(0).ColumnName.StartsWith("id_") AndAlso row_ListeParam(0) = 0 Then
            If _idx_Annule > -1 Then
                CType(_Controls(_idx_Annule), VSCheckBox).Enabled = False
            End If
        End If

        'Cherche le premier control disponible et lui passe le focus.
        If _idx_Focus > -1 Then
            Me.ActiveControl = _Controls(_idx_Focus)
            _Controls(_idx_Focus).Focus()
        End If

        'Définit le titre du formulaire
        Me.Text = _Titre & " #" & row_ListeParam(0)

        Return True
    End Function

    Private Sub ScenarioDet_Plug_Combos()
        Dim ctl As VSComboBox

        ctl = CType(_Controls(_idx_EtapeVente), VSComboBox)
        ctl.DataSource = ds_ListeEtape.crmp_etape_vente
        ctl.DisplayMember = "lib_etape_vente"
        ctl.ValueMember = "id_etape_vente"

    End Sub

    Private Sub Titre_Plug_Combos()
        Dim ctl As VSComboBox

        ctl = CType(_Controls(_idx_Service), VSComboBox)
        ctl.DataSource = _App_Cache.ds_Service.crmp_service
        ctl.DisplayMember = "lib_service"
        ctl.ValueMember = "id_service"
    End Sub

    ''' <summary>
    ''' This must run before Param_Saisie_Valider. Values from unbound controls, such as
    ''' lib_etape_vente, only reach the row here, and the lib_ rule checks the row.
    ''' </summary>
    Private Sub Param_Saisie_Completer()
        'Récupère les valeurs depuis les champs personnalisés.
        If _Flag_ScenarioDet Then

            row_ListeParam("id_etape_vente") = CType(_Controls(_idx_EtapeVente), VSComboBox).SelectedValueMember
            row_ListeParam("lib_etape_vente") = CType(_Controls(_idx_EtapeVente), VSComboBox).SelectedDisplayMember

        End If

        'Récupère les valeurs depuis les champs personnalisés.
        If _Flag_Titre Then
            row_ListeParam("id_service") = CType(_Controls(_idx_Service), VSComboBox).SelectedValueMember
        End If

        'Récupère les valeurs depuis les champs personnalisés.
        If _Flag_CategorieMem Then
            row_ListeParam("code_couleur") = CType(_Controls(_idx_Couleur), PictureBox).BackColor.ToArgb
        End If

        'Récupère les valeurs depuis les champs personnalisés.
        If _Flag_Relation Then
            row_ListeParam("num_icone") = CType(_Controls(_idx_Icone), VSComboBox).SelectedIndex
        End If

        If _Flag_Commune_fr Then
            ' The soundex is recomputed on every save, so it follows the edited town name.
            row_ListeParam("soundex_ville") = _oSoundex.CalcSpellingSoundex(CType(row_ListeParam("ville"), String), 100)
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, after a message. The order is: control
    ''' input, required lib_ columns, environment rules, then import keywords.
    ''' </summary>
    Private Function Param_Saisie_Valider() As Boolean
        'Validation de la saisie.
        If Not _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then Return False

        'V1.1.7 : Tous les libellés sont obligatores
        Dim dc As DataColumn
        For Each dc In Me.ds_ListeParam.Tables(0).Columns
            If dc.ColumnName.StartsWith("lib_") Then
                If row_ListeParam(dc).ToString.Trim.Length = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0309", "Le champ '%1' est obligatoire", dc.ColumnName))
                    Return False
                End If
            End If
        Next

        'Validation de la saisie Espace Environnement
        If _Flag_Env Then
            'ID ENVIRONNEMENT
            dc = Me.ds_ListeParam.Tables(0).Columns("id_env")
            Dim env_id As Integer = CType(row_ListeParam(dc), Integer)
            'Vérifie que l'environnement n'existe pas déjà
            If _ModeSaisie = eModeSaisie.MODE_CREATION AndAlso _App_Env.Exists_Env(env_id) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1399", "Cet environnement existe déjà."), MsgBoxStyle.Critical, "")
                Return False
            End If
            'Vérifie que le code d'environnement de consolidation n'existe pas déjà si cette option est activée
            If g_AppLayer.Registry_Srv_Option_Consolidation Then
                'Environnement différent du central uniquement (code consolidation vide pour celui ci)
                If env_id > 1 Then
                    dc = Me.ds_ListeParam.Tables(0).Columns("cod_env_consolidation")
                    If _App_Env.Exists_Cod_Env_Consolidation(CType(row_ListeParam(dc), String), env_id) Then
                        MsgBox(g_Local.GetText(Asy.IdRes, "_#1494", "Le code environnement de consolidation existe déjà."), MsgBoxStyle.Critical, "")
                        Return False
                    End If
                End If
            End If
        End If

        If _Flag_Mots_Cles AndAlso Not Param_Saisie_Valider_Mots_Cles() Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Saisie_Mots_Cles"

    ''' <summary>
    ''' Collects the keywords of every appointment type, task type and absence reason. The first
    ''' parameter that holds a keyword is the one named in the conflict message. The row being
    ''' edited is left out of its own table.
    ''' </summary>
    Private Sub f_Preparer_Mots_Cles_Agenda()
        Dim ds As DataSet
        Dim same_table As Boolean
        'Ajoute les mots clés de tous les types de RDV
        ds = New Common.dsFamRdv0
        same_table = (ds_ListeParam.Tables(0).TableName = "crmp_fam_rdv")
        f_Preparer_Mots_Cles_Agenda_Table(ds, "lib_fam_rdv", "Type de rendez-vous", same_table)

        'Ajoute les mots clés de tous les types de tâches
        ds = New Common.dsTypeTache0
        same_table = (ds_ListeParam.Tables(0).TableName = "crmp_type_tache")
        f_Preparer_Mots_Cles_Agenda_Table(ds, "lib_type_tache", "Type de tâche", same_table)

        'Ajoute les mots clés de tous les types de motifs d'absence
        ds = New Common.dsMotifAbsence0
        same_table = (ds_ListeParam.Tables(0).TableName = "crmp_motif_absence")
        f_Preparer_Mots_Cles_Agenda_Table(ds, "lib_motif_absence", "Motif d'absence", same_table)
    End Sub

    ''' <summary>
    ''' Keywords are lowercased, split on ";" and empty entries are dropped. Spaces are not trimmed,
    ''' so " rdv" and "rdv" are different keys. Example: "Réunion;;RDV" gives "réunion" and "rdv".
    ''' </summary>
    Private Sub f_Preparer_Mots_Cles_Agenda_Table(ByVal p_ds As DataSet, ByVal p_col_lib As String, ByVal p_nom_table As String, ByVal p_meme_table As Boolean)
        Dim col_lib, col_begin, col_middle, col_end As DataColumn
        Dim row_data As DataRow
        Dim mc As String
        col_lib = p_ds.Tables(0).Columns(p_col_lib)
        col_begin = p_ds.Tables(0).Columns("mots_cles_debut")
        col_middle = p_ds.Tables(0).Columns("mots_cles_milieu")
        col_end = p_ds.Tables(0).Columns("mots_cles_fin")
        'Requete triee par ordre alphabetique (lib type tache)
        _App_Generique.Fill_Liste_Generique_Triee(p_ds, False)
        For Each row_data In p_ds.Tables(0).Rows
            ' Rows are matched by their first column, so only the row with the edited row's id is
            ' left out.
            If (Not p_meme_table) OrElse Not (row_data(0) = row_ListeParam(0)) Then
                If Not String.IsNullOrWhiteSpace(row_data(col_begin)) Then
                    For Each mc In CType(row_data(col_begin).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                        If Not _dic_MotsCles_Agenda.ContainsKey(mc) Then
                            _dic_MotsCles_Agenda.Add(mc, String.Format("{0} '{1}'", p_nom_table, row_data(col_lib)))
                        End If
                    Next
                End If
                If Not String.IsNullOrWhiteSpace(row_data(col_middle)) Then
                    For Each mc In CType(row_data(col_middle).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                        If Not _dic_MotsCles_Agenda.ContainsKey(mc) Then
                            _dic_MotsCles_Agenda.Add(mc, String.Format("{0} '{1}'", p_nom_table, row_data(col_lib)))
                        End If
                    Next
                End If
                If Not String.IsNullOrWhiteSpace(row_data(col_end)) Then
                    For Each mc In CType(row_data(col_end).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                        If Not _dic_MotsCles_Agenda.ContainsKey(mc) Then
                            _dic_MotsCles_Agenda.Add(mc, String.Format("{0} '{1}'", p_nom_table, row_data(col_lib)))
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' First, a keyword may appear only once across the three columns of this row: the same word in
    ''' the start and end columns is refused. Second, it must not appear in any other parameter
    ''' collected by f_Preparer_Mots_Cles_Agenda.
    ''' </summary>
    Private Function Param_Saisie_Valider_Mots_Cles() As Boolean

        Dim mots_cles As New List(Of String)
        Dim col_id_type_tache As DataColumn
        Dim col_lib_type_tache As DataColumn
        Dim col_begin, col_middle, col_end As DataColumn

        col_id_type_tache = Me.ds_ListeParam.Tables(0).Columns("id_type_tache")
        col_lib_type_tache = Me.ds_ListeParam.Tables(0).Columns("lib_type_tache")
        col_begin = Me.ds_ListeParam.Tables(0).Columns("mots_cles_debut")
        col_middle = Me.ds_ListeParam.Tables(0).Columns("mots_cles_milieu")
        col_end = Me.ds_ListeParam.Tables(0).Columns("mots_cles_fin")

        'Vérifie que le même mot clé n'apparait qu'une fois pour ce paramètre
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_begin)) Then
            For Each mc In CType(row_ListeParam(col_begin).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If mots_cles.Contains(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2100", "Le mot clé '%1' apparaît 2x pour ce paramètre", mc), MsgBoxStyle.Critical, "")
                    Return False
                Else
                    mots_cles.Add(mc)
                End If
            Next
        End If
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_middle)) Then
            For Each mc In CType(row_ListeParam(col_middle).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If mots_cles.Contains(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2100", "Le mot clé '%1' apparaît 2x pour ce paramètre", mc), MsgBoxStyle.Critical, "")
                    Return False
                Else
                    mots_cles.Add(mc)
                End If
            Next
        End If
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_end)) Then
            For Each mc In CType(row_ListeParam(col_end).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If mots_cles.Contains(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2100", "Le mot clé '%1' apparaît 2x pour ce paramètre", mc), MsgBoxStyle.Critical, "")
                    Return False
                Else
                    mots_cles.Add(mc)
                End If
            Next
        End If

        'Vérifie que les mots clés de débuts ne correspondent pas à ceux d'un autre paramètre
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_begin)) Then
            For Each mc In CType(row_ListeParam(col_begin).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If _dic_MotsCles_Agenda.ContainsKey(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2101", "Le mot clé '%1' existe déjà dans le paramètre %2", mc, _dic_MotsCles_Agenda.Item(mc)), MsgBoxStyle.Critical, "")
                    Return False
                End If
            Next
        End If
        'Vérifie que les mots clés de milieu ne correspondent pas à ceux d'un autre paramètre
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_middle)) Then
            For Each mc In CType(row_ListeParam(col_middle).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If _dic_MotsCles_Agenda.ContainsKey(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2101", "Le mot clé '%1' existe déjà dans le paramètre %2", mc, _dic_MotsCles_Agenda.Item(mc)), MsgBoxStyle.Critical, "")
                    Return False
                End If
            Next
        End If
        'Vérifie que les mots clés de fin ne correspondent pas à ceux d'un autre paramètre
        If Not String.IsNullOrWhiteSpace(row_ListeParam(col_end)) Then
            For Each mc In CType(row_ListeParam(col_end).ToLower.Split({";"c}, StringSplitOptions.RemoveEmptyEntries), String())
                If _dic_MotsCles_Agenda.ContainsKey(mc) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2101", "Le mot clé '%1' existe déjà dans le paramètre %2", mc, _dic_MotsCles_Agenda.Item(mc)), MsgBoxStyle.Critical, "")
                    Return False
                End If
            Next
        End If

        Return True

    End Function

#End Region

#Region "Saisie_Enregistrer|Abandonner"

    ''' <summary>
    ''' Returns True when the form may close. That means saved, nothing changed in modification, or
    ''' the user declined and the changes were rejected. Completing and validating come before
    ''' EndCurrentEdit, so a failed validation leaves the edit open.
    ''' </summary>
    Private Function Param_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Dim msg As String

        'Génère les données supplémentaires.
        Param_Saisie_Completer()
        'Validation de la saisie.
        If Not Param_Saisie_Valider() Then Return False

        'Valide définitivement la saisie dans le DataSet en cours avant l'update.
        Me.BindingContext(ds_ListeParam, ds_ListeParam.Tables(0).TableName).EndCurrentEdit()

        If _ModeSaisie = eModeSaisie.MODE_CREATION Then

            'Message de confirmation pour validation utilisateur
            If p_Confirmer Then
                msg = g_Local.GetText(Asy.IdRes, "_#0214", "Création d'un paramètre")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0217", "Voulez-vous enregistrer le nouveau paramètre ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, msg) = MsgBoxResult.No Then
                    ' RejectChanges also removes the row that was added for this creation.
                    Me.Param_Data_Annuler()
                    Return True
                End If
            End If

            'Enregistre les modifications.
            Return Param_Data_Creer()
        Else

            'On sort s'il n'y a rien à enregistrer
            If Not CalreVo.Kernel.DatasetTools.HasChanges(ds_ListeParam) Then Return True

            'Message de confirmation pour validation utilisateur
            If p_Confirmer Then
                msg = g_Local.GetText(Asy.IdRes, "_#0218", "Modification d'un paramètre")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0244", "Voulez-vous enregistrer les modifications apportées à ce paramètre ?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, msg) = MsgBoxResult.No Then
                    Me.Param_Data_Annuler()
                    Return True
                End If
            End If

            'Enregistre les modifications.
            Return Param_Data_Modifier()

        End If
    End Function

    ''' <summary>
    ''' RejectChanges reverts every uncommitted change in the dataset. Rows already saved by "OK et
    ''' suivant" were accepted, so they are kept.
    ''' </summary>
    Private Sub Param_Saisie_Abandonner()

        'Abandonne la saisie et valide définitivement le DataSet en cours.
        Me.BindingContext(ds_ListeParam.Tables(0)).CancelCurrentEdit()
        Me.Param_Data_Annuler()

    End Sub

#End Region

#Region "Enregistrement_BD"

    ''' <summary>
    ''' Only the pending changes are sent. AcceptChanges after a success means the next chained
    ''' creation sends only its own row. On failure the changes stay pending, so the user can
    ''' correct them and close again.
    ''' </summary>
    Private Function Param_Data_Creer() As Boolean
        Dim msg As String
        Dim blnOk As Boolean

        _FormulaireCharge = False       'Pour ne pas recharger le formulaire à la fin du MAJ

        If _Flag_ScenarioDet Then
            blnOk = _App_OpportConfig.Update_Liste_ScenarioDet(ds_ListeParam.GetChanges)
        Else
            blnOk = _App_Generique.Update_Liste_Generique(ds_ListeParam.GetChanges)
        End If

        If blnOk Then
            'Passe les modifications en validées.
            ds_ListeParam.AcceptChanges()
            Me._SaisieEnregistree = True

            'ré-initialise le flag de chargement du formulaire
            _FormulaireCharge = True

            Return True
        Else
            msg = g_Local.GetText(Asy.IdRes, "_#0214", "Création d'un paramètre")
            ' The error text is read from _App_Cache.ErrorMsg, not from the object that did the
            ' update.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Cache.ErrorMsg, MsgBoxStyle.Critical, msg)

            'ré-initialise le flag de chargement du formulaire
            _FormulaireCharge = True

            Return False
        End If

    End Function

    Private Function Param_Data_Modifier() As Boolean
        Dim msg As String
        Dim blnOk As Boolean

        _FormulaireCharge = False       'Pour ne pas recharger le formulaire à la fin du MAJ

        If _Flag_ScenarioDet Then
            blnOk = _App_OpportConfig.Update_Liste_ScenarioDet(ds_ListeParam.GetChanges)
        Else
            blnOk = _App_Generique.Update_Liste_Generique(ds_ListeParam.GetChanges)
        End If

        If blnOk Then
            'V 1.1.0 : Si commune : incrémente la version des communes
            If _Flag_Commune_fr Then _App_Geo.Increment_Version_Communes(False)
            'Passe les modifications en validées.
            ds_ListeParam.AcceptChanges()
            Me._SaisieEnregistree = True

            'ré-initialise le flag de chargement du formulaire
            _FormulaireCharge = True

            Return True
        Else
            msg = g_Local.GetText(Asy.IdRes, "_#0218", "Modification d'un paramètre")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Cache.ErrorMsg, MsgBoxStyle.Critical, msg)

            'ré-initialise le flag de chargement du formulaire
            _FormulaireCharge = True

            Return False
        End If

    End Function

    ''' <summary>
    ''' _FormulaireCharge is lowered while the rows are reverted.
    ''' </summary>
    Private Sub Param_Data_Annuler()
        _FormulaireCharge = False
        ds_ListeParam.RejectChanges()
        _FormulaireCharge = True
    End Sub

#End Region

#End Region

#Region "EventsHandlers"

    ''' <summary>
    ''' The dialog opens with the current colour, and Cancel keeps it. The colour reaches the row
    ''' only in Param_Saisie_Completer.
    ''' </summary>
    Private Sub Couleur_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmC As New ColorDialog()

        frmC.Color = CType(sender, PictureBox).BackColor
        If frmC.ShowDialog() = DialogResult.OK Then
            CType(sender, PictureBox).BackColor = frmC.Color
        End If

    End Sub

    ''' <summary>
    ''' OK only marks the click. Saving happens in OnClosing, which can refuse the close.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        'On valide et on quitte en indiquant qu'il y a une modification
        _Btn_OK_clic = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves without asking and keeps the form open on a new row. Closing later returns OK, because
    ''' _SaisieEnregistree stays True.
    ''' </summary>
    Private Sub btn_Suivant_Click(sender As Object, e As EventArgs) Handles btn_Suivant.Click
        'On valide et on passe à la création suivante

        'Sauvegarde sans demande de confirmation de l'utilisateur
        If Me.Param_Saisie_Enregistrer(False) Then
            Me.Param_Saisie_Initialiser()
            If _Flag_Mots_Cles Then
                _dic_MotsCles_Agenda.Clear()
                f_Preparer_Mots_Cles_Agenda()
            End If
        End If

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
        End Select
    End Sub

#End Region

End Class
