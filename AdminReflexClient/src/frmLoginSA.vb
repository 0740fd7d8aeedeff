''' <summary>
''' Modal dialog that collects a user name and password for administrator access to MSSQLServer. The
''' caller can set Login and Password before showing it, and the Load handler localizes the captions
''' and copies those values into the boxes. The Closing handler copies the boxes back to the fields,
''' so the properties read afterwards hold what was typed. Enter and Escape go through the same
''' handlers as the OK and Cancel buttons.
''' </summary>
Public Class frmLoginSA
    Inherits System.Windows.Forms.Form

    'Variables privées
    Private _Login As String
    ''' <summary>
    ''' Neither field has an initializer, so each is Nothing until the caller sets it.
    ''' </summary>
    Private _Password As String

    Public Property Login() As String
        Get
            Login = _Login
        End Get
        Set(ByVal Value As String)
            _Login = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Private Sub frmLoginUser_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Config dynamique du form
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0140", "Identification")
        lbl_Acces.Text = g_Local.GetText(Asy.IdRes, "_#0141", "Accès administrateur à MSSQLServer")
        txt_Login.LabelText = g_Local.GetText(Asy.IdRes, "_#0142", "Nom d'utilisateur")
        txt_Password.LabelText = g_Local.GetText(Asy.IdRes, "_#0143", "Mot de passe")
        btn_Ok.Text = g_Local.GetText(Asy.IdRes, "_#0123", "Valider")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler")
        ' Pre-fills the boxes so the caller can offer a default name or password.
        txt_Login.BoxText = _Login
        txt_Password.BoxText = _Password
    End Sub

    Private Sub frmLoginUser_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) _
    Handles Me.Closing
        ' Runs on every close, including Cancel, so Login and Password hold the typed text
        ' whatever DialogResult is.
        _Login = txt_Login.BoxText
        _Password = txt_Password.BoxText
    End Sub

    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        ' Trim rejects a name made only of spaces; e.g. "   " gives length 0, DialogResult stays
        ' None and the dialog stays open.
        If txt_Login.BoxText.Trim.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0090", "Veuillez saisir un nom d'utilisateur"), MsgBoxStyle.Exclamation, "")
            txt_Login.Focus()
        Else
            ' On a modal form, setting DialogResult closes it, which raises Closing.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Reusing the button handlers makes Enter pass the same blank-name check as the OK button.
        If e.KeyCode = Keys.Enter Then btn_Ok_Click(Me, New EventArgs())
        If e.KeyCode = Keys.Escape Then btn_Annuler_Click(Me, New EventArgs())
    End Sub

End Class
