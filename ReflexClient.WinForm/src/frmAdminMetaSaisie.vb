' Edits one metadata field definition, or a section separator, of a table in a modal WinForms
' dialog whose controls are bound to a one-row typed dataset. The caller first sets Id_Table,
' Lib_Table and the Init_* properties. It then calls Formulaire_Configurer, which fills the combo
' boxes, binds the controls and either creates a new row or loads an existing one, and then shows
' the form. Closing drives the rest: OnClosing either abandons the edits or validates and saves
' them through claAppMetaConfig, possibly after confirmation prompts, and sets DialogResult. After
' a save the caller reads Id_Meta_champ and the read-only flags to learn whether the field moved
' tabs or whether the change requires clearing stored data.
Imports CalreVo.Kernel
Imports CalreVo.Controls

Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Public Class frmAdminMetaSaisie

#Region "Members"
  ''' <summary>
  ''' Context object given to Formulaire_Configurer; it supplies the environment id and is handed to
  ''' claAppMetaConfig and dicTypeMetaChamp.
  ''' </summary>
  Private _oBag As claBag
  '
  Private _Id_Meta_champ As Integer = 0
  ''' <summary>
  ''' Table whose fields are edited; passed to claAppMetaConfig and used to list only that table's
  ''' tabs.
  ''' </summary>
  Private _Id_Table As eSchemaTable
  Private _Lib_Table As String
  Private _Init_Id_Onglet As Integer
  ''' <summary>
  ''' Stays -1 unless the caller sets it; it is copied as is into the column of a newly created row.
  ''' </summary>
  Private _Init_Ecran_num_colonne As Integer = -1
  Private _Init_Ecran_num_ligne As Integer = -1
  ''' <summary>
  ''' Type chosen when the dialog opens; it decides which columns Formulaire_Plug_Champs binds, the
  ''' defaults of a new row, and whether titles speak of a field or a separator.
  ''' </summary>
  Private _Init_Type_Champ As eTypeMetaChamp
  '
  Private _Flag_RAZ_Meta_Necessaire As Boolean = False
  Private _Flag_NUMERIC_Meta_Necessaire As Boolean = False
  ''' <summary>
  ''' True after a modification save in which the tab was changed; computed by
  ''' Meta_Detecter_Changement_Onglet.
  ''' </summary>
  Private _Flag_changement_onglet As Boolean = False
  '
  Private ds_Onglets As dsMetaOnglet0
  ''' <summary>
  ''' One-row dataset that every editing control is bound to; it is created once in
  ''' Formulaire_Initialiser, so the same instance is bound in Formulaire_Plug_Champs and filled
  ''' later.
  ''' </summary>
  Private ds_DetailMetaChamp As Common.dsMetaChamp0
  ''' <summary>
  ''' Shortcut to row 0 of crmp_meta_champ, set once the row exists; most methods below read and
  ''' write the row directly rather than through the controls.
  ''' </summary>
  Private row_DetailMetaChamp As Common.dsMetaChamp0.crmp_meta_champRow
  '
  Private _App_MetaConfig As AppLayer.claAppMetaConfig
  Private _dic_TypeMetaChamp As dicTypeMetaChamp
  '
  Private _dt_TypeChamp As DataTable
  Private _dt_NbLignes As DataTable

  '
  Private _FormulaireCharge As Boolean = False
  ''' <summary>
  ''' Set when a row is created or loaded; OnClosing and the save path use it to choose between
  ''' creation and modification logic.
  ''' </summary>
  Private _ModeSaisie As eModeSaisie
  ''' <summary>
  ''' True only after Add_Detail_Champ or Update_Detail_Champ succeeds; it turns into
  ''' DialogResult.OK instead of Cancel.
  ''' </summary>
  Private _SaisieEnregistree As Boolean = False
  '
  Private _Btn_OK_clic As Boolean = False
  Private _Btn_Escape_clic As Boolean = False
  '
  Private _ToolTip As New System.Windows.Forms.ToolTip
  ''' <summary>
  ''' Runs the per-control validation of the form's boxes before the label check in
  ''' Meta_champ_Saisie_Valider.
  ''' </summary>
  Private _oVSCtlManager As New VSCtlManager

#End Region

#Region "Interface"
  ''' <summary>
  ''' The caller reads this after a creation to get the id of the new record.
  ''' </summary>
  Public Property Id_Meta_champ() As Integer
    Get
      Return _Id_Meta_champ
    End Get
    Set(ByVal value As Integer)
      _Id_Meta_champ = value
    End Set
  End Property
  Public Property Id_Table() As eSchemaTable
    Get
      Return _Id_Table
    End Get
    Set(ByVal value As eSchemaTable)
      _Id_Table = value
    End Set
  End Property
  Public Property Lib_Table() As String
    Get
      Return _Lib_Table
    End Get
    Set(ByVal value As String)
      _Lib_Table = value
    End Set
  End Property
  Public Property Init_Id_Onglet() As Integer
    Get
      Return _Init_Id_Onglet
    End Get
    Set(ByVal value As Integer)
      _Init_Id_Onglet = value
    End Set
  End Property

  Public Property Init_Ecran_num_colonne() As Integer
    Get
      Return _Init_Ecran_num_colonne
    End Get
    Set(ByVal value As Integer)
      _Init_Ecran_num_colonne = value
    End Set
  End Property
  Public Property Init_Ecran_num_ligne() As Integer
    Get
      Return _Init_Ecran_num_ligne
    End Get
    Set(ByVal value As Integer)
      _Init_Ecran_num_ligne = value
    End Set
  End Property
  Public Property Init_Type_Champ() As eTypeMetaChamp
    Get
      Return _Init_Type_Champ
    End Get
    Set(ByVal value As eTypeMetaChamp)
      _Init_Type_Champ = value
    End Set
  End Property
  Public ReadOnly Property Flag_RAZ_Meta_Necessaire() As Boolean
    Get
      Return _Flag_RAZ_Meta_Necessaire
    End Get
  End Property
  Public ReadOnly Property Flag_NUMERIC_Meta_Necessaire() As Boolean
    Get
      Return _Flag_NUMERIC_Meta_Necessaire
    End Get
  End Property
  Public ReadOnly Property Flag_changement_onglet() As Boolean
    Get
      Return _Flag_changement_onglet
    End Get
  End Property
#End Region

#Region "ClassLifeCycle"
  ''' <summary>
  ''' Only prepares the tooltip, the captions and an empty dataset; no data access happens until
  ''' Formulaire_Configurer is called.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    Formulaire_Initialiser()

  End Sub
#End Region

#Region "Form_Event"
  ''' <summary>
  ''' Escape is handled like the Annuler button: it sets the abandon flag before closing, so
  ''' OnClosing discards the edits.
  ''' </summary>
  Protected Overloads Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    If e.KeyCode = Keys.Escape Then
      _Btn_Escape_clic = True
      Close()
    End If
  End Sub

  ''' <summary>
  ''' Examples: Escape or Annuler gives Abort with every edit rejected. Closing by the title bar
  ''' without OK also gives Abort in creation mode, but in modification mode it saves after a
  ''' confirmation prompt. A save path that returns True yields OK when data was written, and Cancel
  ''' when the user declined or nothing had changed.
  ''' </summary>
  Protected Overloads Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
    If _Btn_Escape_clic Then
      'abandon
      Meta_champ_Saisie_Abandonner()
      DialogResult = DialogResult.Abort
    ElseIf (Not _Btn_OK_clic) AndAlso _ModeSaisie = eModeSaisie.eCreation Then
      'abandon
      Meta_champ_Saisie_Abandonner()
      DialogResult = DialogResult.Abort
    Else
      ' A confirmation is requested only when the user did not click OK, that is, when the dialog
      ' is closing some other way.
      If Meta_champ_Saisie_Enregistrer(Not _Btn_OK_clic) Then
        DialogResult = IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Cancel)
      Else
        '   erreurs à l'écran
        _Btn_OK_clic = False
        e.Cancel = True
      End If
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Called only from the constructor; the dataset created here must exist before
  ''' Formulaire_Plug_Champs binds to it.
  ''' </summary>
  Private Sub Formulaire_Initialiser()
    '
    ' Formulaire : initialisations diverses
    '
    _ToolTip.AutomaticDelay = 300
    _ToolTip.ShowAlways = True
    '
    Formulaire_Localiser()
    '
    ds_DetailMetaChamp = New dsMetaChamp0

  End Sub

#Region "Localisation"

  ''' <summary>
  ''' Each caption is looked up in the localisation resources by key, with the French text as the
  ''' fallback.
  ''' </summary>
  Private Sub Formulaire_Localiser()
    txt_Table.LabelText = g_Local.GetText(Asy.IdRes, "_#0419", "Table")
    txt_num_champ.LabelText = g_Local.GetText(Asy.IdRes, "_#0420", "Numéro du champ")
    chk_Actif.LabelText = g_Local.GetText(Asy.IdRes, "_#0421", "Champ actif")
    txt_lib_champ.LabelText = g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
    txt_Memo.LabelText = g_Local.GetText(Asy.IdRes, "_#1543", "Description info-bulle")
    cbo_Onglet.LabelText = g_Local.GetText(Asy.IdRes, "_#0760", "Onglet")
    txt_ecran_num_colonne.LabelText = g_Local.GetText(Asy.IdRes, "_#0422", "Colonne à l'écran")
    txt_ecran_num_ligne.LabelText = g_Local.GetText(Asy.IdRes, "_#0423", "Ligne à l'écran")
    cbo_Type_champ.LabelText = g_Local.GetText(Asy.IdRes, "_#0424", "Type de champ")
    txt_nb_decimale.LabelText = g_Local.GetText(Asy.IdRes, "_#0425", "Nombre de décimales")
    cbo_nb_lignes.LabelText = g_Local.GetText(Asy.IdRes, "_#1544", "Hauteur du champ mémo")
    cbo_Meta_list.LabelText = g_Local.GetText(Asy.IdRes, "_#1545", "Liste associée")

    pad_Couleur.LabelText = g_Local.GetText(Asy.IdRes, "_#0439", "Couleur")
    btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
    btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
  End Sub

#End Region

#Region "View"

  ''' <summary>
  ''' Must be called after Id_Table, Lib_Table and the Init_* properties are set and before the form
  ''' is shown, because they feed claAppMetaConfig, the type dictionary and the choice of bindings.
  ''' The combos are filled before binding, so bound ids map onto populated lists, and binding comes
  ''' before the row is created or loaded. Returns False when the row cannot be created or found.
  ''' </summary>
  Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
    _oBag = p_oBag
    _SaisieEnregistree = False

    ' Reset here so that an instance configured again does not carry flags over from an earlier
    ' save.
    _Flag_RAZ_Meta_Necessaire = False
    _Flag_NUMERIC_Meta_Necessaire = False

    _App_MetaConfig = New claAppMetaConfig(_oBag, _oBag.UserInfo.Id_Env, _Id_Table)

    txt_Table.BoxText = _Lib_Table
    '
    _dic_TypeMetaChamp = New dicTypeMetaChamp(_oBag)
    _dic_TypeMetaChamp.Select(_Init_Type_Champ)
    '
    Formulaire_Charger_ComboBox()
    '
    Formulaire_Plug_Champs()
    '
    If p_Mode = eModeSaisie.eCreation Then
      Return Meta_champ_Saisie_Initialiser()
    Else
      Return Meta_champ_Saisie_Charger()
    End If

  End Function

  ''' <summary>
  ''' Focus returns to the label every time the form is activated, not only when it is first shown.
  ''' </summary>
  Private Sub frmAdminMetaSaisie_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    ' le focus sur lib_champ
    Me.ActiveControl = txt_lib_champ
    txt_lib_champ.Focus()
    txt_lib_champ.Select()
  End Sub

  ''' <summary>
  ''' Runs after the user picks another type and clears values that only make sense for the old
  ''' type. Example: changing Numeric to Texte sets nb_decimale to 0. Changing to MultiLigne when
  ''' ecran_nb_lignes is 1 raises it to 2, the same minimum that a new multiline field receives.
  ''' </summary>
  Private Sub Formulaire_Changer_Type()
    '
    If row_DetailMetaChamp.type_champ <> eTypeMetaChamp.eChampListe _
       Then
      row_DetailMetaChamp.id_meta_list = 0
      cbo_Meta_list.SelectedIndex = 0
    End If
    '
    If row_DetailMetaChamp.type_champ <> eTypeMetaChamp.eChampNumeric _
       Then
      row_DetailMetaChamp.nb_decimale = 0
      txt_nb_decimale.BoxText = 0
    End If
    '
    If row_DetailMetaChamp.type_champ = eTypeMetaChamp.eChampMultiLigne Then
      If row_DetailMetaChamp.ecran_nb_lignes < 2 Then row_DetailMetaChamp.ecran_nb_lignes = 2
    End If

  End Sub

  ''' <summary>
  ''' Shows only the controls relevant to the row's current type: separator types hide the number,
  ''' the active flag and the type combo, and each type-specific control appears for exactly one
  ''' type.
  ''' </summary>
  Private Sub Formulaire_Agencer()
    ' Keeps the dictionary's selection in step with the row, so SelectedItem reflects the current
    ' type.
    _dic_TypeMetaChamp.Select(row_DetailMetaChamp.type_champ)
    '
    If _dic_TypeMetaChamp.SelectedItem.EstSeparateur Then
      txt_num_champ.Visible = False
      chk_Actif.Visible = False
      cbo_Type_champ.Visible = False
    Else
      txt_num_champ.Visible = True
      chk_Actif.Visible = True
      cbo_Type_champ.Visible = True
    End If
    '
    pad_Couleur.Visible = (row_DetailMetaChamp.type_champ = eTypeMetaChamp.eSeparateurControle)
    cbo_Meta_list.Visible = (row_DetailMetaChamp.type_champ = eTypeMetaChamp.eChampListe)
    txt_nb_decimale.Visible = (row_DetailMetaChamp.type_champ = eTypeMetaChamp.eChampNumeric)
    cbo_nb_lignes.Visible = (row_DetailMetaChamp.type_champ = eTypeMetaChamp.eChampMultiLigne)
    '
  End Sub

#End Region

#Region "Data_Binding"

  ''' <summary>
  ''' The initial type fixes which columns get bound: a separator binds its colour, while any other
  ''' type binds its number, active flag, type and type-specific columns. Changing the type later
  ''' only changes which controls are visible, not which are bound.
  ''' </summary>
  Private Sub Formulaire_Plug_Champs()

    txt_lib_champ.BindData(ds_DetailMetaChamp, "crmp_meta_champ.lib_champ")
    txt_Memo.BindData(ds_DetailMetaChamp, "crmp_meta_champ.memo_champ")
    cbo_Onglet.BindData(ds_DetailMetaChamp, "crmp_meta_champ.id_meta_onglet")

    txt_ecran_num_colonne.BindData(ds_DetailMetaChamp, "crmp_meta_champ.ecran_num_colonne")
    txt_ecran_num_ligne.BindData(ds_DetailMetaChamp, "crmp_meta_champ.ecran_num_ligne")

    If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
      '- Restriction aux champs du mode séparateur
      pad_Couleur.BindData(ds_DetailMetaChamp, "crmp_meta_champ.cod_couleur")
    Else
      txt_num_champ.BindData(ds_DetailMetaChamp, "crmp_meta_champ.num_champ")
      chk_Actif.BindData(ds_DetailMetaChamp, "crmp_meta_champ.actif")
      cbo_Type_champ.BindData(ds_DetailMetaChamp, "crmp_meta_champ.type_champ")
      txt_nb_decimale.BindData(ds_DetailMetaChamp, "crmp_meta_champ.nb_decimale")
      cbo_nb_lignes.BindData(ds_DetailMetaChamp, "crmp_meta_champ.ecran_nb_lignes")
      cbo_Meta_list.BindData(ds_DetailMetaChamp, "crmp_meta_champ.id_meta_list")
    End If

  End Sub

  ''' <summary>
  ''' Fills the four lookup combos; it must run after _App_MetaConfig and _dic_TypeMetaChamp have
  ''' been created.
  ''' </summary>
  Private Sub Formulaire_Charger_ComboBox()
    '
    ' Onglet
    ds_Onglets = New dsMetaOnglet0
    _App_MetaConfig.Fill_Liste_Onglets_ByTable(ds_Onglets, _Id_Table, False)
    With cbo_Onglet
      .DataSource = ds_Onglets.crmp_meta_onglet
      .DisplayMember = ds_Onglets.crmp_meta_onglet.lib_meta_ongletColumn.ColumnName
      .ValueMember = ds_Onglets.crmp_meta_onglet.id_meta_ongletColumn.ColumnName
    End With
    '
    ' Types de champ
    ' - création list
    _dt_TypeChamp = New DataTable
    With _dt_TypeChamp
      .Columns.Add("id", Type.GetType("System.Byte"))
      .Columns.Add("libelle", Type.GetType("System.String"))
      Dim row As DataRow
      ' Separator types are left out, so the type combo can never switch a regular field into a
      ' separator.
      For Each oTypeMetaChamp As dicTypeMetaChamp.claTypeMetaChamp In _dic_TypeMetaChamp.Values
        If oTypeMetaChamp.EstSeparateur = False Then
          row = .NewRow
          row.Item("id") = oTypeMetaChamp.Id
          row.Item("libelle") = oTypeMetaChamp.Description
          .Rows.Add(row)
        End If
      Next
    End With
    '
    ' - remplissage du combobox
    With cbo_Type_champ
      .DataSource = _dt_TypeChamp
      .ValueMember = "id"
      .DisplayMember = "libelle"
      .Item0ForeColor = Color.Black
    End With
    '
    ' Meta_list
    With cbo_Meta_list
      ' The list of lists comes from data already held by claAppMetaConfig; no separate fill call
      ' is made here.
      .DataSource = _App_MetaConfig.ds_MetaList.crmp_meta_list
      .DisplayMember = "lib_meta_list"
      .ValueMember = "id_meta_list"
    End With
    '
    ' Nombre de lignes mémo
    ' La data_table des nombres de lignes est construite différement
    ' dans dicTypeMetaChamp de sorte que le remplissage 
    ' n'est pas aisé par la méthode "traditionnelle"...
    Dim oTypeChampMemo As dicTypeMetaChamp.claTypeMetaChamp = _dic_TypeMetaChamp.Item(eTypeMetaChamp.eChampMultiLigne)
    With cbo_nb_lignes
      ' ListeNbLignes is wrapped in a BindingSource so that each entry's Key becomes the stored
      ' value and its Value the displayed text.
      .DataSource = New BindingSource(oTypeChampMemo.ListeNbLignes, Nothing)
      .ValueMember = "Key"
      .DisplayMember = "Value"
    End With

  End Sub

#End Region

#Region "Form_Gestion_Saisie"
  ''' <summary>
  ''' Creation path: asks claAppMetaConfig for a new row, then fills in its position defaults. Shows
  ''' an error box and returns False when the row cannot be created.
  ''' </summary>
  Private Function Meta_champ_Saisie_Initialiser() As Boolean
    _FormulaireCharge = False
    '
    If Not _App_MetaConfig.New_Detail_Champ(ds_DetailMetaChamp, _Init_Type_Champ) Then
      Dim _MsgBox_title As String
      If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#1730", "Création d'un séparateur de section")
      Else
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#0294", "Création d'un champ")
      End If
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_MetaConfig.ErrorMsg, _
             MsgBoxStyle.Critical, _MsgBox_title)
      Return False
    End If
    '
    row_DetailMetaChamp = ds_DetailMetaChamp.crmp_meta_champ.Rows(0)
    row_DetailMetaChamp.id_meta_onglet = _Init_Id_Onglet
    row_DetailMetaChamp.ecran_num_colonne = _Init_Ecran_num_colonne
    row_DetailMetaChamp.ecran_num_ligne = _App_MetaConfig.Get_Next_num_ligne(_Init_Id_Onglet, _Init_Ecran_num_colonne)
    '
    If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
      row_DetailMetaChamp.cod_couleur = Color.FromArgb(128, 255, 255).ToArgb
    End If
    '
    If _Init_Type_Champ = eTypeMetaChamp.eChampMultiLigne Then
      ' Multiline fields start at two lines, the same minimum that Formulaire_Changer_Type
      ' enforces.
      row_DetailMetaChamp.ecran_nb_lignes = 2
    End If
    '
    _ModeSaisie = eModeSaisie.eCreation
    '
    Formulaire_Agencer()
    '
    _FormulaireCharge = True
    '
    Me.BindingContext(ds_DetailMetaChamp.crmp_meta_champ).Position = 0
    '
    If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
      Me.Text = g_Local.GetText(Asy.IdRes, "_#1763", "Nouveau séparateur de section")
    Else
      Me.Text = g_Local.GetText(Asy.IdRes, "_#0295", "Nouveau Champ")
    End If
    '
    ' le focus sur lib_champ
    Me.ActiveControl = txt_lib_champ
    txt_lib_champ.Focus()
    '
    Return True
  End Function

  ''' <summary>
  ''' Modification path: loads the record for _Id_Meta_champ. An empty result shows an error, hides
  ''' the form and returns False.
  ''' </summary>
  Private Function Meta_champ_Saisie_Charger() As Boolean
    _FormulaireCharge = False
    '
    _App_MetaConfig.Fill_Detail_Champ(ds_DetailMetaChamp, _Id_Meta_champ)
    '
    ' Activer la ligne trouvée
    If ds_DetailMetaChamp.crmp_meta_champ.Rows.Count = 0 Then
      ' Proc : impossible d'afficher le détail de la ligne sélectionnée
      MsgBox("Internal Error : 'Meta champ' Not Found", MsgBoxStyle.Critical)
      If Me.Visible Then Me.Hide()
      Return False
    End If
    '
    _ModeSaisie = eModeSaisie.eModification
    row_DetailMetaChamp = ds_DetailMetaChamp.crmp_meta_champ.Rows(0)
    '
    Formulaire_Agencer()

    _FormulaireCharge = True
    ' Accepting the loaded values makes them the row's Original version; HasChanges and both
    ' Meta_Detecter methods compare against that version at save time.
    ds_DetailMetaChamp.AcceptChanges()
    '
    Me.BindingContext(ds_DetailMetaChamp.crmp_meta_champ).Position = 0
    '
    If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
      Me.Text = g_Local.GetText(Asy.IdRes, "_#1814", "Séparateur de section") & " #" & row_DetailMetaChamp.id_meta_champ
    Else
      Me.Text = g_Local.GetText(Asy.IdRes, "_#0296", "Champ") & " #" & row_DetailMetaChamp.id_meta_champ
    End If
    '
    ' le focus sur lib_champ
    Me.ActiveControl = txt_lib_champ
    txt_lib_champ.Focus()
    '
    Return True

  End Function

  ''' <summary>
  ''' Per-control validation runs first; then the label must contain something other than spaces, so
  ''' "   " is refused with a message naming the field.
  ''' </summary>
  Private Function Meta_champ_Saisie_Valider() As Boolean
    If Not _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) Then
      Return False
    Else
      '- Vérification du libellé
      If txt_lib_champ.BoxText.Trim.Length = 0 Then
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0309", "Le champ '%1' est obligatoire", {txt_lib_champ.LabelText}))
        Return False
      Else
        Return True
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns True when the form may close (saved, declined, or nothing to save) and False to keep
  ''' it open. EndCurrentEdit first pushes the focused control's pending value into the row; without
  ''' it, HasChanges and the comparisons would miss the last edit. In creation mode, answering No
  ''' rejects the new row and still returns True.
  ''' </summary>
  Private Function Meta_champ_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
    If Not Meta_champ_Saisie_Valider() Then
      '- Incohérences ot erreur de saisie
      Return False
    Else
      '    - terminer la saisie sur le control actif
      Me.BindingContext(ds_DetailMetaChamp.crmp_meta_champ).EndCurrentEdit()
      '
      Dim _Confirmation_Titre As String
      Dim _Confirmation_Message As String
      If _ModeSaisie = eModeSaisie.eCreation Then
        If p_Confirmer Then
          If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
            _Confirmation_Titre = g_Local.GetText(Asy.IdRes, "_#1730", "Création d'un séparateur de section")
            _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#1835", "Voulez-vous enregistrer le nouveau séparateur ?")
          Else
            _Confirmation_Titre = g_Local.GetText(Asy.IdRes, "_#0294", "Création d'un champ")
            _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#0297", "Voulez-vous enregistrer le nouveau champ ?")
          End If
          '
          If MsgBox(_Confirmation_Message, MsgBoxStyle.Question + MsgBoxStyle.YesNo, _Confirmation_Titre) _
             = MsgBoxResult.No Then
            Meta_champ_Data_Annuler()
            Return True
          End If
        End If
        '- Mode création
        Return Meta_champ_Data_Creer()
      Else
        '- Mode modification
        If Not DatasetTools.HasChanges(ds_DetailMetaChamp) Then
          ' Nothing was edited, so the form closes without calling the update.
          Return True
        Else
          '- Traitements complémentaires
          _Flag_changement_onglet = Meta_Detecter_Changement_Onglet()
          ' Follows the tab check, which may already have rewritten ecran_num_ligne for the new
          ' tab; this call sets the clearing flags that choose the prompt below.
          Meta_Detecter_Traitement_Necessaire()
          '
          If p_Confirmer AndAlso Not _Flag_RAZ_Meta_Necessaire _
                                 AndAlso Not _Flag_NUMERIC_Meta_Necessaire Then
            '
            If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
              _Confirmation_Titre = g_Local.GetText(Asy.IdRes, "_#1871", "Modification d'un séparateur de section")
              _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#2000", "Voulez-vous enregistrer les modifications apportées à ce séparateur ?")
            
            Else
              _Confirmation_Titre = g_Local.GetText(Asy.IdRes, "_#0298", "Modification d'un champ")
              _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#0299", "Voulez-vous enregistrer les modifications apportées à ce champ ?")
            End If
            '
            If MsgBox(_Confirmation_Message, MsgBoxStyle.Question + MsgBoxStyle.YesNo, _Confirmation_Titre) _
               = MsgBoxResult.No Then
              Meta_champ_Data_Annuler()
              Return True
            End If
          End If
          '
          If _Flag_RAZ_Meta_Necessaire OrElse _Flag_NUMERIC_Meta_Necessaire Then
            ' When data would be lost, this warning is shown even if OK was clicked; answering No
            ' rejects every edit, including the recomputed line. Example: changing an Entier field
            ' to Date sets the clearing flag and reaches this prompt.
            _Confirmation_Titre = g_Local.GetText(Asy.IdRes, "_#0298", "Modification d'un champ")
            If _Flag_NUMERIC_Meta_Necessaire Then
              _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#1930", "Cette action va effacer définitivement toutes les données non numériques contenues dans ce champ.")
            Else
              _Confirmation_Message = g_Local.GetText(Asy.IdRes, "_#0979", "Cette action va effacer définitivement toutes les données contenues dans ce champ.")
            End If
            _Confirmation_Message = _Confirmation_Message & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0980", "Confirmez vous les modifications apportées à ce champ ?")
            '
            If MsgBox(_Confirmation_Message, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, _Confirmation_Titre) _
               = MsgBoxResult.No Then
              Meta_champ_Data_Annuler()
              Return True
            End If
          End If
          '
          Return Meta_champ_Data_Modifier()
        End If
      End If
    End If
  End Function

  ''' <summary>
  ''' CancelCurrentEdit drops the value still pending in the focused control before RejectChanges
  ''' reverts the row; for a row added in this session, RejectChanges removes it.
  ''' </summary>
  Private Sub Meta_champ_Saisie_Abandonner()
    '    - terminer la saisie sur le control actif
    Me.BindingContext(ds_DetailMetaChamp.crmp_meta_champ).CancelCurrentEdit()
    Meta_champ_Data_Annuler()
  End Sub

  ''' <summary>
  ''' On success the changes are accepted, and the row's id_meta_champ, read after Add_Detail_Champ,
  ''' is copied into _Id_Meta_champ for the caller. On failure the error from claAppMetaConfig is
  ''' shown and the form stays open.
  ''' </summary>
  Private Function Meta_champ_Data_Creer() As Boolean
    _FormulaireCharge = False
    '
    If _App_MetaConfig.Add_Detail_Champ(ds_DetailMetaChamp) Then
      ds_DetailMetaChamp.AcceptChanges()
      _SaisieEnregistree = True
      '
      _FormulaireCharge = True
      _Id_Meta_champ = row_DetailMetaChamp.id_meta_champ
      Return True
    Else
      Dim _MsgBox_title As String
      If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#1730", "Création d'un séparateur de section")
      Else
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#0294", "Création d'un champ")
      End If
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_MetaConfig.ErrorMsg, _
             MsgBoxStyle.Critical, _MsgBox_title)

      _FormulaireCharge = True
      Return False
    End If
  End Function

  ''' <summary>
  ''' Follows the same pattern as Meta_champ_Data_Creer for an update; on failure the edits remain
  ''' in the row, so the user can correct them and retry.
  ''' </summary>
  Private Function Meta_champ_Data_Modifier() As Boolean
    _FormulaireCharge = False
    '
    If _App_MetaConfig.Update_Detail_Champ(ds_DetailMetaChamp) Then
      ds_DetailMetaChamp.AcceptChanges()
      _SaisieEnregistree = True
      '
      _FormulaireCharge = True
      Return True
    Else
      Dim _MsgBox_title As String
      If _Init_Type_Champ = eTypeMetaChamp.eSeparateurControle Then
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#1871", "Modification d'un séparateur de section")
      Else
        _MsgBox_title = g_Local.GetText(Asy.IdRes, "_#0298", "Modification d'un champ")
      End If
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_MetaConfig.ErrorMsg, _
             MsgBoxStyle.Critical, _MsgBox_title)

      _FormulaireCharge = True
      Return False
    End If
  End Function

  ''' <summary>
  ''' The guard is lowered so that reverting the type column does not trigger
  ''' Formulaire_Changer_Type through the combo's change event.
  ''' </summary>
  Private Sub Meta_champ_Data_Annuler()
    _FormulaireCharge = False
    ds_DetailMetaChamp.RejectChanges()
    _FormulaireCharge = True
  End Sub

  ''' <summary>
  ''' Compares the Original and Current tab ids; when the field moves, it gets the next free line of
  ''' the same column on the new tab. Shows a message and returns False when the row has no Original
  ''' version.
  ''' </summary>
  Private Function Meta_Detecter_Changement_Onglet() As Boolean
    If Not row_DetailMetaChamp.HasVersion(DataRowVersion.Original) Then
      '- error
      MsgBox("Internal error : no original version found")
      Return False
    Else
      Dim id_meta_onglet_old As Integer = row_DetailMetaChamp.Item("id_meta_onglet", DataRowVersion.Original)
      Dim id_meta_onglet_new As Integer = row_DetailMetaChamp.Item("id_meta_onglet", DataRowVersion.Current)
      '
      If id_meta_onglet_old <> id_meta_onglet_new Then
        row_DetailMetaChamp.ecran_num_ligne = _App_MetaConfig.Get_Next_num_ligne(id_meta_onglet_new, _
                                                                                 row_DetailMetaChamp.ecran_num_colonne)
        Return True
      Else
        Return False
      End If
    End If
  End Function

  ''' <summary>
  ''' Sets _Flag_RAZ_Meta_Necessaire when the edit would make the values stored for this field
  ''' unusable. Only rows whose num_champ is not 0 are checked. Deactivating a field sets the flag
  ''' and skips the type check.
  ''' </summary>
  Private Sub Meta_Detecter_Traitement_Necessaire()
    _Flag_RAZ_Meta_Necessaire = False
    _Flag_NUMERIC_Meta_Necessaire = False
    '
    If row_DetailMetaChamp.num_champ <> 0 Then
      If Not row_DetailMetaChamp.HasVersion(DataRowVersion.Original) Then
        '- error
        MsgBox("Internal error : no original version found")
        '
      Else
        Dim y_actif_old As Boolean = CBool(row_DetailMetaChamp.Item("actif", DataRowVersion.Original))
        Dim y_actif_new As Boolean = CBool(row_DetailMetaChamp.Item("actif", DataRowVersion.Current))
        If y_actif_old <> y_actif_new AndAlso Not y_actif_new Then
          _Flag_RAZ_Meta_Necessaire = True
          Exit Sub
        End If
        '
        Dim type_champ_old As Short = row_DetailMetaChamp.Item("type_champ", DataRowVersion.Original)
        Dim type_champ_new As Short = row_DetailMetaChamp.Item("type_champ", DataRowVersion.Current)
        ' A list field is checked even when its type is unchanged, because changing its list on
        ' its own also clears data.
        If type_champ_old <> type_champ_new OrElse type_champ_old = eTypeMetaChamp.eChampListe Then
          ' Each case lists the new types that the old data may move to without clearing.
          ' Examples: Texte to Email keeps the data, Memo to Email sets the flag, Entier to Date
          ' sets it, and Date to Heure keeps it.
          Select Case type_champ_old
            Case eTypeMetaChamp.eChampTexte, eTypeMetaChamp.eChampMultiLigne
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMemo AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampLien AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampFichier AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampEmail AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampTelephone Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampMemo, eTypeMetaChamp.eChampLien, eTypeMetaChamp.eChampFichier
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampEmail, eTypeMetaChamp.eChampTelephone
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampEmail AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampTelephone Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampEntier, eTypeMetaChamp.eChampNumeric
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampEntier AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampNumeric AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampAnnee
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampEntier AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampNumeric AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampDate, eTypeMetaChamp.eChampHeure
              If type_champ_new <> eTypeMetaChamp.eChampTexte AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampDate AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampHeure AndAlso _
                  type_champ_new <> eTypeMetaChamp.eChampMultiLigne Then
                _Flag_RAZ_Meta_Necessaire = True
              End If
              '
            Case eTypeMetaChamp.eChampListe
              ' Example: a list field whose id_meta_list changes from one list to another sets the
              ' flag.
              If type_champ_old <> type_champ_new Then
                _Flag_RAZ_Meta_Necessaire = True
                '
              Else
                Dim id_meta_list_old As Short = row_DetailMetaChamp.Item("id_meta_list", DataRowVersion.Original)
                Dim id_meta_list_new As Short = row_DetailMetaChamp.Item("id_meta_list", DataRowVersion.Current)
                If id_meta_list_old <> id_meta_list_new Then
                  _Flag_RAZ_Meta_Necessaire = True
                End If
              End If

          End Select
        End If
      End If
    End If
  End Sub

#End Region

#Region "Form_Control_Clic"

  ''' <summary>
  ''' Clicking OK only marks the intent; the save itself happens in OnClosing.
  ''' </summary>
  Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
    _Btn_OK_clic = True
    Me.Close()
  End Sub

  Private Sub btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
    _Btn_Escape_clic = True
    Me.Close()
  End Sub

  ''' <summary>
  ''' If the colour dialog is not confirmed, the split button's custom pick is cancelled; otherwise
  ''' the chosen colour is passed back through the event args. The dialog is disposed in both cases.
  ''' </summary>
  Private Sub btn_Couleur_CustomColorClick(ByVal sender As Object, _
                                           ByVal e As CalreVo.Controls.VSColorSplitButtonEventArgs)
    '
    Dim oColorDialog As New System.Windows.Forms.ColorDialog
    oColorDialog.AllowFullOpen = True
    oColorDialog.AnyColor = True
    oColorDialog.SolidColorOnly = False
    oColorDialog.ShowHelp = True
    If oColorDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
      e.Cancel = True
    Else
      e.Color = oColorDialog.Color
    End If
    oColorDialog.Dispose()
  End Sub

#End Region

#Region "Form_Control_Change"
  ''' <summary>
  ''' Ignored while _FormulaireCharge is False; otherwise it clears values that don't fit the new
  ''' type, then lays out the controls again.
  ''' </summary>
  Private Sub cbo_Type_champ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Type_champ.SelectedIndexChanged
    If Not _FormulaireCharge Then Exit Sub
    '
    Formulaire_Changer_Type()
    '
    Formulaire_Agencer()
  End Sub
#End Region

End Class
