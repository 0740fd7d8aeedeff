Imports System.Data
Imports CalreVo.Controls
Imports ReflexClient.Common
Imports ReflexClient.AppLayer

Partial Public Class frmAdminParam
    Inherits System.Windows.Forms.Form

    ' Information de la table courante 
    Dim _oBag As Common.claBag
    ''' <summary>
    ''' Dataset shown in gri_Param. For the environment table it is the same object as ds_ListeEnv.
    ''' Otherwise it comes from one of the application objects below. Param_Recharger_Dataset
    ''' refills it in place, so the grid stays bound to the same first table between reloads.
    ''' </summary>
    Dim ds_ListeParam As DataSet            ' Ds des tables de la grille
    ''' <summary>
    ''' Filled by Param_Charger_Environnement and again by Param_Recharger_Dataset when the
    ''' environment table is reloaded. The grid shares this object when it shows environments, so
    ''' edits made through the grid change this list directly.
    ''' </summary>
    Dim ds_ListeEnv As dsEnv0               ' Liste des environnements
    ''' <summary>
    ''' Independent copy of ds_ListeEnv bound to cbo_env. Grid edits and refills of ds_ListeEnv do
    ''' not move the combo. It is copied again each time Param_Charger_Environnement runs.
    ''' </summary>
    Dim ds_CboEnv As dsEnv0                 ' Dataset du Combo d'Envs
    ''' <summary>
    ''' Bound to cbo_Filtre for the tables that need a parent value before their rows can be listed.
    ''' Param_Charger_cbo_Filtre reassigns it. The metadata tab case binds the combo to another
    ''' table instead.
    ''' </summary>
    Dim ds_Filtre As DataSet                ' Dataset du Combo de Filtres
    ''' <summary>
    ''' Filled by Maintenance_Charger_liste_traitement and read through dv_ListeTraitement, never
    ''' directly by the grid.
    ''' </summary>
    Dim ds_ListeTraitement As dsTraitement0 ' Dataset de la table des traitements

    ''' <summary>
    ''' Built once by Param_Charger_Listes and bound to lis_Param1. Row positions match list
    ''' positions, which is why Param_Charger_grille_1 can index Rows with SelectedIndex.
    ''' </summary>
    Dim dt_TableParam1 As DataTable         ' Collection des Param 1 : Table générique sans env
    ''' <summary>
    ''' Same layout as dt_TableParam1, bound to lis_Param2 and indexed the same way by
    ''' Param_Charger_grille_2.
    ''' </summary>
    Dim dt_TableParam2 As DataTable         ' Collection des Param 2 : Table générique avec env
    ''' <summary>
    ''' Filtered and sorted view bound to the grid on the maintenance tab. Grid row indices on that
    ''' tab are positions in this view, not in the underlying table.
    ''' </summary>
    Dim dv_ListeTraitement As DataView      ' Vue qui filtre la table des traitements

    ''' <summary>
    ''' The application objects below are rebuilt for the selected environment in
    ''' Param_Charger_Environnement and cbo_Env_SelectedIndexChanged. Every load, reload and save on
    ''' the first two tabs goes through them, so they must match cbo_env before any grid is loaded.
    ''' </summary>
    Dim _App_Cache As claAppCache
    Dim _App_Generique As claAppGenerique
    Dim _App_Geo As claAppGeo
    Dim _App_MetaConfig As claAppMetaConfig
    Dim _App_OpportConfig As claAppOpportConfig
    Dim _App_Env As claAppEnv
    ''' <summary>
    ''' Created only by Param_Definir_Si_Env_importable_ERP when every ERP check passes, otherwise
    ''' set to Nothing. It is only used after _Flag_Env_Importable_ERP has been tested.
    ''' </summary>
    Dim _oBaseERP As claAppBaseCRMERP

    ''' <summary>
    ''' Chooses the loader in Param_Charger_Dataset, the reloader in Param_Recharger_Dataset and the
    ''' deletion path in Param_Supprimer. It is only updated when Param_Charger_cbo_Filtre accepts
    ''' the selected table.
    ''' </summary>
    Dim _Id_Table_Grille As eSchemaTable    ' la table affichée dans la grille
    ''' <summary>
    ''' Recomputed by Param_Charger_grille. It is true when the table has a num_ordre column and is
    ''' not crmp_scenario_det. It enables the move and reorder buttons and the renumbering done
    ''' after a logical deletion.
    ''' </summary>
    Dim _Flag_Table_Ordonnee As Boolean = False   ' la table affichée dans la grille a une colonne num_ordre

    ''' <summary>
    ''' Name of the parent column that cbo_Filtre selects. It is handed to the entry form.
    ''' Param_RAZ_cbo_Filtre clears it, and Param_Nouveau checks its length to decide whether to
    ''' restore the filter selection.
    ''' </summary>
    Dim _Column_Filtre As String = ""
    ''' <summary>
    ''' Set by Param_Charger_grille to the first displayed column whose name starts with lib_ or
    ''' objet. Deletion messages and the replacement picker read the label of a row from this
    ''' column.
    ''' </summary>
    Dim _ColumnName_Libelle As String       ' La colonne libelle = 1ère colonne lib_
    ''' <summary>
    ''' Starting position that Param_Deplacer_Ordre compares with the requested position to decide
    ''' the direction of a move.
    ''' </summary>
    Dim _Num_Ordre_Original As Integer = -1
    ''' <summary>
    ''' This flag and the next two are always written together by
    ''' Param_Definir_Si_Suppression_Autorisee from the table name. Both the delete button state and
    ''' Param_Supprimer_Logiquement_Element_Table read them.
    ''' </summary>
    Dim _Flag_Suppression_Autorisee As Boolean = False
    Dim _Flag_Remplacer_par_Autre_Id As Boolean = False
    Dim _Flag_Remplacer_par_Id_0_Autorise As Boolean = False
    ''' <summary>
    ''' Recomputed on each grid load by scanning column 0 for the value "0". It changes how many
    ''' rows must remain before a deletion with replacement is allowed.
    ''' </summary>
    Dim _Flag_Id_0_Existe As Boolean = False
    ''' <summary>
    ''' Set by every successful save, order change, import or treatment creation.
    ''' Termine_Administration_Parametres passes it to the synchronisation object when the form
    ''' closes.
    ''' </summary>
    Dim _Flag_Modification_Effectuee As Boolean = False
    ''' <summary>
    ''' Set after a manual treatment is created in this form. Until then the manual list keeps
    ''' Modify and Delete disabled.
    ''' </summary>
    Dim _Flag_Traitement_Manuel_Cree As Boolean = False
    ''' <summary>
    ''' Written by Param_Definir_Si_Env_importable_ERP. It gates both ERP import and the display of
    ''' cod_erp columns for tables other than environments.
    ''' </summary>
    Dim _Flag_Env_Importable_ERP As Boolean = False
    ''' <summary>
    ''' Guard for the SelectedIndexChanged handlers. Loaders set it to False while they change
    ''' selections programmatically, so the handlers return at once instead of reloading
    ''' recursively.
    ''' </summary>
    Dim _FormulaireCharge As Boolean = False
    Dim _ToolTip As New System.Windows.Forms.ToolTip()
    ''' <summary>
    ''' True once Formulaire_Configurer has started the administration session. It is set back to
    ''' False when the session failed to start, so that OnClosing does not try to end a session that
    ''' never began.
    ''' </summary>
    Dim _Debute_Administration_Parametres_OK As Boolean


#Region "Constructeurs & Destructeurs"
    ''' <summary>
    ''' Builds the designer controls and then resets the application objects. Real loading waits for
    ''' Formulaire_Configurer, which must be called before ShowDialog.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because it configures the tooltip and fields that the
        ' designer code does not create.
        Formulaire_Initialiser()
    End Sub


#End Region


#Region "Ev du formulaires"
    '--------------------------------------------------------------------------------
    ' Fermeture du formulaire
    '--------------------------------------------------------------------------------
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Ending the session sends _Flag_Modification_Effectuee to the synchronisation object and
        ' shows the progress window. It is skipped when the session never started.
        If _Debute_Administration_Parametres_OK Then
            Termine_Administration_Parametres()
        End If
        ' Detaches the cell-format handlers from the current grid column styles before the form
        ' goes away.
        gri_param_Deconnecter_Evenements()
    End Sub

    '--------------------------------------------------------------------------------
    ' Action d'une touche de clavier sur Form
    '--------------------------------------------------------------------------------
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape closes the form through the normal Close path, so OnClosing still ends the
        ' administration session.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then Close()
    End Sub

#End Region

#Region "Initialisation du formulaires"
    ''' <summary>
    ''' Sets the tooltip behaviour used by gri_Param_LeftClick and clears the environment-bound
    ''' application objects until an environment is chosen.
    ''' </summary>
    Private Sub Formulaire_Initialiser()
        _ToolTip.AutomaticDelay = 300
        _ToolTip.ShowAlways = True

        _App_Cache = Nothing
        _App_Generique = Nothing
        _App_Geo = Nothing
        _App_MetaConfig = Nothing
        _App_OpportConfig = Nothing
        ' Creates the environment dataset empty so that Param_Charger_Environnement has an object
        ' to fill.
        ds_ListeEnv = New dsEnv0
    End Sub

#End Region

#Region "Configuration du formulaires"
    '-------------------------------------------------------------------------------------
    '  Configuration du formulaire après son instanciation et avant Showdialog
    '-------------------------------------------------------------------------------------
    Public Function Formulaire_Configurer(p_oBag As Common.claBag) As Boolean

        ' Defaults to success. Only a failed session start below returns False, after the form has
        ' been closed.
        Formulaire_Configurer = True

        ' The bag is kept for the whole form lifetime. It is passed to every application object
        ' and child form created later.
        _oBag = p_oBag
        _App_Env = New claAppEnv(_oBag)
        ' Set before the session start so that the flag exists for OnClosing. It is reset to False
        ' on failure before Close is called.
        _Debute_Administration_Parametres_OK = True

        ' Localises captions before any list is built, since the lists and the grid reuse the same
        ' resource lookup.
        Formulaire_Localiser()

        ' On failure the form closes itself and returns False. The caller must therefore check the
        ' result before calling ShowDialog.
        If Debute_Administration_Parametres() = False Then
            _Debute_Administration_Parametres_OK = False
            Close()
            Return False
        End If

        ' Rebuilds the tab collection from scratch with layout suspended. The maintenance tab is
        ' added only when the user holds the administration privilege.
        With ongr_Param
            .SuspendLayout()
            .TabPages.Clear()
            .TabPages.Add(ong_Param1)
            .TabPages.Add(ong_Param2)
            If _oBag.UserInfo.Privilege.Get(ePrivilege.eAdministration) Then
                .TabPages.Add(ong_Param3)
            End If
            .SelectedTab = ong_Param1
            .ResumeLayout()
        End With

        ' Order matters here. The lists must exist before the grid reads lis_Param1. The
        ' environment load creates the application objects that Param_Charger_grille_1 uses to
        ' fetch data.
        Param_Charger_Listes()              ' Charger les listes

        Param_Charger_Environnement()       ' Charger les paramètres des environnements
        ' Param_Charger_Environnement has just set _FormulaireCharge to True, and this call turns
        ' it off again while the first grid loads.
        Param_Charger_grille_1()            ' Charger la grille 1

        ' From here on, selection changes made by the user trigger reloads through the event
        ' handlers.
        _FormulaireCharge = True

    End Function

    '--------------------------------------------------------------------------------
    '   Localiser le formulaire
    '--------------------------------------------------------------------------------
    Private Sub Formulaire_Localiser()
        ' Each caption is fetched by resource key with a fallback text, using the same lookup as
        ' the rest of the form.
        Text = g_Local.GetText(Asy.IdRes, "_#0300", "Administration des listes de paramètres")
        ong_Param1.Text = g_Local.GetText(Asy.IdRes, "_#0427", "Général")
        ong_Param2.Text = g_Local.GetText(Asy.IdRes, "_#0480", "Par environnement")
        ong_Param3.Text = g_Local.GetText(Asy.IdRes, "_#0486", "Maintenance")

        lbl_Titre_Param1.Text = g_Local.GetText(Asy.IdRes, _
            "_#0428", "Paramètres généraux indépendants de l'environnement.") & _
            " :"
        lbl_Titre_Param2.Text = g_Local.GetText(Asy.IdRes, _
            "_#0429", "Paramètres pour l'environnement") & " :"
        lbl_Titre_Param3.Text = g_Local.GetText(Asy.IdRes, _
            "_#1387", "Actions de maintenance") & " :"

        btn_OK.Text = g_Local.GetText(Asy.IdRes, "_#0409", "Terminer")
        btn_ImportERP_2.Text = g_Local.GetText(Asy.IdRes, "_#0482", "Importer depuis l'ERP") & " ..."
        btn_ts_Param_Nouveau.ToolTipText = g_Local.GetText(Asy.IdRes, "_#2039", "Ajouter un paramètre")
        btn_ts_Param_Modifier.ToolTipText = g_Local.GetText(Asy.IdRes, "_#2040", "Modifier un paramètre")
        btn_ts_Param_Supprimer.ToolTipText = g_Local.GetText(Asy.IdRes, "_#2041", "Supprimer un paramètre")
        btn_ts_Param_Monter.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1257", "Monter d'une ligne")
        btn_ts_Param_Descendre.ToolTipText = g_Local.GetText(Asy.IdRes, "_#1273", "Descendre d'une ligne")
        btn_ts_Param_Ordonner.ToolTipText = g_Local.GetText(Asy.IdRes, "_#2042", "Réordonner la liste")

    End Sub

    ''' <summary>
    ''' Shared column-header lookup also used outside this form. p_FormDetail chooses between the
    ''' readable label and the "Id ..." form for id_service, id_etat_action, id_priorite and
    ''' id_etape_vente. Unknown columns fall back to "Identifiant" for id_ prefixes, "Libellé" for
    ''' lib_ prefixes, or the raw column name.
    ''' </summary>
    Public Shared Function Formulaire_Get_Lib_Colonne(p_ColumnName As String, p_FormDetail As Boolean) As String

        Select Case p_ColumnName
            Case "num_ordre" : Return g_Local.GetText(Asy.IdRes, "_#0483", "Ordre")
            Case "cod_erp" : Return g_Local.GetText(Asy.IdRes, "_#0484", "Code ERP")
            ' In the grid (p_FormDetail False) the key column shows "Id Service". In the detail
            ' form the same column is labelled "Service".
            Case "id_service" : If p_FormDetail Then Return g_Local.GetText(Asy.IdRes, "_#0237", "Service") Else Return g_Local.GetText(Asy.IdRes, "_#0485", "Id Service")
            Case "cod_naf_division" : Return g_Local.GetText(Asy.IdRes, "_#0228", "Division NAF")
            Case "cod_naf" : Return g_Local.GetText(Asy.IdRes, "_#0487", "Code NAF")
            Case "cod_pays" : Return g_Local.GetText(Asy.IdRes, "_#0488", "Code pays")
            Case "code_postal" : Return g_Local.GetText(Asy.IdRes, "_#0489", "Code postal")
            Case "ville" : Return g_Local.GetText(Asy.IdRes, "_#0022", "Ville")
            Case "nb_jours_echeance" : Return g_Local.GetText(Asy.IdRes, "_#0490", "Nb jours avant échéance")
            Case "id_etat_action" : If p_FormDetail Then Return g_Local.GetText(Asy.IdRes, "_#0491", "Etat action") Else Return g_Local.GetText(Asy.IdRes, "_#0492", "Id Etat action")
            Case "recu" : Return g_Local.GetText(Asy.IdRes, "_#0493", "Reçu")
            Case "id_priorite" : If p_FormDetail Then Return g_Local.GetText(Asy.IdRes, "_#0494", "Priorité") Else Return g_Local.GetText(Asy.IdRes, "_#0495", "Id Priorité")
            Case "objet" : Return g_Local.GetText(Asy.IdRes, "_#0129", "Objet")
            Case "categorie" : Return g_Local.GetText(Asy.IdRes, "_#0277", "Catégorie")
            Case "sous_categorie" : Return g_Local.GetText(Asy.IdRes, "_#0496", "Sous-catégorie")
            Case "nb_jour_action" : Return g_Local.GetText(Asy.IdRes, "_#0497", "Nb jours avant réalisation")
            Case "code_couleur" : Return g_Local.GetText(Asy.IdRes, "_#0498", "Code couleur")
            Case "id_etape_vente" : If p_FormDetail Then Return g_Local.GetText(Asy.IdRes, "_#0128", "Etape de vente") Else Return g_Local.GetText(Asy.IdRes, "_#0499", "Identifiant")
            Case "num_icone" : Return g_Local.GetText(Asy.IdRes, "_#0727", "Icone")
            Case "cod_env_consolidation" : Return g_Local.GetText(Asy.IdRes, "_#1493", "Code consolidation")
            Case "mots_cles_debut" : Return g_Local.GetText(Asy.IdRes, "_#2090", "Le titre commence par")
            Case "mots_cles_milieu" : Return g_Local.GetText(Asy.IdRes, "_#2091", "Le titre contient")
            Case "mots_cles_fin" : Return g_Local.GetText(Asy.IdRes, "_#2092", "Le titre se termine par")
            ' The prefix tests apply only when no explicit case matched. For example "lib_pays"
            ' returns the generic label, while "code_postal" matches its own case above.
            Case Else
                If p_ColumnName.StartsWith("id_") Then
                    Return g_Local.GetText(Asy.IdRes, "_#0499", "Identifiant")
                ElseIf p_ColumnName.StartsWith("lib_") Then
                    Return g_Local.GetText(Asy.IdRes, "_#0092", "Libellé")
                Else
                    ' Columns with no known name and no recognised prefix show their database name
                    ' unchanged.
                    Return p_ColumnName
                End If
        End Select

    End Function

#End Region

#Region "Chargement des données de la grille de Paramètre"
    '--------------------------------------------------------------------------------
    '   Charger les environnements et les applications associées
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_Environnement()
        ' Turned off so that setting SelectedIndex on cbo_env below does not run
        ' cbo_Env_SelectedIndexChanged. This method builds the application objects itself instead.
        _FormulaireCharge = False

        ' Refills the shared environment dataset. The combo then gets a fresh copy of it.
        _App_Env.Fill_Liste_Env(ds_ListeEnv, False)
        ' Copying keeps the combo's data apart from ds_ListeEnv, which the grid may edit when it
        ' shows the environment table.
        ds_CboEnv = ds_ListeEnv.Copy
        With cbo_env
            .DataSource = ds_CboEnv.crmp_env
            .DisplayMember = "lib_env"
            .ValueMember = "id_env"

            ' With no environment the per-environment tab is disabled. The application objects are
            ' then built for environment 0, and no opportunity configuration object or ERP link
            ' exists.
            If ds_CboEnv.crmp_env.Rows.Count = 0 Then
                ong_Param2.Enabled = False

                ' Environment id 0 is passed so that the general tab can still load and save
                ' tables that do not depend on an environment.
                _App_Generique = New claAppGenerique(0, g_WinUser.Id_User)
                _App_Cache = New claAppCache(0, _oBag.UserInfo, False)
                _App_Geo = New claAppGeo(0)
                _App_MetaConfig = New claAppMetaConfig(_oBag, 0, CType(0, eSchemaTable))
                _App_OpportConfig = Nothing

                _Flag_Env_Importable_ERP = False
            Else
                ong_Param2.Enabled = True
                .SelectedIndex = 0   ' Positionnement sur le 1er env

                _App_Generique = New claAppGenerique(cbo_env.SelectedValueMember, g_WinUser.Id_User)
                _App_Cache = New claAppCache(cbo_env.SelectedValueMember, _oBag.UserInfo, False)
                _App_Geo = New claAppGeo(cbo_env.SelectedValueMember)
                _App_MetaConfig = New claAppMetaConfig(_oBag, cbo_env.SelectedValueMember, CType(0, eSchemaTable))
                _App_OpportConfig = New claAppOpportConfig(_oBag, cbo_env.SelectedValueMember)

                ' Decides whether the selected environment can talk to an ERP base. The result
                ' feeds the cod_erp column display and the import button.
                Param_Definir_Si_Env_importable_ERP()
            End If
        End With
        ' Hides cancelled rows from cached and geographic lists, whichever branch created the
        ' objects.
        _App_Cache.VoirAnnules = False
        _App_Geo.VoirAnnules = False

        ' Re-enables the selection handlers once the combo and the application objects agree.
        _FormulaireCharge = True
    End Sub

    '--------------------------------------------------------------------------------
    '   Chargement des listes de table
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_Listes()
        ' Both list tables are rebuilt each time, with an id column typed Byte. Each eSchemaTable
        ' value stored in them must therefore lie between 0 and 255.
        dt_TableParam1 = New DataTable
        dt_TableParam2 = New DataTable
        dt_TableParam1.Columns.Add("id", System.Type.GetType("System.Byte"))
        dt_TableParam1.Columns.Add("libelle", System.Type.GetType("System.String"))
        dt_TableParam2.Columns.Add("id", System.Type.GetType("System.Byte"))
        dt_TableParam2.Columns.Add("libelle", System.Type.GetType("System.String"))

        With dt_TableParam1
            Dim dr_ListeTable As DataRow
            .Clear()

            dr_ListeTable = .NewRow
            ' The environment table is the one entry of the general list that does not depend on
            ' the admin-only option, so lis_Param1 is never empty.
            dr_ListeTable.Item("id") = eSchemaTable.envir
            dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0220", "Environnement")
            .Rows.Add(dr_ListeTable)

            ' Most reference tables are offered only when the admin-only option is on. Without it,
            ' the general list contains the environment entry alone.
            If g_WinUser.Option_CRM_Acceder_Admin_Uniquement Then
                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.service
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0237", "Service")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.service_relation
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0017", "Relation")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.opportamb
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0221", "Ambiance")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.opportscore1
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0222", "Score financier")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.socgrptypeetab
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0081", "Type d'établissement")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.opportclore
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0225", "Motif cloture opportunité")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.opportniveauconcurre
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0226", "Niveau concurrence")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.opportniveauinteret
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0227", "Niveau intérêt produit/service")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.naf_Division
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0228", "Division NAF")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.naf
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0229", "NAF")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.pays
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0230", "Pays")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.Nationalite
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0033", "Nationalité")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.meta_onglet
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#1931", "Onglets pour métadonnées")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.meta_list
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0301", "Listes pour métadonnées")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.meta_list_elt
                ' The "> " prefix only changes the display text. It places this child list under
                ' the lists table, and its grid needs a parent list chosen in cbo_Filtre.
                dr_ListeTable.Item("libelle") = "> " & g_Local.GetText(Asy.IdRes, "_#0302", "Eléments des listes pour métadonnées")
                .Rows.Add(dr_ListeTable)
            End If

        End With

        With dt_TableParam2
            .Clear()

            ' Civilité, Titre and Forme juridique come first and depend on the admin-only option.
            ' Param_Agencer_Boutons_Grille notes that these three lists are shared by all
            ' environments.
            If g_WinUser.Option_CRM_Acceder_Admin_Uniquement Then
                Dim dr_ListeTable As DataRow
                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.Civilite
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0052", "Civilité")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.Titre
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0028", "Titre")
                .Rows.Add(dr_ListeTable)

                dr_ListeTable = .NewRow
                dr_ListeTable.Item("id") = eSchemaTable.soceste
                dr_ListeTable.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0234", "Forme juridique")
                .Rows.Add(dr_ListeTable)

            End If

            ' Commercial and Correspondant interne are added whatever the option, so lis_Param2
            ' always has at least these rows.
            Dim dr_TableParam2 As DataRow
            dr_TableParam2 = .NewRow
            dr_TableParam2.Item("id") = eSchemaTable.commercial
            dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0239", "Commercial")
            .Rows.Add(dr_TableParam2)

            dr_TableParam2 = .NewRow
            dr_TableParam2.Item("id") = eSchemaTable.utilisat
            dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0240", "Correspondant interne")
            .Rows.Add(dr_TableParam2)

            If g_WinUser.Option_CRM_Acceder_Admin_Uniquement Then

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.soccatjuridi
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0232", "Catégorie société")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.secteuractivite
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0236", "Secteur d'activité")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.secteurGeo
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0241", "Secteur géographique")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.opportorigin
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0235", "Origine contact")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.devisModeReglement
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#1094", "Mode de règlement")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.devisEcheance
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0362", "Echéance")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.devisValidite
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#1095", "Validité")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.opportetat
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0233", "Dernier état société")
                .Rows.Add(dr_TableParam2)

            End If

            ' The memo category is also added unconditionally, between two option-dependent
            ' groups.
            dr_TableParam2 = .NewRow
            dr_TableParam2.Item("id") = eSchemaTable.pense_bete_categorie
            dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0303", "Catégorie mémo")
            .Rows.Add(dr_TableParam2)

            If g_WinUser.Option_CRM_Acceder_Admin_Uniquement Then

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.rdvtype
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0242", "Type de rendez-vous")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.action_type_tache
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#2093", "Type de tâche")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.action_motif_absence
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#2094", "Motif d'absence")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.opportgamme
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0238", "Ligne de produits")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.opport_famille
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0565", "Famille d'opportunité")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.opportetape
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0128", "Etape de vente")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.scenariovente
                dr_TableParam2.Item("libelle") = g_Local.GetText(Asy.IdRes, "_#0223", "Scénario de vente")
                .Rows.Add(dr_TableParam2)

                dr_TableParam2 = .NewRow
                dr_TableParam2.Item("id") = eSchemaTable.scenariovente_det
                ' Detail rows of a sales scenario, marked with "> " because the grid filters them
                ' by the scenario chosen in cbo_Filtre.
                dr_TableParam2.Item("libelle") = "> " & g_Local.GetText(Asy.IdRes, "_#0224", "Détail scénario de vente")
                .Rows.Add(dr_TableParam2)

            End If

        End With

        ' Chargement Liste1
        With lis_Param1
            ' SelectedIndex is set while _FormulaireCharge is still False, so
            ' lis_Param1_SelectedIndexChanged returns without loading a grid.
            .DataSource = dt_TableParam1
            .DisplayMember = ("libelle")
            .ValueMember = ("id")
            .SelectedIndex = 0
        End With

        ' Chargement Liste2
        With lis_Param2
            ' Index 0 always exists because the Commercial row is added unconditionally.
            .DataSource = dt_TableParam2
            .DisplayMember = ("libelle")
            .ValueMember = ("id")
            .SelectedIndex = 0
        End With

        ' Chargement Liste3
        With lis_Param3
            ' Order matters: Maintenance_Filtrer_Liste_Traitement treats index 0 as automatic
            ' treatments and any other index as manual ones.
            .Items.Add(g_Local.GetText(Asy.IdRes, "_#0755", "Requêtes automatiques"))
            .Items.Add(g_Local.GetText(Asy.IdRes, "_#0756", "Requêtes manuelles"))
            .SelectedIndex = 0
        End With

    End Sub

    '--------------------------------------------------------------------------------
    '   La grille 1 a été sélectionnée
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_grille_1()
        ' Blocks the list, filter and tab handlers while the filter combo and the grid are
        ' rebuilt.
        _FormulaireCharge = False

        Dim dr_Table As DataRow
        ' Reads the row behind the selected item directly from the bound table. This relies on
        ' dt_TableParam1 being unsorted, so list and table positions match.
        dr_Table = CType(lis_Param1.DataSource, DataTable).Rows(lis_Param1.SelectedIndex)

        ' When the parent filter cannot be filled (for example no NAF division exists yet), the
        ' grid, its title and _Id_Table_Grille stay on the previous table.
        If Param_Charger_cbo_Filtre(dr_Table.Item("id")) Then
            ' The displayed table changes only after the filter is ready, because
            ' Param_Charger_Dataset reads the filter's selected value.
            _Id_Table_Grille = CType(dr_Table.Item("id"), eSchemaTable)
            lbl_ts_Param_Titre.Text = dr_Table.Item("libelle")
            Param_Charger_Dataset()
            Param_Charger_grille()
            ' Buttons are recomputed after the grid load, because that load sets
            ' _Flag_Table_Ordonnee and _Flag_Id_0_Existe.
            Param_Agencer_Boutons_Grille()
        End If
        ' Set even when the filter load failed, so the user can pick another list.
        _FormulaireCharge = True
    End Sub

    '--------------------------------------------------------------------------------
    '   La grille 2 a été sélectionnée
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_grille_2()
        ' Same sequence as Param_Charger_grille_1, but reading the per-environment list. The
        ' environment in cbo_env decides which data the application objects return.
        _FormulaireCharge = False

        Dim dr_Table As DataRow
        dr_Table = CType(lis_Param2.DataSource, DataTable).Rows(lis_Param2.SelectedIndex)

        ' Returns False for a child table whose parent list is empty. In that case the previous
        ' grid stays in place.
        If Param_Charger_cbo_Filtre(dr_Table.Item("id")) Then
            _Id_Table_Grille = CType(dr_Table.Item("id"), eSchemaTable)
            lbl_ts_Param_Titre.Text = dr_Table.Item("libelle")
            Param_Charger_Dataset()
            Param_Charger_grille()
            Param_Agencer_Boutons_Grille()
        End If

        ' Turned back on in every case, because the early-failure path also needs the handlers
        ' afterwards.
        _FormulaireCharge = True
    End Sub

    ' -------------------------------------------------------------------------------
    '   Charger le ComboBox de Filtre 
    '       - Appelé pour chaque modification de sélection dans ong_Param1/2
    '       - retourne False, si l'utilisateur ne peut pas accèder à la grille (pas de donnée associés au filtre)
    ' -------------------------------------------------------------------------------
    Private Function Param_Charger_cbo_Filtre(p_Id_Table As Integer) As Boolean
        ' Starts as accessible. Only the empty-parent checks below set it to False.
        Param_Charger_cbo_Filtre = True

        ' Four tables need a parent value. NAF needs a division, scenario detail needs a scenario,
        ' metadata tabs need a context table, and metadata list elements need a list. Every other
        ' table clears the combo.
        Select Case p_Id_Table
            Case eSchemaTable.naf ' filtre par Division NAF
                Dim ds_NafDivision As New dsNafDivision0
                _App_Cache.Fill_Liste_NafDivision(ds_NafDivision)
                ' No division means no NAF code can be listed. The user is warned and the table is
                ' refused.
                If ds_NafDivision.Tables(0).Rows.Count = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0304", "Il n'existe pas encore de Division Naf"), MsgBoxStyle.Critical, "")
                    Param_Charger_cbo_Filtre = False
                Else
                    ds_Filtre = ds_NafDivision
                    With cbo_Filtre
                        _Column_Filtre = "cod_naf_division"
                        .LabelText = g_Local.GetText(Asy.IdRes, "_#0228", "Division NAF") & " :"
                        .DataSource = ds_Filtre.Tables(0)
                        .DisplayMember = "lib_naf_division"
                        .ValueMember = "cod_naf_division"
                        .Visible = True
                        ' Setting the index here does not trigger a reload, because the caller has
                        ' set _FormulaireCharge to False.
                        .SelectedIndex = 0
                    End With
                End If
            Case eSchemaTable.scenariovente_det
                Dim ds_ScenarioVente As DataSet
                ' Works on a copy of the cached scenario dataset, so binding the combo does not
                ' disturb the cache.
                ds_ScenarioVente = _App_Cache.ds_ScenarioVent.Copy
                If ds_ScenarioVente.Tables(0).Rows.Count = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0305", "Il n'existe pas encore de Scénario de vente"), MsgBoxStyle.Critical, "")
                    Param_Charger_cbo_Filtre = False
                Else
                    ds_Filtre = ds_ScenarioVente
                    With cbo_Filtre
                        _Column_Filtre = "id_scenario_vente"
                        .LabelText = g_Local.GetText(Asy.IdRes, "_#0223", "Scénario de vente") & " :"
                        .DataSource = ds_Filtre.Tables(0)
                        .DisplayMember = "lib_scenario_vente"
                        .ValueMember = "id_scenario_vente"
                        .Visible = True
                        .SelectedIndex = 0
                    End With
                End If

            ' The metadata-tab case reads dt_Contexte and has no empty check. The combo is bound
            ' whatever that table holds.
            Case eSchemaTable.meta_onglet
                With cbo_Filtre
                    _Column_Filtre = "id_table"
                    .LabelText = g_Local.GetText(Asy.IdRes, "_#1932", "Onglets de la fiche") & " :"
                    .DataSource = _App_MetaConfig.dt_Contexte
                    .DisplayMember = "libelle"
                    .ValueMember = "id"
                    .Visible = True
                    .SelectedIndex = 0
                End With

            Case eSchemaTable.meta_list_elt
                Dim ds_MetaList As DataSet
                ' A copy again, because ds_MetaList is also the dataset shown when the lists table
                ' itself is selected.
                ds_MetaList = _App_MetaConfig.ds_MetaList.Copy
                If ds_MetaList.Tables(0).Rows.Count = 0 Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0306", "Il n'existe pas encore de Liste pour métadonnées"), MsgBoxStyle.Critical, "")
                    Param_Charger_cbo_Filtre = False
                Else
                    ds_Filtre = ds_MetaList
                    With cbo_Filtre
                        _Column_Filtre = "id_meta_list"
                        .LabelText = g_Local.GetText(Asy.IdRes, "_#0307", "Liste métadonnées") & " :"
                        .DataSource = ds_Filtre.Tables(0)
                        .DisplayMember = "lib_meta_list"
                        .ValueMember = "id_meta_list"
                        .Visible = True
                        .SelectedIndex = 0
                    End With
                End If

            ' Tables with no parent: the combo is hidden and _Column_Filtre is cleared.
            Case Else
                Param_RAZ_cbo_Filtre()
        End Select

        ' A refused table leaves the combo hidden and unbound, so a stale parent value cannot be
        ' used by later loads.
        If Param_Charger_cbo_Filtre = False Then
            Param_RAZ_cbo_Filtre()
        End If
    End Function

    ''' <summary>
    ''' Clears the parent column name and unbinds and hides cbo_Filtre. Param_Charger_cbo_Filtre and
    ''' the maintenance tab both use it.
    ''' </summary>
    Private Sub Param_RAZ_cbo_Filtre()

        _Column_Filtre = ""

        With cbo_Filtre
            .LabelText = ""
            .DataSource = Nothing
            .DisplayMember = Nothing
            .ValueMember = Nothing
            .Visible = False
        End With
    End Sub

    '--------------------------------------------------------------------------------
    '   Chargement de la table _id_Table par la méthode Get_Dataset de l'application adaptée
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_Dataset()
        ' Builds ds_ListeParam for _Id_Table_Grille. Filtered tables create a new typed dataset
        ' and fill it for the value selected in cbo_Filtre. Other tables come from the environment
        ' list, the geographic object, the metadata object or the cache.
        Select Case _Id_Table_Grille
            Case eSchemaTable.envir
                ' The grid shares the environment dataset. Deleting or editing environments
                ' changes the list that Param_Charger_Environnement copies for the combo.
                ds_ListeParam = ds_ListeEnv

            ' Geographic tables come from the geographic application object, which was told to
            ' hide cancelled rows.
            Case eSchemaTable.pays, eSchemaTable.commune, eSchemaTable.departement, eSchemaTable.secteurGeo, eSchemaTable.region
                ds_ListeParam = _App_Geo.Get_Dataset(_Id_Table_Grille)

            Case eSchemaTable.naf
                ds_ListeParam = New dsNaf0
                ' cbo_Filtre was positioned on its first division by Param_Charger_cbo_Filtre, so
                ' the first load shows that division's codes.
                _App_Cache.Fill_Liste_Naf_ByDivision(ds_ListeParam, cbo_Filtre.SelectedValueMember)

            Case eSchemaTable.scenariovente_det
                ds_ListeParam = New dsScenarioDet1
                _App_OpportConfig.Fill_Liste_ScenarioDet_ByScenario(ds_ListeParam, cbo_Filtre.SelectedValueMember)

            Case eSchemaTable.meta_onglet
                ds_ListeParam = New dsMetaOnglet0
                _App_MetaConfig.Fill_Liste_Onglets_ByTable(ds_ListeParam, cbo_Filtre.SelectedValueMember, False)

            Case eSchemaTable.meta_list
                ' Uses the metadata object's own dataset, not a copy. Param_Charger_cbo_Filtre
                ' copies it when it needs it as a filter source.
                ds_ListeParam = _App_MetaConfig.ds_MetaList

            Case eSchemaTable.meta_list_elt
                ds_ListeParam = New dsMetaListElt0
                _App_MetaConfig.Fill_Liste_Meta_Elt_ByList(ds_ListeParam, cbo_Filtre.SelectedValueMember, False)

            Case Else
                ' Every remaining table is taken from the cache object for the current
                ' environment.
                ds_ListeParam = _App_Cache.Get_Dataset(_Id_Table_Grille)
        End Select
    End Sub

    ''' <summary>
    ''' Refills the current ds_ListeParam in place after a save or a filter change.
    ''' p_trier_par_libelle asks for label order instead of num_ordre order. Param_Ordonner is the
    ''' caller that passes True.
    ''' </summary>
    Private Sub Param_Recharger_Dataset(p_trier_par_libelle As Boolean)
        Select Case _Id_Table_Grille
            Case eSchemaTable.envir
                _App_Env.Fill_Liste_Env(ds_ListeEnv, False)
                ds_ListeParam = ds_ListeEnv

            Case eSchemaTable.naf
                _App_Cache.Fill_Liste_Naf_ByDivision(ds_ListeParam, cbo_Filtre.SelectedValueMember)

            Case eSchemaTable.scenariovente_det
                _App_OpportConfig.Fill_Liste_ScenarioDet_ByScenario(ds_ListeParam, cbo_Filtre.SelectedValueMember)

            Case eSchemaTable.meta_onglet
                _App_MetaConfig.Fill_Liste_Onglets_ByTable(ds_ListeParam, cbo_Filtre.SelectedValueMember, p_trier_par_libelle)

            Case eSchemaTable.meta_list_elt
                _App_MetaConfig.Fill_Liste_Meta_Elt_ByList(ds_ListeParam, cbo_Filtre.SelectedValueMember, p_trier_par_libelle)

            Case Else
                ' Geographic and metadata-list tables also land here, so their reload goes through
                ' the generic object with either the lib_ prefix or num_ordre as the sort key.
                _App_Generique.Fill_Liste_Generique_Triee(ds_ListeParam, CType(IIf(p_trier_par_libelle, "lib_", "num_ordre"), String))
        End Select
    End Sub

    '--------------------------------------------------------------------------------
    '   Charger la table dans la grille avec le Dataset ds_ListeParam
    '--------------------------------------------------------------------------------
    Private Sub Param_Charger_grille()
        ' Builds the grid column styles for the first table of ds_ListeParam. It counts hidden
        ' columns to size the style array, fills one style per shown column in table order, and
        ' binds the grid last.
        Dim dtb_TableData As DataTable
        Dim dtc_ColData As DataColumn
        Dim i_NbColAffichees As Integer
        Dim lst_colGrille() As VSDataGridTextBoxColumn
        Dim Vtb_TableStyle As New DataGridTableStyle()
        Dim i_NbColStyl As Integer = 1
        Dim flag_Id_Table_ERPable As Boolean
        Dim flag_AfficherColonne As Boolean
        Dim flag_Affichage_Explicite_Obligatoire As Boolean = False

        ' All grid work uses the first table, as do the loaders above.
        dtb_TableData = ds_ListeParam.Tables(0)

        'Init des flags
        flag_Id_Table_ERPable = Param_Definir_Si_Table_Codifiable_ERP()
        _Flag_Table_Ordonnee = False

        ' Compter le nombre de colonnes à ne pas afficher dans la grille => i_NbColStyl
        For Each dtc_ColData In dtb_TableData.Columns
            Select Case dtc_ColData.ColumnName
                Case "annule"
                    i_NbColStyl += 1
                Case "num_ordre"
                    ' on ne compte pas la colonne num_ordre (car pas affichée) 
                    If dtb_TableData.TableName = "crmp_scenario_det" Then

                        ' Scenario detail rows keep their num_ordre hidden, and the table is not
                        ' treated as ordered.
                        i_NbColStyl += 1
                    Else
                        ' Any other table with num_ordre becomes ordered, which enables the move
                        ' and reorder buttons.
                        _Flag_Table_Ordonnee = True
                    End If
                Case "id_env"
                    ' id_env is hidden everywhere except in the environment table, where it is the
                    ' key.
                    If Not dtb_TableData.TableName = "crmp_env" Then
                        i_NbColStyl += 1
                    End If
                Case "soundex_ville"
                    ' on ne compte pas la colonne soundex_ville (car pas affichée) 
                    i_NbColStyl += 1
                Case "id_etape_vente"
                    If dtb_TableData.TableName = "crmp_scenario_det" Then
                        i_NbColStyl += 1
                    End If
                Case "id_scenario_vente"
                    If dtb_TableData.TableName = "crmp_scenario_det" Then
                        i_NbColStyl += 1
                    End If
                Case "cod_sect_naf"
                    If dtb_TableData.TableName = "crmp_naf" Then
                        i_NbColStyl += 1
                    End If
                Case "id_famille_action", "id_table"
                    i_NbColStyl += 1
                Case "id_meta_list"
                    If dtb_TableData.TableName = "crmp_meta_list_elt" Then
                        i_NbColStyl += 1
                    End If
                Case "cod_erp"
                    ' cod_erp is counted as hidden unless the table can be coded for the ERP.
                    If Not flag_Id_Table_ERPable Then i_NbColStyl += 1
            End Select
        Next

        ' Rechercher la présence de la ligne "0 - Aucun XX" 
        _Flag_Id_0_Existe = False
        ' Looks for the reserved row with key 0. Comparing the text of column 0 with "0" works for
        ' both numeric and string keys.
        For Each dtr_Row As DataRow In dtb_TableData.Rows
            If dtr_Row.Item(0).ToString() = "0" Then
                _Flag_Id_0_Existe = True
                Exit For
            End If
        Next

        ' With i_NbColStyl starting at 1, the upper bound is the column count minus hidden columns
        ' minus 1. Example: columns id, lib, num_ordre, annule, cod_erp with no ERP coding give
        ' 1+1+1 = 3, ReDim(2), and three slots for id, lib and num_ordre. Columns hidden only by
        ' the second pass leave their slot unused with width 0.
        ReDim lst_colGrille(dtb_TableData.Columns.Count - i_NbColStyl)

        ' Initialiser le tableau lst_colGrille
        For i_NbColAffichees = 0 To lst_colGrille.GetUpperBound(0)
            ' Créer les objet DataGridColumnStyle
            lst_colGrille(i_NbColAffichees) = New VSDataGridTextBoxColumn(i_NbColAffichees)

            ' Par défaut la colonne est cachée
            lst_colGrille(i_NbColAffichees).Width = 0

            ' Initialiser les attributs génériques de DataGridColumnStyle 
            AddHandler lst_colGrille(i_NbColAffichees).CellFormat, AddressOf Gri_Param_FormatterCellules
        Next i_NbColAffichees

        ' Initialiser la table de colonne avec le style des colonnes lst_colGrille
        With gri_Param
            ' The old styles are dropped first. The new style is attached to the grid before it is
            ' filled.
            .TableStyles.Clear()
            .TableStyles.Add(Vtb_TableStyle)
        End With
        With Vtb_TableStyle
            .GridColumnStyles.AddRange(lst_colGrille)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            ' The mapping name must equal the bound table's name, otherwise the grid ignores this
            ' style.
            .MappingName = dtb_TableData.TableName
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        ' Initialiser 
        '       - la propriété MappingName pour chaque colonne
        '       - L'entête de chaque colonne 
        '       - La largeur pour les colonnes autre que LIB_
        i_NbColAffichees = -1
        ' Slots are filled from index 0 by pre-incrementing from -1. The label column is reset so
        ' the first lib_ or objet column of this table is picked.
        _ColumnName_Libelle = ""

        For Each dtc_ColData In dtb_TableData.Columns
            ' Afficher la colonne sauf pour : Annulé, id_env, num_ordre, soundex_ville, cod_erp (si table non codifiable), clés
            flag_AfficherColonne = True

            ' Second pass: decides visibility per column. It adds several hidden detail columns
            ' (action state, priority, categories, delays, consolidation code) that the first pass
            ' did not count.
            Select Case dtc_ColData.ColumnName.ToLower
                Case "annule"
                    flag_AfficherColonne = False
                Case "num_ordre"
                    ' num_ordre is shown only for ordered tables, matching the first pass.
                    flag_AfficherColonne = _Flag_Table_Ordonnee
                Case "id_env"
                    If Not dtb_TableData.TableName = "crmp_env" Then flag_AfficherColonne = False
                Case "soundex_ville"
                    flag_AfficherColonne = False
                Case "id_etape_vente", "id_scenario_vente"
                    If dtb_TableData.TableName = "crmp_scenario_det" Then flag_AfficherColonne = False
                Case "cod_sect_naf"
                    If dtb_TableData.TableName = "crmp_naf" Then flag_AfficherColonne = False
                Case "id_famille_action", "id_table"
                    flag_AfficherColonne = False
                Case "id_meta_list"
                    If dtb_TableData.TableName = "crmp_meta_list_elt" Then flag_AfficherColonne = False
                Case "id_etat_action"
                    flag_AfficherColonne = False
                Case "id_priorite"
                    flag_AfficherColonne = False
                Case "categorie"
                    flag_AfficherColonne = False
                Case "sous_categorie"
                    flag_AfficherColonne = False
                Case "nb_jour_action"
                    flag_AfficherColonne = False
                Case "nb_jours_echeance"
                    flag_AfficherColonne = False
                Case "cod_env_consolidation"
                    flag_AfficherColonne = False
                Case "cod_erp"
                    ' The ERP code is shown when the table is ERP-codable. For the environment
                    ' table that holds whenever the server CRM option is on.
                    flag_AfficherColonne = flag_Id_Table_ERPable

            End Select

            If flag_AfficherColonne Then
                i_NbColAffichees += 1

                With lst_colGrille(i_NbColAffichees)
                    ' Headers use the grid form of the label lookup, so key columns show "Id ..."
                    ' texts.
                    .HeaderText = Formulaire_Get_Lib_Colonne(dtc_ColData.ColumnName, False)
                    .MappingName = dtc_ColData.ColumnName
                    .DataColumnType = dtc_ColData.DataType
                    .ZeroValue = eTextBoxZero.ZeroYes
                    ' Width rules by name: label or objet columns 132 with autosize, ville 250
                    ' with autosize, id_ columns 60 right-aligned, num_ordre 60, recu 50, and
                    ' anything else 80.
                    If dtc_ColData.ColumnName.StartsWith("lib_") _
                      OrElse dtc_ColData.ColumnName.StartsWith("objet") Then
                        .Width = 132
                        .Autosize = True

                        ' Only the first label-like column becomes the label column used by
                        ' deletion messages and the replacement picker.
                        If String.IsNullOrEmpty(_ColumnName_Libelle) Then _ColumnName_Libelle = dtc_ColData.ColumnName
                    ElseIf dtc_ColData.ColumnName = "ville" Then
                        .Width = 250
                        .Autosize = True
                    ElseIf dtc_ColData.ColumnName.StartsWith("id_") Then
                        .Width = 60
                        .TextAlignment = StringAlignment.Far
                    ElseIf dtc_ColData.ColumnName.StartsWith("num_ordre") Then
                        .Width = 60
                    ElseIf dtc_ColData.ColumnName.StartsWith("recu") Then
                        .Width = 50
                    Else
                        .Width = 80
                    End If

                End With
            End If
        Next dtc_ColData
        ' Autosize is computed from the styles before the data is bound.
        gri_Param.CalcAutosize()
        ' Binding last lets the grid apply the style whose MappingName matches this table.
        gri_Param.DataSource = ds_ListeParam.Tables(0)

    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Activation désactivation des boutons du Toolstrip suivant la disponibilités des fonctions
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Agencer_Boutons_Grille()
        ' Sets toolbar state from the current table name and the flags computed by
        ' Param_Charger_grille. It shows the navigation buttons that the maintenance tab hides.
        Dim dtb_TableData As DataTable = Me.ds_ListeParam.Tables(0)

        sep_ts_Param_Navigation.Visible = True
        btn_ts_Param_Monter.Visible = True
        btn_ts_Param_Descendre.Visible = True
        btn_ts_Param_Ordonner.Visible = True

        btn_ts_Param_Monter.Enabled = _Flag_Table_Ordonnee
        btn_ts_Param_Descendre.Enabled = _Flag_Table_Ordonnee
        btn_ts_Param_Ordonner.Enabled = _Flag_Table_Ordonnee
        ' Four reference tables (French communes, NAF divisions, NAF codes, countries) cannot
        ' receive new rows from this form.
        btn_ts_Param_Nouveau.Enabled = ((dtb_TableData.TableName <> "crmp_commune_fr") _
                                                    And (dtb_TableData.TableName <> "crmp_naf_division") _
                                                    And (dtb_TableData.TableName <> "crmp_naf") _
                                                    And (dtb_TableData.TableName <> "crmp_pays"))

        ' Modify stays enabled for every table. The entry form receives the row index.
        btn_ts_Param_Modifier.Enabled = True

        ' Sets the three deletion flags from the table name before they are read below.
        Param_Definir_Si_Suppression_Autorisee(dtb_TableData.TableName)
        ' Calculer si la suppression est possible
        If _Flag_Suppression_Autorisee Then
            If _Flag_Remplacer_par_Autre_Id Then
                If _Flag_Remplacer_par_Id_0_Autorise Then
                    ' le remplacement par l'id=0 est autorisé => il faut avoir un autre id que 0
                    btn_ts_Param_Supprimer.Enabled = (dtb_TableData.Rows.Count > 1)
                Else
                    ' le remplacement par l'id=0 n'est pas autorisé 
                    '       => il faut avoir au moins deux lignes dont une valide avec un id différent de 0
                    '       si la ligne avec id=0 est déjà dans la table, il faut avoir plus de 2 lignes
                    '       sinon, il faut avoir plus d'une ligne
                    If _Flag_Id_0_Existe Then
                        ' No replacement by 0, and a 0 row exists: three rows are needed, because
                        ' after the deletion one non-zero row must remain as a replacement.
                        ' Example: rows 0, 4, 7 give Count 3 and the button is enabled. Rows 0, 4
                        ' give Count 2 and it is disabled.
                        btn_ts_Param_Supprimer.Enabled = (dtb_TableData.Rows.Count > 2)
                    Else
                        ' Without a 0 row, two rows suffice: the deleted one and a replacement.
                        btn_ts_Param_Supprimer.Enabled = (dtb_TableData.Rows.Count > 1)
                    End If
                End If
            Else
                ' Tables deleted without replacement (environments, metadata tabs) need no minimum
                ' count here.
                btn_ts_Param_Supprimer.Enabled = True
            End If
        Else
            btn_ts_Param_Supprimer.Enabled = False
        End If
        ' Calcul de l'accessibilité de l'import ERP
        btn_ImportERP_2.Visible = True
        ' Import needs both an ERP-capable environment and an importable table. The check below
        ' blocks while the ERP base is queried.
        btn_ImportERP_2.Enabled = Param_Definir_Si_Table_Importable()

        ' These three tables carry a note that they are shared by all environments.
        Select Case dtb_TableData.TableName
            Case "crmp_civilite", "crmp_titre", "crmp_forme_juridi"
                lbl_Commentaire.Text = g_Local.GetText(Asy.IdRes, "_#1933", "Cette liste est commune à tous les environnements")
                lbl_Commentaire.Visible = True
            Case Else
                lbl_Commentaire.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Maps a table name to deletion rules. A table can be deleted with replacement by another id
    ''' (optionally id 0), deleted without replacement, or not at all. Unlisted tables keep Delete
    ''' disabled.
    ''' </summary>
    Private Sub Param_Definir_Si_Suppression_Autorisee(p_nom_table As String)
        Select Case p_nom_table
            Case "crmp_ambiance", "crmp_categorie", "crmp_suivi_affaire", "crmp_sect_activite" _
                 , "crmp_sect_geo", "crmp_origine", "crmp_dern_etat", "crmp_civilite", "crmp_service" _
                 , "crmp_titre", "crmp_forme_juridi", "crmp_score", "crmp_type_etablis", "crmp_niv_concur" _
                 , "crmp_niv_interet", "crmp_nationalite", "crmp_fam_opport", "crmp_meta_list_elt", "crmp_fam_rdv" _
                 , "crmp_type_tache", "crmp_commercial"
                ' Deleted rows in these tables must be replaced, and the reserved 0 row is an
                ' accepted replacement.
                _Flag_Suppression_Autorisee = True
                _Flag_Remplacer_par_Autre_Id = True
                _Flag_Remplacer_par_Id_0_Autorise = True

            Case "crmp_produit_serv", "crmp_mode_reglem", "crmp_echeance", "crmp_validite" _
                 , "crmp_relation", "crmp_categorie_mem", "crmp_motif_absence", "crmp_scenario_vent", "crmp_motif_cloture"
                ' Replacement is required, but id 0 is not offered. At least one other valid row
                ' must remain.
                _Flag_Suppression_Autorisee = True
                _Flag_Remplacer_par_Autre_Id = True
                _Flag_Remplacer_par_Id_0_Autorise = False

            ' Environments are deleted without a replacement picker. Param_Supprimer_Environnement
            ' adds its own checks.
            Case "crmp_env"
                _Flag_Suppression_Autorisee = True
                _Flag_Remplacer_par_Autre_Id = False
                _Flag_Remplacer_par_Id_0_Autorise = False

            Case "crmp_meta_onglet"
                _Flag_Suppression_Autorisee = True
                _Flag_Remplacer_par_Autre_Id = False
                _Flag_Remplacer_par_Id_0_Autorise = False

            ' The replacement flags are set for scenario detail, but Param_Supprimer sends this
            ' table to Param_Supprimer_ScenarioDet, which deletes the row without a picker. The
            ' flags only shape the button state.
            Case "crmp_scenario_det"
                _Flag_Suppression_Autorisee = True
                _Flag_Remplacer_par_Autre_Id = True
                _Flag_Remplacer_par_Id_0_Autorise = True

            ' Also clears the replacement flags, so a later deletion check does not reuse those of
            ' the previous table.
            Case Else
                _Flag_Suppression_Autorisee = False
                _Flag_Remplacer_par_Autre_Id = False
                _Flag_Remplacer_par_Id_0_Autorise = False
        End Select

    End Sub

    ''' <summary>
    ''' False unless the environment passed the ERP checks. Otherwise it asks the ERP base whether
    ''' the current table can be imported.
    ''' </summary>
    Private Function Param_Definir_Si_Table_Importable() As Boolean
        ' Calculer si l'import est possible
        If Not _Flag_Env_Importable_ERP Then
            Return False
        End If

        ' Appel bloquant 
        Return _oBaseERP.Test_Table_Importable(_Id_Table_Grille)
    End Function

    ''' <summary>
    ''' Decides whether the selected environment can use ERP features. It needs a non-null,
    ''' non-empty ERP code, at least one remotely synchronised base, and a successful admin
    ''' initialisation on the first base. Each failed step clears _oBaseERP and the flag.
    ''' </summary>
    Private Sub Param_Definir_Si_Env_importable_ERP()
        Dim dr_Env As dsEnv0.crmp_envRow
        Dim ds_base As New dsBase0
        Dim dr_Base As dsBase0.crmx_baseRow

        ' Looks up the combo's environment id in the shared list. The combo holds a copy, so the
        ' ids are the same.
        dr_Env = ds_ListeEnv.crmp_env.FindByid_env(cbo_env.SelectedValueMember)

        ' L'environnement n'a pas de clé ERP( champ null) : pas d'import de la table
        If dr_Env.Iscod_erpNull Then
            _oBaseERP = Nothing
            _Flag_Env_Importable_ERP = False
            Exit Sub
        End If

        ' L'environnement n'a pas de clé ERP( champ vide) : pas d'import de la table
        If dr_Env.cod_erp.Length = 0 Then
            ' An empty code is rejected like a null one.
            _oBaseERP = Nothing
            _Flag_Env_Importable_ERP = False
            Exit Sub
        End If

        ' Tester si la base associée à l'env est importable
        _AppSynchro.Fill_Liste_Base_ERP_sync_a_distance(ds_base)

        ' No ERP base returned means nothing to import from.
        If ds_base.crmx_base.Rows.Count = 0 Then
            _oBaseERP = Nothing
            _Flag_Env_Importable_ERP = False
            Exit Sub
        End If

        ' Only the first returned base is used to open the ERP connection.
        dr_Base = ds_base.crmx_base.Rows(0)
        ' The connection object is created for this environment's id and ERP code, then
        ' initialised with the base's client type and name.
        _oBaseERP = New claAppBaseCRMERP(_oBag, dr_Env.id_env, dr_Env.cod_erp)
        ' A failed initialisation drops the object so later calls cannot use a half-initialised
        ' connection.
        If Not _oBaseERP.Initialize_DataERP_Admin(dr_Base.type_client, dr_Base.nom_base) Then
            _oBaseERP = Nothing
            _Flag_Env_Importable_ERP = False
            Exit Sub
        End If

        ' L'environnement est importable
        _Flag_Env_Importable_ERP = True
    End Sub

    ''' <summary>
    ''' Decides whether cod_erp is shown and edited for the current table. It is false without the
    ''' server CRM option. It is always true for the environment table so an ERP code can be entered
    ''' on an environment. Otherwise it needs an importable environment and table.
    ''' </summary>
    Private Function Param_Definir_Si_Table_Codifiable_ERP() As Boolean

        ' Without the server CRM option no table is ERP-codable, environments included.
        If Not g_AppLayer.Registry_Srv_Option_CRM Then
            Return False
        End If

        ' Traitement spécial pour la table environnement : Ajouter un env avec un cod_erp
        If _Id_Table_Grille = eSchemaTable.envir Then
            ' Comes before the environment check, because an environment's own ERP code must be
            ' editable before that environment is importable.
            Return True
        End If

        ' L'environnement n'a pas de clé ERP( field null) : pas de champs cod_erp
        If Not _Flag_Env_Importable_ERP Then
            ' A non-importable environment means _oBaseERP is Nothing, so the test below must not
            ' be reached.
            Return False
        End If

        ' Appel bloquant 
        Return _oBaseERP.Test_Table_Importable(_Id_Table_Grille)
    End Function

#End Region

#Region "Modifications de la grille"

    '--------------------------------------------------------------------------------------------------
    '   Saisie d'un nouveau paramètre
    '--------------------------------------------------------------------------------------------------

    Private Sub Param_Nouveau()
        ' Kept so the parent filter selection can be put back after the grid reload below resets
        ' cbo_Filtre to its first item.
        Dim id_FiltreIndex As Integer
        Dim FormAdminParamSaisie As frmAdminParamSaisie = New frmAdminParamSaisie

        With FormAdminParamSaisie
            .StartPosition = FormStartPosition.CenterParent
            .ds_ListeParam = Me.ds_ListeParam
            ._Titre = lbl_ts_Param_Titre.Text
            ' Row index 0 together with add mode tells the entry form to create a row.
            ._Idx_Param = 0      'nouveau
            ._Id_Env = CType(cbo_env.SelectedValueMember, Integer)
            ._Column_Filtre = _Column_Filtre
            ._Id_Filtre = CType(cbo_Filtre.SelectedValueMember, Integer)
            ' Read before the dialog, while the filter still shows the value the user chose.
            id_FiltreIndex = cbo_Filtre.SelectedIndex
            ' Each call repeats the blocking ERP importability check for the current table.
            ._Flag_Table_ERPable = Param_Definir_Si_Table_Codifiable_ERP()

            ' The dialog is shown only when the entry form accepted its configuration.
            If .Formulaire_Configurer(_oBag, eModeSaisie.eAjout) Then
                If .ShowDialog = DialogResult.OK Then
                    'La saisie a été effectuée
                    If _Id_Table_Grille = eSchemaTable.envir Then
                        ' A new environment must appear in cbo_env. This also rebuilds the
                        ' application objects for the first environment.
                        Param_Charger_Environnement() ' on recharge la combo env
                        ' Switching to the first tab fires ongr_Param_SelectedIndexChanged, which
                        ' already reloads grid 1. The explicit reload below then runs again.
                        ongr_Param.SelectedTab = ong_Param1  ' si on était dans le 1er onglet, le formulaire est rechargé deux fois
                    End If
                    Me._Flag_Modification_Effectuee = True  'la modification a été effectuée
                    ' Reloading resets cbo_Filtre to index 0 through Param_Charger_cbo_Filtre.
                    If ongr_Param.SelectedTab Is ong_Param1 Then
                        Param_Charger_grille_1()
                    ElseIf ongr_Param.SelectedTab Is ong_Param2 Then
                        Param_Charger_grille_2()
                    End If
                    ' Restaurer la sélection du filtre
                    If _Column_Filtre.Length > 0 Then cbo_Filtre.SelectedIndex = id_FiltreIndex
                End If
            End If
            ' The child form is disposed whether or not the user confirmed.
            .Dispose()
        End With
        FormAdminParamSaisie = Nothing

    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Modifier d'un paramètre
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Modifier()
        ' Opens the entry form in edit mode on the selected row. Nothing happens when no row is
        ' selected.
        Dim FormAdminParamSaisie As frmAdminParamSaisie = New frmAdminParamSaisie

        ' CurrentRowIndex is -1 when the grid has no current row.
        If Not gri_Param.CurrentRowIndex = -1 Then
            With FormAdminParamSaisie
                .StartPosition = FormStartPosition.CenterParent
                .ds_ListeParam = Me.ds_ListeParam
                ._Titre = lbl_ts_Param_Titre.Text
                ' The entry form edits the row at this index in the shared ds_ListeParam, so
                ' changes appear in the grid without a reload.
                ._Idx_Param = gri_Param.CurrentRowIndex   'modification ... La ligne est déjà sélectionnée.
                ._Id_Env = CType(cbo_env.SelectedValueMember, Integer)
                ._Column_Filtre = _Column_Filtre
                ' In edit mode the parent id comes from the row itself, so 0 is passed.
                ._Id_Filtre = 0
                ._Flag_Table_ERPable = Param_Definir_Si_Table_Codifiable_ERP()

                If .Formulaire_Configurer(_oBag, eModeSaisie.eModif) Then
                    If .ShowDialog = DialogResult.OK Then
                        ' La modification a été validée
                        If _Id_Table_Grille = eSchemaTable.envir Then
                            ' Renaming or recoding an environment must show in the combo, which
                            ' holds a copy of the list.
                            Param_Charger_Environnement() ' on recharge la combo env
                        End If
                        Me._Flag_Modification_Effectuee = True  ' La modification a été acceptée
                    End If
                End If
                .Dispose()
            End With
            FormAdminParamSaisie = Nothing
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Supprimer un paramètre
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Supprimer()

        ' Dispatches by table. Scenario detail rows are deleted physically. Environments and
        ' metadata tabs get extra checks before a logical deletion. Everything else goes straight
        ' to the logical deletion with optional replacement.
        Select Case _Id_Table_Grille
            Case eSchemaTable.scenariovente_det
                Param_Supprimer_ScenarioDet()

            ' After deleting an environment, the combo and application objects are rebuilt. The
            ' form then returns to the general tab, whose grid shows environments.
            Case eSchemaTable.envir
                Param_Supprimer_Environnement()
                'Rechargement de la grille de sélection.
                Param_Charger_Environnement() ' on recharge la combo env
                ' Changing the tab reloads grid 1 through the tab handler when the first tab was
                ' not already selected.
                ongr_Param.SelectedTab = ong_Param1  ' si on était dans le 1er onglet, le formulaire est rechargé deux fois


            Case eSchemaTable.meta_onglet
                Param_Supprimer_Meta_Onglet()

            Case Else
                Param_Supprimer_Logiquement_Element_Table(_Id_Table_Grille)
        End Select

        ' Row counts and the 0-row flag may have changed, so the delete button limits are
        ' recomputed.
        Param_Agencer_Boutons_Grille()
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Supprimer un paramètre ScenarioDet
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Supprimer_ScenarioDet()
        ' Deletes the selected scenario detail row physically rather than marking it cancelled,
        ' and rolls back the local change if the server refuses it.
        Dim dr_Delete As dsScenarioDet1.crmp_scenario_detRow
        Dim msgSupp As String

        With gri_Param
            If Not .CurrentRowIndex = -1 Then
                ' The grid index is used directly on the table rows. The grid is bound to that
                ' table with sorting disabled.
                dr_Delete = CType(ds_ListeParam.Tables(0).Rows(.CurrentRowIndex), dsScenarioDet1.crmp_scenario_detRow)
                msgSupp = g_Local.GetText(Asy.IdRes, "_#0212", "Suppression d'un paramétre")

                ' Answering No leaves the method before anything is marked.
                If Not MsgBox(g_Local.GetText(Asy.IdRes, "_#0213", _
                                              "%1 va être supprimé de la liste des paramètres.", dr_Delete.lib_etape_vente) & vbCrLf & _
                                              g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), _
                              MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
                              msgSupp) = MsgBoxResult.No Then Exit Sub

                ' Marks the row Deleted, so GetChanges below carries only this deletion to the
                ' server.
                dr_Delete.Delete() 'marquer la ligne "à supprimer"
                ' Supprimer la ligne dans la table physique
                If _App_OpportConfig.Update_Liste_ScenarioDet(CType(ds_ListeParam.GetChanges, dsScenarioDet1)) Then
                    ' Accepting removes the deleted row from the local dataset once the server has
                    ' applied it.
                    ds_ListeParam.AcceptChanges()
                    Me._Flag_Modification_Effectuee = True
                Else
                    ' Rejecting restores the row locally, so the grid matches the server again.
                    ds_ListeParam.RejectChanges()
                    msgSupp = g_Local.GetText(Asy.IdRes, "_#0212", "Suppression d'un paramétre")
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " _
                           & _App_OpportConfig.ErrorMsg _
                           , MsgBoxStyle.Critical, msgSupp)
                End If
            End If

        End With
    End Sub
    '--------------------------------------------------------------------------------------------------
    '   Supprimer un Environnement
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Supprimer_Environnement()
        ' Deletes an environment logically after refusing cases that must keep it. On success it
        ' queues a reset action for the removed environment's id.
        Dim dr_Env As dsEnv0.crmp_envRow
        Dim msgSupp As String
        Dim v_id_env As Byte

        msgSupp = g_Local.GetText(Asy.IdRes, "_#0212", "Suppression d'un paramétre")
        With gri_Param
            If Not .CurrentRowIndex = -1 Then
                dr_Env = CType(ds_ListeParam.Tables(0).Rows(.CurrentRowIndex), dsEnv0.crmp_envRow)

                ' The id is captured before the logical deletion reloads ds_ListeEnv, since the
                ' row object may not hold it afterwards.
                v_id_env = dr_Env.id_env

                ' Supprimer l'environnement
                ' - Supprimer dans la table physique
                ' - Recharger la liste des envs
                ' - Recharger l'env par défaut dans la combo
                If g_AppLayer.Registry_Srv_Option_Consolidation Then
                    ' With the consolidation option, environment 1 cannot be deleted, nor can
                    ' anything when the list holds exactly two rows.
                    If (dr_Env.id_env = 1) OrElse (ds_ListeParam.Tables(0).Rows.Count = 2) Then
                        MsgBox(g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), MsgBoxStyle.Exclamation, msgSupp)
                        Exit Sub
                    End If
                End If
                'Détection des utilisateurs affectés à cet env
                If _App_Env.Exists_1_User(dr_Env.id_env) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1398", "Un ou plusieurs utilisateurs sont affectés à l'environnement '%1'.", dr_Env.lib_env) & vbCrLf & _
                           g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), _
                           MsgBoxStyle.Exclamation, msgSupp)
                ElseIf Param_Supprimer_Logiquement_Element_Table(_Id_Table_Grille) Then
                    ' The reset action is queued only when the deletion and its follow-up
                    ' treatment both reported success.
                    _AppSynchro.Traitement_Ajouter_Action_RAZ_Env(v_id_env)
                End If
            End If
        End With
    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Supprimer un Meta_Onglet
    '--------------------------------------------------------------------------------------------------
    Private Sub Param_Supprimer_Meta_Onglet()
        ' Refuses to delete a metadata tab that still has fields attached. Otherwise it runs the
        ' logical deletion, which for this table goes through the metadata object's removal
        ' method.
        Dim dr_Onglet As dsMetaOnglet0.crmp_meta_ongletRow
        Dim msgSupp As String

        msgSupp = g_Local.GetText(Asy.IdRes, "_#0212", "Suppression d'un paramétre")
        With gri_Param
            If Not .CurrentRowIndex = -1 Then
                ' Typed cast of the selected row, so its tab id and label can be read.
                dr_Onglet = CType(ds_ListeParam.Tables(0).Rows(.CurrentRowIndex), dsMetaOnglet0.crmp_meta_ongletRow)

                ' Un champ est associé à l'onglet
                If _App_MetaConfig.Exists_1_Champ_ByOnglet(dr_Onglet.id_meta_onglet) Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1934", "Un ou plusieurs champs sont affectés à l'onglet '%1'.", dr_Onglet.lib_meta_onglet) & vbCrLf & _
                           g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), _
                           MsgBoxStyle.Exclamation, msgSupp)
                Else
                    ' Called without a picker because metadata tabs are not replaced by another
                    ' id.
                    Param_Supprimer_Logiquement_Element_Table(_Id_Table_Grille)
                End If
            End If
        End With

    End Sub

    '--------------------------------------------------------------------------------------------------
    '   Supprimer un paramètre
    '       - demande la confirmation de suppression
    '       - marque le paramètre annulé dans le Datasource ds_ListeParam
    '       - enregistre la modification dans la table physique
    '       - force le rechargement des données du serveur pour la grille active
    '--------------------------------------------------------------------------------------------------
    Private Function Param_Supprimer_Logiquement_Element_Table(p_id_table As Integer) As Boolean
        ' Marks the selected row cancelled after checks and confirmation. It closes the gap in
        ' num_ordre, saves the changes, and records a treatment that replaces the cancelled id
        ' where needed. It returns False on refusal, cancellation or a No answer, which ends the
        ' function without a Return.
        Dim s_Message As String
        Dim s_MsgTitle As String
        ' Stays -1 when the table needs no replacement. It is passed as-is to
        ' Traitement_Annuler_Parametre.
        Dim IdRemplacement As Integer = -1
        Dim dr_Row As DataRow
        Dim IdAnnule As Integer = -1
        Dim num_Ordre As Integer
        Dim num_OrdreTmp As Integer
        Dim libAnnule As String = ""    ' libellé de l'élément à supprimer
        Dim libRemplacement As String = ""  ' libellé de l'élément de remplacement

        s_MsgTitle = g_Local.GetText(Asy.IdRes, "_#0212", "Suppression d'un paramétre")

        With gri_Param
            ' No selection: nothing to delete.
            If .CurrentRowIndex = -1 Then
                Return False
            End If

            dr_Row = ds_ListeParam.Tables(0).Rows(.CurrentRowIndex)
            ' Récupérer l'id pour tester les contrainte sur la suppression
            IdAnnule = dr_Row.Item(0)
            libAnnule = dr_Row.Item(_ColumnName_Libelle)

            ' Interdire la suppression d'un paramètre vide
            If IdAnnule = 0 Then
                ' The reserved 0 row can never be deleted.
                MsgBox(g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), MsgBoxStyle.Exclamation, "")
                Return False
            End If

            ' Vérifier si la suppression est possible
            If _Flag_Remplacer_par_Autre_Id Then
                ' Same limits as the delete button. With replacement by 0 allowed, more than one
                ' row is required. Without it, more than two when a 0 row exists, otherwise more
                ' than one. Example: rows 0 and 5 in a table that refuses 0 give Count 2, which is
                ' at most 2, so the deletion is refused.
                Dim nbLignesMinimum As Integer
                If _Flag_Remplacer_par_Id_0_Autorise Then
                    nbLignesMinimum = 1
                Else
                    If _Flag_Id_0_Existe Then
                        nbLignesMinimum = 2
                    Else
                        nbLignesMinimum = 1
                    End If
                End If
                If ds_ListeParam.Tables(0).Rows.Count <= nbLignesMinimum Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), MsgBoxStyle.Exclamation, "")
                    Return False
                End If
            End If

            ' Sur la base de l'Id de l'élément à supprimer, ouvrir le Picker de remplacement
            If _Flag_Remplacer_par_Autre_Id Then
                ' The picker returns the chosen replacement id and label by reference. Any result
                ' other than Valider cancels the deletion.
                If Param_Ouvrir_Picker_Remplacement(IdAnnule, CType(dr_Row.Item(_ColumnName_Libelle), String), IdRemplacement, libRemplacement) <> SelectionPiker.Valider Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#1384", "La suppression du paramètre est annulée."), MsgBoxStyle.Exclamation, "")
                    Return False
                Else
                    s_Message = g_Local.GetText(Asy.IdRes, "_#0500", "'%1' va être supprimé de la liste des paramètres.", libAnnule) & vbCrLf & _
                                    g_Local.GetText(Asy.IdRes, "_#1385", "Il sera remplacé par : '%1'", libRemplacement) & vbCrLf & _
                                    g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
                End If
            Else
                s_Message = g_Local.GetText(Asy.IdRes, "_#0500", "'%1' va être supprimé de la liste des paramètres.", libAnnule) & vbCrLf & _
                            g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?")
            End If

            'Suppression confirmée par l'utilisateur
            If Not MsgBox(s_Message, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
                          s_MsgTitle) = MsgBoxResult.No Then
                ' Logical deletion: the row stays in the table with annule set to 1.
                dr_Row.Item("annule") = 1

                ' In ordered tables every row after the deleted one moves up by one. Example:
                ' deleting num_ordre 3 among 1..5 turns 4 and 5 into 3 and 4.
                If _Flag_Table_Ordonnee Then
                    num_Ordre = dr_Row.Item("num_ordre")

                    For Each dr_Row In ds_ListeParam.Tables(0).Rows
                        num_OrdreTmp = dr_Row.Item("num_ordre")
                        If num_OrdreTmp > num_Ordre Then
                            dr_Row.Item("num_ordre") = num_OrdreTmp - 1
                        End If
                    Next
                End If

                ' Enregistrer la modification dans la table physique
                Dim update_ok As Boolean = True
                ' GetChanges sends only the modified rows: the cancelled one and the renumbered
                ' ones.
                Select Case _Id_Table_Grille
                    Case eSchemaTable.meta_onglet
                        update_ok = _App_MetaConfig.Remove_Onglet(ds_ListeParam.GetChanges, cbo_Filtre.SelectedValueMember, IdAnnule)
                        If Not update_ok Then
                            MsgBox(_App_MetaConfig.ErrorMsg, MsgBoxStyle.Exclamation, s_MsgTitle)
                        End If
                    Case Else
                        ' All other tables save through the generic object of the current
                        ' environment.
                        update_ok = _App_Generique.Update_Liste_Generique(ds_ListeParam.GetChanges)
                End Select

                ' The recalculation treatment is queued only after a successful save. It carries
                ' the table, the parent filter value, the cancelled id and the replacement id.
                If update_ok Then
                    _Flag_Modification_Effectuee = True
                    ' Créer le traitement de recalcul des tables calculées
                    update_ok = _AppSynchro.Traitement_Annuler_Parametre(p_id_table, cbo_Filtre.SelectedValueMember, IdAnnule, IdRemplacement)
                End If
                ' Reloads in num_ordre order whatever the outcome, so the grid shows the server
                ' state.
                Param_Recharger_Dataset(False)

                ' Returns the result of the treatment call when the save succeeded, otherwise
                ' False.
                Return update_ok
            End If
        End With

    End Function

    ''' <summary>
    ''' Shows frmAdminParamRemp so the user can choose a replacement row. On confirmation it returns
    ''' Valider with the id and label through the ByRef parameters; otherwise Abandonner. It returns
    ''' 0 when the form is still loading.
    ''' </summary>
    Private Function Param_Ouvrir_Picker_Remplacement(p_Id_Annule As Integer, p_Libelle_Annule As String, ByRef p_Id_Remplacement As Integer, ByRef p_Libelle_Remplacement As String) As Integer
        Dim Formulaire_Remplacement As New frmAdminParamRemp

        ' No picker during a load. The 0 result differs from Valider as far as the caller's test
        ' is concerned, so the deletion is cancelled.
        If Not _FormulaireCharge Then Return 0

        With Formulaire_Remplacement
            .ds_ListeParam = ds_ListeParam
            ._ColumnName_Libelle = _ColumnName_Libelle
            ._Id_Annule = p_Id_Annule
            ._Libelle_Annule = p_Libelle_Annule
            ' Tells the picker whether the reserved 0 row may be offered as a replacement.
            ._Flag_Remplacement_0_Autorise = _Flag_Remplacer_par_Id_0_Autorise

            .Formulaire_Configurer()

            ' The ByRef outputs are written only when the dialog ends with OK. Otherwise the
            ' caller keeps its defaults.
            If .ShowDialog = DialogResult.OK Then
                p_Id_Remplacement = ._Id_Remplacement
                p_Libelle_Remplacement = ._Libelle_Remplacement
                .Dispose()
                Return SelectionPiker.Valider
            Else
                .Dispose()
                Return SelectionPiker.Abandonner
            End If
        End With
    End Function

    '--------------------------------------------------------------------------------------------------
    '   Echange l'ordre de la ligne courante avec la ligne suivante ou précédente
    '--------------------------------------------------------------------------------------------------
    Public Sub Param_Echanger_Ordre(p_Descendre As Boolean)
        ' Swaps num_ordre between the selected row and its neighbour, saves, reloads in num_ordre
        ' order, and selects the neighbour's position so the selection follows the moved row.
        Dim dr_Param As DataRow
        Dim id_Remp As Integer


        With gri_Param
            ' Without a current row there is nothing to move.
            If .CurrentRowIndex = -1 Then Exit Sub
            ' The first row cannot go up and the last row cannot go down.
            If (.CurrentRowIndex = 0 And (Not p_Descendre)) _
            Or (.CurrentRowIndex = ds_ListeParam.Tables(0).Rows.Count - 1 And p_Descendre) Then Exit Sub

            dr_Param = ds_ListeParam.Tables(0).Rows(.CurrentRowIndex)
            ' Target index: the row below when moving down, the row above otherwise.
            id_Remp = IIf(p_Descendre, .CurrentRowIndex + 1, .CurrentRowIndex - 1)
            Dim dr_ParamSuiv As DataRow = ds_ListeParam.Tables(0).Rows(id_Remp)

            ' Keys can be text or numbers, so the reserved 0 row is detected with a string or a
            ' numeric comparison depending on column 0's type.
            If ds_ListeParam.Tables(0).Columns(0).DataType Is GetType(String) Then
                ' Cas d'une valeur 0 réservée
                If dr_Param(0) = "0" Or dr_ParamSuiv(0) = "0" Then
                    ' When the reserved row is involved, nothing is swapped. If the selection sits
                    ' on row 0, it moves to row 1 so the next click works on a movable row.
                    If ds_ListeParam.Tables(0).Rows.Count > 1 And .CurrentRowIndex = 0 Then
                        gri_Param.Select(1)
                    End If
                    Exit Sub
                End If
            Else
                ' Cas d'une valeur 0 réservée
                If dr_Param(0) = 0 Or dr_ParamSuiv(0) = 0 Then
                    ' Same handling for numeric keys.
                    If ds_ListeParam.Tables(0).Rows.Count > 1 And .CurrentRowIndex = 0 Then
                        gri_Param.Select(1)
                    End If
                    Exit Sub
                End If
            End If
            ' Plain swap through a temporary value. Example: positions 2 and 3 become 3 and 2.
            Dim tmpOrder As Integer = dr_Param.Item("num_ordre")
            dr_Param.Item("num_ordre") = dr_ParamSuiv.Item("num_ordre")
            dr_ParamSuiv.Item("num_ordre") = tmpOrder

            ' Sauvegarder la table dans la base
            _App_Generique.Update_Liste_Generique(ds_ListeParam.GetChanges)
            _Flag_Modification_Effectuee = True
            ' The reload sorts by num_ordre, so the moved row now sits at id_Remp.
            Param_Recharger_Dataset(False)
            ' Selecting id_Remp keeps the highlight on the row that was moved.
            gri_Param.Select(id_Remp)
        End With
    End Sub

    ''' <summary>
    ''' Moves the row at position _Num_Ordre_Original to p_Num_ordre_demande, shifting the rows in
    ''' between by one, then saves and reloads.
    ''' </summary>
    Public Sub Param_Deplacer_Ordre(p_Num_ordre_demande As Integer)
        Dim dr_Param As DataRow
        Dim num_Ordre As Integer
        Dim bl_VersLeHaut As Boolean

        ' Same position: nothing to change or save.
        If Not _Num_Ordre_Original = p_Num_ordre_demande Then

            If _Num_Ordre_Original < p_Num_ordre_demande Then
                bl_VersLeHaut = False
            Else
                bl_VersLeHaut = True
            End If

            ' Moving up, rows from the target up to just before the original shift down one place.
            ' Example: original 5, target 2: rows 2, 3, 4 become 3, 4, 5 and the moved row becomes
            ' 2.
            If bl_VersLeHaut Then
                For Each dr_Param In ds_ListeParam.Tables(0).Rows
                    num_Ordre = dr_Param.Item("num_ordre")
                    If num_Ordre >= p_Num_ordre_demande And num_Ordre < _Num_Ordre_Original Then
                        dr_Param.Item("num_ordre") = num_Ordre + 1
                    ElseIf num_Ordre = _Num_Ordre_Original Then
                        ' Each row is read once, so a row renumbered in this loop is not visited
                        ' again.
                        dr_Param.Item("num_ordre") = p_Num_ordre_demande
                    End If
                Next
            Else
                ' cas où on descend
                For Each dr_Param In ds_ListeParam.Tables(0).Rows
                    num_Ordre = dr_Param.Item("num_ordre")
                    ' Moving down, rows after the original up to the target shift up one place.
                    ' Example: original 2, target 5: rows 3, 4, 5 become 2, 3, 4 and the moved row
                    ' becomes 5.
                    If num_Ordre <= p_Num_ordre_demande And num_Ordre > _Num_Ordre_Original Then
                        dr_Param.Item("num_ordre") = num_Ordre - 1
                    ElseIf num_Ordre = _Num_Ordre_Original Then
                        dr_Param.Item("num_ordre") = p_Num_ordre_demande
                    End If
                Next
            End If

            ' enregistrement des modifications.
            _App_Generique.Update_Liste_Generique(ds_ListeParam.GetChanges)
            ' GetChanges above sent only the renumbered rows, then the grid is refreshed in
            ' num_ordre order.
            _Flag_Modification_Effectuee = True
            Param_Recharger_Dataset(False)
        End If

    End Sub

    ''' <summary>
    ''' Renumbers the whole list in label order: the reserved 0 row gets 0 and the others get 1, 2,
    ''' 3 and so on. It saves the full dataset, then reloads in num_ordre order.
    ''' </summary>
    Private Sub Param_Ordonner()
        Dim i_Ordre As Integer = 0
        ' Reloading sorted by label first makes the loop below follow alphabetical order.
        Param_Recharger_Dataset(True)

        ' The key type is judged from column 0's name. An id_ column is compared with the number
        ' 0, anything else with the text "0".
        If ds_ListeParam.Tables(0).Columns(0).ColumnName.StartsWith("id_") Then
            For Each dr_Param As DataRow In ds_ListeParam.Tables(0).Rows
                ' The reserved row keeps position 0 and does not consume a number. With rows
                ' sorted as A, reserved, B, the result is A=1, reserved=0, B=2.
                If dr_Param.Item(0) = 0 Then
                    dr_Param.Item("num_ordre") = 0
                Else
                    i_Ordre += 1
                    dr_Param.Item("num_ordre") = i_Ordre
                End If
            Next
        Else
            For Each dr_Param As DataRow In ds_ListeParam.Tables(0).Rows
                If dr_Param.Item(0) = "0" Then
                    dr_Param.Item("num_ordre") = 0
                Else
                    i_Ordre += 1
                    dr_Param.Item("num_ordre") = i_Ordre
                End If
            Next
        End If
        'sauvegarder la table dans la base
        _App_Generique.Update_Liste_Generique(ds_ListeParam)
        ' The whole dataset is passed instead of GetChanges, so every row is sent.
        _Flag_Modification_Effectuee = True
        ' Back to num_ordre order, which now matches label order.
        Param_Recharger_Dataset(False)

    End Sub
#End Region

#Region "Maintenance des traitements"

    '--------------------------------------------------------------------------------
    '   La grille 3 a été sélectionnée : Maintenance
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Charger_grille_3()
        ' Loads the treatments, builds the three-column grid, applies the current list's filter,
        ' and hides the parameter filter and note, with the handlers suspended throughout.
        _FormulaireCharge = False

        'Chargement de la table des traitements
        Maintenance_Charger_liste_traitement()
        'Initialisation des attributs de la grille
        Maintenance_Charger_grille()
        'Filtrage de la grille
        Maintenance_Filtrer_Liste_Traitement()
        'Réinitialisation de la combo de filtre
        Param_RAZ_cbo_Filtre()
        'Pas de commentaire
        lbl_Commentaire.Visible = False

        _FormulaireCharge = True
    End Sub

    '--------------------------------------------------------------------------------
    '   Charger la liste des traitements
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Charger_liste_traitement()
        ' New dataset and view on each load, so the grid gets a fresh binding after each change to
        ' treatments.
        ds_ListeTraitement = New dsTraitement0
        dv_ListeTraitement = New DataView

        _AppSynchro.Fill_Liste_Traitement(ds_ListeTraitement)
        ' The view wraps the treatment table. Filtering and sorting are applied later by
        ' Maintenance_Filtrer_Liste_Treatment's caller sequence in
        ' Maintenance_Filtrer_Liste_Traitement.
        dv_ListeTraitement.Table = ds_ListeTraitement.crmx_traitement
    End Sub

    '--------------------------------------------------------------------------------
    '   Filtrage de la liste des traitements par rapport à la liste choisie (traitements automatique ou manuel)
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Filtrer_Liste_Traitement()
        ' List index 0 is automatic treatments, which are read-only here. Any other index is
        ' manual treatments.
        If lis_Param3.SelectedIndex = 0 Then
            ' Automatic treatments are those whose code does not begin with MAN_.
            dv_ListeTraitement.RowFilter = "code_traitement NOT LIKE 'MAN_%'"
            btn_ts_Param_Nouveau.Enabled = False
            btn_ts_Param_Modifier.Enabled = False
            btn_ts_Param_Supprimer.Enabled = False
        Else
            ' Manual treatments: creation is allowed. Editing and deletion stay disabled until a
            ' manual treatment has been created in this form.
            dv_ListeTraitement.RowFilter = "code_traitement LIKE 'MAN_%'"
            btn_ts_Param_Nouveau.Enabled = True
            btn_ts_Param_Modifier.Enabled = _Flag_Traitement_Manuel_Cree
            btn_ts_Param_Supprimer.Enabled = _Flag_Traitement_Manuel_Cree

        End If
        ' Newest sessions first, then codes in descending order within a session.
        dv_ListeTraitement.Sort = "id_session DESC, code_traitement DESC"

        ' Selects the first visible treatment when the filter leaves any.
        If dv_ListeTraitement.Count > 0 Then
            gri_Param.Select(0)
        End If

        ' The grid title follows the chosen list text.
        lbl_ts_Param_Titre.Text = CType(lis_Param3.SelectedItem, String)

    End Sub

    '--------------------------------------------------------------------------------
    '   Mettre en forme la grille des traitements 
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Charger_grille()
        ' Fixed layout for the treatment view: session, code and SQL text. Navigation and import
        ' buttons are hidden. The parameter-grid handlers are detached first.
        Dim lst_colGrille(2) As VSDataGridTextBoxColumn
        Dim grid_TableStyle As New DataGridTableStyle()
        Dim i_numColonne As Integer

        ' Masquer les boutons de navigation
        sep_ts_Param_Navigation.Visible = False
        ' Reordering and ERP import have no meaning for treatments.
        btn_ts_Param_Monter.Visible = False
        btn_ts_Param_Descendre.Visible = False
        btn_ts_Param_Ordonner.Visible = False
        btn_ImportERP_2.Visible = False

        'Supprimer les évènements qui peuvent planter au moment du chargement des données
        ' pendant le traitement de chargement de la grille
        gri_param_Deconnecter_Evenements()

        ' Initialiser le tableau lst_colGrille
        For i_numColonne = 0 To lst_colGrille.GetUpperBound(0)
            ' Créer les objet DataGridColumnStyle
            lst_colGrille(i_numColonne) = New VSDataGridTextBoxColumn(i_numColonne)

            ' Par défaut la colonne est cachée
            lst_colGrille(i_numColonne).Width = 0

            ' Initialiser les attributs génériques de DataGridColumnStyle 
            AddHandler lst_colGrille(i_numColonne).CellFormat, AddressOf Gri_Traitement_FormatterCellules
        Next i_numColonne

        ' Initialiser la table de colonne avec le style des colonnes lst_colGrille
        With gri_Param
            ' Old parameter styles are removed after their handlers were detached just above.
            .TableStyles.Clear()
            .TableStyles.Add(grid_TableStyle)
        End With

        ' Initialiser les propriétés fixe de la table
        With grid_TableStyle
            .GridColumnStyles.AddRange(lst_colGrille)
            .GridLineStyle = DataGridLineStyle.None
            .HeaderForeColor = SystemColors.ControlText
            ' Must match the treatment table's name for the style to apply to the view's rows.
            .MappingName = "crmx_traitement"
            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowSorting = False
        End With

        ' Initialiser l'entête de la table
        With lst_colGrille(0)
            ' Session column, right-aligned. Gri_Traitement_FormatterCellules reads column 0 to
            ' colour the current session's rows.
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0862", "Session")
            .MappingName = "id_session"
            .ColumnType = eTextBoxColumnType.[Decimal]
            .TextAlignment = StringAlignment.Far
            .ZeroValue = eTextBoxZero.ZeroYes
            .ReadOnly = True
            .Width = 50
        End With
        With lst_colGrille(1)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0863", "Code traitement")
            .MappingName = "code_traitement"
            .ColumnType = eTextBoxColumnType.[String]
            .ReadOnly = True
            .Width = 180
        End With
        With lst_colGrille(2)
            .HeaderText = g_Local.GetText(Asy.IdRes, "_#0868", "Requête SQL")
            .MappingName = "requete_sql"
            .ColumnType = eTextBoxColumnType.[String]
            .ReadOnly = True
            .Autosize = True

        End With
        ' Autosize is computed before binding, as in Param_Charger_grille.
        gri_Param.CalcAutosize()
        ' Initialiser la table de données 
        gri_Param.DataSource = Me.dv_ListeTraitement

    End Sub

    '--------------------------------------------------------------------------------
    '   Création d'un nouveau traitement SQL
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Nouveau_Traitement()
        ' Creates a manual SQL treatment after a password prompt. It asks for confirmation, sends
        ' the SQL to the synchronisation object, and reloads the maintenance grid.
        Dim Formulaire_Traitement As New frmAdminTraitement
        Dim s_MsgTitle As String
        Dim r_passe As Double

        s_MsgTitle = g_Local.GetText(Asy.IdRes, "_#0890", "Nouveau traitement")
        ' Val turns the typed text into a number. Cancelling or typing non-numeric text gives 0.
        r_passe = Val(InputBox(g_Local.GetText(Asy.IdRes, "_#0927", _
                                               "Entrez le mot de passe fourni par TelviRia") & " : ", _
                               s_MsgTitle))
        ' The number must equal a value computed from the current day. Any other value stops the
        ' creation.
        If Not r_passe = (Today.Year + Today.Month + Today.Day) * 77 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#1220", "mot de passe invalide."))
            Exit Sub
        End If

        With Formulaire_Traitement
            .StartPosition = FormStartPosition.CenterParent
            .App_Synchro = _AppSynchro
            .Chaine_SQL = ""
            ' Add mode, starting with no SQL text.
            .Formulaire_Configurer(eModeSaisie.eAjout)
            If Not .ShowDialog = DialogResult.OK Then
                .Dispose()
                Exit Sub
            End If
            .Dispose()
            ' The dialog was disposed above, but its Chaine_SQL property is still read here for
            ' the confirmation and the call below.
            If Not MsgBox(g_Local.GetText(Asy.IdRes, "_#1241", "La requête :%/'%1'%/ va être ajoutée à la liste des traitements.", .Chaine_SQL) & vbCrLf & _
                g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), _
                MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
                s_MsgTitle) = MsgBoxResult.No Then

                ' After this the manual list allows Modify and Delete, and the closing step is
                ' told that something changed.
                _AppSynchro.Traitement_Ajouter_Manuel(.Chaine_SQL)
                _Flag_Traitement_Manuel_Cree = True
                _Flag_Modification_Effectuee = True
                ' Full reload so the new treatment appears with its code and session.
                Maintenance_Charger_grille_3()
            End If
        End With
    End Sub

    '--------------------------------------------------------------------------------
    '   Modifier un traitement SQL
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Modifier_Traitement()
        ' Opens the selected treatment. Treatments from another session are opened read-only, and
        ' those of the current session in edit mode. On OK the SQL is sent back and the grid
        ' reloaded.
        Dim Formulaire_Traitement As New frmAdminTraitement
        Dim dr_Traitement As dsTraitement0.crmx_traitementRow

        With gri_Param
            If Not .CurrentRowIndex = -1 Then
                ' The grid index is a position in the filtered and sorted view, so the row is
                ' taken from the view, not from the table.
                dr_Traitement = dv_ListeTraitement.Item(.CurrentRowIndex).Row
                With Formulaire_Traitement
                    .StartPosition = FormStartPosition.CenterParent
                    .App_Synchro = _AppSynchro
                    .Chaine_SQL = dr_Traitement.requete_sql
                    ' Only treatments created in the current session can be edited.
                    If Not dr_Traitement.id_session = _AppSynchro.Id_Session Then
                        .Formulaire_Configurer(eModeSaisie.eConsult)
                    Else
                        .Formulaire_Configurer(eModeSaisie.eModif)
                    End If

                    If Not .ShowDialog = DialogResult.OK Then
                        .Dispose()
                        Exit Sub
                    End If

                    .Dispose()
                    ' la modification a été validée
                    _AppSynchro.Traitement_Modifier_Manuel(dr_Traitement.code_traitement, .Chaine_SQL)
                    ' The list is reloaded from the synchronisation object after the change.
                    Maintenance_Charger_grille_3()
                End With
            End If
        End With
    End Sub

    '--------------------------------------------------------------------------------
    '   Supprimer un traitement SQL
    '--------------------------------------------------------------------------------
    Private Sub Maintenance_Supprimer_Traitement()
        ' Deletes a manual treatment of the current session after confirmation, and reports the
        ' synchronisation object's error message when the deletion fails.
        Dim dr_Traitement As dsTraitement0.crmx_traitementRow
        Dim s_MsgTitle As String

        With gri_Param
            If Not .CurrentRowIndex = -1 Then
                ' Position in the view again, as in Maintenance_Modifier_Traitement.
                dr_Traitement = CType(dv_ListeTraitement.Item(.CurrentRowIndex).Row, dsTraitement0.crmx_traitementRow)
                ' Treatments from other sessions are refused.
                If dr_Traitement.id_session <> _AppSynchro.Id_Session Then
                    MsgBox(g_Local.GetText(Asy.IdRes, "_#0501", "Cet élément ne peut pas être supprimé."), MsgBoxStyle.Exclamation, "")
                Else
                    s_MsgTitle = g_Local.GetText(Asy.IdRes, "_#1242", "Suppression d'un traitement")
                    If Not MsgBox(g_Local.GetText(Asy.IdRes, "_#1386", "%1 va être supprimé de la liste des traitements.", dr_Traitement.code_traitement) & vbCrLf & _
                                  g_Local.GetText(Asy.IdRes, "_#0044", "Confirmez-vous ?"), _
                                  MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, _
                                  s_MsgTitle) = MsgBoxResult.No Then
                        ' Confirmation de suppression

                        If _AppSynchro.Traitement_Supprimer_Manuel(dr_Traitement.code_traitement) Then
                            ' Reload only on success. On failure the list stays as it was.
                            Maintenance_Charger_grille_3()
                        Else
                            MsgBox(g_Local.GetText(Asy.IdRes, "_#0051", "Suppression impossible") & " : " & _AppSynchro.ErrorMsg, _
                                   MsgBoxStyle.Critical, s_MsgTitle)
                        End If
                    End If
                End If
            End If
        End With
    End Sub
#End Region

#Region "Ev des colonnes de la grille de Paramètre"
    ''' <summary>
    ''' Shared row colouring for parameter grids. The handler is attached to each column style in
    ''' Param_Charger_grille.
    ''' </summary>
    Private Sub Gri_Param_FormatterCellules(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)
        gri_Param.SetRowBrushes(e)
    End Sub

    ''' <summary>
    ''' Same row colouring, with rows of the current session drawn in blue, judged by the session id
    ''' in column 0.
    ''' </summary>
    Private Sub Gri_Traitement_FormatterCellules(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSFormatCellEventArgs)

        gri_Param.SetRowBrushes(e)
        ' Les traitements de la session courante sont affichés en bleu
        If gri_Param.Item(e.Row, 0) = _AppSynchro.Id_Session Then
            e.ForeBrush = Brushes.Blue
        End If

    End Sub

    ''' <summary>
    ''' Detaches Gri_Param_FormatterCellules from every text column of the first style. Any
    ''' exception is swallowed so closing or a layout change cannot fail here. Handlers of the
    ''' treatment formatter are not detached.
    ''' </summary>
    Private Sub gri_param_Deconnecter_Evenements()

        Try
            ' No style yet means nothing to detach.
            If gri_Param.TableStyles.Count > 0 Then
                For Each dtc_Col As DataGridColumnStyle In gri_Param.TableStyles(0).GridColumnStyles
                    If TypeOf dtc_Col Is VSDataGridTextBoxColumn Then
                        RemoveHandler CType(dtc_Col, VSDataGridTextBoxColumn).CellFormat, AddressOf Gri_Param_FormatterCellules
                    End If
                Next
            End If
        Catch
        End Try
    End Sub

    '--------------------------------------------------------------------------------
    '   Saisir ou consulter un élément 
    '--------------------------------------------------------------------------------
    Private Sub gri_Param_DoubleClick(ByVal sender As System.Object, ByVal e As CalreVo.Controls.VSCellPositionEventArgs) Handles gri_Param.DoubleClick
        ' On the maintenance tab a double-click opens the treatment whatever the button states.
        If ongr_Param.SelectedTab Is ong_Param3 Then
            Maintenance_Modifier_Traitement()
            Exit Sub
        End If

        ' On the parameter tabs it follows the Modify button state.
        If Me.btn_ts_Param_Modifier.Enabled Then
            Param_Modifier()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '   Créer un élément 
    '--------------------------------------------------------------------------------
    Private Sub gri_Param_BackgroundDoubleClick() Handles gri_Param.BackgroundDoubleClick

        ' Creating from an empty area follows the New button state on every tab.
        If Me.btn_ts_Param_Nouveau.Enabled Then
            If ongr_Param.SelectedTab Is ong_Param3 Then
                Maintenance_Nouveau_Traitement()
                Exit Sub
            End If
            Param_Nouveau()
        End If
    End Sub

    ''' <summary>
    ''' Puts the clicked cell's full text in the tooltip, which helps when a column is too narrow to
    ''' show it.
    ''' </summary>
    Private Sub gri_Param_LeftClick(sender As Object, e As VSCellPositionEventArgs) Handles gri_Param.LeftClick
        ' Null cells leave the previous tooltip in place.
        If Not IsDBNull(gri_Param.Item(e.Row, e.Column)) Then
            _ToolTip.SetToolTip(gri_Param, CType(gri_Param.Item(e.Row, e.Column), String))
        End If
    End Sub
#End Region

#Region "Ev des listes de la grille de Paramètre"
    ''' <summary>
    ''' A click reloads even when the selected item did not change. A click that also changes the
    ''' selection runs the load from both handlers.
    ''' </summary>
    Private Sub lis_Param1_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param1.Click
        Param_Charger_grille_1()
    End Sub

    Private Sub lis_Param1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param1.SelectedIndexChanged
        ' Ignored while a loader is changing the selection itself.
        If Not Me._FormulaireCharge Then Exit Sub
        Param_Charger_grille_1()
    End Sub

    Private Sub lis_Param2_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param2.Click
        Param_Charger_grille_2()
    End Sub

    Private Sub lis_Param2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param2.SelectedIndexChanged
        If Not Me._FormulaireCharge Then Exit Sub
        Param_Charger_grille_2()
    End Sub

    ''' <summary>
    ''' Re-applies the automatic or manual filter and the button states.
    ''' </summary>
    Private Sub lis_Param3_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param3.Click
        Maintenance_Filtrer_Liste_Traitement()
    End Sub

    Private Sub lis_Param3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles lis_Param3.SelectedIndexChanged
        If Not Me._FormulaireCharge Then Exit Sub
        Maintenance_Filtrer_Liste_Traitement()
    End Sub
#End Region

#Region "Ev du combobox de la grille des Param"
    ''' <summary>
    ''' Switching environment rebuilds every environment-bound object, re-evaluates the ERP link,
    ''' and reloads the per-environment grid.
    ''' </summary>
    Private Sub cbo_Env_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cbo_env.SelectedIndexChanged
        If Not Me._FormulaireCharge Then Exit Sub

        ' Same construction as in Param_Charger_Environnement, using the newly selected id.
        _App_Generique = New claAppGenerique(cbo_env.SelectedValueMember, g_WinUser.Id_User)
        _App_Cache = New claAppCache(cbo_env.SelectedValueMember, _oBag.UserInfo, False)
        _App_Geo = New claAppGeo(cbo_env.SelectedValueMember)
        _App_MetaConfig = New claAppMetaConfig(_oBag, cbo_env.SelectedValueMember, CType(0, eSchemaTable))
        _App_OpportConfig = New claAppOpportConfig(_oBag, cbo_env.SelectedValueMember)
        ' Must run before the grid reload, because the grid reads _Flag_Env_Importable_ERP for the
        ' cod_erp column and the import button.
        Param_Definir_Si_Env_importable_ERP()

        ' The combo sits on the per-environment tab, so grid 2 is the one reloaded.
        Param_Charger_grille_2()
    End Sub

    ''' <summary>
    ''' A new parent value refills ds_ListeParam in place. The column styles stay, since the table
    ''' layout does not change.
    ''' </summary>
    Private Sub cbo_Filtre_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cbo_Filtre.SelectedIndexChanged
        If Not Me._FormulaireCharge Then Exit Sub

        ' num_ordre order, as for the other reloads.
        Param_Recharger_Dataset(False)
        ' Row counts differ per parent, so the delete limits are recomputed.
        Param_Agencer_Boutons_Grille()
    End Sub

    ''' <summary>
    ''' Loads the grid that belongs to the newly selected tab.
    ''' </summary>
    Private Sub ongr_Param_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles ongr_Param.SelectedIndexChanged
        If Not _FormulaireCharge Then Exit Sub

        If ongr_Param.SelectedTab Is ong_Param1 Then
            Param_Charger_grille_1()
            Exit Sub
        End If

        If ongr_Param.SelectedTab Is ong_Param2 Then
            Param_Charger_grille_2()
            Exit Sub
        End If

        If ongr_Param.SelectedTab Is ong_Param3 Then
            Maintenance_Charger_grille_3()
            Exit Sub
        End If
    End Sub
#End Region

#Region "Ev du ToolStrip de commande de Grille"
    ''' <summary>
    ''' On the maintenance tab, New creates a treatment. Elsewhere it adds a parameter row.
    ''' </summary>
    Private Sub btn_ts_Param_Nouveau_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Nouveau.Click
        If ongr_Param.SelectedTab Is ong_Param3 Then
            Maintenance_Nouveau_Traitement()
            Exit Sub
        End If

        Param_Nouveau()
    End Sub

    Private Sub btn_ts_Param_Modifier_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Modifier.Click
        If ongr_Param.SelectedTab Is ong_Param3 Then
            Maintenance_Modifier_Traitement()
            Exit Sub
        End If

        Param_Modifier()
    End Sub

    Private Sub btn_ts_Param_Supprimer_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Supprimer.Click
        If ongr_Param.SelectedTab Is ong_Param3 Then
            Maintenance_Supprimer_Traitement()
            Exit Sub
        End If

        Param_Supprimer()
    End Sub

    ''' <summary>
    ''' False means move up, i.e. swap with the previous row.
    ''' </summary>
    Private Sub btn_ts_Param_Monter_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Monter.Click
        Param_Echanger_Ordre(False)
    End Sub

    Private Sub btn_ts_Param_Descendre_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Descendre.Click
        Param_Echanger_Ordre(True)
    End Sub

    ''' <summary>
    ''' Renumbers the whole list in label order.
    ''' </summary>
    Private Sub btn_ts_Param_Ordonner_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ts_Param_Ordonner.Click
        Param_Ordonner()
    End Sub

#End Region

#Region "Ev des boutons du bas de formulaire"

    ''' <summary>
    ''' Session object for parameter administration. Debute_Administration_Parametres creates it,
    ''' and Termine_Administration_Parametres releases it when the form closes.
    ''' </summary>
    Dim WithEvents _AppSynchro As claAppSynchroCRM
    ''' <summary>
    ''' Progress window shown while the session starts and again while it ends.
    ''' </summary>
    Dim _frmSynchro As frmSynchro

    ''' <summary>
    ''' Starts the session, wiring the progress event before the long call so the window updates
    ''' during it. On failure it closes the window and shows the session report.
    ''' </summary>
    Private Function Debute_Administration_Parametres() As Boolean
        ' Initialiser l'instance de la syncho 
        _AppSynchro = New claAppSynchroCRM(_oBag, g_WinUser.Option_CRM_Acceder_Admin_Uniquement)
        ' The handler is added explicitly. f_Rafraichir_Fenetre_Progression copies the session's
        ' progress fields into _frmSynchro.
        AddHandler _AppSynchro.ev_RafraichirFenetreProgression, AddressOf f_Rafraichir_Fenetre_Progression

        ' Afficher la fenêtre de progression
        _frmSynchro = New frmSynchro
        With _frmSynchro
            .Text = g_Local.GetText(Asy.IdRes, "_#0418", "Progression de la synchronisation")
            .Formulaire_Configurer()
            .StartPosition = FormStartPosition.CenterScreen
            .Show()
        End With
        ' The function's result is the session start result, which Formulaire_Configurer checks.
        Debute_Administration_Parametres = _AppSynchro.Debute_Administration_Parametres
        Me.Refresh()

        ' On success the window is left as is. Termine_Administration_Parametres shows it again
        ' and closes it.
        If Not Debute_Administration_Parametres Then
            _frmSynchro.Close()
            _frmSynchro.Dispose()
            MsgBox(g_Local.GetText(Asy.IdRes, "_#2088", "L'initialisation de l'administration des paramètres s'est terminée en erreur !") _
                    & System.Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
        End If
    End Function

    ''' <summary>
    ''' Ends the session, telling it whether anything changed. It shows the report on failure and
    ''' drops the session object.
    ''' </summary>
    Private Sub Termine_Administration_Parametres()
        ' Guards against closing without a session object.
        If _AppSynchro Is Nothing Then
            MsgBox("Internal error : _App_Synchro n'est pas initialisé.")
            Exit Sub
        End If

        ' Shown again so progress of the final save is visible.
        _frmSynchro.Show()

        ' _Flag_Modification_Effectuee lets the session know whether parameters changed.
        Dim flag_Termine_OK As Boolean = _AppSynchro.Termine_Administration_Parametres(_Flag_Modification_Effectuee)
        _frmSynchro.Close()
        _frmSynchro.Dispose()
        Me.Refresh()

        If Not flag_Termine_OK Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#2089", "La sauvegarde des parametres sur le serveur s'est terminée en erreur !") _
                    & System.Environment.NewLine & _AppSynchro.CompteRendu_Session, MsgBoxStyle.Exclamation, "")
        End If
        ' Released after ending, and f_Rafraichir_Fenetre_Progression returns early once it is
        ' Nothing.
        _AppSynchro = Nothing
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_OK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the ERP import form for the current table and environment with a copy of the grid's
    ''' dataset. It marks a change and reloads when the import is confirmed.
    ''' </summary>
    Private Sub btn_ImportERP_x_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btn_ImportERP_2.Click
        Dim FormEnv_ERP As New frmAdminParamERP
        Dim dr_Env As dsEnv0.crmp_envRow

        ' The environment row gives the id and ERP code passed to the import form.
        dr_Env = ds_ListeEnv.crmp_env.FindByid_env(cbo_env.SelectedValueMember)
        With FormEnv_ERP
            .StartPosition = FormStartPosition.CenterParent
            ._Id_Env = dr_Env.id_env
            ._Id_Table_Param = _Id_Table_Grille
            ._Nom_Table_Param = lbl_ts_Param_Titre.Text
            ' The import form gets a copy, so the grid's dataset changes only through the reload
            ' below.
            .ds_ListeParam2 = ds_ListeParam.Copy

            ._App_Synchro = _AppSynchro
            ' A null ERP code is passed as an empty string.
            If dr_Env.Iscod_erpNull Then
                ._Cod_ERP_Env = ""
            Else
                ._Cod_ERP_Env = dr_Env.cod_erp
            End If
            If .Formulaire_Configurer(_oBag) Then
                If .ShowDialog = DialogResult.OK Then
                    'La saisie a été effectuée
                    Me._Flag_Modification_Effectuee = True  'la modification a été effectuée
                    ' Refreshes the grid with the imported rows in num_ordre order.
                    Param_Recharger_Dataset(False)
                End If
            End If
            .Dispose()
        End With
        FormEnv_ERP = Nothing
    End Sub

    ''' <summary>
    ''' Handler for the session's progress event. It copies title, percentage and state into the
    ''' progress window and asks it to repaint.
    ''' </summary>
    Private Sub f_Rafraichir_Fenetre_Progression()

        ' Events arriving after the session was released are ignored.
        If _AppSynchro Is Nothing Then Exit Sub

        With _frmSynchro
            .TitreProgression = _AppSynchro.BasesProgression
            .PourcentageProgression = _AppSynchro.PourcentageProgression
            .EtatProgression = _AppSynchro.EtatProgression
            .ModifieEtatProgression()
        End With

    End Sub

#End Region

End Class
