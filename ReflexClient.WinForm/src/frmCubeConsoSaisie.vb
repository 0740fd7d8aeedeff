' Modal dialog that lets the user pick one consolidation code and label from the choices in a data
' view, edit them, and save them through claAppCubeConso. The caller fills dv_ListeConso and
' ds_ListeConso, and may set Cod_Prefere and Flag_Focus_btn_OK, before calling
' Formulaire_Configurer. That call builds one radio-plus-two-textbox panel per choice and checks a
' default. OK or Enter sets a flag and closes, and OnClosing then validates and saves, cancelling
' the close if either fails. Cancel or Escape closes with DialogResult.Abort, and after a
' successful save the chosen values are in Cod_Consolidation and Lib_Consolidation.
Imports System.Linq
Imports System.Windows.Forms

Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmCubeConsoSaisie

#Region "Variables d'instance" ' ================================================================================================

    Private _oBag As Common.claBag
    ''' <summary>
    ''' Schema handed through unchanged to Update_Liste_Conso when saving.
    ''' </summary>
    Private _oSchemaTable As Common.claSchemaTable
    ''' <summary>
    ''' Created in Formulaire_Configurer from the bag; it performs the database update and exposes
    ''' ErrorMsg when that update fails.
    ''' </summary>
    Private _App_Conso As claAppCubeConso

    ''' <summary>
    ''' Passed to Update_Liste_Conso when saving, so it must be assigned before the dialog is closed
    ''' with OK.
    ''' </summary>
    Public ds_ListeConso As Common.dsConsolidation1
    ''' <summary>
    ''' Enumerated by Codes_Charger_Liste to build the choices, so it must be assigned before
    ''' Formulaire_Configurer is called; each row is cast to crmks_consolidationRow.
    ''' </summary>
    Public dv_ListeConso As DataView
    'Infos sur les codes parent et code comptable sélectionné dans la grille
    Private _Cod_Parent_Consolidation As String = String.Empty
    'Infos sur le choix de code de consolidation préféré, à utiliser par défaut s'il existe
    Public Property Cod_Prefere As String = String.Empty
    ''' <summary>
    ''' Read through its backing field in the Activated handler: when true, the OK button gets focus
    ''' instead of the checked choice's code box.
    ''' </summary>
    Public Property Flag_Focus_btn_OK As Boolean = False

    ''' <summary>
    ''' Stocke le code de consolidation choisi en sortie de form.
    ''' </summary>
    Public Property Cod_Consolidation As String = String.Empty
    ''' <summary>
    ''' Stocke le libellé de consolidation choisi en sortie de form.
    ''' </summary>
    Public Property Lib_Consolidation As String = String.Empty

    ''' <summary>
    ''' Code and label pairs already shown, trimmed of trailing spaces, consulted before adding each
    ''' new panel.
    ''' </summary>
    Private _ListChoix As ReflexClient.Common.ListOfElement
    ''' <summary>
    ''' Becomes true as soon as loading checks a choice, which stops the later default steps from
    ''' overriding that selection.
    ''' </summary>
    Private _Flag_choix_prefere As Boolean = False

    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Set by OK or Enter and read by OnClosing to decide between saving and aborting.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

#End Region ''' ================================================================================================================

#Region "Constructeurs" ' =======================================================================================================

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Formulaire_Initialiser()

    End Sub

#End Region ''' ================================================================================================================

#Region "Evènements du Formulaire" ' ===========================================================================================

    ''' <summary>
    ''' Escape closes without the OK flag, so OnClosing sets Abort; Enter takes the same path as the
    ''' OK button.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()
                Exit Sub

            Case Keys.Enter
                ' A dummy sender and empty args are passed because btn_Ok_Click uses neither.
                Call btn_Ok_Click(New Object, New System.EventArgs)
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Runs on every activation, not only the first, so focus goes back to the same place each time
    ''' the form is reactivated.
    ''' </summary>
    Private Sub frmCubeConsoSaisie_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        '
        If _Flag_Focus_btn_OK Then
            '
            Me.btn_OK.Focus()
            Me.btn_OK.Select()
            '
        Else

            ' Only the first checked panel gets focus; the loop casts every control in flp_Codes
            ' to CtlPanelRad2Textbox.
            For Each x As CtlPanelRad2Textbox In Me.flp_Codes.Controls
                If x.RadioButton.Checked Then
                    '
                    x.VsTextBox1.Focus()
                    x.VsTextBox1.Select()
                    '
                    Exit For
                End If
            Next x

        End If
        '
    End Sub

    ''' <summary>
    ''' Every close passes here. With the OK flag, the close goes ahead only if
    ''' Formulaire_Enregistrer succeeds; otherwise it is cancelled so the user can correct the
    ''' entry. Radio handlers are detached only once the form is really closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If _Btn_OK_clic Then

            If Me.Formulaire_Enregistrer Then
                '
                Call Codes_Deconnecter_Evenements()
                '
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                ' Cleared so that a later Escape, Cancel or window close aborts instead of
                ' retrying the save.
                _Btn_OK_clic = False
                e.Cancel = True
            End If

        Else
            '
            Call Codes_Deconnecter_Evenements()
            '
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If

    End Sub

#End Region ''' ================================================================================================================

#Region "Méthodes initialisation" ' =============================================================================================

    ''' <summary>
    ''' Traduit les libellés de l'interface
    ''' </summary>
    Private Sub Formulaire_Localiser()

        ' Each text is looked up by resource key, with the French wording passed alongside it.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#1495", _
            "Choix du code et libellé de consolidation")    '1495 - Choix du code et libellé de consolidation

        ' The " :" suffix is appended after the lookup, so it is not part of the resource text.
        lbl_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1496", _
            "Choisissez et/ou modifiez le code et le libellé de consolidation pour ces lignes") & " :"       '1496 - Choisissez et/ou modifiez le code et le libellé de consolidation pour ces lignes :
        lbl_Code.Text = g_Local.GetText(Asy.IdRes, "_#0091", _
                                                     "Code") '91 - Code
        lbl_Libelle.Text = g_Local.GetText(Asy.IdRes, "_#0092", _
                                                     "Libellé") '92 - Libellé

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")    '0368 - OK
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")    '0426 - Annuler

    End Sub

    ''' <summary>
    ''' Empty; it is called from the constructor, before any data has been supplied.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

    End Sub

#End Region ''' ================================================================================================================

#Region "Méthodes d'Affichage" ' ================================================================================================

    '-----------------------------------------------------------------------------
    ''' <summary>
    ''' Affecte à la form les informations à afficher.
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_Schematable"></param>
    ''' <param name="p_Cod_Parent_Consolidation">Code compte comptable sélectionné dans la grille.</param>
    ''' <remarks></remarks>

    Public Sub Formulaire_Configurer(ByVal p_oBag As Common.claBag, _
                                     ByVal p_Schematable As Common.claSchemaTable, _
                                     ByVal p_Cod_Parent_Consolidation As String)

        '
        _oBag = p_oBag
        ' Parent account code selected in the grid; it is only forwarded to Update_Liste_Conso.
        _Cod_Parent_Consolidation = p_Cod_Parent_Consolidation
        _oSchemaTable = p_Schematable

        ' This must exist before the form can close with OK, because Formulaire_Enregistrer calls
        ' it unconditionally.
        _App_Conso = New claAppCubeConso(_oBag)

        '
        Call Formulaire_Localiser()

        ' Needs dv_ListeConso and Cod_Prefere already set by the caller. Localisation runs first
        ' and list loading second.
        Call Codes_Charger_Liste()

        Call Formulaire_Agencer()

        ' The outputs start empty and are filled only by Formulaire_Enregistrer.
        _Cod_Consolidation = "" : _Lib_Consolidation = ""

        _FormulaireCharge = True

    End Sub

    Private Sub Formulaire_Agencer()


    End Sub

#End Region ''' ================================================================================================================

#Region "Méthodes Enregistrement" ' =============================================================================================

    ''' <summary>
    ''' Returns False and leaves focus on the offending text box when the checked choice has an
    ''' empty code, the code "n_r", or an empty label. Otherwise it passes the parent code and the
    ''' chosen values to Update_Liste_Conso and returns that result, showing ErrorMsg when it fails.
    ''' </summary>
    Private Function Formulaire_Enregistrer() As Boolean

        _Cod_Consolidation = "" : _Lib_Consolidation = ""

        '
        'Récupérer la ligne sélectionnée et contrôler la saisie des données.
        '
        For Each x As CtlPanelRad2Textbox In Me.flp_Codes.Controls

            If x.RadioButton.Checked Then

                x.VsTextBox1.Validate() : x.VsTextBox2.Validate()

                If x.VsTextBox1.BoxText.Length = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1497", _
                                  "Le code de consolidation doit être renseigné."), _
                                  MsgBoxStyle.Exclamation, g_Local.GetText(Asy.IdRes, "_#0321", _
                                                            "Erreur de saisie"))
                    ' Setting ActiveControl sends the user back to the box to fix, and False makes
                    ' OnClosing cancel the close.
                    Me.ActiveControl = x.VsTextBox1 : Return False
                End If
                ' This literal is refused as a code; the same text is passed to the message as its
                ' parameter.
                If x.VsTextBox1.BoxText = "n_r" Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#2045", _
                                  "Le code de consolidation ne peut pas être égal à '%1'.", "n_r"), _
                                  MsgBoxStyle.Exclamation, g_Local.GetText(Asy.IdRes, "_#0321", _
                                                            "Erreur de saisie"))
                    Me.ActiveControl = x.VsTextBox1 : Return False
                End If
                If x.VsTextBox2.BoxText.Length = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1498", _
                                  "Le libellé de consolidation doit être renseigné."), _
                                  MsgBoxStyle.Exclamation, g_Local.GetText(Asy.IdRes, "_#0321", _
                                                            "Erreur de saisie"))
                    Me.ActiveControl = x.VsTextBox2 : Return False
                End If
                '
                'Récupérer les valeurs de la ligne sélectionnée.
                '
                _Cod_Consolidation = x.VsTextBox1.BoxText
                ' Only the first checked panel supplies the values, and the loop stops here.
                _Lib_Consolidation = x.VsTextBox2.BoxText
                Exit For

            End If

        Next x

        '
        'Enregistrement du code de consolidation en base.
        '
        If _App_Conso.Update_Liste_Conso(Me.ds_ListeConso, _oSchemaTable, _Cod_Parent_Consolidation, _Cod_Consolidation, _Lib_Consolidation) Then

            Return True

        Else

            ' The error message uses the form's caption as its title.
            Dim sTitle As String = Me.Text
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1499", _
                                            "Consolidation impossible") & " : " & _App_Conso.ErrorMsg, _
                                                MsgBoxStyle.Critical, sTitle)
            Return False
        End If
    End Function

#End Region ''' ================================================================================================================

#Region "Méthodes de chargement des contrôles" ' ================================================================================

    ''' <summary>
    ''' Ajoute les choix possibles de code et libellés de consolidation dans la form de saisie.
    ''' </summary>
    Private Sub Codes_Charger_Liste()

        '
        'Création liste des codes et libellés
        '
        _ListChoix = New ReflexClient.Common.ListOfElement
        _Flag_choix_prefere = False

        ' Trimmed the same way as the codes in Codes_Charger_1_Choix, so trailing spaces cannot
        ' prevent the match below.
        _Cod_Prefere = _Cod_Prefere.TrimEnd
        '
        Dim drv_Champ As DataRowView
        ' Example: a row with cod_consolidation "C1" and source "S1" adds a checked C1 panel, then
        ' an unchecked S1 panel. A later row with "C1 " and the same label is skipped after
        ' trimming, while its source "S2" is added. Only the first consolidation choice added is
        ' checked.
        For Each drv_Champ In dv_ListeConso
            '
            Dim dr_Champ As Common.dsConsolidation1.crmks_consolidationRow = CType(drv_Champ.Row, Common.dsConsolidation1.crmks_consolidationRow)
            '
            'Y'a-t'il un code de consolidation ?
            '
            If dr_Champ.cod_consolidation.Length > 0 Then
                Call Codes_Charger_1_Choix(dr_Champ.cod_consolidation, dr_Champ.lib_consolidation, True)
            End If
            '
            Call Codes_Charger_1_Choix(dr_Champ.cod_source, dr_Champ.lib_source, False)
            '
        Next drv_Champ
        '
        'Y'a-t'il un code passé en paramètre ?
        '
        If Not _Flag_choix_prefere AndAlso Not String.IsNullOrWhiteSpace(_Cod_Prefere) Then

            ' The preferred code is tried only when no consolidation choice was checked; the match
            ' compares the code box alone and ignores case.
            For Each x As CtlPanelRad2Textbox In Me.flp_Codes.Controls
                If String.Compare(x.VsTextBox1.BoxText, _Cod_Prefere, True) = 0 Then
                    ' Checking fires radio_CheckedChanged, which unchecks the others and focuses
                    ' this panel's code box.
                    x.RadioButton.Checked = True
                    _Flag_choix_prefere = True
                    Exit For
                End If
            Next x

        End If
        '
        'Sélection par défaut (si plusieurs choix possibles, celui-ci ne sera pas envisagé).
        '
        If Not _Flag_choix_prefere AndAlso Me.flp_Codes.Controls.Count > 0 Then

            ' The fallback is the first panel added. If the view yields no rows, no panel exists
            ' and nothing is checked.
            Dim x As CtlPanelRad2Textbox = CType(Me.flp_Codes.Controls(0), CtlPanelRad2Textbox)
            '
            x.RadioButton.Checked = True

        End If

    End Sub

    ''' <summary>
    ''' Ajoute un choix possible de code et libellé de consolidation dans la form de paramétrage.
    ''' </summary>
    ''' <param name="p_code"></param>
    ''' <param name="p_libelle"></param>
    ''' <param name="p_flag_consolidation">Si true: etat consolidation. Si false: etat source.</param>
    ''' <remarks></remarks>
    Private Sub Codes_Charger_1_Choix(ByVal p_code As String, _
                                      ByVal p_libelle As String, _
                                      ByVal p_flag_consolidation As Boolean)

        ' Trailing spaces are removed before both the duplicate test and display, so padded
        ' database values compare equal.
        p_code = p_code.TrimEnd : p_libelle = p_libelle.TrimEnd

        ' The duplicate test is given both the code and the label, not the code alone.
        If _ListChoix.Contains(p_code, p_libelle) Then
            Exit Sub
        End If

        Dim CtlPanel As New CtlPanelRad2Textbox

        '
        With CtlPanel

            .VsTextBox1.BoxText = p_code
            .VsTextBox2.BoxText = p_libelle

            '
            If p_flag_consolidation Then
                '
                If Not _Flag_choix_prefere Then
                    '
                    .RadioButton.Checked = True
                    ' Only the first consolidation choice added is pre-checked. The handler is
                    ' attached further down, so this check fires no event.
                    _Flag_choix_prefere = True
                    '
                End If
                '
            End If

        End With

        ' Recorded before display. SetFlowBreak then puts each panel on its own row of flp_Codes.
        _ListChoix.Add(p_code, p_libelle, False)
        '
        Call Me.flp_Codes.SetFlowBreak(CtlPanel, True)
        '
        AddHandler CtlPanel.RadioButton.CheckedChanged, AddressOf radio_CheckedChanged
        '
        Call Me.flp_Codes.Controls.Add(CtlPanel)
        '

    End Sub

    ''' <summary>
    ''' Retire les associations d'évènements.
    ''' </summary>
    Private Sub Codes_Deconnecter_Evenements()
        '
        Try
            '
            For Each x As CtlPanelRad2Textbox In Me.flp_Codes.Controls
                '
                RemoveHandler x.RadioButton.CheckedChanged, AddressOf radio_CheckedChanged
                '
            Next x
            '
        Catch
        End Try
        '
    End Sub

#End Region ''' ================================================================================================================

#Region "Evenements Contrôles" ' ================================================================================================

    ''' <summary>
    ''' Each choice comes from a separate CtlPanelRad2Textbox, so this handler keeps the radio
    ''' buttons exclusive by unchecking every other one when one becomes checked. Unchecking
    ''' re-enters this handler with Checked false, and in that case it does nothing.
    ''' </summary>
    Private Sub radio_CheckedChanged(ByVal sender As Object, _
                                     ByVal e As System.EventArgs)

        '
        Dim Radio As RadioButton = CType(sender, RadioButton)
        '
        If Radio.Checked Then
            '
            For Each x As CtlPanelRad2Textbox In Me.flp_Codes.Controls
                '
                If x.RadioButton Is Radio Then
                    '
                    x.VsTextBox1.Focus()
                    ' The code box of the newly checked choice gets focus, ready for editing.
                    x.VsTextBox1.Select()
                    '
                Else
                    '
                    x.RadioButton.Checked = False
                    '
                End If
                '
            Next x
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' Only raises the flag and closes; validation and saving happen in OnClosing.
    ''' </summary>
    Private Sub btn_Ok_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btn_OK.Click

        '
        _Btn_OK_clic = True
        '
        Me.Close()
        '

    End Sub

    ''' <summary>
    ''' Clearing the flag makes OnClosing skip saving and set DialogResult.Abort.
    ''' </summary>
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btn_Annuler.Click

        '
        _Btn_OK_clic = False
        '
        Me.Close()
        '

    End Sub

#End Region ''' ================================================================================================================

End Class
