' Runs a dialog that creates or edits one sales stage of an opportunity, held in the first row of
' ds_DetailOpportEtape. The caller sets _Id_Opport, _Lib_Scenario_vente and _Row_ListeOpportEtape,
' then calls Formulaire_Configurer. That call labels the fields, shows the optional panels allowed
' by the server preferences, binds the controls and loads or initializes the row. While the form
' is loaded, weighted and per-unit figures are recomputed by Opport_etape_Calculer_Proba each time
' the probability slider moves or an amount, margin or indicator field is validated;
' _FormulaireCharge blocks this during programmatic filling. OnClosing reads the button flags to
' either reject the changes or save them, then sets DialogResult; a failed save cancels the close.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls

Public Class frmDialogOpportEtape

    ''' <summary>
    ''' Opportunity id, which must be set before Formulaire_Configurer; it is used to create the new
    ''' row and to fetch the latest existing stage whose figures are copied.
    ''' </summary>
    Public _Id_Opport As Integer = 0
    Public _Lib_Scenario_vente As String = ""
    ''' <summary>
    ''' List row of the stage being edited. In non-creation mode its id_opport_etape selects the row
    ''' to load and its lib_etape_vente supplies the stage label, so it must not be Nothing there;
    ''' in creation mode it is passed to New_Detail_opport_etape.
    ''' </summary>
    Public _Row_ListeOpportEtape As dsOpportEtape1.crmd_opport_etapeRow


    Dim _oBag As claBag

    ''' <summary>
    ''' Bound data source for the date, amount, margin, price and memo controls. The two row fields
    ''' below point at the first row of its crmd_opport_etape and complement tables once a load
    ''' succeeds.
    ''' </summary>
    Dim ds_DetailOpportEtape As dsOpportEtape0
    Dim row_DetailOpportEtape As dsOpportEtape0.crmd_opport_etapeRow
    Dim row_ComplementOpportEtape As dsOpportEtape0.complementRow

    Private _App_OpportEtape As claAppOpportEtape

    ''' <summary>
    ''' The visibility flags are set by Formulaire_Agencer from server preference labels. They also
    ''' decide which figures are computed in Opport_etape_Calculer_Proba and which stored values are
    ''' zeroed on load.
    ''' </summary>
    Private _Prix_Mille_visible As Boolean = False
    Private _Marge_visible As Boolean = False
    Private _Indicateur_Marge_visible As Boolean = False
    Private _Indicateur_visible As Boolean = False
    Private _Indicateur_Calcule_visible As Boolean = False
    ''' <summary>
    ''' Ratio between the integer indicator stored in the row and the value shown. With tonnes it is
    ''' 1000, so 2.5 displayed is stored as 2500.
    ''' </summary>
    Private _Multiplicateur_Indicateur As Integer = 1
    ''' <summary>
    ''' While False, the Validated and ValueChanged handlers skip recalculation. It is cleared
    ''' around loads, saves and rollbacks so that programmatic changes do not trigger
    ''' Opport_etape_Calculer_Proba midway.
    ''' </summary>
    Dim _FormulaireCharge As Boolean = False

    ''' <summary>
    ''' Stays None until a load succeeds, then becomes Creation or Modif; every non-creation mode
    ''' passed to Formulaire_Configurer ends up as Modif.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' Set only by a successful create or update; OnClosing maps it to DialogResult.OK, and to
    ''' Abort otherwise.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' Set just before Close by the OK button (first flag) or by Escape or the cancel button
    ''' (second flag). OnClosing reads them to pick the abandon or save path.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Private _ToolTip As New ToolTip

    Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager


    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Escape is handled like the cancel button: it flags an abandon and closes, leaving the work
    ''' to OnClosing.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape, cancel, or the window close box during creation discards the entry with Abort. OK,
    ''' or the close box in modification, attempts a save; only the close box asks for confirmation,
    ''' because p_Confirmer is Not _Btn_OK_clic.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        If _Btn_Escape_clic Then
            ' Cas ou l'utilisateur appui sur la touche ECHAP
            Me.Opport_etape_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        ElseIf _Btn_OK_clic = False AndAlso _ModeSaisie = eModeSaisie.Creation Then
            ' Cas ou l'utilisateur ferme le dialogue par le bouton 'Close'
            Me.Opport_etape_Saisie_Abandonner()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            ' Cas ou l'utilisateur appui sur le bouton 'OK' ou ferme le dialogue par le bouton 'Close' alors que le formulaire n'est pas en creation
            ' (Le bouton Close donne une chance de valider cette saisie).
            If Me.Opport_etape_Saisie_Enregistrer(Not _Btn_OK_clic) Then
                ' A save that returns True without writing (the user answered No, or nothing
                ' changed in modification) leaves _SaisieEnregistree False, so the result is Abort
                ' rather than OK.
                Me.DialogResult = CType(IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Abort), DialogResult)
            Else
                ' The OK flag is cleared so that a later close-box attempt asks for confirmation
                ' again. Cancelling the close keeps the dialog open for the user to correct the
                ' entry.
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        End If
    End Sub

#Region " Opport_etape_Formulaire "

    ''' <summary>
    ''' Runs from the constructor, so the dataset exists before Formulaire_Configurer binds controls
    ''' to it.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        _ModeSaisie = eModeSaisie.None

        ds_DetailOpportEtape = New dsOpportEtape0
        ds_DetailOpportEtape.crmd_opport_etape.IdentifyColumns()

    End Sub

    ''' <summary>
    ''' Call order matters: _oBag must be set before Formulaire_Localiser reads _oBag.Local.
    ''' Formulaire_Agencer and Formulaire_Set_Lib_Unite must run before the load, which relies on
    ''' the visibility flags and on _Multiplicateur_Indicateur. Binding happens before the row is
    ''' loaded so controls show it. Returns False when loading failed after a message was shown.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Mode As eModeSaisie) As Boolean

        _oBag = p_oBag
        _SaisieEnregistree = False

        _App_OpportEtape = New claAppOpportEtape(_oBag)

        Me.Formulaire_Localiser()
        Me.Formulaire_Charger_ComboBox()

        Me.Formulaire_Agencer()
        Me.Formulaire_Set_Lib_Unite()

        Me.Formulaire_Plug_Champs()

        If p_Mode = eModeSaisie.Creation Then
            Formulaire_Configurer = Me.Opport_etape_Saisie_Initialiser()
        Else
            Formulaire_Configurer = Me.Opport_etape_Saisie_Charger()
        End If

    End Function

    ''' <summary>
    ''' Each optional panel appears only when its server label is non-empty, and that label becomes
    ''' the field caption; the amount panel is always shown. The indicator-margin panel needs the
    ''' margin, indicator and indicator-margin labels all to be non-empty.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        _Prix_Mille_visible = False
        If g_AppLayer.Pref_Serveur.Opport_Prix_Mille_Lib.Length > 0 Then
            _Prix_Mille_visible = True
            txt_Prix_Mille.LabelText = g_AppLayer.Pref_Serveur.Opport_Prix_Mille_Lib
        End If

        _Indicateur_visible = False
        If g_AppLayer.Pref_Serveur.Opport_Indic_Lib.Length > 0 Then
            _Indicateur_visible = True
            txt_Indicateur.LabelText = g_AppLayer.Pref_Serveur.Opport_Indic_Lib
            ' The weighted-field caption comes from a resource template whose %1 is replaced by
            ' the indicator label.
            txt_Indicateur_Pondere.LabelText = g_Local.GetText(Asy.IdRes, "_#1361", "%1 pondéré", New String() {g_AppLayer.Pref_Serveur.Opport_Indic_Lib})
        End If

        _Indicateur_Calcule_visible = False
        If g_AppLayer.Pref_Serveur.Opport_Indic_Calcule_Lib.Length > 0 Then
            _Indicateur_Calcule_visible = True
            txt_Indicateur_Calcule.LabelText = g_AppLayer.Pref_Serveur.Opport_Indic_Calcule_Lib
        End If

        _Marge_visible = False
        _Indicateur_Marge_visible = False
        If g_AppLayer.Pref_Serveur.Opport_Marge_Lib.Length > 0 Then
            _Marge_visible = True
            txt_Marge.LabelText = g_AppLayer.Pref_Serveur.Opport_Marge_Lib
            txt_Marge_Pondere.LabelText = g_Local.GetText(Asy.IdRes, "_#1361", "%1 pondéré", New String() {g_AppLayer.Pref_Serveur.Opport_Marge_Lib})

            If g_AppLayer.Pref_Serveur.Opport_Indic_Lib.Length > 0 AndAlso g_AppLayer.Pref_Serveur.Opport_Indic_Marge_Lib.Length > 0 Then
                _Indicateur_Marge_visible = True
                txt_Indicateur_Marge.LabelText = g_AppLayer.Pref_Serveur.Opport_Indic_Marge_Lib
            End If

        End If

        pan_prix_mille.Visible = _Prix_Mille_visible
        pan_montant.Visible = True
        pan_marge.Visible = _Marge_visible
        pan_indicateur.Visible = _Indicateur_visible
        pan_indic_calcule.Visible = _Indicateur_Calcule_visible
        pan_indic_marge.Visible = _Indicateur_Marge_visible

    End Sub


    ''' <summary>
    ''' Money fields show the currency symbol. The indicator unit preference chooses the unit
    ''' symbol, the number of decimals and the storage multiplier; an unknown unit gives an integer
    ''' field with no unit.
    ''' </summary>
    Private Sub Formulaire_Set_Lib_Unite()

        txt_Prix_Mille.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise

        txt_Montant.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
        txt_Montant_Pondere.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise

        txt_Marge.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
        txt_Marge_Pondere.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise

        _Multiplicateur_Indicateur = 1
        Dim Symb_Unite As String
        Dim Decimal_Digits As Integer
        Select Case g_AppLayer.Pref_Serveur.Opport_Indic_Unite
            Case eCubeStyleMesure.Masse
                Symb_Unite = "KG"
                Decimal_Digits = 3
            Case eCubeStyleMesure.MasseTonne
                Symb_Unite = "T"
                Decimal_Digits = 3
                ' Only tonnes scale the value: 2.5 T shown is stored as 2500 in the integer
                ' indicator column.
                _Multiplicateur_Indicateur = 1000
            Case eCubeStyleMesure.Mesure 'Surface
                Symb_Unite = "m2"
                Decimal_Digits = 3
            Case eCubeStyleMesure.HeureDecimal
                Symb_Unite = "H"
                Decimal_Digits = 2
            Case eCubeStyleMesure.Jour
                Symb_Unite = "J"
                Decimal_Digits = 2
            Case Else
                Symb_Unite = ""
                Decimal_Digits = 0
        End Select

        If Decimal_Digits = 0 Then
            txt_Indicateur.BoxDataType = eTextBoxDataType.[Integer]
            txt_Indicateur_Pondere.BoxDataType = eTextBoxDataType.[Integer]
        Else
            txt_Indicateur.BoxDataType = eTextBoxDataType.[Decimal]
            txt_Indicateur_Pondere.BoxDataType = eTextBoxDataType.[Decimal]
        End If

        txt_Indicateur.DecimalDigits = Decimal_Digits
        txt_Indicateur_Pondere.DecimalDigits = Decimal_Digits

        txt_Indicateur.RightUnit = Symb_Unite
        txt_Indicateur_Pondere.RightUnit = Symb_Unite

        ' Per-unit figures are shown as currency per unit, e.g. Symb_Devise & "/T" for tonnes, or
        ' the currency alone when there is no unit.
        If Symb_Unite.Length = 0 Then
            txt_Indicateur_Calcule.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise
        Else
            txt_Indicateur_Calcule.RightUnit = g_AppLayer.Pref_Serveur.Symb_Devise & "/" & Symb_Unite
        End If
        txt_Indicateur_Marge.RightUnit = txt_Indicateur_Calcule.RightUnit

    End Sub

    Private Sub Formulaire_Localiser()

        txt_Scenario_vente.LabelText = g_Local.GetText(Asy.IdRes, "_#0223", "Scénario de vente")
        txt_etape_vente.LabelText = g_Local.GetText(Asy.IdRes, "_#0128", "Etape de vente")

        dat_date_deb_etape.LabelText = g_Local.GetText(Asy.IdRes, "_#0446", "Date de début de l'étape")
        dat_Date_echean_etape.LabelText = g_Local.GetText(Asy.IdRes, "_#0447", "Date d'échéance de l'étape")
        txt_Montant.LabelText = g_Local.GetText(Asy.IdRes, "_#0165", "Montant")
        txt_Montant_Pondere.LabelText = g_Local.GetText(Asy.IdRes, "_#0448", "Montant pondéré")
        dat_date_sign_prevue.LabelText = g_Local.GetText(Asy.IdRes, "_#0449", "Date de signature prévue")

        txt_Memo_etape.LabelText = g_Local.GetText(Asy.IdRes, "_#0158", "Commentaire")
        lbl_Titre_Proba.Text = g_Local.GetText(Asy.IdRes, "_#0450", "Estimation de réussite")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        ' Gestion du Notepad - Proprietes visuelles (layout - couleurs - fontes - etc.)
        claWinMemo.Localiser_NotePad(txt_Memo_etape, _oBag.Local)


    End Sub

    ''' <summary>
    ''' Only these columns are bound. The indicator, probability and weighted fields are set by
    ''' code, and the indicator and probability are written back to the row by
    ''' Opport_etape_Calculer_Proba and Opport_etape_Saisie_Enregistrer.
    ''' </summary>
    Private Sub Formulaire_Plug_Champs()

        dat_date_deb_etape.BindData(ds_DetailOpportEtape, "crmd_opport_etape.date_deb_etape")
        dat_Date_echean_etape.BindData(ds_DetailOpportEtape, "crmd_opport_etape.date_echean_etape")
        dat_date_sign_prevue.BindData(ds_DetailOpportEtape, "crmd_opport_etape.date_sign_prevue")

        txt_Montant.BindData(ds_DetailOpportEtape, "crmd_opport_etape.montant")

        txt_Marge.BindData(ds_DetailOpportEtape, "crmd_opport_etape.marge")
        txt_Prix_Mille.BindData(ds_DetailOpportEtape, "crmd_opport_etape.prix_mille")

        txt_Memo_etape.BindData(ds_DetailOpportEtape, "crmd_opport_etape.memo_etape")

    End Sub

    Private Sub Formulaire_Charger_ComboBox()

        '---Ne sert plus ---'

    End Sub

#End Region

#Region " Opport_etape_Saisie "

    ''' <summary>
    ''' Creation path: New_Detail_opport_etape fills the dataset with a new stage row and a
    ''' complement row, both read as Rows(0). Probability, amounts, indicator and signature date are
    ''' then copied from the opportunity's latest stage, when one exists, so the new stage starts
    ''' from the previous figures. Returns False after showing the error if that fetch fails.
    ''' </summary>
    Private Function Opport_etape_Saisie_Initialiser() As Boolean

        Dim ds_MaxOpportEtape As New dsOpportEtape0

        _FormulaireCharge = False

        ' Cas 1 : Creation

        ' Fill Objet Complet
        _App_OpportEtape.New_Detail_opport_etape(ds_DetailOpportEtape, _Id_Opport, _Row_ListeOpportEtape)
        row_DetailOpportEtape = CType(ds_DetailOpportEtape.crmd_opport_etape.Rows(0), dsOpportEtape0.crmd_opport_etapeRow)
        row_ComplementOpportEtape = CType(ds_DetailOpportEtape.complement.Rows(0), dsOpportEtape0.complementRow)

        With row_DetailOpportEtape

            ' Fill Objet Opportunité Max
            If _App_OpportEtape.Fill_Detail_Etape_Max(ds_MaxOpportEtape, _Id_Opport) = False Then
                MsgBox(_App_OpportEtape.ErrorMsg, MsgBoxStyle.Critical, "")
                Return False
            Else

                If ds_MaxOpportEtape.crmd_opport_etape.Rows.Count > 0 Then

                    With CType(ds_MaxOpportEtape.crmd_opport_etape.Rows(0), dsOpportEtape0.crmd_opport_etapeRow)

                        row_DetailOpportEtape.probabilite = .probabilite
                        row_DetailOpportEtape.montant = .montant
                        row_DetailOpportEtape.marge = .marge
                        row_DetailOpportEtape.prix_mille = .prix_mille
                        row_DetailOpportEtape.indicateur = .indicateur

                        If .Isdate_sign_prevueNull Then
                            row_DetailOpportEtape.Setdate_sign_prevueNull()
                        Else
                            row_DetailOpportEtape.date_sign_prevue = .date_sign_prevue
                        End If

                    End With

                End If

            End If

        End With

        txt_Scenario_vente.BoxText = _Lib_Scenario_vente

        txt_etape_vente.BoxText = row_ComplementOpportEtape.lib_etape_vente

        ' The slider is set before _FormulaireCharge becomes True, so its ValueChanged handler
        ' does not recalculate here; the explicit call below does it once.
        Me.trk_Probabilite.Value = CInt(row_DetailOpportEtape.probabilite)

        ' The stored indicator is scaled for display, e.g. 2500 with tonnes shows 2.5.
        Dim v_Indicateur As Decimal = CDec(row_DetailOpportEtape.indicateur) / _Multiplicateur_Indicateur
        Me.txt_Indicateur.SetValue(v_Indicateur)
        Me.Opport_etape_Calculer_Proba()

        ' ModeSaisie doit etre positionner avant _FormulaireCharge = True
        _ModeSaisie = eModeSaisie.Creation
        _FormulaireCharge = True

        ' Positions the binding on the single row so the bound controls display it.
        Me.BindingContext(ds_DetailOpportEtape.crmd_opport_etape).Position = 0

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0207", "Nouvelle étape de vente")

        Me.ActiveControl = dat_date_deb_etape

        Return True

    End Function

    ''' <summary>
    ''' Edit path: reloads the stage by the id of the list row and treats an empty result as an
    ''' internal error. When the stored row has no start date, it is filled like a new stage from
    ''' the latest stage's figures. Returns False on any fetch failure, after a message.
    ''' </summary>
    Private Function Opport_etape_Saisie_Charger() As Boolean

        Dim oDetailOpportEtape As dsOpportEtape0

        _FormulaireCharge = False

        ' Cas 2 : Consultation
        ' ou Cas 3 : Modification
        ' ou Cas 4 : Suppression


        ' Appel Bridge
        If _App_OpportEtape.Fill_Detail_opport_etape(ds_DetailOpportEtape, _Row_ListeOpportEtape.id_opport_etape) = False Then
            MsgBox(_App_OpportEtape.ErrorMsg, MsgBoxStyle.Critical, "")
            Return False
        ElseIf ds_DetailOpportEtape.crmd_opport_etape.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Opport Etape' Not Found", MsgBoxStyle.Critical)
            If Me.Visible Then Me.Hide()
            Return False
        End If


        row_DetailOpportEtape = CType(ds_DetailOpportEtape.crmd_opport_etape.Rows(0), dsOpportEtape0.crmd_opport_etapeRow)
        row_ComplementOpportEtape = CType(ds_DetailOpportEtape.complement.Rows(0), dsOpportEtape0.complementRow)

        ' Values of hidden fields are zeroed before AcceptChanges below, so these adjustments are
        ' not reported as user changes.
        If _Prix_Mille_visible = False Then
            row_DetailOpportEtape.prix_mille = 0
        End If
        If _Indicateur_visible = False Then
            row_DetailOpportEtape.indicateur = 0
            row_DetailOpportEtape.indicateur_pondere = 0
        End If
        If _Marge_visible = False Then
            row_DetailOpportEtape.marge = 0
            row_DetailOpportEtape.marge_pondere = 0
        End If

        ' The stage label comes from the list row, not from the complement table that was just
        ' filled.
        row_ComplementOpportEtape.lib_etape_vente = _Row_ListeOpportEtape.lib_etape_vente
        txt_etape_vente.BoxText = row_ComplementOpportEtape.lib_etape_vente
        txt_Scenario_vente.BoxText = _Lib_Scenario_vente

        Me.trk_Probabilite.Value = CInt(row_DetailOpportEtape.probabilite)

        Dim v_Indicateur As Decimal = CDec(row_DetailOpportEtape.indicateur) / _Multiplicateur_Indicateur
        Me.txt_Indicateur.SetValue(v_Indicateur)

        Me.Opport_etape_Calculer_Proba()

        _ModeSaisie = eModeSaisie.Modif
        _FormulaireCharge = True

        'Finally...
        ds_DetailOpportEtape.AcceptChanges()

        Me.BindingContext(ds_DetailOpportEtape.crmd_opport_etape).Position = 0

        With row_DetailOpportEtape
            ' A stage without a start date gets today's date, an empty memo and the latest stage's
            ' figures. The controls are also assigned directly, with recalculation blocked until
            ' the flag is restored below.
            If .Isdate_deb_etapeNull Then
                _FormulaireCharge = False
                .date_deb_etape = Today
                .memo_etape = ""

                oDetailOpportEtape = New dsOpportEtape0
                ' Fill Objet Opportunité Max
                If _App_OpportEtape.Fill_Detail_Etape_Max(oDetailOpportEtape, _Id_Opport) = False Then
                    MsgBox(_App_OpportEtape.ErrorMsg, MsgBoxStyle.Critical, "")
                    Opport_etape_Saisie_Charger = False
                    Exit Function
                Else
                    If oDetailOpportEtape.crmd_opport_etape.Rows.Count > 0 Then

                        With CType(oDetailOpportEtape.crmd_opport_etape.Rows(0), dsOpportEtape0.crmd_opport_etapeRow)

                            row_DetailOpportEtape.probabilite = .probabilite
                            row_DetailOpportEtape.montant = .montant
                            row_DetailOpportEtape.marge = .marge
                            row_DetailOpportEtape.prix_mille = .prix_mille
                            row_DetailOpportEtape.indicateur = .indicateur

                            If .Isdate_sign_prevueNull Then
                                row_DetailOpportEtape.Setdate_sign_prevueNull()
                            Else
                                row_DetailOpportEtape.date_sign_prevue = .date_sign_prevue
                            End If

                        End With

                    Else
                        ' When there is no previous stage, the defaults are 100 percent
                        ' probability, zero figures and no signature date.
                        .probabilite = 100
                        .montant = 0
                        .marge = 0
                        .prix_mille = 0
                        .indicateur = 0

                        .Setdate_sign_prevueNull()

                    End If
                End If

                dat_date_deb_etape.BoxDate = .date_deb_etape
                txt_Memo_etape.BoxRtf = .memo_etape

                trk_Probabilite.Value = CInt(.probabilite)
                txt_Montant.BoxText = CStr(.montant)

                txt_Marge.BoxText = CStr(.marge)
                txt_Prix_Mille.BoxText = CStr(.prix_mille)

                Dim v_Indicateur2 As Decimal = CDec(.indicateur) / _Multiplicateur_Indicateur
                txt_Indicateur.SetValue(v_Indicateur2)
                Opport_etape_Calculer_Proba()

                If .Isdate_sign_prevueNull Then
                    dat_date_sign_prevue.SetNullDate()
                Else
                    dat_date_sign_prevue.BoxDate = .date_sign_prevue
                End If

                _FormulaireCharge = True
            End If
        End With

        ' The title shows the stage id, e.g. "Etape de vente #42".
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0128", "Etape de vente") & " #" & CStr(row_DetailOpportEtape.id_opport_etape)

        Return True

    End Function


    ''' <summary>
    ''' Each VS text box must pass the manager's checks first. When the margin panel is shown, the
    ''' margin may not exceed the amount: amount 1000 with margin 1200 is rejected with a message.
    ''' </summary>
    Private Function Opport_etape_Saisie_Valider() As Boolean

        If _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) = False Then
            Return False
        End If

        If _Marge_visible Then
            If row_DetailOpportEtape.marge > row_DetailOpportEtape.montant Then
                Dim v_Titre_Msg As String = g_Local.GetText(Asy.IdRes, "_#1987", "Validation d'une étape de vente")
                MsgBox(g_Local.GetText(Asy.IdRes, "_#1988", "Le champ '%1' ne peut pas être supérieur au champ '%2'.", New String() {txt_Marge.LabelText, txt_Montant.LabelText}), MsgBoxStyle.Critical, v_Titre_Msg)
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Controle de la saisie + lancement du processus d'archivage en base de données
    ''' </summary>
    ''' <returns>True->Saisie validée, False->Saisie non validée</returns>
    Private Function Opport_etape_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        ' Pushes any pending control edit into the row before HasChanges and validation look at
        ' it. The indicator is then written back from the text box, e.g. 2.5 T becomes 2500.
        Me.BindingContext(ds_DetailOpportEtape.crmd_opport_etape).EndCurrentEdit()

        row_DetailOpportEtape.indicateur = CInt(txt_Indicateur.GetDoubleValue * _Multiplicateur_Indicateur)

        ' Answering No rejects the changes and returns True, so the dialog still closes, with
        ' Abort. In modification, an unchanged dataset returns True without writing. False is
        ' returned only when validation or the server call fails, and OnClosing then keeps the
        ' dialog open.
        If _ModeSaisie = eModeSaisie.Creation Then

            ' Saisie d'une nouvelle opportunité
            If p_Confirmer Then
                Dim v_Titre_Msg As String = g_Local.GetText(Asy.IdRes, "_#0208", "Création d'une étape de vente")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0209", "Voulez-vous enregistrer la nouvelle étape de vente ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, v_Titre_Msg) = MsgBoxResult.No Then
                    ' Event Sur Bouton NO, abandonner et sortir de la sequence
                    Me.Opport_etape_Data_Annuler()
                    Return True
                End If
            End If

            If Me.Opport_etape_Saisie_Valider() = False Then
                ' Erreur de saisie
                Return False
            Else
                Return Me.Opport_etape_Data_Creer

            End If

        ElseIf CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailOpportEtape) = False Then
            Return True
        Else

            If p_Confirmer Then
                Dim v_Titre_Msg As String = g_Local.GetText(Asy.IdRes, "_#0210", "Modification d'une étape de vente")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0211", "Voulez-vous enregistrer les modifications apportées à cette étape de vente ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, v_Titre_Msg) = MsgBoxResult.No Then
                    ' Event Sur Bouton NO, abandonner et sortir de la sequence
                    Me.Opport_etape_Data_Annuler()
                    Return True
                End If
            End If

            If Me.Opport_etape_Saisie_Valider() = False Then
                ' Erreur de saisie
                Return False
            Else
                Return Me.Opport_etape_Data_Modifier
            End If

        End If

    End Function
    ''' <summary>
    ''' Cancels the pending binding edit, then rolls the dataset back to its last accepted state.
    ''' </summary>
    Private Sub Opport_etape_Saisie_Abandonner()

        Me.BindingContext(ds_DetailOpportEtape.crmd_opport_etape).CancelCurrentEdit()

        Me.Opport_etape_Data_Annuler()

    End Sub

#End Region

#Region " Opport_etape_Data "

    ''' <summary>
    ''' On success AcceptChanges clears the pending state, so HasChanges is False afterwards, and
    ''' _SaisieEnregistree makes OnClosing return OK. On failure the layer's ErrorMsg is shown and
    ''' the row is kept for another attempt. _FormulaireCharge is restored in both branches.
    ''' </summary>
    Private Function Opport_etape_Data_Creer() As Boolean

        _FormulaireCharge = False

        If _App_OpportEtape.Add_Detail_opport_etape(ds_DetailOpportEtape, False) Then

            ds_DetailOpportEtape.AcceptChanges()
            _SaisieEnregistree = True

            _FormulaireCharge = True

            Return True
        Else
            Dim v_Titre_Msg As String
            v_Titre_Msg = g_Local.GetText(Asy.IdRes, "_#0208", "Création d'une étape de vente")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_OpportEtape.ErrorMsg, MsgBoxStyle.Critical, v_Titre_Msg)
            _FormulaireCharge = True

            Return False
        End If


    End Function
    ''' <summary>
    ''' Same pattern as the creation path, using Update_Detail_opport_etape for an existing stage.
    ''' </summary>
    Private Function Opport_etape_Data_Modifier() As Boolean

        _FormulaireCharge = False

        If _App_OpportEtape.Update_Detail_opport_etape(ds_DetailOpportEtape) Then

            ds_DetailOpportEtape.AcceptChanges()
            _SaisieEnregistree = True

            _FormulaireCharge = True

            Return True

        Else
            Dim v_Titre_Msg As String
            v_Titre_Msg = g_Local.GetText(Asy.IdRes, "_#0210", "Modification d'une étape de vente")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_OpportEtape.ErrorMsg, MsgBoxStyle.Critical, v_Titre_Msg)
            _FormulaireCharge = True

            Return False
        End If


    End Function

    ''' <summary>
    ''' RejectChanges restores the last accepted state, which is the loaded data or the last save.
    ''' Recalculation is blocked while the row is rolled back.
    ''' </summary>
    Private Sub Opport_etape_Data_Annuler()

        _FormulaireCharge = False
        ds_DetailOpportEtape.RejectChanges()
        _FormulaireCharge = True

    End Sub

#End Region

    ''' <summary>
    ''' Recomputes the displayed figures from the row amount and margin, the slider and the
    ''' indicator box, and writes the probability and scaled indicator back to the row. Weighted
    ''' values are truncated toward minus infinity by Int: amount 1234 at probabilite 40 gives
    ''' 493.6, shown as 493.
    ''' </summary>
    Private Sub Opport_etape_Calculer_Proba()
        Dim v_Indicateur_DBL As Double
        Dim v_Marge_DBL As Double
        Dim v_Montant_DBL As Double

        v_Indicateur_DBL = txt_Indicateur.GetDoubleValue
        row_DetailOpportEtape.indicateur = CInt(v_Indicateur_DBL * _Multiplicateur_Indicateur)


        v_Montant_DBL = row_DetailOpportEtape.montant
        v_Marge_DBL = row_DetailOpportEtape.marge

        row_DetailOpportEtape.probabilite = CByte(trk_Probabilite.Value \ 5 * 5)
        lbl_Probabilite.Text = row_DetailOpportEtape.probabilite.ToString & " %"

        Dim v_Montant_Pondere_DBL As Double = v_Montant_DBL / 100 * row_DetailOpportEtape.probabilite
        Me.txt_Montant_Pondere.SetValue(Int(v_Montant_Pondere_DBL))
        Dim v_Marge_Pondere_DBL As Double = v_Marge_DBL / 100 * row_DetailOpportEtape.probabilite
        Me.txt_Marge_Pondere.SetValue(Int(v_Marge_Pondere_DBL))

        Dim v_Indic_Pondere_DBL As Double
        If _Indicateur_visible Then
            v_Indic_Pondere_DBL = v_Indicateur_DBL / 100 * row_DetailOpportEtape.probabilite
            ' The weighted indicator keeps three decimals: 1.234 at probabilite 35 gives 0.4319,
            ' shown as 0.431.
            v_Indic_Pondere_DBL = Int(v_Indic_Pondere_DBL * 1000) / 1000
        Else
            v_Indic_Pondere_DBL = 0
        End If

        Me.txt_Indicateur_Pondere.SetValue(v_Indic_Pondere_DBL)

        Dim v_Indicateur_Calcule_DBL As Double
        ' Checking the stored indicator for a positive value avoids dividing by zero. For example,
        ' amount 1000 with an indicator of 2.5 gives a per-unit value of 400.
        If _Indicateur_Calcule_visible AndAlso row_DetailOpportEtape.indicateur > 0 Then
            v_Indicateur_Calcule_DBL = v_Montant_DBL / v_Indicateur_DBL
        Else
            v_Indicateur_Calcule_DBL = 0
        End If
        Me.txt_Indicateur_Calcule.SetValue(Int(v_Indicateur_Calcule_DBL))

        ' CALCUL INDICATEUR MARGE
        Dim v_Indicateur_Marge_DBL As Double
        ' Margin per unit uses the same guard, e.g. margin 300 with an indicator of 2.5 gives 120.
        If _Indicateur_Marge_visible AndAlso row_DetailOpportEtape.indicateur > 0 Then
            v_Indicateur_Marge_DBL = v_Marge_DBL / v_Indicateur_DBL
        Else
            v_Indicateur_Marge_DBL = 0
        End If
        Me.txt_Indicateur_Marge.SetValue(Int(v_Indicateur_Marge_DBL))

    End Sub
    ''' <summary>
    ''' Recalculates after leaving the amount, margin or indicator field, but only once the form is
    ''' fully loaded.
    ''' </summary>
    Private Sub txt_xxx_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Montant.Validated, txt_Marge.Validated, txt_Indicateur.Validated
        If _FormulaireCharge Then
            Call Opport_etape_Calculer_Proba()
        End If
    End Sub

    Private Sub trk_Probabilite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trk_Probabilite.ValueChanged
        If _FormulaireCharge Then
            Call Opport_etape_Calculer_Proba()
        End If
    End Sub

    ''' <summary>
    ''' Closing with this flag makes OnClosing save without asking for confirmation.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        _Btn_OK_clic = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Reuses the Escape flag, so OnClosing discards the entry even in modification mode.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click

        _Btn_Escape_clic = True
        Me.Close()

    End Sub

End Class
