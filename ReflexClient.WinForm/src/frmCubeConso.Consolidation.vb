' Persists cube, source and parameter settings through _App_cube.Registre_WriteKey_Env, and hands
' XML import and export to claWinCubeImportExport. It also runs consolidation in two phases: phase
' 1 synchronises each source environment's cubes into the local base through claWinCubeSynchro,
' and phase 2 consolidates each environment through claWinCubeConso. The batch and interactive
' entry points share one chain per environment: Charger_Infos_Source_Donnees fills the _Source_*
' fields, then comes the connection, optional cube emptying, and Synchroniser_Traitement or
' Consolider_Traitement. Run-wide state lives in form fields (_Liste_Cubes_Vider,
' _Liste_Cubes_Conso, _Flag_RAZ_Env_Consolide, _Date_Consolidation, dt_HistoConso) and is copied
' into each worker object. In Passerelle_API_Reflex mode only the first source row is synchronised
' and phase 2 never runs.
Imports System.Windows.Forms
Imports ReflexClient.Common
Imports ReflexCube
Imports CalreVo.Kernel

Partial Public Class frmCubeConso
    Inherits Form

#Region "Données"

#Region "Sauver_Configuration_..."

    ''' <summary>
    ''' Writes one flag per cube panel, with the key built from the eTypeCube name plus
    ''' "Consolider". For example, a panel whose Id maps to member X writes "XConsolider" as "True"
    ''' or "False". The typed For Each casts every control in flp_Consolidation_Cubes to
    ''' CtlPanelChkButton, so that panel is expected to hold only those controls.
    ''' </summary>
    Private Sub Sauver_Configuration_Consolidation()

        Dim l_ctlpanelchkbutton As CtlPanelChkButton
        Dim l_TypeCube As eTypeCube

        If Not _App_cube Is Nothing Then

            For Each l_ctlpanelchkbutton In flp_Consolidation_Cubes.Controls
                l_TypeCube = l_ctlpanelchkbutton.Id
                _App_cube.Registre_WriteKey_Env(l_TypeCube.ToString & "Consolider", CStr(l_ctlpanelchkbutton.CheckBox.Checked))
            Next

            _App_cube.Registre_WriteKey_Env("CacherCol_NonRenseignees", chk_CacherColonnesNonRenseignees.Checked)
            ' Every save method restamps DateConfigCube with the current time, so the key always
            ' reflects the latest save of any kind.
            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now))

        End If

    End Sub

    ''' <summary>
    ''' Connection settings are stored per environment, because each key is suffixed with
    ''' _Id_Env_Source_Combo. For example, with id 2 the data source goes to "DataSourceName_2".
    ''' ERPPasserelle has no suffix and is shared by all environments.
    ''' </summary>
    Private Sub Sauver_Configuration_Source_Donnees()

        If Not _App_cube Is Nothing Then

            _App_cube.Registre_WriteKey_Env("DataSourceName_" & _Id_Env_Source_Combo, txt_Datasourcename.BoxText, False)
            _App_cube.Registre_WriteKey_Env("DataBaseName_" & _Id_Env_Source_Combo, txt_Databasename.BoxText, False)
            _App_cube.Registre_WriteKey_Env("IdEnvDistant_" & _Id_Env_Source_Combo, txt_Id_Env_Source_Distant.BoxText, False)
            _App_cube.Registre_WriteKey_Env("LibEnvDistant_" & _Id_Env_Source_Combo, txt_lib_Env_Source_Distant.BoxText, False)
            _App_cube.Registre_WriteKey_Env("ERPPasserelle", _Type_Source_Passerelle, False)
            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

            ' Also saves the per-cube settings, which restamp DateConfigCube a second time.
            Sauver_Configuration_Cube()

        End If

    End Sub

    ''' <summary>
    ''' Keys carry both the cube code as prefix and the environment id as suffix, so the minimum
    ''' year and the extra select clause are kept per cube and per environment. For example, cube
    ''' code "V" and environment 3 give "VAnneeMini_3".
    ''' </summary>
    Private Sub Sauver_Configuration_Cube()

        If Not _App_cube Is Nothing Then

            _App_cube.Registre_WriteKey_Env(_App_cube.CodeCube & "AnneeMini_" & _Id_Env_Source_Combo, txt_AnneeMini.BoxText, False)
            _App_cube.Registre_WriteKey_Env(_App_cube.CodeCube & "ComplementSelect_" & _Id_Env_Source_Combo, txt_ComplementSelect.BoxText, False)
            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

        End If

    End Sub

    ''' <summary>
    ''' Saves the currency, then lets the flp_Parametres panel write its own settings before the
    ''' date stamp.
    ''' </summary>
    Private Sub Sauver_Configuration_Parametres()

        If Not _App_cube Is Nothing Then

            _App_cube.Registre_WriteKey_Env("Devise", txt_Devise.BoxText, False)
            Call flp_Parametres.Sauver_Configuration()
            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeTools.DateTimeToISO(Now), False)

        End If

    End Sub

    ''' <summary>
    ''' Records the gateway's configuration date, which Importer_Config_Passerelle_Automatique later
    ''' compares against. Unlike the other savers it does not test _App_cube, so callers must have
    ''' it set.
    ''' </summary>
    Private Sub Sauver_Configuration_Passerelle()

        _App_cube.Registre_WriteKey_Env("DateConfigCube_Passerelle", DateTimeTools.DateTimeToISO(_oBaseERP.Date_Config_Cube_Passerelle), False)

    End Sub

#End Region

    ''' <summary>
    ''' Each import/export helper builds a fresh claWinCubeImportExport over _oBag, so nothing is
    ''' kept between calls.
    ''' </summary>
    Private Sub Exporter_Config_XML(p_TypeCube As eTypeCube)

        Dim l_claWinCubeImportExport As claWinCubeImportExport

        l_claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Call l_claWinCubeImportExport.Exporter_Config_XML(p_TypeCube)

    End Sub

    Private Sub Importer_Config_XML(p_TypeCube As eTypeCube)

        Dim l_claWinCubeImportExport As claWinCubeImportExport

        l_claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Call l_claWinCubeImportExport.Importer_Config_XML(p_TypeCube)

    End Sub

    ''' <summary>
    ''' Same pattern as the configuration export, but covers the consolidated codes rather than one
    ''' cube type.
    ''' </summary>
    Private Sub Exporter_Codes_consolides()

        Dim l_claWinCubeImportExport As claWinCubeImportExport

        l_claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Call l_claWinCubeImportExport.Exporter_Codes_consolides_XML()

    End Sub

    Private Sub Importer_Codes_consolides()

        Dim l_claWinCubeImportExport As claWinCubeImportExport

        l_claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Call l_claWinCubeImportExport.Importer_Codes_consolides_XML()

    End Sub

    ''' <summary>
    ''' Imports only when the stored gateway date is older than the gateway's current one. Once the
    ''' import is done, Sauver_Configuration_Passerelle stores that current date, so later calls
    ''' skip the import until the gateway date moves again. The stored string must be readable by
    ''' CDate.
    ''' </summary>
    Private Sub Importer_Config_Passerelle_Automatique()

        Dim l_Msg As String

        If CDate(_App_cube.Registre_ReadKey_Env("DateConfigCube_Passerelle", DateTimeTools.DateTimeToISO(Nothing), False)) < _oBaseERP.Date_Config_Cube_Passerelle Then
            l_Msg = g_Local.GetText(Asy.IdRes, "_#1077", "Import de la configuration à partir de la base Passerelle.")
            ' In batch mode the message goes to the journal, because no action label is on screen
            ' there.
            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(l_Msg)
            Else
                Call f_Afficher_Action_en_cours(l_Msg)
            End If
            Call Importer_Config_Passerelle_Traitement()
        End If
    End Sub

    ''' <summary>
    ''' Parameters are loaded from the ERP and saved before the gateway configuration is imported.
    ''' The gateway date is written last, so if an earlier step throws, the old date stays and the
    ''' import is tried again next time.
    ''' </summary>
    Private Sub Importer_Config_Passerelle_Traitement()

        Dim l_claWinCubeImportExport As claWinCubeImportExport

        l_claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Call Charger_Parametres_Depuis_ERP()
        Call Sauver_Configuration_Parametres()
        Call l_claWinCubeImportExport.Importer_Config_Passerelle(_oBaseERP)
        Call Sauver_Configuration_Passerelle()

    End Sub

#End Region

#Region "Consolidation"

    ''' <summary>
    ''' Starts a run with one timestamp and one empty history table. Every environment's
    ''' claWinCubeConso shares these, so all rows of a run carry the same date.
    ''' </summary>
    Public Sub Consolider_Batch()

        Dim l_row_env As dsEnv0.crmp_envRow

        _Date_Consolidation = DateTimeTools.DateTimeInSeconds(Now)
        dt_HistoConso = New dsCubeConfig.dtCubeConsolidationDataTable

        ' In API mode only row 0 is synchronised, and the result is not checked. An empty crmp_env
        ' table would make Rows(0) throw.
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_API_Reflex Then

            ' Dans le cas d'une consolidation interactive à partir de l'API Reflex, il ne peut y avoir qu'un seul environnement à synchroniser
            l_row_env = _ds_Env_Source.crmp_env.Rows(0)
            Call Synchroniser_par_Env_Batch(l_row_env)
            Exit Sub

        End If

        If _oBag.Batch.Consolidation_Phase_1 Then

            ' Synchronisation des cubes sources dans l'environnement Reflex de consolidation
            ' ------------------------------------------------------------------------------

            ' Vérifie que l'utilisation a l'autorisation de synchroniser les codes consolidés
            If _oBag.UserInfo.Privilege.Get(ePrivilege.AutoriserSynchronisationCubes) Then

                For Each l_row_env In _ds_Env_Source.crmp_env.Rows

                    ' Exit Sub on the first failing environment also skips phase 2 entirely.
                    If Not Synchroniser_par_Env_Batch(l_row_env) Then
                        Exit Sub
                    End If

                Next l_row_env

            Else

                ' Without the privilege, phase 1 is skipped with a message, but phase 2 still runs
                ' if its flag is set.
                Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1564", "L'utilisateur n'a pas l'autorisation de synchroniser les environnements source"), MsgBoxStyle.Information, "")

            End If

        End If

        If _oBag.Batch.Consolidation_Phase_2 Then

            ' Consolidation d'un environnement source dans l'environnement Reflex de consolidation
            ' ------------------------------------------------------------------------------------
            Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1467", "Consolidation"), MsgBoxStyle.Information, "")

            ' Importe en mémoire la table EN_CONSOLIDATION de la base de consolidation
            Call Charger_Infos_Env_Consolidation()

            ' Détecte si un code consolidé a été renommé ou supprimé
            _Flag_RAZ_Env_Consolide = _App_cube.Detecter_Modification_Codes_Consolides()

            ' Informe l'utilisateur de la date de la dernière consolidation
            _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1240", "Date dernière consolidation") & "           : " & _App_cube.Date_Derniere_Conso)

            ' Informe l'utilisateur de la date de la dernière mise à jour du code consolidé
            _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1680", "Date Mise à jour des codes consolidés") & " : " & _App_cube.Date_Derniere_Maj_Codes_Consolides)

            ' The flag is also copied into each claWinCubeConso in Consolider_Traitement, so the
            ' per-environment consolidation sees the same decision.
            If _Flag_RAZ_Env_Consolide Then
                Call Delete_Cube_par_Env_Batch()
            Else
                Call Detecter_Cubes_Vides_Env_1()
            End If

            Dim l_Cpt_Env_Source_Total As Integer
            Dim l_Cpt_Env_Source As Integer

            ' The counter marks the first and last environments. For example, three rows give
            ' (True,False), (False,False), (False,True), and a single row gives (True,True).
            l_Cpt_Env_Source_Total = _ds_Env_Source.crmp_env.Count
            l_Cpt_Env_Source = 0

            For Each l_row_env In _ds_Env_Source.crmp_env.Rows

                l_Cpt_Env_Source = l_Cpt_Env_Source + 1

                ' Stops at the first failure, so the remaining environments are not consolidated.
                If Not Consolider_par_Env_Batch(l_row_env, l_Cpt_Env_Source = 1, l_Cpt_Env_Source = l_Cpt_Env_Source_Total) Then
                    Exit Sub
                End If

            Next l_row_env

        End If

    End Sub

    ''' <summary>
    ''' Disables the form and shows a wait cursor for the whole run. Every exit path below restores
    ''' both.
    ''' </summary>
    Public Sub Consolider_Interactif()

        Dim l_Premier_env_a_consolider As Boolean

        Dim l_row_env As dsEnv0.crmp_envRow

        Dim l_Cpt_Env_Source_Total As Integer
        Dim l_Cpt_Env_Source As Integer

        l_Premier_env_a_consolider = True

        Enabled = False
        Cursor.Current = Cursors.WaitCursor

        _Date_Consolidation = DateTimeTools.DateTimeInSeconds(Now)
        dt_HistoConso = New dsCubeConfig.dtCubeConsolidationDataTable

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_API_Reflex Then

            ' Dans le cas d'une consolidation interactive à partir de l'API Reflex, il ne peut y avoir qu'un seul environnement à synchroniser
            l_row_env = _ds_Env_Source.crmp_env.Rows(0)
            ' True,True lets this single environment both start and stop the chrono on its own.
            Call Synchroniser_par_Env_Interactif(l_row_env, True, True)
            Enabled = True
            Cursor.Current = Cursors.Default
            Exit Sub

        End If

        If chk_Consolidation_Phase_1.Checked Then

            ' Synchronisation des cubes sources dans l'environnement Reflex de consolidation
            ' ------------------------------------------------------------------------------
            l_Cpt_Env_Source_Total = _ds_Env_Source.crmp_env.Count
            l_Cpt_Env_Source = 0

            For Each l_row_env In _ds_Env_Source.crmp_env.Rows

                l_Cpt_Env_Source = l_Cpt_Env_Source + 1

                ' The chrono starts only for the first environment. It stops only after the last
                ' one, and only when phase 2 will not follow, so one chrono spans both phases. For
                ' example, with two environments and phase 2 checked the flags are (True,False)
                ' then (False,False), and the chrono keeps running.
                If Not Synchroniser_par_Env_Interactif(l_row_env, l_Premier_env_a_consolider, Not chk_Consolidation_Phase_2.Checked AndAlso l_Cpt_Env_Source = l_Cpt_Env_Source_Total) Then
                    ' A failing environment may never have reached its own stop, so the chrono is
                    ' stopped here.
                    Call f_StopChrono()
                    Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                ' After phase 1 has handled at least one row this stays False, so the phase-2
                ' deletion below does not restart the chrono.
                l_Premier_env_a_consolider = False

            Next l_row_env

        End If

        If chk_Consolidation_Phase_2.Checked Then

            ' Consolidation d'un environnement source dans l'environnement Reflex de consolidation
            ' ------------------------------------------------------------------------------------

            ' Importe en mémoire la table EN_CONSOLIDATION de la base de consolidation
            Call Charger_Infos_Env_Consolidation()

            ' Détecte si un code consolidé a été renommé ou supprimé
            _Flag_RAZ_Env_Consolide = _App_cube.Detecter_Modification_Codes_Consolides()

            If _Flag_RAZ_Env_Consolide Then
                ' The first argument is True only when phase 1 did not run or had no rows.
                Call Delete_Cube_par_Env_Interactif(l_Premier_env_a_consolider, False)
            Else
                Call Detecter_Cubes_Vides_Env_1()
            End If

            l_Cpt_Env_Source_Total = _ds_Env_Source.crmp_env.Count
            l_Cpt_Env_Source = 0

            For Each l_row_env In _ds_Env_Source.crmp_env.Rows
                l_Cpt_Env_Source = l_Cpt_Env_Source + 1
                If Not Consolider_par_Env_Interactif(l_row_env, l_Cpt_Env_Source = 1, l_Cpt_Env_Source = l_Cpt_Env_Source_Total) Then
                    ' When the failing environment is the last one,
                    ' Consolider_par_Env_Interactif_Demarrage has already stopped the chrono
                    ' (p_Dernier was True). It is therefore stopped here only for earlier
                    ' environments.
                    If l_Cpt_Env_Source < l_Cpt_Env_Source_Total Then
                        Call f_StopChrono()
                    End If
                    Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
            Next l_row_env

        End If

        ' Retaille les panels de l'écran
        Call Formulaire_Agencer_Panel_Infos()

        Enabled = True
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Connects to the gateway with the _Source_* values just loaded. A failed connection returns
    ''' False before any sync or disconnection. Otherwise the connection is closed after the sync
    ''' whatever its result.
    ''' </summary>
    Private Function Synchroniser_par_Env_Batch(p_row_env As dsEnv0.crmp_envRow) As Boolean

        ' Charge les infos de l'environnement source : paramètres de connexion à la source de données
        Call Charger_Infos_Source_Donnees(p_row_env)

        Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1334", "Synchronisation") & " " & _Source_Libelle_Env, MsgBoxStyle.Information, "")

        If Not Connexion_Base_Passerelle(_Source_Datasourcename, _Source_Databasename, _Source_Id_Env_Distant) Then
            Return False
        End If

        _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1080", "Connexion base %1 réussie", _oBaseERP.BaseInfo.Libelle_Base))

        ' The batch RAZ_Synchro_CUBE flag picks which list of cubes to empty before synchronising.
        ' An empty list skips the deletion step.
        If _oBag.Batch.RAZ_Synchro_CUBE Then
            Call Delete_Cube_Remplir_Liste_a_Vider(True)
        Else
            Call Delete_Cube_Remplir_Liste_a_Vider(False)
        End If

        If _Liste_Cubes_Vider.Count > 0 Then
            Call Delete_Cube_Batch_Demarrage()
        End If

        Synchroniser_par_Env_Batch = Synchroniser_par_Env_Batch_Demarrage()
        _oBag.Batch.Journal.AjouterInfo("Déconnexion base " & _oBaseERP.BaseInfo.Source)
        Call Deconnexion_Base_Passerelle()

    End Function

    ''' <summary>
    ''' The interactive variant always builds the list with False. When cubes are emptied first,
    ''' that deletion receives the start flag and p_start_chrono is then cleared, so the sync does
    ''' not restart the chrono. For example, the first environment with cubes to empty starts the
    ''' chrono in the deletion and syncs with start False.
    ''' </summary>
    Private Function Synchroniser_par_Env_Interactif(p_row_env As dsEnv0.crmp_envRow, p_start_chrono As Boolean, p_stop_chrono As Boolean) As Boolean

        ' Charge les infos de l'environnement source : paramètres de connexion à la source de données
        Call Charger_Infos_Source_Donnees(p_row_env)

        If Not Connexion_Base_Passerelle(_Source_Datasourcename, _Source_Databasename, _Source_Id_Env_Distant) Then
            Return False
        End If

        Call Delete_Cube_Remplir_Liste_a_Vider(False)

        If _Liste_Cubes_Vider.Count > 0 Then
            Call Delete_Cube_Interactif_Demarrage(True, p_start_chrono, False)
            p_start_chrono = False
        End If

        Synchroniser_par_Env_Interactif = Synchroniser_par_Env_Interactif_Demarrage(p_start_chrono, p_stop_chrono)
        Call Deconnexion_Base_Passerelle()

    End Function

    ''' <summary>
    ''' Only loads the source info before consolidating. Unlike synchronisation, no gateway
    ''' connection is opened here.
    ''' </summary>
    Private Function Consolider_par_Env_Batch(p_row_env As dsEnv0.crmp_envRow, p_Premier_env_a_consolider As Boolean, p_Dernier_env_a_consolider As Boolean) As Boolean

        Call Charger_Infos_Source_Donnees(p_row_env)
        Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1467", "Consolidation") & " " & _Source_Libelle_Env, MsgBoxStyle.Information, "")
        Consolider_par_Env_Batch = Consolider_par_Env_Batch_Demarrage(p_Premier_env_a_consolider, p_Dernier_env_a_consolider)

    End Function

    Private Function Consolider_par_Env_Interactif(p_row_env As dsEnv0.crmp_envRow, p_Premier_env_a_consolider As Boolean, p_Dernier_env_a_consolider As Boolean) As Boolean

        Call Charger_Infos_Source_Donnees(p_row_env)
        Consolider_par_Env_Interactif = Consolider_par_Env_Interactif_Demarrage(p_Premier_env_a_consolider, p_Dernier_env_a_consolider)

    End Function

    ''' <summary>
    ''' Tests against the values currently typed in the form rather than the saved _Source_*
    ''' settings, so unsaved edits can be checked. SelectPourSynchroniserCube shows the generated
    ''' SQL, while any other request shows a syntax verdict.
    ''' </summary>
    Private Sub Synchroniser_Tester_Syntaxe(p_Demande_Requete As eDemandeRequeteSQL)

        Dim l_Resultat As Boolean
        Dim l_Err_Msg As String = ""
        Dim l_Request As String = ""
        ' Byte holds 0–255. An identifier outside that range is left at 0 and reported as an
        ' empty field.
        Dim l_Id_Env_Local As Byte

        f_Afficher_Action_en_cours("")

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Directe_SQL Then
            ' Since 0 is also rejected below, only ids 1 to 255 pass. For example, 300 leaves 0
            ' and triggers the "fill all fields" message.
            If txt_Id_Env_Source_Distant.GetIntegerValue >= 0 AndAlso txt_Id_Env_Source_Distant.GetIntegerValue <= Byte.MaxValue Then
                l_Id_Env_Local = txt_Id_Env_Source_Distant.GetIntegerValue
            End If
        Else
            ' Outside direct SQL mode the id is fixed at 1, so only the two names are checked.
            l_Id_Env_Local = 1
        End If

        If txt_Datasourcename.BoxText.Length = 0 OrElse txt_Databasename.BoxText.Length = 0 OrElse l_Id_Env_Local = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0559", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        If Connexion_Base_Passerelle(txt_Datasourcename.BoxText, txt_Databasename.BoxText, l_Id_Env_Local) Then

            ' The consolidation code comes from the last loaded _Source_* values, not from the
            ' text boxes.
            _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, l_Id_Env_Local, _Source_Cod_Env_Consolidation)

            l_Resultat = _Win_Synchro.Tester_Syntaxe_Synchronisation(txt_ComplementSelect.BoxText, _Id_TypeCube, p_Demande_Requete)

            ' The request and error text are read before disconnecting, so the message boxes
            ' appear only after the connection is closed and the cursor reset.
            l_Request = _oBaseERP.LastRequest
            l_Err_Msg = _oBaseERP.ErrorMsg

            Call Deconnexion_Base_Passerelle()

            Cursor.Current = Cursors.Default

            If p_Demande_Requete = eDemandeRequeteSQL.SelectPourSynchroniserCube Then

                MsgBox(l_Request, MsgBoxStyle.Information, "")

            Else

                If l_Resultat Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0767", "Syntaxe correcte."), MsgBoxStyle.Information, "")
                Else
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0768", "Syntaxe incorrecte.") & vbNewLine & vbNewLine & l_Err_Msg, MsgBoxStyle.Critical, "")
                End If
            End If

        Else
            Cursor.Current = Cursors.Default
        End If

        Call f_Afficher_Action_en_cours("")

    End Sub

    ''' <summary>
    ''' Batch mode has no progress UI, so this is a direct pass-through.
    ''' </summary>
    Private Function Synchroniser_par_Env_Batch_Demarrage() As Boolean
        Return Synchroniser_Traitement()
    End Function

    ''' <summary>
    ''' Swaps the info panel for the progress panel, runs the sync, then clears the progress
    ''' controls and shows the info panel again, whatever the result. The success message appears
    ''' only when this call stops the chrono and the sync succeeded.
    ''' </summary>
    Private Function Synchroniser_par_Env_Interactif_Demarrage(p_Start_Chrono As Boolean, p_Stop_Chrono As Boolean) As Boolean

        lbl_Progression.Text = g_Local.GetText(Asy.IdRes, "_#0779", "Progression de la mise à jour du cube local") & " " & _Source_Libelle_Env
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        grp_action_en_cours.Visible = False
        pan_Info.Visible = False
        pan_Progression.Visible = True
        txt_TempsEcoule.Visible = True

        If p_Start_Chrono Then
            Call f_StartChrono()
        End If

        Synchroniser_par_Env_Interactif_Demarrage = Synchroniser_Traitement()

        If p_Stop_Chrono Then
            Call f_StopChrono()
            If Synchroniser_par_Env_Interactif_Demarrage Then
                ' The form is re-enabled before the success message, so it is usable once the
                ' message closes.
                Enabled = True
                Cursor.Current = Cursors.Default
                Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0582", "Mise à jour du cube terminée avec succès."), MsgBoxStyle.Information, "")
            End If
        End If

        pan_Progression.Visible = False
        pan_Info.Visible = True

        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        lbl_Progression.Text = ""
        lbl_Message_Progression.Text = ""
        grp_action_en_cours.Visible = False

    End Function

#Region "Consolidation"

    Private Function Consolider_par_Env_Batch_Demarrage(p_Premier_env_a_consolider As Boolean, p_Dernier_env_a_consolider As Boolean) As Boolean
        Return Consolider_Traitement(p_Premier_env_a_consolider, p_Dernier_env_a_consolider)
    End Function

    ''' <summary>
    ''' Same panel handling as the sync starter, except that the chrono is only stopped here, never
    ''' started. The stop happens for the last environment.
    ''' </summary>
    Private Function Consolider_par_Env_Interactif_Demarrage(p_Premier_env_a_consolider As Boolean, p_Dernier_env_a_consolider As Boolean) As Boolean

        ' The label names the environment by its consolidation code rather than its display name.
        lbl_Progression.Text = g_Local.GetText(Asy.IdRes, "_#1468", "Progression de la consolidation depuis l'environnement %1", _Source_Cod_Env_Consolidation)
        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        grp_action_en_cours.Visible = False
        pan_Info.Visible = False
        pan_Progression.Visible = True
        txt_TempsEcoule.Visible = True

        Consolider_par_Env_Interactif_Demarrage = Consolider_Traitement(p_Premier_env_a_consolider, p_Dernier_env_a_consolider)

        If p_Dernier_env_a_consolider Then
            Call f_StopChrono()
            If Consolider_par_Env_Interactif_Demarrage Then
                Enabled = True
                Cursor.Current = Cursors.Default
                Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1469", "Consolidation des environnements terminée avec succès."), MsgBoxStyle.Information, "")
            End If
        End If

        pan_Progression.Visible = False
        pan_Info.Visible = True

        bar_progress.Value = 0
        lbl_ActionEnCours.Text = ""
        lbl_Progression.Text = ""
        lbl_Message_Progression.Text = ""
        grp_action_en_cours.Visible = False

    End Function

#End Region

    ''' <summary>
    ''' Direct SQL mode refuses to sync an environment that has no consolidation code. Gateway modes
    ''' instead refresh the local configuration from the gateway when it is newer.
    ''' </summary>
    Private Function Synchroniser_Traitement() As Boolean

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Directe_SQL Then

            If String.IsNullOrEmpty(_Source_Cod_Env_Consolidation) Then
                Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1565", "Le code de consolidation de l'environnement #%1 n'est pas renseigné.", _Source_Id_Env_Local), MsgBoxStyle.Critical, Text)
                Return False
            End If

        Else

            ' Importe la config passerelle dans la base du cube local, si besoin
            Call Importer_Config_Passerelle_Automatique()

        End If

        ' A new claWinCubeSynchro is built for each environment, with the _Source_* values loaded
        ' for it.
        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _Source_Id_Env_Local, _Source_Cod_Env_Consolidation)

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_API_Reflex Then
            ' This option is applied only in API mode.
            _Win_Synchro.Forcer_Memorisation_n_r = chk_Forcer_Memorisation_n_r.Checked
        End If

        ' Progress events are wired to the form only while Synchroniser_Cubes runs. They are
        ' detached afterwards so that the next environment's object starts clean.
        AddHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        AddHandler _Win_Synchro.Progression_Montrer, AddressOf f_WinCubeSynchro_Progression_Montrer
        AddHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Action
        AddHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Valeurs

        Dim l_Resultat_Func As Boolean = _Win_Synchro.Synchroniser_Cubes(_Liste_Cubes_Conso)

        RemoveHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        RemoveHandler _Win_Synchro.Progression_Montrer, AddressOf f_WinCubeSynchro_Progression_Montrer
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Action
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeSynchro_Progression_Raffraichir_Valeurs

        _Win_Synchro = Nothing

        Return l_Resultat_Func

    End Function

    ''' <summary>
    ''' A new claWinCubeConso is created per environment and receives the run-wide state. That state
    ''' covers the RAZ decision, the list of emptied cubes, and the shared date and history table.
    ''' </summary>
    Private Function Consolider_Traitement(p_Premier_env_a_consolider As Boolean, p_Dernier_env_a_consolider As Boolean) As Boolean

        _Win_Conso = New claWinCubeConso(_oBag, _Source_Id_Env_Local, _Source_Cod_Env_Consolidation)

        _Win_Conso.Flag_RAZ_Env_Consolide = _Flag_RAZ_Env_Consolide
        ' The same list object is handed over, not a copy, so Delete_1_Cube replacing
        ' _Liste_Cubes_Vider affects later runs.
        _Win_Conso.Liste_Cubes_Vides = _Liste_Cubes_Vider
        _Win_Conso.Date_Consolidation = _Date_Consolidation
        _Win_Conso.dt_HistoConso = dt_HistoConso

        AddHandler _Win_Conso.Progression_Cacher, AddressOf f_Progression_Cacher
        AddHandler _Win_Conso.Progression_Montrer, AddressOf f_WinCubeConso_Progression_Montrer
        AddHandler _Win_Conso.Progression_Raffraichir_Action, AddressOf f_WinCubeConso_Progression_Raffraichir_Action
        AddHandler _Win_Conso.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeConso_Progression_Raffraichir_Valeurs

        ' First/last flags are passed through so the worker knows where it sits in the sequence of
        ' environments.
        Dim l_Resultat_Func As Boolean = _Win_Conso.Consolider_par_Env(_Liste_Cubes_Conso, p_Premier_env_a_consolider, p_Dernier_env_a_consolider)

        RemoveHandler _Win_Conso.Progression_Cacher, AddressOf f_Progression_Cacher
        RemoveHandler _Win_Conso.Progression_Montrer, AddressOf f_WinCubeConso_Progression_Montrer
        RemoveHandler _Win_Conso.Progression_Raffraichir_Action, AddressOf f_WinCubeConso_Progression_Raffraichir_Action
        RemoveHandler _Win_Conso.Progression_Raffraichir_Valeurs, AddressOf f_WinCubeConso_Progression_Raffraichir_Valeurs

        Return l_Resultat_Func

    End Function

    ''' <summary>
    ''' Only a top-level cube that is not built from CRM tables can be emptied. Any other type
    ''' returns silently with no message. Any answer except Cancel goes ahead.
    ''' </summary>
    Private Sub Delete_1_Cube(p_TypeCube As eTypeCube)

        Dim l_Message As String
        Dim l_Window_Title As String

        Dim l_row_env As dsEnv0.crmp_envRow

        Dim l_Resultat_OK As Boolean

        l_Window_Title = g_Local.GetText(Asy.IdRes, "_#2072", "Suppression des données")
        ' Replaces the shared list with one holding just this cube, which is also the list later
        ' handed to consolidation.
        _Liste_Cubes_Vider = New List(Of eTypeCube)

        With claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(p_TypeCube)

            If .TypeCubeParent = eTypeCube.Aucun AndAlso Not .DepuisTablesCRM Then

                _Liste_Cubes_Vider.Add(p_TypeCube)

                l_Message = g_Local.GetText(Asy.IdRes, "_#2073", "Confirmez-vous la suppression des données du cube %1 local ?", .NomCube)

                If f_AffMsg(l_Message, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, l_Window_Title) <> MsgBoxResult.Cancel Then

                    Cursor.Current = Cursors.WaitCursor
                    Me.Enabled = False

                    ' Empties the cube in every source environment. The first failure re-enables
                    ' the form and stops, with no success message.
                    For Each l_row_env In _ds_Env_Source.crmp_env.Rows

                        ' Charge les infos de l'environnement source : paramètres de connexion à la source de données
                        Call Charger_Infos_Source_Donnees(l_row_env)

                        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _Source_Id_Env_Local, _Source_Cod_Env_Consolidation)

                        If Not _Win_Synchro.Vider_Cubes(_Liste_Cubes_Vider, False) Then
                            Me.Enabled = True
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If

                    Next l_row_env

                    ' In direct SQL mode the consolidated environment's copy is emptied too. In
                    ' other modes l_Resultat_OK stays False, so the success messages below are not
                    ' shown.
                    If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Directe_SQL Then
                        ' Efface les tables du cube consolidé correspondant à l'environnement source
                        Call Charger_Infos_Env_Consolidation()
                        ' Built from the _Source_* values current after
                        ' Charger_Infos_Env_Consolidation.
                        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _Source_Id_Env_Local, _Source_Cod_Env_Consolidation)
                        l_Resultat_OK = _Win_Synchro.Vider_Cubes(_Liste_Cubes_Vider, False)
                    End If

                    _Win_Synchro = Nothing

                    Call Formulaire_Agencer_Panel_Infos()

                    Me.Enabled = True
                    Cursor.Current = Cursors.Default
                    ' Lets the form repaint as enabled before the confirmation message is shown.
                    System.Windows.Forms.Application.DoEvents()

                    If l_Resultat_OK Then
                        Call f_Afficher_Action_en_cours(g_Local.GetText(Asy.IdRes, "_#0586", "Suppression des données du cube terminée."))
                        Call f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0587", "La suppression de toutes les données du cube a été réalisée avec succès."), MsgBoxStyle.Information, Me.Text)
                    End If

                End If

            End If

        End With

    End Sub

#End Region

End Class
