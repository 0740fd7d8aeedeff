' Administers server databases from the admin form: it updates, compacts, describes, initialises,
' gives a main user to and drops the database selected in lst_Serveur_BasesLocales, and chains
' these steps into a one-pass demo setup. Most single operations first connect g_AppLayer as admin
' to the selected database, because later g_AppLayer calls act on whatever connection is current.
' Demo creation shares state through the form fields _ModeleBaseDemo and _ModeleBaseDemoParent,
' the _frmSynchro progress window and _BaseJustCreated, which the creation helpers fill. The demo
' steps must run in order: pick a model, create and describe the server base, load its tables and
' main user, create and declare the client base, load client tables, import cubes, then write user
' settings.
Imports CalreVo.Kernel

Imports ReflexClient.Constantes
Imports ReflexClient.AppLayer
Imports ReflexClient.SystemLayer
Imports ReflexCube

Partial Public Class frmMainAdmin
    Inherits System.Windows.Forms.Form

#Region "Gestion_Base_Serveur_1_MiseAJour"

    ''' <summary>
    ''' Connects to the selected base before updating it, since MiseAJourDataBase works on the
    ''' current g_AppLayer connection; any failure shows g_AppLayer.ErrorMsg and stops before the
    ''' list is refreshed.
    ''' </summary>
    Private Sub MettreAJourBaseLocale_Serveur()
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_Serveur_BasesLocales.SelectedItem) Then
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", New String() {lst_Serveur_BasesLocales.SelectedItem}) & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        SetWaitCursor()
        ' The cursor is reset before the error box so the user is not left with a wait cursor
        ' while the modal message is open.
        If Not g_AppLayer.MiseAJourDataBase() Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0105", "La mise à jour de la base de données serveur a échoué.") & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, "ReflexClient-Administration")
            Exit Sub
        End If
        SetDefaultCursor()

        MsgBox(g_Local.GetText(IdRes, "_#0100", "La mise à jour de la base a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")

        Me.Refresh()

        SetWaitCursor()
        ' Reloads the base list with the local user connection so the updated base shows its new
        ' state; DoEvents lets the list repaint before focus is given back to it.
        ActualiserListeBases(eConnexion.LocalUser)
        SetDefaultCursor()
        System.Windows.Forms.Application.DoEvents()

        lst_Serveur_BasesLocales.Focus()

    End Sub

#End Region

#Region "Gestion_Base_Serveur_2_Compactage"

    ''' <summary>
    ''' Compacts and reorganises or rebuilds indexes by database name without opening an admin
    ''' connection first; on failure only the layer's error text is shown.
    ''' </summary>
    Private Sub Compacter_BaseLocale_Serveur()
        SetWaitCursor()
        If g_AppLayer.ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes( _
                               lst_Serveur_BasesLocales.SelectedItem) Then

            MsgBox(g_Local.GetText(IdRes, "_#0210", "La compression et réorganisation de la base %1 s'est terminée avec succès.", _
                   New String() {lst_Serveur_BasesLocales.SelectedItem}), _
                   MsgBoxStyle.Information, "")
        Else
            MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "")
        End If

        Me.Refresh()
        SetDefaultCursor()

    End Sub

#End Region

#Region "Gestion_Base_Serveur_2_Info"

    Private Sub EnregistrerInfoBase_Serveur()
        ' Both text fields must be non-empty; a single space passes this check because only the
        ' length is tested.
        If txt_Serveur_BaseDescription.BoxText.Length = 0 OrElse _
            txt_Serveur_Organisation.BoxText.Length = 0 Then

            MsgBox(g_Local.GetText(IdRes, "_#0106", "Veuillez renseigner tous les champs avant d'enregistrer les informations de cette base."), _
                   MsgBoxStyle.OkOnly, "ReflexClient-Administration")

            Exit Sub
        End If

        ' Needs the CRM option or at least one checked cube, otherwise nothing would be enabled on
        ' the server.
        If chk_Serveur_OptionCRM.Checked = False AndAlso chklis_Serveur_Cubes.CheckedItems.Count = 0 Then

            MsgBox(g_Local.GetText(IdRes, "_#0201", "Au moins une option doit être cochée pour la création du serveur."), _
                   MsgBoxStyle.OkOnly, "ReflexClient-Administration")

            Exit Sub
        End If

        ' Consolidation and CRM are exclusive: when consolidation is ticked, CRM is unticked in
        ' the form before it is saved, so the saved CRM flag is False.
        If chk_Serveur_OptionConsolidation.Checked = True Then chk_Serveur_OptionCRM.Checked = False

        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_Serveur_BasesLocales.SelectedItem) Then
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", New String() {lst_Serveur_BasesLocales.SelectedItem}) & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, "")

            Exit Sub
        End If

        Me.Refresh()

        SetWaitCursor()

        ' These Sauvegarder calls write to the base connected just above, so they must come after
        ' the successful connection.
        g_AppLayer.SauvegarderBaseDescription(txt_Serveur_BaseDescription.BoxText)
        g_AppLayer.SauvegarderOrganisation(txt_Serveur_Organisation.BoxText)
        g_AppLayer.SauvegarderOptionCRM(chk_Serveur_OptionCRM.Checked)
        g_AppLayer.SauvegarderOptionConsolidation(chk_Serveur_OptionConsolidation.Checked)

        Cubes_Sauvegarder_Checklist_Serveur()

        ' Re-reads the saved values so the panel shows what was stored rather than what was typed.
        AfficherInfoBase_Serveur()

        SetDefaultCursor()
    End Sub

    ''' <summary>
    ''' Writes fixed demo metadata to the base currently connected in g_AppLayer: the same localized
    ''' label as description and organisation, CRM on, consolidation off and every cube option
    ''' enabled; it asks for no input and performs no validation.
    ''' </summary>
    Private Sub EnregistrerInfoBase_Demo()
        g_AppLayer.SauvegarderBaseDescription(g_Local.GetText(IdRes, "_#0188", "Base de démonstration"))
        g_AppLayer.SauvegarderOrganisation(g_Local.GetText(IdRes, "_#0188", "Base de démonstration"))
        g_AppLayer.SauvegarderOptionCRM(True)
        g_AppLayer.SauvegarderOptionConsolidation(False)
        Cubes_Sauvegarder_Toutes_Options_Serveur()
    End Sub

#End Region

#Region "Gestion_Base_Serveur_5_Destruction"

    ''' <summary>
    ''' Drop sequence: connect to the base to read its real name, ask twice (destruction dialog,
    ''' then Yes/No), delete its jobs, switch to master and drop it.
    ''' </summary>
    Private Sub SupprimerBase_Serveur()
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_Serveur_BasesLocales.SelectedItem) Then
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", New String() {lst_Serveur_BasesLocales.SelectedItem}) & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, "")

            Exit Sub
        End If

        ' The name to drop comes from the connected layer's Nom_BaseClient, not the list text, and
        ' is reused in the jobs deletion, the prompts and the DropDataBase call.
        Dim nom_base As String = g_AppLayer.Nom_BaseClient

        Dim frm_Dialog As New frmDialogDestruction
        frm_Dialog.Formulaire_Configurer(nom_base, True)
        ' The dialog is disposed on both the cancel and the confirm path.
        If frm_Dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            frm_Dialog.Dispose()
            Exit Sub
        End If
        frm_Dialog.Dispose()
        frm_Dialog = Nothing

        If MsgBox(g_Local.GetText(IdRes, "_#0198", "ATTENTION ! Etes-vous certain de vouloir DETRUIRE la base serveur %1 ?", New String() {nom_base}), _
                  MsgBoxStyle.YesNo, "ReflexClient-Administration") = MsgBoxResult.No Then

            Exit Sub
        End If

        ' Raised before the connection is closed; each failure path below puts it back to False
        ' before leaving.
        _ChargementListeEnCours = True
        ' Closes the current g_AppLayer connection to the base about to be dropped before the
        ' separate server object opens its own.
        g_AppLayer.Terminer()

        Dim x_base As New claAppBaseServeur(_oBag)
        ' If the server object cannot be opened the drop is abandoned and the info panel
        ' redisplays the selected base.
        If Not x_base.Initialize_ServeurLocal(lst_Serveur_BasesLocales.SelectedItem) Then
            _ChargementListeEnCours = False
            AfficherInfoBase_Serveur()
            SetDefaultCursor()
            Exit Sub
        End If

        'Suppression des jobs
        x_base.Delete_Liste_Jobs(nom_base)

        ' Terminated before dropping so this object keeps no connection to the database being
        ' destroyed.
        x_base.Terminate()

        ' SQL Server will not drop the database a session is using, so the admin connection moves
        ' to master; on failure it falls back to the local base connection.
        If g_AppLayer.Connexion_Admin_User_ReflexClient("master") = False Then
            _ChargementListeEnCours = False
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", New String() {"master"}) & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, g_Local.GetText(IdRes, "_#0114", "Connexion"))
            If g_AppLayer.Connexion_Base_Locale() = False Then
                MsgBox(g_AppLayer.ErrorMsg, _
                        MsgBoxStyle.Critical, g_Local.GetText(IdRes, "_#0114", "Connexion"))
                Exit Sub
            End If
            Exit Sub
        End If

        ' On a failed drop the application reconnects to its local base so the rest of the form
        ' keeps a working connection.
        If Not g_AppLayer.DropDataBase(nom_base) Then
            _ChargementListeEnCours = False
            If g_AppLayer.Connexion_Base_Locale() = False Then
                MsgBox(g_AppLayer.ErrorMsg, _
                        MsgBoxStyle.Critical, g_Local.GetText(IdRes, "_#0114", "Connexion"))
                Exit Sub
            End If
            Exit Sub
        End If

        ' Success path: the list is rebuilt so the dropped base disappears before the confirmation
        ' is shown.
        ActualiserListeBases(eConnexion.LocalUser)
        SetDefaultCursor()
        System.Windows.Forms.Application.DoEvents()

        lst_BasesLocales.Focus()


        MsgBox(g_Local.GetText(IdRes, "_#0006", "La base %1 a été détruite avec succès.", New String() {nom_base}), _
               MsgBoxStyle.Information, "ReflexClient-Administration")


    End Sub

#End Region

#Region "Gestion_Base_Serveur_3_Initialisation"

    ''' <summary>
    ''' Loads the server tables from a model folder under DataInitServer while _frmSynchro shows
    ''' progress driven by g_AppLayer's RafraichirFenetreProgression event.
    ''' </summary>
    Private Sub InitialiserContenu_BaseServeurLocale()
        Dim x_AppEnv As New claAppEnv(_oBag)

        SetWaitCursor()

        ' The handler is attached before loading and removed at the end on both outcomes, so
        ' progress events reach _frmSynchro only during this load.
        AddHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer

        _frmSynchro = New frmSynchro
        With _frmSynchro
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            .Show()
        End With

        Dim resultat_ok As Boolean

        ' SelectedIndex 0 is the "no model" entry and -1 means nothing selected; both load the
        ' "Defaut" model with an empty parent.
        If cbo_Serveur_Modeles.SelectedIndex < 1 Then 'Index 0 correspond à aucun modèle
            resultat_ok = g_AppLayer.InitDataTablesServer("\DataInitServer", "Defaut", "", chk_Serveur_OptionCRM.Checked)
        Else
            ' chargement de la base parent 

            Dim modele_parent As String = f_Construire_Nom_ModeleBaseParent(cbo_Serveur_Modeles.SelectedItem)

            resultat_ok = g_AppLayer.InitDataTablesServer("\DataInitServer", _
                                                      cbo_Serveur_Modeles.SelectedItem, _
                                                      modele_parent, _
                                                      chk_Serveur_OptionCRM.Checked)
        End If

        If resultat_ok = False Then
            SetDefaultCursor()
            ' A failure with an empty error text still gets a generic message; the wait cursor is
            ' set again afterwards so the cleanup below runs under it.
            If String.IsNullOrWhiteSpace(g_AppLayer.ErrorMsg) Then
                MsgBox("Internal error : InitDataTablesServer()", MsgBoxStyle.Exclamation, "")
            Else
                MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "")
            End If
            SetWaitCursor()
        End If

        If resultat_ok Then
            ' Environment setup only after a successful load: consolidation bases get
            ' Init_Consolidation, others have their first environment label set to the
            ' organisation text.
            If chk_Serveur_OptionConsolidation.Checked Then
                x_AppEnv.Init_Consolidation()
            Else
                x_AppEnv.Update_Lib_Env_1(txt_Serveur_Organisation.BoxText)
            End If
        End If

        RemoveHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer
        ' The progress window is closed and disposed here; a new one is created on the next call.
        _frmSynchro.Close()
        _frmSynchro.Dispose()
        System.Windows.Forms.Application.DoEvents()

        AfficherInfoBase_Serveur()

        SetDefaultCursor()
    End Sub

#End Region

#Region "Gestion_Base_Serveur_4_User"

    ''' <summary>
    ''' Opens the main-user dialog on the selected base; the server user tables are initialised only
    ''' if the dialog returns OK, and the info panel is refreshed either way.
    ''' </summary>
    Private Sub CreerUserPrincipal_Serveur()

        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_Serveur_BasesLocales.SelectedItem) Then
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", New String() {lst_Serveur_BasesLocales.SelectedItem}) & _
                    vbCrLf & g_AppLayer.ErrorMsg, _
                    MsgBoxStyle.Critical, "")

            Exit Sub
        End If

        Dim frm_Dialog As New frmDialogUserPrincipal
        With frm_Dialog
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            .Formulaire_Configurer(_oBag)

            If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                g_AppLayer.InitDataTablesServer_User1()
            End If
            .Dispose()

        End With


        AfficherInfoBase_Serveur()

    End Sub

#End Region

#Region "Base Demo"

    ''' <summary>
    ''' Demo variant of the table load: it uses the chosen demo model and parent, forces CRM on, and
    ''' then creates the main user without a dialog; it returns False on the first failing step.
    ''' </summary>
    Private Function InitialiserContenu_BaseServeurLocale_Demo() As Boolean

        ' The progress handler is removed on each of the three exit paths so it is not left
        ' attached after the demo steps.
        AddHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer

        Dim resultat_ok As Boolean

        ' The current g_AppLayer connection is the base just created by CreerDataBase_Serveur in
        ' the demo chain.
        resultat_ok = g_AppLayer.InitDataTablesServer("\DataInitServer", _
                                                      _ModeleBaseDemo, _
                                                      _ModeleBaseDemoParent, _
                                                      True)
        If Not resultat_ok Then
            RemoveHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer
            System.Windows.Forms.Application.DoEvents()
            If String.IsNullOrWhiteSpace(g_AppLayer.ErrorMsg) Then
                MsgBox("Internal error : InitDataTablesServer()", MsgBoxStyle.Critical, "")
            Else
                MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(IdRes, "_#0203", "Chargement des tables de la base serveur"))
            End If
            Return False
        End If

        ' Runs only after the tables loaded, since it populates user data in those tables.
        resultat_ok = g_AppLayer.InitDataTablesServer_User1()
        If Not resultat_ok Then
            RemoveHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer
            System.Windows.Forms.Application.DoEvents()
            If String.IsNullOrWhiteSpace(g_AppLayer.ErrorMsg) Then
                MsgBox("Internal error : InitDataTablesServer()", MsgBoxStyle.Critical, "")
            Else
                MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(IdRes, "_#0203", "Chargement des tables de la base serveur"))
            End If
            Return False
        End If

        RemoveHandler g_AppLayer.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppLayer
        System.Windows.Forms.Application.DoEvents()

        Return True
    End Function

#End Region

#Region "Créer une base demo"

    ''' <summary>
    ''' Runs the whole demo setup either automatically (started with the create-demo argument) or
    ''' after the user picks a model; each stage advances _frmSynchro from 10 to 100 and any failure
    ''' closes it, restores the cursor, re-enables the button and stops.
    ''' </summary>
    Private Sub CreerDataBase_Demo()
        Dim nom_base_serveur As String = ""
        Dim nom_base_locale As String = ""

        ' The argument flag is read once and cleared at once, so a later click on the button takes
        ' the interactive path.
        Dim execution_automatique As Boolean = g_WinLayer.Argument_Creer_BaseDemo
        g_WinLayer.Argument_Creer_BaseDemo = False
        btn_CreerBaseDemo.Enabled = False

        'Sélection automatique du modèle de base en mode auto
        If execution_automatique Then BaseDemo_Selectionner_Modele_Automatique()

        ' Automatic mode needs a model found by BaseDemo_Selectionner_Modele_Automatique; if none
        ' matched, _ModeleBaseDemo is "" and the model dialog is shown instead.
        If execution_automatique AndAlso _ModeleBaseDemo.Length > 0 Then

            Dim resultat As MsgBoxResult

            Dim titre As String = g_Local.GetText(IdRes, "_#0188", "Base de démonstration")

            resultat = MsgBox(g_Local.GetText(IdRes, "_#0189", "Voulez-vous lancer la création automatique d'une base de Démonstration ?"), _
                              MsgBoxStyle.YesNo, _
                              titre)



            If resultat <> MsgBoxResult.Yes Then
                btn_CreerBaseDemo.Enabled = True
                Exit Sub
            End If

        Else
            Dim frm_modele As New frmDialogModele

            ' Formulaire_Configurer returning False means the dialog could not be prepared, so the
            ' run is cancelled without showing it.
            If frm_modele.Formulaire_Configurer() Then
                If frm_modele.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    frm_modele.Dispose()
                    btn_CreerBaseDemo.Enabled = True
                    Exit Sub
                End If

                ' The parent is derived from the chosen name, e.g. "Alpha Beta Gamma" gives "Alpha
                ' Gamma" and a two-word name gives "".
                _ModeleBaseDemo = frm_modele.ModeleChoisi
                _ModeleBaseDemoParent = f_Construire_Nom_ModeleBaseParent(_ModeleBaseDemo)
                frm_modele.Dispose()
            Else
                frm_modele.Dispose()
                btn_CreerBaseDemo.Enabled = True
                Exit Sub
            End If
        End If

        SetWaitCursor()

        _frmSynchro = New frmSynchro

        With _frmSynchro
            .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            .Show()
        End With

        'modifie l'état de la progression
        _frmSynchro.ModifieEtatProgression1(10, _
                                            g_Local.GetText(IdRes, "_#0202", "Création d'une base serveur à partir du modèle : %1", New String() {_ModeleBaseDemo}))

        If Not CreerDataBase_Serveur(_eModeExecution.Automatique) Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        ' CreerDataBase_Serveur leaves the new base name in _BaseJustCreated; it is copied here
        ' because the client creation below overwrites that field.
        nom_base_serveur = _BaseJustCreated

        ' Description, organisation, options and cubes are written right after creation, before
        ' the tables are loaded.
        EnregistrerInfoBase_Demo()

        _frmSynchro.ModifieEtatProgression1(20, _
                                            g_Local.GetText(IdRes, "_#0203", "Chargement des tables de la base serveur"))

        If Not InitialiserContenu_BaseServeurLocale_Demo() Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        _frmSynchro.ModifieEtatProgression1(30, _
                                            g_Local.GetText(IdRes, "_#0204", "Création d'une base client"))

        If Not CreerDataBase_Client(_eModeExecution.Automatique) Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        nom_base_locale = _BaseJustCreated

        _frmSynchro.ModifieEtatProgression1(40, _
                                            g_Local.GetText(IdRes, "_#0205", "Actualisation des listes de bases"))

        ActualiserListeBases_Demo(nom_base_locale)

        _frmSynchro.ModifieEtatProgression1(50, _
                                            g_Local.GetText(IdRes, "_#0206", "Déclaration de la base client sur le serveur"))

        ' The declaration reads these form fields, so they are filled with the new server host and
        ' base, the current Windows user as owner, not owner-only and not ERP.
        txt_SrvHost.BoxText = txt_Serveur_Host.BoxText
        txt_SrvBase.BoxText = nom_base_serveur
        txt_Owner.BoxText = System.Environment.UserName
        chk_OwnerOnly.Checked = False
        chk_BaseERP.Checked = False


        If Not DeclarerBaseSurServeur(_eModeExecution.Automatique, nom_base_locale) Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        _frmSynchro.ModifieEtatProgression1(60, _
                                            g_Local.GetText(IdRes, "_#0207", "Chargement des tables de la base client"))

        ' Loads the client tables after the client base has been declared on the server.
        If Not InitialiserBaseLocale(_eModeExecution.Automatique) Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        _frmSynchro.ModifieEtatProgression1(75, _
                                            g_Local.GetText(IdRes, "_#0208", "Chargement des tables cubes"))
        ' Cube import needs both bases in place; it reads the model folders chosen at the start.
        If Not BaseDemo_Importer_Cubes() Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            SetDefaultCursor()
            btn_CreerBaseDemo.Enabled = True
            Exit Sub
        End If

        _frmSynchro.ModifieEtatProgression1(90, _
                                            g_Local.GetText(IdRes, "_#0072", "Initialisation de la configuration utilisateur"))

        ' The demo login and preferences are written and the new client base is recorded as the
        ' last used base.
        BaseDemo_Initialiser_Settings_User(nom_base_locale)

        Dim appCubeTemp As claAppCubeAbstract
        ' A synthesis cube is created only to refresh its configurable columns once settings
        ' exist.
        appCubeTemp = ReflexCube.claAppCubeProvider.NewCube(_oBag, 1, eTypeCube.Synthese, False, False)
        appCubeTemp.Update_Colonnes_Configurables(Nothing)

        ' In interactive mode the progress window closes now; in automatic mode it stays open to
        ' show 100% before the client is launched.
        If Not execution_automatique Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
        End If
        ActualiserListeBases(eConnexion.AdminUser)

        SetDefaultCursor()


        btn_CreerBaseDemo.Enabled = True
        System.Windows.Forms.Application.DoEvents()

        If execution_automatique Then
            _frmSynchro.ModifieEtatProgression1(100, g_Local.GetText(IdRes, "_#0107", "La création de la base de DEMONSTRATION est terminée."))

            ' Keeps the completion message visible for two seconds before the window closes and
            ' the client starts.
            System.Threading.Thread.Sleep(2000)
            _frmSynchro.Close()
            _frmSynchro.Dispose()

            Formulaire_Lancer_ReflexClient()

        Else
            MsgBox(g_Local.GetText(IdRes, "_#0097", "La création de la base %1 a été réalisée avec succès.", New String() {nom_base_locale}), _
                   MsgBoxStyle.Information, _
                   "ReflexClient-Administration")

            lst_BasesLocales.Focus()
            lst_BasesLocales.Select()
            AfficherInfoBase()

        End If

    End Sub

    ''' <summary>
    ''' Chooses the demo model from the DataInitServer subfolders, skipping any whose name starts
    ''' with "defaut"; it clears both model fields first so "" means nothing was found.
    ''' </summary>
    Private Sub BaseDemo_Selectionner_Modele_Automatique()
        ' SortedList orders the folder names, and in the loop below the last matching name in that
        ' order wins.
        Dim liste As New SortedList
        _ModeleBaseDemo = ""
        _ModeleBaseDemoParent = ""

        Dim chemin_modeles As String = System.Windows.Forms.Application.StartupPath & "\DataInitServer"

        Dim nom_repertoire As String
        For Each nom_repertoire In My.Computer.FileSystem.GetDirectories(chemin_modeles)

            nom_repertoire = System.IO.Path.GetFileName(nom_repertoire)

            If nom_repertoire.ToLower.StartsWith("defaut") Then
                Continue For
            End If
            liste.Add(nom_repertoire, nom_repertoire)
        Next

        If liste.Count = 0 Then
            MsgBox("Internal error : unable to find any model in the '\DataInitServer' subdirectory", _
                   MsgBoxStyle.Critical, _
                   "ReflexClient-Administration")
            Exit Sub
        End If


        For Each nom_repertoire In liste.Values
            ' French takes names without an underscore; other languages take names ending in "_"
            ' plus the language code. With folders "Defaut", "Commerce" and "Commerce_en" and
            ' language "en", "Commerce_en" is chosen; with "fr", "Commerce".
            If g_Local.Language = "fr" Then
                If nom_repertoire.LastIndexOf("_") = -1 Then
                    _ModeleBaseDemo = nom_repertoire
                    _ModeleBaseDemoParent = f_Construire_Nom_ModeleBaseParent(_ModeleBaseDemo)
                End If
            Else
                If nom_repertoire.ToLower.EndsWith("_" & g_Local.Language) Then
                    _ModeleBaseDemo = nom_repertoire
                    _ModeleBaseDemoParent = f_Construire_Nom_ModeleBaseParent(_ModeleBaseDemo)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces the global user object, then saves demo login and sync preferences: ERP sync off,
    ''' CRM sync on, automatic cube start disabled.
    ''' </summary>
    Private Sub BaseDemo_Initialiser_Settings_User(ByVal p_nom_base_cliente As String)

        g_AppUser = New claAppUser(_oBag)

        With g_AppLayer.UserBaseSettings

            .Save_Login("demo", "demo")
            .Pref_Synchronisation_ERP = False
            .Pref_Synchronisation_CRM_Active = True
            .Pref_Synchronisation_CUBE_Auto_Start_Disabled = True
            ' The base day date comes from the registry key, with the minimum date in ISO form as
            ' the default when the key is absent.
            .Set_Date_jour_base(g_AppLayer.Registre_Lire_Cle("autosync_date_jour_base", DateTimeToISO(Constantes.ctDATE_MIN)))

            .Save_Preferences()
        End With

        ' Records the new client base as the last base in the user's global settings.
        _oBag.UserGlobalSettings.Save_LastBase(p_nom_base_cliente)

    End Sub

    ''' <summary>
    ''' Imports the cube data of the demo model from XML, with up to two fallback folders, then its
    ''' cube configuration; Id_Env is held at 1 during import and set back to 0 on every exit.
    ''' </summary>
    Private Function BaseDemo_Importer_Cubes() As Boolean

        Dim repertoire_import As String
        Dim repertoire_parent1 As String
        Dim repertoire_parent2 As String

        repertoire_import = System.Windows.Forms.Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemo

        ' With a parent, the second folder is the parent and the first is the parent name cut at
        ' its last underscore, e.g. "Alpha Gamma_en" gives "Alpha Gamma"; without an underscore
        ' the first folder is "".
        If Not String.IsNullOrWhiteSpace(_ModeleBaseDemoParent) Then
            repertoire_parent2 = System.Windows.Forms.Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemoParent

            'Donnée spécifique du parent
            If _ModeleBaseDemoParent.LastIndexOf("_") > -1 Then
                repertoire_parent1 = System.Windows.Forms.Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemoParent.Remove(_ModeleBaseDemoParent.LastIndexOf("_"))
            Else
                repertoire_parent1 = ""
            End If

        Else
            ' Without a parent, the first folder is the model name cut at its last underscore,
            ' e.g. "Commerce_en" gives "Commerce", and the second is "".
            repertoire_parent2 = ""

            'Donnée spécifique du modèle
            If _ModeleBaseDemo.LastIndexOf("_") > -1 Then
                repertoire_parent1 = System.Windows.Forms.Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemo.Remove(_ModeleBaseDemo.LastIndexOf("_"))
            Else
                repertoire_parent1 = ""
            End If
        End If

        _oBag.UserInfo.Id_Env = 1
        ' The cube is built while Id_Env is 1, so it works on that environment.
        _App_Cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, eTypeCube.Synthese, False, False)

        If _App_Cube Is Nothing Then
            _oBag.UserInfo.Id_Env = 0
            Return False
        End If


        ' Progress from the cube import is routed to the progress window only for the length of
        ' the import.
        AddHandler _App_Cube.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppCube

        If Not _App_Cube.ImportXML_Donnees(repertoire_import, repertoire_parent1, repertoire_parent2) Then
            RemoveHandler _App_Cube.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppCube
            System.Windows.Forms.Application.DoEvents()

            _oBag.UserInfo.Id_Env = 0
            MsgBox(g_Local.GetText(IdRes, "_#0236", "L'initialisation du poste client s'est terminée en erreur !") & vbCrLf & _
                                   _App_Cube.ErrorMsg, _
                    MsgBoxStyle.Critical, "")


            Return False
        End If

        'Charge le fichier config.xml
        BaseDemo_Importer_Config_XML(repertoire_import, repertoire_parent2)

        ' Runs after data and config are loaded.
        _App_Cube.Initialiser_Base_Demo_VersionERP()

        RemoveHandler _App_Cube.RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression_AppCube
        System.Windows.Forms.Application.DoEvents()

        _oBag.UserInfo.Id_Env = 0
        Return True
    End Function

    ''' <summary>
    ''' Uses the model folder's config_cube.xml, else the parent folder's; if neither exists it
    ''' returns quietly without changing the cube configuration.
    ''' </summary>
    Private Sub BaseDemo_Importer_Config_XML(ByVal p_Repertoire As String, ByVal p_Repertoire_parent As String)
        ' Import config XML
        Dim ds_CubeData As New DataSet
        Dim nom_fichier As String

        'Charge le fichier config.xml du modèle
        nom_fichier = p_Repertoire & "\config_cube.xml"

        If Not My.Computer.FileSystem.FileExists(nom_fichier) Then
            If Not String.IsNullOrWhiteSpace(p_Repertoire_parent) Then
                'Charge le fichier config.xml du parent
                nom_fichier = p_Repertoire_parent & "\config_cube.xml"
                If Not My.Computer.FileSystem.FileExists(nom_fichier) Then
                    Return
                End If
            Else
                Return
            End If
        End If

        ' A read failure is shown with the file path and ends the import with no config applied.
        Try
            ds_CubeData.ReadXml(nom_fichier)
        Catch ex As Exception
            MsgBox(g_Local.GetText(IdRes, "_#0181", "Echec de l'import XML de la configuration.") & vbCr & _
                g_Local.GetText(IdRes, "_#0179", "Fichier") & " : " & nom_fichier & vbCr & _
                ex.Message, MsgBoxStyle.Critical, "")
            Exit Sub
        End Try

        ' The dataset is handed to the cube before ImportXML_Config_Complete, which then applies
        ' it.
        _App_Cube.ds_Export_Config = ds_CubeData
        _App_Cube.ImportXML_Config_Complete()

    End Sub

    ''' <summary>
    ''' Returns the first and last space-separated words of the model name, e.g. "Alpha Beta Gamma"
    ''' gives "Alpha Gamma"; a name with fewer than three words gives "", meaning no parent.
    ''' </summary>
    Private Function f_Construire_Nom_ModeleBaseParent(ByVal p_ModeleBaseDemo As String) As String
        Dim retour As String = ""

        If p_ModeleBaseDemo.IndexOf(" ") > -1 Then
            Dim tab() As String = p_ModeleBaseDemo.Split(" "c)
            If tab.Length >= 3 Then
                retour = tab(0) & " " & tab(tab.GetUpperBound(0))
            End If
        End If

        Return retour
    End Function

#End Region


End Class
