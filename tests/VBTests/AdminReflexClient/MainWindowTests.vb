Imports System.Reflection
Imports AdminReflexClient

Public Class MainWindowTests

    Private Shared Function Boutons(ByVal p_Parent As Control) As IEnumerable(Of Button)
        Return p_Parent.Controls.OfType(Of Button)().Concat(p_Parent.Controls.Cast(Of Control)().SelectMany(AddressOf Boutons))
    End Function

    ' What each button of the two tabs comes to with no SQL Server here: the text of the first
    ' message it gives. The panel buttons of a base are clicked as they would be once it is shown.
    Private Shared ReadOnly Attendus As New Dictionary(Of String, String) From {
        {"btn_CreerBase", "La création de la base  de données a échoué."},
        {"btn_CreerBaseDemo", "Internal error : unable to find the '\DataInitServer' subdirectory."},
        {"btn_SupprimerBase", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_AnnulerCreationBase", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_DeclarerBase", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_MajBaseClient", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_TesterConnexionServeur", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_AdminClient", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_AdminServeur", "Erreur dans la connexion sur la base : ReflexClient_Essai"},
        {"btn_CompacterClient", "Internal Error Shrink Base : ReflexClient_Essai"},
        {"btn_Serveur_CreerBase", "La création de la base  de données a échoué."},
        {"btn_Serveur_SupprimerBase", "Erreur dans la connexion sur la base : ReflexServeur_Essai"},
        {"btn_Serveur_AnnulerCreationBase", "Erreur dans la connexion sur la base : ReflexServeur_Essai"},
        {"btn_Serveur_RestauBase", "L'initialisation du conteneur de bases Reflex a échoué."},
        {"btn_Serveur_EnregistrerInfoBase", "Erreur dans la connexion sur la base : ReflexServeur_Essai"},
        {"btn_Serveur_UserPrincipal", "Erreur dans la connexion sur la base : ReflexServeur_Essai"},
        {"btn_Serveur_MajBase", "Erreur dans la connexion sur la base : ReflexServeur_Essai"},
        {"btn_Serveur_InitialiserBase", "DataInitServer"},
        {"btn_CompacterServeur", "ReflexServeur_Essai"}}

    ' Reached with no connected base, these two stop in the application layer's own classes: the
    ' rebuild reads the registry of a base that is not open, the server window's change list is
    ' built from hidden SQL.
    Private Shared ReadOnly Atteints As New Dictionary(Of String, String) From {
        {"btn_InitialiserBaseClient", "claAppSynchroCRM.Reconstruction_Complete_du_Client"},
        {"btn_Serveur_AdminServeur", "claAppModif..ctor"}}

    <Fact>
    Public Sub TheMainWindowShowsBothTabsAndEachButtonReachesItsCall()
        Dim lStart As New List(Of String)
        Dim lFenetre = FenetrePrincipale(lStart)
        Try
            ' The licence refused, the list of the bases could not be read: both said, then the window.
            Assert.StartsWith("[frmAProposDe]", lStart(0))
            Assert.Contains("La mise à jour de la liste des bases a échouée.", lStart(1))
            Assert.Equal({"ong_AdminBaseClient", "ong_AdminBaseServeur"}, lFenetre.ongr_Admin.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
            Assert.True(lFenetre.btn_CreerBase.Visible)
            Assert.Empty(Fenetres(Sub() lFenetre.ongr_Admin.SelectedTab = lFenetre.ong_AdminBaseServeur))
            Assert.True(lFenetre.btn_Serveur_CreerBase.Visible)

            ' A base of each kind, as the server would list them, then the fields the buttons check.
            lFenetre.lst_BasesLocales.Items.Add("ReflexClient_Essai")
            lFenetre.lst_BasesLocales.SelectedIndex = 0
            lFenetre.lst_Serveur_BasesLocales.Items.Add("ReflexServeur_Essai")
            lFenetre.lst_Serveur_BasesLocales.SelectedIndex = 0
            lFenetre.txt_SrvHost.BoxText = "serveur"
            lFenetre.txt_SrvBase.BoxText = "ReflexServeur_Essai"
            lFenetre.txt_Owner.BoxText = "dupont"
            lFenetre.txt_Serveur_BaseDescription.BoxText = "Essai"
            lFenetre.txt_Serveur_Organisation.BoxText = "Essai"
            lFenetre.chk_Serveur_OptionCRM.Checked = True

            Dim lBoutons = lFenetre.ongr_Admin.TabPages.Cast(Of TabPage).SelectMany(AddressOf Boutons).ToList()
            Assert.Equal(Attendus.Count + Atteints.Count, lBoutons.Count)
            For Each lBouton In lBoutons
                If Atteints.ContainsKey(lBouton.Name) Then
                    Dim lErreur = Assert.Throws(Of TargetInvocationException)(Sub() Cliquer(lBouton))
                    Assert.Contains(Atteints(lBouton.Name), lErreur.InnerException.StackTrace)
                Else
                    Dim lVues = Cliquer(lBouton).Where(Function(v) Not v.StartsWith("Voulez-vous")).ToList()
                    Assert.True(lVues.Count > 0 AndAlso lVues(0).Contains(Attendus(lBouton.Name)), lBouton.Name & ": " & String.Join(" | ", lVues))
                End If
            Next

            Assert.StartsWith("[frmAProposDe]", Cliquer(lFenetre.btn_APropos).Single())
            Cliquer(lFenetre.btn_Fermer)
            Assert.True(lFenetre.IsDisposed)
        Finally
            lFenetre.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheClientAndServerAdministrationWindowsOpen()
        ' Shown as the main window creates them; with no server their configuration cannot run, and
        ' the main window then disposes of them, as here.
        For Each lForm As Form In {New frmAdminClient, CType(New frmAdminServeur, Form)}
            Using lForm
                lForm.Show()
                Dim lOnglets = lForm.Controls.OfType(Of TabControl).Single()
                Assert.True(lOnglets.Visible AndAlso lOnglets.TabPages.Count >= 6)
                Assert.Contains(Boutons(lForm), Function(b) b.Name = "btn_Fermer" AndAlso b.Visible)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TheDestructionDialogOpensOnAnnulerSoEnterKeepsTheBase()
        ' The user presses Enter as soon as it opens: the button that has the focus is clicked.
        Dim lBouton As String = ""
        Dim lResultat As DialogResult
        Using lDialogue As New frmDialogDestruction
            lDialogue.Formulaire_Configurer("ReflexClient_Essai", False)
            Fenetres(Sub() lResultat = lDialogue.ShowDialog(),
                     p_Pilote:=Sub(f)
                                   lBouton = If(f.ActiveControl Is Nothing, "", f.ActiveControl.Name)
                                   If TypeOf f.ActiveControl Is Button Then CType(f.ActiveControl, Button).PerformClick() Else f.Close()
                               End Sub)
        End Using
        Assert.Equal("btn_Annuler", lBouton)
        Assert.Equal(DialogResult.Cancel, lResultat)
    End Sub

End Class
