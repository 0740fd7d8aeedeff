Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.WinForm

''' <summary>One button per screen of 009 that 003 opens.</summary>
Public Class frmExemple
    Inherits Form

    Private ReadOnly _oBag As claBag
    Private ReadOnly _oUser As claWinUser
    Private ReadOnly _oBaseCliente As ClaAppLayer
    ''' <summary>
    ''' The panel fills the form and stacks its buttons top to bottom in the order Ajouter_Bouton
    ''' adds them.
    ''' </summary>
    Private ReadOnly _pan_Boutons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8)}

    Public Sub New(ByVal p_Bag As claBag, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ClaAppLayer)
        _oBag = p_Bag
        _oUser = p_oUser
        _oBaseCliente = p_oBaseCliente

        Text = "ReflexClient.WinForm"
        ClientSize = New Size(280, 320)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(_pan_Boutons)

        ' The password button is added first, so it sits above the screen buttons that
        ' Ajouter_Ecrans_CRM adds.
        Ajouter_Bouton("Modifier le mot de passe", AddressOf Ouvrir_Password)
        Ajouter_Ecrans_CRM()
    End Sub

    Private Sub Ajouter_Bouton(ByVal p_Texte As String, ByVal p_Action As Action)
        Dim btn As New Button With {.Text = p_Texte, .Width = 250, .Height = 30}
        ' The lambda ignores sender and event arguments, which lets any parameterless Action serve
        ' as a Click handler.
        AddHandler btn.Click, Sub() p_Action()
        _pan_Boutons.Controls.Add(btn)
    End Sub

    ''' <summary>The buttons of the cube, list and detail screens (frmExemple.Ecrans.vb).</summary>
    Partial Private Sub Ajouter_Ecrans_CRM()
    End Sub

    ' MainWindow.mnu_ModifierPassword_Click
    Private Sub Ouvrir_Password()
        ' The dialog is shown modally only when Formulaire_Configurer succeeds, and it is disposed
        ' in both cases, since a form closed after ShowDialog is hidden, not disposed.
        Dim oWinDialogPassword As New frmDialogPassword() With {.StartPosition = FormStartPosition.CenterScreen}
        If oWinDialogPassword.Formulaire_Configurer(_oBag) Then oWinDialogPassword.ShowDialog()
        oWinDialogPassword.Dispose()
    End Sub

End Class
