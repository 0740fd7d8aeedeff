' Copies ERP data into the local cube database. Each selected cube table is brought up to date
' block by block, then each annex table, then the sync dates are stored and the indexes may be
' reorganised. Synchroniser_Cubes drives the run. Synchroniser_Table_Cube compares the ERP block
' list with the local maximum update date, reloads changed blocks, checks row counts and reloads
' whole blocks that still differ; Synchroniser_Table_Annexe works the same way for each annex
' table. _App_Cube, the _ds_ datasets and the progression counters are shared fields that each
' step resets or replaces, so the steps must run in the order Synchroniser_Cubes calls them.
' Results leave the class only through its events, its read-only properties and f_AffMsg.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexCube
Imports CalreVo
Imports CalreVo.Kernel

Public Partial Class claWinCubeSynchro

    Private _oBag As ReflexClient.Common.claBag

    ''' <summary>
    ''' Narrowed to Byte from the constructor's Integer argument. It is used both as a registry key
    ''' suffix and as the id_env written into loaded rows.
    ''' </summary>
    Protected _Id_env_Local As Byte
    Private _Cod_Env_Consolidation As String
    Private _Prefixe_Env_Consolidation As String
    ''' <summary>
    ''' Chosen once in the constructor from the application's consolidation base type. It selects
    ''' which registry keys are read, whether the second cube object for environment 1 is built, and
    ''' whether consolidation entries, unfilled-column memorisation, configurable columns and index
    ''' reorganisation run.
    ''' </summary>
    Private _Type_Synchro As eTypeSynchroCube

    Public Enum eTypeSynchroCube As Byte
        Normale
        Phase1_Consolidation
        Client_Consolidation
    End Enum

    Private _Premier_env_a_consolider As Boolean = False
    Private _Dernier_env_a_consolider As Boolean = False
    Private _Forcer_Memorisation_n_r As Boolean = False

    Private _oBaseERP As claAppBaseCube

    ''' <summary>
    ''' Replaced by every f_Creer_AppCube call. After a cube has been processed it still points at
    ''' that cube, and the annex, registry and index steps that follow use whichever cube was built
    ''' last.
    ''' </summary>
    Private _App_Cube As claAppCubeAbstract
    ''' <summary>
    ''' Built only in Phase1_Consolidation. It opens the same cube type on environment 1, whose
    ''' registry holds the per-environment year and select settings.
    ''' </summary>
    Private _App_Cube_Env1 As claAppCubeAbstract
    ''' <summary>
    ''' Created only in Phase1_Consolidation. It loads and saves the consolidation entries held in
    ''' _ds_Conso.
    ''' </summary>
    Private _App_CubeConso As claAppCubeConso
    Private _App_Schema As New claAppSchemaBase

    ''' <summary>
    ''' Block list (one row per num_bloc_data with nb_enr and max_date_maj). It is rebuilt by
    ''' Init_ds_ListeBloc before each load and disposed at the end of each cube.
    ''' </summary>
    Private _ds_ListeBloc As DataSet
    ''' <summary>
    ''' Holds the rows of the block currently being loaded from the ERP; each load disposes the
    ''' previous instance first.
    ''' </summary>
    Private _ds_BlocERP As DataSet
    ''' <summary>
    ''' Holds the rows of the annex table being synchronised, loaded either from a date onward or in
    ''' full.
    ''' </summary>
    Private _ds_TableERP As DataSet
    Private _ds_TableSortie As DataSet
    ''' <summary>
    ''' Consolidation entries of the current annex table. Filled by Charger_Table_Consolidation,
    ''' extended by Mise_a_Jour_Table_Consolidation and saved at the end of
    ''' Synchroniser_Table_Annexe.
    ''' </summary>
    Private _ds_Conso As dsConsolidation0

    Private _dt_Config As dsCubeConfig.dtCubeConsolidationDataTable
    Private _dt_HistoConso As dsCubeConfig.dtCubeConsolidationDataTable

    Private _Liste_Cubes_Synchro As List(Of eTypeCube)

    Private _Lib_Cube_En_Cours As String = ""

    Private _MsgAction As String = ""

    Private _Message_Warning_Final As String = ""

    Private _Valeur_Progression As Integer = 0
    Private _Message_Progression As String = ""

    Private _NbUniteProgressionTotal As Integer = 0
    Private _NbUniteProgressionCourante As Integer = 0

    Private _NumBlocCourant As Integer = 0
    Private _NbBlocsTotal As Integer = 0
    Private _CodeBloc As String = ""
    ''' <summary>
    ''' -1 means the count is not known for the current step; the two counts are reset to -1 at each
    ''' new block or cube.
    ''' </summary>
    Private _NbEnrBlocDistant As Integer = -1
    Private _NbEnrBlocLocal As Integer = -1
    Private _Date_Synchronisation As Date
    ''' <summary>
    ''' Starts at the default Date value and is raised to the largest local maximum update date seen
    ''' over all synchronised cubes.
    ''' </summary>
    Private _Date_Fraicheur As Date
    Private _Date_Consolidation As Date
    ''' <summary>
    ''' True when the annex table must be rewritten in full because its consolidation entry count
    ''' differs from its local row count.
    ''' </summary>
    Private _Flag_Consolidation As Boolean = False
    ''' <summary>
    ''' Set by a cube whose written rows reach ctPourcentageReorgIndex percent of its ERP rows, or
    ''' by Reorganiser_Index when the last reorganisation is older than a month.
    ''' </summary>
    Private _Flag_Reorganiser_Index As Boolean = False
    ''' <summary>
    ''' Labels of cubes whose ERP row count changed during their synchronisation; turned into the
    ''' final warning text.
    ''' </summary>
    Private _Liste_Lib_Cube_Calcul_ERP_En_cours As List(Of String)

    ''' <summary>
    ''' Progress weights: each cube counts 100000 units, each annex table 100, and the index
    ''' reorganisation 10000. The UI bar therefore advances mostly during cube tables.
    ''' </summary>
    Private Const ctNbUniteProgressionTableCube As Integer = 100000
    Private Const ctNbUniteProgressionTableAnnexe As Integer = 100

    Private Const ctNbUniteProgressionReorganizeIndexes As Integer = 10000
    ''' <summary>
    ''' Threshold in percent of written rows versus ERP rows before a cube triggers an index
    ''' reorganisation.
    ''' </summary>
    Private Const ctPourcentageReorgIndex As Integer = 10

    Public Property dt_HistoConso As dsCubeConfig.dtCubeConsolidationDataTable
        Get
            Return _dt_HistoConso
        End Get
        Set(value As dsCubeConfig.dtCubeConsolidationDataTable)
            _dt_HistoConso = value
        End Set
    End Property
    Public Property Forcer_Memorisation_n_r As Boolean
        Get
            Return _Forcer_Memorisation_n_r
        End Get
        Set(value As Boolean)
            _Forcer_Memorisation_n_r = value
        End Set
    End Property

    Public ReadOnly Property Lib_Cube_En_Cours As String
        Get
            Return _Lib_Cube_En_Cours
        End Get
    End Property

    ''' <summary>
    ''' The progression properties are meant to be read by handlers of the Progression_ events,
    ''' which carry no arguments of their own.
    ''' </summary>
    Public ReadOnly Property NbUniteProgressionTotal As Integer
        Get
            Return _NbUniteProgressionTotal
        End Get
    End Property
    Public ReadOnly Property NbUniteProgressionCourante As Integer
        Get
            Return _NbUniteProgressionCourante
        End Get
    End Property
    Public ReadOnly Property Valeur_Progression As Integer
        Get
            Return _Valeur_Progression
        End Get
    End Property
    Public Property Message_Progression As String
        Set(value As String)
            _Message_Progression = value
        End Set
        Get
            Return _Message_Progression
        End Get
    End Property

    Public ReadOnly Property Message_Warning_Final As String
        Get
            Return _Message_Warning_Final
        End Get
    End Property

    Public ReadOnly Property NumBlocCourant As Integer
        Get
            Return _NumBlocCourant
        End Get
    End Property
    Public ReadOnly Property NbBlocsTotal As Integer
        Get
            Return _NbBlocsTotal
        End Get
    End Property
    Public ReadOnly Property CodeBloc As String
        Get
            Return _CodeBloc
        End Get
    End Property
    ''' <summary>
    ''' For the current block: ERP row count from the block list, and local row count once it has
    ''' been read (-1 until then).
    ''' </summary>
    Public ReadOnly Property NbEnrBlocDistant As Integer
        Get
            Return _NbEnrBlocDistant
        End Get
    End Property

    Public ReadOnly Property NbEnrBlocLocal As Integer
        Get
            Return _NbEnrBlocLocal
        End Get
    End Property

    ''' <summary>
    ''' The synchronisation mode follows g_AppLayer.Type_Base_Consolidation: Maitre gives
    ''' Phase1_Consolidation, Commune gives Client_Consolidation, any other value gives Normale.
    ''' p_Id_Env_Local is converted to Byte, so it must lie in 0 to 255.
    ''' </summary>
    Public Sub New(ByVal p_oBag As ReflexClient.Common.claBag,
                   ByVal p_oBaseERP As claAppBaseCube,
                   ByVal p_Id_Env_Local As Integer, ByVal p_Cod_Env_Consolidation As String)

        Me._oBag = p_oBag

        _Id_env_Local = p_Id_Env_Local
        _Cod_Env_Consolidation = p_Cod_Env_Consolidation
        ' The prefix is the consolidation code plus a dash.
        _Prefixe_Env_Consolidation = p_Cod_Env_Consolidation & "-"
        _oBaseERP = p_oBaseERP

        ' Both dates start at the current time; Synchroniser_Cubes sets the sync date again,
        ' truncated to seconds, at each run.
        _Date_Synchronisation = Now
        _Date_Fraicheur = Nothing
        _Date_Consolidation = Now
        _Forcer_Memorisation_n_r = False

        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Maitre Then
            Me._Type_Synchro = eTypeSynchroCube.Phase1_Consolidation
        ElseIf g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.Commune Then
            Me._Type_Synchro = eTypeSynchroCube.Client_Consolidation
        Else
            Me._Type_Synchro = eTypeSynchroCube.Normale
        End If
        ' Only phase 1 consolidation needs the helper that reads and writes consolidation entries.
        If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
            _App_CubeConso = New claAppCubeConso(p_oBag)
        End If
    End Sub

    ''' <summary>
    ''' Show and hide frame each cube or annex table. Raffraichir_Valeurs signals that
    ''' Valeur_Progression or Message_Progression changed. Raffraichir_Action carries the current
    ''' value, total and step text.
    ''' </summary>
    Public Event Progression_Montrer()
    Public Event Progression_Cacher()
    Public Event Progression_Raffraichir_Valeurs()
    Public Event Progression_Raffraichir_Action As ProcessingStepEventHandler

    ''' <summary>
    ''' Runs a full synchronisation and returns False at the first cube, annex table or index step
    ''' that fails; the failure has already been shown or logged by f_AffMsg. Cubes with a parent or
    ''' built from CRM tables are dropped first. A cube whose ERP count moves during the run does
    ''' not fail: it is listed in the warning exposed by Message_Warning_Final.
    ''' </summary>
    Public Function Synchroniser_Cubes(ByVal p_Liste_Cubes As List(Of eTypeCube)) As Boolean

        'On filtre la liste pour deselectionner tous les cubes qui ne se synchronisent pas nativement
        _Liste_Cubes_Synchro = Filtrer_Cubes_Synchronisables(p_Liste_Cubes)

        ' Variables globales_
        _Lib_Cube_En_Cours = ""
        _Message_Warning_Final = ""
        ' Reset each run so warnings from an earlier run on the same instance are not repeated.
        _Liste_Lib_Cube_Calcul_ERP_En_cours = New List(Of String)

        _Flag_Reorganiser_Index = False

        ' Truncated to whole seconds before being stored as the sync date.
        _Date_Synchronisation = DateTimeTools.DateTimeInSeconds(Now)
        _Date_Fraicheur = Nothing

        ' Initialisation Cube Annexes
        _App_Schema.Init_TablesCube_Annexes()

        ' Registry writes and annex tables need a cube object even when the filtered list is
        ' empty, so the first licensed cube is used if none was built yet.
        If _App_Cube Is Nothing Then
            If Not f_Creer_AppCube(claAppCubeProvider.Liste_Cube_Licence(0)) Then
                Return False
            End If
        End If

        ' Calcul du nombre d'unités total du travail
        _NbUniteProgressionTotal = _App_Schema.Tables.Count * ctNbUniteProgressionTableAnnexe
        _NbUniteProgressionTotal += ctNbUniteProgressionTableCube * _Liste_Cubes_Synchro.Count
        If _Type_Synchro <> eTypeSynchroCube.Phase1_Consolidation Then
            ' Réorganisation des index
            _NbUniteProgressionTotal += ctNbUniteProgressionReorganizeIndexes
        End If


        ' Initialisation de la progression
        _NbUniteProgressionCourante = 0
        ' Registry versions and ERP identity are written before any cube so they exist even if a
        ' cube fails.
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

        ' Synchro infos PrileZa
        Synchroniser_Infos_ERP()

        ' On traite un a un les cubes
        For Each vp_TypeCube In _Liste_Cubes_Synchro
            ' Each call replaces _App_Cube with that cube's object, and the first failure stops
            ' the whole run.
            If Not Synchroniser_Table_Cube(vp_TypeCube) Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1014", "Mise à jour terminée en erreur lors de la synchronisation d'une table du cube %1.", _Lib_Cube_En_Cours),
                         MsgBoxStyle.Critical)
                Return False
            End If
        Next

        ' Memorisation du dernier id_env_erp de la phase2 
        If _Type_Synchro <> eTypeSynchroCube.Phase1_Consolidation Then
            ' Runs on the object of the last cube processed, or on the first licensed cube when
            ' the list was empty.
            _App_Cube.Memoriser_Indicateur_GroupeAZero_TableSociete()
        End If

        ' Traitement des tables annexes
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#1081", "Synchronisation des tables annexes.")
        g_AppLayer.Ajouter_Info_Journal(_MsgAction)
        ' In batch mode this message also reaches the batch journal through f_AffMsg.
        If _oBag.GlobalInfo.ModeBatch Then
            f_AffMsg(_MsgAction, MsgBoxStyle.Information)
        End If
        ' On traite un a un les tables Annexes
        For Each vp_Pair In _App_Schema.Tables
            ' Pairs map each schema table id to its table name.
            If Not Synchroniser_Table_Annexe(vp_Pair.Key, vp_Pair.Value) Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1015", "Mise à jour terminée en erreur lors de la synchronisation d'une table annexe."),
                         MsgBoxStyle.Critical)
                Return False
            End If
        Next

        ' Memorisation des dates de synchro
        Memoriser_Historique_Synchronisation()


        ' Verification du warning calcul ERP
        f_Construire_message_Warning_calcul_en_cours()

        ' Reorganisation des index
        If _Type_Synchro <> eTypeSynchroCube.Phase1_Consolidation Then
            ' Only Normale and Client_Consolidation reorganise; whether anything runs depends on
            ' _Flag_Reorganiser_Index and the last reorganisation date.
            If Not Reorganiser_Index() Then
                Return False
            End If
        End If

        ' Progression
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#0581", "Mise à jour terminée.")
        g_AppLayer.Ajouter_Info_Journal(_MsgAction)
        f_Progression_Raffraichir_Action(_MsgAction)
        ' Forces the bar to its total even when the sum of steps fell short, for example after an
        ' early return inside a cube.
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionTotal)

        Return True
    End Function

#Region "Synchro infos PrileZa"

    ''' <summary>
    ''' Writes into the environment registry, for each synchronised cube, its ERP version under
    ''' "VersionERP" followed by the cube type. A cube missing from Version_ERP is skipped. The ERP
    ''' company name and environment id are written as well.
    ''' </summary>
    Private Sub Synchroniser_Infos_ERP()

        ' Maj Versions ERP et Infos  
        For Each vp_TypeCube In _Liste_Cubes_Synchro
            If (_oBaseERP.Version_ERP.ContainsKey(vp_TypeCube)) Then
                _App_Cube.Registre_WriteKey_Env("VersionERP" & vp_TypeCube, _oBaseERP.Version_ERP(vp_TypeCube), False)
            End If
        Next

        ' Maj Infos
        _App_Cube.Registre_WriteKey_Env("RaisonSocialeERP", _oBaseERP.Raison_Sociale_ERP, False)
        _App_Cube.Registre_WriteKey_Env("IdEnvERP", _oBaseERP.Id_Env_ERP, False)
    End Sub

#End Region

#Region "Synchro Tables Cubes"

    ''' <summary>
    ''' Brings one cube table in line with the ERP in up to two passes. The incremental pass
    ''' reloads, from each block whose ERP max_date_maj is later than the local maximum date, the
    ''' rows newer than that date. If the ERP still holds the same number of rows as at the start
    ''' but the local count differs, a verification pass compares per-block counts and reloads any
    ''' differing block in full. It returns True, skipping the later steps, when the ERP row count
    ''' moved during either pass.
    ''' </summary>
    Private Function Synchroniser_Table_Cube(ByVal p_TypeCube As eTypeCube) As Boolean

        ' Locals
        Dim vl_Dr_BlocERP As DataRow
        Dim vl_Dr_BlocLocal As DataRow
        Dim l_nb_lignes_cumulees As Integer = 0
        Dim l_nb_lignes_bloc As Integer = 0
        Dim l_nb_lignes_avant As Integer = 0
        Dim l_nb_lignes_Table_ERP_avant As Integer = 0
        Dim l_nb_lignes_Table_Cube_aprês_Relecture As Integer = 0
        Dim l_nb_lignes_Table_ERP_après_Relecture As Integer = 0
        Dim vl_MsgBloc As String
        Dim vl_MaxDateLocale As Date
        Dim vl_blocs_ecrits As Boolean = False
        Dim vl_Table_Vide As Boolean = False

        ' Codes of blocks written in either pass; passed to Mise_a_Jour_Colonnes_Configurables so
        ' the recalculation can be limited to them.
        Dim vp_Liste_Blocs_Modifies As New List(Of String)

        ' Creation de l'App Cube local
        If Not f_Creer_AppCube(p_TypeCube) Then
            ' _App_Cube could not be built, so the label comes from the enum name instead of the
            ' cube title.
            _Lib_Cube_En_Cours = System.Enum.GetName(GetType(eTypeCube), p_TypeCube)
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", _Lib_Cube_En_Cours),
                     MsgBoxStyle.Critical)
            Return False
        End If

        If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
            ' Phase 1 reads this environment's year and select settings from environment 1's
            ' registry, so that cube object must exist too.
            If Not f_Creer_AppCube_Env1(p_TypeCube) Then
                _Lib_Cube_En_Cours = System.Enum.GetName(GetType(eTypeCube), p_TypeCube)
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", _Lib_Cube_En_Cours),
                         MsgBoxStyle.Critical)
                Return False
            End If
        End If

        ' Initialisation des variables globales
        _Lib_Cube_En_Cours = _App_Cube.Info.TitreCube

        ' Progression
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#0783", "Synchronisation du cube %1", _App_Cube.Info.TitreCube)
        g_AppLayer.Ajouter_Info_Journal(_MsgAction)
        If _oBag.GlobalInfo.ModeBatch Then
            f_AffMsg(_MsgAction, MsgBoxStyle.Information)
        End If
        ' From here _MsgAction is the prefix of every step message for this cube.
        _MsgAction &= " : "
        _NbBlocsTotal = 0
        _NumBlocCourant = 0
        _CodeBloc = ""
        _NbEnrBlocDistant = -1
        _NbEnrBlocLocal = -1
        ' The bar stays hidden until the first block is reached, so a cube whose ERP returns no
        ' blocks never shows it.
        f_Progression_Cacher()

        ' Lecture de la date max local dans le
        ' cube pour identifier les blocs à synchroniser
        Dim vl_MinAnnee_Local, vl_Condition_Select_Cube, vl_ListeColonnesCube As String
        ' Key names depend on the mode. Phase 1 reads environment 1's registry with the suffix "_"
        ' and the local id; Client_Consolidation with the server consolidation option reads its
        ' own registry with that suffix; otherwise plain keys are used. Example: cube code C and
        ' local environment 3 give the key CAnneeMini_3.
        If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
            vl_MinAnnee_Local = _App_Cube_Env1.Registre_ReadKey_Env(_App_Cube.CodeCube & "AnneeMini_" & _Id_env_Local, "", False)
            vl_Condition_Select_Cube = _App_Cube_Env1.Registre_ReadKey_Env(_App_Cube.CodeCube & "ComplementSelect_" & _Id_env_Local, "", False)
        ElseIf _Type_Synchro = eTypeSynchroCube.Client_Consolidation Then
            If g_AppLayer.Registry_Srv_Option_Consolidation = True Then
                vl_MinAnnee_Local = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "AnneeMini_" & _Id_env_Local, "", False)
                vl_Condition_Select_Cube = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "ComplementSelect_" & _Id_env_Local, "", False)
            Else
                vl_MinAnnee_Local = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "AnneeMini", "", False)
                vl_Condition_Select_Cube = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "ComplementSelect", "", False)
            End If
        Else
            vl_MinAnnee_Local = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "AnneeMini", "", False)
            vl_Condition_Select_Cube = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "ComplementSelect", "", False)
        End If
        If vl_MinAnnee_Local.Length > 0 Then
            ' Example: a stored minimum year N adds " AND YEAR(<cube time field>) >= N" after the
            ' stored complement. Both the block list and every block load then use that filter.
            vl_Condition_Select_Cube &= " AND YEAR(" & _App_Cube.Info.Def_Time_FieldName & ") >= " & vl_MinAnnee_Local
        End If

        ' Lecture des deux date max de la table TableCube distante et de la table TableCube locale
        vl_MaxDateLocale = _App_Cube.Get_Max_Date_Table(_App_Cube.NomTableCube)
        ' The two flags tell the cube whether the local environment differs from the ERP one and
        ' whether this is phase 1 consolidation.
        vl_ListeColonnesCube = _App_Cube.Get_Liste_Colonnes_TableCube_Synchro(_Id_env_Local, _Id_env_Local <> _oBaseERP.Id_Env_Distant, _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation)

        ' The presence of mesure_erp in the column list is passed on as the twin-table flag of
        ' every delete, load and write below.
        Dim vl_ColonneMesureErp As Boolean = vl_ListeColonnesCube.Contains("mesure_erp")
        ' No local maximum date means the table is empty. Every block is then loaded from the
        ' default Date onward and no per-row deletes are needed.
        If vl_MaxDateLocale = Nothing Then
            vl_Table_Vide = True
            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(String.Concat("La table ", _App_Cube.Info.NomTableCube, " est vide : Début d'une synchronisation complète."))
            End If
        End If
        ' Comptage du nombre d'enregistrements avant traitement
        l_nb_lignes_Table_ERP_avant = _oBaseERP.Count_NbEnr_Table(_App_Cube.NomTableCube, vl_Condition_Select_Cube)
        l_nb_lignes_cumulees = 0

        ' Chargement de la listeBloc
        If Not Charger_ListeBloc_ERP(_App_Cube.CodeCube, _App_Cube.NomTableCube, vl_Condition_Select_Cube, eDemandeRequeteSQL.Normal) Then
            Return False
        End If
        _NbBlocsTotal = _ds_ListeBloc.Tables(0).Rows.Count
        ' Saved so the verification pass can restart its progress from where this cube began.
        Dim vl_nb_uniteProgressionBase As Integer = _NbUniteProgressionCourante

        For Each vl_Dr_BlocERP In _ds_ListeBloc.Tables(0).Rows

            If _NumBlocCourant = 0 Then
                f_Progression_Montrer()
            End If
            _NumBlocCourant += 1

            Dim vl_max_date_maj As Date = CDate(vl_Dr_BlocERP("max_date_maj"))
            _CodeBloc = CStr(vl_Dr_BlocERP("num_bloc_data"))
            _NbEnrBlocDistant = CInt(vl_Dr_BlocERP("nb_enr"))
            _NbEnrBlocLocal = -1

            ' `/` is floating division. Example: block 2 of 4 adds 0.5 * 100000 = 50000 units to
            ' the cube's starting value.
            f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante + ((_NumBlocCourant / _NbBlocsTotal) * ctNbUniteProgressionTableCube))
            '-----------------------------------------------------------------------------------------
            ' Comparaison date max ERP et date max Cube
            '-----------------------------------------------------------------------------------------
            If vl_max_date_maj > vl_MaxDateLocale Then

                '-----------------------------------------------------------------------------------------
                ' Lecture du bloc ERP Date
                '-----------------------------------------------------------------------------------------
                ' Chargement du bloc depuis l'ERP
                If Not Charger_Bloc_ERP_Date(_App_Cube.Info, _CodeBloc, vl_MaxDateLocale, vl_Condition_Select_Cube, vl_ListeColonnesCube, vl_ColonneMesureErp) Then
                    Return False
                End If
                ' Keeps the previous block's row count, which appears only in the journal message.
                l_nb_lignes_avant = l_nb_lignes_bloc
                l_nb_lignes_bloc = _ds_BlocERP.Tables(0).Rows.Count
                l_nb_lignes_cumulees += l_nb_lignes_bloc

                ' Suppression du bloc
                If vl_Table_Vide = False Then
                    f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0781", "Suppression de %2 enregistrements dans le bloc '%1' du cube local ...", _CodeBloc, l_nb_lignes_bloc))
                    For Each vl_Dr_BlocLocal In _ds_BlocERP.Tables(0).Rows
                        If Not _App_Cube.Delete_Record_TableCube(vl_Dr_BlocLocal, vl_ColonneMesureErp) Then
                            f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical, "App_Cube.Delete_Record_TableCube")
                            Return False
                        End If
                    Next
                End If

                ' Ecriture du bloc dans le cube local
                f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1018", "Ecriture de %2 enregistrements dans le bloc '%1' du cube local ...", _CodeBloc, l_nb_lignes_bloc))
                ' Marks that something was written, which makes Mise_a_Jour_Colonnes_Configurables
                ' recalculate.
                vl_blocs_ecrits = True
                vp_Liste_Blocs_Modifies.Add(_CodeBloc)

                vl_MsgBloc = String.Format("Bloc #{0}/{1}, code='{2}' : {3} enregistrements (bloc précédent : {4})", _NumBlocCourant, _NbBlocsTotal, _CodeBloc, l_nb_lignes_bloc, l_nb_lignes_avant)
                If Not _App_Cube.Ecriture_Bloc(_ds_BlocERP, vl_ColonneMesureErp, vl_MsgBloc) Then
                    ' The cube's journal message is copied to the application journal on both
                    ' failure and success.
                    If Not String.IsNullOrWhiteSpace(_App_Cube.MessageJournal_session) Then
                        g_AppLayer.Ajouter_Info_Journal(_App_Cube.MessageJournal_session)
                    End If

                    f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical, "App_Cube.Ecriture_Bloc")
                    Return False
                Else
                    f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)
                    If Not String.IsNullOrWhiteSpace(_App_Cube.MessageJournal_session) Then
                        g_AppLayer.Ajouter_Info_Journal(_App_Cube.MessageJournal_session)
                    End If
                End If

            End If
        Next
        Dim vl_dtDerniereMAJ As Date

        ' Lets the Windows Forms message loop run so the progress UI repaints between phases.
        System.Windows.Forms.Application.DoEvents()

        '----------------------------------------------------------------------
        ' Lecture du nombre d'enregistrements Cube
        '--------------------------------------------------------------------------------------------------------
        ' Lecture du nombre d'enregistrements ERP Après synchro
        l_nb_lignes_Table_ERP_après_Relecture = _oBaseERP.Count_NbEnr_Table(_App_Cube.NomTableCube, vl_Condition_Select_Cube)
        If (l_nb_lignes_Table_ERP_après_Relecture <> l_nb_lignes_Table_ERP_avant) Then
            f_Declencher_detection_calcul_en_cours()
            ' Destruction des dataset
            _ds_ListeBloc.Dispose()
            If (_ds_BlocERP IsNot Nothing) Then
                _ds_BlocERP.Dispose()
            End If
            Return True
        Else
            ' Lecture du Nombre d'enregistrement cube aprés synchro
            l_nb_lignes_Table_Cube_aprês_Relecture = _App_Cube.Count_NbEnr_Table(_App_Cube.NomTableCube)
            '-----------------------------------------------------------------------------------------
            ' Détection des différences de nombre de lignes en woPlan / Cube
            '-----------------------------------------------------------------------------------------
            If (l_nb_lignes_Table_ERP_après_Relecture <> l_nb_lignes_Table_Cube_aprês_Relecture) Then
                _NbUniteProgressionCourante = vl_nb_uniteProgressionBase
                _NumBlocCourant = 0
                _NbBlocsTotal = _ds_ListeBloc.Tables(0).Rows.Count
                f_Progression_Montrer()
                For Each vl_Dr_BlocERP In _ds_ListeBloc.Tables(0).Rows
                    _NumBlocCourant += 1
                    _CodeBloc = CStr(vl_Dr_BlocERP("num_bloc_data"))
                    _NbEnrBlocDistant = CInt(vl_Dr_BlocERP("nb_enr"))
                    _NbEnrBlocLocal = -1

                    f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante + ((_NumBlocCourant / _NbBlocsTotal) * ctNbUniteProgressionTableCube))
                    f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1019", "Relecture du bloc '%1' pour vérification ...", _CodeBloc))

                    ' Lecture du nombre d'enregistrement
                    _NbEnrBlocLocal = _App_Cube.Count_NbEnr_Bloc_TableCube(_CodeBloc)
                    ' Example: nb_enr 120 against 118 locally deletes the local block and reloads
                    ' all 120 rows, ignoring the date watermark.
                    If _NbEnrBlocDistant <> _NbEnrBlocLocal Then
                        ' Suppression du bloc local
                        If Not Delete_Bloc_Local(_App_Cube, _CodeBloc, vl_ColonneMesureErp) Then
                            Return False
                        End If
                        ' Chargement du bloc depuis l'ERP
                        If Not Charger_Bloc_ERP(_App_Cube.Info, _CodeBloc, vl_Condition_Select_Cube, vl_ListeColonnesCube, vl_ColonneMesureErp) Then
                            Return False
                        End If
                        l_nb_lignes_avant = l_nb_lignes_bloc
                        l_nb_lignes_bloc = _ds_BlocERP.Tables(0).Rows.Count
                        l_nb_lignes_cumulees += l_nb_lignes_bloc

                        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0564", "Ecriture du bloc '%1' dans le cube %2 local (%3 enregistrements)...", _CodeBloc, _App_Cube.Info.TitreCube, l_nb_lignes_bloc))
                        vl_blocs_ecrits = True
                        ' A block already rewritten in the first pass is not listed twice.
                        If Not vp_Liste_Blocs_Modifies.Contains(_CodeBloc) Then
                            vp_Liste_Blocs_Modifies.Add(_CodeBloc)
                        End If
                        vl_MsgBloc = String.Format("Réecriture Bloc #{0}/{1}, code='{2}' : {3} enregistrements (bloc précédent : {4})", _NumBlocCourant, _NbBlocsTotal, _CodeBloc, l_nb_lignes_bloc, l_nb_lignes_avant)
                        If Not _App_Cube.Ecriture_Bloc(_ds_BlocERP, vl_ColonneMesureErp, vl_MsgBloc) Then
                            f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
                            Return False
                        Else
                            f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)
                        End If
                    End If
                Next
                System.Windows.Forms.Application.DoEvents()

                ' Lecture du nombre d'enregistrements ERP Après synchro
                l_nb_lignes_Table_ERP_après_Relecture = _oBaseERP.Count_NbEnr_Table(_App_Cube.NomTableCube, vl_Condition_Select_Cube)
                If l_nb_lignes_Table_ERP_après_Relecture <> l_nb_lignes_Table_ERP_avant Then
                    ' Détection calcul
                    f_Declencher_detection_calcul_en_cours()
                    ' Destruction du dataset
                    _ds_ListeBloc.Dispose()
                    If (_ds_BlocERP IsNot Nothing) Then
                        _ds_BlocERP.Dispose()
                    End If
                    Return True
                End If

                ' Lecture du Nombre d'enregistrement cube aprés synchro
                l_nb_lignes_Table_Cube_aprês_Relecture = _App_Cube.Count_NbEnr_Table(_App_Cube.NomTableCube)
                ' Still different after the full block reloads: the run fails and asks the user to
                ' clear and resynchronise the cube.
                If l_nb_lignes_Table_ERP_après_Relecture <> l_nb_lignes_Table_Cube_aprês_Relecture Then
                    f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1020", "Différences détectées après synchronisation, merci de supprimer les données du cube et de re-synchroniser"), MsgBoxStyle.Critical)
                    ' Destruction du dataset
                    _ds_ListeBloc.Dispose()
                    If (_ds_BlocERP IsNot Nothing) Then
                        _ds_BlocERP.Dispose()
                    End If
                    Return False
                End If

            End If

        End If ' Test_calcul 

        System.Windows.Forms.Application.DoEvents()

        '----------------------------------------------------------------------
        ' Récupération de la date de fraicheur
        '----------------------------------------------------------------------
        vl_dtDerniereMAJ = _App_Cube.Get_Max_Date_Table(_App_Cube.NomTableCube)
        If vl_dtDerniereMAJ > _Date_Fraicheur Then
            _Date_Fraicheur = vl_dtDerniereMAJ
        End If

        ' Destruction des Datasets Temporaires
        If _oBag.GlobalInfo.ModeBatch = True Then
            If vl_Table_Vide = True Then
                _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#2031", "Nombre d'enregistrements table distante = %1; locale = %2", CStr(l_nb_lignes_Table_ERP_après_Relecture), CStr(l_nb_lignes_Table_Cube_aprês_Relecture)))
            Else
                _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#2032", "Nombre d'enregistrements écrits = %1 / %2", CStr(l_nb_lignes_cumulees), CStr(l_nb_lignes_Table_Cube_aprês_Relecture)))
            End If
        End If
        _ds_ListeBloc.Dispose()
        If (_ds_BlocERP IsNot Nothing) Then
            _ds_BlocERP.Dispose()
        End If
        ' Unfilled columns are stored only after a first load, in batch mode, or when forced.
        ' Phase 1 and empty results skip it. Child cubes whose TypeCubeParent is this cube are
        ' built and processed too, and failing to build one fails the cube.
        If vl_Table_Vide = True OrElse _oBag.GlobalInfo.ModeBatch = True OrElse _Forcer_Memorisation_n_r = True Then
            ' Memorisation des colonnes non renseignees
            If _Type_Synchro <> eTypeSynchroCube.Phase1_Consolidation AndAlso l_nb_lignes_Table_Cube_aprês_Relecture > 0 Then
                f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1021", "Mémorisation des colonnes non renseignées"))
                _App_Cube.Memoriser_Colonnes_Non_Renseignees()
                ' Enfants (si calculés)
                For Each vp_Row_Cube_Infos As dsCubeSchema.dtCubeInfoRow In claAppCubeProvider.dt_CubeInfoLicence.Rows
                    If vp_Row_Cube_Infos.TypeCubeParent = p_TypeCube Then
                        Dim vp_AppCube_enfant = claAppCubeProvider.NewCube(_oBag, CType(vp_Row_Cube_Infos.TypeCube, eTypeCube), True, False)
                        If vp_AppCube_enfant Is Nothing Then
                            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", vp_Row_Cube_Infos.NomCube), MsgBoxStyle.Critical)
                            Return False
                        End If
                        vp_AppCube_enfant.Memoriser_Colonnes_Non_Renseignees()
                    End If
                Next
            End If
        End If

        ' Mise_a_Jour_Colonnes_Configurables
        If _Type_Synchro <> eTypeSynchroCube.Phase1_Consolidation Then
            ' Mise_a_Jour_Colonnes_Configurables
            If Not Mise_a_Jour_Colonnes_Configurables(vl_blocs_ecrits, vl_Table_Vide, vp_Liste_Blocs_Modifies) Then
                Return False
            End If
        End If

        ' Verif nb ecrit et pour reorg index
        If l_nb_lignes_Table_ERP_avant > 0 Then
            If CInt(l_nb_lignes_cumulees / l_nb_lignes_Table_ERP_avant * 100) >= ctPourcentageReorgIndex Then
                _Flag_Reorganiser_Index = True
            End If
        End If

        ' Progression
        f_Progression_Cacher()
        ' Advances a full cube's worth, whatever the block progress showed.
        _NbUniteProgressionCourante += ctNbUniteProgressionTableCube
        Return True
    End Function

#Region "Colonnes configurables"
    ''' <summary>
    ''' Recalculates the cube's configurable columns when rows were written, or when a gateway base
    ''' shows a newer server calculation than the one recorded locally. The recalculation covers
    ''' only the modified blocks unless a full run is needed. Returns False after showing the cube's
    ''' error.
    ''' </summary>
    Private Function Mise_a_Jour_Colonnes_Configurables(ByVal p_ModificationLocaleRealisee As Boolean, ByVal p_PremiereSynchroDeLaTable As Boolean, ByVal p_ListeCodeBloc As List(Of String)) As Boolean

        Dim vp_DateDernierCalcul_Passerelle As Date

        Dim vp_ReCalculerTout As Boolean = False
        ' On a gateway base, the calculation date stored on this workstation is compared with the
        ' one in the server registry. A missing key falls back to the ISO form of the default
        ' Date, and any difference forces a full recalculation.
        If _oBaseERP.BaseInfo.EstBasePasserelle() Then
            ' on lit la date mise a jour du calcul dans le registre du poste synchronisé
            Dim vp_DateDernierCalcul_sur_Poste_Synchronise As Date = CDate(_App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "DateMajColConf_Passerelle", DateTimeTools.DateTimeToISO(Nothing), False))

            ' on lit la date du dernier calcul dans le registre du serveur
            vp_DateDernierCalcul_Passerelle = CDate(_oBaseERP.Registre_ReadKey_Env(_App_Cube.CodeCube & "DateMajColConf", DateTimeTools.DateTimeToISO(Nothing)))

            'On teste si la date du poste synchronisé local est la meme que la date du serveur: si oui on ne relance pas de calcul
            vp_ReCalculerTout = vp_DateDernierCalcul_sur_Poste_Synchronise <> vp_DateDernierCalcul_Passerelle

        End If

        If p_ModificationLocaleRealisee OrElse vp_ReCalculerTout Then

            ' Recalcul des colonnes configurables
            f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0889", "Calcul des colonnes configurables ..."))

            Dim vl_Retour As Boolean
            ' A full run (Nothing) is used for a first load, a forced recalculation, batch mode,
            ' or more than 30 modified blocks. Example: 12 blocks gives a targeted run; 31 gives a
            ' full one.
            If p_PremiereSynchroDeLaTable OrElse vp_ReCalculerTout OrElse _oBag.GlobalInfo.ModeBatch OrElse p_ListeCodeBloc.Count > 30 Then
                vl_Retour = _App_Cube.Update_Colonnes_Configurables(Nothing)
            Else
                vl_Retour = _App_Cube.Update_Colonnes_Configurables(p_ListeCodeBloc)
            End If
            If Not vl_Retour Then
                Dim vl_MsgTitle As String = g_Local.GetText(Asy.IdRes, "_#0739", "Cube") & " " & _App_Cube.Info.TitreCube
                f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical, vl_MsgTitle)
                Return False
            End If
        End If

        ' Reached only after a successful recalculation. The server date is copied locally so the
        ' next run skips the full recalculation until the server date changes.
        If vp_ReCalculerTout Then
            ' on met à jour la date du dernier calcul dans le registre du poste synchronisé
            _App_Cube.Registre_WriteKey_Env(_App_Cube.CodeCube & "DateMajColConf_Passerelle", DateTimeTools.DateTimeToISO(vp_DateDernierCalcul_Passerelle), False)
        End If

        Return True
    End Function

#End Region

#End Region

#Region "Synchro Tables Annexes"

    ''' <summary>
    ''' Brings one annex table in line with the ERP. An empty ERP table empties the local one.
    ''' Otherwise a difference in row counts, maximum dates or consolidation state first reloads
    ''' rows from the local maximum date onward; if the counts then still differ, or consolidation
    ''' is needed, the table is deleted and reloaded in full. Phase 1 also records and saves
    ''' consolidation entries.
    ''' </summary>
    Private Function Synchroniser_Table_Annexe(ByVal p_IdTable As eSchemaTable, ByVal p_NomTable As String) As Boolean

        Dim l_SchemaTable As claSchemaTable = g_AppLayer.Schema.Tables(p_IdTable)
        Dim l_Dr_TableERP As DataRow
        Dim l_Action As String

        Dim l_MaxDateLiens As Date
        Dim l_MaxDateCubeERP As Date
        Dim l_nb_lignes_conserver As Integer

        ' Progression
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#0784", "Synchronisation de la table '%1' : ", p_NomTable)
        l_Action = g_Local.GetText(Asy.IdRes, "_#0785", "Comparaison en cours ...")
        f_Progression_Raffraichir_Action(_MsgAction & l_Action)
        _NbBlocsTotal = 0
        _NumBlocCourant = 0
        _CodeBloc = ""

        ' Counts are stored in the block fields so the progress UI shows local and ERP totals for
        ' the table.
        _NbEnrBlocLocal = _App_Cube.Count_NbEnr_Table(p_NomTable)
        _NbEnrBlocDistant = _oBaseERP.Count_NbEnr_Table(p_NomTable, "")
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)
        f_Progression_Montrer()

        ' Suppression complete de la table si vide
        If _NbEnrBlocDistant = 0 Then
            If Not Delete_Table(p_NomTable) Then
                Return False
            End If
            f_Progression_Cacher()
            Return True
        End If

        ' Creation d'un DS Local pour consolidations
        If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
            Charger_Table_Consolidation(p_IdTable)
        Else
            _Flag_Consolidation = False
        End If

        ' Lecture de la date ERP et Local Max
        l_MaxDateCubeERP = _App_Cube.Get_Max_Date_Table(p_NomTable)
        l_MaxDateLiens = _oBaseERP.Get_Max_Date_Table(p_NomTable)

        ' Comparaison date max ERP et date max Cube
        If _NbEnrBlocDistant <> _NbEnrBlocLocal OrElse
           _Flag_Consolidation = True OrElse
           l_MaxDateLiens <> l_MaxDateCubeERP Then

            ' Chargement de la table depuis l'ERP
            If Not Charger_Table_ERP_Date(p_NomTable, l_MaxDateCubeERP) Then
                Return False
            End If

            ' Phase 1 turns new codes into consolidation entries; other modes give the loaded rows
            ' the local id_env.
            If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
                Try
                    Mise_a_Jour_Table_Consolidation(p_IdTable)
                Catch ex As Exception
                    f_AffMsg("Internal Error : MAJ crmks_consolidation pour " & l_SchemaTable.Nom_Table & " : " & ex.Message, MsgBoxStyle.Critical)
                    Return False
                End Try
            Else
                Mise_a_Jour_Id_Env_Local_TableERP()
            End If

            l_nb_lignes_conserver = _ds_TableERP.Tables(0).Rows.Count

            ' Suppression des enregistrements modifiés
            f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0786", "Ecriture de %2 modifications d'enregistrements dans la table '%1' du cube local ...", p_NomTable, l_nb_lignes_conserver))

            For Each l_Dr_TableERP In _ds_TableERP.Tables(0).Rows
                ' Columns 1 and 2 are taken by position, so they must be the record's key columns
                ' in the order Delete_Record_Table expects.
                If Not _App_Cube.Delete_Record_Table(l_SchemaTable, l_Dr_TableERP(1), l_Dr_TableERP(2)) Then
                    Return False
                End If
            Next

            If Not _App_Cube.Enregistrer_Dataset(_ds_TableERP, p_NomTable, False, "") Then
                f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
                Return False
            End If
            f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)


            ' Si tout les cumuls de la table on été modifiés localement
            ' Ou que le nombre d'enregistrement est différent on écrase tout
            _NbEnrBlocLocal = _App_Cube.Count_NbEnr_Table(p_NomTable)
            If _NbEnrBlocDistant <> _NbEnrBlocLocal OrElse
               _Flag_Consolidation = True Then

                ' Suppression de la table
                If Not Delete_Table(p_NomTable) Then
                    Return False
                End If

                ' Chargement des enregistrements modifiés
                If Not Charger_Table_ERP(p_NomTable) Then
                    Return False
                End If

                If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
                    Try
                        Mise_a_Jour_Table_Consolidation(p_IdTable)
                    Catch ex As Exception
                        f_AffMsg("Internal Error : MAJ crmks_consolidation pour " & l_SchemaTable.Nom_Table & " : " & ex.Message, MsgBoxStyle.Critical)
                        Return False
                    End Try
                Else
                    Mise_a_Jour_Id_Env_Local_TableERP()
                End If

                l_nb_lignes_conserver = _ds_TableERP.Tables(0).Rows.Count

                ' Ecriture des enregistrements modifiés
                f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0787", "Ecriture de la table '%1' contenant %2 enregistrements dans le cube local ...", p_NomTable, l_nb_lignes_conserver))

                If Not _App_Cube.Enregistrer_Dataset(_ds_TableERP, p_NomTable, False, "") Then
                    f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
                    Return False
                End If
                f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)
            End If

            _ds_TableERP.Dispose()
        End If

        ' Mise a jour de la table de récap des consolidations
        If _Type_Synchro = eTypeSynchroCube.Phase1_Consolidation Then
            If _ds_Conso.HasChanges Then
                _App_CubeConso.Update_Detail_Conso(_ds_Conso)
            End If
        End If

        ' Progression
        _NbUniteProgressionCourante += ctNbUniteProgressionTableAnnexe
        f_Progression_Cacher()
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

        Return True
    End Function

#End Region

#Region "Synchro Tables ReOrg Indexes"

    ''' <summary>
    ''' Reorganises or rebuilds all indexes of the current cube database when a cube set the flag,
    ''' or when the date stored for the last reorganisation plus one month is already past. Returns
    ''' False after showing an error if the reorganisation fails.
    ''' </summary>
    Private Function Reorganiser_Index() As Boolean

        If Not _Flag_Reorganiser_Index Then
            ' Verification de la dernière maintenance
            If g_AppLayer.Registre_Lire_Date_Derniere_Reorg().AddMonths(1) < Now Then
                _Flag_Reorganiser_Index = True
            End If
        End If

        If _Flag_Reorganiser_Index Then

            ' Progression
            _MsgAction = g_Local.GetText(Asy.IdRes, "_#1016", "Réorganisation des index ...")
            f_Progression_Raffraichir_Action(_MsgAction)
            g_AppLayer.Ajouter_Info_Journal(_MsgAction)
            If _oBag.GlobalInfo.ModeBatch Then
                f_AffMsg(_MsgAction, MsgBoxStyle.Information)
            End If

            ' Reorg des index
            If Not _App_Cube.Reorganize_Or_rebuild_All_Indexes() Then

                ' Message Erreur
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1017", "Mise à jour terminée en erreur lors de la réorganisation des index."), MsgBoxStyle.Critical)
                Return False
            End If

        End If

        Return True
    End Function


#End Region

#Region "Gestion de la mise à jour des anciennes mémoires PrileZa"

    ''' <summary>
    ''' Deletes this environment's sync and freshness history keys through Registre_DeleteKeysLike;
    ''' called after cubes are emptied.
    ''' </summary>
    Private Sub RAZ_Historique_Synchronisation()
        Dim keys As String
        keys = "env_" & Me._Id_env_Local & "_DateSynchro"
        g_AppLayer.Registre_DeleteKeysLike(keys)
        keys = "env_" & Me._Id_env_Local & "_DateFraicheur"
        g_AppLayer.Registre_DeleteKeysLike(keys)
    End Sub

    ''' <summary>
    ''' Stores the sync and freshness dates in the environment registry of the current cube. The
    ''' application-level gateway history keys of this environment are deleted, and rebuilt from the
    ''' ERP's own dates only when the ERP base is a gateway that is not the consolidation master.
    ''' </summary>
    Private Sub Memoriser_Historique_Synchronisation()
        ' Enregistrement de la date de synchronisation dans le registre Cube
        _App_Cube.Registre_WriteKey_Env("DateSynchro", DateTimeTools.DateTimeToISO(_Date_Synchronisation), False)

        ' Enregistrement de la date de fraicheur dans le registre Cube
        _App_Cube.Registre_WriteKey_Env("DateFraicheur", DateTimeTools.DateTimeToISO(_Date_Fraicheur), False)

        g_AppLayer.Registre_DeleteKeysLike("env_" & Me._Id_env_Local & "_DateSynchro_Passerelle")
        g_AppLayer.Registre_DeleteKeysLike("env_" & Me._Id_env_Local & "_DateFraicheur_Passerelle")

        If (_oBaseERP.BaseInfo.EstBasePasserelle() AndAlso _oBaseERP.Type_Base_Consolidation <> eTypeBaseConsolidation.Maitre) Then
            Memoriser_Historique_Synchronisation_1_info("DateSynchro_Passerelle", _oBaseERP.Date_Synchronisation)
            Memoriser_Historique_Synchronisation_1_info("DateFraicheur_Passerelle", _oBaseERP.Date_Fraicheur)
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds a numbered history series for one registry key. Existing ERP entries are renamed
    ''' env_&lt;local id&gt;_&lt;key&gt;_&lt;n&gt;, keeping their trailing number, and a new entry
    ''' is added with number max + 1. Example: entries ending _1, _2 and _5 produce a new entry _6.
    ''' A trailing part that is not a number resets the maximum to 0, so the new entry becomes _1.
    ''' </summary>
    Private Sub Memoriser_Historique_Synchronisation_1_info(ByVal p_cle_registre As String, ByVal p_derniere_date As Date)

        Dim l_DsRegistre As New dsRegistre0
        Dim l_Dr_Registre As dsRegistre0.crms_registreRow
        Dim l_pos_underline_avant_index As Integer
        Dim l_index As Integer
        Dim l_index_max As Integer = 0

        ' Lowercased before the ERP lookup and reused in every rebuilt key name.
        p_cle_registre = p_cle_registre.ToLower()
        _oBaseERP.Fill_Liste_Registre_Env(l_DsRegistre, p_cle_registre)
        Try
            For Each l_Dr_Registre In l_DsRegistre.crms_registre
                l_pos_underline_avant_index = l_Dr_Registre.cle.LastIndexOf("_")
                l_index = Integer.Parse(l_Dr_Registre.cle.Substring(l_pos_underline_avant_index + 1))
                l_index_max = Math.Max(l_index_max, l_index)
                l_Dr_Registre.cle = "env_" & _Id_env_Local & "_" & p_cle_registre & "_" & l_index
            Next

        Catch
            l_index_max = 0
        End Try

        ' l_DsRegistre holds the renamed rows plus the new one when it goes to
        ' Update_Dataset_Generique.
        DatasetTools.SetRowsAdded(l_DsRegistre)
        l_index = l_index_max + 1

        l_Dr_Registre = l_DsRegistre.crms_registre.Newcrms_registreRow
        l_Dr_Registre.cle = "env_" & _Id_env_Local & "_" & p_cle_registre & "_" & l_index
        l_Dr_Registre.valeur = DateTimeTools.DateTimeToISO(p_derniere_date)
        l_DsRegistre.crms_registre.Addcrms_registreRow(l_Dr_Registre)

        g_AppLayer.Update_Dataset_Generique(l_DsRegistre)
    End Sub

#End Region

#Region "IdEnvLocal dans dataset TableERP"
    ''' <summary>
    ''' Consolidation, phase 1: each code of the table just loaded from the ERP (under its parent code)
    ''' gets its consolidation entry for the local environment. A code seen for the first time is
    ''' consolidated under itself with its own wording. The entries are written with the rest of
    ''' _ds_Conso once the table is done.
    ''' </summary>
    Private Sub Mise_a_Jour_Table_Consolidation(ByVal p_IdTable As eSchemaTable)
        Dim l_SchemaTable As claSchemaTable = g_AppLayer.Schema.Tables(p_IdTable)
        Dim l_Code, l_Parent As String
        Dim l_Conso As dsConsolidation0.crmks_consolidationRow

        If Not l_SchemaTable.Consolidable Then Exit Sub
        For Each l_Row As DataRow In _ds_TableERP.Tables(0).Rows
            l_Code = CStr(l_Row(l_SchemaTable.Col_Cle))
            l_Parent = If(String.IsNullOrEmpty(l_SchemaTable.Col_Cle_Parent), "", CStr(l_Row(l_SchemaTable.Col_Cle_Parent)))
            If _ds_Conso.crmks_consolidation.FindCode(CInt(p_IdTable), _Id_env_Local, l_Parent, l_Code) IsNot Nothing Then Continue For

            l_Conso = _ds_Conso.crmks_consolidation.Newcrmks_consolidationRow()
            l_Conso.id_table = CShort(p_IdTable)
            l_Conso.id_env_source = _Id_env_Local
            l_Conso.cod_parent_source = l_Parent
            l_Conso.cod_source = l_Code
            l_Conso.cod_consolidation = l_Code
            l_Conso.lib_consolidation = If(String.IsNullOrEmpty(l_SchemaTable.Col_Libelle), l_Code, CStr(l_Row(l_SchemaTable.Col_Libelle)))
            _ds_Conso.crmks_consolidation.Addcrmks_consolidationRow(l_Conso)
        Next
    End Sub

    Private Sub Mise_a_Jour_Id_Env_Local_TableERP()
        ' Mise à jour de l'id_env du dataset récupéré de la synchro avec l'id_env de l'Environnement utilisé
        ' exemple : si le client synchronise à travers la passerelle il faut mettre à jour l'id_env dans dataset par l'id_env local
        If _Id_env_Local <> _oBaseERP.Id_Env_Distant Then
            For Each vp_Dr_Table_ERP As DataRow In _ds_TableERP.Tables(0).Rows
                vp_Dr_Table_ERP("id_env") = _Id_env_Local
            Next
        End If

    End Sub
#End Region

#Region "Vider Cubes"

    ''' <summary>
    ''' Empties the local data of the given cubes block by block, then, if asked, deletes every
    ''' annex table, and finally clears the sync history keys. Returns False at the first failure.
    ''' The progress total counts reorganisation units even though no reorganisation runs here.
    ''' </summary>
    Public Function Vider_Cubes(ByVal p_Liste_Cubes As List(Of eTypeCube),
                                ByVal p_vider_Tables_Annexes As Boolean) As Boolean
        ' Vider Var globales
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#0789", "Suppression du cube local : ")

        ' Initialisation Cube Annexe
        _App_Schema.Init_TablesCube_Annexes()

        ' Comptage du nombre d'unités total du travail
        _NbUniteProgressionTotal = _App_Schema.Tables.Count * ctNbUniteProgressionTableAnnexe
        _NbUniteProgressionTotal += p_Liste_Cubes.Count * ctNbUniteProgressionTableCube
        ' Reorganisation des index
        _NbUniteProgressionTotal += ctNbUniteProgressionReorganizeIndexes

        ' Initialisation de la progression
        _NbUniteProgressionCourante = 0
        _NumBlocCourant = 0
        _NbBlocsTotal = 0
        ' CodeBloc
        _CodeBloc = ""
        _NbEnrBlocDistant = -1
        _NbEnrBlocLocal = -1

        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)
        f_Progression_Montrer()

        ' Suppression des tables cubes
        For Each vl_TypeCube In p_Liste_Cubes
            If Not Delete_Table_Cube(vl_TypeCube) Then
                Return False
            End If
        Next


        ' Annex tables are deleted through _App_Cube, which is the last emptied cube or, when the
        ' list was empty, the first licensed one.
        If p_vider_Tables_Annexes Then

            If _oBag.GlobalInfo.ModeBatch Then
                _oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1083", "Suppression des données des tables annexes"))
            End If

            ' Creation de l'App Cube Base Only
            If _App_Cube Is Nothing Then
                If Not f_Creer_AppCube(claAppCubeProvider.Liste_Cube_Licence(0)) Then
                    Return False
                End If
            End If

            ' Suppression des tables annexes
            For Each vl_NomTable As String In _App_Schema.Tables.Values
                ' Progression
                f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0798", "Suppression de la table %1 dans le cube local ...", vl_NomTable))
                _NbUniteProgressionCourante += ctNbUniteProgressionTableAnnexe
                f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

                If Not _App_Cube.Delete_Table(vl_NomTable, False) Then
                    f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Exclamation)
                    Return False
                End If
            Next

        End If

        ' Runs even when annex tables were kept, so the next synchronisation has no stored sync or
        ' freshness history for this environment.
        RAZ_Historique_Synchronisation()

        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)
        f_Progression_Cacher()

        Return True
    End Function

#End Region

#Region "Vider Tables Cubes"


    ''' <summary>
    ''' Empties one cube table. Its local block list is read, each block is deleted, and the twin
    ''' table is deleted when the cube has one. Each cube adds 100000 progress units whatever its
    ''' block count.
    ''' </summary>
    Private Function Delete_Table_Cube(ByVal p_TypeCube As eTypeCube) As Boolean

        Dim vl_Dr_BlocLocal As DataRow
        Dim l_TableJumelle As String
        Dim vl_MsgBloc As String

        If Not f_Creer_AppCube(p_TypeCube) Then
            Return False
        End If

        ' Chargement de la ListeBloc
        If Not Charger_ListeBloc_Local(_App_Cube) Then
            Return False
        End If

        vl_MsgBloc = g_Local.GetText(Asy.IdRes, "_#1084", "Suppression des données de la table '%1'", _App_Cube.NomTableCube)
        g_AppLayer.Ajouter_Info_Journal(vl_MsgBloc)

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(vl_MsgBloc)
        End If

        ' Progression
        _NumBlocCourant = 0
        _NbBlocsTotal = _ds_ListeBloc.Tables(0).Rows.Count
        f_Progression_Montrer()
        For Each vl_Dr_BlocLocal In _ds_ListeBloc.Tables(0).Rows
            ' Incrementation de la progression
            _NumBlocCourant += 1

            ' Identification du numéro de bloc
            _CodeBloc = CStr(vl_Dr_BlocLocal("num_bloc_data"))
            _NbEnrBlocDistant = -1
            _NbEnrBlocLocal = CInt(vl_Dr_BlocLocal("nb_enr"))

            f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante + ((_NumBlocCourant / _NbBlocsTotal) * ctNbUniteProgressionTableCube))

            ' Suppression du bloc local
            If Not Delete_Bloc_Local(_App_Cube, _CodeBloc, _App_Cube.ExisteTableJumelle) Then
                Return False
            End If
        Next

        ' Suppression de la table jumelle
        If _App_Cube.ExisteTableJumelle Then
            l_TableJumelle = _App_Cube.Get_NomTableJumelle
            ' Suppression de la table cube local
            If Not _App_Cube.Delete_Table(l_TableJumelle, False) Then
                f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
                Return False
            End If
        End If

        'Suppression du dataset listeBloc
        _ds_ListeBloc.Dispose()

        'Progresssion
        _NbUniteProgressionCourante += ctNbUniteProgressionTableCube

        Return True

    End Function

#End Region

#Region "Testeur de Requete"
    ''' <summary>
    ''' Tests a select complement for a cube by requesting its ERP block list in the given request
    ''' mode. It returns only whether the request succeeded, and messages are shown only in Normal
    ''' mode.
    ''' </summary>
    Public Function Tester_Syntaxe_Synchronisation(ByVal p_ComplementSelect As String,
                                                   ByVal p_TypeCube As eTypeCube,
                                                   ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean

        If Not f_Creer_AppCube(p_TypeCube) Then
            Return False
        End If

        Init_ds_ListeBloc()

        Return Charger_ListeBloc_ERP(_App_Cube.CodeCube, _App_Cube.NomTableCube, p_ComplementSelect, p_Demande_Requete)

    End Function
#End Region

#Region "Gestion des cubes non synchronisés Natif mais par fichier"
    ''' <summary>
    ''' Keeps, in input order, the cubes with no parent cube that are not built from CRM tables, so
    ''' computed cubes and CRM cubes are never synchronised directly. Every input cube must have a
    ''' row in the licensed cube info table.
    ''' </summary>
    Public Shared Function Filtrer_Cubes_Synchronisables(ByVal p_Liste_Cubes_In As List(Of eTypeCube)) As List(Of eTypeCube)

        Dim vp_Liste_Cubes_Out As New List(Of eTypeCube)
        For Each vp_TypeCube In p_Liste_Cubes_In
            Dim vp_CubeRow As dsCubeSchema.dtCubeInfoRow = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(vp_TypeCube)
            If vp_CubeRow.TypeCubeParent = 0 AndAlso vp_CubeRow.DepuisTablesCRM = False Then   ' exclusion des cubes calculés et des cubes issus des tables CRM
                vp_Liste_Cubes_Out.Add(vp_TypeCube)
            End If
        Next
        Return vp_Liste_Cubes_Out
    End Function
#End Region

#Region "Chargement des DataSets ERP"

    ''' <summary>
    ''' Fills _ds_ListeBloc from the local cube table of the given cube; used when emptying cubes.
    ''' </summary>
    Private Function Charger_ListeBloc_Local(ByVal p_App_Cube_Synchro As claAppCubeAbstract) As Boolean

        '-------------------------------------------------------------------------------------
        ' Chargement de la ListeBloc du cube local
        '-------------------------------------------------------------------------------------
        ' Progression
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0812", "Chargement de la liste des blocs locaux ..."))

        Init_ds_ListeBloc()
        ' On lit la liste des blocs sur la table locale
        If Not p_App_Cube_Synchro.Fill_ListeBloc(_ds_ListeBloc) Then
            f_AffMsg("Internal error : unable to read BlockListData from ERP", MsgBoxStyle.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills _ds_ListeBloc with the ERP block list under the select complement. Outside Normal
    ''' mode, progress and error messages are suppressed, so a syntax test returns False silently.
    ''' </summary>
    Private Function Charger_ListeBloc_ERP(ByVal p_CodeCube As String, ByVal p_NomTableBase As String, ByVal p_ComplementSelect As String, ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean
        '-------------------------------------------------------------------------------------
        ' Chargement de la ListeBloc recherchée dans l'ERP
        '-------------------------------------------------------------------------------------
        ' Progression
        If p_Demande_Requete = eDemandeRequeteSQL.Normal Then
            f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0588", "Chargement de la liste des blocs depuis l'ERP ..."))
        End If
        Init_ds_ListeBloc()

        ' On lit la liste des blocs sur la table distante
        If Not _oBaseERP.Fill_ListeBloc(_ds_ListeBloc, p_NomTableBase, p_ComplementSelect, p_Demande_Requete) Then
            If p_Demande_Requete = eDemandeRequeteSQL.Normal Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0811", "Impossible de lire les blocs %1 depuis l'ERP.", p_CodeCube) & vbNewLine & g_Local.GetText(Asy.IdRes, "_#0809", "Veuillez vérifier la syntaxe de votre complément de sélection ou les paramètres de connexion avec la base ERP."), MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loads a whole ERP block into a fresh _ds_BlocERP, whatever its dates; used by the
    ''' verification pass after a local block was deleted.
    ''' </summary>
    Private Function Charger_Bloc_ERP(ByVal p_CubeInfo As dsCubeSchema.dtCubeInfoRow, ByVal p_CodeBloc As String, ByVal p_ComplementSelect As String, ByVal p_ListeColonnesSelect As String, ByVal p_TableJumelleAGerer As Boolean) As Boolean

        '-------------------------------------------------------------------------
        ' Lecture du bloc ERP
        '-------------------------------------------------------------------------

        ' Progression 
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0589", "Lecture du bloc '%1' depuis l'ERP ...", p_CodeBloc))

        Init_New_ds_BlocERP()

        If Not _oBaseERP.Fill_Bloc(_ds_BlocERP, p_CubeInfo, p_CodeBloc, p_ComplementSelect, p_ListeColonnesSelect, p_TableJumelleAGerer) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0590", "Une anomalie a été rencontrée lors de la lecture du bloc '%1' depuis l'ERP ", p_CodeBloc) & vbNewLine &
                     _oBaseERP.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same as Charger_Bloc_ERP but limited to rows updated after p_MinDate; used by the
    ''' incremental pass.
    ''' </summary>
    Private Function Charger_Bloc_ERP_Date(ByVal p_CubeInfo As dsCubeSchema.dtCubeInfoRow, ByVal p_CodeBloc As String, ByVal p_MinDate As Date, ByVal p_ComplementSelect As String, ByVal p_ListeColonnesSelect As String, ByVal p_TableJumelleAGerer As Boolean) As Boolean

        '-------------------------------------------------------------------------
        ' Lecture du bloc ERP en rajoutant une contrainte de date de commande
        '-------------------------------------------------------------------------

        ' Progression 
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0589", "Lecture du bloc '%1' depuis l'ERP ...", p_CodeBloc))

        Init_New_ds_BlocERP()

        If Not _oBaseERP.Fill_Bloc_Date(_ds_BlocERP, p_CubeInfo, p_CodeBloc, p_MinDate, p_ComplementSelect, p_ListeColonnesSelect, p_TableJumelleAGerer) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0590", "Une anomalie a été rencontrée lors de la lecture du bloc '%1' depuis l'ERP ", p_CodeBloc) & vbNewLine &
                     _oBaseERP.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads a block from the current local cube rather than from the ERP, into a dataset
    ''' pre-created with a "bloc" table.
    ''' </summary>
    Private Function Charger_Bloc_Env_Source(ByVal p_CodeBloc As String, ByVal p_ListeColonnesSelect As String, ByVal p_TableJumelleAGerer As Boolean) As Boolean

        '-------------------------------------------------------------------------
        ' Lecture du bloc depuis l'environnement source
        '-------------------------------------------------------------------------

        ' Progression 
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1485", "Lecture du bloc '%1' depuis l'environnement %2 ...", p_CodeBloc, _Cod_Env_Consolidation))

        Init_ds_BlocERP()

        If Not _App_Cube.Fill_Bloc(_ds_BlocERP, p_CodeBloc, Nothing, p_ListeColonnesSelect, p_TableJumelleAGerer) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1486", "Une anomalie a été rencontrée lors de la lecture du bloc '%1'", p_CodeBloc) & vbNewLine &
                     _App_Cube.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Deletes a block from the cube table, and from its twin table when asked; on failure shows
    ''' the cube's error together with the block code.
    ''' </summary>
    Private Function Delete_Bloc_Local(ByVal p_App_Cube As claAppCubeAbstract,
                                       ByVal p_CodeBloc As String,
                                       Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        '-------------------------------------------------------------------------
        ' Suppression du bloc local
        '-------------------------------------------------------------------------

        'Progression
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0591", "Suppression du bloc '%1' de la table %2...", p_CodeBloc, p_App_Cube.NomTableCube))

        ' Suppression du bloc
        If Not p_App_Cube.Delete_Bloc_TableCube(p_CodeBloc, p_Delete_Aussi_Table_Jumelle) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0592", "Une anomalie a été rencontrée lors de la suppression des données du cube devis concernant le bloc '%1'", p_CodeBloc) & vbNewLine &
                     p_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reloads an annex table in full into a fresh _ds_TableERP named after the table.
    ''' </summary>
    Private Function Charger_Table_ERP(ByVal p_NomTable As String) As Boolean

        '-------------------------------------------------------------------------
        ' Lecture de la table ERP
        '-------------------------------------------------------------------------
        'Progression
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0813", "Lecture de la table %1 depuis PrileZa ...", p_NomTable))

        ' On lit les enregistrements sur la table distante
        Init_ds_TableERP(p_NomTable)
        If Not _oBaseERP.Fill_Table(_ds_TableERP, p_NomTable) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0814", "Une anomalie a été rencontrée lors de la lecture de la table '%1' depuis PrileZa ", p_NomTable) & vbNewLine &
                     _oBaseERP.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads only annex rows updated after p_MinDate.
    ''' </summary>
    Private Function Charger_Table_ERP_Date(ByVal p_NomTable As String, ByVal p_MinDate As Date) As Boolean

        '-------------------------------------------------------------------------
        ' Lecture de la table ERP
        '-------------------------------------------------------------------------
        'Progression
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0813", "Lecture de la table %1 depuis PrileZa ...", p_NomTable))

        ' On lit les enregistrements sur la table distante
        Init_ds_TableERP(p_NomTable)
        If Not _oBaseERP.Fill_Table_Date(_ds_TableERP, p_NomTable, p_MinDate) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#0814", "Une anomalie a été rencontrée lors de la lecture de la table '%1' depuis PrileZa ", p_NomTable) & vbNewLine &
                     _oBaseERP.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads this table's consolidation entries and decides whether a full rewrite is needed.
    ''' Example: 40 local rows against 38 entries for this table and environment sets
    ''' _Flag_Consolidation, forcing Synchroniser_Table_Annexe to replace the table.
    ''' Non-consolidable tables never set it.
    ''' </summary>
    Private Function Charger_Table_Consolidation(ByVal p_IdTable As eSchemaTable) As Boolean

        ' Récupération des infos table
        Dim l_SchemaTable As claSchemaTable = g_AppLayer.Schema.Tables(p_IdTable)

        _ds_Conso = New dsConsolidation0
        _App_CubeConso.Fill_Liste_Conso_parTable(_ds_Conso, p_IdTable)

        ' detection de l'opportunité d'une sync de consolidation 
        If l_SchemaTable.Consolidable Then
            Dim l_NbEnrDsConsoByTableEnv1 As Integer = _ds_Conso.crmks_consolidation.CountByTableEnv(p_IdTable, _Id_env_Local)
            _Flag_Consolidation = l_NbEnrDsConsoByTableEnv1 <> _NbEnrBlocLocal
        Else
            _Flag_Consolidation = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Empties one local annex table, showing the cube's error on failure.
    ''' </summary>
    Private Function Delete_Table(ByVal p_NomTable As String) As Boolean

        Dim l_Action As String

        ' Progression
        l_Action = g_Local.GetText(Asy.IdRes, "_#0815", "Suppression du contenu de la table '%1' ...", p_NomTable)
        f_Progression_Raffraichir_Action(_MsgAction & l_Action)

        ' Suppression de la table
        If Not _App_Cube.Delete_Table(p_NomTable, False) Then
            f_AffMsg(_App_Cube.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Init DataSets"

    ''' <summary>
    ''' Each reset disposes the previous instance before creating a new one, so only one block list
    ''' is held at a time.
    ''' </summary>
    Private Sub Init_ds_ListeBloc()

        ' Objet Locaux
        Dim vl_dt As New DataTable

        ' Initialisation du dataset 
        If (_ds_ListeBloc IsNot Nothing) Then
            _ds_ListeBloc.Dispose()
        End If
        _ds_ListeBloc = New DataSet

        ' Initialisation du datatable contenant les blocs
        vl_dt.TableName = "listebloc"
        _ds_ListeBloc.Tables.Add(vl_dt)
    End Sub

    ''' <summary>
    ''' Creates an empty DataSet without tables; the ERP fill calls add what they return.
    ''' </summary>
    Private Sub Init_New_ds_BlocERP()
        ' Definition du DataSet contenant les enregistrements à traiter
        If (_ds_BlocERP IsNot Nothing) Then
            _ds_BlocERP.Dispose()
        End If

        _ds_BlocERP = New DataSet

    End Sub

    Private Sub Init_ds_BlocERP()

        ' Objet Locaux
        Dim vl_dt As New DataTable

        ' Definition du DataSet contenant les enregistrements à traiter
        If (_ds_BlocERP IsNot Nothing) Then
            _ds_BlocERP.Dispose()
        End If
        _ds_BlocERP = New DataSet

        ' Initialisation du datatable contenant les blocs
        vl_dt.TableName = "bloc"
        _ds_BlocERP.Tables.Add(vl_dt)

    End Sub

    Private Sub Init_ds_TableERP(ByVal p_NomTable As String)
        ' Objet Locaux
        Dim vl_dt As New DataTable

        ' Definition du DataSet contenant les enregistrements à traiter
        If (_ds_TableERP IsNot Nothing) Then
            _ds_TableERP.Dispose()
        End If
        _ds_TableERP = New DataSet

        ' Initialisation du datatable contenant les enregistrements
        vl_dt.TableName = p_NomTable
        _ds_TableERP.Tables.Add(vl_dt)

    End Sub

#End Region

#Region "Fonction de Progression"

    Private Sub f_Progression_Montrer()
        RaiseEvent Progression_Montrer()
    End Sub

    Private Sub f_Progression_Cacher()
        RaiseEvent Progression_Cacher()
    End Sub

    Private Sub f_Progression_Raffraichir_Action(ByVal p_Lib_Action As String)
        ' The event carries the last stored value and the run total, so callers should set the
        ' value first when both change.
        RaiseEvent Progression_Raffraichir_Action(Me, New ProcessingStepEventArgs(_Valeur_Progression, _NbUniteProgressionTotal, p_Lib_Action, ""))
    End Sub

    Private Sub f_Progression_Raffraichir_Valeurs(ByVal p_Valeur_Progression As Integer)
        _Valeur_Progression = p_Valeur_Progression
        RaiseEvent Progression_Raffraichir_Valeurs()
    End Sub
    ''' <summary>
    ''' Blank messages are ignored. Others are kept for Message_Progression, written to the journal
    ''' and announced through Progression_Raffraichir_Valeurs.
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Message(ByVal p_Message_Progression As String)
        If Not String.IsNullOrWhiteSpace(p_Message_Progression) Then
            _Message_Progression = p_Message_Progression
            g_AppLayer.Ajouter_Info_Journal(_Message_Progression)
            RaiseEvent Progression_Raffraichir_Valeurs()
        End If
    End Sub

#End Region

#Region "Fonction de création du AppCube"

    ''' <summary>
    ''' Builds the cube object for the local environment and stores it in _App_Cube, replacing any
    ''' earlier one; shows an internal error when no class handles the type.
    ''' </summary>
    Private Function f_Creer_AppCube(ByVal p_TypeCube As eTypeCube) As Boolean

        ' On trouve une classe App Cube qui prend en charge ce cube.
        _App_Cube = claAppCubeProvider.NewCube(_oBag, _Id_env_Local, p_TypeCube, True, False)
        If _App_Cube Is Nothing Then
            f_AffMsg("Internal error in claWinCubeSynchro : unable to load Cube type " & p_TypeCube.ToString, MsgBoxStyle.Critical)
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Always opens environment 1. It shows no message on failure, since the caller does.
    ''' </summary>
    Private Function f_Creer_AppCube_Env1(ByVal p_TypeCube As eTypeCube) As Boolean

        ' On trouve une classe App Cube qui prend en charge ce cube.
        _App_Cube_Env1 = claAppCubeProvider.NewCube(_oBag, 1, p_TypeCube, True, False)
        If _App_Cube_Env1 Is Nothing Then
            Return False
        End If
        Return True

    End Function
#End Region

#Region "Automatisations"

    ''' <summary>
    ''' Warns that the ERP computation is still running for the current cube and lists its label for
    ''' the final warning. The retry hint is added only outside batch mode.
    ''' </summary>
    Private Sub f_Declencher_detection_calcul_en_cours()
        Dim l_Msg As String = _MsgAction

        l_Msg &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#1082", "La synchronisation est incomplète : le calcul des cubes est en cours sur l'ERP.")
        If Not _oBag.GlobalInfo.ModeBatch Then
            l_Msg &= vbNewLine & g_Local.GetText(Asy.IdRes, "_#2030", "Merci de relancer la synchronisation d'ici quelques minutes.")
        End If
        f_AffMsg(l_Msg, MsgBoxStyle.Exclamation)

        _Liste_Lib_Cube_Calcul_ERP_En_cours.Add(_Lib_Cube_En_Cours)
    End Sub

    ''' <summary>
    ''' Outside batch mode, builds one line naming the affected cube or the comma-joined cubes and
    ''' appends it to Message_Warning_Final. Example: two cubes A and B give "Pour les cubes A,B"
    ''' followed by the lowercased warning.
    ''' </summary>
    Private Sub f_Construire_message_Warning_calcul_en_cours()
        ' Affichage du message de fin
        If Not _oBag.GlobalInfo.ModeBatch AndAlso _Liste_Lib_Cube_Calcul_ERP_En_cours.Count <> 0 Then
            Dim l_StrWarning As String
            If _Liste_Lib_Cube_Calcul_ERP_En_cours.Count = 1 Then
                l_StrWarning = g_Local.GetText(Asy.IdRes, "_#2033", "Pour le cube %1", _Liste_Lib_Cube_Calcul_ERP_En_cours(0))
            Else
                l_StrWarning = g_Local.GetText(Asy.IdRes, "_#2034", "Pour les cubes %1", String.Join(",", _Liste_Lib_Cube_Calcul_ERP_En_cours))
            End If
            l_StrWarning &= " " & g_Local.GetText(Asy.IdRes, "_#1082", "La synchronisation est incomplète : le calcul des cubes est en cours sur l'ERP.").ToLower()

            _Message_Warning_Final &= l_StrWarning & vbNewLine
        End If
    End Sub

#End Region

#Region "Divers"

    ''' <summary>
    ''' Central message output. A blank text is replaced by a stack trace. Each message goes to the
    ''' bag trace, and critical ones also to the application journal. Batch mode writes to the batch
    ''' journal and returns Abort without a dialog; otherwise a message box is shown and its result
    ''' returned.
    ''' </summary>
    Private Function f_AffMsg(ByVal p_msg As String, ByVal p_style As MsgBoxStyle, Optional ByVal p_title As String = "") As MsgBoxResult

        If String.IsNullOrWhiteSpace(p_msg) Then
            p_msg = Kernel.SystemTools.GetStacktrace(False, True)
        End If

        _oBag.AddTrace(p_msg)

        If p_style = MsgBoxStyle.Critical Then
            g_AppLayer.Ajouter_Info_Journal(p_msg)
        End If

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
            Return MsgBoxResult.Abort
        End If
        Return MsgBox(p_msg, p_style, p_title)

    End Function

#End Region

#Region "Methodes communes avec la synchro en Maj ou Req via passerelle"

    ''' <summary>
    ''' Colours a freshness label and box from the age in days of p_date: above 3 days red, 2 to 3
    ''' days orange, exactly 1 day orange with the singular text. Zero days or a default Date leaves
    ''' the controls unchanged. Example: a date 5 days old gives the red 5-day message.
    ''' </summary>
    Public Shared Sub Set_Message_Date_Fraicheur(ByRef p_txt_date As CalreVo.Controls.VSTextBox, ByRef p_label As Label, ByVal p_date As Date)

        Dim l_Nbre_Jours As Integer
        If p_date > Nothing Then
            l_Nbre_Jours = DateTimeTools.DateDiffInDays(p_date, Now)
            Select Case l_Nbre_Jours
                Case Is > 3
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0231", "Vos données n'ont pas été actualisées depuis %1 jours.", CStr(l_Nbre_Jours))
                    p_label.ForeColor = Drawing.Color.Red
                    p_txt_date.BoxRoBackColor = Drawing.Color.Red
                    p_txt_date.BoxRoForeColor = Drawing.Color.White

                Case Is > 1
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0231", "Vos données n'ont pas été actualisées depuis %1 jours.", CStr(l_Nbre_Jours))
                    p_label.ForeColor = Drawing.Color.Orange
                    p_txt_date.BoxRoBackColor = Drawing.Color.Orange


                Case 1
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0291", "Vos données n'ont pas été actualisées depuis 1 jour.")
                    p_label.ForeColor = Drawing.Color.Orange
                    p_txt_date.BoxRoBackColor = Drawing.Color.Orange
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Same idea for the last sync date: more than 1 day or exactly 1 day gives orange, anything
    ''' else (including 0 days) a green label. A default Date changes nothing.
    ''' </summary>
    Public Shared Sub Set_Message_Date_Synchro(ByRef p_txt_date As CalreVo.Controls.VSTextBox, ByRef p_label As Label, ByVal p_date As Date)

        Dim l_Nbre_Jours As Integer

        If p_date > Nothing Then
            l_Nbre_Jours = DateTimeTools.DateDiffInDays(p_date, Now)
            Select Case l_Nbre_Jours
                Case Is > 1
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0310", "Votre poste local n'a pas été synchronisé depuis %1 jours.", l_Nbre_Jours)
                    p_label.ForeColor = Drawing.Color.Orange
                    p_txt_date.BoxRoBackColor = Drawing.Color.Orange

                Case 1
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0538", "Votre poste local n'a pas été synchronisé depuis 1 jour.")
                    p_label.ForeColor = Drawing.Color.Orange
                    p_txt_date.BoxRoBackColor = Drawing.Color.Orange

                Case Else
                    p_label.Text = g_Local.GetText(Asy.IdRes, "_#0576", "Votre poste local a été synchronisé voilà moins de 24 heures.")
                    p_label.ForeColor = Drawing.Color.Green
            End Select
        End If

    End Sub

#End Region

End Class
