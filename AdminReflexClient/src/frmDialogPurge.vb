''' <summary>
''' Dialog asking for a purge date. The caller sets Titre, Text_Purge and Date_Purge, then calls
''' Formulaire_Configurer to copy them into the controls before showing it. OnClosing decides the
''' result: Escape or Cancel give Abort. Any other close, including OK or the close box, saves the
''' picked date into Date_Purge and returns OK. If saving ever reported failure, the close would be
''' cancelled and the form would stay open.
''' </summary>
Public Class frmDialogPurge

    ''' <summary>
    ''' Defaults to today unless the caller sets another date. It is overwritten from dat_Purge when
    ''' the form closes without Escape or Cancel.
    ''' </summary>
    Private _Date_Purge As Date = Today
    Private _Titre As String = ""
    Private _Text_Purge As String = ""
    Private _SaisieEnregistree As Boolean = False

    Private _Btn_OK_clic As Boolean = False
    Private _Btn_Escape_clic As Boolean = False

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Public Property Text_Purge() As String
        Get
            Return _Text_Purge
        End Get
        Set(ByVal Value As String)
            _Text_Purge = Value
        End Set
    End Property

    Public Property Titre() As String
        Get
            Return _Titre
        End Get
        Set(ByVal Value As String)
            _Titre = Value
        End Set
    End Property

    Public Property Date_Purge() As Date
        Get
            Return _Date_Purge
        End Get
        Set(ByVal Value As Date)
            _Date_Purge = Value
        End Set
    End Property


    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If

    End Sub


    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If _Btn_Escape_clic Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            'Enregistrer la saisie
            If Me.Base_Saisie_Enregistrer() Then
                ' _SaisieEnregistree was just set to True by Base_Saisie_Enregistrer, so this
                ' yields OK.
                Me.DialogResult = IIf(_SaisieEnregistree, Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Cancel)
            Else
                _Btn_OK_clic = False
                ' Cancelling the close keeps the dialog open when saving fails.
                e.Cancel = True
            End If
        End If

    End Sub


    Public Sub Formulaire_Configurer()

        Me.Text = _Titre
        lbl_Purge.Text = _Text_Purge
        dat_Purge.BoxDate = _Date_Purge

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0123", "Valider")
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0124", "Annuler")


    End Sub

    Private Function Base_Saisie_Enregistrer() As Boolean
        ' This is the only place the user's choice reaches Date_Purge.
        _Date_Purge = dat_Purge.BoxDate

        _SaisieEnregistree = True

        Return True

    End Function

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        _Btn_OK_clic = True
        ' Fermeture (DialogResult récupéré dans OnClosing)
        Me.Close()

    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' Reuses the Escape flag, so Cancel also ends with Abort rather than DialogResult.Cancel.
        _Btn_Escape_clic = True
        ' Fermeture (DialogResult récupéré dans OnClosing)
        Me.Close()

    End Sub

End Class
