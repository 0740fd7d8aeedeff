' Runs the cube update form's progress display, source-file check and import, message output and
' control events. Button handlers test _FormulaireGele, then wrap their action between
' Formulaire_Geler and Formulaire_Degeler using the same eJetonGelFormulaire token. Long work
' follows a fixed sequence: f_Progression_Start disables the form and shows the progress panel.
' Refreshes then come from _oBaseERP events or from _Win_Synchro values, and f_Progression_Stop
' enables the form again. Elapsed time comes from the shared _Chrono stopwatch, so f_StartChrono
' must run before f_getChronoTime returns anything other than zeros.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class frmCubeMaj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tokens that name the action freezing the form; each handler below passes the same token to
    ''' Formulaire_Geler and Formulaire_Degeler.
    ''' </summary>
    Public Enum eJetonGelFormulaire
        MAJAuto_Parametres
        Chargement_Liste_Cubes
        Test_Connexion
        Import_Passerelle
        Synchro
        Delete
    End Enum

#Region "Affichage du temps et de progression"

    ''' <summary>
    ''' Checks the source folder, requires at least one checked cube and a non-blank folder, then
    ''' connects and calls Importer_Source_Donnees with False as its second argument, reporting the
    ''' outcome.
    ''' </summary>
    Private Sub Source_Fichiers_Verifier()

        Dim oBI As New claDataBaseInfo
        ' Ok starts True and CR empty; both are overwritten once the connection is attempted.
        Dim Ok As Boolean : Ok = True
        Dim CR As String = ""

        If Not Source_Fichiers_Controler_Existance_Dossier() Then Return

        If _Liste_Cubes_Coches.Count = 0 Then f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1977", "Aucun cube n'est configuré pour une synchronisation."), MsgBoxStyle.Critical, Text) : Return
        If String.IsNullOrWhiteSpace(txt_DossierSource.BoxText) Then f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1977", "Aucun cube n'est configuré pour une synchronisation."), MsgBoxStyle.Critical, Text) : Return

        Cursor.Current = Cursors.WaitCursor

        oBI = Connexion_Construire_BaseInfo()
        Connexion_Initialiser_Base_Source(oBI, g_WinUser.Id_Env)
        Ok = _oBaseERP.Connexion(oBI)
        ' If the connection fails, the connection error text is what the user sees.
        CR = _oBaseERP.ErrorMsg

        If Ok Then
            Ok = _oBaseERP.Importer_Source_Donnees(oBI, False)
            ' On a successful connection, the import report replaces the connection message.
            CR = _oBaseERP.CompteRendu
        End If
        ' Terminate runs whether or not the connection or import succeeded.
        _oBaseERP.Terminate()

        ' Re-layout and parameter reload happen before any message box, for both success and
        ' failure.
        Formulaire_Agencer_Source()
        Charger_Configuration_Parametres()

        ' The cursor is restored before the modal message so the wait cursor does not stay over
        ' the dialog.
        Cursor.Current = Cursors.Default

        If Ok Then
            MsgBox(CR, MsgBoxStyle.Information, Text)
        Else
            Source_Fichiers_Afficher_Erreur(CR)
        End If

    End Sub

    ''' <summary>
    ''' Runs the import while showing progress: the stopwatch starts, the progress handler is
    ''' attached only for the duration of Importer_Source_Donnees, and the import result is
    ''' returned.
    ''' </summary>
    Private Function Source_Fichiers_Importer_Interactif(ByVal p_BaseInfo As claDataBaseInfo, ByVal p_Importer As Boolean) As Boolean

        f_Progression_Start(g_Local.GetText(Asy.IdRes, "_#2012", "Progression de l'import des fichiers sources"))
        f_StartChrono()

        ' Brancher l'event avec Handles lève l'exception "an unhandled exception the handler of the Click event of a control"
        AddHandler _oBaseERP.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action
        Source_Fichiers_Importer_Interactif = _oBaseERP.Importer_Source_Donnees(p_BaseInfo, p_Importer)
        ' Detaching after each call keeps the next call from adding a second subscription, which
        ' would refresh the display twice per event.
        RemoveHandler _oBaseERP.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action

        f_Progression_Stop()

    End Function

    ''' <summary>
    ''' When import.log exists in the source folder, offers a button to open it; otherwise shows a
    ''' plain critical message.
    ''' </summary>
    Private Sub Source_Fichiers_Afficher_Erreur(p_compte_rendu As String)

        Dim ImportLogFile As String
        Try
            ImportLogFile = My.Computer.FileSystem.CombinePath(txt_DossierSource.BoxText, "import.log")
        Catch ex As Exception
            ' CombinePath can throw on an invalid folder text; the empty path then fails
            ' FileExists and the plain message is shown.
            ImportLogFile = String.Empty
        End Try

        If Not My.Computer.FileSystem.FileExists(ImportLogFile) Then

            f_AffMsg(p_compte_rendu, MsgBoxStyle.Critical, Text)

        Else

            Dim Reponse As eMsgBoxResult
            Reponse = frmMsgBox.ShowMsg(p_compte_rendu, "", "", g_Local.GetText(Asy.IdRes, "_#1965", "Voir le journal"), g_Local.GetText(Asy.IdRes, "_#0367", "Fermer"), eMsgBoxIcon.Critical, Me.Text)

            ' Only a result of 3 opens the log; any other result simply closes the dialog.
            If Reponse = 3 Then
                Source_Fichiers_Afficher_Journal()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Starts a process with import.log as its file name; returns silently if the path cannot be
    ''' built or the file is absent.
    ''' </summary>
    Private Sub Source_Fichiers_Afficher_Journal()

        Dim fichier As String
        Try
            fichier = My.Computer.FileSystem.CombinePath(txt_DossierSource.BoxText, "import.log")
        Catch ex As Exception
            Return
        End Try

        If My.Computer.FileSystem.FileExists(fichier) Then
            Dim Reponse As New System.Diagnostics.Process
            Reponse.StartInfo.FileName = fichier
            Reponse.StartInfo.Arguments = ""
            Reponse.StartInfo.CreateNoWindow = True
            Reponse.Start()
        End If

    End Sub

    ''' <summary>
    ''' Creates the stopwatch on first use; if it is already running, the elapsed time is kept
    ''' rather than restarted.
    ''' </summary>
    Private Sub f_StartChrono()
        If Me._Chrono Is Nothing Then Me._Chrono = New Stopwatch
        If Me._Chrono.IsRunning Then Exit Sub ' On sait jamais
        ' Reset before Start makes the count begin at zero even after an earlier stop.
        Me._Chrono.Reset()
        Me._Chrono.Start()
    End Sub

    ''' <summary>
    ''' No-op when the stopwatch was never created.
    ''' </summary>
    Private Sub f_ResetChrono()
        If Me._Chrono IsNot Nothing Then Me._Chrono.Reset()
    End Sub

    ''' <summary>
    ''' Stopping also makes f_getChronoTime return zeros, since it reads only a running stopwatch.
    ''' </summary>
    Private Sub f_StopChrono()
        If Me._Chrono IsNot Nothing Then Me._Chrono.Stop()
    End Sub

    ''' <summary>
    ''' Formats the elapsed time as hh:mm:ss followed by two spaces; for example, 3725 seconds gives
    ''' "01:02:05  ".
    ''' </summary>
    Private Function f_getChronoTime() As String
        If Me._Chrono IsNot Nothing AndAlso
           Me._Chrono.IsRunning Then
            Dim ts As TimeSpan = Me._Chrono.Elapsed
            Return String.Format("{0:00}:{1:00}:{2:00}  ", ts.Hours, ts.Minutes, ts.Seconds)
        Else
            Return "00:00:00  " ' Valeur par défaut : retourne le temps nul
        End If
    End Function

    ''' <summary>
    ''' Replaces an empty message with a stack trace and also logs critical messages in the
    ''' application journal. In batch mode it writes to the batch journal and returns Abort without
    ''' showing a dialog.
    ''' </summary>
    Private Function f_AffMsg(p_msg As String, ByVal p_style As MsgBoxStyle, ByVal p_title As String) As MsgBoxResult
        If String.IsNullOrWhiteSpace(p_msg) Then p_msg = SystemTools.GetStacktrace(False, True)
        If p_style = MsgBoxStyle.Critical Then
            g_AppLayer.Ajouter_Info_Journal(p_msg)
        End If
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
            ' Callers in batch mode therefore always receive Abort and never a user choice.
            Return MsgBoxResult.Abort
        Else
            Return MsgBox(p_msg, p_style, p_title)
        End If
    End Function

    ''' <summary>
    ''' Refreshes the elapsed time together with the current action text.
    ''' </summary>
    Private Sub f_Afficher_Action_en_cours(ByVal p_texte As String)
        txt_TempsEcoule.BoxText = f_getChronoTime()
        lbl_ActionEnCours.Text = p_texte
    End Sub

    ''' <summary>
    ''' Disables the whole form and swaps the info panel for the progress panel; f_Progression_Stop
    ''' must follow to enable the form again.
    ''' </summary>
    Private Sub f_Progression_Start(ByVal p_texte As String)
        Cursor.Current = Cursors.WaitCursor
        Me.Enabled = False
        lbl_Progression.Text = p_texte
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        lbl_Message_Progression.Text = ""
        ' The detailed action group stays hidden until f_Progression_Montrer shows it.
        grp_action_en_cours.Visible = False
        pan_Info.Visible = False
        pan_Progression.Visible = True
        txt_TempsEcoule.Visible = True
    End Sub

    Private Sub f_Progression_Stop()
        pan_Progression.Visible = False
        pan_Info.Visible = True
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        lbl_Progression.Text = ""
        lbl_Message_Progression.Text = ""

        grp_action_en_cours.Visible = False
        Me.Enabled = True
        Cursor.Current = Cursors.Default
        ' Pumps pending messages so the restored panels repaint at once.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the detailed action group; the block number, count and code fields appear only when
    ''' _Win_Synchro reports at least one block.
    ''' </summary>
    Private Sub f_Progression_Montrer()

        If _Win_Synchro.NbBlocsTotal = 0 Then
            Me.txt_NbBlocsTotal.Visible = False
            Me.txt_NumBlocCourant.Visible = False
            Me.txt_CodeBloc.Visible = False
        Else
            Me.txt_NbBlocsTotal.Visible = True
            Me.txt_NumBlocCourant.Visible = True
            Me.txt_CodeBloc.Visible = True
        End If

        grp_action_en_cours.Visible = True
        Application.DoEvents()

    End Sub

    Private Sub f_Progression_Cacher()
        grp_action_en_cours.Visible = False
        Application.DoEvents()
    End Sub

#End Region

    ''' <summary>
    ''' Progress event handler from _oBaseERP; Maximum is set first so the new Value is checked
    ''' against the current range.
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Action(ByVal sender As Object, ByRef e As ProcessingStepEventArgs)

        bar_progress.Maximum = e.MaxValue
        ' Value is clamped between Minimum and MaxValue - 5; with MaxValue 100, a StepValue of 100
        ' shows 95 and a StepValue of -3 shows Minimum.
        bar_progress.Value = Math.Max(bar_progress.Minimum, Math.Min(e.StepValue, e.MaxValue - 5))

        lbl_ActionEnCours.Text = e.StepText
        txt_TempsEcoule.BoxText = f_getChronoTime()

        ' Lets the form repaint during the import, which runs on the UI thread.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Copies the current synchronisation state from _Win_Synchro into the progress bar and block
    ''' fields.
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Valeurs()

        bar_progress.Maximum = _Win_Synchro.NbUniteProgressionTotal
        bar_progress.Value = _Win_Synchro.Valeur_Progression

        txt_NumBlocCourant.BoxText = _Win_Synchro.NumBlocCourant
        txt_NbBlocsTotal.BoxText = _Win_Synchro.NbBlocsTotal
        txt_CodeBloc.BoxText = _Win_Synchro.CodeBloc
        ' A count of -1 is shown as "?"; any other value is shown as the number.
        txt_NbEnrBlocDistant.BoxText = IIf(_Win_Synchro.NbEnrBlocDistant = -1, "?", _Win_Synchro.NbEnrBlocDistant)
        txt_NbEnrBlocLocal.BoxText = IIf(_Win_Synchro.NbEnrBlocLocal = -1, "?", _Win_Synchro.NbEnrBlocLocal)

        txt_TempsEcoule.BoxText = f_getChronoTime()

        ' Permet de récupèrer le message (ie: "Pas encore synchronisé" ou le nom du fichier, etc...)
        If Not String.IsNullOrWhiteSpace(_Win_Synchro.Message_Progression) Then
            lbl_Message_Progression.Text = _Win_Synchro.Message_Progression
            ' Clearing the message after showing it means the label changes only when
            ' synchronisation sets a new message.
            _Win_Synchro.Message_Progression = String.Empty
        End If

        ' Messages are pumped only when the bar value is a multiple of 5, for example at 0, 5 and
        ' 10 but not at 3, which limits repaint cost.
        If (bar_progress.Value Mod 5 = 0) Then Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Reacts only after the form is loaded and while it is not frozen, so checkbox changes during
    ''' loading or during an action do not rebuild the checked-cube list or set _ListeCubeModifiee.
    ''' </summary>
    Private Sub chk_CheckboxCube_CheckedChanged(sender As Object, e As EventArgs)
        ' Si au moins un cube est coché, alors on doit permettre la synchro
        ' Pour permettre la synchro, il faut que ce soit le bon type de source

        If _FormulaireCharge AndAlso Not _FormulaireGele Then
            Charger_Liste_Cubes_Coches_depuis_Formulaire()
            _ListeCubeModifiee = True
        End If

    End Sub

#Region "Evènements du formulaire"

    ''' <summary>
    ''' Stores the selected source key, then reloads the engine combo before the source and engine
    ''' layout and the parameter reload run.
    ''' </summary>
    Private Sub cbo_ERP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_SourceDonnees.SelectedIndexChanged
        If _FormulaireCharge Then

            _Type_Client_Source = cbo_SourceDonnees.SelectedKey
            Formulaire_Charger_Combo_Moteurs()
            Formulaire_Agencer_Source()
            Formulaire_Agencer_Moteur(True)
            Charger_Configuration_Parametres()

        End If
    End Sub

    Private Sub cbo_Moteur_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Moteur.SelectedIndexChanged
        If _FormulaireCharge Then
            Formulaire_Agencer_Moteur(True)
        End If
    End Sub

    ''' <summary>
    ''' Validates the folder text, then opens it in Explorer; Shell with Wait True and a timeout of
    ''' -1 blocks until that process exits, and any error is ignored.
    ''' </summary>
    Private Sub txt_DossierSource_LeftButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_DossierSource.LeftButtonClick
        Dim Message = ""
        If String.IsNullOrWhiteSpace(txt_DossierSource.BoxText) Then
            Message = g_Local.GetText(Asy.IdRes, "_#2013", "Veuillez renseigner le répertoire.")
            MessageBox.Show(Me, Message, grp_SourceFichier.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Not My.Computer.FileSystem.DirectoryExists(txt_DossierSource.BoxText) Then
            Message = g_Local.GetText(Asy.IdRes, "_#1061", "Ce répertoire n'existe pas ou n'est pas accessible.")
            MessageBox.Show(Me, Message, grp_SourceFichier.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Try
                Shell("Explorer.exe  """ & txt_DossierSource.BoxText & """", AppWinStyle.NormalFocus, True, _
                                   -1)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The folder picker starts on the current path; only an OK result updates the box and re-lays
    ''' out the source section.
    ''' </summary>
    Private Sub txt_DossierSource_RightButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_DossierSource.RightButtonClick
        Dim fd = New FolderBrowserDialog()
        fd.SelectedPath = txt_DossierSource.BoxText
        If fd.ShowDialog() = DialogResult.OK Then
            txt_DossierSource.BoxText = fd.SelectedPath
            Formulaire_Agencer_Source()
        End If
    End Sub


    Private Sub btn_ImporterCubeXML_Click(sender As Object, e As EventArgs) Handles btn_ImporterCubeXML.Click
        Importer_Donnees_Cube_XML()
    End Sub

    Private Sub btn_ExporterCubeXML_Click(sender As Object, e As EventArgs) Handles btn_ExporterCubeXML.Click
        Exporter_Donnees_Cube_XML()
    End Sub

    Private Sub btn_ImporterConfigXML_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigXML.Click
        Importer_Config_XML(claWinCubeImportExport.TousLesCubes) ' Tous les cubes sauf screen (0)
        ' The checked-cube list is reloaded from the registry before the form entries are filled
        ' from it.
        Charger_Liste_Cubes_Coches_depuis_Registre()
        Formulaire_Saisie_Charger()
    End Sub

    Private Sub btn_ExporterConfigXML_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigXML.Click
        ' Formulaire_Saisie_Enregistrer(False) runs before each export, here and in the cube and
        ' measures exports below.
        Formulaire_Saisie_Enregistrer(False)
        Exporter_Config_XML(claWinCubeImportExport.TousLesCubes)
    End Sub

    Private Sub btn_ImporterConfigCube_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigCube.Click
        ' Imports only the cube type selected in the combo, then reloads the checked list and form
        ' entries as for the full import.
        Importer_Config_XML(cbo_ImportExport_TypeCube.SelectedValue)
        Charger_Liste_Cubes_Coches_depuis_Registre()
        Formulaire_Saisie_Charger()
    End Sub

    Private Sub btn_ExporterConfigCube_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigCube.Click
        Formulaire_Saisie_Enregistrer(False)
        Exporter_Config_XML(cbo_ImportExport_TypeCube.SelectedValue)
    End Sub

    Private Sub btn_ImporterConfigMesures_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigMesures.Click
        ' Type 0 is used for measures; unlike the other imports, the cube list and form entries
        ' are not reloaded afterwards.
        Importer_Config_XML(0)
    End Sub

    Private Sub btn_ExporterConfigMesures_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigMesures.Click
        Formulaire_Saisie_Enregistrer(False)
        Exporter_Config_XML(0)
    End Sub

    Private Sub btn_ImporterConfigPasserelle_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigPasserelle.Click
        ' A click is ignored while another action holds the form frozen.
        If Not _FormulaireGele Then
            Formulaire_Geler(eJetonGelFormulaire.Import_Passerelle)
            Action_Importer_Config_Passerelle()
            Formulaire_Degeler(eJetonGelFormulaire.Import_Passerelle)
        End If
    End Sub

    Private Sub btn_TesterConnexion_Click(sender As Object, e As EventArgs) Handles btn_TesterConnexion.Click
        If Not _FormulaireGele Then
            Formulaire_Geler(eJetonGelFormulaire.Test_Connexion)
            ' The source key selects the connection test: "passerelle", then "passerelle_conso",
            ' and otherwise the ERP test.
            If _Type_Client_Source = "passerelle" Then
                Tester_Connexion_Base_Passerelle()
            ElseIf _Type_Client_Source = "passerelle_conso" Then
                Tester_Connexion_Base_Passerelle_Consolidee()
            Else
                Tester_Connexion_Base_ERP()
            End If

            Formulaire_Degeler(eJetonGelFormulaire.Test_Connexion)
        End If
    End Sub

    Private Sub btn_MajAutoParametres_Click(sender As Object, e As EventArgs) Handles btn_MajAutoParametres.Click
        If Not _FormulaireGele Then
            Formulaire_Geler(eJetonGelFormulaire.MAJAuto_Parametres)
            Action_Mise_A_Jour_Automatique_Parametres()
            Formulaire_Degeler(eJetonGelFormulaire.MAJAuto_Parametres)
        End If
    End Sub

    Private Sub btn_MAJ_Click(sender As Object, e As EventArgs) Handles btn_MAJ.Click
        If Not _FormulaireGele Then
            ' Freezing comes before saving, so the save and the synchronisation both run under the
            ' Synchro token.
            Formulaire_Geler(eJetonGelFormulaire.Synchro)
            ' Remarque important: On sauvegarde la liste des cubes à synchroniser avec _tous_ les cubes à synchroniser (cbo_ImportExport_TypeCube = 0)
            Formulaire_Saisie_Enregistrer(False)
            Synchroniser_Cube_Interactif()
            Formulaire_Degeler(eJetonGelFormulaire.Synchro)
        End If
    End Sub

    Private Sub btn_DeleteCube_Click(sender As Object, e As EventArgs) Handles btn_DeleteCube.Click
        If Not _FormulaireGele Then
            Formulaire_Geler(eJetonGelFormulaire.Delete)
            ' Delete_Cube_Global receives False, and the form stays frozen under the Delete token
            ' for the whole call.
            Delete_Cube_Global(False)
            Formulaire_Degeler(eJetonGelFormulaire.Delete)
        End If
    End Sub

    Private Sub btn_SaveConfig_Click(sender As Object, e As EventArgs) Handles btn_SaveConfig.Click
        Formulaire_Saisie_Enregistrer(False)
        ' Shows a confirmation with an empty title once the entries are saved.
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0558", "Sauvegarde de la configuration terminée."), MsgBoxStyle.Information, "")
    End Sub

    Private Sub btn_ConfigAvance_Click(sender As Object, e As EventArgs)
        ' The cube id comes from the button's parent CtlPanelChkButton, reached through late
        ' binding on sender, and is converted to Short.
        Action_Ouvrir_Fenetre_Avance(CShort(CType(sender.parent, CtlPanelChkButton).Id))
    End Sub

    Private Sub btn_Restrictions_Click(sender As Object, e As EventArgs)
        ' Passes the whole parent panel rather than only its id.
        Action_Ouvrir_Fenetre_Restrictions(CType(sender.parent, CtlPanelChkButton))
    End Sub

    Private Sub btn_Delete_1_cube_Click(sender As Object, e As EventArgs)
        ' The parent panel's id is cast to eTypeCube to name the single cube to delete.
        Delete_1_Cube(CType(CType(sender.parent, CtlPanelChkButton).Id, eTypeCube))
    End Sub

    Private Sub btn_SourceFichier_Verifier_Click(sender As Object, e As EventArgs) Handles btn_SourceFichier_Verifier.Click
        ' Entries are saved before the verification starts.
        Formulaire_Saisie_Enregistrer(False)
        Source_Fichiers_Verifier()
    End Sub

    Private Sub btn_SourceFichier_Journal_Verif_Click(sender As Object, e As EventArgs) Handles btn_SourceFichier_Journal.Click
        ' Voir fichier de log dans un éditeur texte
        Source_Fichiers_Afficher_Journal()
    End Sub

    Private Sub pic_Aide_DateFraicheur_Click(sender As Object, e As EventArgs) Handles pic_Aide_DateFraicheur.Click

        Dim Msg As String = ""
        Msg &= g_Local.GetText(Asy.IdRes, "_#1830", "Date à laquelle les données du cube ont été actualisées dans l'ERP.")
        Msg &= vbCrLf
        Msg &= g_Local.GetText(Asy.IdRes, "_#1811", "Le calcul est souvent réalisé de nuit.")
        Msg &= " "
        Msg &= g_Local.GetText(Asy.IdRes, "_#1812", "Cette date est modifiée dès qu'il y a création ou modification d'une commande, facture, etc.")

        ' The popup is placed at the help icon's Left/Top, taken relative to pan_Info and turned
        ' into screen coordinates, with the freshness label as its title.
        Formulaire_Ouvrir_Popup(pan_Info.PointToScreen(New Point(pic_Aide_DateFraicheur.Left, pic_Aide_DateFraicheur.Top)), lbl_DateFraicheur.Text, Msg)

    End Sub

#End Region

End Class
