' Empties the data of the local cubes, either across every source environment or for one
' environment in batch or interactive mode, and hosts the stopwatch, progress-display and button
' handlers for the consolidation configuration form. Each delete entry point first rebuilds
' _Liste_Cubes_Vider, then reaches Delete_Cube_Traitement, directly or through
' Delete_Cube_Interactif_Demarrage. Delete_Cube_Traitement creates a claWinCubeSynchro, routes its
' progress events to the handlers further down and calls Vider_Cubes on that list.
' _Liste_Cubes_Vider, _Chrono and _Win_Synchro are shared form fields, so the list must be filled
' before the processing runs. The progress handlers may only fire while _Win_Synchro or _Win_Conso
' is set.
Option Explicit On

Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube

Partial Public Class frmCubeConso
    Inherits System.Windows.Forms.Form

    ' ----------------------------------------------------------------------------------------------------------------
    ' --------Partie Cube_Conso de la classe qui gère l'écran de configuration des données à synchroniser------------
    ' ----------------------------------------------------------------------------------------------------------------

    Private Sub Delete_Cube_Global()
        ' Starts True and becomes False after the first environment, so only the first call gets
        ' p_Start_Chrono = True. That first call alone asks for confirmation and starts the
        ' stopwatch, which then runs across every environment.
        Dim v_Force_Reconstruction As Boolean = True
        ' The form stays disabled through the whole loop and is re-enabled on every exit path
        ' below.
        Me.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        ' Built once from the user's cube list and reused unchanged for every environment in the
        ' loop. Only top-level cubes (TypeCubeParent = 0) that are not fed from CRM tables are
        ' kept.
        _Liste_Cubes_Vider = New List(Of eTypeCube)

        Dim v_CubeInfoR As dsCubeSchema.dtCubeInfoRow
        For Each v_TypeCube As eTypeCube In g_WinUser.Liste_Cube_User
            'seulement pour les cubes principaux ceux qui sont alimentés uniquement depuis l'export crm
            v_CubeInfoR = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v_TypeCube)
            If v_CubeInfoR.TypeCubeParent = 0 AndAlso v_CubeInfoR.DepuisTablesCRM = False Then
                _Liste_Cubes_Vider.Add(v_TypeCube)
            End If
        Next v_TypeCube

        ' Source information is loaded for each row before that environment's deletion, which
        ' builds its synchro object from _Source_Id_Env_Local and shows _Source_Libelle_Env.
        ' p_Stop_Chrono is False here, so no environment shows the success message by itself.
        For Each v_DR_Env As dsEnv0.crmp_envRow In _ds_Env_Source.crmp_env.Rows
            Charger_Infos_Source_Donnees(v_DR_Env)
            ' A False result comes from Cancel at the first prompt or from a failed deletion.
            ' Either way the remaining environments are skipped and the final message is never
            ' shown.
            If Delete_Cube_Interactif_Demarrage(False, v_Force_Reconstruction, False) = False Then
                Me.Enabled = True
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            v_Force_Reconstruction = False
        Next

        ' In separate-cube mode, the consolidation environment is emptied in one extra pass. The
        ' else branch stops the stopwatch and reports success here, because no later call does it.
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Cube_Separe Then
            Charger_Infos_Env_Consolidation()
            ' The chrono is stopped and the success message shown from this call. Its result
            ' is not checked because nothing follows it.
            Delete_Cube_Interactif_Demarrage(False, False, True)
        Else
            f_StopChrono()
            f_Afficher_Action_en_cours(g_Local.GetText(Asy.IdRes, "_#0586", "Suppression des données du cube terminée."))
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0587", "La suppression de toutes les données du cube a été réalisée avec succès."), MsgBoxStyle.Information, g_Local.GetText(Asy.IdRes, "_#2072", "Suppression des données"))
        End If

        ' Runs after the message box closes, so the form stays disabled while the user reads it.
        Me.Enabled = True
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Batch variant: the list comes from _Liste_Cubes_Conso instead of the user's cubes, with the
    ''' same top-level and non-CRM filter. No prompt, progress panel or stopwatch is involved.
    ''' </summary>
    Private Sub Delete_Cube_par_Env_Batch()

        _Liste_Cubes_Vider = New List(Of eTypeCube)

        Dim v_CubeInfoR As dsCubeSchema.dtCubeInfoRow
        For Each v_TypeCube As eTypeCube In _Liste_Cubes_Conso
            'seulement pour les cubes principaux ceux qui sont alimentés uniquement depuis l'export crm
            v_CubeInfoR = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v_TypeCube)
            If v_CubeInfoR.TypeCubeParent = 0 AndAlso v_CubeInfoR.DepuisTablesCRM = False Then
                _Liste_Cubes_Vider.Add(v_TypeCube)
            End If
        Next v_TypeCube

        Delete_Cube_Batch_Demarrage()
    End Sub

    ''' <summary>
    ''' Interactive variant for the current environment. p_Muet is True, so no confirmation is asked
    ''' and no success message is shown; the caller decides only whether the stopwatch starts and
    ''' stops.
    ''' </summary>
    Private Sub Delete_Cube_par_Env_Interactif(p_Start_Chrono As Boolean, p_Stop_Chrono As Boolean)

        _Liste_Cubes_Vider = New List(Of eTypeCube)

        Dim v_CubeInfoR As dsCubeSchema.dtCubeInfoRow
        For Each v_TypeCube As eTypeCube In _Liste_Cubes_Conso
            'seulement pour les cubes principaux ceux qui sont alimentés uniquement depuis l'export crm
            v_CubeInfoR = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v_TypeCube)
            If v_CubeInfoR.TypeCubeParent = 0 AndAlso v_CubeInfoR.DepuisTablesCRM = False Then
                _Liste_Cubes_Vider.Add(v_TypeCube)
            End If
        Next v_TypeCube

        Delete_Cube_Interactif_Demarrage(True, p_Start_Chrono, p_Stop_Chrono)
    End Sub

    ''' <summary>
    ''' Returns the processing result as is, without touching the progress controls.
    ''' </summary>
    Private Function Delete_Cube_Batch_Demarrage() As Boolean


        Return Delete_Cube_Traitement()

    End Function

    ''' <summary>
    ''' p_Muet suppresses both the confirmation and the final message. Of the callers shown, the
    ''' confirmation appears only on the first pass of Delete_Cube_Global. In batch mode f_AffMsg
    ''' returns Abort rather than Cancel, so the question is only logged and the deletion goes on.
    ''' </summary>
    Private Function Delete_Cube_Interactif_Demarrage(p_Muet As Boolean, p_Start_Chrono As Boolean, p_Stop_Chrono As Boolean) As Boolean
        Dim v_ok As Boolean
        Dim l_titre As String = g_Local.GetText(Asy.IdRes, "_#2072", "Suppression des données")

        If Not p_Muet And p_Start_Chrono Then
            Dim l_msg As String = g_Local.GetText(Asy.IdRes, "_#0583", "Confirmez-vous la suppression de toutes les données du cube local ?")
            If f_AffMsg(l_msg, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, l_titre) = MsgBoxResult.Cancel Then
                Return False
            End If
        End If

        ' The progress panel is shown before the long synchronous deletion and reset after it,
        ' whatever its result, so a failure also leaves the info panel visible again.
        lbl_Progression.Text = g_Local.GetText(Asy.IdRes, "_#0788", "Progression de la suppression du cube local") & " " & _Source_Libelle_Env
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        grp_action_en_cours.Visible = False
        pan_Info.Visible = False
        pan_Progression.Visible = True
        txt_TempsEcoule.Visible = True

        ' Starting resets the elapsed time, so a call with p_Start_Chrono restarts the count from
        ' zero.
        If p_Start_Chrono Then
            f_StartChrono()
        End If

        v_ok = Delete_Cube_Traitement()

        If p_Stop_Chrono Then
            f_StopChrono()
        End If

        Formulaire_Agencer_Panel_Infos()
        pan_Progression.Visible = False
        pan_Info.Visible = True
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        lbl_Progression.Text = ""
        lbl_Message_Progression.Text = ""
        grp_action_en_cours.Visible = False

        ' The success message is shown only on a muted-off call that also stops the stopwatch,
        ' meaning the last call of a sequence, and only if the deletion succeeded. The form is
        ' re-enabled first so the dialog is usable.
        If v_ok And Not p_Muet And p_Stop_Chrono Then
            Me.Enabled = True
            Cursor.Current = Cursors.Default
            f_Afficher_Action_en_cours(g_Local.GetText(Asy.IdRes, "_#0586", "Suppression des données du cube terminée."))
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0587", "La suppression de toutes les données du cube a été réalisée avec succès."), MsgBoxStyle.Information, l_titre)
        End If


        Return v_ok

    End Function



    Private Function Delete_Cube_Traitement() As Boolean
        ' A new synchro object is built for each call from the current environment id and
        ' consolidation code. Those fields must already describe the environment being emptied.
        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _Source_Id_Env_Local, _Source_Cod_Env_Consolidation)

        ' Handlers are attached before Vider_Cubes so its progress reaches the form during the
        ' call, and detached afterwards. This stops a later call from receiving events twice or
        ' keeping this form referenced.
        AddHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        AddHandler _Win_Synchro.Progression_Montrer, AddressOf f_WinCubeSynchro_Progression_Montrer
        AddHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Action
        AddHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Valeurs


        Dim v_ok As Boolean
        v_ok = _Win_Synchro.Vider_Cubes(_Liste_Cubes_Vider, True)

        RemoveHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        RemoveHandler _Win_Synchro.Progression_Montrer, AddressOf f_WinCubeSynchro_Progression_Montrer
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Action
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Valeurs

        ' The Montrer and Raffraichir_Valeurs handlers read _Win_Synchro. Clearing it here means
        ' they can only run during Vider_Cubes, while the handlers are attached.
        _Win_Synchro = Nothing
        Return v_ok
    End Function

    ''' <summary>
    ''' With p_Forcer_reconstruction, every consolidated cube is listed, with no parent or CRM
    ''' filter. Otherwise a cube is listed only when the ERP table's oldest date is later than the
    ''' cube table's newest date, leaving a gap. For example, a cube ending on day 10 with ERP data
    ''' starting on day 12 is listed, but with ERP data starting on day 8 it is not.
    ''' </summary>
    Private Sub Delete_Cube_Remplir_Liste_a_Vider(p_Forcer_reconstruction As Boolean)

        _Liste_Cubes_Vider = New List(Of eTypeCube)

        If p_Forcer_reconstruction Then
            For Each v_TypeCube As eTypeCube In _Liste_Cubes_Conso
                _Liste_Cubes_Vider.Add(v_TypeCube)
            Next v_TypeCube

            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1088", "Une reconstruction complète des tables est paramétrée."))
            End If
        Else
            Dim v_App_Cube_Conso As claAppCubeAbstract
            Dim v_Max_Date_cube As Date
            For Each v_TypeCube As eTypeCube In _Liste_Cubes_Conso
                v_App_Cube_Conso = claAppCubeProvider.NewCube(_oBag, _Source_Id_Env_Local, v_TypeCube, True, False)
                v_Max_Date_cube = v_App_Cube_Conso.Get_Max_Date_Table(v_App_Cube_Conso.NomTableCube)
                ' The comparison with Nothing checks against the default Date value, so a cube
                ' whose maximum date comes back as that default is never listed.
                If _oBaseERP.Get_Min_Date_Table(v_App_Cube_Conso.NomTableCube) > v_Max_Date_cube AndAlso
                    v_Max_Date_cube <> Nothing Then
                    _Liste_Cubes_Vider.Add(v_TypeCube)
                    If _oBag.GlobalInfo.ModeBatch Then
                        _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#0886", "Une reconstruction complète des tables est nécessaire pour le cube : %1", v_App_Cube_Conso.Info.NomCube))
                    End If
                End If
            Next v_TypeCube
        End If

    End Sub


    ''' <summary>
    ''' Lists the top-level, non-CRM cubes whose table in environment 1 holds no rows. If the
    ''' environment 1 cube object cannot be created, the list is left empty.
    ''' </summary>
    Private Sub Detecter_Cubes_Vides_Env_1()

        _Liste_Cubes_Vider = New List(Of eTypeCube)

        ' One cube object, built for the first licensed cube type, is enough, because
        ' Count_NbEnr_Table takes the table name as an argument and is called for each cube below.
        If Not f_Creer_AppCube_Env1(claAppCubeProvider.Liste_Cube_Licence(0)) Then Exit Sub

        Dim v_CubeInfoR As dsCubeSchema.dtCubeInfoRow
        For Each v_TypeCube As eTypeCube In _Liste_Cubes_Conso
            'seulement pour les cubes principaux ceux qui sont alimentés uniquement depuis l'export crm
            v_CubeInfoR = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v_TypeCube)
            If v_CubeInfoR.TypeCubeParent = 0 AndAlso v_CubeInfoR.DepuisTablesCRM = False Then
                If _App_Cube_Env1.Count_NbEnr_Table(v_CubeInfoR.NomTableCube) = 0 Then
                    _Liste_Cubes_Vider.Add(v_TypeCube)
                End If
            End If
        Next v_TypeCube
    End Sub

    Private Function f_Creer_AppCube_Env1(p_TypeCube As eTypeCube) As Boolean
        ' The environment id is fixed at 1. The object is kept in _App_Cube_Env1 for
        ' Detecter_Cubes_Vides_Env_1 to read.
        _App_Cube_Env1 = claAppCubeProvider.NewCube(_oBag, 1, p_TypeCube, True, False)
        If IsNothing(_App_Cube_Env1) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The stopwatch is created on first use and reset on each start, so elapsed time never carries
    ''' over from an earlier run.
    ''' </summary>
    Private Sub f_StartChrono()
        If _Chrono Is Nothing Then
            _Chrono = New Stopwatch
        End If

        _Chrono.Reset()
        _Chrono.Start()
    End Sub

    Private Sub f_ResetChrono()
        If Not _Chrono Is Nothing Then
            _Chrono.Reset()
        End If
    End Sub

    Private Sub f_StopChrono()
        If Not _Chrono Is Nothing Then
            _Chrono.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Only the Hours component is used, so durations of a day or more wrap around: 25 h 3 min 7 s
    ''' shows as "01:03:07  ". The two trailing spaces are part of every result.
    ''' </summary>
    Private Function f_getChronoTime() As String
        ' Once the chrono is stopped this returns the measured time still held in Elapsed.
        If Not _Chrono Is Nothing Then
            Dim l_ts As TimeSpan = _Chrono.Elapsed
            Return String.Format("{0:00}:{1:00}:{2:00}  ", l_ts.Hours, l_ts.Minutes, l_ts.Seconds)
        Else
            Return "00:00:00  "
        End If
    End Function

    ''' <summary>
    ''' In batch mode no dialog opens: the message goes to the batch journal and Abort is returned.
    ''' Callers that test only for Cancel therefore carry on.
    ''' </summary>
    Private Function f_AffMsg(p_msg As String, p_style As MsgBoxStyle, p_title As String) As MsgBoxResult
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
            Return MsgBoxResult.Abort
        Else
            Return MsgBox(p_msg, p_style, p_title)
        End If
    End Function

    Private Sub f_Afficher_Action_en_cours(p_texte As String)
        txt_TempsEcoule.BoxText = f_getChronoTime()
        lbl_ActionEnCours.Text = p_texte
    End Sub

    ''' <summary>
    ''' DoEvents lets the form repaint and handle input while the deletion runs on the UI thread.
    ''' </summary>
    Private Sub f_Progression_Cacher()
        grp_action_en_cours.Visible = False
        Application.DoEvents()
    End Sub

    Private Sub f_WinCubeSynchro_Progression_Montrer()
        ' When there are no blocks (NbBlocsTotal = 0), the block number, count and code fields are
        ' hidden rather than showing zeros.
        If _Win_Synchro.NbBlocsTotal = 0 Then
            txt_NbBlocsTotal.Visible = False
            txt_NumBlocCourant.Visible = False
            txt_CodeBloc.Visible = False
        Else
            txt_NbBlocsTotal.Visible = True
            txt_NumBlocCourant.Visible = True
            txt_CodeBloc.Visible = True
        End If
        grp_action_en_cours.Visible = True
        Application.DoEvents()
    End Sub

    Private Sub f_WinCubeSynchro_Progression_Raffraichir_Action(sender As Object, ByRef e As ProcessingStepEventArgs)
        ' StepValue must lie within the bar's current Minimum to Maximum range, or the ProgressBar
        ' rejects it with an exception.
        bar_progress.Value = e.StepValue
        lbl_ActionEnCours.Text = e.StepText
        txt_TempsEcoule.BoxText = f_getChronoTime()
        Application.DoEvents()
    End Sub

    Private Sub f_WinCubeSynchro_Progression_Raffraichir_Valeurs()

        ' Maximum is set before Value so that a new value above the old maximum is accepted.
        bar_progress.Maximum = _Win_Synchro.NbUniteProgressionTotal
        bar_progress.Value = _Win_Synchro.Valeur_Progression
        txt_NumBlocCourant.BoxText = CStr(_Win_Synchro.NumBlocCourant)
        txt_NbBlocsTotal.BoxText = CStr(_Win_Synchro.NbBlocsTotal)
        txt_CodeBloc.BoxText = _Win_Synchro.CodeBloc
        ' A count of -1 is shown as "?", for example when a block's record count is not yet known.
        txt_NbEnrBlocDistant.BoxText = CStr(IIf(_Win_Synchro.NbEnrBlocDistant = -1, "?", _Win_Synchro.NbEnrBlocDistant))
        txt_NbEnrBlocLocal.BoxText = CStr(IIf(_Win_Synchro.NbEnrBlocLocal = -1, "?", _Win_Synchro.NbEnrBlocLocal))

        txt_TempsEcoule.BoxText = f_getChronoTime()

        If Not String.IsNullOrWhiteSpace(_Win_Synchro.Message_Progression) Then
            lbl_Message_Progression.Text = _Win_Synchro.Message_Progression
            ' The message is cleared once copied to the label, so each message is displayed only
            ' once.
            _Win_Synchro.Message_Progression = String.Empty
        End If

        ' Events are pumped only when the value is a multiple of 5, for example at 0, 5 and 10 but
        ' not 7. This limits how much time repainting takes during long runs.
        If bar_progress.Value Mod 5 = 0 Then Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The same display logic as the synchro handlers, but it reads _Win_Conso, which must be set
    ''' while these handlers are attached.
    ''' </summary>
    Private Sub f_WinCubeConso_Progression_Montrer()
        If _Win_Conso.NbBlocsTotal = 0 Then
            txt_NbBlocsTotal.Visible = False
            txt_NumBlocCourant.Visible = False
            txt_CodeBloc.Visible = False
        Else
            txt_NbBlocsTotal.Visible = True
            txt_NumBlocCourant.Visible = True
            txt_CodeBloc.Visible = True
        End If
        grp_action_en_cours.Visible = True
        Application.DoEvents()
    End Sub


    Private Sub f_WinCubeConso_Progression_Raffraichir_Action()
        lbl_ActionEnCours.Text = _Win_Conso.Lib_ActionEnCours
        txt_TempsEcoule.BoxText = f_getChronoTime()

        Application.DoEvents()

    End Sub

    Private Sub f_WinCubeConso_Progression_Raffraichir_Valeurs()
        bar_progress.Maximum = _Win_Conso.NbUniteProgressionTotal
        bar_progress.Value = _Win_Conso.Valeur_Progression
        txt_NumBlocCourant.BoxText = CStr(_Win_Conso.NumBlocCourant)
        txt_NbBlocsTotal.BoxText = CStr(_Win_Conso.NbBlocsTotal)
        txt_CodeBloc.BoxText = _Win_Conso.CodeBloc
        txt_NbEnrBlocDistant.BoxText = CStr(IIf(_Win_Conso.NbEnrBlocDistant = -1, "?", _Win_Conso.NbEnrBlocDistant))
        ' The consolidation object supplies no local block count here, so that field always shows
        ' "?".
        txt_NbEnrBlocLocal.BoxText = "?"
        txt_TempsEcoule.BoxText = f_getChronoTime()

        If bar_progress.Value Mod 5 = 0 Then Application.DoEvents()
    End Sub

    Private Sub cbo_Env_Source_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Env_Source.SelectedIndexChanged
        ' Skipped until _FormulaireCharge is set. Once set, the current source settings are saved
        ' before the newly selected environment's settings are loaded, so edits are not lost.
        If _FormulaireCharge Then
            Sauver_Configuration_Source_Donnees()
            Charger_Configuration_Source_Donnees()
        End If
    End Sub

    Private Sub cbo_TypeCube_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_TypeCube.SelectedIndexChanged
        ' Also skipped while an environment change is in progress, so cube settings are not saved
        ' or reloaded halfway through that change.
        If _FormulaireCharge AndAlso _Flag_Changement_Env_EnCours = False Then
            Sauver_Configuration_Cube()
            Charger_Configuration_Cube()
        End If

    End Sub


    Private Sub chk_CheckboxCube_CheckedChanged(sender As Object, e As EventArgs)
        ' Skipped while the cube list is being loaded, so filling the checkboxes does not rebuild
        ' the list from the form.
        If _FormulaireCharge AndAlso _Flag_Chargement_Liste_Cubes_EnCours = False Then
            Charger_Liste_Cubes_depuis_Formulaire()
        End If

    End Sub

    Private Sub btn_ImporterConfigXML_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigXML.Click
        Importer_Config_XML(eTypeCube.Global)
    End Sub

    Private Sub btn_ExporterConfigXML_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigXML.Click
        ' Both configurations are saved before exporting, so the XML reflects edits not yet saved.
        Sauver_Configuration_Generale()
        Sauver_Configuration_Source_Donnees()
        Exporter_Config_XML(eTypeCube.Global)
    End Sub

    Private Sub btn_ExporterConfigConsoXML_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigConsoXML.Click
        Exporter_Codes_consolides()
    End Sub

    Private Sub btn_ImporterConfigConsoXML_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigConsoXML.Click
        Importer_Codes_consolides()
    End Sub

    Private Sub btn_ImporterConfigCube_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigCube.Click
        Importer_Config_XML(CType(cbo_ImportExport_TypeCube.SelectedValue, eTypeCube))

        ' Reloaded after the import so the screen shows the imported cube settings.
        Charger_Configuration_Cube()
    End Sub

    Private Sub btn_ExporterConfigCube_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigCube.Click
        Sauver_Configuration_Generale()
        Sauver_Configuration_Source_Donnees()
        Exporter_Config_XML(CType(cbo_ImportExport_TypeCube.SelectedValue, eTypeCube))
    End Sub

    Private Sub btn_ImporterConfigMesures_Click(sender As Object, e As EventArgs) Handles btn_ImporterConfigMesures.Click
        Importer_Config_XML(0)
    End Sub

    Private Sub btn_ExporterConfigMesures_Click(sender As Object, e As EventArgs) Handles btn_ExporterConfigMesures.Click
        Sauver_Configuration_Generale()
        Sauver_Configuration_Source_Donnees()
        Exporter_Config_XML(0)
    End Sub

    Private Sub btn_TesterConnexion_Click_1(sender As Object, e As EventArgs) Handles btn_TesterConnexion.Click
        Connexion_Base_Tester()
    End Sub

    Private Sub btn_MajAutoParametres_Click(sender As Object, e As EventArgs) Handles btn_MajAutoParametres.Click
        Action_Mise_A_Jour_Automatique_Parametres()
    End Sub

    Private Sub btn_AfficherRequete_Click(sender As Object, e As EventArgs) Handles btn_AfficherRequete.Click
        Synchroniser_Tester_Syntaxe(eDemandeRequeteSQL.Consultation_Requete)
    End Sub

    Private Sub btn_TesterSyntaxe_Click(sender As Object, e As EventArgs) Handles btn_TesterSyntaxe.Click
        Synchroniser_Tester_Syntaxe(eDemandeRequeteSQL.Test_Syntaxe)
    End Sub

    Private Sub btn_MAJ_Click(sender As Object, e As EventArgs) Handles btn_MAJ.Click
        Sauver_Configuration_Generale()
        Sauver_Configuration_Source_Donnees()
        Consolider_Interactif()
    End Sub

    Private Sub btn_DeleteCube_Click(sender As Object, e As EventArgs) Handles btn_DeleteCube.Click
        Delete_Cube_Global()
    End Sub

    Private Sub btn_SaveConfig_Click(sender As Object, e As EventArgs) Handles btn_SaveConfig.Click
        Sauver_Configuration_Generale()
        Sauver_Configuration_Source_Donnees()
        ' Unlike f_AffMsg, this always opens a dialog, even in batch mode.
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0558", "Sauvegarde de la configuration terminée."), vbInformation, "")
    End Sub

    Private Sub btn_ConfigAvance_Consolidation_Click(sender As Object, e As EventArgs)
        ' The cube id comes from the CtlPanelChkButton that contains the clicked button and is
        ' converted to Short for the call.
        Action_Ouvrir_Fenetre_Avance(CShort(CType(sender.parent, CtlPanelChkButton).Id))
    End Sub

    Private Sub btn_Delete_1_cube_Click(sender As Object, e As EventArgs)
        Delete_1_Cube(CShort(CType(sender.parent, CtlPanelChkButton).Id))
    End Sub

    Private Sub btn_Consolidation_Codification_Click(sender As Object, e As EventArgs) Handles btn_Consolidation_Codification.Click
        Action_Ouvrir_Fenetre_Consolidation_Table()
    End Sub

    Private Sub pic_Aide_DateFraicheur_Click(sender As Object, e As EventArgs) Handles pic_Aide_DateFraicheur.Click
        Dim l_Message As String = g_Local.GetText(Asy.IdRes, "_#1810", "Date à laquelle les données du cube ont été actualisées dans la base consolidée.")
        l_Message &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1811", "Le calcul est souvent réalisé de nuit.")
        l_Message &= " " & g_Local.GetText(Asy.IdRes, "_#1812", "Cette date est modifiée dès qu'il y a création ou modification d'une commande, facture, etc.")
        ' The help icon's top-left corner is converted to screen coordinates through pan_Info,
        ' which holds the icon, so the popup opens at the icon.
        Formulaire_Ouvrir_Popup(pan_Info.PointToScreen(New Point(Me.pic_Aide_DateFraicheur.Left, Me.pic_Aide_DateFraicheur.Top)),
                                lbl_DateFraicheur.Text, l_Message)
    End Sub

End Class
