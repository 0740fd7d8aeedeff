' Sets up and configures the cube update form: it builds runtime controls, fills the combos and
' reads the user's cube choices and sync history from the registry before the form is shown.
' Formulaire_Configurer must be called after construction with the shared bag; it returns False
' when no cube can be opened. In batch mode that call only prepares the cube, the source type and
' the checked cubes. Interactive mode also builds the tabs and cube panels, loads the input and
' snapshots it. Closing is blocked while the form is frozen by a token, and otherwise asks to save
' unsaved changes unless Escape was used.
Imports ReflexClient.Common
Imports System.Windows.Forms.DataVisualization.Charting
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports System.Windows.Forms

Partial Public Class frmCubeMaj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by Formulaire_Configurer; when True outside batch mode, Load runs an interactive sync at
    ''' once and closes the form.
    ''' </summary>
    Private _Flag_Appel_depuis_SynchroAuto As Boolean = False
    ''' <summary>
    ''' Read from the user settings switch, with "False" when the value is absent; when True it is
    ''' traced, and also written to the batch journal in batch mode.
    ''' </summary>
    Private _Flag_Methode_Synchro_2_9_2 As Boolean = False
    ''' <summary>
    ''' While True, every close attempt is cancelled; set and cleared only through Formulaire_Geler
    ''' / Formulaire_Degeler.
    ''' </summary>
    Private _FormulaireGele As Boolean = False
    ''' <summary>
    ''' Client source type read from the environment registry; "passerelle_conso" selects the
    ''' consolidated-base loading and "fichier" selects the file source layout.
    ''' </summary>
    Private _Type_Client_Source As String = ""
    Private _SourceDonnees_Passerelle As String = ""
    ''' <summary>
    ''' Becomes True only once Formulaire_Saisie_Charger has loaded and snapshotted every input.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False

    ''' <summary>
    ''' Marks a close started by the Escape key, so FormClosing skips the unsaved-changes check.
    ''' </summary>
    Private _Btn_Escape_clic As Boolean = False

    ''' <summary>
    ''' Shared tooltip for the cube panels; its tips are removed when the panel handlers are
    ''' disconnected on close.
    ''' </summary>
    Private _ToolTip_Panneaux_Cubes As New ToolTip

    Private _Message_Warning_Final As String = ""



    ''' <summary>
    ''' InitializeComponent must run first, because Formulaire_Initialiser uses the designer
    ''' controls it creates.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()

    End Sub

#Region "Intialisation"

    ''' <summary>
    ''' Created at runtime rather than by the designer; it is docked into pan_Parametres and cleared
    ''' on close.
    ''' </summary>
    Private WithEvents flp_Parametres As CtlFlowPanelCubeParameter


    Property BaseERP As claAppBaseCube
        Get
            Return _oBaseERP
        End Get
        Set(ByVal Value As claAppBaseCube)
            _oBaseERP = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs once from the constructor, before Formulaire_Configurer has supplied the bag.
    ''' </summary>
    Private Sub Formulaire_Initialiser()

        ' A single popup instance is reused by every Formulaire_Ouvrir_Popup call and disposed
        ' when the form closes.
        _frmPopUp = New frmPopUp

        Me.lbl_Progression.Text = ""
        Me.lbl_AttenteImport.Visible = False
        Me.lbl_Message_Progression.Text = ""

        ' The info panel takes the progression panel's exact position and size, so both occupy the
        ' same area.
        Me.pan_Info.Location = Me.pan_Progression.Location
        Me.pan_Info.Size = Me.pan_Progression.Size

        'Positionner le Groupe Source Fichier
        Me.grp_SourceFichier.Location = Me.grp_SourceBase.Location

        Me.flp_Parametres = New CtlFlowPanelCubeParameter
        Me.pan_Parametres.Controls.Add(flp_Parametres)
        Me.flp_Parametres.Dock = System.Windows.Forms.DockStyle.Fill

        Formulaire_Charger_Combo_SourceDonnees()
        Formulaire_Charger_Combo_Moteurs()

        Formulaire_Charger_Combo_TypeCube()

        ' Times are in milliseconds: a tip appears after half a second, vanishes after two, and
        ' ShowAlways shows it even when the form is inactive.
        _ToolTip_Panneaux_Cubes.AutoPopDelay = 2000
        _ToolTip_Panneaux_Cubes.InitialDelay = 500
        _ToolTip_Panneaux_Cubes.ReshowDelay = 500
        _ToolTip_Panneaux_Cubes.ShowAlways = True

    End Sub


#End Region
#Region "Fermer formulaire"

    ''' <summary>
    ''' Escape records that the close is a cancel before calling Close, so the closing handler
    ''' discards edits without asking.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _Btn_Escape_clic = True
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' A frozen form refuses to close and resets the Escape flag, so a later Escape still goes
    ''' through the normal check.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If _FormulaireGele Then
            e.Cancel = True
            _Btn_Escape_clic = False
        Else
            If Not _Btn_Escape_clic Then
                ' Moving focus off the current input control lets its leave and validation events
                ' run before the modification check.
                Me.btn_Fermer.Focus()

                If Formulaire_Est_Modifie() Then
                    ' The close goes ahead only if the save succeeds; a False return keeps the
                    ' form open.
                    If Not Formulaire_Saisie_Enregistrer(True) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Localisation"
    ''' <summary>
    ''' Each GetText call takes a resource key and the French text used as fallback.
    ''' </summary>
    Private Sub Formulaire_Localiser()

        Me.Text = g_Local.GetText(Asy.IdRes, "_#0555", "Actualisation du Cube")
        Me.ong_MAJCube.Text = g_Local.GetText(Asy.IdRes, "_#0556", "Mise à jour")
        ong_ConfigCube.Text = g_Local.GetText(Asy.IdRes, "_#0557", "Configuration")


        Me.lbl_DateFraicheur.Text = g_Local.GetText(Asy.IdRes, "_#1262", "Date d'actualisation des données") & " :"
        Me.lbl_DateSynchro.Text = g_Local.GetText(Asy.IdRes, "_#1277", "Date dernière synchronisation") & " :"

        Me.lbl_DateJour.Text = g_Local.GetText(Asy.IdRes, "_#1351", "Date du jour") & " :"

        Me.lbl_Env_Consolide.Text = g_Local.GetText(Asy.IdRes, "_#1459", "Environnement consolidé") & " :"

        Me.txt_NbBlocsTotal.LabelText = "/"

    End Sub
#End Region

#Region "Gérer verrouillage de l'interface"
    ''' <summary>
    ''' The first freeze wins: a second call while already frozen is ignored and keeps the original
    ''' token.
    ''' </summary>
    Sub Formulaire_Geler(ByVal p_Jeton As eJetonGelFormulaire)
        If _FormulaireGele Then
            Exit Sub
        End If

        _FormulaireGele = True
        _Jeton_GelFormulaire = p_Jeton
    End Sub

    ''' <summary>
    ''' Only the token that froze the form can unfreeze it; for example, a freeze with token A
    ''' ignores Degeler(B) and is cleared by Degeler(A). Calls are not counted, so one matching
    ''' unfreeze ends any number of freeze attempts.
    ''' </summary>
    Sub Formulaire_Degeler(ByVal p_Jeton As eJetonGelFormulaire)
        If Not _FormulaireGele Then
            Exit Sub
        End If
        If p_Jeton <> _Jeton_GelFormulaire Then
            Exit Sub
        End If

        _FormulaireGele = False
    End Sub
#End Region

#Region " Popup Explication Date Infos"
    ''' <summary>
    ''' Shown modally, so the caller waits until the popup is dismissed.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Popup(ByVal p_location As Point, ByVal p_titre As String, ByVal p_texte As String)

        _frmPopUp.Location = p_location
        _frmPopUp.Titre = p_titre
        _frmPopUp.Texte = p_texte

        _frmPopUp.ShowDialog()

    End Sub
#End Region
#Region "Formulaire Chargment"

    ''' <summary>
    ''' Outside batch mode, an auto-sync call shows the form, runs the sync and then closes it
    ''' through the normal closing handlers.
    ''' </summary>
    Private Sub frmCubeMaj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If _Flag_Appel_depuis_SynchroAuto _
          AndAlso (Not _oBag.GlobalInfo.ModeBatch) Then
            Me.Show()
            Synchroniser_Cube_Interactif()
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' If another handler has already cancelled the close, the teardown is skipped so the form
    ''' stays usable.
    ''' </summary>
    Private Sub frmCube_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel Then
            Exit Sub
        End If
        'il faut supprimer les collapsible existant ...
        Formulaire_Deconnecter_Evenements_Panneaux_Cubes()
        ' Errors while clearing the parameters or disposing the popup are ignored so closing is
        ' never blocked.
        Try
            Me.flp_Parametres.Clear()
            _frmPopUp.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Detaches the four handlers wired on each cube panel (checkbox, configuration, restrictions
    ''' and delete buttons); any exception is swallowed.
    ''' </summary>
    Private Sub Formulaire_Deconnecter_Evenements_Panneaux_Cubes()
        Try
            Dim p_ctlPanelChkButton As CtlPanelChkButton
            For Each p_ctlPanelChkButton In flp_Synchro_Cubes.Controls
                RemoveHandler p_ctlPanelChkButton.CheckBox.CheckedChanged, AddressOf chk_CheckboxCube_CheckedChanged
                RemoveHandler p_ctlPanelChkButton.Button1.Click, AddressOf btn_ConfigAvance_Click
                RemoveHandler p_ctlPanelChkButton.Button2.Click, AddressOf btn_Restrictions_Click
                RemoveHandler p_ctlPanelChkButton.Button3.Click, AddressOf btn_Delete_1_cube_Click
            Next
            _ToolTip_Panneaux_Cubes.RemoveAll()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the licence lists hold no cube or NewCube returns Nothing; in each case
    ''' only the first cube of the list is opened.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, _
                                          ByVal p_DepuisSynchroAuto As Boolean) As Boolean

        Me._oBag = p_oBag

        Me._Flag_Appel_depuis_SynchroAuto = p_DepuisSynchroAuto

        ' CBool turns the stored text into a Boolean, so "True" or "False" in the settings decides
        ' the sync method.
        _Flag_Methode_Synchro_2_9_2 = CBool(_oBag.UserGlobalSettings.XmlManager.GetValue("Commutateurs", "methode_synchronisation_2.9.2", "False"))
        If _Flag_Methode_Synchro_2_9_2 Then
            _oBag.AddTrace("methode_synchronisation_2.9.2 = true", 1)
            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo("methode_synchronisation_2.9.2 = true")
            End If
        End If

        'environnement de travail
        _App_env = New claAppEnv(_oBag)

        ' Localisation runs here rather than in the constructor, after the bag is available.
        Formulaire_Localiser()

        Me._dicTypeFichier = New dicTypeExportFichier(_oBag, dicTypeExportFichier.eProfilExportFichier.Fichiers)

        '-------------------------------
        'cas du batch
        '-----------------------------
        If _oBag.GlobalInfo.ModeBatch Then
            'récup info cubes 
            If ReflexCube.claAppCubeProvider.Liste_Cube_Licence_Synchronisable.Count = 0 Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0869", "Aucun cube n'est disponible."), _
                          MsgBoxStyle.Critical, Me.Text)
                Return False
            End If

            'On lance en synchronisa avec le premier client ERP trouvé
            _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, _
                                                ReflexCube.claAppCubeProvider.Liste_Cube_Licence_Synchronisable(0), _
                                                p_DepuisSynchroAuto, _
                                                False)
            If _App_cube Is Nothing Then
                Return False
            End If

            ' The batch path reads the same registry entries as the interactive path but builds no
            ' tabs, panels or input.
            Me._Type_Client_Source = _App_cube.Registre_ReadKey_Env("ERP", "prileza", False)

            'recup des sources de données dans le registre locale si bases consolidées
            If Me._Type_Client_Source = "passerelle_conso" Then
                ' The consolidated source list is loaded before the checked cubes.
                Charger_Liste_Cubes_Base_Consolidee_depuis_Registre()
            End If

            'recup des cubes cochés à synchroniser
            Charger_Liste_Cubes_Coches_depuis_Registre()


            Me._oBag.AddTrace("Configuration de frmCubeMaj terminée", 1)
            '-------------------------------
            'cas du client à cubes locales
            '-----------------------------
        Else
            'récup info cubes 
            If ReflexCube.claAppCubeProvider.Liste_Cube_Licence.Count = 0 Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0869", "Aucun cube n'est disponible."), _
                          MsgBoxStyle.Critical, Me.Text)
                Return False
            End If

            'On lance en synchronisa avec le premier client ERP trouvé
            _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, _
                                                ReflexCube.claAppCubeProvider.Liste_Cube_Licence(0), _
                                                p_DepuisSynchroAuto, _
                                                False)
            If _App_cube Is Nothing Then
                Return False
            End If

            Me._Type_Client_Source = _App_cube.Registre_ReadKey_Env("ERP", "prileza", False)

            'recup des sources de données dans le registre locale si bases consolidées
            If Me._Type_Client_Source = "passerelle_conso" Then
                Charger_Liste_Cubes_Base_Consolidee_depuis_Registre()
            End If

            'recup des cubes cochés à synchroniser
            Charger_Liste_Cubes_Coches_depuis_Registre()

            'CONFIGURE LES ONGLETS 'Configuration' / 'Mise à Jour'
            Formulaire_Configurer_Onglets()


            'CHARGEMENT DES COMBOS DES CUBES
            Formulaire_Charger_Combo_TypeFichier()

            'CHARGEMENT DE L'AFFICHAGE DES PANNEAUX CUBES SYNCRHO
            If Me._Type_Client_Source = "passerelle_conso" Then
                ' Consolidated bases get their own panel layout; every other source type uses the
                ' standard panels.
                Formulaire_Charger_Panneaux_Cubes_Base_Consolidee()
            Else
                Formulaire_Charger_Panneaux_Cubes()
            End If

            'CHARGEMENT DU FORMULAIRE
            Formulaire_Saisie_Charger()

        End If
        Return True
    End Function

    ''' <summary>
    ''' Order matters: configuration and layout are loaded first, and the snapshot is taken last so
    ''' it holds the fully loaded values.
    ''' </summary>
    Private Sub Formulaire_Saisie_Charger()
        Me.grp_action_en_cours.Visible = False

        'onglet configuration
        Charger_Configuration_Generale()
        Charger_Configuration_Cubes()

        Formulaire_Agencer_Panel_Infos()

        Formulaire_Agencer_Source()
        Formulaire_Agencer_Moteur(False)

        Charger_Configuration_Parametres()

        Formulaire_Photographier_Saisie()
        _FormulaireCharge = True
    End Sub

    ''' <summary>
    ''' Records the starting connection info and currency and resets the cube-list-changed flag,
    ''' capturing the state right after loading.
    ''' </summary>
    Private Sub Formulaire_Photographier_Saisie()
        _BaseInfoDepart = Connexion_Construire_BaseInfo()
        _DeviseDepart = Me.txt_Devise.BoxText
        _ListeCubeModifiee = False
    End Sub

    ''' <summary>
    ''' Tabs are rebuilt: the update tab is always present, and the configuration tab only for users
    ''' allowed to administer cubes.
    ''' </summary>
    Private Sub Formulaire_Configurer_Onglets()
        With ongr_Principal
            .SuspendLayout()

            .TabPages.Clear()
            .TabPages.Add(ong_MAJCube)
            If g_WinUser.Option_CubesAdministrer Then
                .TabPages.Add(ong_ConfigCube)
            End If

            .SelectedTab = ong_MAJCube

            .ResumeLayout()
        End With
    End Sub


    ''' <summary>
    ''' Builds one history column per gateway, then one for the local workstation, all from the
    ''' environment's "date" registry entries.
    ''' </summary>
    Private Sub Formulaire_Agencer_Panel_Infos()
        Dim p_ds_registre As New dsRegistre0
        Dim p_indice As Integer
        Dim p_flag_synchro_passerelle As Boolean

        Dim p_cle_reg_synchro As String
        Dim p_cle_reg_fraicheur As String
        Dim p_titre As String

        Me.flp_Histo.Controls.Clear()
        Me.lbl_Infos_Msg1.Text = ""
        Me.lbl_Infos_Msg2.Text = ""

        _App_cube.Registre_Fill_Liste_Env(p_ds_registre, "date")

        p_indice = 0
        ' Gateway indexes start at 1 and stop at the first missing sync key; for example, with
        ' keys for environment 3 at indexes 1 and 2, "env_3_DateSynchro_Passerelle_3" is missing
        ' and the loop ends with two columns.
        Do
            p_indice += 1

            p_cle_reg_synchro = "env_" & g_WinUser.Id_Env & "_DateSynchro_Passerelle_" & p_indice
            p_cle_reg_fraicheur = "env_" & g_WinUser.Id_Env & "_DateFraicheur_Passerelle_" & p_indice
            p_titre = g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle") & " " & p_indice

            p_flag_synchro_passerelle = f_Charger_1_Panel_Historique_Synchro(p_ds_registre, p_cle_reg_synchro, p_cle_reg_fraicheur, p_titre, False)

        Loop While p_flag_synchro_passerelle

        ' With a single gateway, the column is titled plain "Passerelle" without its number.
        If Me.flp_Histo.Controls.Count = 1 Then
            CType(Me.flp_Histo.Controls.Item(0), CtlPanelColonneInfos).lbl_Titre.Text = g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle")
        End If

        p_cle_reg_synchro = "env_" & g_WinUser.Id_Env & "_DateSynchro"
        p_cle_reg_fraicheur = "env_" & g_WinUser.Id_Env & "_DateFraicheur"
        p_titre = g_Local.GetText(Asy.IdRes, "_#1829", "Poste local")
        ' The local column is always added, even when its registry key is missing.
        p_flag_synchro_passerelle = f_Charger_1_Panel_Historique_Synchro(p_ds_registre, p_cle_reg_synchro, p_cle_reg_fraicheur, p_titre, True)
        ' One control at this point means there is no gateway column, so the lone local column
        ' needs no title.
        If Me.flp_Histo.Controls.Count = 1 Then
            CType(Me.flp_Histo.Controls.Item(0), CtlPanelColonneInfos).lbl_Titre.Visible = False
        End If


        'FLAG MEMORISER NON RAPPROCHABLE UNIQUEMENT DISPO POUR ADMIN
        If g_WinUser.Option_CubesAdministrer Then
            ' Only administrators see the forced-memorisation option; for other users it is also
            ' unchecked so it cannot stay active while hidden.
            Me.chk_Forcer_Memorisation_n_r.Visible = True
        Else
            Me.chk_Forcer_Memorisation_n_r.Visible = False
            chk_Forcer_Memorisation_n_r.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the sync key exists, which drives the gateway loop. A missing key
    ''' adds a column only for the local flag, filled with "?" and today's date, yet still returns
    ''' False.
    ''' </summary>
    Private Function f_Charger_1_Panel_Historique_Synchro(ByVal p_ds_registre As dsRegistre0, _
                                                          ByVal p_CleSynchro As String, _
                                                          ByVal p_CleFraicheur As String, _
                                                          ByVal p_Titre As String, _
                                                          ByVal p_flag_local As Boolean) As Boolean
        Dim p_crms_registreRow As dsRegistre0.crms_registreRow
        Dim p_ctl_DateSynchro As CtlPanelColonneInfos
        Dim p_Date As Date


        p_crms_registreRow = p_ds_registre.crms_registre.FindBycle(p_CleSynchro)

        If p_crms_registreRow Is Nothing Then
            If p_flag_local Then
                p_ctl_DateSynchro = New CtlPanelColonneInfos
                p_ctl_DateSynchro.lbl_Titre.Text = p_Titre
                p_ctl_DateSynchro.txt_Date1.BoxText = "?"
                p_ctl_DateSynchro.txt_Date2.BoxText = "?"
                p_ctl_DateSynchro.txt_Date3.BoxText = DateTimeTools.DateTimeInMinutesToLocalString(Now)
                Me.flp_Histo.Controls.Add(p_ctl_DateSynchro)
            End If

            Return False
        Else
            p_ctl_DateSynchro = New CtlPanelColonneInfos
            p_ctl_DateSynchro.lbl_Titre.Text = p_Titre

            'DATE DE SYNCHRO
            If Not Date.TryParse(p_crms_registreRow.valeur, p_Date) Then
                p_Date = Date.MinValue
            End If
            If p_Date = Date.MinValue Then
                p_ctl_DateSynchro.txt_Date2.BoxText = "?"
            Else
                p_ctl_DateSynchro.txt_Date2.BoxText = DateTimeTools.DateTimeInMinutesToLocalString(p_Date)
            End If
            ' Only the local column updates the sync message label.
            If p_flag_local Then
                claWinCubeSynchro.Set_Message_Date_Synchro(p_ctl_DateSynchro.txt_Date2, Me.lbl_Infos_Msg2, p_Date)
            End If

            'DATE DE FRAICHEUR DES DONNEES
            p_crms_registreRow = p_ds_registre.crms_registre.FindBycle(p_CleFraicheur)

            If Not p_crms_registreRow Is Nothing Then
                If Not Date.TryParse(p_crms_registreRow.valeur, p_Date) Then
                    p_Date = Date.MinValue
                End If
            Else
                p_Date = Date.MinValue
            End If


            If p_Date = Date.MinValue Then
                p_ctl_DateSynchro.txt_Date1.BoxText = "?"
            Else
                p_ctl_DateSynchro.txt_Date1.BoxText = DateTimeTools.DateTimeInMinutesToLocalString(p_Date)
            End If
            If p_flag_local Then
                claWinCubeSynchro.Set_Message_Date_Fraicheur(p_ctl_DateSynchro.txt_Date1, Me.lbl_Infos_Msg1, p_Date)
            End If


            ' The third box shows the current date for the local column and is hidden for gateway
            ' columns.
            If p_flag_local Then
                p_ctl_DateSynchro.txt_Date3.BoxText = CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(Now)

            Else
                p_ctl_DateSynchro.txt_Date3.Visible = False
            End If

            Me.flp_Histo.Controls.Add(p_ctl_DateSynchro)

            Return True

        End If


    End Function

    ''' <summary>
    ''' Any source type other than "fichier", including "passerelle_conso", gets the database
    ''' layout.
    ''' </summary>
    Private Sub Formulaire_Agencer_Source()
        If _Type_Client_Source = "fichier" Then
            Formulaire_Agencer_Source_Fichiers()
        Else
            Formulaire_Agencer_Source_Base()
        End If
    End Sub


    Private Sub Formulaire_Agencer_Source_Fichiers()

        Me.grp_SourceBase.Visible = False
        Me.grp_SourceFichier.Visible = True
        Me.txt_SourceDonnees_Passerelle.Visible = False

        ' The journal button is enabled only when the source folder exists and holds "import.log";
        ' any error while checking disables it.
        If My.Computer.FileSystem.DirectoryExists(Me.txt_DossierSource.BoxText) Then
            Try
                Me.btn_SourceFichier_Journal.Enabled = My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CombinePath(Me.txt_DossierSource.BoxText, "import.log"))
            Catch ex As Exception
                Me.btn_SourceFichier_Journal.Enabled = False
            End Try
        Else
            Me.btn_SourceFichier_Journal.Enabled = False
        End If
        Me.pan_Devise.Visible = True

        ' Loads the parameter controls for the file source type.
        Me.flp_Parametres.Charger_Controles("fichier")

        Me.btn_MajAutoParametres.Enabled = False

    End Sub


#End Region

End Class
