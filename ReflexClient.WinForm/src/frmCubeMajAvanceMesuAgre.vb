' Edits one measure row of type dsMesureConfig.dtMesureRow in a dialog, for creating, duplicating,
' viewing (Evolution) or changing a measure that is typed for this cube, generic, or external. The
' caller sets RowMesure, and also dt_MesuAgre and RowMesure_Source when creating or duplicating,
' then calls Formulaire_Configurer, which copies the row into the controls and lays out the form
' for its mode and nature. Radio and style changes re-run the layout, but only once
' _FormulaireCharge is set. Clicking OK closes the form, and OnClosing then runs
' Formulaire_Saisie_Enregistrer. That method validates the input, writes it back into the same row
' and sets the DialogResult, or cancels the close so the user can correct the input.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmCubeMajAvanceMesuAgre
    Private _oBag As claBag
    Private _App_cube As claAppCubeAbstract
    Private _TypeCube As eTypeCube
    Private _RowMesure As dsMesureConfig.dtMesureRow
    Private _RowMesure_Source As dsMesureConfig.dtMesureRow
    Private _dt_MesuAgre As dsMesureConfig.dtMesureDataTable
    ''' <summary>
    ''' Set to True only at the end of Formulaire_Configurer. Loading the row sets radios and the
    ''' combo, which fires their change events, so the handlers ignore those events until this flag
    ''' is set.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' Set only after Formulaire_Saisie_Enregistrer has written the row back. OnClosing reads it to
    ''' choose between DialogResult.OK and Abort.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' The full width captured at construction, with the field panel shown. Formulaire_Agencer
    ''' subtracts ongr_Champs.Width from it when it hides that panel.
    ''' </summary>
    Private _FormWidth As Integer
    ''' <summary>
    ''' Only a close that follows the OK button runs validation and saving in OnClosing. Every other
    ''' close gives Abort.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    ''' <summary>
    ''' A two-column table (Id, Libelle) built once by Formulaire_Charger_Combo_Styles and bound to
    ''' cbo_Style.
    ''' </summary>
    Private _dt_Style As New DataTable
    Private _DragObjectName As String = ""
    Private _NbReq_Origine As Integer
    ''' <summary>
    ''' The long name as loaded. If a deletion is refused or cancelled, it is restored into
    ''' txt_LongName unless the user erased the name with the right button, in which case
    ''' _NomColonne_Efface is restored instead.
    ''' </summary>
    Private _NomColonne_Origine As String
    Private _NomColonne_Efface As String
    ''' <summary>
    ''' The group key that is written back to the row. It comes from the row at load, is reset to
    ''' "mesgen_div" or "mes_div" when the nature changes, and can be replaced through the group
    ''' picker.
    ''' </summary>
    Private _GroupName As String
    Private _flag_Picker_Groupe_Verrouille As Boolean = False
    ''' <summary>
    ''' The nature (generic or not) that the group was last set for. Formulaire_Changer_Nature
    ''' compares against it so that the group is reset only when the nature really changes.
    ''' </summary>
    Private _flag_Nature_Actuelle_Generique As Boolean
    ''' <summary>
    ''' Taken from the row's External value at load and never changed by this form. It selects the
    ''' external layout, the measure list content and the external validation branches.
    ''' </summary>
    Private _flag_Mesure_Externe As Boolean

    ''' <summary>
    ''' Used only in creation and duplication, where Formulaire_Saisie_Enregistrer checks the typed
    ''' code against it with ExistsFieldCode, so it must be set before OK is clicked in those modes.
    ''' </summary>
    Public Property dt_MesuAgre() As dsMesureConfig.dtMesureDataTable
        Get
            Return _dt_MesuAgre
        End Get
        Set(ByVal value As dsMesureConfig.dtMesureDataTable)
            _dt_MesuAgre = value
        End Set
    End Property

    ''' <summary>
    ''' The row is read by Formulaire_Configurer and modified in place on a successful save, so it
    ''' must be set before Formulaire_Configurer is called.
    ''' </summary>
    Public Property RowMesure() As dsMesureConfig.dtMesureRow
        Get
            Return _RowMesure
        End Get
        Set(ByVal value As dsMesureConfig.dtMesureRow)
            _RowMesure = value
        End Set
    End Property

    ''' <summary>
    ''' Read in Duplication mode, for the delete-source checkbox and to word the duplicate-code and
    ''' duplicate-name messages.
    ''' </summary>
    Public Property RowMesure_Source() As dsMesureConfig.dtMesureRow
        Get
            Return _RowMesure_Source
        End Get
        Set(ByVal value As dsMesureConfig.dtMesureRow)
            _RowMesure_Source = value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to the group picker window opened from txt_GroupName.
    ''' </summary>
    Public Property Picker_Groupe_Verrouille() As Boolean
        Get
            Return _flag_Picker_Groupe_Verrouille
        End Get
        Set(ByVal value As Boolean)
            _flag_Picker_Groupe_Verrouille = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Records the design width and lays grp_Externe exactly over grp_Expression, so the two
        ' boxes can be swapped in the same place by toggling their visibility.
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Escape closes without setting the OK flag, so OnClosing gives Abort and nothing is
        ' saved.
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Close()
        End Select
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim flagCancel As Boolean

        ' When OK was clicked, a failed save returns False, so flagCancel is True. In that case
        ' the OK flag is reset and e.Cancel keeps the dialog open, and a later close by any other
        ' route then gives Abort.
        If _Btn_OK_clic Then
            flagCancel = Not Formulaire_Saisie_Enregistrer()
            If Not flagCancel Then
                Me.DialogResult = IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Abort)
            Else
                ' ex: libellé manquant
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        Else
            ' Cancel, Escape and the window's close box all land here, which leaves the row
            ' untouched.
            Me.DialogResult = DialogResult.Abort
        End If
    End Sub

    Private Sub Formulaire_Localiser()
        ' Sets only the captions that do not depend on nature. Captions that do are set by the two
        ' Formulaire_Agencer_Mesure_* methods. Each GetText call takes a resource key and a French
        ' fallback text.
        grp_Proprietes.Text = g_Local.GetText(Asy.IdRes, "_#1267", "Propriétés de la mesure")
        grp_Expression.Text = g_Local.GetText(Asy.IdRes, "_#1269", "Expression")
        grp_Externe.Text = g_Local.GetText(Asy.IdRes, "_#1978", "Mesure externe")
        txt_Code.LabelText = g_Local.GetText(Asy.IdRes, "_#1270", "Nom de la variable")
        txt_LongName.LabelText = g_Local.GetText(Asy.IdRes, "_#0908", "Nom de la colonne")
        txt_ShortName.LabelText = g_Local.GetText(Asy.IdRes, "_#0999", "Nom court")
        txt_GroupName.LabelText = g_Local.GetText(Asy.IdRes, "_#0016", "Groupe")
        chk_Confidentiel.Text = g_Local.GetText(Asy.IdRes, "_#1352", "Confidentiel")
        cbo_Style.LabelText = g_Local.GetText(Asy.IdRes, "_#1173", "Type") & " : "
        lbl_Externe.Text = g_Local.GetText(Asy.IdRes, "_#1956", "Il est possible d'intégrer dans un cube des mesures externes saisies dans un fichier Excel (XLSX).")
        lbl_Externe.Text &= vbCrLf & g_Local.GetText(Asy.IdRes, "_#1957", "Ces mesures peuvent être, par exemple, les objectifs des commerciaux.")
        lbl_Externe_Sans_Licence.Text = g_Local.GetText(Asy.IdRes, "_#1952", "Vous ne disposez pas de la licence nécessaire à l'emploi des mesures externes.")
        btn_AfficherRequete.Text = g_Local.GetText(Asy.IdRes, "_#0950", "Voir la requête")
        btn_TesterSyntaxe.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe")
        btn_Aide.Text = g_Local.GetText(Asy.IdRes, "_#1575", "Aide SQL avancée")
        chk_Suprimer_Source.LabelText = g_Local.GetText(Asy.IdRes, "_#1526", "Supprimer la mesure source")
        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub

    Private Sub Formulaire_Initialiser()
        _FormWidth = Me.Width
        ' grp_Externe takes the place and size of grp_Expression, since only one of the two is
        ' visible at a time.
        grp_Externe.Location = grp_Expression.Location
        grp_Externe.Size = grp_Expression.Size
    End Sub

    Public Overloads Sub Formulaire_Configurer(ByVal p_oBag As claBag, ByRef p_AppCube As claAppCubeAbstract, ByVal p_ModeSaisie As eModeSaisie)
        _oBag = p_oBag
        _ModeSaisie = p_ModeSaisie
        _App_cube = p_AppCube
        ' The cube type is kept so that Action_Tester_Syntaxe can build a claCubeDoc for it.
        _TypeCube = CType(p_AppCube.Info.TypeCube, eTypeCube)

        ' The order is required. The style table must be bound before Formulaire_Saisie_Charger
        ' sets cbo_Style.SelectedValue. Formulaire_Saisie_Charger must run before the measure list
        ' is filled, because it sets _flag_Mesure_Externe. The layout runs last because it reads
        ' the radio states set while loading.
        Formulaire_Localiser()
        pan_ConfigMesure.Initialiser(_oBag)
        Formulaire_Charger_Combo_Styles()
        Formulaire_Saisie_Charger()
        Formulaire_Charger_Liste_Mesures()
        Formulaire_Agencer()
        btn_Annuler.Select()
        ' Event handlers start reacting to radio and style changes only from this point.
        _FormulaireCharge = True
    End Sub

    Private Sub Formulaire_Changer_Nature()
        ' External measures keep their group when the nature changes. For other measures,
        ' switching to generic resets the group to "mesgen_div" and unticks lists, and switching
        ' back to typed resets it to "mes_div" and ticks lists.
        If Not _flag_Mesure_Externe Then
            ' Mise à jour du chemin du groupe
            If _flag_Nature_Actuelle_Generique <> rad_Nature2.Checked Then
                If rad_Nature2.Checked Then
                    _GroupName = "mesgen_div"
                    pan_ConfigMesure.chk_Listes.Checked = False
                Else
                    _GroupName = "mes_div"
                    pan_ConfigMesure.chk_Listes.Checked = True
                End If
                txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)
                _flag_Nature_Actuelle_Generique = rad_Nature2.Checked
            End If

            ' Only typed measures use styles, so their cube and list decimal digits are reset to
            ' the defaults for the selected style. Any digits the user typed are overwritten.
            If rad_Nature1.Checked Then
                Formulaire_Changer_Style_Cube()
                Formulaire_Changer_Style_List()
            End If
        End If
        Formulaire_Agencer()
    End Sub

    Private Sub Formulaire_Changer_Style_Cube()
        ' The second argument is False, so this asks for the default digits of the style for the
        ' cube. Formulaire_Changer_Style_List passes True to get the default for lists.
        pan_ConfigMesure.upd_Cube_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(cbo_Style.SelectedValue, eCubeStyleMesure), False)
    End Sub

    Private Sub Formulaire_Changer_Style_List()
        pan_ConfigMesure.upd_List_DecimalDigits.Value = _App_cube.Get_Default_DecimalDigits(CType(cbo_Style.SelectedValue, eCubeStyleMesure), True)
    End Sub

    Private Sub Formulaire_Agencer()

        ' ----------------------------------------------------------
        ' Panneau de droite (champs disponibles)
        If _ModeSaisie = eModeSaisie.Evolution OrElse (_flag_Mesure_Externe AndAlso rad_Nature1.Checked) OrElse (Not _flag_Mesure_Externe AndAlso rad_Nature2.Checked) Then
            ' The field panel is hidden when viewing (Evolution), for an external measure read
            ' from Excel, and for a generic measure. In each of those cases the form shrinks by
            ' the panel's width, for example 900 − 250 = 650.
            ongr_Champs.Visible = False
            Me.Width = _FormWidth - ongr_Champs.Width
        Else
            ongr_Champs.Visible = True
            Me.Width = _FormWidth
        End If

        ' ----------------------------------------------------------
        ' case à cocher "supprimer la source"
        chk_Suprimer_Source.Visible = False

        ' ----------------------------------------------------------
        ' Autres réglages

        If _ModeSaisie = eModeSaisie.Evolution Then
            ' Evolution is read-only: there is no OK button, every text box is locked, and only
            ' the radio that is checked stays visible. The code box is widened to fill the space
            ' freed by the hidden prefix label.
            btn_OK.Visible = False
            txt_Code.ReadOnly = True
            lbl_Prefixe_Code.Visible = False
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth
            txt_LongName.ReadOnly = True
            txt_ShortName.ReadOnly = True
            txt_LongName.Rbtn2Enabled = False
            txt_ShortName.Rbtn2Enabled = False
            txt_GroupName.ReadOnly = True
            txt_GroupName.RbtnEnabled = False
            rad_Nature1.Visible = rad_Nature1.Checked
            rad_Nature2.Visible = rad_Nature2.Checked
            cbo_Style.Visible = rad_Nature1.Checked

            grp_Nature.Enabled = False
            pan_ConfigMesure.grp_Cube.Enabled = False
            pan_ConfigMesure.grp_Liste.Enabled = False

        ElseIf _ModeSaisie = eModeSaisie.Creation Then
            ' Creation and duplication let the user type the code and choose either nature.
            txt_Code.ReadOnly = False
            rad_Nature1.Visible = True
            rad_Nature2.Visible = True
            cbo_Style.Visible = True
            rad_Nature1.Enabled = True
            rad_Nature2.Enabled = True

        ElseIf _ModeSaisie = eModeSaisie.Duplication Then
            txt_Code.ReadOnly = False
            rad_Nature2.Visible = True
            rad_Nature1.Visible = True
            cbo_Style.Visible = True
            rad_Nature1.Enabled = True
            rad_Nature2.Enabled = True

            ' The delete-source option is offered only when duplicating. It is disabled when the
            ' source is a standard measure, or when Mesure_Chercher_Operande finds an expression
            ' that uses the source as an operand.
            chk_Suprimer_Source.Visible = True
            chk_Suprimer_Source.Enabled = True
            If _RowMesure_Source.Standard Then
                chk_Suprimer_Source.Enabled = False
            ElseIf Not _App_cube.Mesure_Chercher_Operande(_RowMesure_Source.FieldName) Is Nothing Then
                chk_Suprimer_Source.Enabled = False
            End If

        Else
            ' The remaining modes keep the code and the nature fixed and show only the radio that
            ' is checked. After the nature-specific layout, pan_ConfigMesure.Agencer runs last so
            ' the panel can arrange itself around the visibilities set here.
            lbl_Prefixe_Code.Visible = False
            txt_Code.ReadOnly = True
            txt_Code.Width = txt_LongName.Width - 19
            txt_Code.BoxWidth = txt_LongName.BoxWidth
            rad_Nature1.Visible = rad_Nature1.Checked
            rad_Nature2.Visible = rad_Nature2.Checked
            cbo_Style.Visible = rad_Nature1.Checked
            rad_Nature2.Enabled = False
            rad_Nature1.Enabled = False
        End If

        ' ----------------------------------------------------------
        ' Nature des mesures ?

        If _flag_Mesure_Externe Then
            ' For external measures, rad_Nature1 means the values come from an Excel file and
            ' rad_Nature2 means an expression built on other external measures.
            Formulaire_Agencer_Mesure_Externe()
        Else
            Formulaire_Agencer_Mesure_Typee_Generique()
        End If

        ' ----------------------------------------------------------
        ' Style & Nature des mesures ?

        pan_ConfigMesure.Agencer()

    End Sub

    Private Sub Formulaire_Agencer_Mesure_Externe()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#2001", "Configuration d'une mesure externe")
        grp_Nature.Text = g_Local.GetText(Asy.IdRes, "_#1979", "Nature de la mesure externe")
        rad_Nature1.Text = g_Local.GetText(Asy.IdRes, "_#1980", "Issue d'un fichier Excel")
        rad_Nature2.Text = g_Local.GetText(Asy.IdRes, "_#1981", "Expression utilisant d'autres mesures externes")

        ' External measures have no SQL test or preview buttons.
        btn_AfficherRequete.Visible = False
        btn_TesterSyntaxe.Visible = False

        chk_Confidentiel.Visible = True
        cbo_Style.Enabled = True
        pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = True
        pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = True
        pan_ConfigMesure.rad_ColorNormal.Visible = True
        pan_ConfigMesure.rad_ColorInverted.Visible = True
        pan_ConfigMesure.rad_NoColor.Visible = True

        lbl_Prefixe_Code.Text = "mesure_ext_spe_"

        ' Excel origin shows the external box instead of the expression box. The licence warning
        ' inside it is visible only when the user's licence lacks the external-measures option.
        If rad_Nature1.Checked Then
            grp_Externe.Visible = True
            lbl_Externe_Sans_Licence.Visible = Not _oBag.UserLicence.Option_Mesures_Externes
            grp_Expression.Visible = False
        Else
            grp_Externe.Visible = False
            grp_Expression.Visible = True
        End If

        ' External measures never use the list section, and saving also forces List_Field to False
        ' for them.
        pan_ConfigMesure.grp_Liste.Visible = False

    End Sub

    Private Sub Formulaire_Agencer_Mesure_Typee_Generique()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#1266", "Configuration d'une mesure")
        grp_Nature.Text = g_Local.GetText(Asy.IdRes, "_#1268", "Nature de la mesure")
        rad_Nature1.Text = g_Local.GetText(Asy.IdRes, "_#1271", "Pour ce cube")
        rad_Nature2.Text = g_Local.GetText(Asy.IdRes, "_#1272", "Générique") & " (" & g_Local.GetText(Asy.IdRes, "_#1525", "Les mesures génériques apparaissent dans TOUS les cubes") & ")"

        btn_AfficherRequete.Visible = True
        btn_TesterSyntaxe.Visible = True

        ' A typed measure shows the style, confidentiality, cube digits, colour and list settings.
        ' A generic measure hides all of these, because saving writes fixed defaults for it.
        If rad_Nature1.Checked Then
            ' ***** mesure typée
            chk_Confidentiel.Visible = True
            cbo_Style.Enabled = True
            pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = True
            pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = True
            pan_ConfigMesure.rad_ColorNormal.Visible = True
            pan_ConfigMesure.rad_ColorInverted.Visible = True
            pan_ConfigMesure.rad_NoColor.Visible = True
            ' The prefix label beside the code box shows a different text for each nature:
            ' external, typed or generic.
            lbl_Prefixe_Code.Text = "mesure_typ_spe_"
            grp_Expression.Visible = True
            grp_Externe.Visible = False
            pan_ConfigMesure.grp_Liste.Visible = True
        Else
            ' ***** mesure générique
            lbl_Prefixe_Code.Text = "mesure_gen_spe_"
            chk_Confidentiel.Visible = False
            cbo_Style.Enabled = False
            grp_Expression.Visible = True
            grp_Externe.Visible = False
            pan_ConfigMesure.lbl_Cube_DecimalDigits.Visible = False
            pan_ConfigMesure.upd_Cube_DecimalDigits.Visible = False
            pan_ConfigMesure.rad_ColorNormal.Visible = False
            pan_ConfigMesure.rad_ColorInverted.Visible = False
            pan_ConfigMesure.rad_NoColor.Visible = False
            pan_ConfigMesure.grp_Liste.Visible = False
        End If

    End Sub

    Private Sub Formulaire_Charger_Combo_Styles()
        Dim p_Row As DataRow

        ' The Id column is Int32. Enum.Format with "d" yields the enum's numeric value as text,
        ' and the column converts it to an integer, which cbo_Style.SelectedValue can then match
        ' against the row's id_Style. Formulaire_Configurer is the only caller of this method.
        _dt_Style.Columns.Add("Id", System.Type.GetType("System.Int32"))
        _dt_Style.Columns.Add("Libelle", System.Type.GetType("System.String"))

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.MONTANT, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0165", "Montant")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.QUANTITE, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#1700", "Quantité (ou sans unité)")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.POIDSEN_KG, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#1007", "Poids (en Kg)")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.POIDSEN_T, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0910", "Poids (en Tonnes)")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.SURFACE, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0911", "Surface")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.GRAMMAGE, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0923", "Grammage")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.POURCENTAGE, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0551", "Pourcentage")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.MINUTE, "d")
        ' The minutes text is lower case, so its first letter is raised to match the other
        ' entries.
        p_Row.Item("Libelle") = CalreVo.Kernel.StringTools.FirstLetterToUpper(g_Local.GetText(Asy.IdRes, "_#1742", "minutes"))
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.HEURE, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0413", "Heures")
        _dt_Style.Rows.Add(p_Row)

        p_Row = _dt_Style.NewRow
        p_Row.Item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.JOUR, "d")
        p_Row.Item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0792", "Jours")
        _dt_Style.Rows.Add(p_Row)

        ' The combo lists the ten styles in the order the rows were added. It shows Libelle and
        ' returns Id.
        cbo_Style.DataSource = _dt_Style
        cbo_Style.ValueMember = "Id"
        cbo_Style.DisplayMember = "Libelle"
    End Sub

    Private Sub Formulaire_Charger_Liste_Mesures()
        Dim p_Liste As ArrayList

        ong_Mesures.Text = g_Local.GetText(Asy.IdRes, "_#1239", "Mesures")
        ' Whether the list contains aggregated external measures or the others depends on
        ' _flag_Mesure_Externe, which is why this method must run after Formulaire_Saisie_Charger.
        p_Liste = _App_cube.Get_Liste_Mesures_Expressions_Agregees(_flag_Mesure_Externe)
        lis_Mesures.Items.AddRange(p_Liste.ToArray)

        ' "%1" in the tab caption is replaced by the cube's table name.
        ong_Colonnes.Text = g_Local.GetText(Asy.IdRes, "_#0866", "Table %1", _App_cube.NomTableCube)
        p_Liste = _App_cube.Get_Liste_Colonnes_TableCube()
        lis_Colonnes.Items.AddRange(p_Liste.ToArray)

    End Sub

    Private Sub Formulaire_Saisie_Charger()
        Dim p_Row As dsMesureConfig.dtMesureRow = _RowMesure

        ' ----------------------------------------------------------
        ' Onglet "Cube", champs généraux

        If _ModeSaisie = eModeSaisie.Creation OrElse _ModeSaisie = eModeSaisie.Duplication Then
            ' Creation and duplication show the editable FieldCode. The other modes show the
            ' FieldName instead.
            txt_Code.BoxText = p_Row.FieldCode
        Else
            txt_Code.BoxText = p_Row.FieldName
        End If

        _NomColonne_Origine = p_Row.LongName
        _NomColonne_Efface = ""
        txt_LongName.BoxText = p_Row.LongName
        txt_ShortName.BoxText = p_Row.ShortName
        _GroupName = p_Row.GroupName
        txt_GroupName.BoxText = p_Row.GroupPath
        _flag_Mesure_Externe = p_Row.External
        _flag_Nature_Actuelle_Generique = p_Row.Generic

        ' An external measure with a blank expression is read as coming from Excel. Saving an
        ' Excel-origin measure writes an empty expression, so this choice holds when the measure
        ' is saved and reopened.
        If p_Row.External Then
            ' ***** mesure externe

            If String.IsNullOrWhiteSpace(p_Row.Expression) Then
                ' origine = Excel
                rad_Nature1.Checked = True
            Else
                ' origine = expression
                rad_Nature2.Checked = True
            End If
            ' The style is selected first, so that Formulaire_Changer_Style_Cube computes its
            ' default digits from the row's own style.
            chk_Confidentiel.Checked = p_Row.Confidentiel
            cbo_Style.SelectedValue = p_Row.id_Style

            ' −1 in Cube_DecimalDigits means that no cube digits were stored; saving writes −1
            ' when the cube is disabled. In that case the default for the style is used. For
            ' example, a stored −1 with the amount style loads that style's default.
            If p_Row.Cube_DecimalDigits = -1 Then
                ' Pas de style défini.
                ' Cas de la duplication depuis une mesure externe directe
                ' dans ce cas le style est figé sur "montant" par défaut
                Formulaire_Changer_Style_Cube()
            Else
                ' Duplication d'une mesure externe existante
                pan_ConfigMesure.upd_Cube_DecimalDigits.Value = CInt(p_Row.Cube_DecimalDigits)
            End If

            ' External measures never use lists, so the list digits are simply zeroed.
            pan_ConfigMesure.upd_List_DecimalDigits.Value = 0

        Else
            If p_Row.Generic Then
                ' ***** mesure générique

                rad_Nature2.Checked = True
                ' Generic measures carry no style of their own: the amount style and zero digits
                ' are shown, and saving writes fixed values for them anyway.
                chk_Confidentiel.Checked = False
                cbo_Style.SelectedValue = CInt(eCubeStyleMesure.MONTANT)
                pan_ConfigMesure.upd_Cube_DecimalDigits.Value = 0
                pan_ConfigMesure.upd_List_DecimalDigits.Value = 0

            Else
                ' ***** mesure typée

                rad_Nature1.Checked = True
                ' A typed measure restores its own style, confidentiality and digits.
                chk_Confidentiel.Checked = p_Row.Confidentiel
                cbo_Style.SelectedValue = p_Row.id_Style

                If p_Row.Cube_DecimalDigits = -1 Then
                    ' Pas de style défini.
                    ' Cas de la duplication depuis une mesure non agrégée
                    ' dans ce cas le style est figé sur "montant" par défaut
                    Formulaire_Changer_Style_Cube()
                Else
                    ' Duplication d'une mesure agrégée existante
                    pan_ConfigMesure.upd_Cube_DecimalDigits.Value = CInt(p_Row.Cube_DecimalDigits)
                End If

                ' List digits are trusted only when the row was a list field. Otherwise they come
                ' from the style default for lists.
                If p_Row.List_Field Then
                    ' Duplication d'une mesure agrégée existante
                    pan_ConfigMesure.upd_List_DecimalDigits.Value = CInt(p_Row.List_DecimalDigits)
                Else
                    ' Pas de style défini.
                    ' Cas de la duplication depuis une mesure non agrégée
                    ' dans ce cas le style est figé sur "montant" par défaut
                    Formulaire_Changer_Style_List()
                End If

            End If
        End If

        ' ----------------------------------------------------------
        ' Onglet "Cube"

        txt_Expression.Text = p_Row.Expression
        pan_ConfigMesure.chk_CubeEnabled.Checked = p_Row.Cube_Field
        ' These two checkboxes are set after the nature radios. Because _FormulaireCharge is still
        ' False at this point, the radio changes made above have not altered them.
        pan_ConfigMesure.chk_Listes.Checked = p_Row.List_Field

        ' 0 means no colour, −1 means inverted and 1 means normal colouring. Any other value
        ' leaves the radios as the designer set them.
        Select Case p_Row.Colorization
            Case 0
                pan_ConfigMesure.rad_NoColor.Checked = True
            Case -1
                pan_ConfigMesure.rad_ColorInverted.Checked = True
            Case 1
                pan_ConfigMesure.rad_ColorNormal.Checked = True
        End Select

        ' ----------------------------------------------------------
        ' Onglet "Liste"

        pan_ConfigMesure.chk_List_SumVisible.Checked = p_Row.List_SumVisible
        ' The stored width is converted to an integer before being shown, so a width such as 75.0
        ' appears as 75.
        pan_ConfigMesure.txt_List_Width.BoxText = CInt(p_Row.List_Width)

        p_Row = Nothing
    End Sub

    ''' <summary>
    ''' Returns False after showing a message, and usually focusing the faulty box, as soon as a
    ''' rule fails. It returns True only after the row has been written and _SaisieEnregistree set.
    ''' There are four phases: the licence gate, checks that depend on the mode (code checks, or a
    ''' deletion request), field checks, and the write-back.
    ''' </summary>
    Public Function Formulaire_Saisie_Enregistrer() As Boolean
        Dim p_Row As dsMesureConfig.dtMesureRow
        Dim p_Titre As String = ""
        Dim p_Contenu As String = ""
        Dim p_FlagDecocher As Boolean
        Dim p_FieldName As String = ""
        Dim p_Expression_SupprMesure As String = ""


        ' An external measure cannot be saved without the external-measures licence option. The
        ' warning label's text is reused as the message.
        If _flag_Mesure_Externe AndAlso Not _oBag.UserLicence.Option_Mesures_Externes Then
            p_Contenu = lbl_Externe_Sans_Licence.Text
            MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
            Return False

        Else
            ' ---------------------------------------------------------------
            ' Vérification de l'unicité du code
            ' ---------------------------------------------------------------
            If _ModeSaisie = eModeSaisie.Creation OrElse _ModeSaisie = eModeSaisie.Duplication Then
                p_Titre = g_Local.GetText(Asy.IdRes, "_#1274", "Création d'une mesure")

                ' Creation and duplication require a code that is unique and well formed.
                If String.IsNullOrEmpty(txt_Code.BoxText) Then
                    txt_Code.Focus()
                    p_Contenu = g_Local.GetText(Asy.IdRes, "_#1275", "Le code de la mesure doit être renseigné.")
                    MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                    Return False
                End If

                ' The code must be lower-case unaccented letters, digits and underscores, and must
                ' end with a letter or digit. For example, "ca_net2" passes, while "ca_", "CA" and
                ' "" fail.
                If System.Text.RegularExpressions.Regex.Match(txt_Code.BoxText, "^([a-z0-9_]*[a-z0-9])$").Length = 0 Then
                    txt_Code.Focus()
                    p_Contenu = g_Local.GetText(Asy.IdRes, "_#2049", "Le code de la mesure ne peut être composé que par des lettres non accentuées, des chiffres ou du caractère de soulignement.")
                    MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                    Return False
                End If

                ' In duplication, reusing the source's own code (compared case-insensitively) gets
                ' a specific message. Any other clash gets the generic message.
                If dt_MesuAgre.ExistsFieldCode(txt_Code.BoxText) Then
                    txt_Code.Focus()
                    ' Correction car la duplication d'une mesure source avec le même nom menait à ce message
                    ' une erreur 
                    If _ModeSaisie = eModeSaisie.Duplication AndAlso txt_Code.BoxText.ToLower() = _RowMesure_Source.FieldCode.ToLower() Then
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1527", "Le code doit être différent de celui de la mesure dupliquée.")
                    Else
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1276", "Il existe déjà une mesure avec ce code.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1599", "Merci de choisir un code différent.")
                    End If
                    MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                    Return False
                End If

            ElseIf String.IsNullOrEmpty(txt_LongName.BoxText) Then
                ' Outside creation and duplication, an empty long name is a request to delete the
                ' measure. The later field checks are then skipped, but the row is still written
                ' below, with its empty long name.
                p_FlagDecocher = True
                p_Titre = g_Local.GetText(Asy.IdRes, "_#1252", "Suppression d'une mesure")

                'Si la mesure est utilisée comme opérande dans une mesure calculée, on refuse sa suppression
                p_Expression_SupprMesure = _App_cube.Mesure_Chercher_Operande(_RowMesure.FieldName)
                If Not p_Expression_SupprMesure Is Nothing Then
                    p_Contenu = g_Local.GetText(Asy.IdRes, "_#1255", "Cette mesure est utilisée comme opérande de la mesure calculée '%1'.", p_Expression_SupprMesure) & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1254", "Elle ne peut pas être supprimée.")
                    MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                    If String.IsNullOrEmpty(_NomColonne_Efface) Then
                        txt_LongName.BoxText = _NomColonne_Origine
                    Else
                        txt_LongName.BoxText = _NomColonne_Efface
                    End If
                    Return False
                End If

                p_Contenu = g_Local.GetText(Asy.IdRes, "_#1278", "Cette mesure va être supprimée.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
                ' Answering No restores the long name in the same way and keeps the dialog open.
                If MsgBox(p_Contenu, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, p_Titre) = MsgBoxResult.No Then
                    If String.IsNullOrEmpty(_NomColonne_Efface) Then
                        txt_LongName.BoxText = _NomColonne_Origine
                    Else
                        txt_LongName.BoxText = _NomColonne_Efface
                    End If
                    Return False
                End If
            Else
                p_Titre = g_Local.GetText(Asy.IdRes, "_#1279", "Sauvegarde d'une mesure")
            End If

            ' ---------------------------------------------------------------
            ' Contrôle des champs et autres options avant le rajout d'une calculée
            ' ---------------------------------------------------------------
            If Not p_FlagDecocher Then

                If String.IsNullOrEmpty(txt_LongName.BoxText) Then
                    txt_LongName.Focus()
                    p_Contenu = g_Local.GetText(Asy.IdRes, "_#1280", "Le nom de la mesure doit être renseigné.")
                    MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                    Return False
                End If

                ' An empty short name silently defaults to the long name.
                If String.IsNullOrEmpty(txt_ShortName.BoxText) Then
                    txt_ShortName.BoxText = txt_LongName.BoxText
                End If

                ' The lower-cased field name of the edited row is passed along with each name to
                ' the duplicate-name checks.
                p_FieldName = _RowMesure.FieldName.ToLower
                If Not _App_cube.Controle_Doublon_LongName(txt_LongName.BoxText, p_FieldName) Then

                    ' When duplicating, a name clash is forgiven only if the row's field name
                    ' equals the source's and "delete source" is ticked. The same situation
                    ' without the tick gets its own message, and any other clash is refused.
                    If _ModeSaisie = eModeSaisie.Duplication AndAlso p_FieldName = _RowMesure_Source.FieldName.ToLower Then
                        If Not chk_Suprimer_Source.Checked Then
                            p_Contenu = g_Local.GetText(Asy.IdRes, "_#1528", "Le nom de la colonne doit être différent de celui de la mesure dupliquée.")
                            MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                            txt_LongName.Focus()
                            Return False
                        End If
                    Else
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1281", "Il existe déjà une mesure portant ce nom.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1595", "Merci de choisir un nom différent.")
                        MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                        txt_LongName.Focus()
                        Return False
                    End If
                End If
                ' The same rule is applied to the short name, with its own messages.
                If Not _App_cube.Controle_Doublon_ShortName(txt_ShortName.BoxText, p_FieldName) Then

                    If _ModeSaisie = eModeSaisie.Duplication AndAlso p_FieldName = _RowMesure_Source.FieldName.ToLower Then
                        If Not chk_Suprimer_Source.Checked Then
                            p_Contenu = g_Local.GetText(Asy.IdRes, "_#1529", "Le nom court doit être différent de celui de la mesure dupliquée.")
                            MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                            txt_ShortName.Focus()
                            Return False
                        End If
                    Else
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1282", "Il existe déjà une mesure portant ce nom court.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1596", "Merci de choisir un nom court différent.")
                        MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                        txt_ShortName.Focus()
                        Return False
                    End If
                End If

                ' An expression is required for every non-external measure and for external
                ' measures built from other external measures. Only Excel-origin external measures
                ' may leave it blank.
                If (_flag_Mesure_Externe AndAlso rad_Nature2.Checked) OrElse Not _flag_Mesure_Externe Then
                    If String.IsNullOrWhiteSpace(txt_Expression.Text) Then
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1283", "L'expression doit être renseignée.")
                        MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                        Return False
                    End If
                End If

                If Not _flag_Mesure_Externe Then

                    If rad_Nature2.Checked Then

                        ' A generic measure without "mesure_cube" only draws a warning that the
                        ' user may accept. A typed measure that contains it is refused outright.
                        ' Both tests are case-sensitive substring tests.
                        If Not txt_Expression.Text.Contains("mesure_cube") Then
                            p_Contenu = g_Local.GetText(Asy.IdRes, "_#1284", "En règle générale, une mesure générique contient la variable [mesure_cube] dans son expression.")
                            p_Contenu = p_Contenu & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1285", "Souhaitez-vous malgré cela valider cette mesure ?")
                            If MsgBox(p_Contenu, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, p_Titre) = MsgBoxResult.No Then
                                Return False
                            End If
                        End If

                    ElseIf txt_Expression.Text.Contains("mesure_cube") Then
                        p_Contenu = g_Local.GetText(Asy.IdRes, "_#1286", "Une mesure liée à un cube ne doit pas contenir la variable [mesure_cube] dans son expression.")
                        MsgBox(p_Contenu, MsgBoxStyle.Critical, p_Titre)
                        Return False
                    End If

                End If
            End If

            ' ---------------------------------------------------------------
            ' Sauvegarde
            ' ---------------------------------------------------------------
            p_Row = _RowMesure
            ' The code, and the generic flag of non-external rows, are written only in creation
            ' and duplication. SetFieldName_Mesure_Agregee runs after both have been written.
            If _ModeSaisie = eModeSaisie.Creation OrElse _ModeSaisie = eModeSaisie.Duplication Then
                p_Row.FieldCode = txt_Code.BoxText
                If Not p_Row.External Then p_Row.Generic = rad_Nature2.Checked
                p_Row.SetFieldName_Mesure_Agregee()
            End If

            p_Row.LongName = txt_LongName.BoxText
            p_Row.ShortName = txt_ShortName.BoxText
            p_Row.GroupName = _GroupName
            ' The path is rebuilt from _GroupName rather than copied from the text box, so the
            ' stored path and key stay consistent.
            p_Row.GroupPath = _App_cube.Get_Chemin_Groupe("", _GroupName)

            ' Excel-origin external measures store an empty expression, which is what
            ' Formulaire_Saisie_Charger reads back as Excel origin.
            If p_Row.External AndAlso rad_Nature1.Checked Then
                p_Row.Expression = String.Empty
            Else
                p_Row.Expression = txt_Expression.Text
            End If

            p_Row.Cube_Field = pan_ConfigMesure.chk_CubeEnabled.Checked

            ' External and typed measures keep their style settings. Generic measures fall into
            ' the Else branch, which writes fixed defaults.
            If p_Row.External OrElse rad_Nature1.Checked Then
                p_Row.id_Style = cbo_Style.SelectedValue
                p_Row.Confidentiel = chk_Confidentiel.Checked

                ' A disabled cube stores −1 digits and normal colouring. On reload, −1 makes the
                ' form offer the style's default digits again.
                If pan_ConfigMesure.chk_CubeEnabled.Checked Then
                    p_Row.Cube_DecimalDigits = pan_ConfigMesure.upd_Cube_DecimalDigits.Value
                    If pan_ConfigMesure.rad_ColorNormal.Checked Then
                        p_Row.Colorization = 1
                    ElseIf pan_ConfigMesure.rad_ColorInverted.Checked Then
                        p_Row.Colorization = -1
                    Else
                        p_Row.Colorization = 0
                    End If
                Else
                    p_Row.Cube_DecimalDigits = -1
                    p_Row.Colorization = 1
                End If

                ' External rows are never list fields, so their list settings are reset to 0
                ' digits, no sum and width 75.
                If p_Row.External Then
                    p_Row.List_Field = False
                    p_Row.List_DecimalDigits = 0
                    p_Row.List_SumVisible = False
                    p_Row.List_Width = 75
                Else
                    p_Row.List_Field = pan_ConfigMesure.chk_Listes.Checked
                    If pan_ConfigMesure.chk_Listes.Checked Then
                        p_Row.List_DecimalDigits = pan_ConfigMesure.upd_List_DecimalDigits.Value
                        p_Row.List_SumVisible = pan_ConfigMesure.chk_List_SumVisible.Checked
                        ' Val reads the leading number of the text, so "120" gives 120, "120px"
                        ' gives 120 and an empty box gives 0.
                        p_Row.List_Width = Val(pan_ConfigMesure.txt_List_Width.BoxText)
                    Else
                        p_Row.List_DecimalDigits = 0
                        p_Row.List_SumVisible = False
                        p_Row.List_Width = 75
                    End If
                End If

            Else
                p_Row.Confidentiel = False
                p_Row.id_Style = eCubeStyleMesure.MONTANT
                p_Row.Cube_DecimalDigits = -1
                p_Row.Colorization = 1
                p_Row.List_Field = False
                p_Row.List_DecimalDigits = 0
                p_Row.List_SumVisible = False
                p_Row.List_Width = 75
            End If

            p_Row = Nothing
            ' Setting this flag tells OnClosing that the row was written, so the dialog can return
            ' OK.
            _SaisieEnregistree = True
            Return True
        End If
    End Function

    Private Sub Action_Supprimer_Colonne()
        ' The erased name is remembered so that a refused or cancelled deletion can put it back.
        _NomColonne_Efface = txt_LongName.BoxText
        txt_LongName.BoxText = ""
    End Sub

    Private Sub Action_Ouvrir_Fenetre_Groupe()
        Dim p_IHM As New frmCubeMajAvanceGroupe
        ' External measures always open the picker in non-generic mode. The others follow the
        ' generic radio.
        If _flag_Mesure_Externe Then
            p_IHM.flag_Picker_Generique = False
        Else
            p_IHM.flag_Picker_Generique = rad_Nature2.Checked
        End If
        p_IHM.Picker_GroupName = _GroupName
        p_IHM.Formulaire_Configurer(_oBag, _App_cube, True, _flag_Picker_Groupe_Verrouille)
        ' The group changes only when the picker returns OK with a non-empty name. The picker is
        ' disposed in every case.
        If p_IHM.ShowDialog() = DialogResult.OK Then
            If Not String.IsNullOrEmpty(p_IHM.Picker_GroupName) Then
                _GroupName = p_IHM.Picker_GroupName
                txt_GroupName.BoxText = _App_cube.Get_Chemin_Groupe("", _GroupName)
            End If
        End If
        p_IHM.Dispose()
    End Sub

    Private Sub Action_Tester_Syntaxe(ByVal p_DemandeRequete As eDemandeRequeteSQL)
        Dim p_TitreMessage As String = g_Local.GetText(Asy.IdRes, "_#0867", "Test de syntaxe SQL.")
        Dim p_MessageErreur As String = ""
        Dim p_MessageInformation As String = ""
        Dim p_RequeteSQL As String = ""
        ' This separator is 70 dashes followed by a line break, placed between the two parts of
        ' the preview message.
        Dim p_SautLigne As String = StrDup(70, "-") & vbCrLf

        ' ----------------------------------------------------------
        ' Mise au point de la syntaxe SQL (via un clone)
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        With _App_cube
            ' Gives the shared cube object a fresh document, empty lists, a default measure and
            ' date criteria without the time axis, then sets the typed expression as the
            ' expression to test.
            .Doc = New claCubeDoc(_TypeCube)
            .ListeCat = New List(Of String)
            .ListeMesuresConfidentielles = New List(Of String)
            .dt_MesureSelectFull = New dsCubeConfig.dtCubeMesureSelectDataTable
            .NomMesureDefaut = _App_cube.Info.Def_Measure_FieldName
            .Criteres_Date = New claStrCriteresDate
            .Criteres_Date.NomChamp_AxeTemporel = _App_cube.Info.Def_Time_FieldName
            .Criteres_Date.Charger_AxeTemporel = False
            .Exercice_Mois = 0
            _App_cube.Set_Date_Reference(_App_cube.Doc, g_AppLayer.UserBaseSettings.Date_jour_base)
            .dt_MesureSelectFull.SetDefaultMeasure(_RowMesure.FieldName)
            .ExpressionTestMesure = txt_Expression.Text
            Try
                ' Fill_Cube is always called with ExtracteurCubeCount. The requested mode only
                ' decides what the user sees afterwards. The cursor is restored on both success
                ' and failure.
                .Fill_Cube(Nothing, eDemandeRequeteSQL.ExtracteurCubeCount)
                Windows.Forms.Cursor.Current = Cursors.Default
                If p_DemandeRequete = eDemandeRequeteSQL.ExtracteurCubeCount Then

                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, p_TitreMessage)
                End If
            Catch ex As Exception
                Windows.Forms.Cursor.Current = Cursors.Default
                ' In test mode, a failure shows the error message and puts the last generated
                ' request on the clipboard for inspection. In preview mode, a failure shows
                ' nothing here and the preview below still follows.
                If p_DemandeRequete = eDemandeRequeteSQL.ExtracteurCubeCount Then
                    p_MessageErreur = ex.Message
                    My.Computer.Clipboard.Clear()
                    My.Computer.Clipboard.SetText(.LastExtractorRequest)
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & p_MessageErreur, MsgBoxStyle.Critical, p_TitreMessage)
                End If
            End Try

            ' ----------------------------------------------------------
            ' Requete SQL interprétée
            If p_DemandeRequete = eDemandeRequeteSQL.ExtracteurMesureCountDisctinct Then

                ' The preview shows the expression with its keywords replaced, then the full last
                ' request. That request is also copied to the clipboard.
                p_RequeteSQL = .LastExtractorRequest

                p_MessageInformation = g_Local.GetText(Asy.IdRes, "_#1287", "SQL Interprété") & " :" & vbCrLf
                p_MessageInformation &= .Debug_Remplacer_MotsCles_SQL(txt_Expression.Text)
                p_MessageInformation &= vbCrLf & p_SautLigne
                p_MessageInformation &= g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL") & " :" & vbCrLf
                p_MessageInformation &= p_RequeteSQL

                My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(.LastExtractorRequest)
                MsgBox(p_MessageInformation, MsgBoxStyle.Information, p_TitreMessage)
            End If
        End With
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Inserts at the caret and ignores any selection length, so selected text is kept after the
    ''' insertion. A word gets a trailing space, while text ending in a line break is inserted as it
    ''' is.
    ''' </summary>
    Private Sub Action_Inserer_Texte(ByRef p_TextBox As TextBox, ByVal p_Texte As String)
        Dim p_TexteAInserer As String
        Dim p_TexteDebut As String
        Dim p_TexteFin As String
        Dim p_TexteComplet As String

        ' ------------------------------------------------------------------
        ' Les règles : quand on insère un mot, un espace est rajouté si nécessaire.
        ' Mais quand on insère une ligne, celle-ci doit se caractériser par se finir par "\r\n"

        If p_Texte.EndsWith(vbCrLf) Then
            p_TexteAInserer = p_Texte
        Else
            p_TexteAInserer = p_Texte & " "
        End If

        ' ------------------------------------------------------------------
        ' Insertion dans un champ multisélectionable

        p_TexteDebut = p_TextBox.Text.Substring(0, p_TextBox.SelectionStart)
        p_TexteFin = p_TextBox.Text.Substring(p_TextBox.SelectionStart)

        With p_TextBox
            p_TexteComplet = p_TexteDebut & p_TexteAInserer & p_TexteFin
            .Text = p_TexteComplet
            ' For example, text "a+b" with the caret at 2 and "x" inserted gives "a+x b", with the
            ' caret at 2 + 2 = 4, just after the added space.
            .SelectionStart = (p_TexteDebut.Length + p_TexteAInserer.Length)
            .SelectionLength = 0
            .ScrollToCaret()
            .Focus()
        End With

    End Sub

    Private Sub txt_LongName_RightButton2Click() Handles txt_LongName.RightButton2Click
        ' Clearing the long name through the right button is how the user asks to delete the
        ' measure. The current name is kept so it can be restored.
        Action_Supprimer_Colonne()
    End Sub

    Private Sub txt_ShortName_RightButton2Click() Handles txt_ShortName.RightButton2Click
        txt_ShortName.BoxText = ""
    End Sub

    Private Sub txt_ShortName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ShortName.Enter
        ' Entering an empty short-name box pre-fills it with the long name.
        If String.IsNullOrEmpty(txt_ShortName.BoxText) Then
            txt_ShortName.BoxText = txt_LongName.BoxText
        End If
    End Sub

    Private Sub txt_GroupName_RightButtonClick(sender As Object, e As EventArgs) Handles txt_GroupName.RightButtonClick
        Action_Ouvrir_Fenetre_Groupe()
    End Sub

    ''' <summary>
    ''' Both radios raise CheckedChanged on every switch. Formulaire_Changer_Nature copes with the
    ''' repeated call by comparing against _flag_Nature_Actuelle_Generique.
    ''' </summary>
    Private Sub rad_Nature_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Nature1.CheckedChanged, rad_Nature2.CheckedChanged
        If _FormulaireCharge Then
            Formulaire_Changer_Nature()
        End If
    End Sub

    Private Sub chk_Externe_CheckedChanged(sender As Object, e As EventArgs)
        If Not _FormulaireCharge Then Exit Sub
        Formulaire_Agencer()
    End Sub

    ''' <summary>
    ''' A style change overwrites both the cube and list decimal digits with the style's defaults,
    ''' then re-runs the layout.
    ''' </summary>
    Private Sub cbo_Style_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Style.SelectedIndexChanged
        If Not _FormulaireCharge Then Exit Sub
        Formulaire_Changer_Style_Cube()
        Formulaire_Changer_Style_List()
        Formulaire_Agencer()
    End Sub

    Private Sub lis_mesures_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lis_Mesures.MouseDown
        If Not lis_Mesures.SelectedItem Is Nothing Then
            _DragObjectName = "lis_mesures"
            ' A drag starts only on a single left click with an item selected.
            If (e.Button = MouseButtons.Left And e.Clicks = 1) Then lis_Mesures.DoDragDrop(lis_Mesures.SelectedItem, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub lis_colonnes_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lis_Colonnes.MouseDown
        If Not lis_Colonnes.SelectedItem Is Nothing Then
            _DragObjectName = "lis_colonnes"
            ' Column names are dragged with the main-table alias added by
            ' Ajouter_Alias_Table_Principale, so they go into the expression already qualified.
            If (e.Button = MouseButtons.Left And e.Clicks = 1) Then lis_Colonnes.DoDragDrop(claAppCubeAbstract.Ajouter_Alias_Table_Principale(lis_Colonnes.SelectedItem), DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub txt_Expression_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Expression.DragDrop
        ' The dropped text is inserted at the caret, following the spacing rules of
        ' Action_Inserer_Texte.
        Action_Inserer_Texte(txt_Expression, e.Data.GetData(DataFormats.Text).ToString())
    End Sub

    Private Sub txt_Expression_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Expression.DragEnter

        ' Only text drops are accepted, and always as a copy.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Only this button sets the flag that makes OnClosing validate and save.
        _Btn_OK_clic = True
        Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' This close leaves the OK flag unset, so OnClosing gives Abort.
        _Btn_Escape_clic = True
        Close()
    End Sub

    Private Sub btn_TesterSyntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterSyntaxe.Click
        Action_Tester_Syntaxe(eDemandeRequeteSQL.ExtracteurCubeCount)
    End Sub

    Private Sub btn_AfficherRequete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_AfficherRequete.Click
        ' Runs the same generation as the syntax test, but in preview mode.
        Action_Tester_Syntaxe(eDemandeRequeteSQL.ExtracteurMesureCountDisctinct)
    End Sub

    Private Sub btn_Aide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Aide.Click
        Ouvrir_Doc("SQL_Help_{0}.txt")
    End Sub

    Private Sub Ouvrir_Doc(ByVal p_Fichier As String)
        Dim p_FullFichier As String
        Dim p_Lang As String

        p_Lang = g_Local.Language
        ' "{0}" in the file name is replaced by the UI language, so "en" looks for SQL_Help_en.txt
        ' in the startup folder. If that file is missing, the French file is tried instead.
        p_FullFichier = Application.StartupPath & "\" & String.Format(p_Fichier, p_Lang)

        If My.Computer.FileSystem.FileExists(p_FullFichier) = False Then
            p_Lang = "fr"
            p_FullFichier = Application.StartupPath & "\" & String.Format(p_Fichier, p_Lang)
        End If

        ' If neither file exists, nothing happens. Errors from opening the file with its
        ' associated program are ignored.
        If My.Computer.FileSystem.FileExists(p_FullFichier) Then
            Try
                Process.Start(p_FullFichier)
            Catch
            End Try
        End If
    End Sub
End Class
