Imports ReflexCube
Imports CalreVo
Imports CalreVo.Kernel
Imports ReflexClient.AppLayer
Imports ReflexClient.CommonFilterRowType
Imports ReflexClient.Common

''' <summary> 
''' Classe qui réunit tous les traitements liés à la consolidation d'un environnement
''' </summary>
Public Class claWinCubeConso
    Private _oBag As ReflexClient.Common.claBag
    Protected _Id_env_Local As Byte
    Private _Cod_Env_Consolidation As String
    Private _Prefixe_Env_Consolidation As String

    Private _Premier_env_a_consolider As Boolean = False
    Private _Dernier_env_a_consolider As Boolean = False

    ' Autres classes utiles
    Private _App_Cube As AppLayer.claAppCubeAbstract
    Private _App_Cube_Env1 As AppLayer.claAppCubeAbstract
    Private _App_CubeConso As AppLayer.claAppCubeConso
    Private _App_Schema As AppLayer.claAppSchemaBase = New AppLayer.claAppSchemaBase

    ' Dataset utilisés lors de chaque cube pour récupérer les données ...
    Private _ds_ListeBloc As DataSet                     ' Liste des blocs pour calcul de la progression dans l'env distant
    Private _ds_BlocERP As DataSet                  ' contenant le bloc courant lu dans l'ERP puis inséré/updaté  ...
    Private _ds_TableERP As DataSet              ' contenant la table annexe lue dans l'ERP 
    Private _ds_TableSortie As DataSet             ' contenant la table annexe lue dans l'ERP puis modifiée pour insert/update 
    Private _ds_Conso As dsConsolidation0

    Private _dt_Config As dsCubeConfig.dtCubeConsolidationDataTable
    Private _dt_HistoConso As dsCubeConfig.dtCubeConsolidationDataTable

    ' Propriétés calculées :
    Private _Liste_Cubes_Synchro As List(Of eTypeCube)
    Private _Liste_Cubes_Vides As List(Of eTypeCube)
    Private _Date_Consolidation As Date
    Private _Flag_Reorganiser_Index As Boolean = False
    Private _Flag_RAZ_Env_Consolide As Boolean = False

    ' Afficheurs de message
    Private _Lib_Cube_En_Cours As String = ""
    Private _Lib_ActionEnCours As String = ""
    Private _MsgAction As String = ""

    'Variables pour suivre l'avancement de la synchro 
    Private _Valeur_Progression As Integer = 0
    Private _Message_Progression As String = ""

    'Parametres de progression 
    Private _NbUniteProgressionTotal As Integer = 0
    Private _NbUniteProgressionCourante As Integer = 0
    Private _NumBlocCourant As Integer = 0
    Private _NbBlocsTotal As Integer = 0
    Private _CodeBloc As String = ""
    Private _NbEnrBlocDistant As Integer = -1
    Private Const ctNbUniteProgressionTableCube As Integer = 100000
    Private Const ctNbUniteProgressionTableAnnexe As Integer = 100
    Private Const ctNbUniteProgressionReorganizeIndexes As Integer = 10000
    Private Const ctPourcentageReorgIndex As Integer = 10

    'Constructeur 
    Public Sub New(ByVal p_oBag As ReflexClient.Common.claBag, ByVal p_Id_Env_Local As Integer, ByVal p_Cod_Env_Consolidation As String)
        _oBag = p_oBag
        ' CByte throws OverflowException for ids outside 0 to 255.
        _Id_env_Local = CByte(p_Id_Env_Local)
        _Cod_Env_Consolidation = p_Cod_Env_Consolidation
        ' A prefix is built from the environment code. For example, "E2" gives "E2-", so an
        ' unmapped code "ABC" becomes "E2-ABC".
        _Prefixe_Env_Consolidation = p_Cod_Env_Consolidation & "-"
        _Flag_RAZ_Env_Consolide = False

        _Date_Consolidation = Now()

        _App_CubeConso = New AppLayer.claAppCubeConso(p_oBag)
    End Sub

    Public Property Liste_Cubes_Vides As List(Of eTypeCube)
        Get
            Return _Liste_Cubes_Vides
        End Get
        Set(ByVal value As List(Of eTypeCube))
            _Liste_Cubes_Vides = value
        End Set
    End Property

    Public Property Flag_RAZ_Env_Consolide As Boolean
        Get
            Return _Flag_RAZ_Env_Consolide
        End Get
        Set(ByVal value As Boolean)
            _Flag_RAZ_Env_Consolide = value
        End Set
    End Property

    Public Property Date_Consolidation As DateTime
        Get
            Return _Date_Consolidation
        End Get
        Set(ByVal value As DateTime)
            _Date_Consolidation = value
        End Set
    End Property

    Public Property dt_HistoConso As dsCubeConfig.dtCubeConsolidationDataTable
        Get
            Return _dt_HistoConso
        End Get
        Set(ByVal value As dsCubeConfig.dtCubeConsolidationDataTable)
            _dt_HistoConso = value
        End Set
    End Property


    Public ReadOnly Property Lib_Cube_En_Cours As String
        Get
            Return _Lib_Cube_En_Cours
        End Get
    End Property

    Public ReadOnly Property Lib_ActionEnCours As String
        Get
            Return _Lib_ActionEnCours
        End Get
    End Property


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
        Get
            Return _Message_Progression
        End Get
        Set(ByVal value As String)
            _Message_Progression = value
        End Set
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

    Public ReadOnly Property NbEnrBlocDistant As Integer
        Get
            Return _NbEnrBlocDistant
        End Get
    End Property


    ''' <summary> Evènements de progressions des traitements paramètrés .</summary>
    Public Event Progression_Montrer()
    Public Event Progression_Cacher()
    Public Event Progression_Raffraichir_Action()
    Public Event Progression_Raffraichir_Valeurs()

    ''' <summary> Fonction principale de consolidation d'un environnement 
    ''' </summary>
    Public Function Consolider_par_Env(ByVal p_Liste_Cubes As List(Of eTypeCube), ByVal p_Premier_env_a_consolider As Boolean, ByVal p_Dernier_env_a_consolider As Boolean) As Boolean

        ' Only cubes accepted by the synchronisation filter are consolidated and counted in
        ' the progress total.
        _Liste_Cubes_Synchro = claWinCubeSynchro.Filtrer_Cubes_Synchronisables(p_Liste_Cubes)

        _Lib_Cube_En_Cours = ""
        _Premier_env_a_consolider = p_Premier_env_a_consolider
        _Dernier_env_a_consolider = p_Dernier_env_a_consolider

        _App_Schema.Init_TablesCube_Annexes()

        ' A cube object must exist before the cube loop, because the ERP info copy and the
        ' annex tables need _App_Cube and _App_Cube_Env1 even when no cube is selected.
        ' Afterwards these fields hold the last cube processed.
        If _App_Cube Is Nothing Then
            If Not f_Creer_AppCube(claAppCubeProvider.Liste_Cube_Licence(0)) Then 'PROV25 Liste_Cube_licence
                Return False
            End If
        End If

        If _App_Cube_Env1 Is Nothing Then
            If Not f_Creer_AppCube_Env1(claAppCubeProvider.Liste_Cube_Licence(0)) Then 'PROV25  Liste_Cube_licence
                Return False
            End If
        End If

        ' The mapping table is reloaded for each environment and filtered on the local
        ' environment id.
        _ds_Conso = New dsConsolidation0
        _App_CubeConso.Fill_Liste_Conso_parEnv(_ds_Conso, _Id_env_Local)

        '------------------------ Calcul du nb d'unites de progression -------------------------
        _NbUniteProgressionTotal = _App_Schema.Tables.Count * ctNbUniteProgressionTableAnnexe
        _NbUniteProgressionTotal += ctNbUniteProgressionTableCube * _Liste_Cubes_Synchro.Count
        _NbUniteProgressionTotal += ctNbUniteProgressionReorganizeIndexes
        _NbUniteProgressionCourante = 0
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

        ' The company name is copied only from the first environment, so later environments
        ' never overwrite it.
        If _Premier_env_a_consolider Then
            Consolider_Infos_ERP()
        End If

        'boucle de consolidation de chaque cube en boucle sur la liste des cubes
        For Each curTypeCube As eTypeCube In _Liste_Cubes_Synchro
            If Not Consolider_Table_Cube(curTypeCube) Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1475", "Consolidation terminée en erreur lors de la consolidation d'une table du cube %1.", _Lib_Cube_En_Cours), MsgBoxStyle.Critical)
                Return False
            End If
        Next

        '------------------------------------- Consolidation du calcul du chiffre du groupe à zéro de la table société -------------------------
        If p_Dernier_env_a_consolider Then
            _App_Cube_Env1.Memoriser_Indicateur_GroupeAZero_TableSociete()
        End If

        '------------------------------------- Consolidation des tables annexes de l'ERP local  -------------------------
        If _oBag.GlobalInfo.ModeBatch Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1476", "Consolidation des tables annexes."), MsgBoxStyle.Information)
        End If

        For Each curTableAnnexe As KeyValuePair(Of Short, String) In _App_Schema.Tables
            If Not Consolider_Table_Annexe(curTableAnnexe.Key, curTableAnnexe.Value) Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1477", "Consolidation terminée en erreur lors de la consolidation d'une table annexe."), MsgBoxStyle.Critical)
                Return False
            End If
        Next

        ' The consolidation date is written before the index step, so an index failure still
        ' leaves the date set.
        If p_Dernier_env_a_consolider Then
            _App_Cube_Env1.Registre_WriteKey_Env("DateConsolidation", DateTimeTools.DateTimeToISO(_Date_Consolidation), False)

            ' On fait un réorgIndex si c'est le dernier environnement puisque là on est sûr que tout est bon !

            If Not Reorganiser_Index() Then
                Return False
            End If
        End If

        f_Progression_Raffraichir_Action(g_Local.GetText(Asy.IdRes, "_#1478", "Consolidation terminée."))
        ' The bar is forced to the total, because the index share is never added step by step.
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionTotal)

        Return True
    End Function

    ''' <summary> Consolider les infos ERP .
    ''' </summary>
    Private Sub Consolider_Infos_ERP()

        _App_Cube_Env1.Registre_WriteKey_Env("RaisonSocialeERP", _App_Cube.Registre_ReadKey_Env("RaisonSocialeERP", "", False), False)

    End Sub

    ''' <summary> Traitement principal de consolidation d'un cube  
    ''' </summary>
    Private Function Consolider_Table_Cube(ByVal p_TypeCube As eTypeCube) As Boolean

        If Not f_Creer_AppCube(p_TypeCube) Then
            ' The cube name is stored so the caller's error message names the cube that
            ' failed.
            _Lib_Cube_En_Cours = [Enum].GetName(GetType(eTypeCube), p_TypeCube)
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", _Lib_Cube_En_Cours), MsgBoxStyle.Critical)
            Return False
        End If

        If Not f_Creer_AppCube_Env1(p_TypeCube) Then
            _Lib_Cube_En_Cours = [Enum].GetName(GetType(eTypeCube), p_TypeCube)
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", _Lib_Cube_En_Cours), MsgBoxStyle.Critical)
            Return False
        End If

        _Lib_Cube_En_Cours = _App_Cube.Info.TitreCube
        _MsgAction = g_Local.GetText(Asy.IdRes, "_#1479", "Consolidation du cube %1", _App_Cube.Info.TitreCube)
        g_AppLayer.Ajouter_Info_Journal(_MsgAction)

        If _oBag.GlobalInfo.ModeBatch Then
            f_AffMsg(_MsgAction, MsgBoxStyle.Information)
        End If
        ' The trailing " : " lets later action texts be appended to the cube title.
        _MsgAction += " : "
        _NbBlocsTotal = 0
        _NumBlocCourant = 0
        _CodeBloc = ""
        _NbEnrBlocDistant = -1
        f_Progression_Cacher()

        Dim lBloc_Local As DataRow
        Dim lDate_Min_Bascule As Date
        Dim lFlag_Filtrer_Date As Boolean
        Dim lFlag_Table_Jumelle_A_Traiter As Boolean = False

        ' On a reset, or for a cube listed as empty, the whole cube is read with no date
        ' filter and no per-row delete. Otherwise only rows changed since the stored
        ' DateMajConso are read, and each one is deleted in the consolidated cube before being
        ' written back. _Liste_Cubes_Vides must be set unless the reset flag is true.
        If (_Flag_RAZ_Env_Consolide OrElse _Liste_Cubes_Vides.Contains(p_TypeCube)) Then
            lDate_Min_Bascule = Nothing
            lFlag_Filtrer_Date = False
        Else
            ' When the key is missing, the default is the ISO form of an empty Date, so the
            ' whole history is read.
            lDate_Min_Bascule = _App_Cube.Registre_ReadKey_Env(_App_Cube.CodeCube & "DateMajConso", DateTimeTools.DateTimeToISO(Nothing), False)
            lFlag_Filtrer_Date = True
        End If

        _dt_Config = _App_Cube.Get_table_config_Consolidation()

        Dim lListeColonnesSelect As String = _App_Cube.Get_Liste_Colonnes_TableCube_Synchro(1, False, True)
        ' This is a plain substring test on the column list, so any column name containing
        ' "mesure_erp" turns on twin-table handling.
        lFlag_Table_Jumelle_A_Traiter = lListeColonnesSelect.Contains("mesure_erp")

        '------------------------------------- Charger la liste des blocs locaux de l'environnement concerné ------------------------

        If Not Charger_ListeBloc_Local() Then
            Return False
        End If

        _NbBlocsTotal = _ds_ListeBloc.Tables(0).Rows.Count

        '------------------------ Boucler sur les blocs de l'ERP local et lire le bloc correspondant dans l'ERP distant ----------------
        For Each lBloc_Local In _ds_ListeBloc.Tables(0).Rows

            ' The bar is shown only when the first block starts. It stays hidden for a cube
            ' with no blocks.
            If _NumBlocCourant = 0 Then
                f_Progression_Montrer()
            End If
            _NumBlocCourant += 1
            _CodeBloc = lBloc_Local("num_bloc_data")
            _NbEnrBlocDistant = lBloc_Local("nb_enr")
            ' In VB, "/" is a floating division, so the bar moves smoothly inside the cube's
            ' 100000 units. For example, block 3 of 12 adds 25000 to the completed units.
            ' _NbBlocsTotal cannot be zero here because the loop only runs when there are
            ' blocks.
            f_Progression_Raffraichir_Valeurs(CType(_NbUniteProgressionCourante + _NumBlocCourant / _NbBlocsTotal * ctNbUniteProgressionTableCube, Integer))

            If Not Charger_Bloc_Env_Source(_CodeBloc, lDate_Min_Bascule, lListeColonnesSelect, lFlag_Table_Jumelle_A_Traiter) Then
                Return False
            End If

            If Not Consolider_Bloc_Cube(lFlag_Table_Jumelle_A_Traiter, lFlag_Filtrer_Date) Then
                Return False
            End If
        Next

        '-------------------------------------- Synchro réussie : on met à jour la date de maj pour cette table -------------------

        System.Windows.Forms.Application.DoEvents()

        ' The new start date is written only after every block has succeeded. Any earlier
        ' failure returns before this point, so the next run re-reads the same range.
        lDate_Min_Bascule = _App_Cube.Get_Max_Date_Table(_App_Cube.NomTableCube)
        _App_Cube.Registre_WriteKey_Env(_App_Cube.CodeCube & "DateMajConso", DateTimeTools.DateTimeToISO(lDate_Min_Bascule), False)

        _ds_ListeBloc.Dispose()
        If Not _ds_BlocERP Is Nothing Then
            _ds_BlocERP.Dispose()
        End If

        ' Columns left empty are memorised, and configurable columns are computed, only after
        ' the last environment. This covers the cube and every licensed cube whose parent type
        ' is this cube.
        If _Dernier_env_a_consolider Then
            '----------------------------------- Mémorisation des colonnes non renseignées ----------------------------
            f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1021", "Mémorisation des colonnes non renseignées"))
            _App_Cube_Env1.Memoriser_Colonnes_Non_Renseignees()
            For Each lRowType As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow In ReflexCube.claAppCubeProvider.dt_CubeInfoLicence 'PROV25 dt_cubeInfo
                If lRowType.TypeCubeParent = p_TypeCube Then
                    Dim lCube As AppLayer.claAppCubeAbstract

                    lCube = ReflexCube.claAppCubeProvider.NewCube(_oBag, lRowType.TypeCube, True, False)

                    If lCube Is Nothing Then
                        f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1", lRowType.NomCube), MsgBoxStyle.Critical)
                        Return False
                    End If

                    lCube.Memoriser_Colonnes_Non_Renseignees()
                End If
            Next
            '--------------------------------- Calcul des colonnes configurables ------------------------------------------------
            f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0889", "Calcul des colonnes configurables ..."))

            If Not _App_Cube_Env1.Update_Colonnes_Configurables(Nothing) Then
                Dim lMsg As String = g_Local.GetText(Asy.IdRes, "_#0739", "Cube") & " " & _App_Cube.Info.TitreCube
                f_AffMsg(_App_Cube_Env1.ErrorMsg, MsgBoxStyle.Critical, lMsg)
                Return False
            End If
        End If

        f_Progression_Cacher()
        ' A cube's share is added only when it succeeds. Intermediate values are computed from
        ' this running base.
        _NbUniteProgressionCourante += ctNbUniteProgressionTableCube
        Return True
    End Function

    ''' <summary> Consolidation d'une table annexe ERP 
    ''' </summary>
    Private Function Consolider_Table_Annexe(p_IdTable As eSchemaTable, p_NomTable As String) As Boolean

        Dim lSchemaTable As ReflexClient.Common.claSchemaTable = g_AppLayer.Schema.Tables.Item(p_IdTable)

        ' Non-consolidable tables are copied only from the first environment. Consolidable
        ' tables are merged from every environment.
        If Not lSchemaTable.Consolidable AndAlso Not _Premier_env_a_consolider Then
            Return True
        End If

        _NbBlocsTotal = 0
        _NumBlocCourant = 0
        _CodeBloc = ""
        ' The source row count is used only for the write message below.
        _NbEnrBlocDistant = _App_Cube.Count_NbEnr_Table(p_NomTable)

        _MsgAction = g_Local.GetText(Asy.IdRes, "_#1480", "Consolidation de la table '%1' : ", p_NomTable)
        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1481", "Consolidation en cours ..."))
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

        f_Progression_Montrer()

        ' The first environment empties the consolidated table, and later environments append
        ' to it. The load flag below is true only for the first environment.
        If _Premier_env_a_consolider AndAlso Not Delete_Table_Env_Consolide(p_NomTable) Then
            Return False
        End If

        If Not Charger_Table_Env_Source(p_NomTable, lSchemaTable.Col_Cle, _Premier_env_a_consolider) Then
            Return False
        End If

        '------------------------ Boucler sur les rows de la table lue dans l'ERP local ----------------
        _ds_TableSortie = _ds_TableERP.Clone

        ' SYNTHESE DES COMBINAISONS POSSIBLES :

        '     SI  LA TABLE NE CONTIENT PAS DE CLE PARENT  : 
        '           CODE                 =>    'env1-' + code recu de l'env1
        '           LIBELLE          =>    'env1-' + libelle recu de l'env1

        '     SI  LA TABLE CONTIENT UN CHAMP CLE PARENT : 
        '           CODE PARENT  =>   'env1-' + code recu de l'env1 de la table (parent)
        '           CODE                 =>   'env1-' + code parent              + '-' + code recu de l'env1
        '           LIBELLE           =>   'env1-' + code parent             + '-' + libelle recu de l'env1

        If lSchemaTable.Id_Table_Parent > 0 Then
            Consolider_Rows_Annexe_Avec_Parent(lSchemaTable)
        Else
            Consolider_Rows_Annexe_Sans_Parent(lSchemaTable)
        End If

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1482", "Ecriture de la table '%1' contenant %2 enregistrements dans l'environnement consolidé ...", p_NomTable, CType(_NbEnrBlocDistant, String)))

        If Not _App_Cube_Env1.Enregistrer_Dataset(_ds_TableSortie, p_NomTable, False, "") Then
            f_AffMsg(_App_Cube_Env1.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)

        _ds_TableERP.Dispose()
        ' A table's share is added only when the write has succeeded.
        _NbUniteProgressionCourante += ctNbUniteProgressionTableAnnexe
        f_Progression_Cacher()
        f_Progression_Raffraichir_Valeurs(_NbUniteProgressionCourante)

        Return True
    End Function

    ''' <summary> Consolidation de la réorganisation des index sur la base finale distante 
    ''' </summary>
    Private Function Reorganiser_Index() As Boolean

        If Not _Flag_Reorganiser_Index Then
            ' The reorganization is due once a month has passed since the last one. After the
            ' flag is set, it stays true for the lifetime of this object.
            If (g_AppLayer.Registre_Lire_Date_Derniere_Reorg.AddMonths(1) < Now) Then
                _Flag_Reorganiser_Index = True
            End If
        End If

        If _Flag_Reorganiser_Index Then

            _MsgAction = g_Local.GetText(Asy.IdRes, "_#1016", "Réorganisation des index ...")
            f_Progression_Raffraichir_Action(_MsgAction)
            g_AppLayer.Ajouter_Info_Journal(_MsgAction)

            If _oBag.GlobalInfo.ModeBatch Then
                f_AffMsg(_MsgAction, MsgBoxStyle.Information)
            End If

            ' Indexes are rebuilt only for the last environment, through the current
            ' _App_Cube.
            If Not _App_Cube.Reorganize_Or_rebuild_All_Indexes Then
                f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1017", "Mise à jour terminée en erreur lors de la réorganisation des index."), MsgBoxStyle.Critical)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary> Fonction principale de consolidation d'un bloc de cube  
    ''' </summary>
    Private Function Consolider_Bloc_Cube(ByVal p_Flag_TableJumelleAGerer As Boolean, ByVal p_Flag_Delete_Record As Boolean) As Boolean

        Dim lNb_Rows_Consolides As Integer = _ds_BlocERP.Tables(0).Rows.Count

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1483", "Consolidation de %2 enregistrements dans le bloc '%1' ...", _CodeBloc, CType(lNb_Rows_Consolides, String)))

        'boucle de consolidation de chaque ligne de la table de faits extraite de l'env distant  en cours de billettage
        For Each curRow As DataRow In _ds_BlocERP.Tables(0).Rows
            ' The environment code and date are stamped before code mapping. The block must
            ' therefore contain both columns.
            curRow("cod_env_consolidation") = _Cod_Env_Consolidation
            curRow("date_maj_record") = _Date_Consolidation

            'consolider a ligne
            For Each curRowConfig As dsCubeConfig.dtCubeConsolidationRow In _dt_Config
                Consolider_1_Row_Cube(curRow, curRowConfig)
            Next

            ' The flag passed in is lFlag_Filtrer_Date. Rows are deleted one by one only in
            ' incremental mode, before the whole block is written.
            If p_Flag_Delete_Record Then
                If Not _App_Cube_Env1.Delete_Record_TableCube(curRow, p_Flag_TableJumelleAGerer) Then
                    Return False
                End If
            End If
        Next

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1484", "Ecriture de %2 enregistrements dans le bloc '%1' du cube consolidé ...", _CodeBloc, CType(lNb_Rows_Consolides, String)))

        If Not _App_Cube_Env1.Ecriture_Bloc(_ds_BlocERP, p_Flag_TableJumelleAGerer, "") Then
            f_AffMsg(_App_Cube_Env1.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        f_Progression_Raffraichir_Message(_App_Cube.MessageProgression)

        Return True
    End Function

    ''' <summary> Consolider les lignes d'une table annexe sans clé parent 
    ''' </summary>
    ''' <param name="p_SchemaTable">Information sur la table et ses colonnes</param>
    Private Sub Consolider_Rows_Annexe_Sans_Parent(ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable)

        Dim lCodeConso As String
        Dim lRowConso As dsConsolidation0.crmks_consolidationRow
        Dim lFlag_Import_Row As Boolean

        'boucle de consolidation de chaque ligne de la table de la table annexe lue en env 1
        For Each curRow As DataRow In _ds_TableERP.Tables(0).Rows

            lFlag_Import_Row = True

            ' Annex rows are always written with id_env 1, the environment used for
            ' _App_Cube_Env1.
            curRow("id_env") = 1
            curRow("date_maj_record") = _Date_Consolidation

            '------------------------- ajouter un préfixe si on a une conso automatique  -----------------------
            If p_SchemaTable.Consolidable Then
                lCodeConso = curRow.Item(p_SchemaTable.Col_Cle)


                ' The "n_r" row keeps its code and label. A DBNull key would fail the
                ' conversion to String above, so the key column must hold a value.
                If lCodeConso.TrimEnd <> "n_r" Then
                    lRowConso = _ds_Conso.crmks_consolidation.FindCode(p_SchemaTable.Id_Table, _Id_env_Local, "", lCodeConso)
                    ' With no mapping, or a mapping with an empty code, both code and label
                    ' get the prefix. For example, code "A01 " and label "Alpha" become
                    ' "E2-A01" and "E2-Alpha"; trailing spaces are trimmed first.
                    If lRowConso Is Nothing Then
                        're bascule automatique d'un nouveau code 
                        curRow.Item(p_SchemaTable.Col_Cle) = _Prefixe_Env_Consolidation & lCodeConso.TrimEnd
                        curRow.Item(p_SchemaTable.Col_Libelle) = _Prefixe_Env_Consolidation & curRow.Item(p_SchemaTable.Col_Libelle).ToString.TrimEnd

                    ElseIf String.IsNullOrEmpty(lRowConso.cod_consolidation) Then
                        're bascule automatique d'un nouveau code 
                        curRow.Item(p_SchemaTable.Col_Cle) = _Prefixe_Env_Consolidation & lCodeConso.TrimEnd
                        curRow.Item(p_SchemaTable.Col_Libelle) = _Prefixe_Env_Consolidation & curRow.Item(p_SchemaTable.Col_Libelle).ToString.TrimEnd
                    Else
                        lFlag_Import_Row = Consolider_1_Row_Annexe(p_SchemaTable, curRow, lRowConso, "")
                    End If
                End If
            End If

            If lFlag_Import_Row Then
                _ds_TableSortie.Tables(0).ImportRow(curRow)
            End If
        Next
    End Sub

    ''' <summary> Consolider les lignes d'une table annexe avec une clé parent 
    ''' </summary>
    ''' <param name="p_SchemaTable">Information sur la table et ses colonnes</param>
    Private Sub Consolider_Rows_Annexe_Avec_Parent(ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable)


        Dim lCodeConso As String
        Dim lCodeConsoParent As String
        Dim lRowConso As dsConsolidation0.crmks_consolidationRow
        Dim lRowConsoParent As dsConsolidation0.crmks_consolidationRow
        Dim lFlag_Import_Row As Boolean

        'boucle de consolidation de chaque ligne de la table de la table annexe lue en env 1
        For Each curRow As DataRow In _ds_TableERP.Tables(0).Rows

            lFlag_Import_Row = True
            curRow("id_env") = 1
            curRow("date_maj_record") = _Date_Consolidation

            '------------------------------------ Ajouter un préfixe si on a une conso automatique  -------------------------------

            If p_SchemaTable.Consolidable Then
                lCodeConso = curRow.Item(p_SchemaTable.Col_Cle)
                lCodeConsoParent = curRow.Item(p_SchemaTable.Col_Cle_Parent)

                ' Rows whose parent is "n_r" keep their codes unchanged.
                If lCodeConsoParent.TrimEnd <> "n_r" Then
                    lRowConsoParent = _ds_Conso.crmks_consolidation.FindCode(p_SchemaTable.Id_Table_Parent, _Id_env_Local, "", lCodeConsoParent)
                    ' When the parent has no mapping, every part of the row is prefixed, even
                    ' a child code of "n_r". With prefix "E2-", parent "P1", code "C7" and
                    ' label "Seven", the row becomes parent "E2-P1", code "E2-P1-C7" and label
                    ' "E2-P1-Seven".
                    If lRowConsoParent Is Nothing OrElse String.IsNullOrEmpty(lRowConsoParent.cod_consolidation) Then
                        're bascule automatique d'un nouveau code dans la table parent 
                        curRow.Item(p_SchemaTable.Col_Cle_Parent) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd
                        curRow.Item(p_SchemaTable.Col_Cle) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd & "-" & lCodeConso.TrimEnd
                        curRow.Item(p_SchemaTable.Col_Libelle) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd & "-" & curRow.Item(p_SchemaTable.Col_Libelle).ToString.TrimEnd
                    Else
                        ' From here on the parent column holds the mapped code. The child
                        ' lookup below still uses the source parent code held in
                        ' lCodeConsoParent.
                        curRow.Item(p_SchemaTable.Col_Cle_Parent) = lRowConsoParent.cod_consolidation
                        If lCodeConso.TrimEnd <> "n_r" Then
                            lRowConso = _ds_Conso.crmks_consolidation.FindCode(p_SchemaTable.Id_Table, _Id_env_Local, lCodeConsoParent, lCodeConso)
                            If lRowConso Is Nothing OrElse String.IsNullOrEmpty(lRowConso.cod_consolidation) Then
                                're bascule automatique d'un nouveau code dans la table parent 
                                curRow.Item(p_SchemaTable.Col_Cle) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd & "-" & lCodeConso.TrimEnd
                                curRow.Item(p_SchemaTable.Col_Libelle) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd & "-" & curRow.Item(p_SchemaTable.Col_Libelle).ToString.TrimEnd
                            Else
                                'consolidation automatique
                                lFlag_Import_Row = Consolider_1_Row_Annexe(p_SchemaTable, curRow, lRowConso, lRowConsoParent.cod_consolidation)
                            End If
                        Else
                            ' A child "n_r" under a mapped parent is imported only for the
                            ' first environment that brings that parent code.
                            lFlag_Import_Row = Historiser_1_Row_Annexe(p_SchemaTable.Id_Table, "n_r", lRowConsoParent.cod_consolidation)
                        End If
                    End If
                End If
            End If

            If lFlag_Import_Row Then
                _ds_TableSortie.Tables(0).ImportRow(curRow)
            End If
        Next
    End Sub

    ''' <summary> Consolidation d'une ligne de la table de faits selon une ligne de configuration
    ''' </summary>
    ''' <param name="p_row_modif">ligne de la table de faits à modifier</param>
    ''' <param name="p_row_config">ligne de configuration de la consolidation</param>
    Private Sub Consolider_1_Row_Cube(ByVal p_row_modif As DataRow, ByVal p_row_config As dsCubeConfig.dtCubeConsolidationRow)

        ' Configuration rows naming a column that is absent from the loaded block are ignored.
        If _ds_BlocERP.Tables(0).Columns.Contains(p_row_config.CodColumn) Then
            Dim lRowConso As dsConsolidation0.crmks_consolidationRow
            Dim lCodeConso As String = p_row_modif.Item(p_row_config.CodColumn)

            ' Empty values and the "n_r" code are left unchanged in the fact row.
            If lCodeConso.TrimEnd.Length > 0 AndAlso lCodeConso.TrimEnd <> "n_r" Then
                ' Consolidation mode 2 always prefixes the value and never looks up the
                ' mapping table.
                If p_row_config.Consolidation = 2 Then
                    p_row_modif.Item(p_row_config.CodColumn) = _Prefixe_Env_Consolidation & lCodeConso.TrimEnd
                    Return
                End If

                Dim lCodeConsoParent As String
                If p_row_config.CodParentColumn.Length > 0 Then
                    ' Reading the parent code from DataRowVersion.Original gives the source
                    ' value even when an earlier configuration row has already rewritten the
                    ' parent column in this row. The lookup therefore needs the row to still
                    ' hold its loaded original version.
                    lCodeConsoParent = p_row_modif.Item(p_row_config.CodParentColumn, DataRowVersion.Original)
                Else
                    lCodeConsoParent = ""
                End If

                ' The mapping is keyed on the source parent code and the source code. If no
                ' mapping is found or its code is empty, the value gets the environment
                ' prefix. With prefix "E2-", parent "P1" and code "C7", the result is
                ' "E2-P1-C7". Without a parent it is "E2-C7".
                lRowConso = _ds_Conso.crmks_consolidation.FindCode(p_row_config.id_Table, _Id_env_Local, lCodeConsoParent, lCodeConso)
                If lRowConso Is Nothing OrElse String.IsNullOrEmpty(lRowConso.cod_consolidation) Then
                    If String.IsNullOrEmpty(lCodeConsoParent) Then
                        p_row_modif.Item(p_row_config.CodColumn) = _Prefixe_Env_Consolidation & lCodeConso.TrimEnd
                    Else
                        p_row_modif.Item(p_row_config.CodColumn) = _Prefixe_Env_Consolidation & lCodeConsoParent.TrimEnd & "-" & lCodeConso.TrimEnd
                    End If
                Else
                    p_row_modif.Item(p_row_config.CodColumn) = lRowConso.cod_consolidation
                End If
            End If
        End If
    End Sub

    ''' <summary> Consolidation finale d'une ligne de la table annexe 
    ''' </summary>
    ''' <param name="p_SchemaTable">Information sur la table et ses colonnes</param>
    ''' <param name="p_row_modif">environnement du bloc d'origine env1 distant</param>
    ''' <param name="p_row_conso">ligne de consolidation de la table de faits</param>
    ''' <param name="p_code_conso_parent">code consolidé du parent, "" s'il n'y en a pas</param>
    Private Function Consolider_1_Row_Annexe(ByVal p_SchemaTable As ReflexClient.Common.claSchemaTable, _
                                              ByVal p_row_modif As DataRow, ByVal p_row_conso As dsConsolidation0.crmks_consolidationRow, _
                                              ByVal p_code_conso_parent As String) As Boolean

        ' If this mapping was already written by an earlier row or environment, the row is
        ' left untouched and is not imported.
        If Not Historiser_1_Row_Annexe(p_SchemaTable.Id_Table, p_row_conso.cod_consolidation, p_code_conso_parent) Then
            Return False
        End If

        p_row_modif.Item(p_SchemaTable.Col_Cle) = p_row_conso.cod_consolidation
        p_row_modif.Item(p_SchemaTable.Col_Libelle) = p_row_conso.lib_consolidation

        Return True
    End Function

    ''' <summary> Consolidation finale d'une ligne de la table annexe 
    ''' </summary>
    ''' <param name="p_Id_Table">Id de la table annexe à traiter</param>
    ''' <param name="p_code_conso">Code consolidé enregistré dans le fichier de config de conso</param>
    ''' <param name="p_code_conso_parent">code consolidé du parent, "" s'il n'y en a pas</param>
    Private Function Historiser_1_Row_Annexe(ByVal p_Id_Table As Short, ByVal p_code_conso As String, ByVal p_code_conso_parent As String) As Boolean

        ' A False return tells the callers not to import the row. Because _dt_HistoConso is
        ' supplied by the caller and kept across environments, a given table, consolidated
        ' code and parent combination is written only once, by the first environment that maps
        ' to it.
        If _dt_HistoConso.ExistsCode(p_Id_Table, p_code_conso, p_code_conso_parent) Then
            Return False
        End If

        Dim lRow As dsCubeConfig.dtCubeConsolidationRow
        lRow = _dt_HistoConso.NewdtCubeConsolidationRow
        lRow.id_Table = p_Id_Table
        lRow.CodColumn = p_code_conso
        lRow.CodParentColumn = p_code_conso_parent

        _dt_HistoConso.AdddtCubeConsolidationRow(lRow)

        Return True
    End Function

    ''' <summary> Charger en mémoire la liste des blocs référencés dans l'ERP local 
    ''' </summary>
    Private Function Charger_ListeBloc_Local() As Boolean

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#0812", "Chargement de la liste des blocs locaux ..."))

        Init_ds_ListeBloc()
        If Not _App_Cube.Fill_ListeBloc(_ds_ListeBloc) Then
            f_AffMsg("Internal error : unable to read BlockListData from ERP", MsgBoxStyle.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary> Lire le bloc d'enregistrement dans l'environnement distant concerné 
    ''' </summary>
    Private Function Charger_Bloc_Env_Source(p_CodeBloc As String, p_DateMin As Date, ByVal p_ListeColonnesSelect As String, ByVal p_TableJumelleAGerer As Boolean) As Boolean

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1485", "Lecture du bloc '%1' depuis l'environnement %2 ...", p_CodeBloc, _Cod_Env_Consolidation))

        Init_ds_BlocERP()
        If Not _App_Cube.Fill_Bloc(_ds_BlocERP, p_CodeBloc, p_DateMin, p_ListeColonnesSelect, p_TableJumelleAGerer) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1486", "Une anomalie a été rencontrée lors de la lecture du bloc '%1'", p_CodeBloc), MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    ''' <summary> Lire la table annexe dans l'environnement distant concerné 
    ''' </summary>
    Private Function Charger_Table_Env_Source(p_NomTable As String, p_Col_Code As String, p_Avec_NonRenseigne As Boolean) As Boolean

        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1487", "Lecture de la table %1 depuis l'environnement '%2' ...", p_NomTable, _Cod_Env_Consolidation))

        Init_ds_TableERP(p_NomTable)

        If Not _App_Cube.Fill_Table(_ds_TableERP, p_NomTable, p_Col_Code, p_Avec_NonRenseigne) Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1488", "Une anomalie a été rencontrée lors de la lecture de la table '%1' depuis l'environnement '%2'", p_NomTable, _Cod_Env_Consolidation), MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    ''' <summary> Supprimer tout le contenu de la table dans l'environnement final consolidé 
    ''' </summary>
    Private Function Delete_Table_Env_Consolide(ByVal p_NomTable As String) As Boolean


        f_Progression_Raffraichir_Action(_MsgAction & g_Local.GetText(Asy.IdRes, "_#1489", "Suppression du contenu de la table '%1' dans l'environnement consolidé ...", p_NomTable))

        If Not _App_Cube_Env1.Delete_Table(p_NomTable, False) Then
            f_AffMsg(_App_Cube_Env1.ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function


    ''' <summary> Initialiser le dataset en mémoire pour la liste des blocs 
    ''' </summary>
    Private Sub Init_ds_ListeBloc()

        Dim lTable As New DataTable

        ' The previous dataset is disposed before it is replaced. The named table is the one
        ' the Fill call fills.
        If Not _ds_ListeBloc Is Nothing Then
            _ds_ListeBloc.Dispose()
        End If

        _ds_ListeBloc = New DataSet
        lTable.TableName = "listebloc"

        _ds_ListeBloc.Tables.Add(lTable)
    End Sub

    ''' <summary> Initialiser le dataset en mémoire pour un bloc de données provenant de l'environnement distant 
    ''' </summary>
    Private Sub Init_ds_BlocERP()

        Dim lTable As New DataTable

        If Not _ds_BlocERP Is Nothing Then
            _ds_BlocERP.Dispose()
        End If

        _ds_BlocERP = New DataSet
        lTable.TableName = "bloc"

        _ds_BlocERP.Tables.Add(lTable)

    End Sub

    ''' <summary> Initialiser le dataset en mémoire pour une table lue dans l'environnement distant 
    ''' </summary>
    Private Sub Init_ds_TableERP(p_NomTable As String)

        Dim lTable As New DataTable

        If Not _ds_TableERP Is Nothing Then
            _ds_TableERP.Dispose()
        End If

        _ds_TableERP = New DataSet
        lTable.TableName = p_NomTable

        _ds_TableERP.Tables.Add(lTable)
    End Sub

    ''' <summary> Diffuser un évènement d'ouverture d'une liste de progression 'affichage progressBar' 
    ''' </summary>
    Private Sub f_Progression_Montrer()
        RaiseEvent Progression_Montrer()
    End Sub

    ''' <summary> Diffuser un évènement de fermeture d'une liste de progression 'affichage progressBar'
    ''' </summary>
    Private Sub f_Progression_Cacher()
        RaiseEvent Progression_Cacher()
    End Sub

    ''' <summary> Diffuser un évènement de modification de la progression
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Action(ByVal p_Lib_Action As String)
        _Lib_ActionEnCours = p_Lib_Action
        RaiseEvent Progression_Raffraichir_Action()
    End Sub

    ''' <summary> Diffuser un évènement de modification de la progression
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Valeurs(ByVal p_Valeur_Progression As Integer)
        _Valeur_Progression = p_Valeur_Progression
        RaiseEvent Progression_Raffraichir_Valeurs()
    End Sub

    ''' <summary> Diffuser un évènement de modification du message de progression
    ''' </summary>
    Private Sub f_Progression_Raffraichir_Message(ByVal p_Message_Progression As String)
        ' A blank message keeps the previous one. The change is announced through the values
        ' event.
        If Not String.IsNullOrWhiteSpace(p_Message_Progression) Then
            _Message_Progression = p_Message_Progression
            RaiseEvent Progression_Raffraichir_Valeurs()
        End If
    End Sub

    'Créer la classe cube et la renvoyer dans un appel au constructeur AppCubeConso
    Private Function f_Creer_AppCube(ByVal p_typecube As eTypeCube) As Boolean
        'v12.0.100 - on bascule sur un classe facto pour charger toutes les classes AppCube
        _App_Cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, _Id_env_Local, p_typecube, True, False)

        'utiliser la licence
        If _App_Cube Is Nothing Then
            f_AffMsg("Internal error in claWinCubeSynchro : unable to load Cube type " & p_typecube.ToString, MsgBoxStyle.Critical)
            Return False
        End If

        Return True
    End Function

    'Créer la classe cube Env_1 et la renvoyer dans un appel au constructeur AppCubeConso
    Private Function f_Creer_AppCube_Env1(ByVal p_typecube As eTypeCube) As Boolean
        'v12.0.100 - on bascule sur un classe facto pour charger toutes les classes AppCube
        _App_Cube_Env1 = ReflexCube.claAppCubeProvider.NewCube(_oBag, 1, p_typecube, True, False)

        'utiliser la licence
        If _App_Cube_Env1 Is Nothing Then
            Return False
        End If

        Return True
    End Function

    ''' <summary> Afficher un message en tenant compte du type de traitement : batch ou interactif. 
    ''' </summary>
    Private Function f_AffMsg(ByVal p_msg As String, ByVal p_style As MsgBoxStyle, Optional ByVal p_title As String = "") As MsgBoxResult

        ' A blank message is replaced by the current stack trace, so the trace or journal is
        ' never empty.
        If String.IsNullOrWhiteSpace(p_msg) Then
            p_msg = SystemTools.GetStacktrace(False, True)
        End If
        _oBag.AddTrace(p_msg, 1)

        ' Critical messages are also written to the application journal.
        If p_style = MsgBoxStyle.Critical Then
            g_AppLayer.Ajouter_Info_Journal(p_msg)
        End If

        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
            'Sinon on affiche à l'écran
        Else
            Return MsgBox(p_msg, p_style, p_title)
        End If

        ' In batch mode nothing is displayed and Abort is always returned. Callers ignore the
        ' result.
        Return MsgBoxResult.Abort
    End Function
End Class
