' Lets the user declare or edit a link between two companies: either a capital holding, where one
' company holds a percentage of the other, or a typed relation chosen from the cached relation
' list. The caller fills the public fields, then calls Formulaire_Configurer, which fills the
' controls through Filiale_Saisie_Initialiser for a creation or Filiale_Saisie_Charger for an
' existing row, and then shows the form. Saving happens only in OnClosing, through
' Filiale_Saisie_Enregistrer, which either creates a row or updates a percentage. The flag
' _FormulaireCharge makes the event handlers ignore control changes until loading ends, and it is
' cleared again while data is written.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Public Class frmDialogFiliale
    ''' <summary>
    ''' These public fields must be set before Formulaire_Configurer: ds_ListeSociete feeds the
    ''' company picker, and in modification ds_ListeFiliale must contain the row whose id is
    ''' _Id_Filiale.
    ''' </summary>
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeFiliale As dsFiliale1
    ''' <summary>
    ''' _Id_Societe and _Lib_Societe describe the company the dialog is opened for; the other
    ''' company is the one picked or read from the row.
    ''' </summary>
    Public _Id_Societe As Integer = 0
    Public _Lib_Societe As String = ""
    Public _Id_Filiale As Integer = 0

    ''' <summary>
    ''' These are the companies shown in the top and bottom zones; zero means no company chosen yet,
    ''' which OnClosing uses to drop an unfinished creation.
    ''' </summary>
    Private _Id_Societe_Mere As Integer = 0
    Private _Id_Societe_Filiale As Integer = 0
    Private row_ListeFiliale As dsFiliale1.crmd_filialeRow
    Private _App_Filiale As claAppFiliale
    ''' <summary>
    ''' Becomes True once the controls are filled; the handlers exit while it is False, and the two
    ''' Data methods clear it during the write and set it back whatever the outcome.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False

    Private _ModeSaisie As eModeSaisie

    ''' <summary>
    ''' _SaisieEnregistree records that a write really succeeded; the two click flags tell OnClosing
    ''' how the close was requested.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    Private _ToolTip As ToolTip = New ToolTip

    Public Sub New()
        InitializeComponent()
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Escape takes the same path as Annuler: the flag makes OnClosing return Abort without any
        ' save or question.
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The order of the checks matters: abandon first, then an unfinished creation, and only then a
    ''' save, which may cancel the close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        '----- EscapeClic : On quitte de suite
        If _Btn_Escape_clic Then
            Me.DialogResult = DialogResult.Abort
            Exit Sub
        End If

        '----- Fermeture sans OK en création, sans société choisie : on quitte sans enregistrer
        If _Btn_OK_clic = False _
        AndAlso (_ModeSaisie = eModeSaisie.en_creation _
        And (_Id_Societe_Filiale = 0 Or _Id_Societe_Mere = 0)) Then
            ' An example is a creation closed with the window's close box before any bottom
            ' company was picked: _Id_Societe_Filiale is still 0, so the dialog aborts without
            ' asking anything.
            Me.DialogResult = DialogResult.Abort
            Exit Sub
        End If

        '----- OKClic ou autre fermeture : On enregistre les données
        If Filiale_Saisie_Enregistrer(Not _Btn_OK_clic) Then
            ' A save method can return True without writing (answer No, or nothing changed), so
            ' the result is OK only when _SaisieEnregistree shows that a write happened.
            Me.DialogResult = IIf(_SaisieEnregistree, DialogResult.OK, DialogResult.Cancel)
        Else
            _Btn_OK_clic = False
            e.Cancel = True
        End If
    End Sub

    '======================================================================================================================================
    ' PARTIE 1 - CONFIGURATION DU FORMULAIRE
    '======================================================================================================================================

    '----- Initialiser les contrôles du formulaire
    Private Sub Formulaire_Initialiser()

        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        Formulaire_Localiser()
    End Sub

    '----- Configurer le formulaire et préparer la saisie
    Public Function Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_Mode As eModeSaisie) As Boolean

        '----- Créer les objets de travail
        _App_Filiale = New claAppFiliale(p_Bag)

        '----- Remplir le formulaire
        _SaisieEnregistree = False
        If p_Mode = eModeSaisie.en_creation Then
            Return Filiale_Saisie_Initialiser()
        Else
            Return Filiale_Saisie_Charger()
        End If
    End Function

    '----- Adapter les contrôles du formulaire à la langue choisie par l'utilisateur
    Private Sub Formulaire_Localiser()

        ' Each text comes from the localisation table by key, with the French string as fallback;
        ' both company zones share key _#0432.
        txt_Societe_Mere.LabelText = g_Local.GetText(Asy.IdRes, "_#0432", "La Société") & " :"

        rad_Mere.Text = g_Local.GetText(Asy.IdRes, "_#0433", "Détient")
        lbl_mere.Text = g_Local.GetText(Asy.IdRes, "_#0434", "% du capital de")
        rad_Filiale.Text = g_Local.GetText(Asy.IdRes, "_#0435", "Est détenue à hauteur de")
        lbl_Filiale.Text = g_Local.GetText(Asy.IdRes, "_#0436", "% du capital par")

        txt_Societe_Filiale.LabelText = g_Local.GetText(Asy.IdRes, "_#0432", "La Société") & " :"

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        _ToolTip.SetToolTip(btn_Inverser, g_Local.GetText(Asy.IdRes, "_#0750", "Inverser les sociétés entre la zone du haut et celle du bas"))
    End Sub

    ''' <summary>
    ''' Only relations with a positive id are offered. Exactly one image is appended per added item,
    ''' in the same order, so image positions line up with combo items.
    ''' </summary>
    Private Sub Formulaire_Charger_ComboBox()
        For Each r As dsRelation0.crmp_relationRow In g_AppLayer.Cache.ds_Relation.crmp_relation.Rows
            If r.id_relation > 0 Then
                ' The two leading spaces in the label leave room for the icon drawn before it.
                cbo_Relation.AddKey("  " & r.lib_relation, r.id_relation)
                ' Icon numbers 1 to 8 pick a specific image; any other number gets the empty image
                ' so that the one-image-per-item order is kept.
                Select Case r.num_icone
                    Case 1
                        ima_Relation.Images.Add(My.Resources.resImages.crm_proximite)
                    Case 2
                        ima_Relation.Images.Add(My.Resources.resImages.restaurant)
                    Case 3
                        ima_Relation.Images.Add(My.Resources.resImages.hotel)
                    Case 4
                        ima_Relation.Images.Add(My.Resources.resImages.crm_concurrent)
                    Case 5
                        ima_Relation.Images.Add(My.Resources.resImages.crm_partenaire)
                    Case 6
                        ima_Relation.Images.Add(My.Resources.resImages.concurrent_du_client)
                    Case 7
                        ima_Relation.Images.Add(My.Resources.resImages.partenaire_du_client)
                    Case 8
                        ima_Relation.Images.Add(My.Resources.resImages.fournisseur_du_client)
                    Case Else
                        ima_Relation.Images.Add(My.Resources.resImages.vide)
                End Select
            End If
        Next
        cbo_Relation.ImageList = ima_Relation
        cbo_Relation.ImageItemVisible = True
    End Sub

    '----- Préparer le formulaire pour la saisie d'une nouvelle relation
    Private Function Filiale_Saisie_Initialiser() As Boolean

        ' In creation the top company is fixed to the current company, and only the bottom one can
        ' be picked. Both percentage boxes start read-only because the relation choice is checked
        ' first.
        rad_Relation.Enabled = True
        rad_Mere.Enabled = True
        rad_Filiale.Enabled = True
        txt_Societe_Mere.RbtnEnabled = False
        cbo_Relation.Enabled = True
        txt_Pourcentage_Mere.ReadOnly = True
        txt_Pourcentage_Filiale.ReadOnly = True
        txt_Societe_Filiale.RbtnEnabled = True

        ' The bottom id stays 0 until the picker returns a company, which OnClosing treats as an
        ' unfinished entry.
        _Id_Societe_Mere = _Id_Societe
        _Id_Societe_Filiale = 0
        txt_Societe_Mere.BoxText = _Lib_Societe
        txt_Societe_Filiale.BoxText = ""

        rad_Relation.Checked = True
        txt_Pourcentage_Mere.BoxText = ""
        txt_Pourcentage_Filiale.BoxText = ""

        '----- Charger combobox de relations selon nouvel user
        Formulaire_Charger_ComboBox()
        ' The first relation is preselected so that a relation key exists if the user saves
        ' straight away.
        cbo_Relation.SelectedIndex = 0

        btn_OK.Visible = True

        Me.btn_Inverser.Visible = True
        Me._ModeSaisie = eModeSaisie.en_creation
        ' Set only after all controls are filled, so the Checked change above did not run the
        ' radio handler.
        Me._FormulaireCharge = True
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0082", "Déclaration d'une relation")
        Return True
    End Function

    '----- Remplir le formulaire avec les données d'une Relation
    Private Function Filiale_Saisie_Charger() As Boolean

        ' The row is looked up by its key in the list supplied by the caller; if it is missing,
        ' False is returned to the caller of Formulaire_Configurer.
        Me.row_ListeFiliale = Me.ds_ListeFiliale.crmd_filiale.FindByid_filiale(Me._Id_Filiale)
        If Me.row_ListeFiliale Is Nothing Then
            MsgBox("Internal Error : 'Filiale' Not Found", MsgBoxStyle.Critical)
            Return False
        End If

        ' In modification the link type and both companies are locked; at most the percentage can
        ' change.
        rad_Relation.Enabled = False
        rad_Mere.Enabled = False
        rad_Filiale.Enabled = False
        cbo_Relation.Enabled = False
        txt_Societe_Mere.RbtnEnabled = False
        txt_Societe_Filiale.RbtnEnabled = False

        Me._Id_Societe_Mere = Me.row_ListeFiliale.id_societe_mere
        Me._Id_Societe_Filiale = Me.row_ListeFiliale.id_societe_filiale

        ' An id_relation of 0 marks a capital holding, matching what Filiale_Data_Creer writes for
        ' the two percentage choices.
        If row_ListeFiliale.id_relation = 0 Then
            txt_Societe_Mere.BoxText = _Lib_Societe
            txt_Societe_Filiale.BoxText = row_ListeFiliale.lib_societe

            ' The current company is always shown on top, so the radio depends on its side. If it
            ' is the mother, its percentage goes in the upper box; otherwise it goes in the lower
            ' box.
            If _Id_Societe = _Id_Societe_Mere Then
                rad_Mere.Checked = True
                txt_Pourcentage_Mere.BoxText = row_ListeFiliale.pourcentage
                txt_Pourcentage_Filiale.BoxText = ""
                txt_Pourcentage_Mere.ReadOnly = False
                txt_Pourcentage_Filiale.ReadOnly = True
            Else
                rad_Filiale.Checked = True
                txt_Pourcentage_Mere.BoxText = ""
                txt_Pourcentage_Filiale.BoxText = row_ListeFiliale.pourcentage
                txt_Pourcentage_Mere.ReadOnly = True
                txt_Pourcentage_Filiale.ReadOnly = False
            End If

            btn_OK.Visible = True
        Else
            ' For a typed relation the row's mother company is shown on top, whichever side the
            ' current company is on.
            If _Id_Societe = row_ListeFiliale.id_societe_mere Then
                txt_Societe_Mere.BoxText = _Lib_Societe
                txt_Societe_Filiale.BoxText = row_ListeFiliale.lib_societe
            Else
                txt_Societe_Mere.BoxText = row_ListeFiliale.lib_societe
                txt_Societe_Filiale.BoxText = _Lib_Societe
            End If

            rad_Relation.Checked = True
            txt_Pourcentage_Mere.BoxText = ""
            txt_Pourcentage_Filiale.BoxText = ""
            txt_Pourcentage_Mere.ReadOnly = True
            txt_Pourcentage_Filiale.ReadOnly = True

            '----- Charger combobox de relations selon utilisateur
            Formulaire_Charger_ComboBox()
            cbo_Relation.SelectedKey = row_ListeFiliale.id_relation

            ' OK is hidden because nothing of a typed relation can be edited here; closing still
            ' runs through OnClosing.
            btn_OK.Visible = False
        End If

        Me.btn_Inverser.Visible = False
        Me._ModeSaisie = eModeSaisie.en_modification
        Me._FormulaireCharge = True
        ' The title shows the link's id, for example "Relation #57".
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0017", "Relation") & " #" & row_ListeFiliale.id_filiale

        Return True
    End Function

    '======================================================================================================================================
    ' PARTIE 2 - CREATION ET MISE A JOUR DE LA DB
    '======================================================================================================================================

    '----- Enregistrer la relation (Création ou Modification)
    Private Function Filiale_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Dim l_Question As String

        ' Creation always writes unless the user answers No; modification first checks whether the
        ' percentage changed.
        If _ModeSaisie = eModeSaisie.en_creation Then
            If p_Confirmer Then
                l_Question = g_Local.GetText(Asy.IdRes, "_#0082", "Déclaration d'une relation")
                ' Answering No returns True, so the form closes; _SaisieEnregistree stays False,
                ' giving Cancel.
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0084", "Voulez-vous enregistrer cette relation ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, l_Question) = MsgBoxResult.No Then Return True
            End If
            Return Filiale_Data_Creer()
        Else
            ' No change means no question and no write; the close goes ahead with Cancel.
            If Filiale_Data_Change() = False Then Return True
            If p_Confirmer Then
                l_Question = g_Local.GetText(Asy.IdRes, "_#0083", "Modification d'une relation")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0085", "Voulez-vous enregistrer les modifications apportées à cette relation ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, l_Question) = MsgBoxResult.No Then Return True
            End If
            Return Filiale_Data_Modifier()
        End If
    End Function

    '----- Tester si le pourcentage a changé
    Private Function Filiale_Data_Change() As Boolean

        If rad_Mere.Checked Then
            ' The row's stored percentage is compared with Val of the editable box; Val reads only
            ' the leading number, so "45 %" gives 45 and an empty box gives 0.
            Return (Me.row_ListeFiliale.pourcentage <> Val(txt_Pourcentage_Mere.Text))
        Else
            Return (Me.row_ListeFiliale.pourcentage <> Val(txt_Pourcentage_Filiale.Text))
        End If
    End Function

    '----- Créer la relation
    Private Function Filiale_Data_Creer() As Boolean
        Dim l_ds_Filiale As New dsFiliale0
        Dim r_Filiale As dsFiliale0.crmd_filialeRow
        Dim l_Question As String

        Me._FormulaireCharge = False
        ' New_Detail_Filiale fills the new dataset, and its first row is then completed from the
        ' form.
        Me._App_Filiale.New_Detail_Filiale(l_ds_Filiale)

        r_Filiale = l_ds_Filiale.crmd_filiale.Rows(0)

        ' The Mere choice means the top company holds the bottom one. The Filiale choice swaps the
        ' ids: with 10 on top, 20 below, and rad_Filiale checked, the row gets mother 20,
        ' subsidiary 10, and the lower box's percentage.
        If rad_Mere.Checked Then
            r_Filiale.id_societe_mere = _Id_Societe_Mere
            r_Filiale.id_societe_filiale = _Id_Societe_Filiale
            r_Filiale.id_relation = 0
            r_Filiale.pourcentage = Val(txt_Pourcentage_Mere.Text)
        ElseIf rad_Filiale.Checked Then
            r_Filiale.id_societe_mere = _Id_Societe_Filiale
            r_Filiale.id_societe_filiale = _Id_Societe_Mere
            r_Filiale.id_relation = 0
            r_Filiale.pourcentage = Val(txt_Pourcentage_Filiale.Text)
        Else
            r_Filiale.id_societe_mere = _Id_Societe_Mere
            r_Filiale.id_societe_filiale = _Id_Societe_Filiale
            r_Filiale.id_relation = cbo_Relation.SelectedKey
            r_Filiale.pourcentage = 0
        End If

        ' On failure the error text from claAppFiliale is shown and False is returned, which makes
        ' OnClosing keep the form open.
        If Me._App_Filiale.Add_Detail_Filiale(l_ds_Filiale) Then
            Me._SaisieEnregistree = True
            Me._FormulaireCharge = True
            Return True
        Else
            l_Question = g_Local.GetText(Asy.IdRes, "_#0082", "Déclaration d'une relation")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & Me._App_Filiale.ErrorMsg, MsgBoxStyle.Critical, l_Question)
            Me._FormulaireCharge = True
            Return False
        End If
    End Function

    '----- Modifier le pourcentage de la relation
    Private Function Filiale_Data_Modifier() As Boolean
        Dim l_question As String
        ' The percentage is held as a Byte, so the Double from Val is rounded to a whole number;
        ' for example, 33.4 becomes 33.
        Dim l_Pourcentage As Byte

        Me._FormulaireCharge = False

        If rad_Mere.Checked Then
            l_Pourcentage = Val(txt_Pourcentage_Mere.Text)
        Else
            l_Pourcentage = Val(txt_Pourcentage_Filiale.Text)
        End If

        ' The update receives the link id, its subsidiary company, and both the old and the new
        ' percentage.
        If Me._App_Filiale.Update_Pourcentage _
        (Me._Id_Filiale, row_ListeFiliale.id_societe_filiale, row_ListeFiliale.pourcentage, l_Pourcentage) = True Then
            Me._SaisieEnregistree = True
            Me._FormulaireCharge = True
            Return True
        Else
            l_question = g_Local.GetText(Asy.IdRes, "_#0083", "Modification d'une relation")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Filiale.ErrorMsg, MsgBoxStyle.Critical, l_question)
            Me._FormulaireCharge = True
            Return False
        End If
    End Function

    '======================================================================================================================================
    ' PARTIE 3 - GESTION DES EVENEMENTS
    '======================================================================================================================================

    Private Sub rad_CheckedChanged(sender As Object, e As EventArgs) Handles rad_Relation.CheckedChanged _
    , rad_Mere.CheckedChanged _
    , rad_Filiale.CheckedChanged

        ' This ignores the Checked changes made while the form is being filled.
        If _FormulaireCharge <> True Then Exit Sub

        ' Only the checked side keeps a percentage and stays editable; the relation combo is
        ' usable only when the relation choice is checked.
        If Not rad_Mere.Checked Then
            txt_Pourcentage_Mere.BoxText = ""
        End If

        If Not rad_Filiale.Checked Then
            txt_Pourcentage_Filiale.BoxText = ""
        End If

        txt_Pourcentage_Mere.ReadOnly = Not rad_Mere.Checked
        txt_Pourcentage_Filiale.ReadOnly = Not rad_Filiale.Checked
        cbo_Relation.Enabled = rad_Relation.Checked
    End Sub

    ''' <summary>
    ''' The picker hides the company already in the bottom zone and the zero id, so both zones
    ''' cannot hold the same company.
    ''' </summary>
    Private Sub txt_Societe_Mere_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Societe_Mere.RightButtonClick

        If _FormulaireCharge <> True Then Exit Sub

        Dim l_Dialog As New frmPickerSociete
        l_Dialog.ds_ListeSociete = Me.ds_ListeSociete
        l_Dialog.StartPosition = FormStartPosition.CenterParent
        l_Dialog._Option_Id_interdit = Me._Id_Societe_Filiale
        l_Dialog._Option_Voir_Id_zero = False
        l_Dialog.Formulaire_Configurer()

        If l_Dialog.ShowDialog() = DialogResult.OK Then
            Me._Id_Societe_Mere = l_Dialog._Id_Choisi
            txt_Societe_Mere.BoxText = l_Dialog._Lib_Choisi
            ' On a confirmed choice, focus moves to the next control.
            Me.Select(True, True)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        l_Dialog.Dispose()
        l_Dialog = Nothing
    End Sub

    Private Sub txt_Societe_Filiale_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Societe_Filiale.RightButtonClick

        If _FormulaireCharge <> True Then Exit Sub

        Dim l_Dialog As New frmPickerSociete
        l_Dialog.ds_ListeSociete = Me.ds_ListeSociete
        l_Dialog.StartPosition = FormStartPosition.CenterParent
        ' The picker excludes the top company so the two zones never hold the same company.
        l_Dialog._Option_Id_interdit = Me._Id_Societe_Mere
        l_Dialog._Option_Voir_Id_zero = False
        l_Dialog.Formulaire_Configurer()

        If l_Dialog.ShowDialog() = DialogResult.OK Then
            Me._Id_Societe_Filiale = l_Dialog._Id_Choisi
            txt_Societe_Filiale.BoxText = l_Dialog._Lib_Choisi
            Me.Select(True, True)
        End If
        l_Dialog.Dispose()
        l_Dialog = Nothing
    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        ' OK only raises the flag; the save and the decision to close happen in OnClosing.
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        ' Annuler shares the Escape flag, so OnClosing returns Abort without saving.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' This swaps both the labels and the ids; the radio is left as it is, so after a swap Mere and
    ''' Filiale describe the other direction.
    ''' </summary>
    Private Sub btn_Inverser_Click(sender As Object, e As EventArgs) Handles btn_Inverser.Click
        Dim l_Saveout As String = txt_Societe_Mere.BoxText
        txt_Societe_Mere.BoxText = txt_Societe_Filiale.BoxText
        txt_Societe_Filiale.BoxText = l_Saveout

        Dim l_Id_Saveout As Integer = _Id_Societe_Mere
        _Id_Societe_Mere = _Id_Societe_Filiale
        _Id_Societe_Filiale = l_Id_Saveout

        ' The zone now holding the current company loses its picker. With the current company 10
        ' on top and 20 below, after a swap the top zone holds 20 and becomes pickable, while the
        ' bottom zone is locked.
        If _Id_Societe = _Id_Societe_Mere Then

            txt_Societe_Mere.RbtnEnabled = False
            txt_Societe_Filiale.RbtnEnabled = True
        Else

            txt_Societe_Mere.RbtnEnabled = True
            txt_Societe_Filiale.RbtnEnabled = False
        End If
    End Sub
End Class
