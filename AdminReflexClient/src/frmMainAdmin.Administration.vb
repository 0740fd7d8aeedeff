' Administration actions of the main admin form: testing a client base's server connection,
' rebuilding the local client base, destroying a client base, opening the client and server admin
' dialogs, showing a local server base with its setup wizard, and creating or restoring a server
' database. Nearly every routine first points the shared g_AppLayer at a base with
' Connexion_Admin_User_ReflexClient and only then reads or writes that base's registry values.
' _AppSynchro is created for a single operation and set back to Nothing at the end.
' AfficherInfoBase_Serveur fills the server panel and then calls InitAssistantBaseServeur, which
' decides which wizard step is shown.
Imports System.Windows.Forms
Imports CalreVo.Kernel
Imports CalreVo.Common
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexClient.AccessData
Imports ReflexClient
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Threading
Imports VSCubeTools

Partial Public Class frmMainAdmin
    Inherits System.Windows.Forms.Form

#Region "Private_Declarations"
#End Region

#Region "Fonctions_Themes"
    ''' <summary>
    ''' Checks the three server fields and refuses a host that names the local machine. It then
    ''' connects to the selected local base, saves the server settings and runs a full server test.
    ''' On success it copies the server's description and organisation locally, and the options too
    ''' when Registry_Id_base is -1.
    ''' </summary>
    Private Sub TesterConnexionServeur()
        Dim s_Host_minus As String
        Dim bRes As Boolean
        Dim bConnexionReussie As Boolean = False

        ' The host is trimmed only after this check, so the check tests raw lengths.
        If txt_SrvHost.BoxText.Length = 0 OrElse _
           txt_SrvBase.BoxText.Length = 0 OrElse _
           txt_Owner.BoxText.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0086", "Veuillez renseigner tous les champs avant de tester la connexion.") _
                   , MsgBoxStyle.OkOnly, "ReflexClient-Administration")
            Exit Sub
        End If

        ' The trimmed host is written back into the box, so every later save and message uses the
        ' value without surrounding spaces.
        txt_SrvHost.BoxText = txt_SrvHost.BoxText.Trim
        s_Host_minus = txt_SrvHost.BoxText.ToLower
        If s_Host_minus.StartsWith("local") Or s_Host_minus.StartsWith("(local)") Or s_Host_minus.StartsWith(".") _
        Or s_Host_minus.StartsWith("127.0.0.1") Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0102", "Le nom de la machine ne peut pas être '%1'.", txt_SrvHost.BoxText) _
                   , MsgBoxStyle.OkOnly, "ReflexClient-Administration")
            Exit Sub
        End If

        SetWaitCursor()
        ' On failure the cursor is restored before the message, which appends g_AppLayer.ErrorMsg.
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(CStr(lst_BasesLocales.SelectedItem)) Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", CStr(lst_BasesLocales.SelectedItem)) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            Exit Sub
        End If

        ' With no instance in the host, the named instance is tried first. For example, "SRV01" is
        ' saved as "SRV01\SQLEXPRESS_VSW" and given the short test (False, False). If that test
        ' fails, "SRV01" is saved bare. A host such as "SRV01\PROD" is saved unchanged.
        If txt_SrvHost.BoxText.IndexOf("\") = -1 Then
            g_AppLayer.SauvegarderInfoBase(txt_SrvHost.BoxText & "\SQLEXPRESS_VSW", _
                                           txt_SrvBase.BoxText, _
                                           txt_Owner.BoxText, _
                                           chk_OwnerOnly.Checked, _
                                           txt_CliBaseDescription.BoxText, _
                                           False)

            ' This instance is used only for the probe and is replaced below.
            _AppSynchro = New claAppSynchroCRM(_oBag, True)
            bRes = _AppSynchro.Tester_Connexion_Serveur(False, False)

            If Not bRes Then
                g_AppLayer.SauvegarderInfoBase(txt_SrvHost.BoxText, _
                                              txt_SrvBase.BoxText, _
                                              txt_Owner.BoxText, _
                                              chk_OwnerOnly.Checked, _
                                              txt_CliBaseDescription.BoxText, _
                                              False)
            End If
        Else
            g_AppLayer.SauvegarderInfoBase(txt_SrvHost.BoxText, _
                                         txt_SrvBase.BoxText, _
                                         txt_Owner.BoxText, _
                                         chk_OwnerOnly.Checked, _
                                         txt_CliBaseDescription.BoxText, _
                                         False)
        End If

        ' A new instance is built after the final save and receives the licence cube list before
        ' the full test (True, True).
        _AppSynchro = New claAppSynchroCRM(_oBag, True)
        _AppSynchro.Liste_Cube_Licence = g_AppLayer.Liste_Cube_Licence
        bRes = _AppSynchro.Tester_Connexion_Serveur(True, True)

        If bRes Then

            MsgBox(g_Local.GetText(Asy.IdRes, "_#0259", "La connexion avec le serveur a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")
            bConnexionReussie = True
            g_AppLayer.SauvegarderBaseDescription(_AppSynchro.Srv_Base_Description)
            g_AppLayer.SauvegarderOrganisation(_AppSynchro.Srv_Organisation)
            ' The CRM and consolidation options and the cube options are copied from the server
            ' only when Registry_Id_base is -1. For any other id, the local options are left as
            ' they are.
            If g_AppLayer.Registry_Id_base = -1 Then
                g_AppLayer.SauvegarderOptionCRM(_AppSynchro.Registry_Srv_Option_CRM)
                g_AppLayer.SauvegarderOptionConsolidation(_AppSynchro.Registry_Srv_Option_Consolidation)
                Cubes_Copier_Options_Serveur()
            End If
        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0281", "La connexion avec le serveur n'a pas pu être réalisée.") & vbCrLf & _AppSynchro.ErrorMsg, MsgBoxStyle.Information, "ReflexClient-Administration")
        End If

        ' AfficherInfoBase reloads the form fields from the base, so the current chk_BaseERP state
        ' is kept across the call and put back afterwards.
        Dim bOwnerOnly As Boolean = chk_BaseERP.Checked
        AfficherInfoBase()
        chk_BaseERP.Checked = bOwnerOnly

        ' The environment combobox is reloaded only after a successful test on a base whose id is
        ' -1.
        If bConnexionReussie AndAlso (g_AppLayer.Registry_Id_base = -1) Then
            Formulaire_Charger_Combobox_Environnement()
        End If

        _AppSynchro = Nothing
        SetDefaultCursor()
    End Sub

    ''' <summary>
    ''' Rebuilds the local client base through Reconstruction_Complete_du_Client and returns its
    ''' result. Only automatic mode opens a progress window, copies the model external measures and
    ''' shows the success message. A failure is reported in every mode.
    ''' </summary>
    Private Function InitialiserBaseLocale(p_ModeExecution As _eModeExecution) As Boolean
        Dim bRes As Boolean
        Dim repModeles As String = ""
        Dim repReflexClient As String

        SetWaitCursor()

        'Récupération du repertoire "Mes Documents" pour y copier les mesures externes
        Try
            ' The target folder is Documents\<localised "Mes Programmes">\ReflexClient. If the
            ' special folder cannot be read, the function returns False before any synchronisation
            ' object exists.
            repReflexClient = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\" + g_Local.GetText(Asy.IdRes, "_#0187", "Mes Programmes") + "\ReflexClient"
        Catch ex As Exception
            SetDefaultCursor()
            MsgBox("Internal Error : " & ex.Message, MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End Try

        _AppSynchro = New claAppSynchroCRM(_oBag, True)
        _AppSynchro.Liste_Cube_Licence = g_AppLayer.Liste_Cube_Licence
        ' Progress events go to RafraichirFenetreSynchro. The handler is removed after the rebuild
        ' so the released instance no longer calls into the form.
        AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf RafraichirFenetreSynchro

        ' The progress window and the model copies exist only in automatic mode. In other modes
        ' only a failure is reported. The caller's progress window (the demo base creation) is
        ' given back once this one is closed.
        Dim frmAppelant As frmSynchro = _frmSynchro
        If p_ModeExecution = _eModeExecution.Automatique Then
            _frmSynchro = New frmSynchro

            With _frmSynchro
                .StartPosition = FormStartPosition.CenterScreen
                .Show()
            End With
        End If
        ' The rebuild runs in every mode, and bRes decides the messages below.
        bRes = _AppSynchro.Reconstruction_Complete_du_Client(False)

        If bRes AndAlso p_ModeExecution = _eModeExecution.Automatique Then

            ' Progress is set to 95 before the model folders are copied, which are the last steps.
            _frmSynchro.ModifieEtatProgression1(95, g_Local.GetText(Asy.IdRes, "_#0209", "Chargement des modèles"))

            ' The parent model is copied before the demo model. Because CopyDirectory overwrites,
            ' a file present in both, such as x.csv, ends up as the demo model's version.
            If Not String.IsNullOrWhiteSpace(_ModeleBaseDemoParent) Then
                repModeles = Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemoParent & "\models"
                Copier_Dossier_Mesures_Externes(repModeles, repReflexClient)
            End If

            repModeles = Application.StartupPath & "\DataInitServer\" & _ModeleBaseDemo & "\models"
            Copier_Dossier_Mesures_Externes(repModeles, repReflexClient)

        End If

        AfficherInfoBase()

        RemoveHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf RafraichirFenetreSynchro

        ' The window opened here is closed and disposed, and _frmSynchro gets back the caller's
        ' window, which may be Nothing.
        If p_ModeExecution = _eModeExecution.Automatique Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            _frmSynchro = frmAppelant
        End If

        ' Lets the form repaint once the progress window has gone, before the message box blocks.
        Application.DoEvents()
        SetDefaultCursor()

        If bRes Then
            If p_ModeExecution = _eModeExecution.Automatique Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0235", "L'initialisation du poste client s'est terminée avec succès."), MsgBoxStyle.Information, "")
            End If
        Else
            ' The failure message appends the session report from _AppSynchro, which is still set
            ' at this point.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0236", "L'initialisation du poste client s'est terminée en erreur !") & Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
        End If

        _AppSynchro = Nothing
        InitialiserBaseLocale = bRes

    End Function

    ''' <summary>
    ''' Destroys the selected client base. It connects to the base, asks for two confirmations,
    ''' deactivates or deletes the base's record on the server, switches to master, drops the
    ''' database, deletes its settings file and reloads the base list.
    ''' </summary>
    Private Sub SupprimerBase_Cliente()
        Dim lId_Base As Integer
        Dim sNomBase As String
        Dim frmDestruction As frmDialogDestruction
        Dim oBaseServeur As claAppBaseServeur

        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(CStr(lst_BasesLocales.SelectedItem)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", CStr(lst_BasesLocales.SelectedItem)) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        ' The id and name are captured while connected to the base, because the later steps move
        ' g_AppLayer to master and the name is still needed for the drop.
        lId_Base = g_AppLayer.Registry_Id_base
        sNomBase = g_AppLayer.Nom_BaseClient
        oBaseServeur = New claAppBaseServeur(_oBag)

        frmDestruction = New frmDialogDestruction
        frmDestruction.Formulaire_Configurer(sNomBase, False)
        If frmDestruction.ShowDialog <> Windows.Forms.DialogResult.OK Then
            frmDestruction.Dispose()
        Else
            frmDestruction.Dispose()

            ' The destruction goes ahead unless the answer is No.
            If Not (MsgBox(g_Local.GetText(Asy.IdRes, "_#0211", "ATTENTION ! Etes-vous certain de vouloir DETRUIRE la base cliente %1 ?", sNomBase) _
                 , MsgBoxStyle.YesNo, "ReflexClient-Administration") = MsgBoxResult.No) Then

                Me.Refresh()
                SetWaitCursor()

                ' The flag is set before the list changes and is cleared on each early exit below.
                _ChargementListeEnCours = True

                ' The server record is touched only for a positive id whose remote init succeeds.
                ' An initialised base is deactivated and any other is deleted. With id 0 or -1 the
                ' server is skipped and only the local drop happens.
                If lId_Base > 0 AndAlso oBaseServeur.Initialize_Depuis_ClientDistant(True) Then
                    If g_AppLayer.Base_Initialisee Then
                        oBaseServeur.Desactiver_BaseCliente(lId_Base)
                    Else
                        oBaseServeur.Supprimer_BaseCliente(lId_Base)
                    End If

                    oBaseServeur.Terminate()
                End If

                g_AppLayer.Terminer()

                ' The drop is issued from master, so the app layer is not connected to the base
                ' being removed.
                If Not g_AppLayer.Connexion_Admin_User_ReflexClient("master") Then

                    _ChargementListeEnCours = False
                    SetDefaultCursor()
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", "master") _
                            & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))

                    ' After a failure, Connexion_Base_Locale is tried so the app is left with a
                    ' connection. Its error is shown only if that also fails.
                    If Not g_AppLayer.Connexion_Base_Locale Then
                        MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
                    End If
                    Exit Sub
                End If

                If Not g_AppLayer.DropDataBase(sNomBase) Then

                    _ChargementListeEnCours = False
                    SetDefaultCursor()
                    If Not g_AppLayer.Connexion_Base_Locale Then
                        MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
                    End If
                    Exit Sub
                End If

                ' The settings file is loaded by base name so that Kill_File_Of_Base deletes that
                ' base's file.
                g_AppLayer.UserBaseSettings.Load_File_Of_Base(sNomBase)
                g_AppLayer.UserBaseSettings.Kill_File_Of_Base()

                ' The list is rebuilt in admin mode, so the destroyed base no longer appears.
                ActualiserListeBases(eConnexion.Admin)

                SetDefaultCursor()

                Application.DoEvents()
                lst_BasesLocales.Focus()

                MsgBox(g_Local.GetText(Asy.IdRes, "_#0006", "La base %1 a été détruite avec succès.", sNomBase), MsgBoxStyle.Information, "ReflexClient-Administration")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the external_measures folder that sits beside a models folder into the localised
    ''' "Mesures externes" folder under the target. For example, "...\DataInitServer\Demo\models"
    ''' gives the source "...\DataInitServer\Demo\external_measures". A missing source does nothing,
    ''' and a copy error is shown but not raised, so the caller carries on.
    ''' </summary>
    Private Sub Copier_Dossier_Mesures_Externes(p_Repertoire_Source_Models As String, p_repertoire_cible_ReflexClient As String)
        Dim source As String
        Dim cible As String

        source = p_Repertoire_Source_Models.Replace("models", "external_measures")
        cible = p_repertoire_cible_ReflexClient + "\" + g_Local.GetText(Asy.IdRes, "_#0261", "Mesures externes")
        If My.Computer.FileSystem.DirectoryExists(source) Then
            Try
                If Not My.Computer.FileSystem.DirectoryExists(cible) Then
                    My.Computer.FileSystem.CreateDirectory(cible)
                End If
                ' Overwrite is True, so existing files in the target are replaced.
                My.Computer.FileSystem.CopyDirectory(source, cible, True)
            Catch ex As Exception
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0262", "Une erreur a été rencontrée pendant la copie des fichiers de mesures externes : %1", ex.Message), MsgBoxStyle.Critical, Me.Text)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Connects to the selected base, asks for the super-user password, and opens frmAdminClient
    ''' modally if it configures. Afterwards the list is reloaded if the dialog dropped a base, and
    ''' the base info is always redisplayed.
    ''' </summary>
    Private Sub AdministrationClient()
        Dim frmAdmin As frmAdminClient

        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(CStr(lst_BasesLocales.SelectedItem)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", CStr(lst_BasesLocales.SelectedItem)) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        ' The password is asked only after the connection succeeds, and it is given no server
        ' object.
        If Not SaisiePassword_SuperUser(eConnexion.Admin, Nothing, Nothing) Then
            Exit Sub
        End If

        frmAdmin = New frmAdminClient

        If Not frmAdmin.Formulaire_Configurer(_oBag, g_AppLayer) Then
            frmAdmin.Dispose()
            Exit Sub
        End If

        frmAdmin.ShowDialog()
        Me.Refresh()

        If frmAdmin.Flag_Base_droppee Then
            SetWaitCursor()

            ActualiserListeBases(eConnexion.Admin)

            SetDefaultCursor()
            Me.Refresh()
        End If

        AfficherInfoBase()
        frmAdmin.Dispose()
        frmAdmin = Nothing

    End Sub

    ''' <summary>
    ''' In local-server mode the client connection is skipped and the dialog receives the host and
    ''' base name from the server tab. Otherwise it receives the selected client base name.
    ''' </summary>
    Private Sub AdministrationServeur(p_Serveur_Local As Boolean)
        Dim frmAdmin As frmAdminServeur

        If Not p_Serveur_Local AndAlso Not g_AppLayer.Connexion_Admin_User_ReflexClient(CStr(lst_BasesLocales.SelectedItem)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", CStr(lst_BasesLocales.SelectedItem)) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        frmAdmin = New frmAdminServeur

        If p_Serveur_Local Then
            frmAdmin.Host_ServeurLocal = txt_Serveur_Host.BoxText
            frmAdmin.NomBase_ServeurLocal = txt_Serveur_NomBase.BoxText
        Else
            frmAdmin.NomBase_Client = CStr(lst_BasesLocales.SelectedItem)
        End If

        If Not frmAdmin.Formulaire_Configurer(_oBag, p_Serveur_Local) Then
            frmAdmin.Dispose()
            Exit Sub
        End If

        ' The password prompt needs frmAdmin.App_Serveur, so it must follow Formulaire_Configurer.
        ' Each exit disposes the dialog.
        If Not SaisiePassword_SuperUser(eConnexion.AdminServeur, frmAdmin.App_Serveur, Nothing) Then
            frmAdmin.Dispose()
            Exit Sub
        End If


        frmAdmin.ShowDialog()
        Me.Refresh()

        If frmAdmin.Flag_Base_droppee Then
            SetWaitCursor()

            ActualiserListeBases(eConnexion.Admin)

            SetDefaultCursor()
            Me.Refresh()
        End If

        ' The server panel is refreshed only in local mode and when the licence allows server
        ' creation.
        If p_Serveur_Local AndAlso _oBag.UserLicence.Option_Creation_Serveur Then
            AfficherInfoBase_Serveur()
        End If

        frmAdmin.Dispose()
        frmAdmin = Nothing

    End Sub

    ''' <summary>
    ''' Fills the server panel for the selected server base, or hides the panel when there is
    ''' nothing to show or the connection fails.
    ''' </summary>
    Private Sub AfficherInfoBase_Serveur()
        Try
            ' An empty list, no selection, or any exception while reading the list hides the
            ' panel.
            If g_AppLayer.ListeBasesServeur.Count = 0 OrElse lst_Serveur_BasesLocales.SelectedIndex = -1 Then
                Pan_Serveur_InfoBase.Visible = False
                Exit Sub
            End If
        Catch
            Pan_Serveur_InfoBase.Visible = False
            Exit Sub
        End Try

        ' This connection switches g_AppLayer to the server base, and the registry values read
        ' below come from that base.
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(CStr(lst_Serveur_BasesLocales.SelectedItem)) Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", CStr(lst_Serveur_BasesLocales.SelectedItem)) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Pan_Serveur_InfoBase.Visible = False
            Exit Sub
        End If

        txt_Serveur_NomBase.BoxText = CStr(lst_Serveur_BasesLocales.SelectedItem)
        txt_Serveur_BaseDescription.BoxText = g_AppLayer.Registry_Srv_Base_Description
        txt_Serveur_Organisation.BoxText = g_AppLayer.Registry_Srv_Organisation
        txt_Serveur_VersionBase.BoxText = g_AppLayer.Registry_Version_Base

        chk_Serveur_OptionCRM.Checked = g_AppLayer.Registry_Srv_Option_CRM
        chk_Serveur_OptionConsolidation.Checked = g_AppLayer.Registry_Srv_Option_Consolidation

        Cubes_Charger_Checklist_Serveur()

        InitAssistantBaseServeur()

        Pan_Serveur_InfoBase.Visible = True

    End Sub

    ''' <summary>
    ''' Puts every wizard control into a locked, hidden state, then runs checks in order and stops
    ''' at the first that matches: version result -1, version result 1, no description, base not
    ''' initialised, no main user. Only a base that passes all five enables server admin and shows
    ''' the success label.
    ''' </summary>
    Private Sub InitAssistantBaseServeur()
        Dim bHaveDescription As Boolean
        Dim oUser As New claAppUser(_oBag)

        bHaveDescription = (g_AppLayer.Registry_Srv_Base_Description.Length <> 0)

        btn_Serveur_EnregistrerInfoBase.Visible = False
        btn_Serveur_AnnulerCreationBase.Visible = False
        btn_Serveur_SupprimerBase.Visible = True
        btn_Serveur_RestauBase.Visible = True
        lbl_Serveur_EnregistrerInfoBase.Visible = False
        txt_Serveur_BaseDescription.Enabled = False
        txt_Serveur_Organisation.Enabled = False
        chk_Serveur_OptionCRM.Enabled = False
        chk_Serveur_OptionConsolidation.Enabled = False
        chklis_Serveur_Cubes.SelectedIndex = -1
        chklis_Serveur_Cubes.Enabled = False
        Lbl_Serveur_InitialiserBase.Visible = False
        btn_Serveur_InitialiserBase.Visible = False
        cbo_Serveur_Modeles.Visible = False
        btn_Serveur_UserPrincipal.Visible = False
        lbl_Serveur_MajBase.Visible = False
        btn_Serveur_MajBase.Visible = False
        lbl_Serveur_BaseSup.Visible = False
        lbl_Serveur_BaseInstalleeAvecSucces.Visible = False
        btn_Serveur_AdminServeur.Enabled = False
        btn_Serveur_RestauBase.Enabled = False
        btn_CompacterServeur.Enabled = False

        'Version Super sup ?
        If StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = -1 Then
            ' With result -1, only the label is shown. Restore and compact stay disabled because
            ' this exit comes before they are enabled.
            lbl_Serveur_BaseSup.Visible = True
            Exit Sub
        End If
        ' Reached for any comparison result other than -1.
        btn_Serveur_RestauBase.Enabled = True
        btn_CompacterServeur.Enabled = True

        'Version Inf ?
        If StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
            ' With result 1, an initialised base offers the update button, and any other base
            ' offers only cancelling its creation.
            lbl_Serveur_MajBase.Visible = True
            If g_AppLayer.Base_Initialisee Then
                btn_Serveur_MajBase.Visible = True
            Else
                btn_Serveur_AnnulerCreationBase.Visible = True
            End If
            Exit Sub
        End If

        'SIP
        If Not bHaveDescription Then
            ' With no description, the base is still at the information step. The fields are
            ' unlocked, the options follow the licence with consolidation unchecked, and every
            ' cube is pre-checked.
            btn_Serveur_EnregistrerInfoBase.Visible = True
            btn_Serveur_AnnulerCreationBase.Visible = True
            btn_Serveur_SupprimerBase.Visible = False
            btn_Serveur_RestauBase.Visible = False
            lbl_Serveur_EnregistrerInfoBase.Visible = True
            txt_Serveur_BaseDescription.Enabled = True
            txt_Serveur_Organisation.Enabled = True
            chk_Serveur_OptionCRM.Enabled = _oBag.UserLicence.Option_CRM
            chk_Serveur_OptionConsolidation.Enabled = _oBag.UserLicence.Option_Consolidation
            chklis_Serveur_Cubes.Enabled = True
            chk_Serveur_OptionCRM.Checked = _oBag.UserLicence.Option_CRM
            chk_Serveur_OptionConsolidation.Checked = False
            For i As Integer = 0 To chklis_Serveur_Cubes.Items.Count - 1
                chklis_Serveur_Cubes.SetItemChecked(i, True)
            Next

            Exit Sub
        End If

        'Base initialisée ?
        If Not g_AppLayer.Base_Initialisee Then
            ' Step 2: the model combo is loaded so a model can be chosen to initialise the base.
            Lbl_Serveur_InitialiserBase.Visible = True
            btn_Serveur_InitialiserBase.Visible = True
            btn_Serveur_AnnulerCreationBase.Visible = True
            btn_Serveur_SupprimerBase.Visible = False
            btn_Serveur_RestauBase.Visible = False
            Lbl_Serveur_InitialiserBase.Text = g_Local.GetText(Asy.IdRes, "_#0199", "Etape 2 : Nous allons maintenant initialiser ce serveur à partir du modèle de base") & " :"
            Serveur_Charger_Combo_Modeles()
            cbo_Serveur_Modeles.Visible = True
            Exit Sub
        End If

        'User principal existe ?
        If Not oUser.User_Env_1_Existe() Then
            ' Step 3 reuses the same label with other text and shows the main-user button.
            Lbl_Serveur_InitialiserBase.Visible = True
            btn_Serveur_UserPrincipal.Visible = True
            btn_Serveur_AnnulerCreationBase.Visible = True
            btn_Serveur_SupprimerBase.Visible = False
            btn_Serveur_RestauBase.Visible = False
            Lbl_Serveur_InitialiserBase.Text = g_Local.GetText(Asy.IdRes, "_#0212", "Etape 3 : Nous allons maintenant créer l'utilisateur principal") & " :"
            Exit Sub
        End If

        ' All checks passed, so the base is complete.
        btn_Serveur_AdminServeur.Enabled = True
        lbl_Serveur_BaseInstalleeAvecSucces.Visible = True

    End Sub

    ''' <summary>
    ''' Creates a server database and reconnects to it to record its version and creation info.
    ''' Automatic mode adds a confirmation, a success message and a list reload. Other modes report
    ''' only errors. The function returns False at the first failed step.
    ''' </summary>
    Private Function CreerDataBase_Serveur(p_ModeExecution As _eModeExecution) As Boolean
        Dim sNomBase As String
        Dim bConnexionOK As Boolean

        ' outil de création
        If p_ModeExecution = _eModeExecution.Automatique Then
            If MsgBox(g_Local.GetText(Asy.IdRes, "_#0104", "Voulez-vous vraiment créer une nouvelle base locale serveur ?") _
                    , MsgBoxStyle.YesNo, "ReflexClient-Administration") <> MsgBoxResult.Yes Then
                Return False
            End If
            ' The wait cursor is set here only in automatic mode.
            SetWaitCursor()
        End If


        Me.Refresh()

        ' The created name is read from Nom_BaseCree, both in the error message and below.
        If Not g_AppLayer.CreateDataBase(eConnexion.AdminServeur) Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0096", "La création de la base %1 de données a échoué.", g_AppLayer.Nom_BaseCree) _
                   & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        If p_ModeExecution = _eModeExecution.Automatique Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0097", "La création de la base %1 a été réalisée avec succès.", g_AppLayer.Nom_BaseCree) _
                , MsgBoxStyle.Information, "ReflexClient-Administration")
            SetWaitCursor()
        End If

        sNomBase = g_AppLayer.Nom_BaseCree
        ' The new name is kept in _BaseJustCreated for use elsewhere in the form.
        _BaseJustCreated = sNomBase

        'Attendre un peu, car des fois pb de demande de password...
        Thread.Sleep(2000)
        ' Reconnects by name after the pause, and both saves below act on this connection.
        bConnexionOK = g_AppLayer.Connexion_Admin_User_ReflexClient(sNomBase)

        If Not bConnexionOK Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0098", "Erreur dans la re-connexion sur la base : %1", sNomBase) _
                    & vbCrLf & g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        g_AppLayer.Sauvegarder_Version_Base()
        g_AppLayer.Sauvegarder_Infos_CreationBase()

        If p_ModeExecution = _eModeExecution.Automatique Then

            ' The list is rebuilt in server mode and focus moves to the host box.
            ActualiserListeBases(eConnexion.AdminServeur)

            SetDefaultCursor()
            System.Windows.Forms.Application.DoEvents()
            txt_Serveur_Host.Focus()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Restores the selected server base from a backup file. It records the backup folder through a
    ''' server object opened on the base, reopens that object on master, then picks a file, asks for
    ''' confirmation and restores. Each exit path ends with AfficherInfoBase_Serveur, which
    ''' reconnects g_AppLayer.
    ''' </summary>
    Private Sub RestaurerDataBase_Serveur()
        Dim frmPicker As frmPickerSauvegarde
        Dim oBaseAppServeur As claAppBaseServeur

        Dim fDialog As System.Windows.Forms.FolderBrowserDialog

        Dim sRepertoire_Copie_Fichiers As String

        frmPicker = New frmPickerSauvegarde
        fDialog = New FolderBrowserDialog

        SetWaitCursor()

        ' The app layer is disconnected first so that only the server object works with the base
        ' during the restore.
        g_AppLayer.Terminer()

        oBaseAppServeur = New claAppBaseServeur(_oBag)
        If Not oBaseAppServeur.Initialize_ServeurLocal(CStr(lst_Serveur_BasesLocales.SelectedItem)) Then
            AfficherInfoBase_Serveur()
            SetDefaultCursor()
            Exit Sub
        End If

        With fDialog
            .Description = g_Local.GetText(Asy.IdRes, "_#0154", "Choisissez le répertoire de stockage de vos fichiers de sauvegarde") & " :"
            ' The dialog starts at the stored backup folder, and the chosen folder is saved back
            ' before the switch to master.
            .SelectedPath = oBaseAppServeur.Srv_Sauvegarde_Dossier
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                .Dispose()
                oBaseAppServeur.Terminate()
                AfficherInfoBase_Serveur()
                SetDefaultCursor()
                Exit Sub
            End If

            .Dispose()
            sRepertoire_Copie_Fichiers = .SelectedPath
            oBaseAppServeur.Enregistrer_SauvegardeDossier(sRepertoire_Copie_Fichiers)
        End With

        oBaseAppServeur.Terminate()

        ' The restore is issued from master, not from the base being restored.
        If Not oBaseAppServeur.Initialize_ServeurLocal("master") Then
            oBaseAppServeur.Terminate()
            AfficherInfoBase_Serveur()
            SetDefaultCursor()
            Exit Sub
        End If

        SetDefaultCursor()

        With frmPicker
            ' The picker receives the folder and base name, and the file it returns is passed to
            ' RestoreBase.
            .Formulaire_Configurer(sRepertoire_Copie_Fichiers, CStr(lst_Serveur_BasesLocales.SelectedItem))
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                .Dispose()
            Else
                .Dispose()
                Me.Refresh()

                ' The restore runs only on an explicit Yes, and the cursor is reset afterwards.
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0251", "ATTENTION ! Etes-vous certain de vouloir RESTAURER la base serveur %1 ?", CStr(lst_Serveur_BasesLocales.SelectedItem)) _
                    , MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ReflexClient-Administration") = MsgBoxResult.Yes Then

                    SetWaitCursor()

                    oBaseAppServeur.RestoreBase(CStr(lst_Serveur_BasesLocales.SelectedItem), sRepertoire_Copie_Fichiers, .Fichier_Choisi)

                    SetDefaultCursor()

                End If
            End If
        End With

        oBaseAppServeur.Terminate()
        AfficherInfoBase_Serveur()

    End Sub


#End Region


End Class
