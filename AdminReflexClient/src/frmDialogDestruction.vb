''' <summary>
''' Confirmation dialog shown before dropping a local database: it displays the database name with
''' localized texts and starts with focus on Cancel. Formulaire_Configurer must be called before
''' showing the form, because that is the only place the texts are set. However the form closes
''' (drop button, Cancel, Escape or the close box), OnClosing turns the _Btn_OK_clic flag into
''' DialogResult: OK only after the drop button was clicked, Cancel in every other case.
''' </summary>
Public Class frmDialogDestruction

    Private _Btn_OK_clic As Boolean = False

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        If e.KeyCode = Keys.Escape Then Close()

    End Sub


    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If _Btn_OK_clic Then
            DialogResult = DialogResult.OK
        Else
            DialogResult = DialogResult.Cancel
        End If

    End Sub

    Private Sub Formulaire_Initialiser()

    End Sub

    Private Sub Formulaire_Localiser()

        lbl_Msg.Text = g_Local.GetText(Asy.IdRes, "_#0240", "Suppression de la base (et de toutes ses données)") & " :"
        btn_DropBase.Text = g_Local.GetText(Asy.IdRes, "_#0241", "Détruire la base locale")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler")

    End Sub

    Public Sub Formulaire_Configurer(ByVal p_Nom_Base As String, ByVal p_est_base_serveur As Boolean)

        Formulaire_Localiser()
        Me.Text = ""
        lbl_NomBase.Text = p_Nom_Base
        Me.ActiveControl = btn_Annuler

    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DropBase.Click

        _Btn_OK_clic = True
        ' Fermeture (DialogResult récupéré dans OnClosing)
        Me.Close()

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Fermeture (DialogResult récupéré dans OnClosing)
        Me.Close()

    End Sub

End Class
