' Dialog for editing a SQL value expression and condition for one configurable cube column, with
' the columns of the cube's table listed for insertion. Formulaire_Configurer must run before the
' form is shown: it stores the bag, cube type and column name, sets the captions, builds the cube
' object and fills the column list. The syntax-test and show-query buttons then rely on that cube
' object. Columns reach the two text boxes by double-click or by drag and drop, and OnClosing
' turns the OK and Escape/Cancel flags into the dialog result.
#Region " Imports "

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexCube

#End Region ' Imports

Public Class frmCubeMajAvanceSaisie

#Region " Declarations "

    Private _oBag As claBag
    Private _App_cube As claAppCubeAbstract
    Private _TypeCube As eTypeCube
    Private _NomCol As String
    Private _DragObjectName As String = ""
    ''' <summary>
    ''' Target of a double-clicked column: 0 means txt_Valeur and any other value means
    ''' txt_Condition. It starts at 1, so double-clicks go to the condition box until the value box
    ''' is clicked.
    ''' </summary>
    Private _Text_Clic As Integer = 1
    ''' <summary>
    ''' Set by the OK button before Close, so OnClosing can tell OK apart from a title-bar close.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    ''' <summary>
    ''' Set by Escape or Cancel, so OnClosing sets Abort and skips saving.
    ''' </summary>
    Private _Btn_Escape_Clic As Boolean = False


#End Region ' Declarations

#Region " Initialisation "

    Public Sub New()
        Me.InitializeComponent()
        Me.Formulaire_Initialiser()
    End Sub

#End Region ' Initialisation

#Region " Form Methods "

    ''' <summary>
    ''' Escape takes the same path as the Cancel button, so both end with DialogResult.Abort.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_Clic = True
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Every close passes through here, whether from OK, Cancel, Escape or the title bar.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)

        If _Btn_Escape_Clic Then
            Me.DialogResult = DialogResult.Abort
        Else
            ' Passes True as the confirm flag only when the close did not come from OK. On a False
            ' result the close is cancelled and the OK flag is cleared, so a later title-bar close
            ' is again treated as unconfirmed.
            If Me.Formulaire_Saisie_Enregistrer(Not _Btn_OK_clic) Then
                Me.DialogResult = DialogResult.OK
            Else
                _Btn_OK_clic = False
                e.Cancel = True
            End If
        End If

    End Sub

#End Region ' Form Methods

#Region " Private Methods "

    Private Sub Formulaire_Localiser()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0925", "Requête") 'requête

        ' Label
        Me.lbl_Valeur.Text = g_Local.GetText(Asy.IdRes, "_#0619", "Valeur") 'Valeur
        Me.lbl_Condition.Text = g_Local.GetText(Asy.IdRes, "_#0915", "Condition") 'Condition


        'Boutons
        Me.btn_AfficherRequete.Text = g_Local.GetText(Asy.IdRes, "_#0950", "Voir la requête") ' voir la requete
        Me.btn_TesterSyntaxe.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe") ' tester la syntaxe
        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")
        Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

    End Sub

    Private Sub Formulaire_Initialiser()

    End Sub

    ''' <summary>
    ''' Returns False when no cube object can be built. The caller should then not show the form,
    ''' since the test and query actions use _App_cube.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_TypeCube As eTypeCube, ByVal p_NomCol As String) As Boolean
        Dim lst As ArrayList

        _oBag = p_oBag
        _TypeCube = p_TypeCube
        _NomCol = p_NomCol

        ' Captions are set here rather than in the constructor, so they are refreshed each time
        ' the form is configured.
        Me.Formulaire_Localiser()

        _App_cube = claAppCubeProvider.NewCube(_oBag, p_TypeCube, False, False)

        If _App_cube Is Nothing Then Return False

        lst = _App_cube.Get_Liste_Colonnes_TableCube()

        ' Each call adds to the list without clearing it, so configuring the same instance twice
        ' lists the columns twice.
        Me.lis_Colonnes.Items.AddRange(lst.ToArray)

        ' The cube's table name is passed for the "%1" placeholder of the label text.
        Me.lbl_Colonnes.Text = g_Local.GetText(Asy.IdRes, "_#0866", "Table %1", _App_cube.NomTableCube)

        Return True

    End Function

    ''' <summary>
    ''' Returns True whatever p_Confirmer is, so every close other than Escape or Cancel ends with
    ''' DialogResult.OK.
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        Return True

    End Function

    ' méthode vérifiant que la condition entrée a une syntaxe correcte
    Private Sub Action_Tester_Syntaxe()

        Dim titre As String
        Dim boolResult As Boolean

        titre = g_Local.GetText(Asy.IdRes, "_#0867", "Test de syntaxe SQL.") ' Test de syntaxe SQL.
        Cursor.Current = Cursors.WaitCursor

        ' Same call as Action_Afficher_Requete but with the TEST request kind; on failure the
        ' cube's ErrorMsg is appended to the message.
        boolResult = _App_cube.Test_Syntaxe_Colonne_Configurable(_NomCol, Me.txt_Valeur.Text, Me.txt_Condition.Text, eDemandeRequeteSQL.TEST)

        Cursor.Current = Cursors.Default
        ' Brings the dialog back to the front after the wait cursor, before the message box is
        ' shown.
        Me.BringToFront()

        If boolResult Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, titre) ' Syntaxe correcte 
        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & _App_cube.ErrorMsg, MsgBoxStyle.Critical, titre) ' Syntaxe incorrecte
        End If

    End Sub

    ' Méthode affichant la requete SQL
    Private Sub Action_Afficher_Requete()

        Dim titre As String

        titre = g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL") ' Requête SQL

        ' Its Boolean result is ignored; only the SQL text left in LastDataRequest is shown,
        ' whether or not the syntax is valid.
        _App_cube.Test_Syntaxe_Colonne_Configurable(_NomCol, Me.txt_Valeur.Text, Me.txt_Condition.Text, eDemandeRequeteSQL.AFFICHAGE)

        MsgBox(_App_cube.LastDataRequest, MsgBoxStyle.Information, titre)

    End Sub

    ''' <summary>
    ''' Inserts at the caret, replacing no selected text. For example, with text "a = b", caret at 2
    ''' and p_Texte "COL", the text becomes "a COL = b" and the caret moves to 2 + 4 = 6.
    ''' </summary>
    Private Sub Action_Inserer_Texte(ByRef p_TextBox As TextBox, ByVal p_Texte As String)

        Dim s_Texte As String
        Dim s_Select_Deb As String
        Dim s_Select_Fin As String

        ' A trailing space keeps the next insertion apart from this one; text that already ends
        ' with a line break gets no space.
        If p_Texte.EndsWith(vbCrLf) = True Then
            s_Texte = p_Texte
        Else
            s_Texte = p_Texte & " "
        End If

        s_Select_Deb = p_TextBox.Text.Substring(0, p_TextBox.SelectionStart)
        s_Select_Fin = p_TextBox.Text.Substring(p_TextBox.SelectionStart)

        With p_TextBox
            .Text = s_Select_Deb & s_Texte & s_Select_Fin
            .SelectionStart = s_Select_Deb.Length + s_Texte.Length
            .SelectionLength = 0
            .ScrollToCaret()
            .Focus()
        End With

    End Sub

#End Region ' Private Methods

#Region " Control Events "

    Private Sub btn_OK_Click(sender As Object, e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(sender As Object, e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_Clic = True
        Me.Close()
    End Sub

    Private Sub btn_TesterSyntaxe_Click(sender As Object, e As System.EventArgs) Handles btn_TesterSyntaxe.Click
        Me.Action_Tester_Syntaxe()
    End Sub

    Private Sub btn_AfficherRequete_Click(sender As Object, e As System.EventArgs) Handles btn_AfficherRequete.Click
        Me.Action_Afficher_Requete()
    End Sub

    Private Sub btn_Aide_Click(sender As System.Object, e As System.EventArgs) Handles btn_Aide.Click
        Me.Ouvrir_Doc("SQL_Help_{0}.txt")
    End Sub

    ''' <summary>
    ''' Inserts the raw column name, unlike a drag, which first passes the name through
    ''' Ajouter_Alias_Table_Principale.
    ''' </summary>
    Private Sub lis_Colonnes_DoubleClick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lis_Colonnes.DoubleClick
        Dim s_Col As String

        If Me.lis_Colonnes.SelectedItem IsNot Nothing Then
            s_Col = Me.lis_Colonnes.SelectedItem.ToString

            If _Text_Clic = 0 Then
                Action_Inserer_Texte(Me.txt_Valeur, s_Col)
            Else
                Action_Inserer_Texte(Me.txt_Condition, s_Col)
            End If

        End If
    End Sub

    Private Sub txt_Valeur_Click(sender As System.Object, e As System.EventArgs) Handles txt_Valeur.Click
        _Text_Clic = 0
    End Sub
    Private Sub txt_Condition_Click(sender As System.Object, e As System.EventArgs) Handles txt_Condition.Click
        _Text_Clic = 1
    End Sub
    Private Sub lis_colonnes_mousedown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lis_Colonnes.MouseDown
        Dim s_Col As String

        If Me.lis_Colonnes.SelectedItem IsNot Nothing Then
            _DragObjectName = "lis_colonnes"
            If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                ' The drag starts on mouse down of a single left click, using the item selected
                ' when the button goes down.
                s_Col = claAppCubeAbstract.Ajouter_Alias_Table_Principale(CStr(Me.lis_Colonnes.SelectedItem))
                Me.lis_Colonnes.DoDragDrop(s_Col, DragDropEffects.Copy Or DragDropEffects.Move)
            End If
        End If

    End Sub
    Private Sub txt_Valeur_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Valeur.DragDrop
        Action_Inserer_Texte(Me.txt_Valeur, e.Data.GetData(DataFormats.Text).ToString)
    End Sub
    Private Sub txt_Valeur_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Valeur.DragEnter

        ' Both text boxes accept any text drag, not only drags from the column list, and always
        ' offer Copy.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub
    Private Sub txt_Condition_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Condition.DragDrop
        Action_Inserer_Texte(Me.txt_Condition, e.Data.GetData(DataFormats.Text).ToString)
    End Sub
    Private Sub txt_Condition_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_Condition.DragEnter

        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' p_Fichier is a format string whose {0} receives the current language code. When that file is
    ''' missing, the "fr" file is tried instead, and nothing happens if neither exists.
    ''' </summary>
    Private Sub Ouvrir_Doc(ByVal p_Fichier As String)
        Dim s_Fichier As String

        s_Fichier = Application.StartupPath & "\" & String.Format(p_Fichier, g_Local.Language)

        If My.Computer.FileSystem.FileExists(s_Fichier) Then
            Try
                Process.Start(s_Fichier)
            Catch ex As Exception
            End Try
        Else
            s_Fichier = Application.StartupPath & "\" & String.Format(p_Fichier, "fr")

            If My.Computer.FileSystem.FileExists(s_Fichier) Then
                Try
                    Process.Start(s_Fichier)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

#End Region ' Control Events

End Class
