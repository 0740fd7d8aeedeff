Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube

Partial Public Class frmMainAdmin
    Inherits System.Windows.Forms.Form

#Region "Gestion des cubes"

    ' --------------------------------------------------------
    ' ----------- ONGLET CUBES - Côté Serveur ----- ----------
    ' --------------------------------------------------------
    Private Sub Cubes_Charger_Checklist_Serveur()

        Dim i As Integer
        ' Item i of chklis_Serveur_Cubes stands for Liste_Cube_Licence(i), so the checklist must
        ' hold exactly these cubes in the same order. With fewer items, SetItemChecked throws.
        For i = 0 To claAppCubeProvider.Liste_Cube_Licence.Count - 1
            If g_AppLayer.Liste_Cube_Serveur.Contains(claAppCubeProvider.Liste_Cube_Licence(i)) Then
                chklis_Serveur_Cubes.SetItemChecked(i, True)
            Else
                chklis_Serveur_Cubes.SetItemChecked(i, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes an auto-sync flag for every licensed cube, both checked and unchecked, using the same
    ''' index pairing as Cubes_Charger_Checklist_Serveur.
    ''' </summary>
    Private Sub Cubes_Sauvegarder_Checklist_Serveur()

        Dim i As Integer

        For i = 0 To claAppCubeProvider.Liste_Cube_Licence.Count - 1
            If chklis_Serveur_Cubes.GetItemChecked(i) Then
                g_AppLayer.Sauvegarder_AutoSync_Options_Cube(claAppCubeProvider.Liste_Cube_Licence(i), True)
            Else
                g_AppLayer.Sauvegarder_AutoSync_Options_Cube(claAppCubeProvider.Liste_Cube_Licence(i), False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Turns auto-sync on for every available cube (Liste_Cube_Dispo), not just the licensed ones,
    ''' and ignores the checklist.
    ''' </summary>
    Private Sub Cubes_Sauvegarder_Toutes_Options_Serveur()

        Dim i As Integer
        For i = 0 To claAppCubeProvider.Liste_Cube_Dispo.Count - 1
            g_AppLayer.Sauvegarder_AutoSync_Options_Cube(claAppCubeProvider.Liste_Cube_Dispo(i), True)
        Next
    End Sub

    ''' <summary>
    ''' Reads _AppSynchro, so it must run while a claAppSynchroCRM instance is alive.
    ''' DeclarerBaseSurServeur calls it before releasing that instance.
    ''' </summary>
    Private Sub Cubes_Copier_Options_Serveur()

        Dim l_ModeSync As Boolean

        ' Every available cube gets an explicit value, so a cube missing on the server is switched
        ' off on the client rather than left as it was.
        For Each l_TypeCube As eTypeCube In claAppCubeProvider.Liste_Cube_Dispo
            If _AppSynchro.Liste_Cube_Serveur.Contains(l_TypeCube) Then
                ' Le cube est activé sur la base serveur, on l'active donc également dans
                ' les options de synchronisation du client
                l_ModeSync = True
            Else
                ' Le cube n'est pas activé sur la base serveur
                l_ModeSync = False
            End If

            g_AppLayer.Sauvegarder_AutoSync_Options_Cube(l_TypeCube, l_ModeSync)

        Next

    End Sub


#End Region

#Region "Gestion des bases - coté client"

    ' ------------------------------------------------------
    ' ----------- ONGLET BASES - Coté Client ----- ----------
    ' ------------------------------------------------------

    Private Sub AfficherInfoBase()

        Dim l_FlagConnexion As Boolean

        Try
            ' Any exception while reading the base list or the selection hides the details panel
            ' instead of propagating.
            If g_AppLayer.ListeBasesClient.Count = 0 OrElse lst_BasesLocales.SelectedIndex = -1 Then
                Pan_InfoBase.Visible = False
                Exit Sub
            End If
        Catch
            Pan_InfoBase.Visible = False
            Exit Sub
        End Try

        l_FlagConnexion = g_AppLayer.Connexion_Admin_User_ReflexClient(lst_BasesLocales.SelectedItem)

        If Not l_FlagConnexion Then
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", lst_BasesLocales.SelectedItem) + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical)
            Pan_InfoBase.Visible = False
            Exit Sub
        End If

        ' Saisie des informations
        txt_NomBase.BoxText = lst_BasesLocales.SelectedItem
        txt_CliBaseDescription.BoxText = g_AppLayer.Registry_Cli_Base_Description
        txt_SrvHost.BoxText = g_AppLayer.Registry_Srv_Host
        txt_SrvBase.BoxText = g_AppLayer.Registry_Srv_Base
        txt_SrvBaseDescription.BoxText = g_AppLayer.Registry_Srv_Base_Description
        txt_SrvOrganisation.BoxText = g_AppLayer.Registry_Srv_Organisation

        If g_AppLayer.Registry_Id_base = -1 Then
            txt_IdBase.BoxText = ""
        Else
            txt_IdBase.BoxText = g_AppLayer.Registry_Id_base
        End If

        ' Utilisateur Reflex propriétaire de la base déclarée sur le serveur
        txt_Owner.BoxText = g_AppLayer.Registry_Cli_Owner
        chk_OwnerOnly.Checked = g_AppLayer.Registry_Cli_OwnerOnly

        ' Détermination de la base client déclarée sur le serveur : Base standard ou Base ERP
        chk_BaseERP.Checked = (g_AppLayer.Registry_Cli_Type <> "standard")

        txt_VersionBase.BoxText = g_AppLayer.Registry_Version_Base
        txt_VersionBaseCube.BoxText = g_AppLayer.Registry_Version_Base_Cube

        ' --- Gestion des options -----------------------------
        ' Option Consolidation
        chk_Client_OptionConsolidation.Checked = g_AppLayer.Registry_Srv_Option_Consolidation
        pan_Client_OptionConsolidation.Visible = g_AppLayer.Registry_Srv_Option_Consolidation
        rad_Client_Passerelle_Consolidation.Checked = (g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.eBaseConsolidation_Passerelle)
        rad_Client_Client_Consolidation.Checked = (g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.eBaseConsolidation_ClientConso)

        ' Option CRM
        chk_Client_OptionCRM.Checked = g_AppLayer.Registry_Srv_Option_CRM

        ' --- Gestion des cubes -------------------------------
        Cubes_Charger_Checklist_Client()
        '-----------------------------------
        ' Affichage des informations
        '-----------------------------------
        Dim l_BaseDeclaree As Boolean

        ' Registry_Id_base = -1 marks a base not yet declared on the server. Once declared, the
        ' server host, base, owner and type fields are locked.
        l_BaseDeclaree = (g_AppLayer.Registry_Id_base <> -1)

        txt_SrvHost.Enabled = Not l_BaseDeclaree
        txt_SrvBase.Enabled = Not l_BaseDeclaree
        txt_CliBaseDescription.Enabled = Not l_BaseDeclaree
        txt_Owner.Enabled = Not l_BaseDeclaree
        chk_OwnerOnly.Enabled = Not l_BaseDeclaree
        chk_BaseERP.Enabled = Not l_BaseDeclaree

        ' Initialisation des champs serveur à partir du host client
        If txt_SrvHost.BoxText.Length = 0 Then
            ' The server host defaults to the client host only when no server host is stored.
            txt_SrvHost.BoxText = txt_CliHost.BoxText
        End If

        ' Par défaut le propriétaire de la nouvelle base est le login windows
        If txt_Owner.BoxText.Length = 0 Then
            ' A base with no stored owner defaults to the Windows login and is not restricted to
            ' that owner.
            txt_Owner.BoxText = System.Environment.UserName
            chk_OwnerOnly.Checked = False
        End If

        ' Bloquage des check box "Option CRM et option consolidation"
        chk_Client_OptionCRM.Enabled = False
        chk_Client_OptionConsolidation.Enabled = False

        ' Initialisation des zones relatives aux environnements
        _flag_cbo_environnement_unique_active = False
        ' These environment zones are reset on every call, so state left by the previously
        ' selected base does not carry over to this one.
        txt_Env_Unique.BoxText = ""
        txt_Env_Unique.Visible = False
        txt_Env_Unique.BoxBackColor = txt_Owner.BoxBackColor
        txt_Env_Unique.Enabled = False
        cbo_Env_Unique.Visible = False

        If l_BaseDeclaree Then

            ' La base est déclarée sur le serveur aussi le Env_Unique est forcément renseigné
            ' Lecture de la valeur de l'id_env unique et du libellé associé
            If g_AppLayer.Registry_Id_Env_Unique > 0 Then
                txt_Env_Unique.BoxText = g_AppLayer.Registry_Id_Env_Unique & " - " & g_AppLayer.Get_Lib_Env_Unique
            Else
                txt_Env_Unique.BoxText = g_Local.GetText(IdRes, "_#0289", "Environnement non défini")
                If chk_Client_OptionConsolidation.Checked = False Then
                    txt_Env_Unique.BoxBackColor = System.Drawing.Color.LightSalmon
                End If
            End If

            txt_Env_Unique.Visible = True

            ' --- Option 'Sync_ERP' --- toujours désactivée
            chk_SyncERP.Enabled = False

            ' --- On récupère la valeur enregistrée dans le registry qui ne peut être modifiée que par l'option
            ' "Registre complet" de l'assistant.
            chk_SyncERP.Checked = g_AppLayer.Registry_Cli_Sync_ERP

            ' Pas de modification possible des caractéristiques de la base qd celle-ci est déclarée sur le serveur
            pan_Client_OptionConsolidation.Enabled = False

        Else

            ' --- Gestion des environnements

            If chk_Client_OptionConsolidation.Checked = False Then
                ' The combo is shown here, but its items come from
                ' Formulaire_Charger_Combobox_Environnement, which also makes it editable.
                cbo_Env_Unique.Visible = True
            Else
                ' La zone de texte txt_Env_Unique est utilisée pour afficher la phrase "Environnement non défini"
                txt_Env_Unique.BoxText = g_Local.GetText(IdRes, "_#0289", "Environnement non défini")
                txt_Env_Unique.Visible = True
            End If


            ' --- Option 'Sync_ERP'
            ' La case CRM doit être validée - pas de passerelle consolidation
            chk_SyncERP.Enabled = g_AppLayer.Registry_Srv_Option_CRM
            ' --- la case ne peut pas avoir de valeur avant la déclaration sur le serveur
            chk_SyncERP.Checked = False

            ' Runs after the CRM-based Enabled value and overrides it: Sync ERP stays available
            ' only when CRM is on and the base is not ERP.
            Formulaire_Agencer_Client_ERP()

            ' Modifications des caractéristiques de la base possibles
            pan_Client_OptionConsolidation.Enabled = True

        End If

        ' The client cube list is display-only on this panel.
        chklis_Client_Cubes.SelectedIndex = -1
        chklis_Client_Cubes.Enabled = False

        InitAssistantBaseClient()

        Pan_InfoBase.Visible = True
    End Sub

    ''' <summary>
    ''' Reads _AppSynchro.dsListeEnv, so a claAppSynchroCRM instance must exist. A consolidating
    ''' base gets no environment list.
    ''' </summary>
    Public Sub Formulaire_Charger_Combobox_Environnement()

        If chk_Client_OptionConsolidation.Checked = False Then
            ' Initialisation de la liste des id_env ( Cas de la base non consolidante )
            cbo_Env_Unique.ClearKeys()
            For Each l_Row As ReflexClient.Common.dsEnv0.crmp_envRow In _AppSynchro.dsListeEnv.crmp_env.Rows
                ' Ids of 0 or below are skipped. The "id - libellé" text matches the format shown
                ' for a declared base.
                If l_Row.id_env > 0 Then
                    cbo_Env_Unique.AddKey(l_Row.id_env & " - " & l_Row.lib_env, l_Row.id_env)
                End If
            Next
            cbo_Env_Unique.SelectFirstItem()
            _flag_cbo_environnement_unique_active = True
            Formulaire_Agencer_Environnement()
        End If

    End Sub

    Public Sub Formulaire_Agencer_Environnement()
        If _flag_cbo_environnement_unique_active = True Then
            cbo_Env_Unique.ReadOnly = False
        End If
    End Sub

    Private Sub Formulaire_Agencer_Client_ERP()
        If (chk_Client_OptionCRM.Checked = True) AndAlso (chk_BaseERP.Checked = False) Then
            chk_SyncERP.Enabled = True
        Else
            chk_SyncERP.Enabled = False
            chk_SyncERP.Checked = False
        End If
    End Sub

#End Region

#Region "Assistant d'initialisation de la base cliente"

    Private Sub InitAssistantBaseClient()

        Dim l_BaseDeclaree As Boolean

        l_BaseDeclaree = (g_AppLayer.Registry_Id_base <> -1)

        btn_DeclarerBase.Visible = False
        lbl_DeclarerBase.Visible = False

        Lbl_InitialiserBaseClient.Visible = False
        btn_InitialiserBaseClient.Visible = False
        btn_AnnulerCreationBase.Visible = False

        btn_SupprimerBase.Visible = True

        lbl_MajBaseClient.Visible = False
        btn_MajBaseClient.Visible = False

        lbl_BaseClientSup.Visible = False

        lbl_BaseInstalleeAvecSucces.Visible = False

        btn_TesterConnexionServeur.Enabled = True
        btn_AdminClient.Enabled = False
        btn_AdminServeur.Enabled = False
        btn_TesterConnexionServeur.Enabled = False

        btn_CompacterClient.Enabled = False

        ' The -1 test runs first, so when one version gives -1 and the other gives 1, only
        ' lbl_BaseClientSup is shown and every action except deletion stays disabled.
        If (StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = -1) OrElse (StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base_Cube, claDataBaseScripts.VersionBaseCubeActuelle, 0) = -1) Then
            lbl_BaseClientSup.Visible = True
            Exit Sub
        End If

        btn_TesterConnexionServeur.Enabled = True
        btn_CompacterClient.Enabled = True
        ' Either version comparison returning 1 shows the update label. The update button appears
        ' only for an initialised base; otherwise creation can only be cancelled.
        If (StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = 1) OrElse (StringTools.Comparer_Versions(g_AppLayer.Registry_Version_Base_Cube, claDataBaseScripts.VersionBaseCubeActuelle, 0) = 1) Then
            lbl_MajBaseClient.Visible = True
            If g_AppLayer.Base_Initialisee Then
                btn_MajBaseClient.Visible = True
            Else
                btn_AnnulerCreationBase.Visible = True
            End If
        Else
            btn_AdminClient.Enabled = True
            ' An undeclared base shows "declare" and "cancel creation" in place of "delete".
            ' Server administration stays disabled until the base is declared.
            If Not l_BaseDeclaree Then
                btn_DeclarerBase.Visible = True
                lbl_DeclarerBase.Visible = True
                btn_AnnulerCreationBase.Visible = True
                btn_SupprimerBase.Visible = False
            Else
                btn_AdminServeur.Enabled = True
                If Not g_AppLayer.Base_Initialisee Then
                    Lbl_InitialiserBaseClient.Visible = True
                    btn_InitialiserBaseClient.Visible = True
                    btn_AnnulerCreationBase.Visible = True
                    btn_SupprimerBase.Visible = False
                Else
                    lbl_BaseInstalleeAvecSucces.Visible = True
                End If
            End If
        End If

    End Sub


    Private Sub Serveur_Charger_Combo_Modeles()

        Dim DossierDestBase As String
        Dim str_lang As String
        Dim NomModele As String
        Dim strdir As String
        Dim p As Integer

        ' Cherche le code de la langue par défaut
        If g_Local.Language = "fr" Then
            ' An empty code never equals a directory name returned by Dir, so for "fr" item 0
            ' "<Défaut fr>" stays selected.
            str_lang = ""
        Else
            str_lang = "defaut_" + g_Local.Language
        End If

        DossierDestBase = Application.StartupPath & "\DataInitServer"
        strdir = DossierDestBase & "\defaut"

        If Not My.Computer.FileSystem.DirectoryExists(DossierDestBase) Then
            MsgBox("Internal error : unable to find the '\DataInitServer' subdirectory.", MsgBoxStyle.Critical, "ReflexClient-Administration")
            Exit Sub
        End If
        If Not My.Computer.FileSystem.DirectoryExists(strdir) Then
            MsgBox("Internal error : unable to find the '\defaut' subdirectory.", MsgBoxStyle.Critical, "ReflexClient-Administration")
            Exit Sub
        End If

        With cbo_Serveur_Modeles
            .Items.Clear()
            .Items.Add("<Défaut fr>")

            ' List the modeles folders
            NomModele = Dir(DossierDestBase & "\", vbDirectory)
            ' Dir() with no argument continues the listing started above. No other Dir call may
            ' run inside this loop, or it would restart the listing.
            While NomModele <> ""
                ' Dir with vbDirectory also returns plain files, hence the attribute test.
                ' "defaut" is already offered as item 0.
                If (GetAttr(DossierDestBase & "\" & NomModele) And vbDirectory) = vbDirectory And NomModele.ToLower <> "defaut" Then
                    p = .Items.Add(NomModele)
                    If NomModele.ToLower = str_lang Then
                        ' langue par défaut
                        .SelectedIndex = p
                    End If
                End If
                NomModele = Dir()
            End While

            ' Falls back to "<Défaut fr>" when no "defaut_<langue>" folder exists.
            If .SelectedIndex = -1 Then .SelectedIndex = 0

        End With

    End Sub

    ''' <summary>
    ''' Returns False when the user declines the confirmation. The wait cursor and messages are used
    ''' only in manual mode.
    ''' </summary>
    Private Function CreerDataBase_Client(ByVal p_ModeExecution As _eModeExecution) As Boolean

        ' Création de la base
        If p_ModeExecution = _eModeExecution.Manuel Then
            If MsgBox(g_Local.GetText(IdRes, "_#0095", "Voulez-vous vraiment créer une nouvelle base locale ?"), MsgBoxStyle.YesNo, "ReflexClient-Administration") <> MsgBoxResult.Yes Then
                Exit Function
            End If
            SetWaitCursor()
        End If

        Refresh()

        If g_AppLayer.CreateDataBase(eConnexion.eAdministrateur) = False Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0096", "La création de la base %1 de données a échoué.", g_AppLayer.Nom_BaseCree) + vbCrLf + _
                    g_AppLayer.ErrorMsg, _
                   MsgBoxStyle.Critical, "ReflexClient-Administration")
            Return False
        End If

        If p_ModeExecution = _eModeExecution.Manuel Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0097", "La création de la base %1 a été réalisée avec succès.", g_AppLayer.Nom_BaseCree), MsgBoxStyle.Information, "ReflexClient-Administration")
            SetWaitCursor()
        End If

        Refresh()

        ' Memorisation du nom de la base creee
        _BaseJustCreated = g_AppLayer.Nom_BaseCree

        ' Blocks the UI thread for 2 seconds before reconnecting to the new base.
        System.Threading.Thread.Sleep(2000)

        ' Re-connexion eventuelle sur la nouvelle base creee
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(_BaseJustCreated) Then
            ' Sauvegarder_Version_Base and Sauvegarder_Infos_CreationBase below run only after
            ' reconnecting to the newly created base.
            MsgBox(g_Local.GetText(IdRes, "_#0098", "Erreur dans la re-connexion sur la base : %1", _BaseJustCreated) + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            SetDefaultCursor()
            Return False
        End If

        ' Memorisation dans registre windows de la version de la base 
        g_AppLayer.Sauvegarder_Version_Base()

        ' Sauvegarde des informations sur la création de la base cliente : home client et date création
        g_AppLayer.Sauvegarder_Infos_CreationBase()

        If p_ModeExecution = _eModeExecution.Manuel Then
            ActualiserListeBases(eConnexion.eAdministrateur)
            SetDefaultCursor()
            Application.DoEvents()
            ' Le focus sur txt_SrvBase empêche la séléction d'une autre base dans la liste
            ' A condition que le focus ait été initialement donné à la zone de saisie Nom de la base
            txt_SrvBase.Focus()
        End If

        Return True

    End Function

    Private Sub MettreAJourBaseLocale()

        SetWaitCursor()

        ' Connection 
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_BasesLocales.SelectedItem) Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", lst_BasesLocales.SelectedItem) + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        ' Mise à jour de appsynchro.licence_serveur si différence
        _AppSynchro = New claAppSynchroCRM(_oBag, True)
        ' The server version check runs on a fresh claAppSynchroCRM instance, which is released on
        ' both success and failure.
        If _AppSynchro.Controler_Version_Serveur() = False Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0099", "La mise à jour de la base de données a échoué.") + vbCrLf + _AppSynchro.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            _AppSynchro = Nothing
            Exit Sub
        End If
        ' The admin connection is re-opened after the synchro instance is released and before
        ' MiseAJourDataBase.
        _AppSynchro = Nothing

        ' Re Connection
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(lst_BasesLocales.SelectedItem) Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", lst_BasesLocales.SelectedItem) + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Maj
        If g_AppLayer.MiseAJourDataBase() = False Then
            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0099", "La mise à jour de la base de données a échoué.") + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "ReflexClient-Administration")
            Exit Sub
        End If

        ' After the maj
        SetDefaultCursor()

        ' A non-empty ErrorMsg after a successful update is shown as a warning before the success
        ' message.
        If g_AppLayer.ErrorMsg.Length > 0 Then
            MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "ReflexClient-Administration")
        End If

        ' Information of a correct process
        MsgBox(g_Local.GetText(IdRes, "_#0100", "La mise à jour de la base a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")

        Refresh()

        SetWaitCursor()
        ActualiserListeBases(eConnexion.eAdministrateur)
        SetDefaultCursor()

        Application.DoEvents()
        lst_BasesLocales.Focus()
    End Sub

    Private Sub Compacter_BaseLocale_Cliente()

        SetWaitCursor()

        If g_AppLayer.ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(lst_BasesLocales.SelectedItem) Then
            MsgBox(g_Local.GetText(IdRes, "_#0210", "La compression et réorganisation de la base %1 s'est terminée avec succès.", lst_BasesLocales.SelectedItem), MsgBoxStyle.Information, "")
        Else
            MsgBox("Internal Error Shrink Base : " + g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "")
        End If

        Refresh()

        SetDefaultCursor()

    End Sub

    Private Function DeclarerBaseSurServeur(ByVal p_ModeExecution As _eModeExecution, ByVal p_NomBaseLocale As String) As Boolean

        If txt_SrvHost.BoxText.Length = 0 OrElse txt_SrvBase.BoxText.Length = 0 OrElse txt_Owner.BoxText.Length = 0 Then
            MsgBox(g_Local.GetText(IdRes, "_#0101", "Veuillez renseigner tous les champs avant de déclarer cette base."), , "ReflexClient-Administration")
            Return False
        End If

        ' --- auto trim
        txt_SrvHost.BoxText = txt_SrvHost.BoxText.Trim()

        ' Vérification qu'un serveur local n'a pas été indiqué
        If txt_SrvHost.BoxText.ToLower.StartsWith("local") _
          Or txt_SrvHost.BoxText.ToLower.StartsWith("(local)") _
          Or txt_SrvHost.BoxText.ToLower.StartsWith(".") _
          Or txt_SrvHost.BoxText.ToLower.StartsWith("127.0.0.1") Then

            ' Checks are case-insensitive prefixes. "(local)" needs its own test because it does
            ' not start with "local", and any host starting with a dot is refused.
            MsgBox(g_Local.GetText(IdRes, "_#0102", "Le nom de la machine ne peut pas être '%1'.", txt_SrvHost.BoxText), , "ReflexClient-Administration")
            Return False
        End If

        If p_ModeExecution = _eModeExecution.Manuel Then SetWaitCursor()

        ' The host, base, owner and description entered here are saved before the server
        ' declaration starts. They therefore stay stored even if a later step fails.
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient(p_NomBaseLocale) Then

            SetDefaultCursor()
            MsgBox(g_Local.GetText(IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", p_NomBaseLocale) + vbCrLf + g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, "")
            Return False

        End If

        ' Sauvegarde des information saisies sur la base : nom machine, nom base, nom de l'utilisateur 
        ' et base propre ou non à l'utilisateur.
        g_AppLayer.SauvegarderInfoBase(txt_SrvHost.BoxText, _
                                 txt_SrvBase.BoxText, _
                                 txt_Owner.BoxText, _
                                 chk_OwnerOnly.Checked, _
                                 txt_CliBaseDescription.BoxText, _
                                 chk_SyncERP.Checked)

        ' Sauvegarde de la valeur de l'id_env unique 
        If Not chk_Client_OptionConsolidation.Checked AndAlso Not chk_BaseERP.Checked Then
            ' Base non consolidante -> id_env unique associé à la base
            If p_ModeExecution = _eModeExecution.Automatique Then
                ' Lors d'une création automatique de base, mise à 1 de l'id_env
                g_AppLayer.SauvegarderIDEnvUnique(1)
            Else
                ' L'utilisateur a sélectionné un environnement dans le combobox niveau Tiers
                g_AppLayer.SauvegarderIDEnvUnique(cbo_Env_Unique.SelectedKey)
            End If
        End If

        ' Parallelisme des liste de cube handlé par la synchro et le client
        _AppSynchro = New claAppSynchroCRM(_oBag, True)

        ' On transmet à appsynchro la liste des cubes ayant une licence auprès du serveur ( version 2.38 )
        _AppSynchro.Liste_Cube_Licence = g_AppLayer.Liste_Cube_Licence

        ' Debut de la transaction
        If _AppSynchro.Debute_DeclarationBaseCliente = False Then
            ' Debute_DeclarationBaseCliente failed, so Termine_DeclarationBaseCliente is not
            ' called. Every later failure path calls it before releasing _AppSynchro.
            MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Critical, "")
            _AppSynchro = Nothing
            AfficherInfoBase()
            SetDefaultCursor()
            Return False
        End If

        If p_ModeExecution = _eModeExecution.Manuel Then
            ' The super-user password is asked only in manual mode. Automatic declaration skips
            ' it.
            If Not SaisiePassword_SuperUser(eConnexion.eNone, Nothing, _AppSynchro) Then
                _AppSynchro.Termine_DeclarationBaseCliente()
                _AppSynchro = Nothing
                AfficherInfoBase()
                SetDefaultCursor()
                Return False
            End If
        End If

        ' _TypeBaseCliente starts as "standard" and only DeclarerBaseERP replaces it.
        ' SauvegarderTypeClient stores it, and AfficherInfoBase treats any stored type other than
        ' "standard" as an ERP base.
        _TypeBaseCliente = "standard"
        If chk_BaseERP.Checked Then
            ' Pas de nom de base ERP pour la déclaration de la base cliente
            If Not DeclarerBaseERP(p_NomBaseLocale) Then
                ' On ERP failure or a cancelled ERP dialog, the transaction is closed the same way
                ' as a failed standard declaration.
                _AppSynchro.Termine_DeclarationBaseCliente()
                _AppSynchro = Nothing
                AfficherInfoBase()
                SetDefaultCursor()
                Return False
            End If
        Else
            ' Déclaration de la base cliente standard
            If Not _AppSynchro.Effectue_DeclarationBaseCliente( _
                 p_NomBaseLocale, My.Computer.Name, txt_Owner.BoxText) Then

                MsgBox(_AppSynchro.CompteRendu_Session, MsgBoxStyle.Critical, "")
                _AppSynchro.Termine_DeclarationBaseCliente()
                _AppSynchro = Nothing
                AfficherInfoBase()
                SetDefaultCursor()
                Return False
            End If
        End If

        ' The base description, organisation, id and type are stored only when the server
        ' attributed a positive id. A non-consolidating server leaves the gateway choice unsaved.
        If _AppSynchro.ID_Base_Attribue > 0 Then
            g_AppLayer.SauvegarderBaseDescription(_AppSynchro.Srv_Base_Description)
            g_AppLayer.SauvegarderOrganisation(_AppSynchro.Srv_Organisation)
            g_AppLayer.SauvegarderIDBase(_AppSynchro.ID_Base_Attribue)
            g_AppLayer.SauvegarderTypeClient(_TypeBaseCliente)
            If _AppSynchro.Registry_Srv_Option_Consolidation Then
                g_AppLayer.SauvegarderPasserelleConsolidation(rad_Client_Passerelle_Consolidation.Checked)
            End If

        End If

        ' Sauvegarde des options lors de la déclaration
        g_AppLayer.SauvegarderOptionCRM(_AppSynchro.Registry_Srv_Option_CRM)

        ' The CRM and consolidation options are stored whether or not an id was attributed.
        g_AppLayer.SauvegarderOptionConsolidation(_AppSynchro.Registry_Srv_Option_Consolidation)

        ' Copie des options cube de la base serveur vers la base cliente->registry windows
        Cubes_Copier_Options_Serveur()

        ' Fin de la transaction
        _AppSynchro.Termine_DeclarationBaseCliente()

        ' Released only after Termine_DeclarationBaseCliente. Cubes_Copier_Options_Serveur above
        ' still needs the instance.
        _AppSynchro = Nothing

        ' Set the list selection on the client base 
        lst_BasesLocales.SelectedItem = p_NomBaseLocale

        ' Indique de quelle base on vient de se connecter
        AfficherInfoBase()

        Return True

    End Function

    Public Function DeclarerBaseERP(ByVal p_NomBaseLocale As String) As Boolean
        Dim l_ResultOK As Boolean

        ' Verification dans la table params_globaux que la base ERP standard n'existe pas
        ' Cette verification doit s'effectuer avant de demander à l'utilisateur le nom du type de base ERP à déclarer
        If _AppSynchro.Existe_Base_ERP Then
            MsgBox(g_Local.GetText(IdRes, "_#0103", "Il existe déjà une base cliente ERP déclarée sur ce serveur.", txt_SrvHost.BoxText), , "ReflexClient-Administration")
            Return False
        End If

        ' Click saisie OK d'une zone de saisie du nom de l'erp
        Dim frmSaisie As frmDialogTypeERP
        frmSaisie = New frmDialogTypeERP
        frmSaisie.StartPosition = FormStartPosition.CenterParent
        ' A cancelled dialog returns False without declaring anything. The form is disposed on
        ' both paths.
        If frmSaisie.ShowDialog() = DialogResult.OK Then
            _TypeBaseCliente = frmSaisie.NomERP
            frmSaisie.Dispose()
        Else
            frmSaisie.Dispose()
            Return False
        End If
        frmSaisie = Nothing

        ' La déclaration de la base ERP sur le serveur s'effectue de manière automatique
        ' Le propriétaire de la base ERP devient l'utilisateur Reflex ayant pour login le nom de la base ERP
        txt_Owner.BoxText = _TypeBaseCliente
        ' The ERP base is owned by the user named after the ERP type. Sync ERP is forced off and
        ' saved as False.
        chk_OwnerOnly.Checked = False
        chk_SyncERP.Checked = False
        g_AppLayer.SauvegarderInfoBase(txt_SrvHost.BoxText, _
                                         txt_SrvBase.BoxText, _
                                         txt_Owner.BoxText, _
                                         chk_OwnerOnly.Checked, _
                                         txt_CliBaseDescription.BoxText, _
                                         False)

        ' Déclaration de la base cliente ERP
        l_ResultOK = _AppSynchro.Effectue_DeclarationBaseClienteERP( _
           p_NomBaseLocale, My.Computer.Name, txt_SrvHost.BoxText, _TypeBaseCliente)
        ' The session report is shown whether or not the ERP declaration succeeded.
        MsgBox(_AppSynchro.CompteRendu_Session, , "ReflexClient-Administration")
        Return l_ResultOK

    End Function


#End Region


End Class
