' Maintains the local cube data and its configuration from this form. It saves cube choices and
' parameters to environment registry keys, imports and exports cube data and configuration as XML,
' and imports configuration from a Passerelle base. It also synchronizes cubes, in batch or
' interactively, and empties them. Synchronization and deletion share the form fields
' _Liste_Cubes_Synchro and _Liste_Cubes_Vider, which callers fill before Delete_Cube_Traitement or
' Synchroniser_Traitement run. They also share _Win_Synchro, which holds a claWinCubeSynchro only
' for one run. A sync connects to the source, loads the cube lists, queues for emptying the cubes
' whose source was recomputed, empties them, synchronizes, and then disconnects.
Imports System.IO
Imports ReflexClient.Common
Imports ReflexCube
Imports CalreVo.Kernel
Imports CalreVo.Kernel.DateTimeTools

Partial Public Class frmCubeMaj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one key per cube panel, named after the eTypeCube member taken from the panel Id plus
    ''' "Synchroniser", holding the checkbox state as "True" or "False". It then stamps
    ''' DateConfigCube with the current time in ISO form. Nothing is written when no cube is loaded.
    ''' </summary>
    Private Sub Sauver_Configuration_Cubes()
        If _App_cube Is Nothing = False Then
            ' The typed loop variable casts every control in the flow panel to CtlPanelChkButton,
            ' so any other control type placed in this panel raises an InvalidCastException.
            For Each panelCube As CtlPanelChkButton In Me.flp_Synchro_Cubes.Controls
                Dim lTypeCube As eTypeCube = CType(panelCube.Id, eTypeCube)

                _App_cube.Registre_WriteKey_Env(lTypeCube.ToString & "Synchroniser", panelCube.CheckBox.Checked.ToString, False)
            Next
            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeToISO(Now), False)
        End If

    End Sub
    ''' <summary>
    ''' Saves the currency text, lets the parameter panel persist its own values, then stamps
    ''' DateConfigCube just as the cube configuration save does.
    ''' </summary>
    Private Sub Sauver_Configuration_Parametres()
        If _App_cube Is Nothing = False Then
            _App_cube.Registre_WriteKey_Env("Devise", txt_Devise.BoxText, False)
            flp_Parametres.Sauver_Configuration()

            _App_cube.Registre_WriteKey_Env("DateConfigCube", DateTimeToISO(Now), False)
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any restriction key holds non-blank text. Keys are looked up from
    ''' the loaded cube's CodeCube and restriction key name. Returns False when no cube is loaded or
    ''' every key is blank or missing, since an empty default is read back.
    ''' </summary>
    Private Function Tester_Presence_Restriction(p_TypeCube As eTypeCube) As Boolean
        If _App_cube Is Nothing Then Return False

        ' Only top-level cubes (TypeCubeParent = 0) are checked for the AnneeMini and
        ' ComplementSelect keys; every cube is checked for the two keys that follow.
        If _App_cube.Info.TypeCubeParent = 0 Then
            If String.IsNullOrWhiteSpace(_App_cube.Registre_ReadKey_Env(_App_cube.CodeCube & "AnneeMini", "", False)) = False Then Return True
            If String.IsNullOrWhiteSpace(_App_cube.Registre_ReadKey_Env(_App_cube.CodeCube & "ComplementSelect", "", False)) = False Then Return True
        End If

        If String.IsNullOrWhiteSpace(_App_cube.Registre_ReadKey_Env(_App_cube.CodeCube & "SelectExterne", "", False)) = False Then Return True
        If String.IsNullOrWhiteSpace(_App_cube.Registre_ReadKey_Env(_App_cube.Cle_Registre_RestrictionCodesERP, "", False)) = False Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Confirms with the user, lets them pick the export file, silently empties all of the user's
    ''' deletable cubes, imports from the folder holding the chosen file, then reorganizes indexes.
    ''' Each exit path restores the label and the cursor before showing a message.
    ''' </summary>
    Private Sub Importer_Donnees_Cube_XML()
        Dim Titre As String
        Dim Repertoire_Source As String

        Titre = g_Local.GetText(Asy.IdRes, "_#0876", "Import des données du cube à partir d'un fichier XML.")
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#0877", "L'import de données est un traitement relativement long.") & vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0878", "Confirmez-vous le lancement de ce traitement ?"),
                  CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), Titre) = MsgBoxResult.Cancel Then Exit Sub

        ' The backup folder is created if missing so that the dialog's InitialDirectory below
        ' points at an existing folder.
        If My.Computer.FileSystem.DirectoryExists(_App_cube.RepertoireSauvegardeCube) = False Then
            My.Computer.FileSystem.CreateDirectory(_App_cube.RepertoireSauvegardeCube)
        End If

        With Me.OpenFileDialog1
            .Title = g_Local.GetText(Asy.IdRes, "_#0774", "Importer un cube facture")
            .DefaultExt = "xml"
            .InitialDirectory = _App_cube.RepertoireSauvegardeCube
            .RestoreDirectory = True
            .FileName = "init_crmk_facture.xml"
            Dim FilterSelected As String = .FileName
            ' The filter pattern is the literal file name, so the dialog only lists files named
            ' init_crmk_facture.xml.
            .Filter = g_Local.GetText(Asy.IdRes, "_#0528", "Cube Facture") & " (" & FilterSelected & ")|" & FilterSelected
            .FilterIndex = 1
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With

        ' Existing data is cleared with no prompt (p_Muet True), and only after a file was chosen.
        ' Cancelling either prompt above therefore leaves the data untouched. The delete result is
        ' not checked before importing.
        Delete_Cube_Global(True)

        Me.lbl_AttenteImport.Visible = True
        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets the waiting label paint before the long import blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        ' Only the directory of the selected file is used; it is passed as both of the first two
        ' import arguments.
        Repertoire_Source = Directory.GetParent(OpenFileDialog1.FileName).FullName
        If _App_cube.ImportXML_Donnees(Repertoire_Source, Repertoire_Source, "") = False Then
            Me.lbl_AttenteImport.Visible = False
            Cursor.Current = Cursors.Default
            MsgBox(_App_cube.ErrorMsg, MsgBoxStyle.Critical)

            Exit Sub
        End If

        ' Indexes are reorganized or rebuilt after the bulk import; a failure here is reported
        ' with a fixed English text rather than a localized one.
        If _App_cube.Reorganize_Or_rebuild_All_Indexes() = False Then
            Me.lbl_AttenteImport.Visible = False
            Cursor.Current = Cursors.Default
            MsgBox("Internal error : Reorganize all indexes", MsgBoxStyle.Critical)

            Exit Sub
        End If

        Me.lbl_AttenteImport.Visible = False
        Cursor.Current = Cursors.Default

        MsgBox(g_Local.GetText(Asy.IdRes, "_#0778", "Import du cube réalisé avec succès."), MsgBoxStyle.Information)

    End Sub
    ''' <summary>
    ''' Confirms, runs the export under a wait cursor, then shows the export folder (RepertoireXML)
    ''' on success or the cube's ErrorMsg on failure.
    ''' </summary>
    Private Sub Exporter_Donnees_Cube_XML()
        Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#0879", "Export des données du cube dans un fichier XML.")
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#0880", "L'export de données est un traitement relativement long.") & vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0878", "Confirmez-vous le lancement de ce traitement ?"),
                  CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), Titre) = MsgBoxResult.Cancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Dim vOK As Boolean = _App_cube.ExportXML_Donnees()
        Cursor.Current = Cursors.Default

        If vOK = True Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1012", "Export XML terminé.") & vbCr & vbCr &
                     g_Local.GetText(Asy.IdRes, "_#2019", "Répertoire d'export créé") & " :" & vbCr &
                     _App_cube.RepertoireXML, MsgBoxStyle.Information, "")
        Else
            f_AffMsg(_App_cube.ErrorMsg, MsgBoxStyle.Critical, "")
        End If
    End Sub

    ''' <summary>
    ''' Configuration export and import both delegate to a fresh claWinCubeImportExport built on the
    ''' shared _oBag.
    ''' </summary>
    Private Sub Exporter_Config_XML(p_TypeCube As eTypeCube)
        Dim oWin_ImportExport As claWinCubeImportExport = New claWinCubeImportExport(_oBag)
        oWin_ImportExport.Exporter_Config_XML(p_TypeCube)
    End Sub
    Private Sub Importer_Config_XML(p_TypeCube As eTypeCube)
        Dim oWin_ImportExport As claWinCubeImportExport = New claWinCubeImportExport(_oBag)
        oWin_ImportExport.Importer_Config_XML(p_TypeCube)
    End Sub
    ''' <summary>
    ''' Interactive Passerelle import: confirm, connect to the source base, run the shared import
    ''' steps, disconnect. If the connection fails, the cursor is reset and nothing is imported.
    ''' </summary>
    Private Sub Action_Importer_Config_Passerelle()
        Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#1077", "Import de la configuration à partir de la base Passerelle.")
        If MsgBox(g_Local.GetText(Asy.IdRes, "_#1078", "La totalité de la configuration actuelle sera remplacée par celle de la base Passerelle.") & vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0878", "Confirmez-vous le lancement de ce traitement ?"),
                  CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle), Titre) = MsgBoxResult.Cancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        If Connexion_Source_Base_Interactif(False) = False Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Importer_Config_Passerelle_Traitement()

        Deconnexion_Base_Source()

        Cursor.Current = Cursors.Default
        MsgBox(g_Local.GetText(Asy.IdRes, "_#1079", "Import de la configuration passerelle terminé."), MsgBoxStyle.Information)

    End Sub
    Private Sub Importer_Config_Passerelle_Automatique()
        ' Skips the import when the locally stored Passerelle configuration date is not older than
        ' the base's Date_Config_Cube_Passerelle. A missing key reads back as DateTime.MinValue,
        ' so the import runs unless the base date is also MinValue. The ISO text is converted back
        ' to a Date by CType.
        If CType(_App_cube.Registre_ReadKey_Env("DateConfigCube_Passerelle", DateTimeToISO(DateTime.MinValue), False), Date) >= _oBaseERP.Date_Config_Cube_Passerelle Then Exit Sub
        Dim Titre As String = g_Local.GetText(Asy.IdRes, "_#1077", "Import de la configuration à partir de la base Passerelle.")
        ' In batch mode the step is logged to the batch journal instead of being shown on screen.
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(Titre)
        Else
            f_Afficher_Action_en_cours(Titre)
        End If
        Importer_Config_Passerelle_Traitement()

    End Sub
    ''' <summary>
    ''' Order matters: parameters are loaded from the ERP base and saved (which also stamps
    ''' DateConfigCube) before the configuration import, and the supplementary Passerelle source
    ''' settings are saved last.
    ''' </summary>
    Private Sub Importer_Config_Passerelle_Traitement()
        Dim oWin_ImportExport As claWinCubeImportExport = New claWinCubeImportExport(_oBag)

        Charger_Parametres_Depuis_ERP()
        Sauver_Configuration_Parametres()

        oWin_ImportExport.Importer_Config_Passerelle(_oBaseERP)

        Sauver_Configuration_Supplement_Source_Passerelle()
    End Sub
    ''' <summary>
    ''' Batch sync. It needs at least one checked cube, connects to the consolidated base or to the
    ''' base/file source depending on _Type_Client_Source, and loads the matching sync list. It
    ''' decides which cubes to empty, empties them, synchronizes, and disconnects. Each step is
    ''' logged to the batch journal.
    ''' </summary>
    Public Sub Synchroniser_Cube_Batch()
        If _Liste_Cubes_Coches.Count = 0 Then
            ' The "no cube configured" message is suppressed when the call comes from the
            ' automatic sync.
            If _Flag_Appel_depuis_SynchroAuto = False Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1977", "Aucun cube n'est configuré pour une synchronisation."), MsgBoxStyle.Critical, Me.Text)
            End If
            Exit Sub
        End If
        If _Type_Client_Source = "passerelle_conso" Then
            If Connexion_Source_Base_Consolidee_Batch() = False Then Exit Sub
            Charger_Liste_Cubes_Traitement_Synchro_Base_Consolidee()
        Else
            If Connexion_Source_Base_ou_Fichiers_Batch() = False Then Exit Sub
            Charger_Liste_Cubes_Traitement_Synchro()
        End If

        ' Builds the description "Source DataSourceName\DataBaseName" for the journal entry.
        Dim lInfoBase As String = _oBaseERP.BaseInfo.Source & " " & _oBaseERP.BaseInfo.DataSourceName & "\" & _oBaseERP.BaseInfo.DataBaseName

        _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1080", "Connexion base %1 réussie", lInfoBase))

        ' Constituer la liste des cubes a vider

        If _oBag.Batch.RAZ_Synchro_CUBE Then
            ' With the full-reset flag every cube to synchronize is also emptied first, so each is
            ' rebuilt from scratch.
            For Each lTypeCube As eTypeCube In _Liste_Cubes_Synchro
                _Liste_Cubes_Vider.Add(lTypeCube)
            Next
            _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1088", "Une reconstruction complète des tables est paramétrée."))

        Else
            For Each lTypeCube As eTypeCube In _Liste_Cubes_Synchro
                ' A new cube instance is created per type only to read the local table's min and
                ' max dates.
                Dim lApp_cube As AppLayer.claAppCubeAbstract = claAppCubeProvider.NewCube(_oBag, lTypeCube, True, False)

                Dim dateminlocal As Date = lApp_cube.Get_Min_Date_Table(lApp_cube.NomTableCube)
                Dim datemaxlocal As Date = lApp_cube.Get_Max_Date_Table(lApp_cube.NomTableCube)

                Dim dateminsource As Date = _oBaseERP.Get_Min_Date_Table(lApp_cube.NomTableCube)
                Dim datemaxsource As Date = _oBaseERP.Get_Max_Date_Table(lApp_cube.NomTableCube)

                _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#2047", "Dates MAJ min-max table %5 distante = %1 - %2 / locale = %3 - %4", dateminsource, datemaxsource, dateminlocal, datemaxlocal, lApp_cube.NomTableCube, lApp_cube.NomTableCube))

                ' A cube is queued for a full rebuild when the source's oldest date is later than
                ' the newest local date. For example, if the local max is day 10 and the source
                ' min is day 12, the local rows can no longer be matched. A local max equal to
                ' Nothing (the default Date) is excluded, so such a cube is not queued here.
                If dateminsource > datemaxlocal AndAlso datemaxlocal <> Nothing Then
                    _Liste_Cubes_Vider.Add(lTypeCube)
                    _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#0886", "Une reconstruction complète des tables est nécessaire pour le cube : %1", lApp_cube.Info.NomCube))
                End If
            Next
        End If

        ' Emptying runs before synchronizing, so the cleared cubes (all taken from the sync list)
        ' are refilled by the sync that follows.
        If _Liste_Cubes_Vider.Count > 0 Then
            Delete_Cube_Traitement()
        End If

        If _Liste_Cubes_Synchro.Count > 0 Then
            Synchroniser_Cube_Batch_Demarrage()
        End If
        _oBag.Batch.Journal.AjouterInfo("Déconnexion base " & _oBaseERP.BaseInfo.Source)

        Deconnexion_Base_Source()
    End Sub

    ''' <summary>
    ''' Interactive sync. The source kind comes from the combo key: "fichier" uses the file
    ''' connection, otherwise it is the consolidated or the regular base. For each cube whose source
    ''' was recomputed, the user chooses to rebuild it, rebuild all, skip it, or cancel everything.
    ''' The connection is closed on every path after it succeeds.
    ''' </summary>
    Public Sub Synchroniser_Cube_Interactif()
        Dim vDemandeInterrompreImportCube As Boolean = False

        Dim Type_Source As String = CType(cbo_SourceDonnees.SelectedKey, String)

        Dim vChoixFait As Boolean = False
        Dim vImporterNouvelleVersionCube As Boolean = False

        If _Liste_Cubes_Coches.Count = 0 Then
            If _Flag_Appel_depuis_SynchroAuto = False Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1977", "Aucun cube n'est configuré pour une synchronisation."), MsgBoxStyle.Critical, Me.Text)
            End If
            Exit Sub
        End If
        If Type_Source = "fichier" Then
            If Connexion_Source_Fichiers_Interactif(eDemandeRequeteSQL.IgnorerErreur) = False Then
                Exit Sub
            End If
        ElseIf _Type_Client_Source = "passerelle_conso" Then
            If Connexion_Source_Base_Consolidee_Interactif() = False Then Exit Sub
        Else
            If Connexion_Source_Base_Interactif(False) = False Then
                Exit Sub
            End If
        End If

        If _Type_Client_Source = "passerelle_conso" Then
            Charger_Liste_Cubes_Traitement_Synchro_Base_Consolidee()
        Else
            Charger_Liste_Cubes_Traitement_Synchro()
        End If
        ' With nothing to synchronize the connection is closed and the method ends.
        If _Liste_Cubes_Synchro.Count = 0 Then
            Deconnexion_Base_Source()
            Exit Sub
        End If

        Dim vDateMaxTable As Date
        Dim vTitreMsg As String
        Dim vApp_cube As AppLayer.claAppCubeAbstract
        Dim liste_cube_recalcule As List(Of eTypeCube) = New List(Of eTypeCube)

        For Each sTypeCube As eTypeCube In _Liste_Cubes_Synchro
            vApp_cube = claAppCubeProvider.NewCube(_oBag, sTypeCube, True, False)

            vDateMaxTable = vApp_cube.Get_Max_Date_Table(vApp_cube.NomTableCube)
            ' Same rebuild test as the batch path: source min date later than a non-default local
            ' max date.
            If _oBaseERP.Get_Min_Date_Table(vApp_cube.NomTableCube) > vDateMaxTable AndAlso vDateMaxTable <> Nothing Then
                ' Once "yes for all" was chosen, later cubes are queued for rebuilding without
                ' another prompt.
                If vChoixFait = True Then
                    vImporterNouvelleVersionCube = True

                Else
                    vTitreMsg = g_Local.GetText(Asy.IdRes, "_#0885", "Mise à jour du cube local")

                    Select Case frmMsgBox.ShowMsg(g_Local.GetText(Asy.IdRes, "_#1427", "Le cube '%1' a été recalculé et nécessite une resynchronisation complète%/qui peut prendre quelques minutes.", vApp_cube.Info.NomCube) & vbCrLf &
                                        g_Local.GetText(Asy.IdRes, "_#0887", "Voulez-vous procéder maintenant à cette resynchronisation du cube '%1' ?", vApp_cube.Info.NomCube),
                                        g_Local.GetText(Asy.IdRes, "_#1409", "OUI pour tous les cubes"), g_Local.GetText(Asy.IdRes, "_#0819", "OUI"), g_Local.GetText(Asy.IdRes, "_#0946", "NON"), g_Local.GetText(Asy.IdRes, "_#1410", "Tout annuler"),
                                        eMsgBoxIcon.Question, vTitreMsg)

                        ' Custom1 to Custom3 match the first three button labels in the order
                        ' passed: yes for all, yes, no; any other result cancels everything.
                        Case eMsgBoxResult.Custom1
                            vImporterNouvelleVersionCube = True
                            vChoixFait = True
                        Case eMsgBoxResult.Custom2
                            vImporterNouvelleVersionCube = True

                        Case eMsgBoxResult.Custom3
                            vImporterNouvelleVersionCube = False

                        Case Else
                            vDemandeInterrompreImportCube = True

                    End Select

                End If

                ' Cancelling stops the loop at once; the check below then skips both emptying and
                ' syncing.
                If vDemandeInterrompreImportCube Then
                    Exit For
                End If
                If vImporterNouvelleVersionCube Then
                    _Liste_Cubes_Vider.Add(sTypeCube)
                Else
                    ' A declined cube is held aside; its fate is decided after the loop, depending
                    ' on whether "yes for all" came later.
                    liste_cube_recalcule.Add(sTypeCube)
                End If
            End If

        Next
        If vDemandeInterrompreImportCube = False Then
            ' If "yes for all" was chosen at any point, earlier declined cubes are emptied too.
            ' Otherwise they are removed from the sync list so they are not synced incrementally
            ' against a recomputed source. Example: A answered "no", then B "yes for all" with C
            ' following: B and C are queued in the loop and A afterwards, so all three are
            ' rebuilt.
            If vChoixFait = True Then
                For Each sTypeCube As eTypeCube In liste_cube_recalcule
                    _Liste_Cubes_Vider.Add(sTypeCube)
                Next
            Else
                For Each sTypeCube As eTypeCube In liste_cube_recalcule
                    _Liste_Cubes_Synchro.Remove(sTypeCube)
                Next
            End If

            If _Liste_Cubes_Vider.Count > 0 Then
                ' The user already answered per cube, so deletion runs without another
                ' confirmation, and the chrono is not stopped before the sync step starts it
                ' again.
                Delete_Cube_Interactif_Demarrage(True, False)
            End If

            If _Liste_Cubes_Synchro.Count > 0 Then
                Synchroniser_Cube_Interactif_Demarrage()

            End If
        End If

        Deconnexion_Base_Source()

    End Sub

    Private Sub Synchroniser_Cube_Batch_Demarrage()
        Synchroniser_Traitement()
    End Sub
    ''' <summary>
    ''' Wraps the sync with the progress window and chrono. On success it shows a completion
    ''' message, appending the worker's final warnings when present, then relayouts the info panel
    ''' and closes the progress window.
    ''' </summary>
    Private Sub Synchroniser_Cube_Interactif_Demarrage()
        Dim lResultat As Boolean
        Dim sMessage As String

        f_Progression_Start(g_Local.GetText(Asy.IdRes, "_#0779", "Progression de la mise à jour du cube local"))

        f_StartChrono()

        lResultat = Synchroniser_Traitement()

        f_StopChrono()
        If lResultat Then
            sMessage = g_Local.GetText(Asy.IdRes, "_#0582", "Mise à jour du cube terminée avec succès.")
            If String.IsNullOrEmpty(_Message_Warning_Final) = False Then
                sMessage &= vbCrLf & g_Local.GetText(Asy.IdRes, "_#2048", "Cependant") & " :"
                sMessage &= vbCrLf & _Message_Warning_Final
            End If
            f_AffMsg(sMessage, MsgBoxStyle.Information, "")
        End If
        Formulaire_Agencer_Panel_Infos()

        f_Progression_Stop()
    End Sub

    ''' <summary>
    ''' For a Passerelle base, the configuration is first re-imported if it is newer. A worker is
    ''' built for the user's environment with the forced-memorization option, its four progress
    ''' events are routed to the form, and it synchronizes _Liste_Cubes_Synchro. Handlers are
    ''' detached one for one before the worker is released.
    ''' </summary>
    Private Function Synchroniser_Traitement() As Boolean
        Dim Lresultat As Boolean

        If _oBaseERP.BaseInfo.EstBasePasserelle Then
            Importer_Config_Passerelle_Automatique()
        End If

        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _oBag.UserInfo.Id_Env, "")

        _Win_Synchro.Forcer_Memorisation_n_r = chk_Forcer_Memorisation_n_r.Checked

        AddHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        AddHandler _Win_Synchro.Progression_Montrer, AddressOf f_Progression_Montrer
        AddHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action
        AddHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_Progression_Raffraichir_Valeurs

        Lresultat = _Win_Synchro.Synchroniser_Cubes(_Liste_Cubes_Synchro)

        ' The warning text is copied before the worker is released, because the interactive caller
        ' reads _Message_Warning_Final afterwards.
        _Message_Warning_Final = _Win_Synchro.Message_Warning_Final

        RemoveHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        RemoveHandler _Win_Synchro.Progression_Montrer, AddressOf f_Progression_Montrer
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_Progression_Raffraichir_Valeurs

        _Win_Synchro = Nothing

        Return Lresultat
    End Function
    ''' <summary>
    ''' Empties a single cube after confirmation. Only a top-level cube not built from CRM tables
    ''' qualifies; any other cube returns without a message. Both shared lists are reset, leaving
    ''' only this cube to empty.
    ''' </summary>
    Private Sub Delete_1_Cube(p_TypeCube As eTypeCube)
        Dim Titre_MsgBox As String
        Dim Lmessage As String

        Titre_MsgBox = g_Local.GetText(Asy.IdRes, "_#2072", "Suppression des données")

        _Liste_Cubes_Synchro = New List(Of eTypeCube)
        _Liste_Cubes_Vider = New List(Of eTypeCube)

        Dim vCubeInfo As dsCubeSchema.dtCubeInfoRow
        ' The cube type must exist in the licence table; a missing row leaves vCubeInfo as Nothing
        ' and the next line throws.
        vCubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(CInt(p_TypeCube))
        If vCubeInfo.TypeCubeParent = 0 AndAlso vCubeInfo.DepuisTablesCRM = False Then
            _Liste_Cubes_Vider.Add(p_TypeCube)

            Lmessage = g_Local.GetText(Asy.IdRes, "_#2073", "Confirmez-vous la suppression des données du cube %1 local ?", vCubeInfo.NomCube)

            ' Only Cancel aborts; any other answer proceeds. The form is disabled while the worker
            ' runs without progress events attached.
            If f_AffMsg(Lmessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Titre_MsgBox) <> MsgBoxResult.Cancel Then
                Cursor.Current = Cursors.WaitCursor
                Me.Enabled = False

                _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _oBag.UserInfo.Id_Env, "")
                Dim Lresultat As Boolean = _Win_Synchro.Vider_Cubes(_Liste_Cubes_Vider, False)
                _Win_Synchro = Nothing

                Formulaire_Agencer_Panel_Infos()

                Me.Enabled = True
                Cursor.Current = Cursors.Default
                System.Windows.Forms.Application.DoEvents()

                If Lresultat Then
                    f_Afficher_Action_en_cours(g_Local.GetText(Asy.IdRes, "_#0586", "Suppression des données du cube terminée."))
                    f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0587", "La suppression de toutes les données du cube a été réalisée avec succès."), MsgBoxStyle.Information, "")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Queues every cube of the user that is top-level and not built from CRM tables, clears the
    ''' sync list, then starts deletion with the requested silence and the chrono stopped at the
    ''' end.
    ''' </summary>
    Private Sub Delete_Cube_Global(p_Muet As Boolean)
        _Liste_Cubes_Synchro = New List(Of eTypeCube)
        _Liste_Cubes_Vider = New List(Of eTypeCube)

        Dim lCubeInfo As dsCubeSchema.dtCubeInfoRow

        For Each lTypeCube As eTypeCube In g_WinUser.Liste_Cube_User
            lCubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(CInt(lTypeCube))
            If lCubeInfo.TypeCubeParent = 0 AndAlso lCubeInfo.DepuisTablesCRM = False Then
                _Liste_Cubes_Vider.Add(lTypeCube)
            End If
        Next

        Delete_Cube_Interactif_Demarrage(p_Muet, True)
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels the confirmation, otherwise the deletion result. The
    ''' success message is shown only when not silent; p_Stop_Chrono lets a following sync keep the
    ''' chrono running.
    ''' </summary>
    Private Function Delete_Cube_Interactif_Demarrage(p_Muet As Boolean, p_Stop_Chrono As Boolean) As Boolean
        Dim vTitreMsg As String
        Dim vMsg As String

        vTitreMsg = g_Local.GetText(Asy.IdRes, "_#2072", "Suppression des données")

        If p_Muet = False Then
            vMsg = g_Local.GetText(Asy.IdRes, "_#0583", "Confirmez-vous la suppression de toutes les données du cube local ?")
            If f_AffMsg(vMsg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, vTitreMsg) = MsgBoxResult.Cancel Then
                Return False
            End If
        End If

        f_Progression_Start(g_Local.GetText(Asy.IdRes, "_#0788", "Progression de la suppression du cube local"))

        f_StartChrono()

        Dim vResultat As Boolean = Delete_Cube_Traitement()

        If p_Stop_Chrono Then f_StopChrono()
        Formulaire_Agencer_Panel_Infos()

        f_Progression_Stop()

        If vResultat And Not p_Muet Then
            f_Afficher_Action_en_cours(g_Local.GetText(Asy.IdRes, "_#0586", "Suppression des données du cube terminée."))
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0587", "La suppression de toutes les données du cube a été réalisée avec succès."), MsgBoxStyle.Information, "")
        End If

        Return vResultat
    End Function

    ''' <summary>
    ''' Mirrors Synchroniser_Traitement but calls Vider_Cubes on _Liste_Cubes_Vider, which the
    ''' caller must have filled. Progress handlers are attached only for the call and removed
    ''' afterwards.
    ''' </summary>
    Private Function Delete_Cube_Traitement() As Boolean
        _Win_Synchro = New claWinCubeSynchro(_oBag, _oBaseERP, _oBag.UserInfo.Id_Env, "")

        AddHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        AddHandler _Win_Synchro.Progression_Montrer, AddressOf f_Progression_Montrer
        AddHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action
        AddHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_Progression_Raffraichir_Valeurs

        Dim Lresultat As Boolean = _Win_Synchro.Vider_Cubes(_Liste_Cubes_Vider, True)

        RemoveHandler _Win_Synchro.Progression_Cacher, AddressOf f_Progression_Cacher
        RemoveHandler _Win_Synchro.Progression_Montrer, AddressOf f_Progression_Montrer
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Action, AddressOf f_Progression_Raffraichir_Action
        RemoveHandler _Win_Synchro.Progression_Raffraichir_Valeurs, AddressOf f_Progression_Raffraichir_Valeurs

        _Win_Synchro = Nothing

        Return Lresultat
    End Function

    ''' <summary>
    ''' Validates the source folder box: blank text or a folder that does not exist or cannot be
    ''' reached focuses the box, shows a message and returns False; otherwise returns True.
    ''' </summary>
    Private Function Source_Fichiers_Controler_Existance_Dossier() As Boolean
        If String.IsNullOrWhiteSpace(txt_DossierSource.BoxText) Then
            txt_DossierSource.Focus()
            txt_DossierSource.Select()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#2013", "Veuillez renseigner le répertoire."), MsgBoxStyle.Critical, Me.Text)
            Return False
        ElseIf My.Computer.FileSystem.DirectoryExists(txt_DossierSource.BoxText) = False Then
            txt_DossierSource.Focus()
            txt_DossierSource.Select()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1061", "Ce répertoire n'existe pas ou n'est pas accessible."), MsgBoxStyle.Critical, Me.Text)
            Return False
        End If

        Return True

    End Function
End Class
