' Dialog that creates, duplicates, edits or displays one calculated measure of a cube, built from
' operand A, an optional operand B and an operation code. The caller sets RowMesure (and
' RowMesure_Source when duplicating) and then calls Formulaire_Configurer, which fills the style
' and operation lists, loads the measure trees, copies the row into the controls and lays them out
' for the mode and the nature. Operands are picked from the trees by double-click, button or drag
' and drop, and each change reruns the circular-reference and external-operand checks. Closing
' after OK runs Formulaire_Saisie_Enregistrer, which validates the input and writes the controls
' back into RowMesure; a failed save cancels the close.
Option Explicit On

Imports System.ComponentModel
Imports CalreVo.Controls
Imports System.Windows
Imports ReflexClient.Common.dsCubeConfig
Imports ReflexClient.Common
Imports ReflexClient.Common.dsMesureConfig
Imports ReflexClient.AppLayer
Imports ReflexClient.Common.dsCubeSchema
Imports CalreVo.Kernel

Public Class frmCubeMajAvanceMesucalc

    '----->Proprietes
#Region " Proprietes "

    ''' <summary>
    ''' Context object passed on to the config panel and to the group picker dialog.
    ''' </summary>
    Private _oBag As claBag
    ''' <summary>
    ''' Cube application layer that supplies the measure and group tables, the duplicate-name
    ''' checks, the group paths and the default decimal digits.
    ''' </summary>
    Private _App_cube As claAppCubeAbstract
    Private _TypeCube As eTypeCube

    Private _IndexCol As Integer = 0
    Public Property RowMesure As dtMesureRow

    Public Property IndexCol As Integer
        Get
            Return _IndexCol
        End Get
        Set(value As Integer)
            _IndexCol = value
        End Set
    End Property

    ''' <summary>
    ''' Measure being duplicated; read only in Duplication mode, to decide whether the source may be
    ''' deleted and whether a name clash with it is allowed.
    ''' </summary>
    Public Property RowMesure_Source As dtMesureRow

    ''' <summary>
    ''' Long name as loaded, restored when the user declines to delete the measure and no erased
    ''' name was kept.
    ''' </summary>
    Private _NomColonne_Origine As String
    ''' <summary>
    ''' Long name erased by the right button of txt_LongName; it takes priority over the original
    ''' name when the deletion is declined.
    ''' </summary>
    Private _NomColonne_Efface As String

    ''' <summary>
    ''' Nature (generic or not) last applied to the group, so rad_Nature_Changed resets the group
    ''' only when the nature really changes.
    ''' </summary>
    Private _Nature_Actuelle_Generique As Boolean
    ''' <summary>
    ''' Internal group name; txt_GroupName shows the path built from it rather than the name itself.
    ''' </summary>
    Private _GroupName As String

    ''' <summary>
    ''' Set only at the end of a successful save; OnClosing turns it into DialogResult.OK.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    Private _ModeSaisie As eModeSaisie

    ''' <summary>
    ''' Passed to the group picker dialog as its lock flag.
    ''' </summary>
    Private _Picker_Groupe_Verrouille As Boolean = False

    Public Property Picker_Groupe_Verrouille As Boolean
        Get
            Return _Picker_Groupe_Verrouille
        End Get
        Set(value As Boolean)
            _Picker_Groupe_Verrouille = value
        End Set
    End Property

    ''' <summary>
    ''' Data sources of the style and operation combos; their Id column holds the value saved in the
    ''' row.
    ''' </summary>
    Private _dt_Style As New DataTable
    Private _dt_Operation As New DataTable
    ''' <summary>
    ''' Every measure the operands can refer to; it drives operand labels, circular-reference checks
    ''' and the external-operand search, and both trees use it.
    ''' </summary>
    Private _dt_Mesure As dtCubeMesureDataTable

    ''' <summary>
    ''' Name of the tree node being dragged, kept here because the drop handlers read this field and
    ''' not the drag data.
    ''' </summary>
    Private _DragObjectName As String = ""

    ''' <summary>
    ''' Operand box and label that receive a measure double-clicked in a tree; set by clicking
    ''' txt_OperA or txt_OperB, starting on A.
    ''' </summary>
    Private _OperandeBox As VSTextBox
    Private _OperandeLbl As Windows.Forms.Label

    ''' <summary>
    ''' False while Formulaire_Configurer fills the controls, so the change handlers ignore the
    ''' events raised during loading.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Tells OnClosing whether the close came from OK (save) or from any other route (abort).
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _ToolTip As New System.Windows.Forms.ToolTip()
    Private _LasTootTipIndex_Typ As Integer = -1
    Private _LasTootTipIndex_Gen As Integer = -1

#End Region

    '----->Constructeurs / Destructeurs
#Region " Constructeurs / Destructeurs "

    ''' <summary>
    ''' The form is not usable until Formulaire_Configurer has been called with the bag, the cube
    ''' and the mode.
    ''' </summary>
    Public Sub New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()

    End Sub

#End Region

    '----->Evènements système (surchage)
#Region " Evènements système (surchage) "

    ''' <summary>
    ''' Escape closes the form without saving, because _Btn_OK_clic stays False and OnClosing then
    ''' returns Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case (e.KeyCode)

            Case Windows.Forms.Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Every close path comes through here. After OK the row is saved; if validation fails the
    ''' close is cancelled and the OK flag cleared, so a later close by Escape or the window button
    ''' is treated as an abort instead of another save attempt.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_OK_clic Then
            If Formulaire_Saisie_Enregistrer() Then
                ' Formulaire_Saisie_Enregistrer sets _SaisieEnregistree before returning True, so
                ' a successful save ends with OK.
                Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort)
            Else
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

#End Region

    '------>Localisation
#Region " Localisation "

    ''' <summary>
    ''' Sets the captions from the resource table, with the French text as the fallback when no
    ''' translation is found.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        Text = g_Local.GetText(IdRes, "_#1288", "Configuration d'une mesure calculée")
        grp_Nature.Text = g_Local.GetText(IdRes, "_#1268", "Nature de la mesure")
        grp_Formule.Text = g_Local.GetText(IdRes, "_#0921", "Formule de calcul")
        txt_Code.LabelText = g_Local.GetText(IdRes, "_#1270", "Nom de la variable")
        txt_LongName.LabelText = g_Local.GetText(IdRes, "_#0908", "Nom de la colonne")
        txt_ShortName.LabelText = g_Local.GetText(IdRes, "_#0999", "Nom court")
        txt_GroupName.LabelText = g_Local.GetText(IdRes, "_#0016", "Groupe")
        chk_Confidentiel.Text = g_Local.GetText(IdRes, "_#1352", "Confidentiel")
        ' Typed nature means the measure belongs to this cube only, unlike the generic nature
        ' labelled on the next radio.
        rad_Typee.Text = g_Local.GetText(IdRes, "_#1271", "Pour ce cube") & " :"
        rad_Generique.Text = g_Local.GetText(IdRes, "_#1272", "Générique") & " (" &
                             g_Local.GetText(IdRes, "_#1525", "Les mesures génériques apparaissent dans TOUS les cubes") & ")"
        txt_OperA.LabelText = g_Local.GetText(IdRes, "_#0916", "Opérande A")
        txt_OperB.LabelText = g_Local.GetText(IdRes, "_#0917", "Opérande B")
        cbo_Operation.LabelText = g_Local.GetText(IdRes, "_#0918", "Opération")
        txt_Complement.LabelText = g_Local.GetText(IdRes, "_#0919", "Complément")
        lbl_Colonnes.Text = g_Local.GetText(IdRes, "_#1289", "Opérandes")
        chk_Suprimer_Source.LabelText = g_Local.GetText(IdRes, "_#1526", "Supprimer la mesure source")
        btn_OK.Text = g_Local.GetText(IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(IdRes, "_#0426", "Annuler")

    End Sub

#End Region

    '----->Initialisation
#Region " Initialisation "

    ''' <summary>
    ''' The shared tooltip shows the long name of the measure typed in each operand box (see
    ''' Formulaire_Changer_Operande).
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        _ToolTip.AutomaticDelay = 300 '0.3 seconde
        _ToolTip.ShowAlways = True
        txt_OperA.ToolTip = _ToolTip
        txt_OperB.ToolTip = _ToolTip

        _OperandeBox = txt_OperA
        _OperandeLbl = lbl_OperA

    End Sub 'Formulaire_Initialiser

#End Region

    '------>Configuration du formulaire
#Region " Configuration du formulaire "

    ''' <summary>
    ''' Entry point called by the owner before ShowDialog. The order matters: the combos must hold
    ''' their rows before Formulaire_Saisie_Charger selects values in them, _dt_Mesure must be
    ''' loaded before the operand labels and checks use it, and _FormulaireCharge is set last so
    ''' that the handlers ignore the change events raised while loading. Always returns True.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByRef p_AppCube As claAppCubeAbstract,
                                          ByVal p_ModeSaisie As eModeSaisie) As Boolean

        _oBag = p_oBag
        _ModeSaisie = p_ModeSaisie
        _App_cube = p_AppCube
        ' Info.TypeCube is converted to the eTypeCube enum.
        _TypeCube = CType(p_AppCube.Info.TypeCube, eTypeCube)

        Formulaire_Localiser()

        pan_ConfigMesure.Initialiser(_oBag)

        Formulaire_Charger_Combo_Styles()
        Formulaire_Charger_Combo_Operateurs()

        Formulaire_Charger_TreeView_Mesures()

        Formulaire_Saisie_Charger()

        grp_Proprietes.Text = g_Local.GetText(IdRes, "_#0920", "Propriétés de la mesure calculée")
        ' Standard measures get the word STANDARD, in upper case, appended to the group caption.
        If _RowMesure.Standard Then
            grp_Proprietes.Text += " " & g_Local.GetText(IdRes, "_#1256", "Standard").ToUpper()
        End If

        Formulaire_Agencer()

        ' Focus goes to Cancel, so pressing Enter straight away does not save.
        btn_Annuler.Select()

        _FormulaireCharge = True

        Return True
    End Function

    ''' <summary>
    ''' Shows, hides and enables controls according to the mode, the selected nature and the
    ''' operation, then lets the config panel lay itself out. It is rerun whenever the nature, the
    ''' style or the operation changes.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        ' The display label, not the Id, decides whether operand B is used: a label containing a
        ' capital B, such as "A + B" or "(A-B)/A %", needs it, while "A", the average, %SUM, CUM
        ' and %CUM do not. The test reads the label as displayed, including any translated text in
        ' it.
        Dim p_Operateur As String = cbo_Operation.SelectedDisplayMember

        chk_Suprimer_Source.Visible = False

        ' The variable name is never typed by hand; in Creation and Duplication it is left blank
        ' by Formulaire_Saisie_Charger.
        txt_Code.ReadOnly = True

        ' Read-only view: editing controls and both trees are hidden and the form narrows by one
        ' tree width to close the gap.
        If _ModeSaisie = eModeSaisie.Consultation Then
            btn_OK.Visible = False
            btn_OperA.Visible = False
            btn_OperB.Visible = False

            tvw_mesures_gen.Visible = False
            tvw_mesures_typ.Visible = False
            Me.Width = Me.Width - tvw_mesures_gen.Width

            grp_Nature.Enabled = False
            pan_ConfigMesure.grp_Cube.Enabled = False
            grp_Formule.Enabled = False

            lbl_Prefixe_Code.Visible = False
            ' Without the prefix label the code box is widened to line up with the long-name box;
            ' 19 is the offset used to keep the two aligned.
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth

            txt_LongName.ReadOnly = True
            txt_ShortName.ReadOnly = True
            txt_LongName.Rbtn2Enabled = False
            txt_ShortName.Rbtn2Enabled = False
            txt_GroupName.ReadOnly = True
            txt_GroupName.RbtnEnabled = False

            ' Only the nature that applies stays visible, and the style combo only for a typed
            ' measure.
            rad_Generique.Visible = rad_Generique.Checked
            rad_Typee.Visible = rad_Typee.Checked
            cbo_Style.Visible = rad_Typee.Checked

        ElseIf _ModeSaisie = eModeSaisie.Creation Then
            txt_GroupName.RbtnEnabled = True

            rad_Generique.Visible = True
            rad_Typee.Visible = True
            cbo_Style.Visible = True
            rad_Generique.Enabled = True
            rad_Typee.Enabled = True

        ElseIf _ModeSaisie = eModeSaisie.Duplication Then
            txt_GroupName.RbtnEnabled = True

            rad_Generique.Visible = True
            rad_Typee.Visible = True
            cbo_Style.Visible = True
            rad_Generique.Enabled = True
            rad_Typee.Enabled = True

            ' The source may be deleted with the duplicate only if it is not Standard and no other
            ' measure uses it as an operand, which is what a non-Nothing result from
            ' Mesure_Chercher_Operande means.
            chk_Suprimer_Source.Visible = True
            chk_Suprimer_Source.Enabled = True
            If _RowMesure_Source.Standard Then
                chk_Suprimer_Source.Enabled = False
            Else
                If Not _App_cube.Mesure_Chercher_Operande(_RowMesure_Source.FieldName) Is Nothing Then
                    chk_Suprimer_Source.Enabled = False
                End If
            End If
        Else
            lbl_Prefixe_Code.Visible = False
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth

            txt_GroupName.RbtnEnabled = True
            rad_Generique.Visible = rad_Generique.Checked
            rad_Typee.Visible = rad_Typee.Checked
            cbo_Style.Visible = rad_Typee.Checked

            rad_Generique.Enabled = False
            rad_Typee.Enabled = False
        End If

        ' Typed measures take the prefix "mesure_calc_", may be confidential, choose their style
        ' and pick operands from the typed tree; the list settings apply only to them.
        If rad_Typee.Checked Then
            lbl_Prefixe_Code.Text = "mesure_calc_"
            chk_Confidentiel.Visible = True
            If _ModeSaisie <> eModeSaisie.Consultation Then
                cbo_Style.Enabled = True
                tvw_mesures_gen.Visible = False
                tvw_mesures_typ.Visible = True
            End If
            pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = True
            pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = True
            pan_ConfigMesure.grp_Liste.Visible = True

        Else
            ' Generic measures take the prefix "mesure_calc_gen_spe_", are never confidential and
            ' pick operands from the generic tree; the style is fixed to amount when saved.
            lbl_Prefixe_Code.Text = "mesure_calc_gen_spe_"
            chk_Confidentiel.Visible = False
            If _ModeSaisie <> eModeSaisie.Consultation Then
                cbo_Style.Enabled = False
                tvw_mesures_gen.Visible = True
                tvw_mesures_typ.Visible = False
            End If

            ' For A, A + B and A - B on a generic measure the cube decimal digits are hidden,
            ' matching the save, which forces them to 0 for these operations.
            Select Case cbo_Operation.SelectedValue
                Case "A", "+", "-"
                    pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = False
                    pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = False
                Case Else
                    pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = True
                    pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = True
            End Select

            pan_ConfigMesure.grp_Liste.Visible = False
        End If

        ' Operand B and its picker button appear only for operations whose label mentions B.
        If p_Operateur.Contains("B") Then
            txt_OperB.Visible = True
            btn_OperB.Visible = True
        Else
            txt_OperB.Visible = False
            btn_OperB.Visible = False
        End If


        pan_ConfigMesure.Agencer()

    End Sub 'Formulaire_Agencer

    ''' <summary>
    ''' Style list shown to the user; each Id is the numeric value of eCubeStyleMesure as a string
    ''' (format "d"), which Formulaire_Changer_Style_Cube turns back into the enum through Byte. The
    ''' columns are added to the field's table, so this runs once per form.
    ''' </summary>
    Private Sub Formulaire_Charger_Combo_Styles()

        _dt_Style.Columns.Add("Id", Type.GetType("System.String"))
        _dt_Style.Columns.Add("Libelle", Type.GetType("System.String"))

        'on ajoute les lignes
        Dim dr As DataRow

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Montant, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0165", "Montant")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.QuantiteOUSansUnite, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#1700", "Quantité (ou sans unité)")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.PoidsKg, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#1007", "Poids (en Kg)")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.PoidsTone, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0910", "Poids (en Tonnes)")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Surface, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0911", "Surface")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Grammage, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0923", "Grammage")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Pourcentage, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0551", "Pourcentage")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Minutes, "d")
        dr("Libelle") = StringTools.FirstLetterToUpper(g_Local.GetText(IdRes, "_#1742", "minutes"))
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Heures, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0413", "Heures")
        _dt_Style.Rows.Add(dr)

        dr = _dt_Style.NewRow()
        dr("Id") = System.Enum.Format(GetType(eCubeStyleMesure), eCubeStyleMesure.Jours, "d")
        dr("Libelle") = g_Local.GetText(IdRes, "_#0792", "Jours")
        _dt_Style.Rows.Add(dr)

        cbo_Style.DataSource = _dt_Style
        cbo_Style.ValueMember = "Id"
        cbo_Style.DisplayMember = "Libelle"

    End Sub

    ''' <summary>
    ''' Operation list: the Id is the code stored in the row's Operat field, the label is what the
    ''' user sees and what the B test in Formulaire_Agencer reads. The columns are added to the
    ''' field's table, so this runs once per form.
    ''' </summary>
    Private Sub Formulaire_Charger_Combo_Operateurs()

        _dt_Operation.Columns.Add("Id", Type.GetType("System.String"))
        _dt_Operation.Columns.Add("Libelle", Type.GetType("System.String"))

        'on ajoute les lignes
        Dim dr As DataRow

        dr = _dt_Operation.NewRow()
        dr("Id") = "A"
        dr("Libelle") = "A"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "+"
        dr("Libelle") = "A + B"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "-"
        dr("Libelle") = "A - B"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "*"
        dr("Libelle") = "A * B"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "/"
        dr("Libelle") = "A / B"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        ' Average: A divided by the line count; on save its operand B is forced to "nb_lignes".
        dr("Id") = "MOY"
        dr("Libelle") = "A / " & g_Local.GetText(IdRes, "_#1221", "Nb lignes") & "  (" & g_Local.GetText(IdRes, "_#1222", "Moyenne") & ")"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "%"
        dr("Libelle") = "A/B %"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "%MAR/B"
        dr("Libelle") = "(A-B)/B %  (" & g_Local.GetText(IdRes, "_#1701", "Marge ou évolution") & ")"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "%MAR/A"
        dr("Libelle") = "(A-B)/A %  (" & g_Local.GetText(IdRes, "_#0949", "Marge") & ")"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "%SUM"
        dr("Libelle") = "A/SUM(A) %  (" & g_Local.GetText(IdRes, "_#0525", "Répartition") & ")"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "CUM"
        dr("Libelle") = "CUM(A)  (" & g_Local.GetText(IdRes, "_#1223", "Somme cumulée") & ")"
        _dt_Operation.Rows.Add(dr)

        dr = _dt_Operation.NewRow()
        dr("Id") = "%CUM"
        dr("Libelle") = "CUM(A)/SUM(A) %  (" & g_Local.GetText(IdRes, "_#1205", "Répartition cumulée") & ")"
        _dt_Operation.Rows.Add(dr)

        cbo_Operation.DataSource = _dt_Operation
        cbo_Operation.ValueMember = "Id"
        cbo_Operation.DisplayMember = "Libelle"
    End Sub 'Formulaire_Charger_Combo_Operateurs

    ''' <summary>
    ''' Builds _dt_Mesure from the cube measures merged with the list-parameter-only measures,
    ''' replaces the keywords in the names, then loads both trees on that same table with different
    ''' load flags. The typed tree gets a copy of the group table so that each tree keeps its own
    ''' group rows.
    ''' </summary>
    Private Sub Formulaire_Charger_TreeView_Mesures()

        _dt_Mesure = _App_cube.Get_table_Mesure(True)

        Dim dt_ListeParam As dtCubeMesureDataTable = _App_cube.Get_table_Mesure_ListeParam_Uniquement()
        _dt_Mesure.Merge(dt_ListeParam)

        _App_cube.Mesure_Remplacer_MotsCles_Table(_dt_Mesure)

        tvw_mesures_gen.dt_Groupe = _App_cube.Get_table_Groupe()
        _App_cube.Mesure_Remplacer_MotsCles_Table(tvw_mesures_gen.dt_Groupe)

        tvw_mesures_gen.dt_MesureRef = _dt_Mesure
        tvw_mesures_gen.Charger_Mesures(False, True, True)

        tvw_mesures_typ.dt_Groupe = tvw_mesures_gen.dt_Groupe.Copy()
        tvw_mesures_typ.dt_MesureRef = _dt_Mesure
        tvw_mesures_typ.Charger_Mesures(True, False, True)

    End Sub 'Formulaire_Charger_TreeView_Mesures

    ''' <summary>
    ''' Walks the operand chain below p_FieldName and returns False as soon as an operand is already
    ''' in p_List_Ref, the chain of names visited from the edited measure down. Each branch receives
    ''' its own copy of the chain plus the current name, so A and B paths do not see each other's
    ''' names. A name that is not in _dt_Mesure, or a row without operands, ends the branch with
    ''' True. Example: editing X with operand Y whose OperandA is X: the call ("Y", [X]) finds X in
    ''' the list and returns False.
    ''' </summary>
    Private Function Formulaire_Controler_Reference_Circulaire(p_FieldName As String, ByVal p_List_Ref As List(Of String)) As Boolean

        ' Local row that hides the RowMesure backing field inside this function; it is the row of
        ' p_FieldName in _dt_Mesure.
        Dim _RowMesure As dtCubeMesureRow
        Dim p_OK As Boolean = True

        Dim p_ListOpA As New List(Of String)
        Dim p_ListOpB As New List(Of String)

        _RowMesure = _dt_Mesure.FindByFieldName(p_FieldName)
        If _RowMesure IsNot Nothing Then
            'si une opérande est elle-meme
            If Not String.IsNullOrEmpty(_RowMesure.OperandA) Then
                'si operandeA = _RowMesure.FieldName alors référence circulaire
                If p_List_Ref.Contains(_RowMesure.OperandA) Then
                    p_OK = False
                Else
                    p_ListOpA.AddRange(p_List_Ref)
                    p_ListOpA.Add(p_FieldName)
                    p_OK = Formulaire_Controler_Reference_Circulaire(_RowMesure.OperandA, p_ListOpA)
                End If
            End If

            ' Operand B is checked only when A raised no cycle, so the first cycle found stops the
            ' walk.
            If p_OK AndAlso Not String.IsNullOrEmpty(_RowMesure.OperandB) Then
                If p_List_Ref.Contains(_RowMesure.OperandB) Then
                    p_OK = False
                Else
                    p_ListOpB.AddRange(p_List_Ref)
                    p_ListOpB.Add(p_FieldName)
                    p_OK = Formulaire_Controler_Reference_Circulaire(_RowMesure.OperandB, p_ListOpB)
                End If
            End If
        End If

        Return p_OK

    End Function

    ''' <summary>
    ''' Overload for callers that only need the side effect on the list checkbox and show no
    ''' message.
    ''' </summary>
    Private Sub Formulaire_Controler_Operandes()
        Dim p_Msg As String = String.Empty
        Formulaire_Controler_Operandes(p_Msg)
    End Sub

    ''' <summary>
    ''' Returns False with a localised message naming A or B when an operand is the edited measure
    ''' itself (compared without case) or leads back to it. Otherwise it disables and unchecks the
    ''' list option when either used operand depends on an external measure, and re-enables it when
    ''' neither does. On failure it returns before touching the checkbox.
    ''' </summary>
    Private Function Formulaire_Controler_Operandes(ByRef p_Msg As String) As Boolean

        Dim p_Operateur As String = cbo_Operation.SelectedDisplayMember
        Dim p_Operande_Externe As Boolean = False

        p_Msg = String.Empty

        ' Trimming writes the cleaned text back to the boxes, so the later checks and the save see
        ' names without surrounding spaces.
        txt_OperA.BoxText = txt_OperA.BoxText.Trim()
        txt_OperB.BoxText = txt_OperB.BoxText.Trim()

        If Not String.IsNullOrEmpty(txt_OperA.BoxText) Then
            If String.Compare(txt_OperA.BoxText, RowMesure.FieldName, True) = 0 Then
                p_Msg = g_Local.GetText(IdRes, "_#1449", "L'opérande %1 provoque une référence circulaire.", "A")
                Return False
            End If

            ' The chain starts with the edited measure, so reaching it again anywhere below the
            ' operand counts as circular.
            Dim p_List_ref As New List(Of String)
            p_List_ref.Add(RowMesure.FieldName)
            If Not Formulaire_Controler_Reference_Circulaire(txt_OperA.BoxText, p_List_ref) Then
                p_Msg = g_Local.GetText(IdRes, "_#1449", "L'opérande %1 provoque une référence circulaire.", "A")
                Return False
            End If
        End If

        If Not String.IsNullOrEmpty(txt_OperB.BoxText) Then
            If String.Compare(txt_OperB.BoxText, RowMesure.FieldName, True) = 0 Then
                p_Msg = g_Local.GetText(IdRes, "_#1449", "L'opérande %1 provoque une référence circulaire.", "B")
                Return False
            End If

            Dim p_List_ref As New List(Of String)
            p_List_ref.Add(RowMesure.FieldName)
            If Not Formulaire_Controler_Reference_Circulaire(txt_OperB.BoxText, p_List_ref) Then
                p_Msg = g_Local.GetText(IdRes, "_#1449", "L'opérande %1 provoque une référence circulaire.", "B")
                Return False
            End If
        End If

        ' Operand B is searched only when the operation uses it; a leftover B text does not
        ' disable the list option.
        If Formulaire_Existe_Operande_Externe(txt_OperA.BoxText) Then
            p_Operande_Externe = True
        ElseIf p_Operateur.Contains("B") Then
            If Formulaire_Existe_Operande_Externe(txt_OperB.BoxText) Then
                p_Operande_Externe = True
            End If
        End If
        If p_Operande_Externe Then
            pan_ConfigMesure.chk_Listes.Enabled = False
            pan_ConfigMesure.chk_Listes.Checked = False
        Else
            pan_ConfigMesure.chk_Listes.Enabled = True
        End If

        Return True

    End Function

    ''' <summary>
    ''' True when the measure, or any measure reached through the operands of calculated measures,
    ''' is flagged External. Blank or unknown names give False. Controler_Operandes calls it only
    ''' after the circular checks pass, which keeps the recursion from looping on a cycle reached
    ''' from the operand boxes.
    ''' </summary>
    Private Function Formulaire_Existe_Operande_Externe(ByVal p_FieldName As String) As Boolean

        Dim p_Ret As Boolean = False
        If String.IsNullOrWhiteSpace(p_FieldName) Then
            Return False
        End If

        Dim p_Mesure_Row As dtCubeMesureRow
        p_Mesure_Row = _dt_Mesure.FindByFieldName(p_FieldName)
        If Not p_Mesure_Row Is Nothing Then
            If p_Mesure_Row.External Then
                p_Ret = True
            ElseIf p_Mesure_Row.IsCalc Then
                p_Ret = Formulaire_Existe_Operande_Externe(p_Mesure_Row.OperandA)
                If Not p_Ret Then
                    If Not String.IsNullOrEmpty(p_Mesure_Row.OperandB) Then
                        p_Ret = Formulaire_Existe_Operande_Externe(p_Mesure_Row.OperandB)
                    End If
                End If
            End If
        End If
        Return p_Ret

    End Function

#End Region

#Region " Saisie de la mesure "

    ''' <summary>
    ''' Copies RowMesure into the controls. In Creation and Duplication the code box is left blank.
    ''' A decimal-digits value of -1 means not set: a generic measure then shows 0, a typed one the
    ''' default for its style. The method ends by refreshing the operand labels and running the
    ''' operand check, which may uncheck the list option that was just loaded.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()

        If _ModeSaisie = eModeSaisie.Creation OrElse
           _ModeSaisie = eModeSaisie.Duplication Then
            txt_Code.BoxText = ""
        Else
            txt_Code.BoxText = _RowMesure.FieldName
        End If

        ' Kept so that declining the deletion of the measure can restore the name.
        _NomColonne_Origine = _RowMesure.LongName
        _NomColonne_Efface = ""

        txt_LongName.BoxText = _RowMesure.LongName
        txt_ShortName.BoxText = _RowMesure.ShortName
        _GroupName = _RowMesure.GroupName
        txt_GroupName.BoxText = _RowMesure.GroupPath

        _Nature_Actuelle_Generique = _RowMesure.Generic

        If _RowMesure.Generic Then
            rad_Generique.Checked = True
            chk_Confidentiel.Checked = False
            ' Generic measures always show the first style.
            cbo_Style.SelectedValue = 1
            If _RowMesure.Cube_DecimalDigits = -1 Then
                pan_ConfigMesure.upd_Cube_DecimalDigits.Value = 0
            Else
                pan_ConfigMesure.upd_Cube_DecimalDigits.Value = CType(_RowMesure.Cube_DecimalDigits, Decimal)
            End If
            If _RowMesure.List_DecimalDigits = -1 Then
                pan_ConfigMesure.upd_List_DecimalDigits.Value = 0
            Else
                pan_ConfigMesure.upd_List_DecimalDigits.Value = CType(_RowMesure.List_DecimalDigits, Decimal)
            End If

        Else
            rad_Typee.Checked = True
            cbo_Style.SelectedValue = _RowMesure.id_Style
            chk_Confidentiel.Checked = _RowMesure.Confidentiel
            If _RowMesure.Cube_DecimalDigits = -1 Then
                Formulaire_Changer_Style_Cube()
            Else
                pan_ConfigMesure.upd_Cube_DecimalDigits.Value = CType(_RowMesure.Cube_DecimalDigits, Decimal)
            End If

            ' A typed measure not shown in lists gets the style's default list digits instead of
            ' its stored value.
            If Not _RowMesure.List_Field Then
                Formulaire_Changer_Style_List()
            Else
                pan_ConfigMesure.upd_List_DecimalDigits.Value = CType(_RowMesure.List_DecimalDigits, Decimal)
            End If
        End If

        txt_OperA.BoxText = _RowMesure.OperandA
        txt_OperB.BoxText = _RowMesure.OperandB
        txt_Complement.BoxText = _RowMesure.Expression

        cbo_Operation.SelectedValue = _RowMesure.Operat

        pan_ConfigMesure.chk_CubeEnabled.Checked = _RowMesure.Cube_Field
        pan_ConfigMesure.chk_Listes.Checked = _RowMesure.List_Field

        ' Colorization 0 is no colour, -1 inverted and 1 normal; any other value leaves the radios
        ' as they are.
        Select Case _RowMesure.Colorization
            Case 0
                pan_ConfigMesure.rad_NoColor.Checked = True
            Case -1
                pan_ConfigMesure.rad_ColorInverted.Checked = True
            Case 1
                pan_ConfigMesure.rad_ColorNormal.Checked = True
        End Select

        pan_ConfigMesure.chk_List_SumVisible.Checked = _RowMesure.List_SumVisible

        pan_ConfigMesure.txt_List_Width.BoxText = _RowMesure.List_Width

        Formulaire_Changer_Operande(txt_OperA, lbl_OperA)
        Formulaire_Changer_Operande(txt_OperB, lbl_OperB)
        Formulaire_Controler_Operandes()
    End Sub

    ''' <summary>
    ''' Replaces the cube decimal digits with the style's default, overwriting any value the user
    ''' typed; the False argument asks for the cube default.
    ''' </summary>
    Private Sub Formulaire_Changer_Style_Cube()
        pan_ConfigMesure.upd_Cube_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(CType(cbo_Style.SelectedValue, Byte), eCubeStyleMesure), False)
    End Sub

    ''' <summary>
    ''' Same as above for the list decimal digits, with True asking for the list default.
    ''' </summary>
    Private Sub Formulaire_Changer_Style_List()
        pan_ConfigMesure.upd_List_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(CType(cbo_Style.SelectedValue, Byte), eCubeStyleMesure), True)
    End Sub

    ''' <summary>
    ''' Validates the input and, when it passes, writes the controls into RowMesure and returns
    ''' True. Each failure shows a message, puts the focus on the offending box where there is one
    ''' and returns False, which makes OnClosing keep the form open. In modification mode an empty
    ''' long name means the measure is to be deleted.
    ''' </summary>
    Public Function Formulaire_Saisie_Enregistrer() As Boolean

        Dim p_Title As String = ""
        Dim p_Msg As String = ""
        Dim p_FieldName As String = ""
        Dim p_SuppressColumnWarning As Boolean = False
        Dim p_Operateur As String = cbo_Operation.SelectedDisplayMember

        If _ModeSaisie = eModeSaisie.Creation OrElse
           _ModeSaisie = eModeSaisie.Duplication Then
            p_Title = g_Local.GetText(IdRes, "_#1274", "Création d'une mesure")
        Else
            ' The name can be emptied only by hand or with the erase button; after a confirmed
            ' deletion every other check except the operand check is skipped and the row is saved
            ' with an empty long name.
            If String.IsNullOrEmpty(txt_LongName.BoxText) Then
                p_SuppressColumnWarning = True
                p_Title = g_Local.GetText(IdRes, "_#0913", "Suppression d'une colonne")
                p_Msg = g_Local.GetText(IdRes, "_#1290", "Cette mesure calculée va être supprimée.") & vbCrLf & g_Local.GetText(IdRes, "_#0044", "Confirmez-vous ?")
                If MsgBox(p_Msg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, p_Title) = MsgBoxResult.No Then
                    ' Declining the deletion puts back the name erased with the button, or the
                    ' original name if the box was cleared by hand.
                    If String.IsNullOrEmpty(_NomColonne_Efface) Then
                        txt_LongName.BoxText = _NomColonne_Origine
                    Else
                        txt_LongName.BoxText = _NomColonne_Efface
                    End If
                    Return False
                End If
            Else
                p_Title = g_Local.GetText(IdRes, "_#1279", "Sauvegarde d'une mesure")
            End If
        End If

        If Not p_SuppressColumnWarning Then
            If String.IsNullOrEmpty(txt_LongName.BoxText) Then
                txt_LongName.Focus()
                p_Msg = g_Local.GetText(IdRes, "_#1280", "Le nom de la mesure doit être renseigné.")
                MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                Return False
            End If

            ' An empty short name defaults to the long name.
            If String.IsNullOrEmpty(txt_ShortName.BoxText) Then
                txt_ShortName.BoxText = txt_LongName.BoxText
            End If

            ' p_FieldName starts as the edited row's field name and is passed to both duplicate
            ' checks.
            p_FieldName = _RowMesure.FieldName
            If Not _App_cube.Controle_Doublon_LongName(txt_LongName.BoxText, p_FieldName) Then
                ' In Duplication a clash with the source's own name (field names compared in lower
                ' case) is allowed only when the source is to be deleted; any other clash is
                ' refused.
                If _ModeSaisie = eModeSaisie.Duplication AndAlso p_FieldName = _RowMesure_Source.FieldName.ToLower() Then
                    If Not chk_Suprimer_Source.Checked Then
                        p_Msg = g_Local.GetText(IdRes, "_#1528", "Le nom de la colonne doit être différent de celui de la mesure dupliquée.")
                        MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                        txt_LongName.Focus()
                        Return False
                    End If
                Else
                    p_Msg = g_Local.GetText(IdRes, "_#1281", "Il existe déjà une mesure portant ce nom.") & vbCrLf &
                            g_Local.GetText(IdRes, "_#1595", "Merci de choisir un nom différent.")
                    MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                    txt_LongName.Focus()
                    Return False
                End If
            End If

            If Not _App_cube.Controle_Doublon_ShortName(txt_ShortName.BoxText, p_FieldName) Then
                If _ModeSaisie = eModeSaisie.Duplication AndAlso p_FieldName = _RowMesure_Source.FieldName.ToLower() Then
                    If Not chk_Suprimer_Source.Checked Then
                        p_Msg = g_Local.GetText(IdRes, "_#1529", "Le nom court doit être différent de celui de la mesure dupliquée.")
                        MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                        txt_ShortName.Focus()
                        Return False
                    End If
                Else
                    p_Msg = g_Local.GetText(IdRes, "_#1282", "Il existe déjà une mesure portant ce nom court.") & vbCrLf &
                                   g_Local.GetText(IdRes, "_#1596", "Merci de choisir un nom court différent.")
                    MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                    txt_ShortName.Focus()
                    Return False
                End If
            End If

            If String.IsNullOrEmpty(txt_OperA.BoxText) Then
                txt_OperA.Focus()
                p_Msg = g_Local.GetText(IdRes, "_#1291", "L'opérande A doit être renseigné.")
                MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                Return False
            End If

            ' For an operation without B the B box is cleared here, so the nature checks below and
            ' the save ignore any stale text.
            If p_Operateur.Contains("B") Then
                If String.IsNullOrEmpty(txt_OperB.BoxText) Then
                    txt_OperB.Focus()
                    p_Msg = g_Local.GetText(IdRes, "_#1292", "L'opérande B doit être renseigné.")
                    MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                    Return False
                End If
            Else
                txt_OperB.BoxText = ""
            End If

            ' A typed measure may not use generic operands, recognised by the "mesure_gen" prefix.
            If rad_Typee.Checked Then
                'ici on vérifie que les options sélectionnées par l'utilisateur sont correctes.
                If txt_OperA.BoxText.StartsWith("mesure_gen") Then
                    txt_OperA.Focus()
                    p_Msg = g_Local.GetText(IdRes, "_#1293", "L'opérande A doit être une mesure liée à un cube.")
                    MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                    Return False
                ElseIf Not String.IsNullOrEmpty(txt_OperB.BoxText) Then
                    If txt_OperB.BoxText.StartsWith("mesure_gen") Then
                        txt_OperB.Focus()
                        p_Msg = g_Local.GetText(IdRes, "_#1294", "L'opérande B doit être une mesure liée à un cube.")
                        MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                        Return False
                    End If
                End If
            Else
                ' A generic measure accepts only generic operands, plain ("mesure_gen") or
                ' calculated ("mesure_calc_gen").
                If Not txt_OperA.BoxText.StartsWith("mesure_gen") AndAlso Not txt_OperA.BoxText.StartsWith("mesure_calc_gen") Then
                    txt_OperA.Focus()
                    p_Msg = g_Local.GetText(IdRes, "_#1295", "L'opérande A doit être une mesure générique.")
                    MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                    Return False
                End If

                'pour la moyenne on force automatiquement l'opérande B à la valeur NB_LIGNES et donc pas de test à ce niveau
                'pas de test pour la vérification de l'opérande B pour les opérateurs %SUM et CUM
                If cbo_Operation.SelectedValue <> "MOY" AndAlso
                   Not String.IsNullOrEmpty(txt_OperB.BoxText) Then
                    If Not txt_OperB.BoxText.StartsWith("mesure_gen") AndAlso Not txt_OperB.BoxText.StartsWith("mesure_calc_gen") Then
                        txt_OperB.Focus()
                        p_Msg = g_Local.GetText(IdRes, "_#1296", "L'opérande B doit être une mesure générique.")
                        MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
                        Return False
                    End If
                End If
            End If

        End If

        ' The operand check runs even for a confirmed deletion, so a circular reference still
        ' blocks the save.
        p_Msg = String.Empty
        If Not Formulaire_Controler_Operandes(p_Msg) Then
            MsgBox(p_Msg, MsgBoxStyle.Critical, p_Title)
            Return False
        End If

        _RowMesure.LongName = txt_LongName.BoxText
        _RowMesure.ShortName = txt_ShortName.BoxText
        _RowMesure.GroupName = _GroupName
        ' The stored path is rebuilt from the internal group name rather than taken from the text
        ' box.
        _RowMesure.GroupPath = _App_cube.Get_Chemin_Groupe("", _GroupName)
        _RowMesure.Operat = cbo_Operation.SelectedValue
        _RowMesure.OperandA = txt_OperA.BoxText
        _RowMesure.Cube_Field = pan_ConfigMesure.chk_CubeEnabled.Checked

        If rad_Typee.Checked Then
            _RowMesure.Generic = False
            _RowMesure.id_Style = CType(cbo_Style.SelectedValue, Short)
            _RowMesure.Confidentiel = chk_Confidentiel.Checked

            If pan_ConfigMesure.chk_CubeEnabled.Checked Then
                ' Cube digits of -1 mark a measure that is not shown in the cube, the same value
                ' Formulaire_Saisie_Charger reads as not set.
                _RowMesure.Cube_DecimalDigits = Convert.ToInt16(pan_ConfigMesure.upd_Cube_DecimalDigits.Value)
            Else
                _RowMesure.Cube_DecimalDigits = -1
            End If

            _RowMesure.List_Field = pan_ConfigMesure.chk_Listes.Checked

            If pan_ConfigMesure.chk_Listes.Checked Then
                _RowMesure.List_DecimalDigits = Convert.ToInt16(pan_ConfigMesure.upd_List_DecimalDigits.Value)
                _RowMesure.List_SumVisible = pan_ConfigMesure.chk_List_SumVisible.Checked
                ' Val reads the leading number of the text, so non-numeric width text is saved as
                ' 0.
                _RowMesure.List_Width = CType(Val(pan_ConfigMesure.txt_List_Width.BoxText), Short)
            Else
                ' Without the list option the list settings fall back to 0 digits, no total and a
                ' width of 75.
                _RowMesure.List_DecimalDigits = 0
                _RowMesure.List_SumVisible = False
                _RowMesure.List_Width = 75
            End If

        Else
            ' Generic measures are saved as amount style, not confidential and never in lists,
            ' whatever the hidden controls hold.
            _RowMesure.Generic = True
            _RowMesure.id_Style = 1 ' style de mesure = montant
            _RowMesure.Confidentiel = False

            _RowMesure.List_Field = False
            _RowMesure.List_DecimalDigits = 0
            _RowMesure.List_SumVisible = False
            _RowMesure.List_Width = 75

            ' Matches Formulaire_Agencer: the digits box is hidden for A, A + B and A - B, so 0 is
            ' stored for them.
            Select Case cbo_Operation.SelectedValue
                Case "A", "+", "-"
                    _RowMesure.Cube_DecimalDigits = 0
                Case Else
                    _RowMesure.Cube_DecimalDigits = Convert.ToInt16(pan_ConfigMesure.upd_Cube_DecimalDigits.Value)
            End Select
        End If

        ' When the cube option is off the colour choice is ignored and normal colouring (1) is
        ' stored.
        If pan_ConfigMesure.chk_CubeEnabled.Checked Then
            If pan_ConfigMesure.rad_ColorNormal.Checked Then
                _RowMesure.Colorization = 1
            ElseIf pan_ConfigMesure.rad_ColorInverted.Checked Then
                _RowMesure.Colorization = -1
            Else
                _RowMesure.Colorization = 0
            End If
        Else
            _RowMesure.Colorization = 1
        End If


        ' The average always divides by the line count, so its operand B is fixed to "nb_lignes"
        ' whatever the B box holds.
        If _RowMesure.Operat = "MOY" Then
            _RowMesure.OperandB = "nb_lignes"
        Else
            If Not cbo_Operation.SelectedDisplayMember.Contains("B") Then
                _RowMesure.OperandB = ""
            Else
                _RowMesure.OperandB = txt_OperB.BoxText
            End If
        End If

        _RowMesure.Expression = txt_Complement.BoxText


        _SaisieEnregistree = True

        Return True

    End Function

#End Region

#Region " Actions dans le formulaire "

    ''' <summary>
    ''' Puts a measure name into an operand box, refreshes its label and reruns the operand check,
    ''' warning without blocking when a circular reference appears. The caret is moved to the start.
    ''' </summary>
    Private Sub Action_Inserer_Texte(ByRef p_TextBox As VSTextBox, ByVal p_Label As System.Windows.Forms.Label, ByVal p_FieldName As String)
        Dim p_Msg As String = String.Empty

        p_TextBox.Text = p_FieldName
        p_TextBox.SelectionStart = 0
        p_TextBox.SelectionLength = 0
        Formulaire_Changer_Operande(p_TextBox, p_Label)
        If Not Formulaire_Controler_Operandes(p_Msg) Then
            MsgBox(p_Msg, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Shows the operand's long name in its label and tooltip; an empty or unknown name clears
    ''' both.
    ''' </summary>
    Private Sub Formulaire_Changer_Operande(ByVal p_TextBox As VSTextBox, ByVal p_Label As Windows.Forms.Label)
        Dim p_Row As dtCubeMesureRow

        If p_TextBox.BoxText.Length = 0 Then
            p_Label.Text = ""
            p_TextBox.ToolTipText = ""
            Return
        End If

        p_Row = _dt_Mesure.FindByFieldName(p_TextBox.BoxText)
        If Not p_Row Is Nothing Then
            p_Label.Text = p_Row.LongName
            p_TextBox.ToolTipText = p_Row.LongName
        Else
            p_Label.Text = ""
            p_TextBox.ToolTipText = ""
        End If
    End Sub

    ''' <summary>
    ''' Only clears the box and remembers the name; the deletion itself is confirmed and applied in
    ''' Formulaire_Saisie_Enregistrer.
    ''' </summary>
    Private Sub Action_Supprimer_Colonne()

        ' suppression de la colonne (seulement visuellement, sans reelle suppression)
        _NomColonne_Efface = txt_LongName.BoxText
        txt_LongName.BoxText = ""

    End Sub


    ''' <summary>
    ''' Opens the group picker modally with the current nature, group and lock flag; only OK with a
    ''' non-empty group replaces the group, and the picker is disposed afterwards because a dialog
    ''' shown with ShowDialog is not disposed on close.
    ''' </summary>
    Private Sub Action_Ouvrir_Fenetre_Groupe()

        ' affichage de la fentre
        Dim objForm As New frmCubeMajAvanceGroupe
        Dim dlgResult As DialogResult

        objForm.flag_Picker_Generique = rad_Generique.Checked
        objForm.Picker_GroupName = _GroupName

        objForm.Formulaire_Configurer(_oBag, _App_cube, True, _Picker_Groupe_Verrouille)
        dlgResult = objForm.ShowDialog()

        ' récupération et traitement des informations
        If dlgResult = Windows.Forms.DialogResult.OK AndAlso
           Not String.IsNullOrEmpty(objForm.Picker_GroupName) Then

            _GroupName = objForm.Picker_GroupName
            txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)
        End If

        objForm.Dispose()

    End Sub 'Action_Ouvrir_Fenetre_Groupe

#End Region

#Region " Evènements du formulaire "

    '--->Evènements des textbox/combo
    Private Sub txt_NomColonne_RightButton2Click() Handles txt_LongName.RightButton2Click
        Action_Supprimer_Colonne()
    End Sub

    Private Sub txt_ShortName_RightButton2Click() Handles txt_ShortName.RightButton2Click
        txt_ShortName.BoxText = ""
    End Sub

    ''' <summary>
    ''' Entering an empty short-name box proposes the long name as a starting value.
    ''' </summary>
    Private Sub txt_ShortName_Enter(sender As Object, e As EventArgs) Handles txt_ShortName.Enter

        If String.IsNullOrEmpty(txt_ShortName.BoxText) Then
            txt_ShortName.BoxText = txt_LongName.BoxText
        End If

    End Sub


    Private Sub txt_GroupName_RightButtonClick(sender As Object, e As EventArgs) _
        Handles txt_GroupName.RightButtonClick

        Action_Ouvrir_Fenetre_Groupe()

    End Sub

    ''' <summary>
    ''' Both radios raise this event when the nature changes; the stored nature makes the group
    ''' reset to the default group of the new nature ("mesgen_div" for generic, "mes_div" for typed)
    ''' happen only once per real change. Layout is then redone so the prefix, tree and digits
    ''' follow the nature.
    ''' </summary>
    Private Sub rad_Nature_Changed(sender As Object, e As EventArgs) Handles rad_Generique.CheckedChanged, rad_Typee.CheckedChanged

        If _FormulaireCharge Then
            If _Nature_Actuelle_Generique <> rad_Generique.Checked Then
                _GroupName = CType(IIf(rad_Generique.Checked, "mesgen_div", "mes_div"), String)
                txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)
                _Nature_Actuelle_Generique = rad_Generique.Checked
            End If
            Formulaire_Agencer()
        End If

    End Sub

    ''' <summary>
    ''' A new style resets both decimal-digit boxes to the defaults of that style, discarding values
    ''' typed before.
    ''' </summary>
    Private Sub cbo_Style_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Style.SelectedIndexChanged

        If _FormulaireCharge Then
            Formulaire_Changer_Style_Cube()
            Formulaire_Changer_Style_List()
            Formulaire_Agencer()
        End If

    End Sub

    ''' <summary>
    ''' A new operation shows or hides operand B and the digits, then reruns the check so the list
    ''' option follows the operands now in use.
    ''' </summary>
    Private Sub cbo_Operation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Operation.SelectedIndexChanged

        If _FormulaireCharge Then
            Formulaire_Agencer()
            Formulaire_Controler_Operandes()
        End If

    End Sub

    ''' <summary>
    ''' Clicking an operand box makes it the target of tree double-clicks.
    ''' </summary>
    Private Sub txt_OperA_Click(sender As Object, e As EventArgs) Handles txt_OperA.Click

        _OperandeBox = txt_OperA
        _OperandeLbl = lbl_OperA

    End Sub

    Private Sub txt_Operb_Click(sender As Object, e As EventArgs) Handles txt_OperB.Click

        _OperandeBox = txt_OperB
        _OperandeLbl = lbl_OperB

    End Sub

    ''' <summary>
    ''' Clearing an operand can remove the last external dependency, so the check is rerun to
    ''' re-enable the list option.
    ''' </summary>
    Private Sub txt_OperA_RightButtonClick(sender As Object, e As EventArgs) Handles txt_OperA.RightButtonClick

        txt_OperA.BoxText = ""
        lbl_OperA.Text = ""
        Formulaire_Controler_Operandes()

    End Sub

    Private Sub txt_OperB_RightButtonClick(sender As Object, e As EventArgs) Handles txt_OperB.RightButtonClick

        txt_OperB.BoxText = ""
        lbl_OperB.Text = ""
        Formulaire_Controler_Operandes()

    End Sub

    ''' <summary>
    ''' Runs when focus leaves a box whose content passed validation: the label follows the typed
    ''' name and a circular reference is reported as a warning.
    ''' </summary>
    Private Sub txt_OperA_Validated(sender As Object, e As EventArgs) Handles txt_OperA.Validated
        Dim p_Msg As String = String.Empty
        Formulaire_Changer_Operande(txt_OperA, lbl_OperA)
        If Not Formulaire_Controler_Operandes(p_Msg) Then
            MsgBox(p_Msg, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub txt_OperB_Validated(sender As Object, e As EventArgs) Handles txt_OperB.Validated
        Dim p_Msg As String = String.Empty
        Formulaire_Changer_Operande(txt_OperB, lbl_OperB)
        If Not Formulaire_Controler_Operandes(p_Msg) Then
            MsgBox(p_Msg, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    '--->Evènements des treeview
    Private Sub tvw_MesureGen_NodeMouseDoubleClick1(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvw_mesures_gen.NodeMouseDoubleClick
        If tvw_mesures_gen.SelectedMesure Is Nothing Then
            Exit Sub
        End If
        Action_Inserer_Texte(_OperandeBox, _OperandeLbl, tvw_mesures_gen.SelectedMesure)
    End Sub

    Private Sub tvw_MesureTyp_NodeMouseDoubleClick1(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvw_mesures_typ.NodeMouseDoubleClick
        If tvw_mesures_typ.SelectedMesure Is Nothing Then
            Exit Sub
        End If
        Action_Inserer_Texte(_OperandeBox, _OperandeLbl, tvw_mesures_typ.SelectedMesure)
    End Sub

    ''' <summary>
    ''' Drags start only with the left button. The node is selected first so that SelectedMesure
    ''' resolves it, and group nodes, which give Nothing, do not start a drag. The node Name is kept
    ''' for the drop handlers.
    ''' </summary>
    Private Sub tvw_MesureGen_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvw_mesures_gen.ItemDrag
        Dim p_Node As TreeNode

        If (Control.MouseButtons <> System.Windows.Forms.MouseButtons.Left) Then Exit Sub

        p_Node = DirectCast(e.Item, TreeNode)
        tvw_mesures_gen.SelectedNode = p_Node
        If tvw_mesures_gen.SelectedMesure Is Nothing Then Exit Sub

        _DragObjectName = p_Node.Name
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub tvw_MesureTyp_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles tvw_mesures_typ.ItemDrag
        Dim p_Node As TreeNode

        If (Control.MouseButtons <> System.Windows.Forms.MouseButtons.Left) Then Exit Sub

        p_Node = DirectCast(e.Item, TreeNode)
        tvw_mesures_typ.SelectedNode = p_Node
        If tvw_mesures_typ.SelectedMesure Is Nothing Then Exit Sub

        _DragObjectName = p_Node.Name
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' The trees accept the drag over themselves so that the cursor does not show a refused drop
    ''' while the drag leaves the tree.
    ''' </summary>
    Private Sub tvw_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_mesures_gen.DragOver, tvw_mesures_typ.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub txt_opera_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_OperA.DragEnter
        ' Only tree-node data is accepted on entry; the Copy set here is then replaced by Move in
        ' DragOver, the only effect the ItemDrag handlers allow.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            ' Allow copy only.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txt_operb_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_OperB.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            ' Allow copy only.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Sets Move on every move over either operand box, whatever data is dragged.
    ''' </summary>
    Private Sub txt_opera_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_OperA.DragOver, txt_OperB.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' The dropped name comes from _DragObjectName, stored when the drag started, not from e.Data.
    ''' </summary>
    Private Sub txt_opera_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_OperA.DragDrop

        Action_Inserer_Texte(txt_OperA, lbl_OperA, _DragObjectName)

    End Sub

    Private Sub txt_operb_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_OperB.DragDrop

        Action_Inserer_Texte(txt_OperB, lbl_OperB, _DragObjectName)

    End Sub

    '--->Boutons
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        _Btn_OK_clic = True
        Me.Close()

    End Sub 'btn_OK_OnClick

    ''' <summary>
    ''' Closing without the OK flag makes OnClosing return Abort without saving.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        _Btn_Escape_clic = True
        Me.Close()

    End Sub 'btn_Annuler_OnClick

    ''' <summary>
    ''' The button takes the measure selected in the tree that matches the chosen nature, then takes
    ''' the focus back from the operand box.
    ''' </summary>
    Private Sub btn_OperA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OperA.Click
        If rad_Generique.Checked Then
            'Gestion du treeview des mesures génériques
            If tvw_mesures_gen.SelectedMesure Is Nothing Then Exit Sub
            Action_Inserer_Texte(txt_OperA, lbl_OperA, tvw_mesures_gen.SelectedMesure)
        Else
            'Gestion du treeview des mesures typées
            If tvw_mesures_typ.SelectedMesure Is Nothing Then Exit Sub
            Action_Inserer_Texte(txt_OperA, lbl_OperA, tvw_mesures_typ.SelectedMesure)
        End If

        btn_OperA.Focus()
    End Sub

    ''' <summary>
    ''' Same as the A button, filling operand B.
    ''' </summary>
    Private Sub btn_Operb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OperB.Click

        If rad_Generique.Checked Then
            'gestion du treeview des mesures génériques
            If tvw_mesures_gen.SelectedMesure Is Nothing Then Exit Sub
            Action_Inserer_Texte(txt_OperB, lbl_OperB, tvw_mesures_gen.SelectedMesure)
        Else
            'gestion du treeview des mesures typées
            If tvw_mesures_typ.SelectedMesure Is Nothing Then Exit Sub
            Action_Inserer_Texte(txt_OperB, lbl_OperB, tvw_mesures_typ.SelectedMesure)
        End If

        btn_OperB.Focus()
    End Sub

#End Region

End Class
