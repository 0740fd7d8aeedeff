' Lets the user view or edit an SQL text held in Chaine_SQL, and accepts an edit only after the
' App_Synchro object validates its syntax. A caller first sets App_Synchro and Chaine_SQL. It then
' calls Formulaire_Configurer to choose consultation or editing mode and copy the SQL into the
' text box, and then shows the form. Closing with Escape or the Annuler button returns Abort and
' leaves the SQL unchanged. Any other close runs the syntax test: a passing test stores the edited
' text and returns OK, and a failing test keeps the form open.
Imports ReflexClient.AppLayer

Public Class frmAdminTraitement

#Region "INIT / DISPOSE"

    Private _Chaine_SQL As String = ""
    ''' <summary>
    ''' Must be set through App_Synchro before the user can close the form or test the syntax,
    ''' because both paths call it directly.
    ''' </summary>
    Private WithEvents _App_Synchro As claAppSynchroCRM 'Référence au conteneur de l'application Synchro
    ''' <summary>
    ''' The Activated handler reads this to decide which control gets focus, so
    ''' Formulaire_Configurer should run before the form is shown.
    ''' </summary>
    Private _ModeSaisie As eModeSaisie
    Private _FormulaireCharge As Boolean = False
    ''' <summary>
    ''' Records that the close request came from the OK button, and is cleared again when validation
    ''' fails.
    ''' </summary>
    Private _Btn_OK_clic As Boolean = False
    ''' <summary>
    ''' Set by Escape or Annuler so that OnClosing skips validation and returns Abort; it is never
    ''' cleared, because that close always completes.
    ''' </summary>
    Private _Btn_Escape_clic As Boolean = False

    Public Property App_Synchro() As claAppSynchroCRM
        Get
            Return _App_Synchro
        End Get
        Set(ByVal value As claAppSynchroCRM)
            _App_Synchro = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the SQL before and after editing: Formulaire_Configurer copies it into the text box,
    ''' and a successful close writes the edited text back.
    ''' </summary>
    Public Property Chaine_SQL() As String
        Get
            Return _Chaine_SQL
        End Get
        Set(ByVal value As String)
            _Chaine_SQL = value
        End Set
    End Property

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Initialisations du formulaire
        Call Formulaire_Initialiser()
    End Sub

#End Region

#Region "GESTION DE LA FERMETURE"

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                _Btn_Escape_clic = True
                Me.Close()

        End Select
    End Sub

    ''' <summary>
    ''' Every close request passes through here, and only the Escape flag bypasses validation, so
    ''' the window's own close button is checked just as OK is.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If _Btn_Escape_clic Then
            ' Aborter sans sauvegarder les éléments saisis + pas d'autre contrôle
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Exit Sub
        End If

        ' Returns True only when the syntax test passes, and in that case the text has already
        ' been stored in _Chaine_SQL.
        If Me.Formulaire_Saisie_Enregistrer(Not _Btn_OK_clic) Then
            ' Formulaire fermable
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        Else
            ' Formulaire non fermable
            _Btn_OK_clic = False
        End If

        ' Annuler la fermeture du formulaire
        e.Cancel = True
    End Sub

#End Region

#Region "PROCEDURES ET FONCTIONS PROPRES AU FORMULAIRE"

    Private Sub frmAdminTraitement_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If _ModeSaisie = eModeSaisie.Consultation Then
            Me.btn_Annuler.Select()
            Me.btn_Annuler.Focus()
        Else
            ' Places the caret after the last character so the user can continue typing at the end
            ' of the existing query.
            Me.txt_ComplementSelect.SelectionStart = Me.txt_ComplementSelect.Text.Length
            Me.txt_ComplementSelect.SelectionLength = 0
            Me.txt_ComplementSelect.Select()
            Me.txt_ComplementSelect.Focus()
        End If
    End Sub

#Region "BOUTONS"

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        _Btn_OK_clic = True
        Me.Close()
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        _Btn_Escape_clic = True
        Me.Close()
    End Sub

    Private Sub btn_TesterSyntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_TesterSyntaxe.Click
        Me.Action_Tester_Syntaxe()
    End Sub

    Private Sub btn_AfficherRequete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AfficherRequete.Click
        Me.Action_Afficher_Requete()
    End Sub

#End Region

    ''' <summary>
    ''' Initialiser le formulaire
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' Localisation du formulaire
        Call Me.Formulaire_Localiser()

    End Sub

    ''' <summary>
    ''' Libellés du formulaire
    ''' </summary>
    Private Sub Formulaire_Localiser()

        ' Libellé du formulaire
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL")

        Me.btn_TesterSyntaxe.Text = g_Local.GetText(Asy.IdRes, "_#0865", "Tester la syntaxe")
        Me.btn_AfficherRequete.Text = g_Local.GetText(Asy.IdRes, "_#0950", "Voir la requête")

        Me.btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0368", "OK")

    End Sub

    ''' <summary>
    ''' Charger les données à afficher dans le formulaire
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Mode As eModeSaisie)

        ' Mode d'utilisation du formulaire (saisie, consultation, autre à préciser)
        _ModeSaisie = p_Mode

        ' In consultation mode the box is read-only and centred, and Annuler, relabelled Fermer,
        ' is the only visible action; other modes show OK and the syntax test.
        If _ModeSaisie = eModeSaisie.Consultation Then
            ' Consultation : Un seul bouton    
            Me.btn_OK.Visible = False
            Me.btn_TesterSyntaxe.Visible = False
            Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0367", "Fermer")

            ' Integer division centres the box on the client width. For example, a client width of 606
            ' gives (606 - 445) \ 2 = 80.
            Me.txt_ComplementSelect.Left = (Me.ClientSize.Width - Me.txt_ComplementSelect.Width) \ 2
            Me.txt_ComplementSelect.ReadOnly = True

        Else
            ' Lecture / Suppression : Tous les boutons            
            Me.btn_OK.Visible = True
            Me.btn_TesterSyntaxe.Visible = True
            Me.btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")

        End If

        ' The display button is hidden in both modes.
        Me.btn_AfficherRequete.Visible = False

        ' Requête & paramètres
        Me.txt_ComplementSelect.Text = _Chaine_SQL

        ' Le formulaire est chargé
        _FormulaireCharge = True

    End Sub

    ''' <summary>
    ''' Enregistrer une saisie de donnée
    ''' </summary>
    Private Function Formulaire_Saisie_Enregistrer(ByVal p_Confirmer As Boolean) As Boolean

        ' The detail shown on failure comes from App_Synchro.ErrorMsg, and the text box content is
        ' copied to _Chaine_SQL only when the test succeeds.
        If _App_Synchro.Tester_Syntaxe_Traitement(Me.txt_ComplementSelect.Text) Then
            _Chaine_SQL = Me.txt_ComplementSelect.Text()
            Return True
        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & _App_Synchro.ErrorMsg, vbCritical, "")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Runs the same syntax test as closing but only reports the result, so _Chaine_SQL is left
    ''' unchanged whatever the outcome.
    ''' </summary>
    Private Sub Action_Tester_Syntaxe()

        ' Tester la syntaxe SQL
        Dim l_Titre As String = g_Local.GetText(Asy.IdRes, "_#0867", "Test de syntaxe SQL.")
        Dim l_Result As Boolean

        ' The wait cursor is shown only while the test runs and is reset before the result message
        ' appears.
        Cursor.Current = Cursors.WaitCursor
        l_Result = _App_Synchro.Tester_Syntaxe_Traitement(Me.txt_ComplementSelect.Text)
        Cursor.Current = Cursors.Default

        Me.BringToFront()
        If l_Result Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), vbInformation, l_Titre)
        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbCrLf & vbCrLf & _App_Synchro.ErrorMsg, vbCritical, l_Titre)
        End If
    End Sub

    Private Sub Action_Afficher_Requete()

        Dim l_Titre As String = g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL")
        Dim l_Requete As String = ""

        ' Afficher la requête
        Me.BringToFront()

        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(l_Requete)

        MsgBox(l_Requete, vbInformation, l_Titre)
    End Sub
#End Region

End Class
