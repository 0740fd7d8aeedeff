Public Class frmDebug

#Region "CONSWTRUCTEUR ET FERMETURE"

    Public Sub New()
        ' Appel requis par le concepteur.
        InitializeComponent()

    End Sub

#End Region

#Region "EVENEMENTS"

    ''' <summary>
    ''' Activation du formulaire de debug
    ''' </summary>
    Private Sub frmDebug_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Sélectionner le début du texte
        Me.txt_Console.SelectionStart = 0
        ' This runs on every activation, so a selection made before leaving the window is dropped.
        Me.txt_Console.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Gestion du presse papier
    ''' </summary>
    Private Sub txt_Console_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Console.KeyDown

        ' The multiline TextBox does not select all on Ctrl+A by itself, so the shortcut is
        ' handled here.
        If e.Control AndAlso e.KeyCode = Keys.A Then
            Me.txt_Console.SelectAll()
        ElseIf e.Control AndAlso e.KeyCode = Keys.C AndAlso Me.txt_Console.SelectionLength > 0 Then
            ' Copier le contenu sélectionné
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Me.txt_Console.SelectedText)
        End If

    End Sub

#End Region

End Class
