' Shows a dialog for creating or editing one project, bound to a typed dataset whose first project
' row feeds the name text box. The caller sets _Id_Projet when editing, then calls
' Formulaire_Configurer, which asks claAppProjet either to build a new row or to fill the existing
' one. Every way of closing runs through OnClosing, which reads the button flags to choose between
' abandoning and saving. DialogResult is OK only after a successful create or update, and a failed
' save cancels the close so the form stays open.
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class frmDialogProjet

#Region "Attributs de la FORM"
    Private _oBag As claBag
    ''' <summary>
    ''' Must be set before Formulaire_Configurer in Modify mode, and after a successful creation it
    ''' holds the id read back from the new row.
    ''' </summary>
    Public _Id_Projet As Integer = 0
    Private ds_DetailProjet As dsProjet0
    Private row_DetailProjet As dsProjet0.crmd_projetRow
    Private _App_Projet As claAppProjet
    ''' <summary>
    ''' Lowered at the start of each load, save or revert and raised again when it ends, on failure
    ''' paths too.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False
    Private _ModeSaisie As eModeSaisie
    ''' <summary>
    ''' True only after Projet_Data_Creer or Projet_Data_Modifier succeeds, and OnClosing maps it to
    ''' OK, otherwise to Cancel.
    ''' </summary>
    Private _SaisieEnregistree As Boolean = False
    ''' <summary>
    ''' These two flags tell OnClosing which action started the close, and neither set means the
    ''' window border was used.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False
    Private _ToolTip As New ToolTip()
    Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager()
#End Region

#Region "Constructeur de la FORM"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Formulaire_Initialiser()

    End Sub

#End Region

#Region "Événements clavier et écran"
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape and Annuler always abandon, and in Add mode a border close abandons too. Any other
    ''' close tries to save, asking for confirmation only when OK was not clicked.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If _Btn_Escape_clic = True Then
            Projet_Saisie_Abandonner()
            Me.DialogResult = DialogResult.Abort
        ElseIf _Btn_OK_clic = False AndAlso _ModeSaisie = eModeSaisie.Add Then
            ' On vient d'un click sur la bordure
            Projet_Saisie_Abandonner()
            Me.DialogResult = DialogResult.Abort
        Else
            ' Example: in Modify mode the user edits the name and closes by the border, so
            ' p_Confirmer is True and a prompt appears, and answering No reverts the edits and
            ' still closes with Cancel.
            If Projet_Saisie_Enregistrer(Not (_Btn_OK_clic)) = True Then
                Me.DialogResult = IIf(_SaisieEnregistree = True, DialogResult.OK, DialogResult.Cancel)
            Else
                ' Resetting the flag means a later border close counts as a non-OK close and asks
                ' for confirmation again.
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "Procédures de formulaire"
    Private Sub Formulaire_Initialiser()

        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        ' NoData until Formulaire_Configurer chooses Add or Modify.
        _ModeSaisie = eModeSaisie.NoData

        ds_DetailProjet = New dsProjet0()
        ds_DetailProjet.crmd_projet.IdentifyColumns()

        Formulaire_Localiser()
        Formulaire_Charger_ComboBox()
        Formulaire_Plug_Champs()
    End Sub

    ''' <summary>
    ''' Returns False only when the project to edit is not found, so the caller can skip showing the
    ''' form.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Mode As eModeSaisie) As Boolean
        _oBag = p_oBag
        _SaisieEnregistree = False
        _App_Projet = New claAppProjet(_oBag)
        If p_Mode = eModeSaisie.Add Then
            Return Projet_Saisie_Initialiser()
        Else
            Return Projet_Saisie_Charger()
        End If
    End Function

    Private Sub Formulaire_Localiser()
        txt_Lib_Projet.LabelText = g_Local.GetText(Asy.IdRes, "_#1366", "Nom du projet")

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub


    Private Sub Formulaire_Plug_Champs()
        txt_Lib_Projet.BindData(ds_DetailProjet, "crmd_projet.lib_projet")
    End Sub

    Private Sub Formulaire_Charger_ComboBox()
    End Sub
#End Region

#Region "Procédures de la saisie fermée"
    Private Function Projet_Saisie_Initialiser() As Boolean
        _FormulaireCharge = False
        _App_Projet.New_Detail_Projet(ds_DetailProjet)
        row_DetailProjet = CType(ds_DetailProjet.crmd_projet.Rows(0), dsProjet0.crmd_projetRow)
        _ModeSaisie = eModeSaisie.Add
        _FormulaireCharge = True
        ' Points the binding at the first row so the bound text box shows that project.
        Me.BindingContext(ds_DetailProjet.crmd_projet).Position = 0
        Me.Text = g_Local.GetText(Asy.IdRes, "_#1367", "Nouveau Projet")
        Me.ActiveControl = txt_Lib_Projet
        Return True
    End Function

    Private Function Projet_Saisie_Charger() As Boolean
        _FormulaireCharge = False
        _App_Projet.Fill_Detail_Projet(ds_DetailProjet, _Id_Projet)
        If ds_DetailProjet.crmd_projet.Rows.Count = 0 Then
            MsgBox("Internal Error : 'Projet' Not Found", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            ' Hides the form if it is already showing, since it has nothing to display.
            If Me.Visible Then Me.Hide()
            Return False
        Else
            row_DetailProjet = CType(ds_DetailProjet.crmd_projet.Rows(0), dsProjet0.crmd_projetRow)
            _ModeSaisie = eModeSaisie.Modify
            _FormulaireCharge = True
            ' Accepting the loaded values as original means HasChanges later sees only user edits,
            ' and RejectChanges reverts to what was loaded.
            ds_DetailProjet.AcceptChanges()
            Me.BindingContext(ds_DetailProjet.crmd_projet).Position = 0
            Me.Text = g_Local.GetText(Asy.IdRes, "_#1368", "Projet") & " #" & CStr(row_DetailProjet.id_projet)
            Return True
        End If

    End Function

    Private Function Projet_Saisie_Valider() As Boolean

        If _oVSCtlManager.Valider_Saisie_VSTextBox(Me.Controls) = False Then
            Return False
        End If

        Return True
    End Function

    Private Function Projet_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean
        Dim Rep As Boolean
        Dim Msg As String


        ' If the text boxes fail validation, this returns False, so OnClosing cancels the close.
        If Projet_Saisie_Valider() = False Then Return False

        ' Pushes the pending text box value into the row before the change check and the save, or
        ' the last edit could be missed.
        Me.BindingContext(ds_DetailProjet.crmd_projet).EndCurrentEdit()


        If _ModeSaisie = eModeSaisie.Add Then

            If p_Confirmer Then
                Msg = g_Local.GetText(Asy.IdRes, "_#1369", "Création d'un projet")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#1370", "Voulez-vous enregistrer le nouveau projet ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Msg) = MsgBoxResult.No Then
                    ' Answering No discards the entry but returns True, so the form still closes
                    ' with Cancel because nothing was saved.
                    Projet_Data_Annuler()
                    Return True
                End If
            End If

            Rep = Projet_Data_Creer()
        Else
            ' An unchanged project saves nothing and lets the form close.
            If CalreVo.Kernel.DatasetTools.HasChanges(ds_DetailProjet) = False Then Return True


            If p_Confirmer Then
                Msg = g_Local.GetText(Asy.IdRes, "_#1371", "Modification d'un projet")
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#1372", "Voulez-vous enregistrer les modifications apportées à ce projet ?"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Msg) = MsgBoxResult.No Then
                    Projet_Data_Annuler()
                    Return True
                End If
            End If

            Rep = Projet_Data_Modifier()
        End If

        Return Rep
    End Function

    Private Sub Projet_Saisie_Abandonner()
        Me.BindingContext(ds_DetailProjet.crmd_projet).CancelCurrentEdit()

        Projet_Data_Annuler()

    End Sub

    Private Function Projet_Data_Creer() As Boolean
        _FormulaireCharge = False

        If _App_Projet.Add_Detail_Projet(ds_DetailProjet) Then
            ds_DetailProjet.AcceptChanges()
            Dim row_DetailProjet As dsProjet0.crmd_projetRow
            ' The id is read from the first row after the add and kept in _Id_Projet for the
            ' caller.
            row_DetailProjet = CType(ds_DetailProjet.crmd_projet.Rows(0), dsProjet0.crmd_projetRow)
            _Id_Projet = row_DetailProjet.id_projet
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim Msg As String = g_Local.GetText(Asy.IdRes, "_#1369", "Création d'un projet")
            ' Returning False after the error message makes OnClosing keep the form open so the
            ' user can correct or abandon.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0058", "Création impossible") & " : " & _App_Projet.ErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Msg)
            _FormulaireCharge = True
            Return False
        End If

    End Function

    Private Function Projet_Data_Modifier() As Boolean
        _FormulaireCharge = False


        If _App_Projet.Update_Detail_Projet(ds_DetailProjet) Then
            ds_DetailProjet.AcceptChanges()
            _SaisieEnregistree = True
            _FormulaireCharge = True
            Return True
        Else
            Dim Msg As String = g_Local.GetText(Asy.IdRes, "_#1371", "Modification d'un projet")
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0059", "Modification impossible") & " : " & _App_Projet.ErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Msg)
            _FormulaireCharge = True
            Return False
        End If
    End Function

    Private Sub Projet_Data_Annuler()
        _FormulaireCharge = False
        ' Reverts the dataset rows to their last accepted values, which in Modify mode are those
        ' loaded by Projet_Saisie_Charger.
        ds_DetailProjet.RejectChanges()
        _FormulaireCharge = True
    End Sub
#End Region

#Region "Evénements Formulaire généraux"
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        ' Annuler sets the same flag as Escape, so both take the abandon path in OnClosing.
        _Btn_Escape_clic = True
        Me.Close()
    End Sub
#End Region


End Class
