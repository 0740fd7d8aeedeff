' Event handlers and list logic for the server administration form: the table and processing
' lists, the maintenance operations (full rebuild, lock removal, compaction, XML export), the
' filters and the printing. Each list loads first, then filters: a Charger method fills a dataset
' through _App_Serveur, binds a new DataView to its grid and calls the matching Filtrer method.
' That Filtrer method sets RowFilter and Sort, selects the first row and refreshes the status
' display. Several handlers do nothing until _FormulaireCharge is set. The rebuild, lock removal,
' drop and purge buttons are enabled only while their own checkbox is ticked.
Imports System.Math
Imports CalreVo.Kernel
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Partial Public Class frmAdminServeur
    Inherits System.Windows.Forms.Form


    '------------------------------------------------------------------------------------
    ' Listing des tables
    '------------------------------------------------------------------------------------


    Private Sub Table_Charger_liste()
        '   Contrôle de l'existence de la table
        dv_ListeTable = New DataView
        ' A new DataView is created on every load, so any filter or sort set earlier is lost until
        ' Table_Filtrer_Liste runs again below. The dataset is filled in place by the application
        ' layer.
        _App_Serveur.Fill_Liste_Table(ds_ListeTable)
        ' If the fill produced no table, nothing is bound and the grid keeps its previous source.
        If ds_ListeTable.Tables.Count <> 0 Then
            dv_ListeTable.Table = ds_ListeTable.Tables(0)
            gri_ListeTables.DataSource = dv_ListeTable
            ' An empty DataMember makes the grid show the DataView itself rather than a child
            ' list.
            gri_ListeTables.DataMember = ""

            ' Filtering runs right after binding, so the checkbox state applies to freshly loaded
            ' data as well.
            Table_Filtrer_Liste()
        End If
    End Sub

    ''' <summary>
    ''' Builds a DataView row filter from the five table-category checkboxes, applies it without
    ''' regard to case, sorts by name, selects the first row and refreshes the status display.
    ''' </summary>
    Private Sub Table_Filtrer_Liste()
        ' Stays empty when every category is checked, and an empty RowFilter shows every table,
        ' including names that match none of the prefixes below.
        Dim filtre As String
        filtre = ""

        '   Contrôle de l'existence de la table
        If ds_ListeTable.Tables.Count <> 0 Then

            ' A filter is built only when at least one box is unchecked. With all five checked,
            ' the filter is left empty.
            If Not chk_FiltreTableData.Checked OrElse Not chk_FiltreTableParam.Checked OrElse Not Chk_FiltreTableCube.Checked _
            OrElse Not chk_FiltreTableTech.Checked OrElse Not chk_FiltreTableSys.Checked Then

                ' The seed clause matches only a table literally named x. If every box is
                ' unchecked, this is the whole filter and the grid shows nothing rather than
                ' everything.
                addOr(filtre, "name = 'x'")

                If chk_FiltreTableData.Checked Then
                    ' Each checked category adds its own clause through addOr. For example,
                    ' checking only data and parameters gives the seed clause plus crmd* and crmp*
                    ' names.
                    addOr(filtre, "name like 'crmd*'")
                End If

                If chk_FiltreTableParam.Checked Then
                    addOr(filtre, "name like 'crmp*'")
                End If

                If Chk_FiltreTableCube.Checked Then
                    addOr(filtre, "name like 'crmk*'")
                End If

                If chk_FiltreTableTech.Checked Then
                    ' The technical category covers three prefixes in one clause.
                    addOr(filtre, "name like 'crmc*' OR name like 'crms*' OR name like 'crmx*'")
                End If

                If chk_FiltreTableSys.Checked Then
                    ' System tables are defined by exclusion: any name not starting with crm.
                    addOr(filtre, "name not like 'crm*'")
                End If
            End If

            Try
                ' Turning off case sensitivity lets a LIKE pattern such as crmd* also match
                ' upper-case names like CRMD_X.
                dv_ListeTable.Table.CaseSensitive = False
                ' An invalid filter expression makes this assignment throw, which the Catch below
                ' handles.
                dv_ListeTable.RowFilter = filtre
            Catch
                ' On error, all filtering is dropped so the grid still shows the full list before
                ' the message is shown.
                dv_ListeTable.RowFilter = ""
                MsgBox("Internal error !")
            End Try

            ' Sorting is applied after filtering and whether the filter succeeded or not.
            dv_ListeTable.Sort = "name"

            ' Select(0) is skipped on an empty view, which has no row zero.
            If dv_ListeTable.Count > 0 Then
                gri_ListeTables.Select(0)
            End If

            ' Rafraichir l'affichage des infos
            Formulaire_afficher_statut()
        End If

    End Sub


    '------------------------------------------------------------------------------------
    ' Listing des traitements
    '------------------------------------------------------------------------------------


    Private Sub Traitement_Init_Grille()
        ' Initialisation de la grille pour le traitement
        ' --------------------------------------------------------------
        Dim tabStyle As New DataGridTableStyle
        ' The array upper bound is 2, so it holds three columns, indices 0 to 2, matching the loop
        ' and the three configurations below.
        Dim tab_Col(2) As VSDataGridTextBoxColumn
        Dim c As Integer
        Dim col As VSDataGridTextBoxColumn


        '   Create the tables and columns styles
        ' --------------------------------------------------------------------
        ' Creating of the table style
        ' --------------------------------------------------------------------

        '   Creation des colonnes en RAM (uniquement sur le client)
        ' --------------------------------------------------------------
        '   Create 3 columns RAM
        For c = 0 To 2
            ' Each column gets its index, and each column's CellFormat event is routed to
            ' Traitement_FormatterCellules. Traitement_Deconnecter_Evenements removes these
            ' handlers again.
            tab_Col(c) = New VSDataGridTextBoxColumn(c)
            AddHandler tab_Col(c).CellFormat, AddressOf Traitement_FormatterCellules
        Next


        '   Creation du style de la table client
        ' --------------------------------------------------------------------
        With gri_ListeTraitement
            ' The caption is a localized string, with the French text as the fallback.
            .CaptionText = g_Local.GetText(Asy.IdRes, "_#0068", "Historique des traitements sur le serveur")
            ' The style is added to the grid before its properties are set. Because it is the same
            ' object, the settings below still reach the grid.
            .TableStyles.Add(tabStyle)
        End With


        '   Apply the columns style. It depends on the index.
        ' --------------------------------------------------------------
        With tabStyle
            .GridColumnStyles.AddRange(tab_Col)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            '   Traitement technique
            .MappingName = "crmx_traitement"
            ' ReadOnly on the table style makes the whole processing history view-only.
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = True
            .AlternatingBackColor = Color.Cyan
        End With


        '   Parametrage des colonnes
        ' --------------------------------------------------------------------
        '   Traitement technique
        col = tab_Col(0)
        With col
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0019", "Id Session")
            ' Each MappingName must match a column of crmx_traitement, or that grid column stays
            ' empty.
            .MappingName = "id_Session"
            .Width = 60
            ' Shown as an integer and right-aligned with StringAlignment.Far, so session ids line
            ' up by digit.
            .ColumnType = eTextBoxColumnType.Integer
            .TextAlignment = StringAlignment.Far
        End With

        col = tab_Col(1)
        With col
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0069", "Code traitement")
            .MappingName = "code_traitement"
            .Width = 140
        End With

        col = tab_Col(2)
        With col
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0070", "Requête SQL")
            .MappingName = "requete_sql"
            .Width = 200
            ' Only the SQL column is marked Autosize. The CalcAutosize call below is what sizes
            ' it.
            .Autosize = True
        End With

        gri_ListeTraitement.CalcAutosize()

    End Sub


    ''' <summary>
    ''' Removes the CellFormat handlers attached in Traitement_Init_Grille by walking the first
    ''' table style's column styles. Only VSDataGridTextBoxColumn entries carry the event.
    ''' </summary>
    Private Sub Traitement_Deconnecter_Evenements()

        ' Declared as Object because GridColumnStyles can hold column styles of other types, which
        ' the TypeOf test skips.
        Dim col As Object

        ' Any exception during unhooking is swallowed, so this can be called even when the grid
        ' has no styles or is partly torn down.
        Try
            If gri_ListeTraitement.TableStyles.Count > 0 Then
                ' Parametrer les colonnes
                For Each col In gri_ListeTraitement.TableStyles(0).GridColumnStyles
                    If TypeOf col Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(col, VSDataGridTextBoxColumn).CellFormat, AddressOf Traitement_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Every cell format request from the three processing columns is handed to the grid's
    ''' SetRowBrushes, which receives the event arguments.
    ''' </summary>
    Private Sub Traitement_FormatterCellules(ByVal sender As Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_ListeTraitement.SetRowBrushes(e)
    End Sub


    ''' <summary>
    ''' Reloads the processing history through _App_Serveur into the crmx_traitement table of
    ''' ds_ListeTraitement, rebinds a new DataView to the grid and applies the standard sort.
    ''' </summary>
    Private Sub Traitement_Charger_liste()
        dv_ListeTraitement = New DataView

        _App_Serveur.Fill_Liste_Traitement(ds_ListeTraitement)

        ' Binding the named table keeps the DataTable name equal to the table style's MappingName,
        ' which the column layout depends on.
        dv_ListeTraitement.Table = ds_ListeTraitement.crmx_traitement

        gri_ListeTraitement.DataSource = dv_ListeTraitement
        gri_ListeTraitement.DataMember = ""

        Traitement_Filtrer_Liste()

    End Sub


    ''' <summary>
    ''' Clears any row filter, sorts by session id descending and then by processing code, selects
    ''' the first row and refreshes the status display.
    ''' </summary>
    Private Sub Traitement_Filtrer_Liste()

        dv_ListeTraitement.RowFilter = ""
        ' Sort example: rows for sessions 12 and 15 show session 15 first, and rows inside one
        ' session are ordered by code_traitement.
        dv_ListeTraitement.Sort = "id_session DESC, code_traitement"

        If dv_ListeTraitement.Count > 0 Then
            gri_ListeTraitement.Select(0)
        End If

        ' Rafraichir l'affichage des infos
        Formulaire_afficher_statut()

    End Sub


    ''' <summary>
    ''' Runs a full server rebuild after two confirmations, asks whether to skip the French
    ''' municipalities table, shows a progress window, runs the rebuild and reports the result.
    ''' </summary>
    Private Sub Reconstruction_Serveur_Lancement()

        Dim bSucces As Boolean, skipList As Boolean

        ' Both confirmations must be answered Yes. Either No cancels before anything is created.
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#0269", "ATTENTION ! Etes-vous certain de vouloir lancer une reconstruction complète du SERVEUR ?!"), MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            If MsgBox(g_Local.GetText(Asy.IdRes, "_#0270", "Etes vous VRAIMENT certain de vouloir détruire et reconstruire le serveur !?"), MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then

                ' This answer becomes the skip flag passed to Reconstruction_Complete_du_Serveur.
                If MsgBox(g_Local.GetText(Asy.IdRes, "_#0161", "La table des communes françaises est longue a traiter. Voulez-vous l'ignorer dans cette reconstruction ?"), MsgBoxStyle.YesNo, g_Local.GetText(Asy.IdRes, "_#0162", "Question")) = MsgBoxResult.Yes Then
                    skipList = True
                Else
                    skipList = False
                End If

                ' A new synchro object is built for each run from _oBag, with a second argument of
                ' True.
                Me._AppSynchro = New claAppSynchroCRM(_oBag, True)
                ' Progress events are routed to f_Rafraichir_Fenetre_Progression, which updates
                ' _frmSynchro. The handler is attached before the window exists, so it relies on
                ' its check of _AppSynchro.
                AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression
                Me._frmSynchro = New frmSynchro
                _frmSynchro.StartPosition = FormStartPosition.CenterScreen
                ' The window is shown modelessly before the rebuild call, which only returns when
                ' the rebuild is over and gives back its success flag.
                _frmSynchro.Show()

                bSucces = _AppSynchro.Reconstruction_Complete_du_Serveur(skipList)

                If bSucces Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0271", "La reconstruction du serveur s'est terminée avec succès."), MsgBoxStyle.Information, "")
                Else
                    ' On failure, the session report from CompteRendu_Session is appended to the
                    ' error message.
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0272", "La reconstruction du serveur s'est terminée en erreur !") & Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
                End If

                Me._frmSynchro.Close()
                Me._frmSynchro.Dispose()

                ' Clearing the reference makes any later progress event a no-op in
                ' f_Rafraichir_Fenetre_Progression.
                Me._AppSynchro = Nothing

            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes the server synchronisation lock after one confirmation. It first reads the lock so
    ''' that a missing lock gets its own message.
    ''' </summary>
    Private Sub RemoveLock_Lancement()
        ' Lancement de la suppression du lock utile pour les synchro

        If MsgBox(g_Local.GetText(Asy.IdRes, "_#0258", "ATTENTION ! Etes-vous certain de vouloir supprimer le verrou de synchronisation ?!"), MsgBoxStyle.YesNo, "") <> MsgBoxResult.No Then
            ' Lire le statut du verrou
            If Not _App_Lock.Read_Lock_Synchronisation_Serveur() Then
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0256", "Il n'y a aucun verrou de positionné."), MsgBoxStyle.Information, "")
            Else
                ' Success is reported only when the delete call returns True and a re-check of
                ' Lock_Serveur_Synchro_Pose shows the lock gone. Otherwise no message is shown.
                If _App_Lock.Supprimer_Lock_Synchronisation_Serveur AndAlso _App_Lock.Lock_Serveur_Synchro_Pose = False Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0257", "Le verrou a été supprimé avec succès."), MsgBoxStyle.Information, "")
                End If
                ' The maintenance and lock area is re-laid out after any removal attempt,
                ' successful or not.
                Formulaire_Agencer_Maintenance_Lock()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Shrinks the configured server database and reorganizes or rebuilds its indexes, showing a
    ''' wait cursor during the call.
    ''' </summary>
    Private Sub Compacter_Lancement()

        Dim bSucces As Boolean

        Me.Cursor = Cursors.WaitCursor

        ' The database name comes from _App_Serveur, the same object that runs the operation.
        bSucces = _App_Serveur.ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(_App_Serveur.Srv_DataBaseName)

        If bSucces Then
            ' The %1 placeholder in the localized text is filled with the database name.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0210", "La compression et réorganisation de la base %1 s'est terminée avec succès.", _App_Serveur.Srv_DataBaseName), MsgBoxStyle.Information, "")
        Else
            ' On failure, the message shown is the application layer's last error text,
            ' g_AppLayer.ErrorMsg.
            MsgBox(g_AppLayer.ErrorMsg, MsgBoxStyle.Exclamation, "")
        End If

        ' The cursor is restored only after the message box closes, because MsgBox blocks.
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Pushes the synchro object's current percentage and state text to the progress window. Events
    ''' arriving after the rebuild ends are ignored because _AppSynchro is then Nothing.
    ''' </summary>
    Private Sub f_Rafraichir_Fenetre_Progression()
        If Not _AppSynchro Is Nothing Then
            ' Rafraichir l'etat 
            _frmSynchro.ModifieEtatProgression2(CShort(_AppSynchro.PourcentageProgression), _AppSynchro.EtatProgression)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose a backup folder, starting from the current one, saves it, then runs the
    ''' XML export.
    ''' </summary>
    Private Sub Maintenance_Exporter()

        Dim f As New FolderBrowserDialog

        f.Description = g_Local.GetText(Asy.IdRes, "_#0154", "Choisissez le répertoire de stockage de vos fichiers de sauvegarde") & " :"
        f.SelectedPath = _App_Serveur.Srv_Sauvegarde_Dossier

        ' Cancelling the dialog changes nothing and exports nothing.
        If f.ShowDialog = DialogResult.OK Then
            ' The folder is saved before ExportXML is called, and ExportXML takes no path
            ' argument.
            _App_Serveur.Enregistrer_SauvegardeDossier(f.SelectedPath)
            _App_Serveur.ExportXML()
        End If

        ' The dialog is disposed on both paths because it is created with New on each call.
        f.Dispose()
        f = Nothing

    End Sub


    ''' <summary>
    ''' Closes the form without any save step.
    ''' </summary>
    Private Sub btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Fermer.Click
        ' But : Fermeture de la fenêtre sans rien sauver 
        ' -------------------------------------

        Me.Close()
    End Sub


#Region "Boutons ToolBar"


    ''' <summary>
    ''' Maps toolbar buttons to actions by their position, so reordering the buttons changes which
    ''' action runs. Positions other than 0 to 2 do nothing.
    ''' </summary>
    Private Sub bar_Bases_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles bar_bases.ButtonClick
        ' But : Gerer les événements sur la bar d'outil des Bases
        ' --------------------------------------------------------------------

        Select Case bar_bases.Buttons.IndexOf(e.Button)
            Case 0      ' Nouveau
                Base_Nouveau()
            Case 1      ' Modifier
                Base_Modifier()
            Case 2      ' Voir
                Base_Zoomer()
        End Select

    End Sub

    ''' <summary>
    ''' Same position-based mapping for the session toolbar: 0 modifies, 1 zooms, and any other
    ''' position is ignored.
    ''' </summary>
    Private Sub bar_Sessions_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles bar_Session.ButtonClick
        ' But : Gerer les événements sur la bar d'outil des sessions
        ' --------------------------------------------------------------------

        Select Case bar_Session.Buttons.IndexOf(e.Button)
            Case 0  ' Modifier
                Session_Modifier()
            Case 1  ' Voir
                Session_Zoomer()
        End Select

    End Sub


#End Region


#Region "Maintenance Functional"


#Region "Sauvegarde"


    ''' <summary>
    ''' Saves the database description. An empty description is refused with a message and nothing
    ''' is written.
    ''' </summary>
    Private Sub btn_ModifierSrvBaseDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ModifierSrvBaseDescription.Click
        ' But : Modifier la description de la base crm
        ' -------------------------

        If txt_SrvBaseDescription.BoxText.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0071", "Veuillez donner une description de cette base."), MsgBoxStyle.Information, "")
            Exit Sub
        End If

        _App_Serveur.Enregistrer_BaseDescription(txt_SrvBaseDescription.BoxText)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the organisation name. An empty value is refused before anything reaches the database.
    ''' </summary>
    Private Sub btn_ModifierSrvOrganisation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ModifierSrvOrganisation.Click
        '   Verifier qu'il y ait bien un nom de boîte
        If txt_SrvOrganisation.BoxText.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0152", "Veuillez entrer le nom de la société."), MsgBoxStyle.Information, "")
            Exit Sub
        End If

        '   L'enregistrer dans la base
        _App_Serveur.Enregistrer_Organisation(txt_SrvOrganisation.BoxText)
    End Sub


    ''' <summary>
    ''' The checklist is saved and geolocation re-laid out only when the options save reports
    ''' success. On failure, nothing else happens and no message is shown here.
    ''' </summary>
    Private Sub btn_ModifierOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ModifierOptions.Click
        '   Modification des options de la base
        If Formulaire_Sauvegarder_Options_CRM() Then
            Cubes_Sauvegarder_Checklist_Serveur()
            Formulaire_Agencer_Geolocalisation()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0100", "La mise à jour de la base a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")
        End If
    End Sub


#End Region


#Region "Lock / Connect"


    Private Sub btn_BasculerMaintenance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BasculerMaintenance.Click
        ' Toggles the database-enabled flag on the server, then re-lays out the maintenance and
        ' lock area to show the new state.
        _App_Serveur.Basculer_FlagBaseEnabled()
        Formulaire_Agencer_Maintenance_Lock()
    End Sub

    Private Sub btn_Actualiser_Etat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Actualiser_Etat.Click
        ' Refreshes the maintenance and lock display without changing anything.
        Formulaire_Agencer_Maintenance_Lock()
    End Sub


#End Region


#Region "Grille des bases"


    Private Sub btn_RechercherMachine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RechercherMachine.Click
        ' ! Le filtre et les critères sont dans Parametre_Init (reference unique)
        Base_Filtrer_Liste()
    End Sub

    Private Sub btn_InitRechercherMachine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherMachine.Click
        ' ! Le filtre et les critères sont dans Base_Init (reference unique)
        txt_FiltreBaseMachine.BoxText = ""
        ' Clearing the machine filter box before re-filtering brings back the unfiltered base
        ' list.
        Base_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Shared Enter-key handler for the machine filter and session id boxes. ChrW(13) is the
    ''' carriage return sent by the Enter key.
    ''' </summary>
    Private Sub txt_filtrebasemachine_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FiltreBaseMachine.KeyPress, txt_FiltreSessionId.KeyPress
        If e.KeyChar.Equals(ChrW(13)) Then
            If sender Is txt_FiltreSessionId Then
                ' The session id box reloads the sessions, whereas the machine box only re-filters
                ' the base list already loaded.
                Session_Charger_liste()
            Else
                Base_Filtrer_Liste()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-filters the bases when the inactive-bases box changes, but only once _FormulaireCharge is
    ''' set.
    ''' </summary>
    Private Sub chk_FiltreBaseInactive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreBaseInactive.CheckedChanged
        ' Rafraichir la liste des bases
        If _FormulaireCharge Then Base_Filtrer_Liste()
    End Sub

    Private Sub btn_Administrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Administrer.Click
        ' Mettre à jour la base de données
        If _FormulaireCharge Then
            ' Base_Administrer runs only once _FormulaireCharge is set. Before that, a click does
            ' nothing.
            Base_Administrer()
        End If
    End Sub


#End Region


#Region "Grille des sessions"


    ''' <summary>
    ''' The wait cursor covers only the synchronous reload. The cursor goes back to normal once
    ''' Session_Charger_liste returns.
    ''' </summary>
    Private Sub btn_Recherchersession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RechercherSession.Click
        ' Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Rafraichir la liste des sessions
        ' ! Le filtre et les critères sont dans Parametre_Init (reference unique)
        Session_Charger_liste()

        ' Remettte le curseur en mode normal
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub


    ''' <summary>
    ''' Clears the session id filter, then reloads, so the list is fetched without that criterion.
    ''' </summary>
    Private Sub btn_InitRecherchersession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherSession.Click
        ' ! Le filtre et les critères sont dans Parametre_Init (reference unique)
        txt_FiltreSessionId.BoxText = ""

        '   Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Rafraichir la liste
        Session_Charger_liste()

        '   Remettte le curseur en mode normal
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Same reset pattern, but for the base filter of the session list.
    ''' </summary>
    Private Sub btn_InitRechercherbase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherBase.Click
        ' ! Le filtre et les critères sont dans Parametre_Init (reference unique)
        txt_FiltreSessionBase.BoxText = ""

        '   Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Rafraichir la liste
        Session_Charger_liste()

        '   Remettte le curseur en mode normal
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub



    ''' <summary>
    ''' The error and document checkboxes only re-filter the loaded sessions, with no reload.
    ''' </summary>
    Private Sub chk_FiltreSessionXXX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreSessionErreur.CheckedChanged, chk_FiltreSessionDoc.CheckedChanged
        ' Rafraichir la liste des sessions
        If _FormulaireCharge Then Session_Filtrer_Liste()
    End Sub

    ''' <summary>
    ''' Unlike the error and document boxes, toggling the limit triggers a full reload rather than a
    ''' re-filter.
    ''' </summary>
    Private Sub chk_FiltreSessionLimite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreSessionLimite.CheckedChanged
        ' Rafraichir la liste des sessions
        If _FormulaireCharge Then Session_Charger_liste()
    End Sub

    Private Sub txt_FiltreSessionLimite_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FiltreSessionLimite.Validated
        ' A new limit value reloads only when the limit checkbox is ticked, since otherwise it
        ' would have no effect.
        If _FormulaireCharge AndAlso chk_FiltreSessionLimite.Checked Then Session_Charger_liste()
    End Sub


    ''' <summary>
    ''' Keeps the session date range ordered. When both dates are set and the end falls before the
    ''' new start, the end is moved up to the start. For example, start 10 with end 5 gives end 10.
    ''' </summary>
    Private Sub dat_FiltreSessionDebut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_FiltreSessionDebut.Validated
        ' Rafraichir les critères de date
        If _FormulaireCharge AndAlso Not dat_FiltreSessionDebut.IsNullDate() And Not dat_FiltreSessionFin.IsNullDate() AndAlso dat_FiltreSessionFin.BoxDate < dat_FiltreSessionDebut.BoxDate Then
            dat_FiltreSessionFin.BoxDate = dat_FiltreSessionDebut.BoxDate
        End If
    End Sub

    ''' <summary>
    ''' The mirror rule: if the new end is before the start, the start is moved down to the end. For
    ''' example, start 10 with end 5 gives start 5.
    ''' </summary>
    Private Sub dat_FiltreSessionFin_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dat_FiltreSessionFin.Validated
        ' Rafraichir les critères de date
        If _FormulaireCharge AndAlso Not dat_FiltreSessionDebut.IsNullDate() And Not dat_FiltreSessionFin.IsNullDate() AndAlso dat_FiltreSessionFin.BoxDate < dat_FiltreSessionDebut.BoxDate Then
            dat_FiltreSessionDebut.BoxDate = dat_FiltreSessionFin.BoxDate
        End If
    End Sub

#End Region


#End Region


#Region "Shortcut Paste"


    ''' <summary>
    ''' A right-button click pastes clipboard text with surrounding whitespace trimmed. A non-text
    ''' clipboard leaves the field unchanged.
    ''' </summary>
    Private Sub txt_cleAPI_Geocodage_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_cleAPI_Geocodage.RightButtonClick
        If My.Computer.Clipboard.ContainsText Then
            txt_cleAPI_Geocodage.BoxText = My.Computer.Clipboard.GetText().Trim
        End If
    End Sub

    ''' <summary>
    ''' Same trimmed paste for the geolocation key field.
    ''' </summary>
    Private Sub txt_cleAPI_Geolocalisation_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_cleAPI_Geolocalisation.RightButtonClick
        If My.Computer.Clipboard.ContainsText Then
            txt_cleAPI_Geolocalisation.BoxText = My.Computer.Clipboard.GetText().Trim
        End If
    End Sub

#End Region


#Region "Modif historique"


    ''' <summary>
    ''' One handler serves both search buttons of the modification history. Each reloads the full
    ''' list.
    ''' </summary>
    Private Sub btn_RechercherModifHisto_x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RechercherModifHistoCle.Click, btn_RechercherModifHisto.Click
        ' Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Rafraichir la liste des modifications
        ' ! Le filtre Parametre_Init (reference unique)
        ModifHisto_Charger_liste()

        ' Remettte le curseur en mode normal
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub


    ''' <summary>
    ''' Clears both the session and the base filter boxes, then reloads the history.
    ''' </summary>
    Private Sub btn_InitRechercherModifHisto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherModifHisto.Click
        ' Plus d'info dans Formulaire_Parametrer_Libelle
        txt_FiltreModifHistoSession.BoxText = ""
        txt_FiltreModifHistoBase.BoxText = ""
        ModifHisto_Charger_liste()
    End Sub


    ''' <summary>
    ''' Clears only the table key filter, so the session and base criteria stay in force for the
    ''' reload.
    ''' </summary>
    Private Sub btn_InitRechercherModifHistoCle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitRechercherModifHistoCle.Click
        ' Plus d'info dans Formulaire_Parametrer_Libelle
        txt_FiltreModifHistoCleTable.BoxText = ""

        '   Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Rafraichir la liste
        ModifHisto_Charger_liste()

        '   Remettte le curseur en mode normal
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Enter in any of the three history filter boxes reloads the history under a wait cursor.
    ''' </summary>
    Private Sub txt_FiltreModifHisto_x_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FiltreModifHistoSession.KeyPress, txt_FiltreModifHistoCleTable.KeyPress, txt_FiltreModifHistoBase.KeyPress
        If e.KeyChar.Equals(ChrW(13)) Then

            '   Définir le curseur en mode WAIT
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Rafraichir la liste
            ModifHisto_Charger_liste()

            '   Remettte le curseur en mode normal
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If
    End Sub


#End Region


#Region "Lock"


    Private Sub chk_SupprLock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SupprLock.CheckedChanged
        ' The lock removal button is enabled only while its checkbox is ticked, which requires two
        ' deliberate actions.
        btn_SupprLock.Enabled = chk_SupprLock.Checked()
    End Sub


    Private Sub btn_SupprLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SupprLock.Click
        ' Clicking also asks for confirmation inside RemoveLock_Lancement.
        RemoveLock_Lancement()
    End Sub


#End Region


#Region "Initialiser la base"


    Private Sub chk_InitBaseServeur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_InitBaseServeur.CheckedChanged
        ' Arms the rebuild button, which itself asks two confirmations before anything runs.
        btn_InitBaseServeur.Enabled = chk_InitBaseServeur.Checked()
    End Sub


    Private Sub btn_InitBaseServeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_InitBaseServeur.Click
        Reconstruction_Serveur_Lancement()
    End Sub


#End Region


#Region "Supprimer la base"


    Private Sub chk_DropBase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_DropBase.CheckedChanged
        ' Dropping the database also needs its checkbox ticked before the button is usable.
        btn_DropBase.Enabled = chk_DropBase.Checked()
    End Sub


    Private Sub btn_DropBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DropBase.Click
        Serveur_Drop_Base()
    End Sub


#End Region


#Region "Purge de l'historique des modifications"


    Private Sub chk_PurgeHisto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_PurgeHisto.CheckedChanged
        ' The history purge follows the same checkbox-then-button guard.
        btn_PurgeHisto.Enabled = chk_PurgeHisto.Checked()
    End Sub


    Private Sub btn_PurgeHisto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PurgeHisto.Click
        ModifHisto_Purge()
    End Sub


#End Region


#Region "Compactage"


    Private Sub btn_CompacterBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CompacterBase.Click
        ' Compaction has no arming checkbox and starts right away.
        Compacter_Lancement()
    End Sub


#End Region


#Region "Export XML"


    Private Sub btn_Export_XML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Export_XML.Click
        ' Export goes through the folder dialog in Maintenance_Exporter, and cancelling it exports
        ' nothing.
        Maintenance_Exporter()
    End Sub



#End Region


#Region "Gestion des tables"


    ''' <summary>
    ''' Any of the five category checkboxes re-applies the table filter locally without reloading,
    ''' once _FormulaireCharge is set.
    ''' </summary>
    Private Sub chk_FiltreTable_x_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FiltreTableData.CheckedChanged, chk_FiltreTableTech.CheckedChanged, chk_FiltreTableSys.CheckedChanged, Chk_FiltreTableCube.CheckedChanged, chk_FiltreTableParam.CheckedChanged
        ' Rafraichir la liste des tables
        If _FormulaireCharge Then Table_Filtrer_Liste()
    End Sub


#End Region


#Region "Préférences"


    Private Sub btn_Sauvegarder_Preferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sauvegarder_Preferences.Click
        ' Saving is delegated entirely. This handler adds no check or message.
        Formulaire_Sauvegarder_Preferences()
    End Sub


    ''' <summary>
    ''' Sends a test mail from the administrator address to itself through the entered SMTP server
    ''' and port, then reports one of three outcomes.
    ''' </summary>
    Private Sub btn_Envoi_Mail_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Envoi_Mail_Test.Click
        Dim oMail As New claMailService
        Dim sujet As String
        Dim msg As String

        '   Verifier la saisie du serveur SMTP
        If txt_SmtpServer.BoxText.Length = 0 Then
            ' Both the SMTP server and the admin address must be filled in. Focus is moved to the
            ' first missing field.
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0244", "Veuillez saisir l'adresse du serveur de messagerie du courrier sortant (SMTP)."), MsgBoxStyle.Information, "")
            txt_SmtpServer.Focus()
            Exit Sub
        End If

        '   Verifier la saisie de l'adresse de l'administrateur
        If txt_AdminEmail.BoxText.Length = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0245", "Veuillez saisir l'adresse eMail de l'administrateur de la base."), MsgBoxStyle.Information, "")
            txt_AdminEmail.Focus()
            Exit Sub
        End If

        '   Définir le curseur en mode WAIT
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        sujet = g_Local.GetText(Asy.IdRes, "_#0246", "Test Envoi d'eMail")

        With oMail
            .SmtpServer = txt_SmtpServer.BoxText
            ' The port is read as an integer from the port box.
            .SmtpPort = txt_SmtpPort.GetIntegerValue()
            .From = txt_AdminEmail.BoxText
            .To = txt_AdminEmail.BoxText
            ' Copy and blind-copy are set to empty, so only the administrator receives the test.
            .Cc = ""
            .Bcc = ""
            .Subject = "[ReflexClient-Administration] " & sujet
            .Body = sujet

            If .Send() Then
                msg = g_Local.GetText(Asy.IdRes, "_#0247", "Un email a été envoyé avec succès.")
                ' The cursor is restored before each message box so the dialog does not appear
                ' under a wait cursor.
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox(msg, MsgBoxStyle.Information, sujet)
            ' Flag_erreur_transport separates a failed connection to the mail server from other
            ' send failures. The two get different messages.
            ElseIf .Flag_erreur_transport Then
                msg = g_Local.GetText(Asy.IdRes, "_#0248", "La connexion avec le serveur de messagerie a échoué.") & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0249", "L'email n'a pas pu être envoyé.")
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox(msg, MsgBoxStyle.Critical, sujet)
            Else
                msg = g_Local.GetText(Asy.IdRes, "_#0249", "L'email n'a pas pu être envoyé.")
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox(msg, MsgBoxStyle.Critical, sujet)
            End If
        End With

    End Sub


#End Region


#Region "Impression des informations"


#Region "Impression stats/tables/base"


    ''' <summary>
    ''' One handler for the three print buttons. Only a preview is opened here, and the page content
    ''' is produced in PrintDocument1_PrintPage.
    ''' </summary>
    Private Sub btn_xxxImprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btn_TablesImprimer.Click, btn_StatsImprimer.Click, btn_BasesImprimer.Click
        ' Ouvrir l'aperçu avant impression
        _Win_Print.Ouvrir_Apercu()
        Exit Sub
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Each page starts with NewPage and ends with the page footer. What goes between depends
        ' on the tab selected when the page is printed.
        _Win_Print.NewPage()
        If ong_Stats Is Ongr_AdminServeur.SelectedTab Then
            Impression_Stats(e)
        ElseIf ong_Tables Is Ongr_AdminServeur.SelectedTab Then
            gri_ListeTables.PrintPage(e)
        ElseIf ong_Bases Is Ongr_AdminServeur.SelectedTab Then
            ' On any other tab, only the new-page call and the footer are produced.
            gri_ListeBases.PrintPage(e)
        End If
        _Win_Print.Imprimer_bas_page(e)
    End Sub


    ''' <summary>
    ''' Prints the statistics tab: the title, then the tab's data controls placed relative to the
    ''' margins, then the file list.
    ''' </summary>
    Private Sub Impression_Stats(ByVal e As System.Drawing.Printing.PrintPageEventArgs)


        Dim location As New Point        ' Le champ d'impression des controles

        '   Imprimer le titre
        _Win_Print.Imprimer_Titre(e, ong_Stats.Text)

        '   Calculer toutes les valeurs d'origine pour se met à la place de MARGE_TOP
        location.X = e.MarginBounds.X - txt_InfoSize.Left
        ' location.Y is the margin top minus txt_InfoSize_Data.Top plus 50. For example, a margin
        ' of 100 and a Top of 30 give 120.
        location.Y = e.MarginBounds.Y - txt_InfoSize_Data.Top + 50

        '   Ajouter les informations dynamiquement
        _oVSCtlManager.Imprimer_Controles_DataBox(e, ong_Stats.Controls, location, False)

        ' Afficher la liste des fichiers
        gri_ListeFichiers.PrintFrame(e, New Point(location.X, 300), 20)

    End Sub

    ''' <summary>
    ''' Builds a localized explanation of the calendar uniqueness option and shows it in a popup
    ''' titled with the checkbox text.
    ''' </summary>
    Private Sub pic_pref_Agenda_Unicite_Click(sender As Object, e As EventArgs) Handles pic_pref_Agenda_Unicite.Click
        Dim MsgInfo As String
        MsgInfo = g_Local.GetText(Asy.IdRes, "_#0273", "Si cette option est active, il ne vous sera pas possible de synchroniser plusieurs bases Reflexclient avec un même calendrier Outlook/Google.")

        MsgInfo &= vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0274", "On utilise cette option quand un utilisateur a plusieurs bases Reflexclient qu'il souhaite toutes synchroniser avec Outlook/Google.")
        MsgInfo &= vbCrLf & g_Local.GetText(Asy.IdRes, "_#0275", "La préconisation est alors de créer un calendrier Outlook/Google pour chaque base Reflexclient.")

        ' The icon's Left and Top are converted to screen coordinates through
        ' ong_Preferences.PointToScreen, which places the popup at the icon.
        Formulaire_Ouvrir_Popup(Me.ong_Preferences.PointToScreen(New Point(pic_pref_Agenda_Unicite.Left, pic_pref_Agenda_Unicite.Top)), Me.chk_pref_Agenda_Unicite.Text, MsgInfo)

    End Sub

    ''' <summary>
    ''' Explains the organiser keyword option with three localized lines, the third after a blank
    ''' line.
    ''' </summary>
    Private Sub pic_pref_Agenda_Organisateur_Click(sender As Object, e As EventArgs) Handles pic_pref_Agenda_Organisateur.Click
        Dim MsgInfo As String
        MsgInfo = g_Local.GetText(Asy.IdRes, "_#0276", "Lors de la création dans Outlook/Google d'un rendez-vous avec des participants,")
        MsgInfo &= vbCrLf & g_Local.GetText(Asy.IdRes, "_#0277", "exiger la présence d'un mot-clé pour synchroniser le rendez-vous dans Reflexclient.")

        MsgInfo &= vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0278", "Sans cette option, les rendez-vous avec des participants seront systématiquement ajoutés dans Reflexclient.")

        Formulaire_Ouvrir_Popup(Me.ong_Preferences.PointToScreen(New Point(pic_pref_Agenda_Organisateur.Left, pic_pref_Agenda_Organisateur.Top)), Me.chk_pref_Agenda_Organisateur.Text, MsgInfo)
    End Sub

    ''' <summary>
    ''' The popup title comes from chk_pref_Agenda_Invitation, and text _#0277 is shared with the
    ''' organiser explanation.
    ''' </summary>
    Private Sub pic_pref_Agenda_Particip_Click(sender As Object, e As EventArgs) Handles pic_pref_Agenda_Particip.Click
        Dim MsgInfo As String
        MsgInfo = g_Local.GetText(Asy.IdRes, "_#0279", "Lors de la réception dans Outlook/Google d'une invitation à un rendez-vous,")
        MsgInfo &= vbCrLf & g_Local.GetText(Asy.IdRes, "_#0277", "exiger la présence d'un mot-clé pour synchroniser le rendez-vous dans Reflexclient.")
        MsgInfo &= vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#0280", "Sans cette option, les invitations de la part de contacts dont l'email est connu dans Reflexclient seront systématiquement ajoutées dans Reflexclient.")
        Formulaire_Ouvrir_Popup(Me.ong_Preferences.PointToScreen(New Point(pic_pref_Agenda_Particip.Left, pic_pref_Agenda_Particip.Top)), Me.chk_pref_Agenda_Invitation.Text, MsgInfo)
    End Sub

#End Region

#End Region

End Class
