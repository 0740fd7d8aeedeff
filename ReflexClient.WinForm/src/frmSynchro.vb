' Provides a progress window that other code drives through public fields and two delegates. A
' caller either sets the fields and calls ModifieEtatProgression, or invokes
' Delegate_Attente_Progression with a state text and a percentage. Delegate_Attente_Fermer closes
' the window. On Load the form signals EventHandle(0), so a thread waiting on that handle learns
' the window exists. The cancel button only raises ArretDemande, which the driving code can read
' to stop its work.
Imports System.Threading
Imports System.Windows.Threading

Public Class frmSynchro

#Region "Variables - propriétés"

    Public Delegate Sub Delegate_Attente()
    Public Delegate Sub Delegate_Attente_2args(ByVal arg1 As String, ByVal arg2 As Integer)

    ''' <summary>
    ''' A value of -1 hides the form. Any other value goes into bar_ProgressionSynchro.Value, which
    ''' throws ArgumentOutOfRangeException outside the bar's Minimum to Maximum range.
    ''' </summary>
    Public PourcentageProgression As Integer = 0
    Public ChaineCompteurProgressionSynchro As String = ""
    Public EtatProgression As String = ""
    Public TitreProgression As String = ""
    Public AfficherBoutonAnnuler As Boolean = False
    Public ArretDemande As Boolean = False

    ''' <summary>
    ''' Only element 0 is used, and it is set once the form loads.
    ''' </summary>
    Public EventHandle() As EventWaitHandle

    Public Delegate_Attente_Progression As Delegate_Attente_2args
    Public Delegate_Attente_Fermer As Delegate_Attente
#End Region

#Region "Construction/destruction"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().


        Formulaire_Initialiser()

    End Sub
#End Region

#Region "Méthodes - fonctions"
    Public Sub ModifieEtatProgression()

        ' Hiding rather than closing keeps the form available for a later update that shows it
        ' again.
        If PourcentageProgression = -1 Then
            Me.Hide()
            Exit Sub
        End If


        lbl_TitreProgression.Text = TitreProgression
        lbl_TexteEtatSynchro.Text = EtatProgression
        txt_PourcentageProgressionSynchro.Text = (PourcentageProgression) & " %"
        bar_ProgressionSynchro.Value = PourcentageProgression
        txt_ChaineCompteurProgressionSynchro.Text = ChaineCompteurProgressionSynchro

        ' The form is shown only while hidden. Refresh and DoEvents repaint it and process pending
        ' messages, including cancel clicks, while the caller keeps the UI thread busy.
        If Not Me.Visible Then Show()

        Me.Refresh()
        Application.DoEvents()

    End Sub
    Private Sub Formulaire_Initialiser()

        Formulaire_Localiser()

        ' The delegates are bound in the constructor, so they can be handed out before the form is
        ' shown.
        Delegate_Attente_Progression = AddressOf f_Delegate_Progression
        Delegate_Attente_Fermer = AddressOf f_Delegate_Fermer

    End Sub

    Private Sub frmCubeAttente_Load(sender As Object, e As EventArgs) Handles Me.Load
        If EventHandle IsNot Nothing Then
            ' Setting the handle releases the thread waiting for the form to load.
            EventHandle(0).Set()
        End If
    End Sub

#End Region

#Region "Gestion des delegates"
        'cette méthode qui sera appelée par claVBCube par l'intermediaire d'un delegate
        Private Sub f_Delegate_Fermer()
        Me.Close()
        End Sub

        'cette méthode qui sera appelée par claVBCube par l'intermediaire d'un delegate
        Private Sub f_Delegate_Progression(ByVal p_Etat As String, ByVal p_Pourcentage As Integer)
            EtatProgression = p_Etat
            PourcentageProgression = p_Pourcentage
            ' The title and the counter text are left unchanged, and only the state and the
            ' percentage are replaced before the display is refreshed.
            ModifieEtatProgression()
        End Sub

#End Region

#Region "Initialisations"

        ''' <summary>
        ''' Configuration des contrôles.
        ''' </summary>
        Public Sub Formulaire_Configurer()

            lbl_TitreProgression.Text = TitreProgression
            lbl_TexteEtatSynchro.Text = EtatProgression
            txt_PourcentageProgressionSynchro.Text = ""
            bar_ProgressionSynchro.Value = 0
            txt_ChaineCompteurProgressionSynchro.Text = ""
            ' Clears any earlier cancel request and re-enables the button, so each new run starts
            ' uncancelled.
            ArretDemande = False
            btn_Annuler.Enabled = True

            If Not AfficherBoutonAnnuler Then
                ' Without a cancel option, the height is set to 30 pixels past the button's bottom
                ' edge and the button is hidden.
                Me.Height = btn_Annuler.Bottom + 30
                btn_Annuler.Visible = False
                btn_Annuler.Enabled = True
            End If
        End Sub
    Private Sub Formulaire_Localiser()
        btn_Annuler.Text = g_Local.GetText(Asy.IdRes, "_#0426", "Annuler")
    End Sub


#End Region

#Region "Evènements"
    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        ' The button is disabled so the request is made only once. It only sets ArretDemande and
        ' shows a waiting text, and nothing here stops the running work.
        btn_Annuler.Enabled = False
        EtatProgression = g_Local.GetText(Asy.IdRes, "_#0685", "Annulation en cours") & "..."
        lbl_TexteEtatSynchro.Text = EtatProgression
        ArretDemande = True
    End Sub
#End Region


End Class
