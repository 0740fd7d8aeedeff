' Builds and configures the server administration form: the constructor sets button images, empty
' datasets and default filter values, and Formulaire_Configurer must then be called with a bag and
' a local-server flag before the form can be used. Formulaire_Configurer prepares all six grids
' and creates the server connection object. It stops with False when the server database version
' differs from the expected one, and it shows or disables the destructive and export operations
' depending on local versus remote access. The session and history lists load only on the first
' visit to their tab, and closing the form detaches the event handlers of all six lists.
#Region "Option" 'Constantes
Option Strict On
Option Explicit On
Option Infer Off
#End Region

#Region "Imports"
Imports CalreVo.Kernel
Imports CalreVo.UI
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.LogicLayer
Imports ReflexClient.AppLayer
#End Region

Partial Public Class frmAdminServeur
    Inherits System.Windows.Forms.Form

#Region "Contrôles"
#End Region

#Region "Attributs"
    Private _NomBase_Client As String = ""
    Private _Host_ServeurLocal As String = ""
    Private _NomBase_ServeurLocal As String = ""
    Private _flag_Base_droppee As Boolean = False   'Cette variable passe à True si BaseERP a été effacée
    Private _flag_Option_Consolidation As Boolean = False
    Private _flag_Session_Admin_Serveur_Creee As Boolean = False    'Cette variable passe à True si le serveur a été créé pendant la durée de cette session Reflex
    ''' <summary>
    ''' Backing table for the measure-unit combo; its two columns are added in
    ''' Formulaire_Charger_Combo_Unites, so that method can run only once per instance or adding the
    ''' columns would fail on duplicate names.
    ''' </summary>
    Private dt_Opport_Unite As New DataTable
    Private _oVSCtlManager As New VSCtlManager
    Private _Flag_ServeurLocal As Boolean = False
    Private _Flag_Base_ERP_declaree As Boolean = False
    Private _FormulaireCharge As Boolean = False
    Private _FormulaireResize As Boolean = False
    Private _ctToutesMachines As String = "< Toutes les machines >"
    Private _ctIndexColonneTypeBase As Integer = 6
#End Region

#Region "Propriétés"
    Public Property NomBase_Client() As String
        Get
            Return _NomBase_Client
        End Get
        Set(ByVal Value As String)
            _NomBase_Client = Value
        End Set
    End Property
    Public Property Host_ServeurLocal() As String
        Get
            Return _Host_ServeurLocal
        End Get
        Set(ByVal Value As String)
            _Host_ServeurLocal = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by Formulaire_Configurer when the local-server flag is set, so it must be assigned
    ''' before that call.
    ''' </summary>
    Public Property NomBase_ServeurLocal() As String
        Get
            Return _NomBase_ServeurLocal
        End Get
        Set(ByVal Value As String)
            _NomBase_ServeurLocal = Value
        End Set
    End Property
    Public Property Flag_Base_droppee() As Boolean
        Get
            Return _flag_Base_droppee
        End Get
        Set(ByVal Value As Boolean)
            _flag_Base_droppee = Value
        End Set
    End Property
    ''' <summary>
    ''' Formulaire_Configurer replaces this value with a new claAppBaseServeur on both of its paths,
    ''' so a value set earlier does not survive configuration.
    ''' </summary>
    Public Property App_Serveur() As claAppBaseServeur
        Get
            Return _App_Serveur
        End Get
        Set(ByVal Value As claAppBaseServeur)
            _App_Serveur = Value
        End Set
    End Property
#End Region

#Region "Initialisation"
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        Formulaire_Initialiser()
    End Sub
    ''' <summary>
    ''' Runs from the constructor, before any bag or server connection exists, so it only touches
    ''' controls, local datasets and default filter values.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        pop_ts_NouveauBase.Image = ListImage_boutons.Images(0)
        pop_ts_ModifierBase.Image = ListImage_boutons.Images(1)
        pop_ts_ModifierSession.Image = ListImage_boutons.Images(1)
        pop_ts_ZoomBase.Image = ListImage_boutons.Images(2)
        pop_ts_ZoomSession.Image = ListImage_boutons.Images(2)
        ds_ListeBase = New dsBase0
        ' Session and history datasets stay Nothing on purpose; Ongr_AdminServeur_Click treats
        ' Nothing as "not loaded yet" and creates and fills them on the first visit to their tab.
        ds_ListeSession = Nothing
        ds_ListeModifHisto = Nothing
        ds_ListeTable = New DataSet
        ds_ListeFichier = New DataSet
        ds_ListeTraitement = New dsTraitement0
        _oSoundex = New claSoundex
        Formulaire_Charger_Combo_Unites()
        'Filtres Base
        txt_FiltreBaseMachine.BoxText = ""
        chk_FiltreBaseInactive.Checked = False
        'filtre Session
        txt_FiltreSessionId.BoxText = ""
        txt_FiltreSessionBase.BoxText = ""
        dat_FiltreSessionDebut.SetNullDate()
        dat_FiltreSessionFin.SetNullDate()
        chk_FiltreSessionErreur.Checked = False
        chk_FiltreSessionDoc.Checked = True
        chk_FiltreSessionLimite.Checked = True
        ' Default read limit of 1000 rows; Formulaire_afficher_statut compares the loaded row
        ' count with this value to flag a truncated read.
        txt_FiltreSessionLimite.SetValue(1000)
        'Filtres Modif_Histo
        txt_FiltreModifHistoBase.BoxText = ""
        txt_FiltreModifHistoSession.BoxText = ""
        txt_FiltreModifHistoCleTable.BoxText = ""
        'Filtres Table
        chk_FiltreTableData.Checked = True
        chk_FiltreTableParam.Checked = True
        Chk_FiltreTableCube.Checked = False
        chk_FiltreTableTech.Checked = True
        chk_FiltreTableSys.Checked = False
        btn_SupprLock.Enabled = False
        btn_PurgeHisto.Enabled = False

        btn_InitBaseServeur.Enabled = False
        btn_DropBase.Enabled = False

    End Sub
    ''' <summary>
    ''' Returns False and stops further setup when the server object fails to initialize or its
    ''' version differs from the expected one; True means every grid, combo and operation label has
    ''' been prepared.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_Flag_ServeurLocal As Boolean) As Boolean
        _oBag = p_oBag
        _Flag_ServeurLocal = p_Flag_ServeurLocal
        ' Labels are localized before the grids are prepared.
        Formulaire_Localiser()
        'Prépare le Dataview et la grille
        Base_Init_Grille()
        Session_Init_Grille()
        ModifHisto_Init_Grille()
        Table_Init_Grille()
        Fichier_Init_Grille()
        Traitement_Init_Grille()
        _Win_Print = New claWin2Print(PrintDocument1)

        _App_Modif = New claAppModif
        _App_Geo = New claAppGeo(1)

        ' Must come after _App_Geo is created, because the country combo reads its country
        ' dataset.
        Formulaire_Charger_Combo_Pays()

        'Filtre Modif_Histo
        Init_Combobox_FiltreModifHistoTable()
        Init_Combobox_FiltreModifHistoColonne()

        'Instancie les classes de connexion aux serveurs
        If p_Flag_ServeurLocal Then
            _App_Serveur = New claAppBaseServeur(_oBag)
            If Not _App_Serveur.Initialize_ServeurLocal(_NomBase_ServeurLocal) Then Return False
        Else
            _App_Serveur = New claAppBaseServeur(_oBag)
            If Not _App_Serveur.Initialize_Depuis_ClientDistant(False) Then Return False
        End If
        'On teste la version de BaseCommune
        'Si la base n'est pas à jour on refuse de démarrer
        If StringTools.Comparer_Versions(_App_Serveur.Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
            'Cas où la base est plus à jour que la version de Reflex
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0239", "La version de la base de données SERVEUR n'est pas en accord avec votre version de ReflexClient.%/La base SERVEUR doit être mise à jour."), vbCritical, "")
            Return False
        ElseIf StringTools.Comparer_Versions(_App_Serveur.Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = -1 Then
            'Cas où la base est moins à jour que la version de Reflex
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0243", "La version de la base de données SERVEUR n'est pas en accord avec votre version de ReflexClient."), vbCritical, "")
            Return False
        End If
        ' Created only after the version check, so the lock object always receives an initialized
        ' server object that matches the expected version.
        _App_Lock = New claAppLockServeur(_oBag, _App_Serveur)
        Serveur_Saisie_Charger()

        'Base commune de données Client CRM
        lbl_InitBaseServeur.Text = g_Local.GetText(Asy.IdRes, "_#0034", "Effacement de toutes les données du serveur, puis reconstruction de celui-ci à partir du poste client : %1", g_AppLayer.Nom_BaseClient)
        '30/04/2019
        '20190201 -> lignes suivantes
        If _Flag_ServeurLocal Then
            chk_InitBaseServeur.Visible = False
            lbl_InitBaseServeur.Text = g_Local.GetText(Asy.IdRes, "_#0146", "Cette opération ne peut être effectuée qu'à partir d'un poste client")
            pic_InitBaseServeur.Visible = False
        ElseIf g_AppLayer.Registry_Id_Env_Unique > 0 Then
            chk_InitBaseServeur.Visible = False
            lbl_InitBaseServeur.Text = g_Local.GetText(Asy.IdRes, "_#0158", "Cette opération ne peut être effectuée si un environnement unique est attribué à la base cliente")
            pic_InitBaseServeur.Visible = False
        Else
            chk_InitBaseServeur.Visible = True
            lbl_InitBaseServeur.Text = g_Local.GetText(Asy.IdRes, "_#0149", "Effacement de toutes les données du serveur, puis Reconstruction de celui-ci à partir du poste client")
            pic_InitBaseServeur.Visible = True
        End If
        'Base commune de données Client CRM
        If _Flag_ServeurLocal Then
            chk_DropBase.Visible = True
            lbl_DropBase.Text = g_Local.GetText(Asy.IdRes, "_#0150", "Suppression du serveur et de toutes ses données")
            pic_DropBase.Visible = True
        Else
            chk_DropBase.Visible = False
            lbl_DropBase.Text = g_Local.GetText(Asy.IdRes, "_#0151", "Cette opération ne peut être effectuée que sur un serveur local.")
            pic_DropBase.Visible = False
        End If

        ' The title uses the database name reported by the initialized server object, not the
        ' property set by the caller.
        Me.Text = g_Local.GetText(Asy.IdRes, "_#0035", "Administration du serveur %1", _App_Serveur.Srv_DataBaseName)

        ' recup 20160217
        If _Flag_ServeurLocal Then
            btn_Export_XML.Enabled = True
            lbl_Export_XML.Text = g_Local.GetText(Asy.IdRes, "_#0182", "Export de toutes les données au format XML.")
        Else
            btn_Export_XML.Enabled = False
            lbl_Export_XML.Text = g_Local.GetText(Asy.IdRes, "_#0151", "Cette opération ne peut être effectuée que sur un serveur local.")
        End If

        Return True
    End Function
#End Region

#Region "Terminaison"
    ''' <summary>
    ''' Detaches the event handlers of all six lists when the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '** Ferme les connexions aux bases de données
        Base_Deconnecter_Evenements()
        Session_Deconnecter_Evenements()
        ModifHisto_Deconnecter_Evenements()
        Fichier_Deconnecter_Evenements()
        Table_Deconnecter_Evenements()
        Traitement_Deconnecter_Evenements()
    End Sub
#End Region

#Region "Localisation"
    Private Sub Formulaire_Localiser()
        txt_cleAPI_Geolocalisation.LabelText = g_Local.GetText(Asy.IdRes, "_#0159", "Clé API Google Maps 1 : Géolocalisation")
        txt_cleAPI_Geocodage.LabelText = g_Local.GetText(Asy.IdRes, "_#0160", "Clé API Google Maps 2 : Géocodage")
    End Sub
#End Region

#Region "Chargement des Combos"
    'Charge les unites opportunités dans le combo 
    Private Sub Formulaire_Charger_Combo_Unites()
        ' The Id column is Int32 while Enum.Format with "d" yields the numeric value as a string;
        ' assigning it to the typed column converts it back to an integer.
        Dim Drw_item As System.Data.DataRow

        dt_Opport_Unite.Columns.Add("Id", Type.GetType("System.Int32"))
        dt_Opport_Unite.Columns.Add("Libelle", Type.GetType("System.String"))

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.ePoidsEnKilogramme, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0252", "Poids (en Kg)")
        dt_Opport_Unite.Rows.Add(Drw_item)

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.ePoidsEnTonne, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0253", "Poids (en Tonnes)")
        dt_Opport_Unite.Rows.Add(Drw_item)

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.eSurface, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0254", "Surface")
        dt_Opport_Unite.Rows.Add(Drw_item)

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.eDureeEnHeure, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0166", "Heures")
        dt_Opport_Unite.Rows.Add(Drw_item)

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.eDureeEnJour, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0255", "Jours")
        dt_Opport_Unite.Rows.Add(Drw_item)

        Drw_item = dt_Opport_Unite.NewRow()
        Drw_item("Id") = [Enum].Format(GetType(eCubeStyleMesure), eCubeStyleMesure.eQuantite, "d")
        Drw_item("Libelle") = g_Local.GetText(Asy.IdRes, "_#0180", "Quantité (pas d'unité)")
        dt_Opport_Unite.Rows.Add(Drw_item)

        ' DataSource is assigned before ValueMember and DisplayMember, so the combo binds to the
        ' Id and Libelle columns built above.
        Me.cbo_pref_opport_indic_unite.DataSource = dt_Opport_Unite
        Me.cbo_pref_opport_indic_unite.ValueMember = "Id"
        Me.cbo_pref_opport_indic_unite.DisplayMember = "Libelle"
    End Sub
    Private Sub Formulaire_Charger_Combo_Pays()
        dt_ListePays = _App_Geo.ds_Pays.crmp_pays
        ' The filter hides the country row whose code is '0'; it is set on the table's shared
        ' DefaultView, so it remains in place for any other user of that view.
        dt_ListePays.DefaultView.RowFilter = dt_ListePays.cod_paysColumn.ColumnName & " <> '0'"
        With cbo_Pays_defaut
            ' ToTable copies the filtered rows, so the combo holds a snapshot; later changes to
            ' the country table or its filter do not reach the combo.
            .DataSource = dt_ListePays.DefaultView.ToTable
            .DisplayMember = "lib_pays"
            .ValueMember = "cod_pays"
        End With
    End Sub

#End Region

#Region "VSMessageBox"
    ''' <summary>
    ''' The popup form is created on first use and reused afterwards; each call resets its position,
    ''' title and text, then shows it modally.
    ''' </summary>
    Private Sub Formulaire_Ouvrir_Popup(ByVal p_location As Drawing.Point, ByVal p_titre As String, ByVal p_texte As String)
        If _frmPopUp Is Nothing Then _frmPopUp = New frmPopUp
        _frmPopUp.Location = p_location
        _frmPopUp.Titre = p_titre
        _frmPopUp.Texte = p_texte
        _frmPopUp.ShowDialog()
    End Sub
#End Region

#Region "Onglet Sélectionné"
    Private Sub Ongr_AdminServeur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ongr_AdminServeur.Click
        ' Ignores tab clicks until the form is marked as loaded, so no lazy load runs while the
        ' form is still being set up.
        If _FormulaireCharge = False Then Return

        If Ongr_AdminServeur.SelectedTab Is ong_Sessions Then
            ' Loads only once; returning to the tab later keeps the existing rows instead of
            ' reading them again.
            If ds_ListeSession Is Nothing Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' Layout is suspended while the list fills and resumed afterwards, with a wait
                ' cursor shown during the read.
                Me.SuspendLayout()
                ds_ListeSession = New dsSession1
                Session_Charger_liste()
                Me.ResumeLayout()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        ElseIf Ongr_AdminServeur.SelectedTab Is ong_Histo Then
            If ds_ListeModifHisto Is Nothing Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Me.SuspendLayout()
                ds_ListeModifHisto = New dsModifHisto2
                ModifHisto_Charger_liste()
                Me.ResumeLayout()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
        ' The status text and grid refreshes run on every accepted tab click, whether or not data
        ' was loaded.
        Formulaire_afficher_statut()

        gri_ListeBases.Refresh()
        gri_ListeSession.Refresh()
        gri_ListeModifHisto.Refresh()
        gri_ListeTables.Refresh()
        gri_ListeFichiers.Refresh()
        gri_ListeTraitement.Refresh()
    End Sub
    ''' <summary>
    ''' Shows the row count of the selected tab; tabs with no case here get an empty status.
    ''' </summary>
    Private Sub Formulaire_afficher_statut()
        If Ongr_AdminServeur.SelectedTab Is ong_Bases Then
            bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", CStr(dv_ListeBase.Count))
        ElseIf Ongr_AdminServeur.SelectedTab Is ong_Sessions Then
            bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", CStr(dv_ListeSession.Count))
            ' The truncation mark uses the raw dataset row count, not the filtered view: with the
            ' limit checked at 1000, exactly 1000 rows read adds "Lecture limitée", while 999 rows
            ' adds nothing.
            If chk_FiltreSessionLimite.Checked AndAlso txt_FiltreSessionLimite.GetIntegerValue > 0 AndAlso ds_ListeSession.crmx_session.Rows.Count = txt_FiltreSessionLimite.GetIntegerValue Then
                bar_Statut.Text &= "  (" & g_Local.GetText(Asy.IdRes, "_#0263", "Lecture limitée") & ")"
            End If
        ElseIf Ongr_AdminServeur.SelectedTab Is ong_Histo Then
            ' History counts the dataset rows directly, and its truncation mark depends only on a
            ' positive _ModifHisto_Limit, not on the number of rows read.
            bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", CStr(ds_ListeModifHisto.crmx_modif_histo_e.Count))
            If _ModifHisto_Limit > 0 Then bar_Statut.Text &= "  (" & g_Local.GetText(Asy.IdRes, "_#0263", "Lecture limitée") & ")"
        ElseIf Ongr_AdminServeur.SelectedTab Is ong_Traitement Then
            bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", CStr(dv_ListeTraitement.Count))
        Else
            bar_Statut.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The separator line, proxy list and timeout fields are shown only when geolocation is
    ''' checked, and hidden otherwise.
    ''' </summary>
    Private Sub Formulaire_Agencer_Geolocalisation()
        If chk_OptionGeolocalisation.Checked Then
            VsLine_Pref6.Visible = True
            txt_pref_HttpProxyList.Visible = True
            txt_pref_HttpTimeOut.Visible = True
        Else
            VsLine_Pref6.Visible = False
            txt_pref_HttpProxyList.Visible = False
            txt_pref_HttpTimeOut.Visible = False
        End If
    End Sub
#End Region

End Class
