' A four-way confirmation dialog (Yes, All, No, Cancel). Each button sets its own flag and closes
' the form, and OnClosing turns the flags into DialogResult. Escape or any other close with no
' flag set yields Cancel. Formulaire_Configurer localizes the buttons and sets the title and
' message, and it is meant to be called before the dialog is shown.
Imports CalreVo.Kernel
Imports ReflexClient.Common

Public Class frmDialogConfirmer
    Private _Btn_OUI_clic As Boolean = False
    Private _Btn_TOUS_clic As Boolean = False
    Private _Btn_NON_clic As Boolean = False

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'traitement standard (Ajouter tout code d'initialisation après l'appel InitializeComponent)
        Formulaire_Initialiser()
    End Sub
#End Region

#Region "Evènements"
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape closes without setting a flag, so the result is Cancel.
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Checked in the order Yes, All, No. "All" is reported as DialogResult.Ignore, so callers
        ' must test for Ignore. This overwrites any DialogResult set elsewhere.
        If (_Btn_OUI_clic) Then
            DialogResult = Windows.Forms.DialogResult.Yes
        ElseIf (_Btn_TOUS_clic) Then
            DialogResult = Windows.Forms.DialogResult.Ignore
        ElseIf (_Btn_NON_clic) Then
            DialogResult = Windows.Forms.DialogResult.No
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
#End Region

#Region "Initialisation du Formulaire"
    Private Sub Formulaire_Initialiser()
    End Sub

    Private Sub Formulaire_Localiser()
        ' ProperCase turns "OUI" into "Oui".
        btn_OK.Text = StrConv(g_Local.GetText(Asy.IdRes, "_#0819", "OUI"), VbStrConv.ProperCase)
        btn_Tous.Text = g_Local.GetText(Asy.IdRes, "_#0515", "Tous")
        btn_Non.Text = StrConv(g_Local.GetText(Asy.IdRes, "_#0946", "NON"), VbStrConv.ProperCase)
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub
    '-----------------------
    Public Sub Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_Titre As String, ByVal p_Message As String)
        Formulaire_Localiser()
        Me.Text = p_Titre
        Me.lbl_Message.Text = p_Message

        btn_OK.Focus()
    End Sub
#End Region

#Region "Boutons"
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        _Btn_OUI_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Tous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tous.Click
        _Btn_TOUS_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Non_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Non.Click
        _Btn_NON_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Me.Close()
    End Sub
#End Region

End Class
