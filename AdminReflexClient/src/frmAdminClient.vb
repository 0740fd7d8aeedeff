' Administers one client database through a tabbed form covering general settings, size
' statistics, table and file lists, pending modifications, ERP references and maintenance. A
' caller constructs the form and must then call Formulaire_Configurer, which stores the settings
' bag and the database layer, builds the grid styles, creates the helper objects, picks the tabs
' that apply to this base, and loads every list through Client_Saisie_Charger. The
' _FormulaireCharge flag is false while controls are filled, so that filter and combobox events
' raised by those assignments do not reload lists part-way through. The maintenance tab runs lock
' removal, verification, repair and compaction; verification and repair report progress through a
' separate window driven by an event. Closing the form detaches the cell-format handlers attached
' to the grids' columns.
Imports CalreVo
Imports System.ComponentModel
Imports ReflexClient
Imports ReflexCube
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class frmAdminClient
  ''' <summary>
  ''' Set only by Formulaire_Configurer; this form passes it on to the lock, environment and
  ''' synchronisation helpers and never reads it directly.
  ''' </summary>
  Private _oBag As claBag
  ''' <summary>
  ''' Every registry value shown on the General tab, the size, file and table statistics, saving and
  ''' compaction go through this layer; it is Nothing until Formulaire_Configurer runs, so no
  ''' loading method may be called before that.
  ''' </summary>
  Private _oBaseCliente As ClaAppLayer
  ''' <summary>
  ''' Starts False and is read and written only through Flag_Base_droppee within this form.
  ''' </summary>
  Private _flag_Base_droppee As Boolean = False
  ''' <summary>
  ''' Replaced by a new instance on every Modif_Charger_liste, so the grid is rebound each time; the
  ''' row count of its crms_modif_e table feeds the status bar.
  ''' </summary>
  Private ds_ListeModif As dsModif2
  ''' <summary>
  ''' Created once in Formulaire_Initialiser and handed back to Fill_Liste_Table on every reload;
  ''' only its first table is shown.
  ''' </summary>
  Private ds_ListeTable As DataSet
  ''' <summary>
  ''' Created once and refilled by Fill_Liste_Fichier; only its first table is bound, and the same
  ''' table supplies the data and log totals.
  ''' </summary>
  Private ds_ListeFichier As DataSet
  ''' <summary>
  ''' Rebuilt by ReferenceERP_Charger_liste, which runs only when an ERP base is connected; its row
  ''' count is shown on the ERP tab.
  ''' </summary>
  Private ds_ListeReferenceERP As dsReferenceERP1
  ''' <summary>
  ''' Its row count decides whether an "undefined environment" entry heads the combobox and whether
  ''' the combobox can be edited.
  ''' </summary>
  Private ds_ListeEnv As dsEnv0

  Private dv_ListeModif As DataView
  ''' <summary>
  ''' Carries the category filter and the name sort for the Tables grid; a new view is created on
  ''' every Table_Charger_liste.
  ''' </summary>
  Private dv_ListeTable As DataView
  ''' <summary>
  ''' Sorted by name and bound to the Files grid; a new view is created on every
  ''' Fichier_Charger_liste.
  ''' </summary>
  Private dv_ListeFichier As DataView

  ''' <summary>
  ''' Backing table of the table filter combobox; its "id" value goes to Fill_Liste_Modif and
  ''' decides which columns the column filter offers.
  ''' </summary>
  Private dt_FiltreModifTable As DataTable
  ''' <summary>
  ''' Backing table of the column filter combobox; its first column supplies the value and its
  ''' second the displayed text.
  ''' </summary>
  Private dt_FiltreModifColonne As DataTable

  ''' <summary>
  ''' Exists only while a verification or repair runs and is set back to Nothing afterwards, which
  ''' f_Rafraichir_Fenetre_Progression checks before touching the progress window.
  ''' </summary>
  Private WithEvents _AppSynchro As claAppSynchroCRM
  ''' <summary>
  ''' Created in Formulaire_Configurer before the filter comboboxes are filled, because it supplies
  ''' the modification list, both filter lists and the ERP references.
  ''' </summary>
  Private _App_Modif As claAppModif
  ''' <summary>
  ''' Created before Client_Saisie_Charger, which reads the local lock through
  ''' Formulaire_Agencer_Maintenance_Lock.
  ''' </summary>
  Private _App_Lock As claAppLockLocal
  ''' <summary>
  ''' Created again each time the environment combobox is reloaded.
  ''' </summary>
  Private _App_Env As claAppEnv

  ''' <summary>
  ''' Progress window shown during a verification or repair; it is closed and disposed as soon as
  ''' the run returns.
  ''' </summary>
  Private _frmSynchro As frmSynchro
  ''' <summary>
  ''' Prints the data boxes of the Stats tab page when that tab is printed.
  ''' </summary>
  Private _oVSCtlManager As VSCtlManager = New VSCtlManager
  Private _oSoundex As claSoundex
  ''' <summary>
  ''' Wraps PrintDocument1 to provide the preview, new-page, title and footer steps used by the
  ''' print handlers.
  ''' </summary>
  Private _Win_Print As claWin2Print
  ''' <summary>
  ''' Gates every filter and tab event handler: False while Client_Saisie_Charger fills the controls
  ''' and while a table-filter change is handled, True once a load has finished.
  ''' </summary>
  Private _FormulaireCharge As Boolean = False
  ''' <summary>
  ''' Re-entrancy guard for the shared resize handler, because resizing tab pages there raises their
  ''' Resize events again.
  ''' </summary>
  Private _FormulaireResize As Boolean = False

  ''' <summary>
  ''' Only designer controls and empty defaults are set up here; anything needing the database waits
  ''' for Formulaire_Configurer.
  ''' </summary>
  Public Sub New()
    Me.InitializeComponent()
    Me.Formulaire_Initialiser()
  End Sub
  Public Property Flag_Base_droppee() As Boolean
    Get
      Return _flag_Base_droppee
    End Get
    Set(ByVal Value As Boolean)
      _flag_Base_droppee = Value
    End Set
  End Property

#Region "Initialisation du formulaire"
  ''' <summary>
  ''' Creates empty datasets so that the status bar and the fill calls have objects before the first
  ''' load, and sets the table-category filter to every category except system tables;
  ''' _FormulaireCharge is still False, so these check changes do not filter anything yet.
  ''' </summary>
  Private Sub Formulaire_Initialiser()
    'Modification
    ds_ListeModif = New dsModif2
    ds_ListeTable = New DataSet
    ds_ListeFichier = New DataSet
    ds_ListeReferenceERP = New dsReferenceERP1

    ' Filtres
    Me.txt_FiltreModifCleTable.BoxText = ""

    Me.chk_FiltreTableData.Checked = True
    Me.chk_FiltreTableParam.Checked = True
    Me.Chk_FiltreTableCube.Checked = True
    Me.chk_FiltreTableTech.Checked = True
    Me.chk_FiltreTableSys.Checked = False

  End Sub

  ''' <summary>
  ''' Detaches the CellFormat handlers of all four grids; each detach method catches its own
  ''' exceptions, so a failure in one does not stop the others.
  ''' </summary>
  Private Sub frm_FormClosing(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Me.Table_Deconnecter_Evenements()
    Me.Fichier_Deconnecter_Evenements()
    Me.Modif_Deconnecter_Evenements()
    Me.ReferenceERP_Deconnecter_Evenements()
  End Sub

  ''' <summary>
  ''' Must run once after construction and before use. The order matters: grid styles exist before
  ''' any list is bound, _App_Modif exists before the filter comboboxes are filled, and _App_Lock
  ''' exists before Client_Saisie_Charger reads the lock. Exceptions propagate; otherwise the result
  ''' is always True.
  ''' </summary>
  Public Function Formulaire_Configurer(ByVal p_oBag As claBag, ByVal p_oBaseCliente As ClaAppLayer) As Boolean

    Me._oBag = p_oBag
    Me._oBaseCliente = p_oBaseCliente
    Me.Modif_Init_Grille()
    Me.Table_Init_Grille()
    Me.Fichier_Init_Grille()
    Me.ReferenceERP_Init_Grille()
    Me._App_Modif = New claAppModif(p_oBaseCliente)
    Me._Win_Print = New claWin2Print(Me.PrintDocument1)

    ' Tabs are cleared and re-added so the visible set fits this base, in the order General, Stats
    ' and Tables (only when statistics are available), Modifications, ERP reference (only when an
    ' ERP base is connected), Maintenance.
    With Me.Ongr_AdminClient
      .SuspendLayout()
      .TabPages.Clear()
      .TabPages.Add(Me.ong_General)
      If Me._oBaseCliente.Stats_Dispo Then
        .TabPages.Add(Me.ong_Stats)
        .TabPages.Add(Me.ong_Tables)
      End If
      .TabPages.Add(Me.ong_Modif)
      ' With an ERP base connected, the owner-only, ERP sync, unique environment and consolidation
      ' controls are hidden; Client_Saisie_Charger later sets the consolidation panel's visibility
      ' again from the base's consolidation type.
      If Me._oBaseCliente.Base_ERP_Connectee Then
        .TabPages.Add(Me.ong_ReferenceERP)
        Me.chk_OwnerOnly.Visible = False
        Me.chk_SyncERP.Visible = False
        Me.cbo_Env_Unique.Visible = False
        Me.chk_Client_OptionConsolidation.Visible = False
        Me.pan_Client_OptionConsolidation.Visible = False
      Else
        Me.chk_OwnerOnly.Visible = True
        Me.chk_SyncERP.Visible = True
        Me.cbo_Env_Unique.Visible = True
        Me.chk_Client_OptionConsolidation.Visible = True
        Me.pan_Client_OptionConsolidation.Visible = True
      End If

      .TabPages.Add(Me.ong_Maintenance)
      .SelectedTab = Me.ong_General
      .ResumeLayout()
    End With

    ' The environment combobox has to be filled before Client_Saisie_Charger selects the saved
    ' environment key in it, and the column filter reads the table filter's selected value, so the
    ' table filter is filled first.
    Me.Client_Charger_Combobox_Environnement()
    Me.Modif_Charger_Combobox_FiltreModifTable()
    Me.Modif_Charger_Combobox_FiltreModifColonne()
    Me.Modif_Configurer_Filtres()

    Me._App_Lock = New claAppLockLocal(Me._oBag, Me._oBaseCliente)
    Me.Client_Saisie_Charger()

    ' With an ERP base connected, the verification and repair controls on the maintenance tab are
    ' hidden, and the verification button's caption is still replaced.
    If Me._oBaseCliente.Base_ERP_Connectee Then
      Me.lbl_VerificationBaseClient.Visible = False
      Me.btn_VerificationBaseCliente.Visible = False
      Me.chk_VerificationBaseCliente.Visible = False
      Me.btn_ReparationBaseCliente.Visible = False
      Me.lbl_ReparationBaseCliente.Visible = False
      Me.btn_VerificationBaseCliente.Text = g_Local.GetText(Asy.IdRes, "_#0153", "Reconstruction de la base ERP", {})
    End If

    ' The base name is passed as the argument that fills %1 in the title text.
    Me.Text = g_Local.GetText(Asy.IdRes, "_#0002", "Administration de la base cliente %1", {Me._oBaseCliente.Nom_BaseClient})

    Return True
  End Function

  ''' <summary>
  ''' Refreshes the status bar for the newly selected tab and repaints the grids; clicks are ignored
  ''' until loading has finished.
  ''' </summary>
  Private Sub Ongr_AdminClient_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles Ongr_AdminClient.Click
    If _FormulaireCharge Then
      Formulaire_afficher_statut()
      gri_ListeModif.Refresh()
      gri_ListeTables.Refresh()
      gri_ListeFichiers.Refresh()
      gri_ListeReferenceERP.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Worked cases on the Modifications tab: 99 rows gives only the count, while 100 or more rows
  ''' also appends the note that reading is limited. The ERP tab shows its own row count, and every
  ''' other tab clears the bar.
  ''' </summary>
  Private Sub Formulaire_afficher_statut()
    If Ongr_AdminClient.SelectedTab Is ong_Modif Then
      Me.bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", {CStr(ds_ListeModif.crms_modif_e.Rows.Count)})
      If ds_ListeModif.crms_modif_e.Rows.Count >= 100 Then
        Me.bar_Statut.Text &= "  (" & g_Local.GetText(Asy.IdRes, "_#0004", "Lecture limitée à %1 enregistrements !", {CStr(ds_ListeModif.crms_modif_e.Rows.Count)}) + ")"
      End If
    ElseIf Ongr_AdminClient.SelectedTab Is ong_ReferenceERP Then
      Me.bar_Statut.Text = g_Local.GetText(Asy.IdRes, "_#0003", "%1 enregistrements", {CStr(ds_ListeReferenceERP.crms_reference_erp.Rows.Count)})
    Else
      Me.bar_Statut.Text = ""
    End If
  End Sub

  ''' <summary>
  ''' Called at load time and after a lock removal. With no local CRM access lock, a green label is
  ''' shown and the comment is left empty; with a lock, a red label is shown and the comment holds a
  ''' fixed message plus the lock details on a new line.
  ''' </summary>
  Private Sub Formulaire_Agencer_Maintenance_Lock()
    Me.lbl_Com_Lock_CRM.Text = ""
    If Not Me._App_Lock.Read_Lock_Acces_CRM_Local() Then
      Me.lbl_Lock_CRM.Text = g_Local.GetText(Asy.IdRes, "_#0184", "Pas de verrou d'accès à la CRM", {})
      Me.lbl_Lock_CRM.BackColor = Color.PaleGreen
      Me.lbl_Lock_CRM.ForeColor = Color.Black
      Return
    End If

    Me.lbl_Lock_CRM.Text = g_Local.GetText(Asy.IdRes, "_#0185", "Verrou d'accès CRM posé", {})
    Me.lbl_Lock_CRM.BackColor = Color.Red
    Me.lbl_Lock_CRM.ForeColor = Color.White
    Me.lbl_Com_Lock_CRM.Text = g_Local.GetText(Asy.IdRes, "_#0186", "Un utilisateur CRM a démarré ReflexClient.", {})
    Me.lbl_Com_Lock_CRM.Text &= vbCrLf & Me._App_Lock.Get_Info_Lock_Acces_CRM_Local

  End Sub
#End Region

#Region "Evènements des différents onglets"
  ''' <summary>
  ''' Every tab page shares this handler: the size of the page that resized is copied onto the
  ''' Modifications, Stats, Tables and ERP pages, and then each grid recomputes its autosized
  ''' columns and repaints.
  ''' </summary>
  Private Sub ong_ListeX_Resize(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles _
                                                               ong_General.Resize, _
                                                               ong_General.Resize, _
                                                               ong_Modif.Resize, _
                                                               ong_Modif.Resize, _
                                                               ong_Stats.Resize, _
                                                               ong_Tables.Resize, _
                                                               ong_ReferenceERP.Resize, _
                                                               ong_Maintenance.Resize

    ' Setting those page sizes raises Resize on those pages, which would re-enter this handler
    ' without this early exit.
    If _FormulaireResize Then Return

    _FormulaireResize = True

    Me.ong_Modif.Size = CType(sender, TabPage).Size
    Me.ong_Stats.Size = CType(sender, TabPage).Size
    Me.ong_Tables.Size = CType(sender, TabPage).Size
    Me.ong_ReferenceERP.Size = CType(sender, TabPage).Size
    Me.gri_ListeModif.CalcAutosize()
    Me.gri_ListeFichiers.CalcAutosize()
    Me.gri_ListeTables.CalcAutosize()
    Me.gri_ListeReferenceERP.CalcAutosize()
    Me.gri_ListeModif.Refresh()
    Me.gri_ListeFichiers.Refresh()
    Me.gri_ListeTables.Refresh()
    Me.gri_ListeReferenceERP.Refresh()

    _FormulaireResize = False

  End Sub
#End Region

#Region "Onglet Tables : Caractéristiques base"
  ''' <summary>
  ''' Loads every field and list of the form. Editable values come from the base's registry values;
  ''' the statistics and ERP lists load only when their tabs exist. _FormulaireCharge stays False
  ''' until the end, so comboboxes and checkboxes assigned here do not start reloads.
  ''' </summary>
  Private Sub Client_Saisie_Charger()
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    Me.SuspendLayout()
    _FormulaireCharge = False
    Me.txt_BaseName.BoxText = Me._oBaseCliente.Nom_BaseClient
    Me.txt_BaseDescription.BoxText = Me._oBaseCliente.Registry_Cli_Base_Description
    Me.txt_IdBase.BoxText = CStr(Me._oBaseCliente.Registry_Id_base)
    Me.txt_VersionBase.BoxText = Me._oBaseCliente.Registry_Version_Base
    Me.txt_VersionBaseCube.BoxText = Me._oBaseCliente.Registry_Version_Base_Cube
    Me.txt_Owner.BoxText = Me._oBaseCliente.Registry_Cli_Owner
    Me.chk_OwnerOnly.Checked = Me._oBaseCliente.Registry_Cli_OwnerOnly
    ' A saved environment id above zero selects that key. Otherwise the first item is selected:
    ' with several environments this is the key-0 "undefined" entry, which the save button
    ' refuses; with exactly one environment it is that environment.
    If Me._oBaseCliente.Registry_Id_Env_Unique > 0 Then
      Me.cbo_Env_Unique.SelectedKey = Me._oBaseCliente.Registry_Id_Env_Unique
    Else
      Me.cbo_Env_Unique.SelectFirstItem()
    End If

    ' The ERP sync option can be changed only when the server has the CRM option; otherwise it is
    ' forced off, so a save then writes False.
    If Me._oBaseCliente.Registry_Srv_Option_CRM Then
      Me.chk_SyncERP.Enabled = True
      Me.chk_SyncERP.Checked = Me._oBaseCliente.Registry_Cli_Sync_ERP
    Else
      Me.chk_SyncERP.Enabled = False
      Me.chk_SyncERP.Checked = False
    End If

    ' The consolidation type is read as a Boolean, so a zero type leaves the box unchecked and the
    ' panel hidden, and any other value checks it and shows the panel, with the radio buttons
    ' showing which of the two types applies; none of these can be edited here.
    Me.chk_Client_OptionConsolidation.Checked = CBool(Me._oBaseCliente.Type_Base_Consolidation)
    Me.rad_Client_Passerelle_Consolidation.Checked = (Me._oBaseCliente.Type_Base_Consolidation = eTypeBaseConsolidation.ePasserelleConso)
    Me.rad_Client_Client_Consolidation.Checked = (Me._oBaseCliente.Type_Base_Consolidation = eTypeBaseConsolidation.eClientConso)
    Me.pan_Client_OptionConsolidation.Visible = CBool(Me._oBaseCliente.Type_Base_Consolidation)
    Me.chk_Client_OptionConsolidation.Enabled = False
    Me.pan_Client_OptionConsolidation.Enabled = False
    Me.chk_OptionCRM.Checked = Me._oBaseCliente.Registry_Srv_Option_CRM
    Me.chk_OptionCRM.Enabled = False

    ' Cubes are listed before the lists load; the order of the remaining calls matters only as
    ' noted below.
    Me.Cubes_Charger_Checklist_Client()

    'Chargements divers
    Me.Modif_Charger_liste()
    Me.Fichier_Charger_liste()
    ' The statistics and table lists are read only when statistics are available, which is also
    ' when their tabs exist.
    If Me._oBaseCliente.Stats_Dispo Then
      Me.Client_Charger_Infos_base()
      Me.Table_Charger_liste()
    End If
    If Me._oBaseCliente.Base_ERP_Connectee Then
      Me.ReferenceERP_Charger_liste()
    End If

    Me.Formulaire_Agencer_Maintenance_Lock()

    ' Reloading the table filter sets its index back to the first entry and disables the key box;
    ' no reload follows, because _FormulaireCharge is still False.
    Me.Modif_Charger_Combobox_FiltreModifTable()

    ' Runs after the environment key has been selected so that the lock state matches the saved
    ' environment.
    Me.Client_Agencer_Environnement()

    ' From here on, filter and tab events act again.
    Me._FormulaireCharge = True
    Me.ResumeLayout()
    System.Windows.Forms.Cursor.Current = Cursors.Default
    Return

  End Sub

  ''' <summary>
  ''' Only the first row of the first returned table is read, and nothing is shown when no table or
  ''' no row comes back. CStr raises an error on DBNull, so only unallocated_base and unused, which
  ''' are tested first, may be null; they show as "&lt;DBNull&gt;".
  ''' </summary>
  Private Sub Client_Charger_Infos_base()
    Dim ds As DataSet
    Dim dr As DataRow

    ds = New DataSet
    Me._oBaseCliente.Fill_Infos_Base(ds)
    If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub
    dr = ds.Tables(0).Rows(0)

    Me.txt_InfoSize.BoxText = CStr(dr("size_base"))
    If IsDBNull(dr("unallocated_base")) Then
      Me.txt_InfoUnallocated.BoxText = "<DBNull>"
    Else
      Me.txt_InfoUnallocated.BoxText = CStr(dr("unallocated_base"))
    End If
    Me.txt_InfoReserved.BoxText = CStr(dr("reserved"))
    Me.txt_InfoSize_Data.BoxText = CStr(dr("size_data"))
    Me.txt_InfoSize_Index.BoxText = CStr(dr("size_index"))
    If IsDBNull(dr("unused")) Then
      Me.txt_InfoUnused.BoxText = "<DBNull>"
    Else
      Me.txt_InfoUnused.BoxText = CStr(dr("unused"))
    End If

  End Sub

  ''' <summary>
  ''' With several environments, a key-0 "undefined" entry comes first, so the user must pick one
  ''' explicitly; with a single environment only that one is listed. Each item reads "id - label":
  ''' id 3 labelled Prod becomes "3 - Prod" with key 3.
  ''' </summary>
  Public Sub Client_Charger_Combobox_Environnement()
    Me.cbo_Env_Unique.ClearKeys()
    Me.ds_ListeEnv = New dsEnv0
    Me._App_Env = New claAppEnv(Me._oBag, Me._oBaseCliente)

    Me._App_Env.Fill_Liste_Env(Me.ds_ListeEnv, False)
    If ds_ListeEnv.crmp_env.Rows.Count > 1 Then
      cbo_Env_Unique.AddKey(g_Local.GetText(Asy.IdRes, "_#0289", "Environnement non défini", {}), 0)
    End If

    Dim dr As dsEnv0.crmp_envRow
    For Each dr In ds_ListeEnv.crmp_env.Rows
      cbo_Env_Unique.AddKey(CStr(dr.id_env) & " - " & dr.lib_env, CInt(dr.id_env))
    Next dr

  End Sub

  ''' <summary>
  ''' The combobox is locked in the normal text colour when the server has the consolidation option
  ''' or an environment is already saved (id above zero). Otherwise it stays red and is editable
  ''' unless there is exactly one environment: a saved id of -1 with one environment gives a
  ''' read-only red combobox.
  ''' </summary>
  Public Sub Client_Agencer_Environnement()
    If Me._oBaseCliente.Registry_Srv_Option_Consolidation OrElse Me._oBaseCliente.Registry_Id_Env_Unique > 0 Then
      Me.cbo_Env_Unique.ReadOnly = True
      Me.cbo_Env_Unique.ForeColor = Me.txt_Owner.BoxForeColor
      Return
    End If

    Me.cbo_Env_Unique.ReadOnly = (ds_ListeEnv.crmp_env.Rows.Count = 1)
    Me.cbo_Env_Unique.ForeColor = Color.Red
  End Sub

  ''' <summary>
  ''' For each cube type the server lists, the cube's name is looked up in the licence information
  ''' table and added as a checked item; the list is disabled, so it is for display only.
  ''' </summary>
  Private Sub Cubes_Charger_Checklist_Client()
    Dim dr As dsCubeSchema.dtCubeInfoRow
    Me.chklis_Client_Cubes.Items.Clear()
    Me.chklis_Client_Cubes.Sorted = False
    For Each oTypeCube As eTypeCube In Me._oBaseCliente.Liste_Cube_Serveur
      dr = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(oTypeCube)
      Me.chklis_Client_Cubes.Items.Add("cube " & dr.NomCube, True)
    Next
    Me.chklis_Client_Cubes.Enabled = False
  End Sub

#End Region

#Region "Onglet Tables : Modifications"
  ''' <summary>
  ''' Builds two table styles on one grid. The parent style, for crms_modif_e, takes the three
  ''' columns in myGridColumn_DetailModif (table, key id, number of changed fields); the detail
  ''' style, for crms_modif_d, takes the four columns in myGridColumn_ParentModif (modification id,
  ''' column, value before, date). Despite their names, each array feeds the style described here.
  ''' </summary>
  Private Sub Modif_Init_Grille()
    Dim oTableStyle_Parent_Modif As New DataGridTableStyle
    Dim oTableStyle_Detail_Modif As New DataGridTableStyle

    Dim myGridColumn_DetailModif(2) As VSDataGridTextBoxColumn
    Dim myGridColumn_ParentModif(3) As VSDataGridTextBoxColumn

    Dim i As Integer
    For i = 0 To 2
      ' Each column raises CellFormat so the grid can apply its row brushes;
      ' Modif_Deconnecter_Evenements detaches these handlers on close.
      myGridColumn_DetailModif(i) = New VSDataGridTextBoxColumn(0, i)
      AddHandler myGridColumn_DetailModif(i).CellFormat, AddressOf Me.Modif_FormatterCellules
    Next i

    For i = 0 To 3
      myGridColumn_ParentModif(i) = New VSDataGridTextBoxColumn(1, i)
      AddHandler myGridColumn_ParentModif(i).CellFormat, AddressOf Me.Modif_FormatterCellules
    Next i

    ' Two styles of one grid may not share a name under Mono, even an empty one: each starts on its
    ' table's own name until Modif_Charger_liste names them again.
    oTableStyle_Parent_Modif.MappingName = "crms_modif_e"
    oTableStyle_Detail_Modif.MappingName = "crms_modif_d"

    'Options du datagrid
    With Me.gri_ListeModif
      ' The parent style is added first; gri_ListeModif_Navigate and Modif_Charger_liste rely on
      ' index 0 being the parent and index 1 the detail.
      .TableStyles.Add(oTableStyle_Parent_Modif)
      .TableStyles.Add(oTableStyle_Detail_Modif)
      .ParentRowsBackColor = Color.LightBlue
      .ParentRowsForeColor = Color.SteelBlue
      .RowSelectionEnabled = True
    End With

    'Options de la table Modif
    With oTableStyle_Parent_Modif
      .GridColumnStyles.AddRange(myGridColumn_DetailModif)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = System.Drawing.SystemColors.ControlText
      .ReadOnly = True
      .RowHeadersVisible = True

      .AllowSorting = True
      .AlternatingBackColor = System.Drawing.Color.Cyan

      With myGridColumn_DetailModif(0)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0007", "Table")
        .MappingName = "lib_table"
        .Width = 120
        .ColumnType = eTextBoxColumnType.String
      End With

      With myGridColumn_DetailModif(1)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0008", "Id Clé Table")
        .MappingName = "id_cle_table"
        .Width = 80
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

      With myGridColumn_DetailModif(2)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0009", "Nb de champs modifiés")
        .MappingName = "nb_champs"
        .Width = 80
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

    End With

    'Options de la table Modif_Detail
    With oTableStyle_Detail_Modif
      .GridColumnStyles.AddRange(myGridColumn_ParentModif)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = System.Drawing.SystemColors.ControlText
      .ReadOnly = True
      .RowHeadersVisible = False

      .AllowSorting = True
      .AlternatingBackColor = System.Drawing.Color.DarkCyan

      With myGridColumn_ParentModif(0)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0010", "Id Modif")
        .MappingName = "id_modif"
        .Width = 60
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

      With myGridColumn_ParentModif(1)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0011", "Colonne")
        .MappingName = "lib_colonne"
        .Width = 120
        .ColumnType = eTextBoxColumnType.String
      End With

      With myGridColumn_ParentModif(2)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0012", "Valeur avant modif")
        .MappingName = "val_avant"
        .Width = 80
        ' The value before the change is autosized and shows DBNull values, so an empty previous
        ' value stays distinguishable.
        .Autosize = True
        .DBNullVisible = True
      End With


      With myGridColumn_ParentModif(3)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0013", "date modif")
        .MappingName = "date_modif"
        .Width = 120
        .ColumnType = eTextBoxColumnType.DateTime
        ' Dates are shown to the minute, without seconds.
        .Format = "yyyy-MM-dd HH:mm"
      End With
    End With

    Me.gri_ListeModif.CalcAutosize()

  End Sub

  ''' <summary>
  ''' Walks both table styles and all their columns; any exception is swallowed because this runs
  ''' while the form is closing.
  ''' </summary>
  Private Sub Modif_Deconnecter_Evenements()
    Try
      If _
          Me.gri_ListeModif.TableStyles.Count > 0 Then
        For Each oTableStyle As DataGridTableStyle In Me.gri_ListeModif.TableStyles
          For Each ogridColumn As DataGridColumnStyle In _
              oTableStyle.GridColumnStyles
            If _
                TypeOf ogridColumn Is VSDataGridTextBoxColumn Then
              RemoveHandler CType(ogridColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Modif_FormatterCellules
            End If
          Next
        Next
      End If
    Catch
    End Try
  End Sub
  ''' <summary>
  ''' Shared by every column of the Modifications grid, so each cell of a row is painted with the
  ''' same row brushes.
  ''' </summary>
  Private Sub Modif_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
    gri_ListeModif.SetRowBrushes(e)
  End Sub

  ''' <summary>
  ''' Compares the table currently displayed with the parent style's mapping name, which
  ''' Modif_Charger_liste keeps equal to the renamed parent table, to choose between the summary
  ''' caption and the detail caption.
  ''' </summary>
  Private Sub gri_ListeModif_Navigate(ByVal sender As System.Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles gri_ListeModif.Navigate
    If Me.gri_ListeModif.GetCurrentTableName = Me.gri_ListeModif.TableStyles(0).MappingName Then
      Me.gri_ListeModif.CaptionText = g_Local.GetText(Asy.IdRes, "_#0014", "Enregistrements modifiés depuis la dernière synchronisation")
    Else
      Me.gri_ListeModif.CaptionText = g_Local.GetText(Asy.IdRes, "_#0015", "Détail des champs modifiés sur un enregistrement")
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the dataset from the three filters: table id, column id and record key. The key goes
  ''' through Val, so "42abc" gives 42 and an empty box gives 0.
  ''' </summary>
  Private Sub Modif_Charger_liste()
    Me.ds_ListeModif = New dsModif2
    _App_Modif.Fill_Liste_Modif(Me.ds_ListeModif, _
                                CInt(Me.cbo_FiltreModifTable.SelectedValueMember), _
                                CInt(Me.cbo_FiltreModifColonne.SelectedValueMember), _
                                CInt(Val(Me.txt_FiltreModifCleTable.BoxText)))


    'la grille prend la nouvelle datasource
    Me.ds_ListeModif.crms_modif_e.TableName = g_Local.GetText(Asy.IdRes, "_#0016", "Enregistrement modifié") & "  "
    Me.ds_ListeModif.Relations(0).RelationName = g_Local.GetText(Asy.IdRes, "_#0017", "Détail des champs modifiés")
    With Me.gri_ListeModif
      .DataSource = Me.ds_ListeModif
      .DataMember = Me.ds_ListeModif.crms_modif_e.TableName
      .TableStyles(0).MappingName = Me.ds_ListeModif.crms_modif_e.TableName
      .TableStyles(1).MappingName = Me.ds_ListeModif.crms_modif_d.TableName
    End With

    ' A new data source shows the parent table, so the caption is set by calling the navigate
    ' handler directly.
    Me.gri_ListeModif_Navigate(Me, New NavigateEventArgs(True))
    Me.Formulaire_afficher_statut()

    Return
  End Sub

  Private Sub Modif_Configurer_Filtres()
  End Sub

  ''' <summary>
  ''' Fills the table filter from the modification helper, showing "libelle" and using "id" as the
  ''' value, with the first entry selected. The key box is disabled here and is enabled again only
  ''' when the table filter handler sees an index above 0.
  ''' </summary>
  Public Sub Modif_Charger_Combobox_FiltreModifTable()

    Me.dt_FiltreModifTable = New DataTable
    _App_Modif.Fill_Liste_Tables_Modif(Me.dt_FiltreModifTable)


    With Me.cbo_FiltreModifTable
      .DataSource = Me.dt_FiltreModifTable
      .DisplayMember = "libelle"
      .ValueMember = "id"
      .SelectedIndex = 0
    End With
    Me.txt_FiltreModifCleTable.Enabled = False
  End Sub

  ''' <summary>
  ''' The column list depends on the table currently selected, whose value is converted with CShort;
  ''' columns are taken by position rather than by name.
  ''' </summary>
  Public Sub Modif_Charger_Combobox_FiltreModifColonne()
    Me.dt_FiltreModifColonne = New DataTable
    _App_Modif.Fill_Liste_Colonnes_Modif(Me.dt_FiltreModifColonne, CShort(Me.cbo_FiltreModifTable.SelectedValueMember))
    With Me.cbo_FiltreModifColonne
      .DataSource = Me.dt_FiltreModifColonne
      .DisplayMember = Me.dt_FiltreModifColonne.Columns(1).ColumnName
      .ValueMember = Me.dt_FiltreModifColonne.Columns(0).ColumnName
      .SelectedIndex = 0
    End With

    Return
  End Sub

#Region "Evènements"
  ''' <summary>
  ''' The flag is cleared while the column filter is reloaded and the key reset to "0", so that the
  ''' column filter's own change handler does not reload the list a second time; a single reload
  ''' follows, and the flag is restored.
  ''' </summary>
  Private Sub cbo_FiltreModifTable_SelectedIndexChanged(ByVal sender As Object, _
                                                        ByVal e As System.EventArgs) Handles cbo_FiltreModifTable.SelectedIndexChanged
    If Me._FormulaireCharge Then
      Me._FormulaireCharge = False
      Me.Modif_Charger_Combobox_FiltreModifColonne()
      Me.txt_FiltreModifCleTable.BoxText = "0"
      Me.txt_FiltreModifCleTable.Enabled = (Me.cbo_FiltreModifTable.SelectedIndex > 0)
      Me.Modif_Charger_liste()
      Me._FormulaireCharge = True
    End If
  End Sub

  ''' <summary>
  ''' Reloads only after loading has finished, so filling the column list during setup does not
  ''' trigger a query.
  ''' </summary>
  Private Sub cbo_FiltreModifColonne_SelectedIndexChanged(ByVal sender As Object, _
                                                          ByVal e As System.EventArgs) Handles cbo_FiltreModifColonne.SelectedIndexChanged
    If Me._FormulaireCharge Then Me.Modif_Charger_liste()
  End Sub

  Private Sub txt_FiltreModifSession_Validated(ByVal sender As Object, _
                                               ByVal e As System.EventArgs)
    If Me._FormulaireCharge Then Me.Modif_Charger_liste()
  End Sub

  ''' <summary>
  ''' Validation of the key box reloads the list with the new key.
  ''' </summary>
  Private Sub txt_FiltreModifCleTable_Validated(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) Handles txt_FiltreModifCleTable.Validated
    If Me._FormulaireCharge Then Me.Modif_Charger_liste()
  End Sub

#End Region

#End Region

#Region "Onglet Tables : Référence ERP"

  ''' <summary>
  ''' A single style with five columns, mapped to crms_reference_erp, which is the table
  ''' ReferenceERP_Charger_liste binds directly with an empty DataMember.
  ''' </summary>
  Private Sub ReferenceERP_Init_Grille()


    Dim oTableStyle As New DataGridTableStyle


    Dim myGridColumn(4) As VSDataGridTextBoxColumn

    Dim i As Integer
    For i = 0 To 4
      myGridColumn(i) = New VSDataGridTextBoxColumn(i)
      AddHandler myGridColumn(i).CellFormat, AddressOf Me.ReferenceERP_FormatterCellules
    Next i

    'Options du datagrid
    With Me.gri_ListeReferenceERP
      .CaptionText = g_Local.GetText(Asy.IdRes, "_#0018", "Réference ERP")
      .TableStyles.Add(oTableStyle)
    End With

    'Options de la table ReferenceERP
    With oTableStyle
      .GridColumnStyles.AddRange(myGridColumn)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = System.Drawing.SystemColors.ControlText
      .ReadOnly = True
      .RowHeadersVisible = False

      .AllowSorting = True
      .AlternatingBackColor = System.Drawing.Color.Cyan

      .MappingName = "crms_reference_erp"

      With myGridColumn(0)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0007", "Table")
        .MappingName = "lib_table"
        .Width = 120
        .ColumnType = eTextBoxColumnType.String
        .Autosize = True
      End With

      With myGridColumn(1)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0008", "Id Clé Table")
        .MappingName = "id_cle_table"
        .Width = 80
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

      With myGridColumn(2)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0011", "Colonne")
        .MappingName = "lib_colonne"
        .Width = 120
        .ColumnType = eTextBoxColumnType.String
        .Autosize = True
      End With


      With myGridColumn(3)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0019", "Id Session")
        .MappingName = "id_session"
        .Width = 60
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

      With myGridColumn(4)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0010", "Id Modif")
        .MappingName = "id_modif"
        .Width = 60
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
      End With

    End With

    Me.gri_ListeReferenceERP.CalcAutosize()

  End Sub

  ''' <summary>
  ''' Walks the columns of the only table style and detaches their handlers; exceptions are
  ''' swallowed.
  ''' </summary>
  Private Sub ReferenceERP_Deconnecter_Evenements()
    Try
      If _
          Me.gri_ListeReferenceERP.TableStyles.Count > 0 Then
        For Each ogridColumn As DataGridColumnStyle In _
            Me.gri_ListeReferenceERP.TableStyles(0).GridColumnStyles
          If _
              TypeOf ogridColumn Is VSDataGridTextBoxColumn Then
            RemoveHandler CType(ogridColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.ReferenceERP_FormatterCellules
          End If
        Next
      End If
    Catch
    End Try
  End Sub

  Private Sub ReferenceERP_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
    gri_ListeReferenceERP.SetRowBrushes(e)
  End Sub

  ''' <summary>
  ''' Called only when an ERP base is connected; it rebinds the grid to a new dataset's table and
  ''' updates the status bar.
  ''' </summary>
  Private Sub ReferenceERP_Charger_liste()
    Me.ds_ListeReferenceERP = New dsReferenceERP1
    _App_Modif.Fill_Liste_ReferenceERP(Me.ds_ListeReferenceERP)
    'la grille prend la nouvelle datasource

    With Me.gri_ListeReferenceERP
      .DataSource = Me.ds_ListeReferenceERP.crms_reference_erp
      .DataMember = ""
    End With

    Me.Formulaire_afficher_statut()

    Return
  End Sub

#End Region

#Region "Onglet Stats : Fichiers"
  ''' <summary>
  ''' The style is mapped to "datainfo", so it takes effect only when the first table returned by
  ''' Fill_Liste_Fichier has that name; the view bound later exposes that table.
  ''' </summary>
  Private Sub Fichier_Init_Grille()


    Dim oTableStyle As New DataGridTableStyle


    Dim myGridColumn(4) As VSDataGridTextBoxColumn

    Dim i As Integer
    For i = 0 To 4
      myGridColumn(i) = New VSDataGridTextBoxColumn(i)
      AddHandler myGridColumn(i).CellFormat, AddressOf Me.Fichier_FormatterCellules
    Next i

    'Options du datagrid
    With Me.gri_ListeFichiers
      .CaptionText = g_Local.GetText(Asy.IdRes, "_#0020", "Fichiers physiques")
      .TableStyles.Add(oTableStyle)
    End With

    'Options de la table Fichier
    With oTableStyle
      .GridColumnStyles.AddRange(myGridColumn)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = System.Drawing.SystemColors.ControlText
      .MappingName = "datainfo"

      .ReadOnly = True
      .RowHeadersVisible = False

      .AllowSorting = True
      .AlternatingBackColor = System.Drawing.Color.Cyan

      With myGridColumn(0)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0021", "Nom Fichier")
        .MappingName = "name"
        .Width = 150
        .Autosize = True
      End With

      With myGridColumn(1)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0022", "Type")
        .MappingName = "type"
        .Width = 60
      End With

      With myGridColumn(2)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0023", "Taille fichier (Ko)")
        .MappingName = "size_base"
        .Width = 90
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        ' The file size column is set with ZeroYes, while the maximum size column below uses
        ' ZeroYesHide.
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
        .Autosize = True
      End With


      With myGridColumn(3)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0024", "Taille maxi (Ko)")
        .MappingName = "size_max"
        .Width = 90
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYesHide
        .ThousandsVisible = True
      End With

      With myGridColumn(4)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0025", "Incrément (Ko)")
        .MappingName = "increment"
        .Width = 90
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
      End With

    End With

    Me.gri_ListeFichiers.CalcAutosize()

  End Sub

  Private Sub Fichier_Deconnecter_Evenements()
    Try
      If _
          Me.gri_ListeFichiers.TableStyles.Count > 0 Then
        For Each ogridColumn As DataGridColumnStyle In _
            Me.gri_ListeFichiers.TableStyles(0).GridColumnStyles
          If _
              TypeOf ogridColumn Is VSDataGridTextBoxColumn Then
            RemoveHandler CType(ogridColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Fichier_FormatterCellules
          End If
        Next
      End If
    Catch
    End Try
  End Sub

  Private Sub Fichier_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
    gri_ListeFichiers.SetRowBrushes(e)
  End Sub

  ''' <summary>
  ''' When the fill returns no table, the method stops before rebinding, so the previous grid
  ''' content and totals stay. Otherwise size_base is summed by type prefix: rows of type data 1024,
  ''' data 512 and log 256 give 1536 and 256, and other types are ignored.
  ''' </summary>
  Private Sub Fichier_Charger_liste()
    Dim dTailleDataInMo As Integer = 0
    Dim dTailleLogInMo As Integer = 0

    dv_ListeFichier = New DataView
    Me._oBaseCliente.Fill_Liste_Fichier(Me.ds_ListeFichier)
    If Me.ds_ListeFichier.Tables.Count = 0 Then
      Return
    End If

    Me.dv_ListeFichier.Table = Me.ds_ListeFichier.Tables(0)
    With Me.gri_ListeFichiers
      .DataSource = Me.dv_ListeFichier
      .DataMember = ""
    End With

    Me.Fichier_Filtrer_Liste()

    For Each oDrFichier As DataRow In Me.ds_ListeFichier.Tables(0).Rows
      If oDrFichier("type").ToString.StartsWith("data") Then
        dTailleDataInMo += Val(oDrFichier("size_base"))
      ElseIf oDrFichier("type").ToString.StartsWith("log") Then
        dTailleLogInMo += Val(oDrFichier("size_base"))
      End If
    Next
    Me.txt_InfoFileData.BoxText = CStr(dTailleDataInMo)
    Me.txt_InfoFileLog.BoxText = CStr(dTailleLogInMo)

    Return
  End Sub

  ''' <summary>
  ''' Sorts by name, selects the first row when there is one, and updates the status bar.
  ''' </summary>
  Private Sub Fichier_Filtrer_Liste()
    Me.dv_ListeFichier.Sort = "name"
    If Me.dv_ListeFichier.Count > 0 Then
      Me.gri_ListeFichiers.Select(0)
    End If
    Me.Formulaire_afficher_statut()
  End Sub
#End Region

#Region "Onglet Tables : Liste"
    ''' <summary>
    ''' Same pattern as the Files grid, with six columns; the style is also mapped to "datainfo",
    ''' matching the first table returned by Fill_Liste_Table.
    ''' </summary>
    Private Sub Table_Init_Grille()

    Dim oTableStyle As New DataGridTableStyle


    Dim myGridColumn(5) As VSDataGridTextBoxColumn

    Dim i As Integer
    For i = 0 To 5
      myGridColumn(i) = New VSDataGridTextBoxColumn(i)
      AddHandler myGridColumn(i).CellFormat, AddressOf Me.Table_FormatterCellules
    Next i

    'Options du datagrid
    With Me.gri_ListeTables
      .CaptionText = g_Local.GetText(Asy.IdRes, "_#0026", "Tables")
      .TableStyles.Add(oTableStyle)
    End With

    'Options de la table Table
    With oTableStyle
      .GridColumnStyles.AddRange(myGridColumn)
      .GridLineStyle = DataGridLineStyle.None
      .HeaderForeColor = System.Drawing.SystemColors.ControlText
      .MappingName = "datainfo"

      .ReadOnly = True
      .RowHeadersVisible = False

      .AllowSorting = True
      .AlternatingBackColor = System.Drawing.Color.Cyan

      With myGridColumn(0)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0027", "Nom table")
        .MappingName = "name"
        .Width = 140
        .Autosize = True
      End With

      With myGridColumn(1)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0028", "Nombre enregistrements")
        .MappingName = "rows"
        .Width = 140
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .Autosize = True
      End With

      With myGridColumn(2)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0029", "Espace alloué (Ko)")
        .MappingName = "reserved"
        .Width = 120
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
      End With


      With myGridColumn(3)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0030", "Taille données (Ko)")
        .MappingName = "size_data"
        .Width = 120
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
      End With

      With myGridColumn(4)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0031", "Taille index (Ko)")
        .MappingName = "size_index"
        .Width = 120
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
      End With

      With myGridColumn(5)
        .HeaderText = g_Local.GetText(Asy.IdRes, "_#0032", "Espace inutilisé (Ko)")
        .MappingName = "unused"
        .Width = 120
        .ColumnType = eTextBoxColumnType.Integer
        .TextAlignment = StringAlignment.Far
        .ZeroValue = eTextBoxZero.ZeroYes
        .ThousandsVisible = True
      End With

    End With

    Me.gri_ListeTables.CalcAutosize()

  End Sub

  Private Sub Table_Deconnecter_Evenements()
    Try
      If _
          Me.gri_ListeTables.TableStyles.Count > 0 Then
        For Each ogridColumn As DataGridColumnStyle In _
            Me.gri_ListeTables.TableStyles(0).GridColumnStyles
          If _
              TypeOf ogridColumn Is VSDataGridTextBoxColumn Then
            RemoveHandler CType(ogridColumn, VSDataGridTextBoxColumn).CellFormat, AddressOf Me.Table_FormatterCellules
          End If
        Next
      End If
    Catch
    End Try
  End Sub

  Private Sub Table_FormatterCellules(ByVal sender As Object, ByVal e As VSFormatCellEventArgs)
    gri_ListeTables.SetRowBrushes(e)
  End Sub

  ''' <summary>
  ''' Binds a new view over the first returned table and applies the current category filter; when
  ''' no table comes back the grid keeps its previous binding.
  ''' </summary>
  Private Sub Table_Charger_liste()
    dv_ListeTable = New DataView

    Me._oBaseCliente.Fill_Liste_Table(Me.ds_ListeTable)
    If Me.ds_ListeTable.Tables.Count = 0 Then
      Return
    End If

    Me.dv_ListeTable.Table = Me.ds_ListeTable.Tables(0)
    'la grille prend la nouvelle datasource
    With Me.gri_ListeTables
      .DataSource = Me.dv_ListeTable
      .DataMember = ""
    End With
    Me.Table_Filtrer_Liste()
    Return

  End Sub

  ''' <summary>
  ''' Builds a RowFilter from the five category checkboxes. With all five checked the filter stays
  ''' empty and every table shows. Otherwise "name = 'x'" is the first alternative, so an empty
  ''' selection leaves a valid filter that matches only a table named x. With the default state,
  ''' where only system tables are unchecked, the alternatives are x, crmd*, crmp*, crmk*, and
  ''' crmc*, crms* or crmx*, so tables not starting with crm are hidden.
  ''' </summary>
  Private Sub Table_Filtrer_Liste()
    Dim sFiltre As String = ""

    If Me.ds_ListeTable.Tables.Count = 0 Then
      Return
    End If

    If _
        Not Me.chk_FiltreTableData.Checked OrElse Not Me.chk_FiltreTableParam.Checked OrElse Not Me.Chk_FiltreTableCube.Checked OrElse Not Me.chk_FiltreTableTech.Checked OrElse Not Me.chk_FiltreTableSys.Checked Then
      SqlTools.addOr(sFiltre, "name = 'x'")

      If Me.chk_FiltreTableData.Checked Then
        SqlTools.addOr(sFiltre, "name like 'crmd*'")
      End If

      If Me.chk_FiltreTableParam.Checked Then
        SqlTools.addOr(sFiltre, "name like 'crmp*'")
      End If

      If Me.Chk_FiltreTableCube.Checked Then
        SqlTools.addOr(sFiltre, "name like 'crmk*'")
      End If

      If Me.chk_FiltreTableTech.Checked Then
        SqlTools.addOr(sFiltre, "name like 'crmc*' OR name like 'crms*' OR name like 'crmx*'")
      End If

      If Me.chk_FiltreTableSys.Checked Then
        SqlTools.addOr(sFiltre, "name not like 'crm*'")
      End If
    End If

    Try
      ' Case-insensitive, so the LIKE patterns also match upper-case names; an invalid filter
      ' throws on assignment, in which case the filter is cleared and a message is shown.
      Me.dv_ListeTable.Table.CaseSensitive = False
      Me.dv_ListeTable.RowFilter = sFiltre
    Catch
      Me.dv_ListeTable.RowFilter = ""
      MsgBox("Internal error !")
    End Try

    'Fin filtrage
    Me.dv_ListeTable.Sort = "name"
    If Me.dv_ListeTable.Count > 0 Then
      Me.gri_ListeTables.Select(0)
    End If
    Me.Formulaire_afficher_statut()
    Return
  End Sub
#End Region

#Region "Onglet Maintenance"

  ''' <summary>
  ''' Asks for confirmation, then checks that a lock exists. The success message appears only when
  ''' the removal call succeeds and the lock is no longer reported as set; the lock labels are
  ''' refreshed whenever a lock was found.
  ''' </summary>
  Private Sub RemoveLock_CRM_Lancement()

    If _
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0216", "ATTENTION ! Etes-vous certain de vouloir supprimer le verrou d'accès CRM ?!", {}), MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then
      Return
    End If

    If Not Me._App_Lock.Read_Lock_Acces_CRM_Local() Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0256", "Il n'y a aucun verrou de positionné.", {}), MsgBoxStyle.Information, "")
      Return
    End If

    If Me._App_Lock.Supprimer_Lock_Acces_CRM_Local Then
      If Not Me._App_Lock.Lock_Local_Acces_CRM_Pose Then
        MsgBox(g_Local.GetText(Asy.IdRes, "_#0257", "Le verrou a été supprimé avec succès.", {}), MsgBoxStyle.Information, "")
      End If
    End If

    Me.Formulaire_Agencer_Maintenance_Lock()

    Return
  End Sub

  ''' <summary>
  ''' Verification compares the local base with the server without writing. It needs the temp
  ''' subfolder, which is created on demand, and a failure there aborts before any confirmation. The
  ''' run passes False to Reparation_base_Cliente, whereas repair passes True.
  ''' </summary>
  Private Sub Verification_Client_Lancement()
    Dim DossierTemporaire As String
    Dim bResult As Boolean
    Dim FichierLog As String
    Dim msgAvertissement As String

    '----- Gestion du dossier temporaire
    DossierTemporaire = IO.Path.Combine(System.IO.Path.GetTempPath, "ReflexClient")
    If Not IO.Directory.Exists(DossierTemporaire) Then
      Try
        IO.Directory.CreateDirectory(DossierTemporaire)
      Catch ex As Exception
        msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0163", "Echec de la création du dossier temporaire") & " :" & Environment.NewLine & ex.Message
        MsgBox(msgAvertissement, MsgBoxStyle.Exclamation, "")
        Return
      End Try
    End If

    'Prévenir l'utilisate des risques encourus
    msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0164", "Ce traitement va comparer les données de cette base locale avec celles de la base serveur")
    msgAvertissement &= Environment.NewLine & g_Local.GetText(Asy.IdRes, "_#0165", "Aucune mise à jour ne sera effectuée")
    If _
        MsgBox(msgAvertissement, MsgBoxStyle.OkCancel, g_Local.GetText(Asy.IdRes, "_#0167", "Vérification des données")) = MsgBoxResult.Cancel Then
      Return
    End If

    Me._AppSynchro = _
        New claAppSynchroCRM(Me._oBag, Me._oBaseCliente, True)
    ' The progress handler is attached before the window exists; f_Rafraichir_Fenetre_Progression
    ' then forwards each progress event to that window.
    AddHandler Me._AppSynchro.ev_RafraichirFenetreProgression, AddressOf Me.f_Rafraichir_Fenetre_Progression

    '----- Procedures de synchronisation
    Me._frmSynchro = New frmSynchro
    With Me._frmSynchro
      .StartPosition = FormStartPosition.CenterScreen
      .Show()
    End With
    bResult = Me._AppSynchro.Reparation_base_Cliente(False)
    ' The handler is removed before the progress window is closed and disposed, so no later event
    ' reaches a disposed window; DoEvents lets the screen repaint after it closes.
    RemoveHandler Me._AppSynchro.ev_RafraichirFenetreProgression, AddressOf Me.f_Rafraichir_Fenetre_Progression

    Me._frmSynchro.Close()
    Me._frmSynchro.Dispose()
    System.Windows.Forms.Application.DoEvents()

    '----- Generation d'un fichier log
    If Me._AppSynchro.Flag_Generer_Fichier_Log Then

      ' The report is saved as the base name followed by "_CheckUp_", a timestamp string and
      ' ".txt" in the temp folder, then opened by starting a process with the file name. When
      ' writing fails, the helper is cleared and the method returns without the result message.
      FichierLog = _
          IO.Path.Combine(DossierTemporaire, _
                          Me._oBaseCliente.Nom_BaseClient & "_CheckUp_" & _
                          DateTimeTools.NowToFileNameString & ".txt")
      Try
        Dim output As New IO.StreamWriter(FichierLog)
        output.Write(Me._AppSynchro.CompteRendu_Session)
        output.Close()
      Catch ex As Exception
        Dim msg As String = "Internal error in file writing : " & ex.Message
        MsgBox(msg, MsgBoxStyle.Exclamation, "")
        Me._AppSynchro = Nothing
        Return   'Exit function sans except
      End Try

      With New Process()
        .StartInfo = New ProcessStartInfo
        .StartInfo.FileName = FichierLog
        .Start()
      End With

    End If

    ' On failure, the message depends on whether the server lock was already set, and the session
    ' report is appended either way.
    If bResult Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0168", "La vérification de la base cliente s'est terminée avec succès."), MsgBoxStyle.Information, "")
    Else
      If Me._AppSynchro.Flag_Verrou_Serveur_deja_pose Then
        msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0169", "La vérification de la base cliente ne peut pas être effectuée.")
      Else
        msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0170", "La vérification de la base cliente s'est terminée en erreur !")
      End If
      msgAvertissement &= (Environment.NewLine & Me._AppSynchro.CompteRendu_Session)
      MsgBox(msgAvertissement, MsgBoxStyle.Exclamation, "")
    End If
    Me._AppSynchro = Nothing
    Return
  End Sub

  ''' <summary>
  ''' Follows the same flow as verification, but with a stronger warning and True passed to
  ''' Reparation_base_Cliente. Its report is named with "_Fix_" and ".log.txt" and is written under
  ''' the path given by claXmlIniManager.Get_UserAppData_Path. When writing fails, the message is
  ''' shown and the flow still goes on to opening the file and the result message.
  ''' </summary>
  Private Sub Reparation_Client_Lancement()
    Dim DossierTemporaire As String
    Dim bResult As Boolean
    Dim FichierLog As String
    Dim msgAvertissement As String

    '----- Gestion du dossier temporaire
    DossierTemporaire = IO.Path.Combine(System.IO.Path.GetTempPath, "ReflexClient")

    'Prévenir l'utilisateur des risques encourus
    msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0171", "Ce traitement va réparer les données de cette base locale avec celles de la base serveur")
    msgAvertissement &= Environment.NewLine & Environment.NewLine & g_Local.GetText(Asy.IdRes, "_#0172", "Les données différentes seront modifiées mais les enregistrements manquants ne seront pas ajoutés.")
    msgAvertissement &= Environment.NewLine & g_Local.GetText(Asy.IdRes, "_#0287", "Il est indispensable d'avoir auparavant effectué une synchronisation de la base cliente %1 avec le serveur.", {Me._oBaseCliente.Nom_BaseClient})
    msgAvertissement &= Environment.NewLine & Environment.NewLine & g_Local.GetText(Asy.IdRes, "_#0288", "ATTENTION ! Etes-vous certain de vouloir mettre à jour la base cliente %1 ?", {Me._oBaseCliente.Nom_BaseClient})

    ' The OK/Cancel box also carries the Critical and Question flags; only Cancel stops the
    ' repair.
    If _
        MsgBox(msgAvertissement, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, g_Local.GetText(Asy.IdRes, "_#0173", "Réparation des données")) = MsgBoxResult.Cancel Then
      Return
    End If

    Me._AppSynchro = _
        New claAppSynchroCRM(Me._oBag, Me._oBaseCliente, True)
    AddHandler Me._AppSynchro.ev_RafraichirFenetreProgression, AddressOf Me.f_Rafraichir_Fenetre_Progression

    '----- Procedures de synchronisation
    Me._frmSynchro = New frmSynchro
    With Me._frmSynchro
      .StartPosition = FormStartPosition.CenterScreen
      .Show()
    End With
    bResult = Me._AppSynchro.Reparation_base_Cliente(True)
    RemoveHandler Me._AppSynchro.ev_RafraichirFenetreProgression, AddressOf Me.f_Rafraichir_Fenetre_Progression

    Me._frmSynchro.Close()
    Me._frmSynchro.Dispose()
    System.Windows.Forms.Application.DoEvents()

    '----- Generation d'un fichier log
    If Me._AppSynchro.Flag_Generer_Fichier_Log Then

      FichierLog = IO.Path.Combine(claXmlIniManager.Get_UserAppData_Path, Me._oBaseCliente.Nom_BaseClient & "_Fix_" & DateTimeTools.NowToFileNameString & ".log.txt")
      Try
        Dim Output As New IO.StreamWriter(FichierLog)
        Output.Write(Me._AppSynchro.CompteRendu_Session)
        Output.Close()
      Catch ex As Exception
        Dim msg As String = "Internal error in file writing : " & ex.Message
        MsgBox(msg, MsgBoxStyle.Exclamation, "")
      End Try

      With New Process()
        .StartInfo = New ProcessStartInfo
        .StartInfo.FileName = FichierLog
        .Start()
      End With

    End If


    If bResult Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0174", "La réparation de la base cliente s'est terminée avec succès."), MsgBoxStyle.Information, "")
    Else
      If Me._AppSynchro.Flag_Verrou_Serveur_deja_pose Then
        msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0175", "La réparation de la base cliente ne peut pas être effectuée.")
      Else
        msgAvertissement = g_Local.GetText(Asy.IdRes, "_#0200", "La réparation de la base cliente s'est terminée en erreur !")
      End If
      msgAvertissement &= (Environment.NewLine & Me._AppSynchro.CompteRendu_Session)
      MsgBox(msgAvertissement, MsgBoxStyle.Exclamation, "")
    End If
    Me._AppSynchro = Nothing
    Return
  End Sub

  ''' <summary>
  ''' Shrinks the base and works on all its indexes in one call; on failure the layer's ErrorMsg is
  ''' shown, and the wait cursor covers the whole call.
  ''' </summary>
  Private Sub Compacter_Lancement()
    Me.Cursor = Cursors.WaitCursor
    If _
        Me._oBaseCliente.ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(Me._oBaseCliente.Nom_BaseClient) Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0210", "La compression et réorganisation de la base %1 s'est terminée avec succès.", {Me._oBaseCliente.Nom_BaseClient}), MsgBoxStyle.Information, "")
    Else
      MsgBox(Me._oBaseCliente.ErrorMsg, MsgBoxStyle.Exclamation, "")
    End If
    Me.Cursor = Cursors.Default
    Return
  End Sub

  ''' <summary>
  ''' Runs on each progress event; the Nothing check covers events arriving after a run, when the
  ''' helper has been cleared. The percentage is narrowed to Short for the progress window.
  ''' </summary>
  Private Sub f_Rafraichir_Fenetre_Progression()
    If Me._AppSynchro Is Nothing Then
      Return
    End If
    Me._frmSynchro.ModifieEtatProgression2(CType(Me._AppSynchro.PourcentageProgression, Short), Me._AppSynchro.EtatProgression)
    Return
  End Sub

#Region "Evenèments"

  Private Sub btn_Fermer_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles btn_Fermer.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Validates in order that the owner is not empty, the description is not empty, and the
  ''' environment key is not 0 (the "undefined" entry); the first failed check shows a message and
  ''' stops. The server host and base are saved back unchanged from the registry.
  ''' </summary>
  Private Sub btn_Sauvegarder_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btn_Sauvegarder.Click
    If Me.txt_Owner.BoxText.Length = 0 Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0033", "Veuillez renseigner le nom de l'utilisateur de cette base."), MsgBoxStyle.Information, "")
      Return
    End If

    If Me.txt_BaseDescription.BoxText.Length = 0 Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0215", "Veuillez renseigner la description de cette base."), MsgBoxStyle.Information, "")
      Return
    End If

    If CInt(Me.cbo_Env_Unique.SelectedKey) = 0 Then
      MsgBox(g_Local.GetText(Asy.IdRes, "_#0000", "Veuillez sélectionner un environnement pour cette base."), MsgBoxStyle.Information, "")
      Return
    End If

    Me._oBaseCliente.SauvegarderInfoBase(Me._oBaseCliente.Registry_Srv_Host, Me._oBaseCliente.Registry_Srv_Base, Me.txt_Owner.BoxText, Me.chk_OwnerOnly.Checked, Me.txt_BaseDescription.Text, Me.chk_SyncERP.Checked)
    ' The unique environment is written only when the server has no consolidation option and none
    ' is saved yet (-1). For example, with -1 saved and "3 - Prod" picked, 3 is saved and the
    ' combobox is locked.
    If Not Me._oBaseCliente.Registry_Srv_Option_Consolidation AndAlso Me._oBaseCliente.Registry_Id_Env_Unique = -1 Then
      'Si pas déjà définit en base 
      Me._oBaseCliente.SauvegarderIDEnvUnique(CInt(Me.cbo_Env_Unique.SelectedKey))
      Me.cbo_Env_Unique.ReadOnly = True
      Me.cbo_Env_Unique.ForeColor = Me.txt_Owner.ForeColor
    End If

    MsgBox(g_Local.GetText(Asy.IdRes, "_#0100", "La mise à jour de la base a été réalisée avec succès."), MsgBoxStyle.Information, "ReflexClient-Administration")
    Return

  End Sub


  Private Sub cbo_Env_Unique_SelectedIndexChanged(ByVal sender As Object, _
                                                  ByVal e As System.EventArgs) Handles cbo_Env_Unique.SelectedIndexChanged
  End Sub


#End Region

#End Region

#Region "Gestion des verrous"
  ''' <summary>
  ''' Lock removal takes two steps: the button is enabled only while the confirmation box is ticked.
  ''' </summary>
  Private Sub chk_SupprLock_CRM_CheckedChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles chk_SupprLock_CRM.CheckedChanged
    Me.btn_SupprLock_CRM.Enabled = Me.chk_SupprLock_CRM.Checked
  End Sub

#Region "Evènements"
  Private Sub btn_SupprLock_CRM_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles btn_SupprLock_CRM.Click
    Me.RemoveLock_CRM_Lancement()
  End Sub


#End Region
#End Region

#Region "Vérification et Compactage Base Cliente"
#Region "Evènements"

  Private Sub btn_CompacterBase_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles btn_CompacterBase.Click
    Me.Compacter_Lancement()
  End Sub

  Private Sub btn_VerifierBaseClient_Click(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) Handles btn_VerificationBaseCliente.Click
    Me.Verification_Client_Lancement()
  End Sub

  ''' <summary>
  ''' Ticking the verification checkbox is what enables the repair button.
  ''' </summary>
  Private Sub chk_ReparationBaseCliente_CheckedChanged(ByVal sender As System.Object, _
                                                       ByVal e As System.EventArgs) Handles chk_VerificationBaseCliente.CheckedChanged
    Me.btn_ReparationBaseCliente.Enabled = Me.chk_VerificationBaseCliente.Checked
  End Sub

  Private Sub btn_ReparationBaseCliente_Click(ByVal sender As Object, _
                                              ByVal e As System.EventArgs) Handles btn_ReparationBaseCliente.Click
    Me.Reparation_Client_Lancement()
  End Sub
#End Region
#End Region

#Region "Filtres divers"
  ''' <summary>
  ''' All five category checkboxes share this handler; once loading has finished, each change
  ''' reapplies the filter to the loaded tables without querying again.
  ''' </summary>
  Private Sub chk_FiltreTable_x_CheckedChanged(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) Handles chk_FiltreTableTech.CheckedChanged, _
                                                                                    chk_FiltreTableSys.CheckedChanged, _
                                                                                    chk_FiltreTableParam.CheckedChanged, _
                                                                                    chk_FiltreTableData.CheckedChanged, _
                                                                                    Chk_FiltreTableCube.CheckedChanged
    If Me._FormulaireCharge Then Me.Table_Filtrer_Liste()
  End Sub

  ''' <summary>
  ''' Enter in the key box reloads at once, without waiting for validation and without checking
  ''' _FormulaireCharge.
  ''' </summary>
  Private Sub txt_FiltreModif_x_KeyPress(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FiltreModifCleTable.KeyPress
    If _
        e.KeyChar.Equals(ChrW(CShort(Keys.Enter))) Then
      Me.Modif_Charger_liste()
    End If
  End Sub

  Private Sub btn_RechercherModif_x_Click(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles btn_RechercherModifCle.Click
    Me.Modif_Charger_liste()
  End Sub

  ''' <summary>
  ''' An emptied key box becomes 0 through Val in Modif_Charger_liste.
  ''' </summary>
  Private Sub btn_InitRechercherModifCle_Click(ByVal sender As Object, _
                                               ByVal e As System.EventArgs) Handles btn_InitRechercherModifCle.Click
    Me.txt_FiltreModifCleTable.BoxText = ""
    Me.Modif_Charger_liste()
  End Sub

#End Region

#Region "Impression"

  ''' <summary>
  ''' Both print buttons open a preview of the same document; PrintDocument1_PrintPage decides the
  ''' content from the selected tab.
  ''' </summary>
  Private Sub btn_StatsImprimer_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles btn_StatsImprimer.Click
    Me._Win_Print.Ouvrir_Apercu()
  End Sub

  Private Sub btn_TablesImprimer_Click(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles btn_TablesImprimer.Click
    _Win_Print.Ouvrir_Apercu()
  End Sub

  ''' <summary>
  ''' Each page starts a new page on the helper, prints the Stats data boxes or the Tables grid
  ''' according to the selected tab, and always ends with the footer, so any other tab prints only
  ''' the footer.
  ''' </summary>
  Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
                                       ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
    _Win_Print.NewPage()
    If Me.Ongr_AdminClient.SelectedTab Is Me.ong_Stats Then
      Me.Impression_Stats(e)
    ElseIf Me.Ongr_AdminClient.SelectedTab Is Me.ong_Tables Then
      Me.gri_ListeTables.PrintPage(e)
    End If
    _Win_Print.Imprimer_bas_page(e)
  End Sub

  ''' <summary>
  ''' The offset moves the Stats controls so that txt_InfoSize's left edge lands on the left margin
  ''' and txt_InfoSize_Data's top lands 50 units below the top margin: with margins at 100 and that
  ''' top at 40, Y becomes 110 and the top prints at 150. The Files grid is then printed at a height
  ''' of 300 with the same X offset.
  ''' </summary>
  Private Sub Impression_Stats(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
    Dim oPt As Point = Nothing

    _Win_Print.Imprimer_Titre(e, Me.ong_Stats.Text)

    oPt.X = e.MarginBounds.X - Me.txt_InfoSize.Left
    oPt.Y = e.MarginBounds.Y - Me.txt_InfoSize_Data.Top + 50

    Me._oVSCtlManager.Imprimer_Controles_DataBox(e, Me.ong_Stats.Controls, oPt, False)

    Me.gri_ListeFichiers.PrintFrame(e, New Point(oPt.X, 300), 20)
  End Sub

#End Region

End Class
