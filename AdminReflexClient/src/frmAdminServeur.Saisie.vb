' Partial form code for the server administration window. It fills the settings controls from the
' server's stored values, saves them back, shows the maintenance and lock state, manages the
' licensed-cube checklist, and can drop the server database. Serveur_Saisie_Charger is the entry
' point: it reads the stored values into the controls and then calls the list loaders and layout
' helpers. The save routines write those values back through _App_Serveur.Enregistrer_Registre and
' then call Session_Creer_Session_Admin_Serveur. _Valeur_Autosync_geoloc_avant is captured at load
' so that the options save can tell whether geolocation changed.
#Region "Imports"
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Imports CalreVo.Controls
Imports ReflexClient.Common

Imports ReflexCube
#End Region

Partial Public Class frmAdminServeur
    Inherits System.Windows.Forms.Form


#Region "Formulaire_Agencer_Maintenance_Lock"
    Private Sub Formulaire_Agencer_Maintenance_Lock()
        ' The comment label is cleared first so that the lock branch below can tell whether the
        ' maintenance branch already wrote its warning.
        lbl_ComMaintenance.Text = ""

        ' A server that is in service shows green. A server in maintenance shows red and also gets
        ' the warning that no synchronisation is possible.
        If _App_Serveur.Srv_Enabled Then
            lbl_Maintenance.Text = g_Local.GetText(Asy.IdRes, "_#0192", "Serveur en service")
            lbl_Maintenance.BackColor = Color.PaleGreen
            lbl_Maintenance.ForeColor = Color.Black

            btn_BasculerMaintenance.Text = g_Local.GetText(Asy.IdRes, "_#0037", "Mettre le serveur en maintenance")
        Else
            lbl_Maintenance.Text = g_Local.GetText(Asy.IdRes, "_#0193", "Serveur en maintenance")
            lbl_Maintenance.BackColor = Color.Red
            lbl_Maintenance.ForeColor = Color.White

            lbl_ComMaintenance.Text = g_Local.GetText(Asy.IdRes, "_#0038", "Aucune synchronisation n'est possible.")

            btn_BasculerMaintenance.Text = g_Local.GetText(Asy.IdRes, "_#0039", "Rendre disponible le serveur")
        End If

        ' The lock state is shown separately from maintenance, and both can apply at once.
        If Not _App_Lock.Read_Lock_Synchronisation_Serveur() Then
            lbl_Lock.Text = g_Local.GetText(Asy.IdRes, "_#0194", "Pas de verrou de synchronisation")
            lbl_Lock.BackColor = Color.PaleGreen
            lbl_Lock.ForeColor = Color.Black

        Else
            lbl_Lock.Text = g_Local.GetText(Asy.IdRes, "_#0195", "Verrou de synchronisation posé")
            lbl_Lock.BackColor = Color.Red
            lbl_Lock.ForeColor = Color.White

            ' When the server is both in maintenance and locked, the warning is already present,
            ' so it is not written twice. Only the lock details are appended on a new line.
            If lbl_ComMaintenance.Text.Length = 0 Then lbl_ComMaintenance.Text = g_Local.GetText(Asy.IdRes, "_#0038", "Aucune synchronisation n'est possible.")
            lbl_ComMaintenance.Text += vbCrLf & _App_Lock.Get_Info_Lock_Synchronisation_Serveur()

        End If
    End Sub
#End Region

#Region "ong_ListeX_Resize"
    ''' <summary>
    ''' Keeps every tab page the same size as the one that was resized, then recomputes and redraws
    ''' all six grids.
    ''' </summary>
    Private Sub ong_ListeX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ong_Bases.Resize, ong_Sessions.Resize, ong_Histo.Resize, ong_Maintenance.Resize, ong_General.Resize, ong_Stats.Resize, ong_Traitement.Resize
        ' Setting the Size of the other pages raises their own Resize events, which land back in
        ' this handler. The flag stops that recursion, and it is cleared only at the end.
        If _FormulaireResize Then Exit Sub
        _FormulaireResize = True

        ' ong_Tables is resized along with the others, so all eight pages match the sender. The
        ' sender is assumed to be a TabPage, which holds for every event in the Handles list.
        ong_General.Size = CType(sender, TabPage).Size
        ong_Stats.Size = CType(sender, TabPage).Size
        ong_Tables.Size = CType(sender, TabPage).Size
        ong_Bases.Size = CType(sender, TabPage).Size
        ong_Sessions.Size = CType(sender, TabPage).Size
        ong_Histo.Size = CType(sender, TabPage).Size
        ong_Traitement.Size = CType(sender, TabPage).Size
        ong_Maintenance.Size = CType(sender, TabPage).Size

        ' Column autosizing is recomputed before Refresh so that the redraw uses the new widths.
        gri_ListeBases.CalcAutosize()
        gri_ListeModifHisto.CalcAutosize()
        gri_ListeSession.CalcAutosize()
        gri_ListeTables.CalcAutosize()
        gri_ListeFichiers.CalcAutosize()
        gri_ListeTraitement.CalcAutosize()

        gri_ListeBases.Refresh()
        gri_ListeModifHisto.Refresh()
        gri_ListeSession.Refresh()
        gri_ListeTables.Refresh()
        gri_ListeFichiers.Refresh()
        gri_ListeTraitement.Refresh()
        _FormulaireResize = False
    End Sub
#End Region

#Region "frmAdminServeur_Resize"
    ''' <summary>
    ''' When the form itself is resized, only the grid column widths are recomputed here. No
    ''' explicit Refresh follows, unlike the tab-page handler.
    ''' </summary>
    Private Sub frmAdminServeur_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        gri_ListeSession.CalcAutosize()
        gri_ListeBases.CalcAutosize()
        gri_ListeFichiers.CalcAutosize()
        gri_ListeModifHisto.CalcAutosize()
        gri_ListeTables.CalcAutosize()
        gri_ListeTraitement.CalcAutosize()
    End Sub
#End Region

#Region "Serveur_Saisie_Charger"
    ''' <summary>
    ''' Fills every control from the server object and its stored values, then loads the lists and
    ''' applies the layout rules. It must run before any of the save routines, because it captures
    ''' the geolocation value they compare against.
    ''' </summary>
    Private Sub Serveur_Saisie_Charger()

        Cursor.Current = Cursors.WaitCursor
        ' Layout is suspended and _FormulaireCharge stays False while the controls are filled. The
        ' flag is set True only once everything is loaded.
        Me.SuspendLayout()
        _FormulaireCharge = False

        ' For a local server, the host shown is the local host name rather than the host stored on
        ' the server object.
        If _Flag_ServeurLocal Then
            txt_SrvHost.BoxText = _Host_ServeurLocal
        Else
            txt_SrvHost.BoxText = _App_Serveur.Srv_Host
        End If
        txt_SrvBase.BoxText = _App_Serveur.Srv_DataBaseName
        txt_SrvBaseDescription.BoxText = _App_Serveur.Srv_Base_Description
        txt_SrvOrganisation.BoxText = _App_Serveur.Srv_Organisation
        txt_VersionBase.BoxText = _App_Serveur.Version_Base

        ' Stored values come back as strings such as "True" or "False" and are converted
        ' implicitly to Boolean. The second argument is the default used when nothing is stored.
        ' Both option checkboxes are display-only here.
        chk_OptionCRM.Checked = _App_Serveur.LireRegistre("srv_option_grc", "True")
        chk_OptionCRM.Enabled = False
        chk_OptionConsolidation.Enabled = False
        _flag_Option_Consolidation = _App_Serveur.LireRegistre("srv_option_consolidation", "False")
        chk_OptionConsolidation.Checked = _flag_Option_Consolidation

        ' The stored geolocation option is kept as read, before any of the adjustments below, so
        ' that Formulaire_Sauvegarder_Options_CRM can detect a change.
        _Valeur_Autosync_geoloc_avant = CBool(_App_Serveur.LireRegistre("autosync_option_geolocalisation", "False"))

        'Si le boolean "Option CRM" n'est pas activé , on ne peut pas activer la géolocalisation. 
        If chk_OptionCRM.Checked = True Then
            ' Geolocation stays checked only when CRM is on, the stored option is True and both
            ' stored API keys are non-blank. For example, if the option is True but the geocoding
            ' key is empty, the box is shown unchecked.
            chk_OptionGeolocalisation.Checked = _Valeur_Autosync_geoloc_avant
            If chk_OptionGeolocalisation.Checked = True Then
                Dim cleAPIgeoloc As String = _App_Serveur.LireRegistre("autosync_pref_cleapi_geolocalisation", "")
                Dim cleAPIgeocode As String = _App_Serveur.LireRegistre("autosync_pref_cleapi_geocodage", "")
                If String.IsNullOrWhiteSpace(cleAPIgeoloc) OrElse String.IsNullOrWhiteSpace(cleAPIgeocode) Then
                    chk_OptionGeolocalisation.Checked = False
                End If
            End If
        Else
            chk_OptionGeolocalisation.Checked = False
        End If

        Cubes_Charger_Checklist_Serveur()
        ' The options button can be used only when at least one licensed cube exists.
        btn_ModifierOptions.Enabled = (claAppCubeProvider.Liste_Cube_Licence.Count > 0)

        ' Every CRM-specific preference control is shown or hidden together with the CRM option.
        VsLine_Pref2.Visible = chk_OptionCRM.Checked
        cbo_Pays_defaut.Visible = chk_OptionCRM.Checked
        txt_Symb_Devise.Visible = chk_OptionCRM.Checked
        chk_OptionGeolocalisation.Enabled = chk_OptionCRM.Checked
        VsLine_Pref4.Visible = chk_OptionCRM.Checked
        txt_pref_opport_indic_lib.Visible = chk_OptionCRM.Checked
        cbo_pref_opport_indic_unite.Visible = chk_OptionCRM.Checked
        txt_pref_opport_indic_calcule_lib.Visible = chk_OptionCRM.Checked
        txt_pref_opport_marge_lib.Visible = chk_OptionCRM.Checked
        txt_pref_opport_prix_mille_lib.Visible = chk_OptionCRM.Checked
        txt_pref_opport_indic_marge_lib.Visible = chk_OptionCRM.Checked

        btn_bar_Base_Ajouter.Visible = chk_OptionCRM.Checked
        pop_ts_NouveauBase.Visible = chk_OptionCRM.Checked

        ' When the new-base menu item is hidden, the toolbar is narrowed by 20 pixels.
        If pop_ts_NouveauBase.Visible = False Then bar_bases.Width -= 20


        chk_pref_Agenda_Organisateur.Checked = _App_Serveur.LireRegistre("autosync_pref_agenda_motcle_organisateur", "False")
        chk_pref_Agenda_Invitation.Checked = _App_Serveur.LireRegistre("autosync_pref_agenda_motcle_invitation", "False")
        chk_pref_Agenda_Unicite.Checked = _App_Serveur.LireRegistre("autosync_pref_agenda_config_unique", "True")
        cbo_Pays_defaut.SelectValue(_App_Serveur.LireRegistre("autosync_pref_pays_defaut", "FR"))
        ' The currency symbol defaults to the euro sign.
        txt_Symb_Devise.BoxText = _App_Serveur.LireRegistre("autosync_pref_symb_devise", ChrW(8364))
        txt_NbJours_Password.BoxText = _App_Serveur.LireRegistre("autosync_pref_nb_jours_warning_password", 0)
        txt_pref_opport_indic_lib.BoxText = _App_Serveur.LireRegistre("autosync_pref_opport_indic_lib", "")
        ' Val turns the stored text into a number, with a default of 2. If no item in the combo
        ' has that value, SelectedValue stays Nothing and the first item is selected instead.
        cbo_pref_opport_indic_unite.SelectedValue = Val(_App_Serveur.LireRegistre("autosync_pref_opport_indic_unite", 2))
        If cbo_pref_opport_indic_unite.SelectedValue Is Nothing Then cbo_pref_opport_indic_unite.SelectedIndex = 0
        txt_pref_opport_indic_calcule_lib.BoxText = _App_Serveur.LireRegistre("autosync_pref_opport_indic_calcule_lib", "")
        txt_pref_opport_marge_lib.BoxText = _App_Serveur.LireRegistre("autosync_pref_opport_marge_lib", "")
        txt_pref_opport_prix_mille_lib.BoxText = _App_Serveur.LireRegistre("autosync_pref_opport_prix_mille_lib", "")
        txt_pref_opport_indic_marge_lib.BoxText = _App_Serveur.LireRegistre("autosync_pref_opport_indic_marge_lib", "")

        txt_SmtpServer.BoxText = _App_Serveur.LireRegistre("autosync_pref_smtpserver", "")
        txt_SmtpPort.BoxText = _App_Serveur.LireRegistre("autosync_pref_smtpport", "")
        txt_AdminName.BoxText = _App_Serveur.LireRegistre("autosync_pref_adminname", "")
        txt_AdminEmail.BoxText = _App_Serveur.LireRegistre("autosync_pref_adminemail", "")

        txt_cleAPI_Geolocalisation.BoxText = _App_Serveur.LireRegistre("autosync_pref_cleapi_geolocalisation", "")
        txt_cleAPI_Geocodage.BoxText = _App_Serveur.LireRegistre("autosync_pref_cleapi_geocodage", "")

        txt_pref_HttpProxyList.BoxText = _App_Serveur.LireRegistre("autosync_pref_httpproxylist", "")
        ' The HTTP timeout is parsed with Val, so non-numeric stored text gives 0.
        txt_pref_HttpTimeOut.SetValue(Val(_App_Serveur.LireRegistre("autosync_pref_httptimeout", "0")))

        ' The history filter starts on the most recent session that has server modifications.
        txt_FiltreModifHistoSession.BoxText = _App_Serveur.Get_Session_la_plus_recente_avec_modifs_serveur

        ' The lists are loaded after the preference fields. The geolocation and maintenance
        ' layouts come after that, so they see the final checkbox states.
        Base_Charger_liste()
        Fichier_Charger_liste()
        Table_Charger_liste()
        Traitement_Charger_liste()
        Serveur_Charger_Infos_base()
        Formulaire_Agencer_Geolocalisation()
        Formulaire_Agencer_Maintenance_Lock()
        Init_Combobox_FiltreModifHistoTable()


        _FormulaireCharge = True
        Me.ResumeLayout()

        Cursor.Current = Cursors.Default

    End Sub
#End Region

    ''' <summary>
    ''' Shows the server database size figures taken from the first row of the dataset filled by
    ''' Fill_Infos_Base.
    ''' </summary>
    Private Sub Serveur_Charger_Infos_base()

        Dim ds As New DataSet
        Dim dr As DataRow

        _App_Serveur.Fill_Infos_Base(ds)

        ' If no table or no row comes back, the size fields simply keep their previous text.
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        dr = ds.Tables(0).Rows(0)
        ' Each column is converted with CStr, so each of these six columns must be present in the
        ' row.
        txt_InfoSize.BoxText = CStr(dr("size_base"))
        txt_InfoUnallocated.BoxText = CStr(dr("unallocated_base"))
        txt_InfoReserved.BoxText = CStr(dr("reserved"))
        txt_InfoSize_Data.BoxText = CStr(dr("size_data"))
        txt_InfoSize_Index.BoxText = CStr(dr("size_index"))
        txt_InfoUnused.BoxText = CStr(dr("unused"))
    End Sub


#Region "Formulaire_Sauvegarder_Options_CRM"
    ''' <summary>
    ''' Validates and stores the geolocation option. It returns False, without writing anything,
    ''' when geolocation is requested under CRM but an API key is missing.
    ''' </summary>
    Private Function Formulaire_Sauvegarder_Options_CRM() As Boolean

        If chk_OptionCRM.Checked AndAlso chk_OptionGeolocalisation.Checked Then
            ' The keys are checked as already stored, not as typed in the preference boxes. New
            ' keys therefore have to be saved through Formulaire_Sauvegarder_Preferences before
            ' geolocation can be turned on.
            Dim cleAPIgeoloc As String = _App_Serveur.LireRegistre("autosync_pref_cleapi_geolocalisation", "")
            Dim cleAPIgeocode As String = _App_Serveur.LireRegistre("autosync_pref_cleapi_geocodage", "")
            If String.IsNullOrWhiteSpace(cleAPIgeoloc) OrElse String.IsNullOrWhiteSpace(cleAPIgeocode) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0264", "L'activation de la géolocalisation ne peut se faire que si les clés API sont renseignées."), MsgBoxStyle.Critical, "ReflexClient-Administration")
                Return False
            End If
        End If

        ' When CRM is off, geolocation is forced off both in storage and on screen.
        If chk_OptionCRM.Checked Then
            _App_Serveur.Enregistrer_Registre("autosync_option_geolocalisation", chk_OptionGeolocalisation.Checked)
        Else
            _App_Serveur.Enregistrer_Registre("autosync_option_geolocalisation", "False")
            chk_OptionGeolocalisation.Checked = False
        End If

        ' A new admin session is created only if the saved geolocation value differs from the one
        ' read at load. _Valeur_Autosync_geoloc_avant is not updated here.
        If _Valeur_Autosync_geoloc_avant <> chk_OptionGeolocalisation.Checked Then Session_Creer_Session_Admin_Serveur()

        Return True
    End Function
#End Region
#Region "Formulaire_Sauvegarder_Preferences"
    ''' <summary>
    ''' Stores every preference field and then creates an admin session. The one guard is that the
    ''' API keys may not be left blank while the stored geolocation option is on.
    ''' </summary>
    Private Sub Formulaire_Sauvegarder_Preferences()

        ' This check reads the text boxes, which is the reverse of the options save. Blank keys
        ' are accepted when stored geolocation is off. Otherwise nothing is saved.
        If String.IsNullOrWhiteSpace(txt_cleAPI_Geolocalisation.BoxText) OrElse String.IsNullOrWhiteSpace(txt_cleAPI_Geocodage.BoxText) Then
            If CBool(_App_Serveur.LireRegistre("autosync_option_geolocalisation", "False")) Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0264", "L'activation de la géolocalisation ne peut se faire que si les clés API sont renseignées."), MsgBoxStyle.Critical, "ReflexClient-Administration")
                Exit Sub
            End If
        End If

        _App_Serveur.Enregistrer_Registre("autosync_pref_agenda_motcle_organisateur", chk_pref_Agenda_Organisateur.Checked)
        _App_Serveur.Enregistrer_Registre("autosync_pref_agenda_motcle_invitation", chk_pref_Agenda_Invitation.Checked)
        _App_Serveur.Enregistrer_Registre("autosync_pref_agenda_config_unique", chk_pref_Agenda_Unicite.Checked)

        ' The country is saved from SelectedValueMember, and the indicator unit from SelectedValue
        ' converted to a string.
        _App_Serveur.Enregistrer_Registre("autosync_pref_pays_defaut", cbo_Pays_defaut.SelectedValueMember)
        _App_Serveur.Enregistrer_Registre("autosync_pref_symb_devise", txt_Symb_Devise.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_nb_jours_warning_password", txt_NbJours_Password.BoxText)

        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_indic_lib", txt_pref_opport_indic_lib.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_indic_unite", CStr(cbo_pref_opport_indic_unite.SelectedValue))
        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_indic_calcule_lib", txt_pref_opport_indic_calcule_lib.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_marge_lib", txt_pref_opport_marge_lib.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_prix_mille_lib", txt_pref_opport_prix_mille_lib.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_opport_indic_marge_lib", txt_pref_opport_indic_marge_lib.BoxText)

        _App_Serveur.Enregistrer_Registre("autosync_pref_smtpserver", txt_SmtpServer.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_smtpport", txt_SmtpPort.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_adminname", txt_AdminName.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_adminemail", txt_AdminEmail.BoxText)

        _App_Serveur.Enregistrer_Registre("autosync_pref_cleapi_geolocalisation", txt_cleAPI_Geolocalisation.BoxText)
        _App_Serveur.Enregistrer_Registre("autosync_pref_cleapi_geocodage", txt_cleAPI_Geocodage.BoxText)

        _App_Serveur.Enregistrer_Registre("autosync_pref_httpproxylist", txt_pref_HttpProxyList.BoxText)
        ' The timeout is stored as an integer taken from the numeric box, not as raw text.
        _App_Serveur.Enregistrer_Registre("autosync_pref_httptimeout", txt_pref_HttpTimeOut.GetIntegerValue)
        ' The session is created only after all the values have been written, and the success
        ' message follows it.
        Session_Creer_Session_Admin_Serveur()
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0100", "La mise à jour de la base a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")

    End Sub
#End Region

    ''' <summary>
    ''' When the form is closing, Terminate is called on the server object. Closing is not cancelled
    ''' here.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        _App_Serveur.Terminate()
    End Sub

    ''' <summary>
    ''' Drops the current server database after a Yes/No confirmation. Its jobs are deleted first,
    ''' then the connection is moved to master, because a database cannot be dropped while the
    ''' session is using it.
    ''' </summary>
    Private Sub Serveur_Drop_Base()
        Dim nom_base_serveur As String = _App_Serveur.Srv_DataBaseName

        ' %1 is filled with the database name. Answering No leaves everything untouched.
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#0198",
                                  "ATTENTION ! Etes-vous certain de vouloir DETRUIRE la base serveur %1 ?",
                                  nom_base_serveur),
                           MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then Exit Sub

        _App_Serveur.Delete_Liste_Jobs(nom_base_serveur)

        Refresh()
        ' From this point the server object is terminated, so every exit path below tries to
        ' restore a usable connection or closes the form.
        _App_Serveur.Terminate()

        ' If the master connection fails, the error is shown and the local base is reconnected. A
        ' second message appears only if that reconnection also fails.
        If Not g_AppLayer.Connexion_Admin_User_ReflexClient("master") Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0005", "Erreur dans la connexion sur la base : %1", "master") & vbCrLf & g_AppLayer.ErrorMsg,
                MsgBoxStyle.Critical,
                g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
            If Not g_AppLayer.Connexion_Base_Locale Then
                MsgBox(g_AppLayer.ErrorMsg,
                    MsgBoxStyle.Critical,
                    g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
                Exit Sub
            End If
            Exit Sub
        End If

        ' If the drop fails, the local base is reconnected so that the application keeps a
        ' connection. The failure itself is reported only through a failed reconnection.
        If Not g_AppLayer.DropDataBase(nom_base_serveur) Then
            If Not g_AppLayer.Connexion_Base_Locale() Then
                MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Critical, g_Local.GetText(Asy.IdRes, "_#0114", "Connexion"))
            End If
            Exit Sub
        Else
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0006", "La base %1 a été détruite avec succès.", nom_base_serveur),
            MsgBoxStyle.Information, "")
            Refresh()
            ' _flag_Base_droppee records the successful drop before the form closes. Closing the
            ' form runs OnClosing, which calls Terminate again.
            _flag_Base_droppee = True
            Me.Close()
        End If
    End Sub

#Region "Gestion des cubes"

#Region "Cubes_Charger_Checklist_Serveur"
    ''' <summary>
    ''' Rebuilds the checklist with one entry per licensed cube, in the order of Liste_Cube_Licence.
    ''' Each entry is ticked according to the server's stored cube option.
    ''' </summary>
    Private Sub Cubes_Charger_Checklist_Serveur()

        chklis_Serveur_Cubes.Items.Clear()
        ' Sorting is turned off so that item index i stays aligned with Liste_Cube_Licence(i).
        ' Cubes_Sauvegarder_Checklist_Serveur depends on that alignment when it saves.
        chklis_Serveur_Cubes.Sorted = False

        For i As Integer = 0 To claAppCubeProvider.Liste_Cube_Licence.Count - 1
            Dim dr_CubeInfo As dsCubeSchema.dtCubeInfoRow
            ' The display name comes from the licence cube-info table, looked up by cube type.
            dr_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(claAppCubeProvider.Liste_Cube_Licence(i))

            If _App_Serveur.LireOptionCube(claAppCubeProvider.Liste_Cube_Licence(i)) Then
                chklis_Serveur_Cubes.Items.Add("cube " & dr_CubeInfo.NomCube, True)
            Else
                chklis_Serveur_Cubes.Items.Add("cube " & dr_CubeInfo.NomCube, False)
            End If
        Next i

    End Sub
#End Region

#Region "Cubes_Sauvegarder_Checklist_Serveur"
    ''' <summary>
    ''' Writes each checkbox state back as the option of the cube at the same index, then creates an
    ''' admin session. It assumes the checklist was built by Cubes_Charger_Checklist_Serveur against
    ''' the same licence list.
    ''' </summary>
    Private Sub Cubes_Sauvegarder_Checklist_Serveur()
        Dim i As Integer

        For i = 0 To claAppCubeProvider.Liste_Cube_Licence.Count - 1
            If chklis_Serveur_Cubes.GetItemChecked(i) Then
                _App_Serveur.SauvegarderOptionCube(claAppCubeProvider.Liste_Cube_Licence(i), True)
            Else
                _App_Serveur.SauvegarderOptionCube(claAppCubeProvider.Liste_Cube_Licence(i), False)
            End If
        Next i
        Session_Creer_Session_Admin_Serveur()
    End Sub
#End Region


#End Region

#Region "Base_Init_Grille"
    ''' <summary>
    ''' Builds the table style for the client-bases grid, with 13 columns (indices 0 to 12). It
    ''' binds to a table named crmx_base, and every column shares Base_FormatterCellules for cell
    ''' formatting.
    ''' </summary>
    Private Sub Base_Init_Grille()

        Dim ts_Grille As New DataGridTableStyle()
        ' Dim ts_Col(12) gives 13 elements, matching the loop bounds and the mapped columns below.
        Dim ts_Col(12) As VSDataGridTextBoxColumn
        Dim num As Integer

        '-- 1) créer toutes les colonnes + les associer à un handler de formatage
        For num = 0 To 12
            ' Only the machine column is created as a colour column. The others are plain text
            ' columns.
            If num = 1 Then
                ts_Col(1) = New VSDataGridColorTextBoxColumn(1)
                AddHandler ts_Col(1).CellFormat, AddressOf Base_FormatterCellules
            Else
                ts_Col(num) = New VSDataGridTextBoxColumn(num)
                AddHandler ts_Col(num).CellFormat, AddressOf Base_FormatterCellules
            End If
        Next

        '-- 2) Définir les propriétés de la grille
        With gri_ListeBases
            .CaptionText = g_Local.GetText(Asy.IdRes, "_#0040", "Bases clientes")
            ' The style is attached before its columns are configured. The grid uses it only when
            ' the bound table's name matches MappingName.
            .TableStyles.Add(ts_Grille)

        End With

        '-- 3) Définir les propriétés du tablestyle
        With ts_Grille
            .GridColumnStyles.AddRange(ts_Col)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = System.Drawing.SystemColors.ControlText
            .MappingName = "crmx_base"
            ' The grid is read-only but sortable, with alternating row colours.
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan
        End With

        '-- 4) Définir les propriétés de chaque colonne

        With ts_Col(0)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0041", "Id Base")
            .MappingName = "id_base"
            .Width = 40
            ' Integer columns are right-aligned, while the boolean columns below rely on their
            ' ColumnType.
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
        End With
        With ts_Col(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0042", "Machine")
            .MappingName = "nom_machine"
            .Width = 80
            .Autosize = True
        End With
        With ts_Col(2)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0043", "Nom Base")
            .MappingName = "nom_base"
            .Width = 80
        End With
        With ts_Col(3)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0265", "Env.Unique")
            .MappingName = "id_env"
            .Width = 35
        End With
        With ts_Col(4)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0266", "Version %1", "ReflexClient")
            .MappingName = "num_version_rfx"
            .Width = 80
        End With
        With ts_Col(5)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0044", "Propriétaire")
            .MappingName = "nom_proprietaire"
            .Width = 80
            .Autosize = True
        End With
        With ts_Col(6)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0022", "Type")
            .MappingName = "type_client"
            .Width = 60
        End With
        With ts_Col(7)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0045", "Active")
            .MappingName = "actif"
            .Width = 40
            .ColumnType = eTextBoxColumnType.Boolean
        End With
        With ts_Col(8)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0046", "Sync")
            .MappingName = "sync_a_distance"
            .Width = 40
            .ColumnType = eTextBoxColumnType.Boolean
        End With
        With ts_Col(9)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0047", "Id dern.session")
            .MappingName = "id_session_sync"
            .Width = 60
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
        End With
        With ts_Col(10)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0048", "Date dern.session")
            .MappingName = "date_session_sync"
            .Width = 80
            .ColumnType = eTextBoxColumnType.DateTime
        End With
        With ts_Col(11)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0267", "Date sync.Cube")
            .MappingName = "date_dern_sync_cube"
            .Width = 80
            .ColumnType = eTextBoxColumnType.DateTime
            ' The cube sync date column is given the constant minimum date through MinDate.
            .MinDate = Constantes.ctDATE_MIN

        End With
        With ts_Col(12)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0268", "Host sync.Cube")
            .MappingName = "host_sync_cube"
            .Width = 150
        End With
        ' Widths are computed once here, and the resize handlers repeat this later.
        gri_ListeBases.CalcAutosize()
    End Sub
#End Region

End Class
