Imports ReflexClient.Common
Imports ReflexClient.Classes
Imports CalreVo
Imports CalreVo.Kernel
Imports ReflexCube
Imports CalreVo.Controls

Partial Public Class frmCubeConso
    Inherits System.Windows.Forms.Form

#Region "Attributs"
    Private WithEvents flp_Parametres As CtlFlowPanelCubeParameter

    ' Provient d'un appel de frmcubeSynchro
    Private _Flag_Appel_depuis_SynchroAuto As Boolean = False
    ' Mémoire pour savoir si un changement d'environnement est en cours (faux par défaut)
    Private _Flag_Changement_Env_EnCours As Boolean = False
    Private _Flag_Chargement_Liste_Cubes_EnCours As Boolean = False

    ' Type de source de Consolidation
    Private _Type_Source_Passerelle As String = ""   ' "" ou "SPA"
    ' Env_Source_Distant information de la combo (cbo_Env_Source)
    Private _Id_Env_Source_Combo As Integer = -1

    ' Données sauvegardées sur l'onglet source
    Private _Source_Cod_Env_Consolidation As String = "" ' Cod_Env_Consolidation d'une source : cad d'où provient les valeurs des codes de conso lu (actuellement Reel)
    ' Flag indiquant si un changement d'environnement consolidé à besoin d'être traité, cad soit que lrs libellés ne viennent pas de la conso où du scénario Réel
    Private _Flag_RAZ_Env_Consolide As Boolean = False

    Private _Source_Id_Env_Local As Integer = -1
    Private _Source_Id_Env_Distant As Integer = -1
    Private _Source_Datasourcename As String = ""
    Private _Source_Databasename As String = ""
    Private _Source_Libelle_Base As String = ""
    Private _Source_Libelle_Env As String = ""
    '--

    ' Cube actuel

    'Flag
    Private _FormulaireCharge As Boolean = False

    'Popup

    'tooltip
    Private _ToolTip_Panneaux_Cubes As ToolTip = New ToolTip

#End Region 'Attributs

#Region "Constructeurs"
    ''' <summary>
    ''' Formulaire_Initialiser reads designer controls such as pan_Progression, so it must come
    ''' after InitializeComponent.
    ''' </summary>
    Public Sub New()

        'Appel nécessaire à la conception Windows Form.
        InitializeComponent()

        'Initialiser après les appels InitializeComponent().
        Formulaire_Initialiser()

    End Sub

#End Region 'Constructeurs

#Region "Propriétés"
#End Region 'Propriétés

#Region "Méthodes héritées"
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#End Region 'Méthodes héritées

#Region "Initialisation et localisation du formulaire"
    Private Sub Formulaire_Initialiser()
        ' Vide les messages en haut à gauche DU FORM
        Me.lbl_Progression.Text = ""
        Me.lbl_Message_Progression.Text = ""

        ' Le panel Info est placé et dimensionné au dessus du panel Progression 
        Me.pan_Info.Location = Me.pan_Progression.Location
        ' pan_Info is given the exact rectangle of pan_Progression, so both panels share one area
        ' of the form.
        Me.pan_Info.Size = Me.pan_Progression.Size

        ' Création du pop-up des messages sur l'onglet cube
        Me._frmPopUp = New frmPopUp

        ' Création du flow layout panel des parametres
        Me.flp_Parametres = New CtlFlowPanelCubeParameter
        Me.pan_Parametres.Controls.Add(flp_Parametres)
        ' Docked to Fill after being added, so the parameter panel always takes the whole of
        ' pan_Parametres.
        Me.flp_Parametres.Dock = DockStyle.Fill

        ' Configuration du panneaux dans le Tooltip des Panel Consolidation Cube
        Me._ToolTip_Panneaux_Cubes.AutoPopDelay = 2000 '2 sec
        Me._ToolTip_Panneaux_Cubes.InitialDelay = 500  '0.5 sec 
        Me._ToolTip_Panneaux_Cubes.ReshowDelay = 500  '0.5 sec 
        ' ShowAlways keeps the tooltips showing even when this form is not the active window. The
        ' delays are in milliseconds.
        Me._ToolTip_Panneaux_Cubes.ShowAlways = True
    End Sub

    Private Sub frmPickerCodeLib_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Formulaire_Deconnecter_Evenements()
    End Sub

    Private Sub Formulaire_Deconnecter_Evenements()

        ' supression  des gestionnaires d'evenements
        Try

            ' Every control in flp_Consolidation_Cubes must be a CtlPanelChkButton. Another type
            ' fails the cast, and the empty Catch then also skips the tooltip RemoveAll.
            For Each l_ctl As CtlPanelChkButton In Me.flp_Consolidation_Cubes.Controls
                RemoveHandler l_ctl.CheckBox.CheckedChanged, AddressOf chk_CheckboxCube_CheckedChanged
                RemoveHandler l_ctl.Button1.Click, AddressOf btn_ConfigAvance_Consolidation_Click
                RemoveHandler l_ctl.Button3.Click, AddressOf btn_Delete_1_cube_Click
            Next

            'Vide le tooltip lors de la sortie du formulaire
            Me._ToolTip_Panneaux_Cubes.RemoveAll()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Formulaire_Ouvrir_Popup(ByVal p_location As Point, ByVal p_titre As String, ByVal p_texte As String)
        Me._frmPopUp.Location = p_location
        Me._frmPopUp.Titre = p_titre
        Me._frmPopUp.Texte = p_texte
        ' ShowDialog blocks until the popup is closed. A form shown this way is hidden rather than
        ' disposed on close, which lets the same _frmPopUp instance be reused.
        Me._frmPopUp.ShowDialog()
    End Sub

    Private Sub Formulaire_Localiser()
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0555", "Actualisation du Cube")
        Me.ong_MAJCube.Text = g_Local.GetText(Asy.IdRes, "_#0556", "Mise à jour")
        Me.ong_ConfigCube.Text = g_Local.GetText(Asy.IdRes, "_#0557", "Configuration")

        ' Cas des libellés des dates de maj : passerelle de consolidation
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then
            ' A passerelle has no freshness date, and the synchro label shows the last
            ' consolidation date instead.
            Me.lbl_DateFraicheur.Visible = False
            Me.pic_Aide_DateFraicheur.Visible = False
            Me.lbl_DateSynchro.Text = g_Local.GetText(Asy.IdRes, "_#1240", "Date dernière consolidation") & " :"
        Else
            Me.lbl_DateFraicheur.Text = g_Local.GetText(Asy.IdRes, "_#1262", "Date d'actualisation des données") & " :"
            Me.lbl_DateSynchro.Text = g_Local.GetText(Asy.IdRes, "_#1277", "Date dernière synchronisation") & " :"
        End If

        Me.lbl_DateJour.Text = g_Local.GetText(Asy.IdRes, "_#1351", "Date du jour") & " :"

        'NB blocs total : contexte CALREVO inconnu donc on met un / pour que ça prenne toute la place
        Me.txt_NbBlocsTotal.LabelText = "/"

    End Sub
#End Region 'Initialisation et localisation du formulaire

#Region "Configuration du formulaire"

    Private Sub frmCubeMaj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' _oBag is read here, so Formulaire_Configurer must run before the form is loaded. Outside
        ' batch mode, an auto-synchro call shows the form, consolidates and closes it, all within
        ' Load.
        If Me._Flag_Appel_depuis_SynchroAuto AndAlso Not Me._oBag.GlobalInfo.ModeBatch Then
            Me.Show()
            Me.Consolider_Interactif()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the user is not in environment 1, when no cube is licensed, or when no
    ''' cube instance can be created. In batch mode it stops after loading the cube list from the
    ''' registry. No tab or panel layout is done then, and _FormulaireCharge stays False.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As Common.claBag, ByVal p_DepuisSynchroAuto As Boolean) As Boolean
        Dim l_FlagOk As Boolean = True
        Me._oBag = p_oBag
        Me._Flag_Appel_depuis_SynchroAuto = p_DepuisSynchroAuto

        'Bloque l'ouverture de la synchro sauf depuis l'environnement consolidé
        If g_WinUser.Id_Env <> 1 Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1451", "La synchronisation des cubes n'est disponible que depuis l'environnement consolidé."), MsgBoxStyle.Critical, Me.Text)
            ' The message ties Id_Env 1 to the consolidated environment. Every other environment
            ' is refused before anything is loaded.
            Return False
        End If

        'Localisation
        Formulaire_Localiser()

        ' Chargement des différents environnements cod_env_consolidation connus
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then
            Formulaire_Charger_Env_Source()
            Formulaire_Charger_Combo_Source()
        Else
            'Près la source prendre automatiquement le scénario Réel de la conso où de l'env_consolide et ne pas laisser le choix
            'Rempli la combo
            Formulaire_Charger_Env_Consolide()
        End If

        'Test si Bag.Mode Batch
        If _oBag.GlobalInfo.ModeBatch Then
            'Teste le nombre de cube
            If ReflexCube.claAppCubeProvider.Liste_Cube_Licence_Synchronisable.Count = 0 Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0869", "Aucun cube n'est disponible."), MsgBoxStyle.Critical, Me.Text)
                Return False
            End If

            'Instancie  la classe cube avec un cube "au hasard"
            _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, ReflexCube.claAppCubeProvider.Liste_Cube_Licence_Synchronisable(0), p_DepuisSynchroAuto, False)

            If _App_cube Is Nothing Then
                ' In this Boolean function, Return Nothing gives False.
                Return Nothing
            End If

            ' Loads the cube list in batch mode too, since the batch path returns just after.
            Charger_Liste_Cubes_depuis_Registre() 'enregistre la liste des cubes dans le registre

            _oBag.AddTrace("Configuration de frmCubeConso terminée")
            Return True

        End If

        'Test le nombre de cube
        If ReflexCube.claAppCubeProvider.Liste_Cube_Licence.Count = 0 Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0869", "Aucun cube n'est disponible."), MsgBoxStyle.Critical, Me.Text)
            Return False
        End If

        'Instancie  la classe cube avec un cube "au hasard"
        _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, ReflexCube.claAppCubeProvider.Liste_Cube_Licence(0), p_DepuisSynchroAuto, False)

        If _App_cube Is Nothing Then
            Return False

        End If

        'nb : l'appel suivant remplit l'objet Init_Donnees_Locale des cubes
        Charger_Liste_Cubes_depuis_Registre() 'enregistre la liste des cubes dans le registre

        ' Configure les visibilités des onglets 
        Formulaire_Configurer_Onglets()

        ' Masque le groupe de l'action en cours
        Me.grp_action_en_cours.Visible = False

        'Rappel la dernière configuration générale des cubes (données source : Tous : Localiser Couleurs Approx (PL_SYNC_GENERALE_CONSTANTES_MODIFIABLES)
        Charger_Configuration_Generale()

        ' Onglet de mise à Jour
        Formulaire_Agencer_Onglet_Mise_A_jour()

        ' Onglet Sources de données
        Formulaire_Agencer_Onglet_Source_Donnees()


        'Affiche le code ERP en haut à droite
        Formulaire_Agencer_ERP()

        'Affiche la liste des codes ERP de l'onglet param pour sélection dans le flp
        Charger_Configuration_Parametres_ERP()

        'Affiche les informations en haut de panneau 
        Formulaire_Agencer_Panel_Infos()

        ' Fin de la configuration du formulaire
        Me._FormulaireCharge = True

        Return l_FlagOk

    End Function

    ' Configure la visibilité des onglets contrôles 
    Private Sub Formulaire_Configurer_Onglets()

        'onglet niveau 1
        With ongr_PrilezaMajCube
            .SuspendLayout()
            ' Tabs are cleared and re-added so the configuration tab exists only with
            ' Option_CubesAdministrer. The Add order sets the tab order.
            .TabPages.Clear()
            .TabPages.Add(Me.ong_MAJCube)
            If g_WinUser.Option_CubesAdministrer Then
                .TabPages.Add(Me.ong_ConfigCube)
            End If
            .SelectedTab = Me.ong_MAJCube
            .ResumeLayout()
        End With

        'onglets niveau 2
        If g_WinUser.Option_CubesAdministrer Then
            ' For users without Option_CubesAdministrer this tab control is left as the designer
            ' built it.
            With ongr_SourcesEtCubes
                .SuspendLayout()
                .TabPages.Clear()
                ' On a passerelle the consolidation configuration tab comes first and is the
                ' selected one. On other bases the source tab is selected.
                If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then .TabPages.Add(Me.ong_ConfigConsolidation)
                .TabPages.Add(Me.ong_SourceConsolidation)
                .TabPages.Add(Me.ong_CubeParametre)
                .TabPages.Add(Me.ong_ImportExport)
                If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation _
                    Then .SelectedTab = Me.ong_ConfigConsolidation Else ongr_SourcesEtCubes.SelectedTab = Me.ong_SourceConsolidation
                .ResumeLayout()
            End With
        End If


    End Sub


    '------------------------------------------------------------------------------------------------------------
    'Localisation et alimentation de la date de dernière synchro
    '------------------------------------------------------------------------------------------------------------
    Private Sub Formulaire_Agencer_Panel_Infos()

        Dim l_ds_registre As New dsRegistre0
        'Clé utliisée pour lire la date de dernière synchro, commune à toutes les passerelles ou à l'env_consolide local
        Dim l_CleSynchro As String
        Dim l_CleFraicheur As String

        'Vide les panels contenant les infos
        Me.flp_Histo.Controls.Clear()
        Me.lbl_Infos_Msg1.Text = ""
        Me.lbl_Infos_Msg2.Text = ""

        'Charge les dates du registre
        Me._App_cube.Registre_Fill_Liste_Env(l_ds_registre, "date")

        'Si c'est une base donnée de consolidation
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then
            ' Formulaire_Configurer has already rejected any Id_Env other than 1, so the keys read
            ' here are "env_1_DateConsolidation", or "env_1_DateSynchro" and
            ' "env_1_DateFraicheur". The empty freshness key tells the panel builder to hide
            ' Date1.
            l_CleSynchro = "env_" & g_WinUser.Id_Env & "_DateConsolidation"
            l_CleFraicheur = String.Empty
        Else
            l_CleSynchro = "env_" & g_WinUser.Id_Env & "_DateSynchro"
            l_CleFraicheur = "env_" & g_WinUser.Id_Env & "_DateFraicheur"
        End If

        'Retourne vrai si au moins le panel avec les colonnes informations a été créé
        'NB : le panel Msg1 est affiché si fraicheur
        'NB : le panel Msg2 est affiché si synchro
        f_Charger_1_Panel_Historique_Conso(l_ds_registre, l_CleSynchro, l_CleFraicheur)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Créer un panel pour les informations sur la Date de Dernier Synchro (le cas échéant), Date Fraicheur (le cas échéant) et date du passage
    ''' </summary>
    ''' <param name="p_ds_registre">Données des Registres</param>
    ''' <param name="p_CleSynchro">Permet de lire la date de synchronisation dans le registre</param>
    ''' <param name="p_CleFraicheur">Permet de lire la date de fraicheur dans le registre. Laisser vide si non applicable</param>
    ''' <returns>Vrai si une Date de Dernière Synchro était trouvée dans le registre</returns>
    Private Function f_Charger_1_Panel_Historique_Conso(ByVal p_ds_registre As dsRegistre0,
                                                        ByVal p_CleSynchro As String,
                                                        ByVal p_CleFraicheur As String) As Boolean

        ' Holds the synchro row first, then is reused for the freshness row.
        Dim l_dr_registre_Cle As dsRegistre0.crms_registreRow

        ' Controle de présence de la date simulée (Date de dernière synchronisation) dans le registre
        l_dr_registre_Cle = p_ds_registre.crms_registre.FindBycle(p_CleSynchro)

        ' With no synchro key, a single panel is added showing "?" and the current time, and the
        ' function returns False. The freshness key is not read in this case, even when it exists.
        If l_dr_registre_Cle Is Nothing Then
            Dim l_Ctl As New CtlPanelColonneInfos

            l_Ctl.lbl_Titre.Visible = False
            l_Ctl.txt_Date1.Visible = False
            l_Ctl.txt_Date2.BoxText = "?"
            l_Ctl.txt_Date3.BoxText = CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(Now)
            Me.flp_Histo.Controls.Add(l_Ctl)

            Return False
        End If

        Dim l_Ctl2 As New CtlPanelColonneInfos
        l_Ctl2.lbl_Titre.Visible = False

        Dim l_DateSynchro As Date
        ' A missing or unparsable registry value becomes CDate(Nothing), that is Date.MinValue.
        ' The code treats that value as "unknown" and shows "?" in its place.
        If Date.TryParse(l_dr_registre_Cle.valeur, l_DateSynchro) = False Then
            ' Date.MinValue doubles as the "not found" marker on the freshness branch below.
            l_DateSynchro = CDate(Nothing)  'Date.MinValue
        End If

        If l_DateSynchro = CDate(Nothing) Then
            l_Ctl2.txt_Date2.BoxText = "?"
        Else
            l_Ctl2.txt_Date2.BoxText = CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(l_DateSynchro)
        End If

        '>22/10/2020 Cas environnement consolidé
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Env_Consolide Then
            ' Only Env_Consolide bases get a synchro message in lbl_Infos_Msg2. The other base
            ' types show just the date.
            claWinCubeSynchro.Set_Message_Date_Synchro(l_Ctl2.txt_Date2, lbl_Infos_Msg2, l_DateSynchro)
        End If

        'Lecture de la data fraicheur
        If p_CleFraicheur = String.Empty Then
            l_Ctl2.txt_Date1.Visible = False
        Else
            'Controle de présence de la date fraicheur dans le registre
            l_dr_registre_Cle = p_ds_registre.crms_registre.FindBycle(p_CleFraicheur)

            'Test si elle existe
            If Not l_dr_registre_Cle Is Nothing Then
                'Test si l'on peut la convertir en date, sinon on affiche ?
                If Date.TryParse(l_dr_registre_Cle.valeur, l_DateSynchro) = False Then
                    l_DateSynchro = CDate(Nothing)  'Date.MinValue
                End If

            Else
                l_DateSynchro = CDate(Nothing)  'Date.MinValue
            End If

            'Si l'on a pas pu convertir en date
            If l_DateSynchro = CDate(Nothing) Then
                l_Ctl2.txt_Date1.BoxText = "?"
            Else
                l_Ctl2.txt_Date1.BoxText = CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(l_DateSynchro)
            End If

            'Change la couleur de la data Fraicheur en fonction de la date
            claWinCubeSynchro.Set_Message_Date_Fraicheur(l_Ctl2.txt_Date1, lbl_Infos_Msg1, l_DateSynchro)

        End If

        ' Date3 always shows the current time, formatted to the minute like the other dates.
        l_Ctl2.txt_Date3.BoxText = CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(Now)
        Me.flp_Histo.Controls.Add(l_Ctl2)

        Return True

    End Function

    '-----------------------------------------------------------------------------
    'Localise et Alimente les dates dernier Synchro / fraicheur pour la source
    '-----------------------------------------------------------------------------
    Private Sub f_Afficher_Dates_Synchro_Source()
        'Défini la base du préfixe pour lire le registre
        '  et donc préfixe pour arriver à la date de dernier synchro 
        Dim PreFixe As String = "env_" & Me._Id_Env_Source_Combo.ToString & "_"

        Me.lbl_Source_DateFraicheur.Text = g_Local.GetText(Asy.IdRes, "_#1262", "Date d'actualisation des données") & " : "
        Me.lbl_Source_DateSynchro.Text = g_Local.GetText(Asy.IdRes, "_#1277", "Date dernière synchronisation") & " : "

        'Lecture du registre pour la source 
        Dim dFraicheur As Date = CDate(g_AppLayer.Registre_Lire_Cle(PreFixe & "DateFraicheur", CalreVo.Kernel.DateTimeTools.DateTimeToISO(CDate(Nothing))))
        Dim dSynchro As Date = CDate(g_AppLayer.Registre_Lire_Cle(PreFixe & "DateSynchro", CalreVo.Kernel.DateTimeTools.DateTimeToISO(CDate(Nothing))))

        'Controle de la Date de Fraicheur
        If dFraicheur = CDate(Nothing) Then
            lbl_Source_DateFraicheur.Text &= "?"
        Else
            lbl_Source_DateFraicheur.Text &= CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(dFraicheur)
        End If

        'Controle de la Date de Synchro 
        If dSynchro = CDate(Nothing) Then
            lbl_Source_DateSynchro.Text &= "?"
        Else
            lbl_Source_DateSynchro.Text &= CalreVo.Kernel.DateTimeTools.DateTimeInMinutesToLocalString(dSynchro)
        End If

    End Sub
#End Region 'Configuration

#Region "Désactivation Multi Environnement pour Synchro Mono Conso"

    ' Configure les visibilités spécifiques Cube et consolidation en respectant options de sécurité
    Private Sub Formulaire_Agencer_Onglet_Mise_A_jour()

        'Combinaison des 3 cas possibles :
        '1) base de conso
        '   Date Synchro, Inter-Env, Libellés
        '   Controles cochés par défaut plus ou moins masqués en fonction de sécurité (Phase 1 Phase 2, enregistrement de résultats)
        '   Deletecube ok

        '2)base Usi et Passerelle de conso = Depuis le scénario réél (box invisibles car automatique
        '   Date fraicheur, et Synchro  
        '   Checkbox Forcer Recalcul des groupes et recalcul des formules invisibles
        '           Fraicheur insuffisante
        '3)Même règle que pour la Passerelle de Conso Groupes et libellés mais sans Inter-Env
        '   Date Synchro, Libellés
        '   Controles cochés par défaut plus ou moins masqués en fonction de sécurité (Phase 1 Phase 2, enregistrement de résultats) 
        '   Deletecube depuis Usi OK


        'Onglet 'Mise à jour', en fonction de la conso de groupe du cube choisi

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then
            '1) passerelle de consolidation

            'Sécurité sur la phase 1
            ' - L'utilisateur ne peut pas lancer la phase 1
            ' - L'utilisateur peut lancer de nouveau la phase 2
            chk_Consolidation_Phase_1.Visible = True
            chk_Consolidation_Phase_2.Visible = True
            ' et : forcer Mémorisation (ou compléter) non visibles
            chk_Forcer_Memorisation_n_r.Visible = False
            ' Unchecked as well as hidden, because a hidden CheckBox keeps its Checked value and
            ' would still be read.
            chk_Forcer_Memorisation_n_r.Checked = False

            'On affiche le titre Conso
            Me.grp_Consolidation_Codification.Visible = True

            'Appliquer la sécurité
            If _oBag.UserInfo.Privilege.Get(ePrivilege.SuperAdmin) Then
                chk_Consolidation_Phase_1.Enabled = True
                chk_Consolidation_Phase_1.Checked = True
                chk_Consolidation_Phase_2.Enabled = True
                chk_Consolidation_Phase_2.Checked = True
                Me.btn_DeleteCube.Enabled = True
            Else
                ' Non-SuperAdmins see both phases but cannot change them: phase 1 is off and phase
                ' 2 is on, so only phase 2 runs. Deleting a cube is disabled for them too.
                chk_Consolidation_Phase_1.Enabled = False
                chk_Consolidation_Phase_1.Checked = False
                chk_Consolidation_Phase_2.Enabled = False
                chk_Consolidation_Phase_2.Checked = True
                Me.btn_DeleteCube.Enabled = False
            End If

        Else
            '2/3) base sans source passerelle de consolidation :  masquage du titre de groupe de consolidation

            'Non visible
            chk_Consolidation_Phase_1.Visible = False
            chk_Consolidation_Phase_2.Visible = False
            '2) Uniquement visible pour les Admin qq soit le type
            If g_WinUser.Option_CubesAdministrer Then
                '2) base Usi : Visible pour les admin car correspond au recalcul du Tableau des formules (le tableau des formules peut donc être refait également après la copie des sources à la Synchro
                chk_Forcer_Memorisation_n_r.Visible = True
                ' Takes the spot of the hidden phase 1 checkbox so no gap is left.
                chk_Forcer_Memorisation_n_r.Location = Me.chk_Consolidation_Phase_1.Location
            Else
                chk_Forcer_Memorisation_n_r.Visible = False
                ' Same as the passerelle case: hidden and unchecked so no earlier state is carried
                ' into the update.
                chk_Forcer_Memorisation_n_r.Checked = False
            End If

            'Idem passerelle de consolidation, cas générique pour l'heure 
            Me.btn_DeleteCube.Enabled = True

            'Onglet qui sert à la mise à Jour sauf stockage donnée source
            Me.grp_Consolidation_Codification.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' Réalise le paramétrage de l'onglet source en fonction du type de base
    ''' </summary>
    Private Sub Formulaire_Agencer_Onglet_Source_Donnees()

        'Si c'est une passerelle de consolidation
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Passerelle_Consolidation Then
            '1)Cas conso
            'var libellés et titre
            Me.lbl_Titre_Source.Text = g_Local.GetText(Asy.IdRes, "_#1454", "Vous êtes sur une passerelle de construction de la consolidation") & " : " &
                                       g_Local.GetText(Asy.IdRes, "_#1455", "veuillez renseigner les différentes sources de données.")
            'Libellés 
            Me.txt_Id_Env_Source_Distant.LabelText = g_Local.GetText(Asy.IdRes, "_#1456", "N° d'environnement")
            Me.lbl_Titre_consolidation.Visible = False 'texte d'entête Consolidation

        Else
            '2) Cas Usi
            'var libellés 
            Me.lbl_Titre_Source.Text = g_Local.GetText(Asy.IdRes, "_#1457", "Veuillez indiquer sur quelle passerelle de consolidation vous souhaitez récupérer les données.")
            Me.cbo_Env_Source.Visible = False
            '''Permet d'avoir notre ligne souhaitée
            Me.Line_Configuration.Width = Line_Configuration.Right - Me.cbo_Env_Source.Left
            Me.Line_Configuration.Left = Me.cbo_Env_Source.Left
            'remise des bonnes visibilités et libellés
            Me.lbl_Titre_consolidation.Text = g_Local.GetText(Asy.IdRes, "_#1458", "Identification de la passerelle de consolidation") ' texte d'entête Consolidation
            Me.lbl_Titre_consolidation.Left = Me.cbo_Env_Source.Left
            Me.lbl_Titre_consolidation.Top = Me.cbo_Env_Source.Top + 4
            Me.lbl_Titre_consolidation.Visible = True

            Me.txt_Id_Env_Source_Distant.Visible = False ' Id_env_source

            'Confère au nom de l'environnement un label (met dans le labels de la textbox ) : son environnement veut dire au fait quel modèle ?
            With Me.txt_lib_Env_Source_Distant
                ' The environment textbox copies the geometry of txt_Databasename so its label and
                ' box line up with the fields below.
                .Left = Me.txt_Databasename.Left
                .Width = Me.txt_Databasename.Width
                .BoxLeft = txt_Databasename.BoxLeft
                .BoxWidth = txt_Databasename.BoxWidth
                .LabelUnderLine = True
                .LabelText = g_Local.GetText(Asy.IdRes, "_#1459", "Environnement consolidé")
            End With
        End If

        ' Libellés fixes
        Me.txt_Datasourcename.LabelText = g_Local.GetText(Asy.IdRes, "_#0870", "Machine [\Instance]")
        Me.txt_Databasename.LabelText = g_Local.GetText(Asy.IdRes, "_#0871", "Nom de la base")

    End Sub

#End Region

End Class
