' Application-layer logic for opportunity records. It loads detail, list and cross-reference data
' into typed datasets, validates and saves changes inside database transactions, logically cancels
' and restores records, and prepares the parametrable list query. The constructor builds a
' data-access object, a change tracer, a code-label cache and a metadata handler, and every later
' method shares them. Most write paths follow one order: reset indicators, stamp tracking fields,
' open a transaction on oDataBase, run the checks, save through f_Enregistrer_Modif, update
' metadata, then commit; on failure they roll back and leave the reason in _ErrorMsg. List methods
' depend on f_CheckFilters copying this instance's filter properties onto the data object, so
' callers must set those properties before asking for data or a count.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public Class claAppOpport
    Inherits claAppRoot
    Implements IAppListeParam

#Region "Private"
    ''' <summary>
    ''' Data-access object behind every opportunity read and write in this class; the constructor
    ''' sets its Date_Recent and Date_Nouveau from the user's global settings.
    ''' </summary>
    Private _oDataOpport As claDataOpport
    ''' <summary>
    ''' Extracts field changes for the audit trail before an update and records the creation trace
    ''' of a new opportunity.
    ''' </summary>
    Private _oAppModif As claAppModif
    ''' <summary>
    ''' Cache that turns fixed codes (state, relation type, potential, priority) into display labels
    ''' for dataset rows and list rows.
    ''' </summary>
    Private _oAppCache As claAppCache
    ''' <summary>
    ''' Metadata handler bound to crmd_opport; it loads, writes, cancels and restores the metadata
    ''' blocks attached to an opportunity id.
    ''' </summary>
    Private _oAppMeta As claAppMeta
    ''' <summary>
    ''' Generic data object; in this class it only records the consultation date.
    ''' </summary>
    Private _oDataMeta As claDataGenerique
    Private _Result_Objet As String = ""

    '===============================
    Private _ListeParam_InclureAnnules As Boolean = False
    ''' <summary>
    ''' Copied to the data layer as ListeParam_Filtre by f_CheckFilters on each list or count
    ''' request.
    ''' </summary>
    Private _ListeParam_Filtre_DataBase As String = ""
    ''' <summary>
    ''' Stored and returned through Filtre_DataSet; f_CheckFilters does not forward it to the data
    ''' layer.
    ''' </summary>
    Private _ListeParam_Filtre_DataSet As String = ""
    ''' <summary>
    ''' Copied to the data layer as ListeParam_Id_Opport; it stays -1 until Id_Unique is assigned.
    ''' </summary>
    Private _ListeParam_Id_Opport As Integer = -1
    ''' <summary>
    ''' Tables linked to the list; the constructor adds contact and company, and the same list
    ''' instance is returned by Tables_Liees.
    ''' </summary>
    Private _Tables_Liees As New List(Of eSchemaTable)
    ''' <summary>
    ''' Stored and returned through ListeParam_Select; f_CheckFilters does not forward it.
    ''' </summary>
    Private _ListeParam_Select As String = ""
#End Region

    ''' <summary>
    ''' The base constructor runs first because it supplies _Id_env, _oBag and oDataBase, which the
    ''' helpers built below need.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)
        ' The environment id is narrowed to Byte for the data object, so it must lie between 0 and
        ' 255 or CType throws.
        _oDataOpport = New claDataOpport(CType(Me._Id_env, Byte), p_oBag.UserInfo, oDataBase)
        '... initialise date récente pour les listes récentes
        Me._oDataOpport.Date_Recent = Me._oBag.UserGlobalSettings.Date_Recent
        '... initialise date nouveau pour les listes nouvelles
        Me._oDataOpport.Date_Nouveau = Me._oBag.UserGlobalSettings.Date_Nouveau
        _oDataMeta = New claDataGenerique(Me._Id_env, oDataBase)
        _oAppModif = New claAppModif
        ' The label cache gets the same environment and user as the data object, so labels match
        ' the data being read.
        _oAppCache = New claAppCache(Me._Id_env, p_oBag.UserInfo, False)
        ' Metadata is scoped to the crmd_opport table, so each metadata call below takes only the
        ' opportunity id as its key.
        _oAppMeta = New claAppMeta(_oBag, eSchemaTable.crmd_opport)
        '... propriétés de la Fiche
        Me._Tables_Liees.Add(eSchemaTable.crmd_contact)
        Me._Tables_Liees.Add(eSchemaTable.crmd_societe)
    End Sub

    Public ReadOnly Property Result_Objet() As String
        Get
            Return _Result_Objet
        End Get
    End Property

    ''' <summary>
    ''' Returns the SQL text last run by the data object, or an empty string if that object does not
    ''' exist.
    ''' </summary>
    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            If IsNothing(_oDataOpport) Then
                Return ""
            Else
                Return _oDataOpport.LastRequest
            End If
        End Get
    End Property

    '===========================================
    ' Implémentation des propriétés de filtres 
    Public Property Id_Unique() As Integer Implements IAppListeParam.Id_Unique
        Set(ByVal Value As Integer)
            _ListeParam_Id_Opport = Value
        End Set
        Get
            Return _ListeParam_Id_Opport
        End Get
    End Property
    '===========================================
    Public Property InclureAnnules() As Boolean Implements IAppListeParam.InclureAnnules
        Set(ByVal Value As Boolean)
            _ListeParam_InclureAnnules = Value
        End Set
        Get
            Return _ListeParam_InclureAnnules
        End Get
    End Property
    '===========================================
    Public Property Filtre_DataBase() As String Implements IAppListeParam.Filtre_DataBase
        Set(ByVal Value As String)
            _ListeParam_Filtre_DataBase = Value
        End Set
        Get
            Return _ListeParam_Filtre_DataBase
        End Get
    End Property
    '===========================================
    Public Property Filtre_DataSet() As String Implements IAppListeParam.Filtre_DataSet
        Set(ByVal Value As String)
            _ListeParam_Filtre_DataSet = Value
        End Set
        Get
            Return _ListeParam_Filtre_DataSet
        End Get
    End Property
    '===========================================
    Public Property ListeParam_Select() As String Implements IAppListeParam.ListeParam_Select
        Set(ByVal Value As String)
            _ListeParam_Select = Value
        End Set
        Get
            Return _ListeParam_Select
        End Get
    End Property

    '===========================================
    Public ReadOnly Property Tables_Liees() As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _Tables_Liees
        End Get
    End Property

    ''' <summary>
    ''' List columns for opportunities carry no prefix, so an empty string is returned.
    ''' </summary>
    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return ""
        End Get
    End Property

    ' Agregation des fonctions d'acces a la base de données
#Region "DATA"
    '------------------------------------------------------------------
    'Fill_Opport_Groupe
    '------------------------------------------------------------------
    Public Sub Fill_Opport_Groupe(ByVal ds As dsOpport1, ByVal p_Id_Groupe As Integer)
        ' Clearing first means the dataset holds only this group's opportunities; each row then
        ' gets derived values: rang from probability, the state label from the cache, and Age from
        ' the last follow-up date.
        ds.Clear()
        _oDataOpport.Fill_Opport_Groupe(ds, p_Id_Groupe)
        '... alimente les libellés selon la valeur des Codes Fixes
        For Each r As dsOpport1.crmd_opport_infoRow In ds.crmd_opport_info.Rows
            ' Integer division truncates, so probabilite 75 gives rang 7, 100 gives 10 and 9 gives
            ' 0.
            r.rang = r.probabilite \ 10
            r.lib_etat_opport = _oAppCache.LibFix_EtatOpport(r.id_etat_opport)
            ' Age becomes 0, 1 or 2 according to f_Calcul_Age.
            Me.f_Calculer_Age_du_dernier_suivi_en_jours(r)
        Next
    End Sub

    '------------------------------------------------------------------
    'Fill_Opport_ToolTip
    '------------------------------------------------------------------
    Public Sub Fill_Opport_ToolTip(ByVal ds As dsOpport2, ByVal p_Id_Env As Integer, ByVal p_Id_Opport As Integer)
        ' The tooltip set only needs the state label, so rang and Age are not computed here,
        ' unlike the other fill methods.
        ds.Clear()
        _oDataOpport.Fill_Opport_ToolTip(ds, p_Id_Env, p_Id_Opport)
        '... alimente les libellés selon la valeur des Codes Fixes
        For Each r As dsOpport2.crmd_opport_infoRow In ds.crmd_opport_info.Rows
            r.lib_etat_opport = _oAppCache.LibFix_EtatOpport(r.id_etat_opport)
        Next
    End Sub

    '------------------------------------------------------------------
    'Fill_Xref_Societe
    '------------------------------------------------------------------
    Public Sub Fill_Xref_Societe(ByVal ds As dsOpport1, ByVal p_Id_Societe As Integer)
        ' Same post-processing as Fill_Opport_Groupe, applied to the opportunities
        ' cross-referenced to one company.
        ds.Clear()
        _oDataOpport.Fill_Xref_Societe(ds, p_Id_Societe)
        '... alimente les libellés selon la valeur des Codes Fixes
        For Each r As dsOpport1.crmd_opport_infoRow In ds.crmd_opport_info.Rows
            r.rang = r.probabilite \ 10
            r.lib_etat_opport = _oAppCache.LibFix_EtatOpport(r.id_etat_opport)
            Me.f_Calculer_Age_du_dernier_suivi_en_jours(r)
        Next
    End Sub

    '------------------------------------------------------------------
    'Fill_Xref_Contact
    '------------------------------------------------------------------
    Public Sub Fill_Xref_Contact(ByVal ds As dsOpport1, ByVal p_Id_Contact As Integer)
        ' Same post-processing as Fill_Opport_Groupe, applied to the opportunities
        ' cross-referenced to one contact.
        ds.Clear()
        _oDataOpport.Fill_Xref_Contact(ds, p_Id_Contact)
        '... alimente les libellés selon la valeur des Codes Fixes
        For Each r As dsOpport1.crmd_opport_infoRow In ds.crmd_opport_info.Rows
            r.rang = r.probabilite \ 10
            r.lib_etat_opport = _oAppCache.LibFix_EtatOpport(r.id_etat_opport)
            Me.f_Calculer_Age_du_dernier_suivi_en_jours(r)
        Next
    End Sub

    '------------------------------------------------------------------
    'Fill_Detail_Opport
    '------------------------------------------------------------------
    Public Function Fill_Detail_Opport(ByVal ds As dsOpport0, ByVal dsMeta As dsMetaData0, ByVal p_Id_Opport As Integer) As Boolean
        ' Indicators are reset so an earlier call's error does not carry over; if the main row
        ' fails to load, the data layer's message is copied and metadata is not loaded.
        f_Raz_indicateurs()
        ds.Clear()
        If Not Me._oDataOpport.Fill_Detail_opport(ds, p_Id_Opport) Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            Return False
        End If
        ' Metadata is loaded only after the main row succeeds, and its outcome does not change the
        ' True returned.
        _oAppMeta.Fill_Blocs_Meta_data(dsMeta, p_Id_Opport)
        Return True
    End Function

    '------------------------------------------------------------------
    'New_Detail_Opport
    '------------------------------------------------------------------
    Public Sub New_Detail_Opport(ByVal ds As dsOpport0, ByVal dsMeta As dsMetaData0)
        ' The placeholder row has id 0 and the current environment; the real id is assigned later
        ' by Add_Detail_Opport through GetNextId.
        ds.Clear()
        ds.crmd_opport_info.AddNewRow(0, CByte(_Id_env))
        _oAppMeta.New_Blocs_Meta_data(dsMeta)
    End Sub

    '------------------------------------------------------------------
    'Update_Detail_Opport
    '------------------------------------------------------------------
    Public Function Update_Detail_Opport(ByVal ds As dsOpport0, ByVal dsMeta As dsMetaData0) As Boolean
        ' The dataset must hold the edited opportunity at row 0; an empty table throws here,
        ' before any transaction is opened.
        Dim l_oDrOpport As dsOpport0.crmd_opport_infoRow = CType(ds.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)

        f_Raz_indicateurs()

        ' Tracking fields are stamped before saving so the audit extraction in f_Enregistrer_Modif
        ' sees them as changes too.
        Call f_Set_tracabilite_datarow_UPDATE(l_oDrOpport)

        oDataBase.BeginTransaction()

        ' OrElse short-circuits: if the mandatory-data check fails, Check_UC does not run, so a
        ' blank objet is not auto-named.
        If Not (Me.Check_DM(l_oDrOpport)) OrElse Not (Me.Check_UC(l_oDrOpport)) Then
            oDataBase.Rollback()
            Return False
        End If

        ' f_Enregistrer_Modif already stores its own error message, so only the rollback is needed
        ' here.
        If Not Me.f_Enregistrer_Modif(ds, l_oDrOpport.id_opport) Then
            oDataBase.Rollback()
            Return False
        End If

        ' Metadata is written inside the same transaction, so a metadata failure also undoes the
        ' opportunity update.
        If Not _oAppMeta.Update_Blocs_Meta_data(dsMeta, l_oDrOpport.id_opport) Then
            Me._ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' A failed commit is reported with the database's message; no rollback is attempted after
        ' it.
        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    '------------------------------------------------------------------
    ' Suppression logique (annule) et restauration d'une opportunité
    '------------------------------------------------------------------
    Public Function Remove_opport(ByVal p_Id_Opport As Integer) As Boolean
        ' Remove passes True and UnRemove passes False to the shared routine, which sets the
        ' annule flag to that value.
        Return f_Annuler_Opport(p_Id_Opport, True)
    End Function

    Public Function UnRemove_opport(ByVal p_Id_Opport As Integer) As Boolean
        Return f_Annuler_Opport(p_Id_Opport, False)
    End Function

    ''' <summary>
    ''' Re-reads the stored row by id instead of using caller data, so only annule and the tracking
    ''' fields differ from the database when the change is saved.
    ''' </summary>
    Private Function f_Annuler_Opport(ByVal p_Id_Opport As Integer, ByVal p_Annule As Boolean) As Boolean
        Dim l_Ds_modif As New dsOpport0
        Dim l_DrOpport As dsOpport0.crmd_opport_infoRow

        f_Raz_indicateurs()

        l_Ds_modif.crmd_opport_info.IdentifyColumns()
        If Not Me._oDataOpport.Fill_Detail_opport(l_Ds_modif, p_Id_Opport) Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            Return False
        End If

        l_DrOpport = CType(l_Ds_modif.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)
        ' A request that would not change the flag is rejected with a localised message, e.g.
        ' removing an opportunity whose annule is already True.
        If l_DrOpport.annule = p_Annule Then
            Me._ErrorMsg = If(p_Annule, Loc.GetText(Asy.IdRes, "textDejaRemove1", "textDejaRemove2"), Loc.GetText(Asy.IdRes, "textDejaUnRemove1", "textDejaUnRemove2"))
            Return False
        End If

        ' Check_Suppression guards a cancel and Check_Annulation guards a restore; either
        ' returning False stops before any transaction starts.
        If Not If(p_Annule, Check_Suppression(p_Id_Opport), Check_Annulation(p_Id_Opport)) Then Return False

        ' The flag is changed on the freshly loaded row, so the audit diff records exactly this
        ' change plus tracking fields.
        l_DrOpport.annule = p_Annule
        Call f_Set_tracabilite_datarow_UPDATE(l_DrOpport)

        oDataBase.BeginTransaction()

        If Not Me.f_Enregistrer_Modif(l_Ds_modif, p_Id_Opport) Then
            oDataBase.Rollback()
            Return False
        End If

        ' The opportunity's metadata blocks are cancelled or restored with the same flag and in
        ' the same transaction, so the record and its metadata stay in step.
        If Not If(p_Annule, _oAppMeta.Remove_Meta_data_ByCle(p_Id_Opport), _oAppMeta.UnRemove_Meta_data_ByCle(p_Id_Opport)) Then
            Me._ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    '------------------------------------------------------------------
    'Add_Detail_Opport
    '------------------------------------------------------------------
    Public Function Add_Detail_Opport(ByVal ds As dsOpport0, ByVal dsMeta As dsMetaData0) As Boolean
        ' Creates an opportunity together with its first sales step: it validates, takes a new id,
        ' traces creation, derives the first step from the sales scenario, saves the opportunity,
        ' saves the step, updates metadata, then commits.
        Dim l_oAppOpportEtape As New claAppOpportEtape(Me._oBag)
        Dim l_oDrOpport As dsOpport0.crmd_opport_infoRow
        Dim l_Ds_Op_etape As dsOpportEtape0
        Dim l_DrOpportEtape As dsOpportEtape0.crmd_opport_etapeRow
        Dim l_Result As Boolean

        ' preparation du detail de l'etape
        l_Ds_Op_etape = New dsOpportEtape0

        ' récuperation du rowdata du datatable
        l_oDrOpport = CType(ds.crmd_opport_info.Rows.Item(0), dsOpport0.crmd_opport_infoRow)

        ' Creation tracking fields are set on the caller's row before the checks, so they are
        ' saved with it.
        f_Raz_indicateurs()

        ' preparation des champs systeme de creation
        Call f_Set_tracabilite_datarow_ADD(l_oDrOpport)

        ' Everything from the id request to the metadata update runs in one transaction, so a
        ' later failure can undo the id reservation and the creation trace.
        oDataBase.BeginTransaction()

        If Not (Me.Check_DM(l_oDrOpport)) Then
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        If Not (Me.Check_UC(l_oDrOpport)) Then
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        ' recuperation du compteur id_Opport
        l_oDrOpport.id_opport = CInt(oDataBase.GetNextId(eSchemaTable.crmd_opport))
        ' A returned id of 0 means the counter could not be read; the database message is appended
        ' to the error text.
        If l_oDrOpport.id_opport = 0 Then
            Me._ErrorMsg = "erreur recherche nouveau id_Opport:" & oDataBase.ErrorMsg
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        'Ajout de l'opportunité à la table audit_datamodif
        If Not _oAppModif.Trace_Add(eSchemaTable.crmd_opport, l_oDrOpport.id_opport) Then
            ' The creation trace uses the new id, so it can only run after GetNextId.
            Me._ErrorMsg = _oAppModif.ErrorMsg
            ' annulation de la transaction
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        'le scénario de vente est obligatoire pour créer la premiere etape de l'opportunité
        If l_oDrOpport.id_scenario_vente = 0 Then
            ' The first step is derived from the sales scenario, so a scenario id of 0 stops
            ' creation and rolls back the id and trace already obtained.
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Scénario de vente", "obligatoire")
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        'creation enregistrement premiere etape
        l_oAppOpportEtape.NewFirst_Detail_opport_etape(l_Ds_Op_etape, l_oDrOpport.id_opport, l_oDrOpport.id_scenario_vente)

        ' The step helper builds the first step at row 0 of its dataset; an id_etape_vente of 0
        ' there means the scenario yields no usable first step.
        l_DrOpportEtape = CType(l_Ds_Op_etape.crmd_opport_etape.Rows(0), dsOpportEtape0.crmd_opport_etapeRow)

        If l_DrOpportEtape.id_etape_vente = 0 Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Etape", "obligatoire")
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        'alimentation de l'etape courante
        l_oDrOpport.id_etape_courante = l_DrOpportEtape.id_etape_vente

        ' The opportunity is saved already carrying id_etape_courante copied from the first step,
        ' then the step itself is saved.
        If Not Me._oDataOpport.Update_Detail_opport(ds) Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        ' The step is saved through claAppOpportEtape with True as its second argument, and its
        ' error message is copied on failure.
        If Not l_oAppOpportEtape.Add_Detail_opport_etape(l_Ds_Op_etape, True) Then
            Me._ErrorMsg = l_oAppOpportEtape.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        ' Mise à jour du meta dataset
        If Not _oAppMeta.Update_Blocs_Meta_data(dsMeta, l_oDrOpport.id_opport) Then
            ' Metadata blocks are saved under the new id within the same transaction.
            Me._ErrorMsg = _oAppMeta.ErrorMsg
            ' annulation de la transaction
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_Result = True
        Return l_Result

    End Function

    '------------------------------------------------------------------
    ' Mise a jour de la date de cloture 
    '------------------------------------------------------------------
    Public Function Update_Cloture_Opport(ByVal p_ds_origine As dsOpport0) As Boolean
        ' Saves only the closing state, closing reason and closing date by copying them from the
        ' caller's row onto a freshly read stored row, so other caller edits are not saved.
        Dim l_Ds_modif As dsOpport0
        Dim l_DrOpport_New As dsOpport0.crmd_opport_infoRow
        Dim l_DrOpport_Old As dsOpport0.crmd_opport_infoRow
        Dim l_Result As Boolean

        f_Raz_indicateurs()

        l_DrOpport_New = CType(p_ds_origine.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)

        ' A non-zero state requires a closing reason; state 0 forces the reason back to 0, e.g.
        ' reopening an opportunity clears its motif.
        If l_DrOpport_New.id_etat_opport <> 0 Then
            If l_DrOpport_New.id_motif_cloture = 0 Then
                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Motif de clôture", "obligatoire")
                oDataBase.Rollback()
                l_Result = False
                Return l_Result
            End If
        Else
            l_DrOpport_New.id_motif_cloture = 0
        End If

        'lecture du row initial avant MAJ
        l_Ds_modif = New dsOpport0
        l_Ds_modif.crmd_opport_info.IdentifyColumns()

        ' The stored row is read by the id of the caller's row, which is why the caller's dataset
        ' must hold that row at index 0.
        If Not Me._oDataOpport.Fill_Detail_opport(l_Ds_modif, l_DrOpport_New.id_opport) Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        ' Only these three columns are copied onto the stored row, so the diff extracted by
        ' f_Enregistrer_Modif records only them and the tracking fields.
        l_DrOpport_Old = CType(l_Ds_modif.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)

        'limiter l'update à 3 champs 
        l_DrOpport_Old.id_etat_opport = l_DrOpport_New.id_etat_opport
        l_DrOpport_Old.id_motif_cloture = l_DrOpport_New.id_motif_cloture
        l_DrOpport_Old.date_cloture = l_DrOpport_New.date_cloture

        'preparation des champs systeme de modif 
        Call f_Set_tracabilite_datarow_UPDATE(l_DrOpport_Old)

        ' The save runs in its own transaction, committed here.
        oDataBase.BeginTransaction()

        If Not Me.f_Enregistrer_Modif(l_Ds_modif, l_DrOpport_Old.id_opport) Then
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_Result = True
        Return l_Result

    End Function

    '------------------------------------------------------------------
    ' Mise a jour de l'étape courante
    '------------------------------------------------------------------
    Public Function Update_Etape_courante(ByVal p_Id_Opport As Integer, ByVal p_Ancien_Id As Integer, ByVal p_Id_Etape_courante As Integer) As Boolean
        ' Re-reads the stored opportunity, sets its current step to p_Id_Etape_courante and saves
        ' it with an audit trace in its own transaction.
        Dim l_Ds_modif As dsOpport0
        Dim l_DrOpport As dsOpport0.crmd_opport_infoRow
        Dim l_Result As Boolean
        Dim l_Ok As Boolean

        f_Raz_indicateurs()

        l_Ds_modif = New dsOpport0
        l_Ds_modif.crmd_opport_info.IdentifyColumns()
        l_Ok = Me._oDataOpport.Fill_Detail_opport(l_Ds_modif, p_Id_Opport)

        If Not l_Ok Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_DrOpport = CType(l_Ds_modif.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)

        ' Only id_etape_courante and the tracking fields change on the stored row.
        l_DrOpport.id_etape_courante = p_Id_Etape_courante

        'preparation des champs systeme de modif 
        Call f_Set_tracabilite_datarow_UPDATE(l_DrOpport)

        oDataBase.BeginTransaction()

        'Ajout de la trace des modifications dans la table audit_datamodif et mise à jour
        If Not Me.f_Enregistrer_Modif(l_Ds_modif, p_Id_Opport) Then
            oDataBase.Rollback()
            l_Result = False
            Return l_Result
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_Result = True
        Return l_Result

    End Function

    '------------------------------------------------------------------
    'Update_Date_consultation
    '------------------------------------------------------------------
    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)
        ' Records the consultation date through the generic data object, outside any transaction;
        ' no result is returned.
        Me._oDataMeta.Update_Date_consultation(eSchemaTable.crmd_opport, p_Id_cle)
    End Sub

    '------------------------------------------------------------------
    'Get_Objet_Opport
    '------------------------------------------------------------------
    Public Function Get_Objet_Opport(ByVal ds As dsOpport1, ByVal Id_Opport As Integer) As String
        Dim dr As dsOpport1.crmd_opport_infoRow

        ' Looks the id up by primary key in an already filled dataset, without database access; an
        ' id not present gives an empty string.
        dr = ds.crmd_opport_info.FindByid_opport(Id_Opport)
        If IsNothing(dr) Then
            Return ""
        Else
            Return dr.objet
        End If

    End Function
    '------------------------------------------------------------------
    ' Tracer la modification
    '------------------------------------------------------------------
    Public Function Tracer_Modification_Opport(ByVal p_Id_Opport As Integer) As Boolean
        ' Re-reads the stored row, stamps update tracking fields, records the changes and saves;
        ' no transaction is opened here.
        Dim l_Ds_modif As dsOpport0
        Dim l_DrOpport As dsOpport0.crmd_opport_infoRow
        Dim l_Result As Boolean
        Dim l_Ok As Boolean

        f_Raz_indicateurs()

        l_Ds_modif = New dsOpport0
        l_Ds_modif.crmd_opport_info.IdentifyColumns()
        l_Ok = Me._oDataOpport.Fill_Detail_opport(l_Ds_modif, p_Id_Opport)

        If Not l_Ok Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_DrOpport = CType(l_Ds_modif.crmd_opport_info.Rows(0), dsOpport0.crmd_opport_infoRow)

        'preparation des champs systeme de modif 
        Call f_Set_tracabilite_datarow_UPDATE(l_DrOpport)

        If Not (Me._oAppModif.Extract_Changes(l_Ds_modif, eSchemaTable.crmd_opport, p_Id_Opport, "", "")) Then
            Me._ErrorMsg = Me._oAppModif.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        ' The result of the save is the method's result, and f_Enregistrer_Modif sets _ErrorMsg on
        ' failure.
        l_Result = Me.f_Enregistrer_Modif(l_Ds_modif, p_Id_Opport)

        Return l_Result
    End Function

#End Region

#Region "List(Of T)"

    ' Pour récupérer le nombre total des lignes du DataTable obtenu par re-run de la query()
    Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount

        ' Filters and fields are set exactly as for Fill_Liste, so the count matches the rows that
        ' list would return; no dataset is passed and the number is read from Result_Count.
        f_CheckFilters(dt_Champs)

        _oDataOpport.Fill_Liste_Parametrable_Opportunites(Nothing, eDemandeRequeteSQL.GetCount)

        Return _oDataOpport.Result_Count
    End Function

    '-----------------------------------------------------------------------------------------------------------------------
    ' Initialisation du dataset 
    '-----------------------------------------------------------------------------------------------------------------------
    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste
        ' One flag per label column, plus a general flag that lets the row loop run once for all
        ' requested labels.
        Dim l_Ok_Champs_ConvFix_Libelle As Boolean = False
        Dim l_Ok_Champs_ConvInt_Libelle As Boolean = False
        Dim l_Ok_Champs_ConvFixPotentiel_Libelle As Boolean = False
        Dim l_Ok_Champs_ConvFix_Etat_Opport_Libelle As Boolean = False
        Dim l_Ok_Champs_ConvFix_Rang_Libelle As Boolean = False

        ' Required fields and filters must be on the data object before the query is built.
        f_CheckFilters(dt_Champs)

        _oDataOpport.Fill_Liste_Parametrable_Opportunites(ds_Liste, p_Demande_Requete)

        ' Label columns, key and icon column are added only for a data request; other request
        ' kinds stop after the data-layer call.
        If p_Demande_Requete = eDemandeRequeteSQL.GetData Then

            '... si le champ relation est demandé 
            If dt_Champs.FieldChecked("Relation") Then
                ' Relation needs the type-relation label; it sets its own flag and the general
                ' flag that enables the row loop.
                l_Ok_Champs_ConvInt_Libelle = True
                l_Ok_Champs_ConvFix_Libelle = True
                ' Each label column is added before the loop so that rows can be assigned in it.
                ds_Liste.Tables(0).Columns.Add("Relation")
            End If

            If dt_Champs.FieldChecked("Potentiel") Then
                l_Ok_Champs_ConvFixPotentiel_Libelle = True
                l_Ok_Champs_ConvFix_Libelle = True
                ds_Liste.Tables(0).Columns.Add("Potentiel")
            End If

            If dt_Champs.FieldChecked("Etat opportunité") Then
                l_Ok_Champs_ConvFix_Etat_Opport_Libelle = True
                l_Ok_Champs_ConvFix_Libelle = True
                ds_Liste.Tables(0).Columns.Add("Etat opportunité")
            End If

            If dt_Champs.FieldChecked("Priorité") Then
                l_Ok_Champs_ConvFix_Rang_Libelle = True
                l_Ok_Champs_ConvFix_Libelle = True
                ds_Liste.Tables(0).Columns.Add("Priorité")
            End If

            '... mise à jour des libellés de codes fixes
            If l_Ok_Champs_ConvFix_Libelle Then
                ' Each row reads the matching id column (id_type_relation, id_potentiel,
                ' id_etat_opport, id_rang), so the query must return it whenever its label is
                ' checked.
                For Each dr As DataRow In ds_Liste.Tables(0).Rows
                    ' mise a jour des libellés
                    If l_Ok_Champs_ConvInt_Libelle Then
                        ' CInt on a DBNull id throws InvalidCastException, so these id columns
                        ' must hold values for every row.
                        dr("Relation") = _oAppCache.LibFix_TypeRelation(CInt(dr("id_type_relation")))
                    End If
                    If l_Ok_Champs_ConvFixPotentiel_Libelle Then
                        dr("Potentiel") = _oAppCache.LibFix_potentiel(CInt(dr("id_potentiel")))
                    End If
                    If l_Ok_Champs_ConvFix_Etat_Opport_Libelle Then
                        dr("Etat opportunité") = _oAppCache.LibFix_EtatOpport(CInt(dr("id_etat_opport")))
                    End If
                    If l_Ok_Champs_ConvFix_Rang_Libelle Then
                        dr("Priorité") = _oAppCache.LibFix_Priorite(CInt(dr("id_rang")))
                    End If
                Next
            End If

            'Définition de la clé primaire
            If Not (ds_Liste.Tables(0).Columns.Contains("id_opport")) Then
                'c'est que l'id_opport n'est pas demandé
            Else
                Dim l_ColPK(1) As DataColumn
                ' The primary key is set only when id_opport was returned, which allows key
                ' lookups such as Find on the list table.
                l_ColPK(0) = ds_Liste.Tables(0).Columns("id_opport")
                ds_Liste.Tables(0).PrimaryKey = l_ColPK
            End If

            '============ Ajouter colonne icone
            Call f_Ajouter_colonne_icone_ligne(ds_Liste)
        End If
    End Sub

    ''' <summary>
    ''' Forces the fixed set of columns into every list, adds dependent columns, then copies this
    ''' instance's filter state onto the data object; every list or count call goes through here
    ''' first.
    ''' </summary>
    Private Sub f_CheckFilters(ByVal x As dsListeConfig.dtListeChampDataTable)
        Dim l_oDroitSociete As New claAppSociete(Me._oBag)

        ' These columns are required whatever the user checked, so every list query includes them.
        x.RequireField("Objet opportunité")
        x.RequireField("Prénom nom")
        x.RequireField("Qualif.")
        x.RequireField("Fonction")
        x.RequireField("Tel standard")
        x.RequireField("Code")
        x.RequireField("Montant HT")
        x.RequireField("Code fiche")
        x.RequireField("Ticket global")
        x.RequireField("Ticket PDV")

        If x.FieldChecked("Organisation") Then
            ' Checking Organisation also brings in Région.
            x.RequireField("Région")
        End If

        If x.FieldChecked("Utilisateur opportunité") Then
            x.RequireField("")
        End If

        ' The field table and filters are handed over last, after the required fields have been
        ' added to it.
        _oDataOpport.dt_Champs = x
        _oDataOpport.ListeParam_Filtre = _ListeParam_Filtre_DataBase
        _oDataOpport.ListeParam_InclureAnnules = _ListeParam_InclureAnnules
        _oDataOpport.ListeParam_Id_Opport = _ListeParam_Id_Opport

    End Sub

#End Region

#Region "Fonctions additionnelles"

    Public Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex
        Dim l_Result As String = String.Empty

        If p_Texte_saisi.StartsWith("") AndAlso p_Texte_saisi.Length > 1 Then
            'recherche sur l'ID
            Dim l_Valeur_a_rechercher As Integer = -1

            ' The text after the first character is parsed as the id; non-numeric input becomes
            ' -1, e.g. "x42" gives code=N'42' and "xab" gives code=N'-1', which matches nothing.
            If Integer.TryParse(p_Texte_saisi.Substring(1), l_Valeur_a_rechercher) Then
                'c'est ok
            Else
                l_Valeur_a_rechercher = -1 'si la valeur saisie n'est pas un entier alors on cherche "-1" ... donc rien
            End If

            SqlTools.addAnd(l_Result, String.Format("code=N'{0}'", l_Valeur_a_rechercher))

        Else

            'recherche sur le texte du nom
            SqlTools.addLikeMidFilter(l_Result, p_oSoundex.Ref_Exactly, "")
            SqlTools.addLikeMidFilter(l_Result, p_oSoundex.Ref_Exactly, "")
            SqlTools.addLikeMidFilter(l_Result, p_oSoundex.Ref_Spelling, "")
            SqlTools.addLikeMidFilter(l_Result, p_oSoundex.Ref_Soundex, "")

        End If

        ' Returns the combined filter, or an empty string if no condition was added.
        Return l_Result

    End Function

#End Region

#Region "fonctions privées"

    '------------------------------------------------------------------
    ' Trace les modifications et met à jour l'opportunité
    '------------------------------------------------------------------
    Private Function f_Enregistrer_Modif(ByVal p_ds As dsOpport0, ByVal p_Id_Opport As Integer) As Boolean
        ' Changes are extracted for the audit trail before the dataset is written, so they are
        ' read while the row still holds its pending values; the caller owns the transaction and
        ' any rollback.
        Dim l_Result As Boolean

        If Not Me._oAppModif.Extract_Changes(p_ds, eSchemaTable.crmd_opport, p_Id_Opport, "", "") Then
            Me._ErrorMsg = Me._oAppModif.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        If Not Me._oDataOpport.Update_Detail_opport(p_ds) Then
            Me._ErrorMsg = Me._oDataOpport.ErrorMsg
            l_Result = False
            Return l_Result
        End If

        l_Result = True
        Return l_Result
    End Function

    Private Sub f_Calculer_Age_du_dernier_suivi_en_jours(ByVal r As DataRow)
        If r.Item("Date_suivi") = 0 Then

            ' A DBNull date uses Date.MaxValue, whose day difference to today is negative, so Age
            ' is 0.
            If IsDBNull(r.Item("date_suivi")) Then
                r.Item("Age") = f_Calcul_Age(Date.MaxValue)
            Else
                r.Item("Age") = f_Calcul_Age(CDate(r.Item("date_suivi")))
            End If

        Else
            r.Item("Age") = 0
        End If

    End Sub

    Private Function f_Calcul_Age(ByVal p_Date As Date) As Byte
        Dim l_Result As Byte
        ' DateDiff counts day boundaries from p_Date to today: more than 7 days gives 2, from 1 to
        ' 7 days gives 1, and today or a future date gives 0; e.g. 10 days ago gives 2 and 3 days
        ' ago gives 1.
        Dim l_Nb_jours As Long = DateDiff(DateInterval.Day, p_Date, Today)

        If l_Nb_jours > 7 Then
            l_Result = 2
        ElseIf l_Nb_jours > 0 Then
            l_Result = 1
        Else
            l_Result = 0
        End If

        Return l_Result
    End Function

    Private Function Check_Suppression(ByVal p_Id_Opport As Integer) As Boolean
        Return True
    End Function

    '------------------------------------------------------------------
    ' Contrôle des données obligatoires
    '------------------------------------------------------------------
    Private Function Check_DM(ByVal p_DrOpport As dsOpport0.crmd_opport_infoRow) As Boolean
        Dim l_Result As Boolean

        ' A company link is mandatory: an id_societe of 0 or below fails with a localised message.
        If p_DrOpport.id_societe > 0 Then
            l_Result = True
        Else
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
            l_Result = False
        End If

        Return l_Result
    End Function

    '------------------------------------------------------------------
    ' Contrôle d'unicité de l'objet
    '------------------------------------------------------------------
    Private Function Check_UC(ByVal p_DrOpport As dsOpport0.crmd_opport_infoRow) As Boolean
        Dim l_Result As Boolean
        Dim l_Id_trouve As Integer = 1
        Dim l_Compteur As Integer = 0

        ' Only a blank objet is handled: a numbered name is built and the counter is raised until
        ' GetId_ByObjet reports no existing id, e.g. if names 1 and 2 are taken the loop stops at
        ' 3; a non-blank objet is kept and not checked.
        If p_DrOpport.objet.Trim().Length = 0 Then
            Do While l_Id_trouve > 0
                l_Compteur += 1
                p_DrOpport.objet = Loc.GetText(Asy.IdRes, "", "") & "" & l_Compteur.ToString()
                ' A failed lookup stops the loop and returns False with the data layer's message,
                ' leaving the last generated name in objet.
                If Not Me._oDataOpport.GetId_ByObjet(p_DrOpport.objet) Then
                    Me._ErrorMsg = Me._oDataOpport.ErrorMsg
                    l_Result = False
                    Return l_Result
                End If
                l_Id_trouve = Me._oDataOpport.Result_Id
            Loop
        End If

        l_Result = True
        Return l_Result
    End Function

    Private Function Check_Annulation(ByVal p_Id_Opport As Integer) As Boolean
        Return True
    End Function

#End Region

End Class
