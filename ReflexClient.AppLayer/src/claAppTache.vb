' Handles the application-side work on CRM tasks stored in the crmd_tache table. It fills agenda
' and unscheduled-task datasets, loads a task's detail with the names of its linked company and
' opportunity, and validates and saves new tasks and edits to planning, title, status,
' description, cancellation and reactivation. Most edit methods follow the same path:
' Charger_Detail_Tache loads a fresh dsTache0, the row is changed and stamped for traceability,
' and the Controler_* checks run. Then, inside an oDataBase transaction, Enregistrer_Detail_Tache
' records the changes through _appModif and writes them through _dalTache before the commit. A
' failure is reported by returning False with the text left in _ErrorMsg, and list settings kept
' in fields are copied onto _dalTache just before each list query.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Partial Public Class claAppTache
    Inherits claAppRoot
    Implements IAppListeParam

    ''' <summary>
    ''' Used here only to reach the user cache, so a rights error can name the owner of a task's
    ''' agenda.
    ''' </summary>
    Private _oBaseCliente As ClaAppLayer
    Private _dalTache As claDataTache
    Private _dalAgenda As claDataAgenda
    Private _dalGenerique As claDataGenerique
    Private _dalSociete As claDataSociete
    Private _dalOpport As claDataOpport
    ''' <summary>
    ''' Records changes: Trace_Add for a newly created task, and Extract_Changes before each update
    ''' write.
    ''' </summary>
    Private _appModif As claAppModif
    Private _appPJ As claAppPJ
    ''' <summary>
    ''' List settings set through IAppListeParam; Preparer_Champs_Liste copies these onto _dalTache
    ''' before every list or count query.
    ''' </summary>
    Private _InclureAnnules As Boolean = False
    Private _Filtre_DataBase As String = ""
    Private _Filtre_DataSet As String = ""
    ''' <summary>
    ''' Starts at -1 and is passed as ListeParam_Id_ToRefresh on every list fill in this class.
    ''' </summary>
    Private _Id_Unique As Integer = -1
    Private _bListeChargee As Boolean = False
    Private _bDetailCharge As Boolean = False
    ''' <summary>
    ''' Filled once by the constructor with the company, contact and opportunity tables; callers get
    ''' this same list instance, not a copy.
    ''' </summary>
    Private _Tables_Liees As New List(Of eSchemaTable)
    Private _ListeParam_Select As String = ""

    ''' <summary>
    ''' Builds every data-layer helper from the same environment id, user info and oDataBase object
    ''' taken from the base class, so they all share one database object.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_oBaseCliente As ClaAppLayer)
        MyBase.New(p_Bag)

        _oBaseCliente = p_oBaseCliente
        _dalTache = New claDataTache(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        _dalAgenda = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, eSchemaTable.crmd_tache)
        _dalGenerique = New claDataGenerique(_Id_env, oDataBase)
        _dalSociete = New claDataSociete(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        _dalOpport = New claDataOpport(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        _appModif = New claAppModif()
        _appPJ = New claAppPJ(_oBag, eSchemaTable.crmd_tache)

        ' The task data layer gets its "recent" and "new" date thresholds from the user's global
        ' settings once, at construction.
        _dalTache.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        _dalTache.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau

        _Tables_Liees.Add(eSchemaTable.crmd_societe)
        _Tables_Liees.Add(eSchemaTable.crmd_contact)
        _Tables_Liees.Add(eSchemaTable.crmd_opport)

    End Sub

#Region " iAppListeParam implémentation "

    Public Property InclureAnnules As Boolean Implements IAppListeParam.InclureAnnules
        Get
            Return _InclureAnnules
        End Get
        Set(value As Boolean)
            _InclureAnnules = value
        End Set
    End Property

    Public Property Filtre_DataBase As String Implements IAppListeParam.Filtre_DataBase
        Get
            Return _Filtre_DataBase
        End Get
        Set(value As String)
            _Filtre_DataBase = value
        End Set
    End Property

    Public Property Filtre_DataSet As String Implements IAppListeParam.Filtre_DataSet
        Get
            Return _Filtre_DataSet
        End Get
        Set(value As String)
            _Filtre_DataSet = value
        End Set
    End Property

    Public Property ListeParam_Select As String Implements IAppListeParam.ListeParam_Select
        Get
            Return _ListeParam_Select
        End Get
        Set(value As String)
            _ListeParam_Select = value
        End Set
    End Property

    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            ' _dalTache is always assigned in the constructor; the check only guards against
            ' reading it when it is Nothing.
            If _dalTache IsNot Nothing Then
                Return _dalTache.LastRequest
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Get
            Return _Id_Unique
        End Get
        Set(value As Integer)
            _Id_Unique = value
        End Set
    End Property

    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _Tables_Liees
        End Get
    End Property

    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            ' Task list columns carry no prefix.
            Return ""
        End Get
    End Property

#End Region

    Public Sub Fill_Liste_Page_agenda(ByVal ds As dsAgendaEvt1, ByVal p_id_user_agenda As Short, ByVal p_date_debut As Date, ByVal p_date_fin As Date)

        ' Id_Unique is pushed on every call, so the data layer always sees the value current at
        ' fill time.
        _dalTache.ListeParam_Id_ToRefresh = _Id_Unique
        _dalTache.Fill_Liste_Page_agenda(ds, p_id_user_agenda, p_date_debut, p_date_fin)

    End Sub

    Public Sub Fill_Liste_Module_Non_planifie(ByVal ds As dsAgendaEvt3, ByVal p_id_user_agenda As Short)

        ' The three group rows are created only while dtGroupe is empty, so refilling the same
        ' dataset reuses its groups instead of adding duplicates.
        If ds.dtGroupe.Rows.Count = 0 Then
            Initialiser_Groupes(ds)
        End If
        _dalTache.ListeParam_Id_ToRefresh = _Id_Unique
        _dalTache.Fill_Liste_Module_Non_planifie(ds, p_id_user_agenda)

    End Sub

    ''' <summary>Un groupe par état de tâche lu par la liste des tâches non planifiées (0, 1 et 2).</summary>
    Private Sub Initialiser_Groupes(ByVal ds As dsAgendaEvt3)
        For i As Integer = 0 To 2
            ds.dtGroupe.AdddtGroupeRow(ds.dtGroupe.NewdtGroupeRow())
        Next
    End Sub

    ''' <summary>
    ''' Starts a blank detail: clears the dataset, then adds one task row with id -1 for the current
    ''' environment and one empty complement row for the display labels.
    ''' </summary>
    Public Sub New_Detail_Tache(ByVal ds As dsTache0)

        ds.Clear()

        ds.crmd_tache.AddNewRow(-1, CByte(_Id_env))
        ds.complement.AddNewRow()

    End Sub

    ''' <summary>
    ''' Returns True with an empty dataset when no task row comes back. Any failure, whether loading
    ''' the task or looking up a label, clears the whole dataset, so the caller never sees partial
    ''' data.
    ''' </summary>
    Public Function Fill_Detail_Tache(ByVal ds As dsTache0, ByVal p_id_tache As Integer) As Boolean

        Dim rowTache As dsTache0.crmd_tacheRow
        Dim rowComplement As dsTache0.complementRow

        ds.Clear()

        If Not _dalTache.Fill_Detail_Tache(ds, p_id_tache) Then
            _ErrorMsg = _dalTache.ErrorMsg
            ds.Clear()
            Return False
        End If

        If ds.crmd_tache.Rows.Count > 0 Then

            rowTache = DirectCast(ds.crmd_tache.Rows(0), dsTache0.crmd_tacheRow)
            ' The complement row holds display-only labels; only ids above zero are looked up, so
            ' a task with no company or opportunity keeps empty labels.
            rowComplement = ds.complement.AddNewRow()

            If rowTache.id_societe > 0 Then
                If Not _dalSociete.Get_Lib_Societe(rowTache.id_societe) Then
                    _ErrorMsg = _dalSociete.ErrorMsg
                    ds.Clear()
                    Return False
                End If
                rowComplement.lib_societe = _dalSociete.Result_Libelle
            End If

            If rowTache.id_opport > 0 Then
                If Not _dalOpport.Get_Objet_Opport(rowTache.id_opport) Then
                    _ErrorMsg = _dalOpport.ErrorMsg
                    ds.Clear()
                    Return False
                End If
                rowComplement.objet_opport = _dalOpport.Result_Libelle
            End If

        End If

        ' Marks the loaded task and the added complement row as unchanged, so that only edits made
        ' after loading show up as changes in the row states.
        ds.AcceptChanges()

        Return True

    End Function

    ''' <summary>
    ''' Checks for a duplicate by title and start date. A failed lookup and an existing id above
    ''' zero both return False, each with its own message in _ErrorMsg.
    ''' </summary>
    Public Function Can_Add_Tache(ByVal p_titre As String, ByVal p_date_debut As Date) As Boolean

        f_Raz_indicateurs()

        If Not _dalTache.GetId_ByTitre_Date(p_titre, p_date_debut) Then
            _ErrorMsg = _dalTache.ErrorMsg
            Return False
        End If

        If _dalTache.Result_Id > 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Expects the task as the first row of ds.crmd_tache. Rows(0) throws if the table is empty.
    ''' </summary>
    Public Function Add_Detail_Tache(ByVal ds As dsTache0) As Boolean

        Dim row As dsTache0.crmd_tacheRow = DirectCast(ds.crmd_tache.Rows(0), dsTache0.crmd_tacheRow)

        f_Raz_indicateurs()

        ' A task with no agenda owner is rejected before traceability, validation or any
        ' transaction.
        If row.id_user_agenda = 0 Then
            _ErrorMsg = ""
            Return False
        End If

        f_Set_tracabilite_datarow_ADD(row)

        ' Validation runs before the transaction is opened and may normalise the planning dates.
        ' Bad input therefore never starts a transaction.
        If Not Controler_Planification(row) Then
            Return False
        End If

        If Not Controler_Titre(row) Then
            Return False
        End If

        oDataBase.BeginTransaction()

        ' The new id has to be on the row before Trace_Add and the write, which both use it; an id
        ' of 0 means the database could not provide one.
        row.id_tache = CInt(oDataBase.GetNextId(eSchemaTable.crmd_tache))
        If row.id_tache = 0 Then
            _ErrorMsg = "" & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _appModif.Trace_Add(eSchemaTable.crmd_tache, row.id_tache) Then
            _ErrorMsg = _appModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _dalTache.Update_Detail_tache(ds) Then
            _ErrorMsg = _dalTache.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same order as Add_Detail_Tache, except that the id already exists and changes go through
    ''' Enregistrer_Detail_Tache. The caller supplies ds.
    ''' </summary>
    Public Function Update_Detail_Tache(ByVal ds As dsTache0) As Boolean

        Dim row As dsTache0.crmd_tacheRow = DirectCast(ds.crmd_tache.Rows(0), dsTache0.crmd_tacheRow)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_UPDATE(row)

        If Not Controler_Planification(row) Then
            Return False
        End If

        If Not Controler_Titre(row) Then
            Return False
        End If

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, row.id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        ' If the sync uid was flagged as not found and the row has no agenda uid, the sync columns
        ' are reset inside the same transaction; the result of that call is not checked.
        If row.sync_uid_non_trouve And String.IsNullOrWhiteSpace(row.agenda_uid) Then
            _dalAgenda.Colonnes_Sync_Initialiser(row.id_tache)
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)

        _dalGenerique.Update_Date_consultation(eSchemaTable.crmd_tache, p_Id_cle)

    End Sub

    Public Function Planifier_Tache(ByVal p_id_tache As Integer, ByVal p_date_debut As Date, ByVal p_date_fin As Date, ByVal p_journee_entiere As Boolean) As Boolean

        Return Modifier_Planification(p_id_tache, True, p_date_debut, p_date_fin, p_journee_entiere)

    End Function

    ''' <summary>
    ''' Unscheduling goes through the same path as scheduling, with planifie False.
    ''' Controler_Planification then resets both dates to ctDATE_MIN whatever is passed.
    ''' </summary>
    Public Function Deplanifier_Tache(ByVal p_id_tache As Integer) As Boolean

        Return Modifier_Planification(p_id_tache, False, Constantes.ctDATE_MIN, Constantes.ctDATE_MIN, False)

    End Function

    ''' <summary>
    ''' Loads the task by id into a private dataset, sets the four planning fields, and then runs
    ''' the planning rules only; the title is not checked on this path.
    ''' </summary>
    Private Function Modifier_Planification(ByVal p_id_tache As Integer, ByVal p_planifie As Boolean, ByVal p_date_debut As Date, ByVal p_date_fin As Date, ByVal p_journee_entiere As Boolean) As Boolean

        Dim ds As New dsTache0
        Dim dtTache As dsTache0.crmd_tacheDataTable = ds.crmd_tache

        dtTache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        ' A load that succeeds but returns no row for this id still fails, with an empty message.
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        row.planifie = p_planifie
        row.date_planif = p_date_debut
        row.date_fin_planif = p_date_fin
        row.journee_entiere = p_journee_entiere
        f_Set_tracabilite_datarow_UPDATE(row)

        If Not Controler_Planification(row) Then
            Return False
        End If

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same load, modify and save pattern; only the title rule is checked, because the planning
    ''' fields are not touched.
    ''' </summary>
    Public Function Update_Titre_Tache(ByVal p_id_tache As Integer, ByVal p_titre As String) As Boolean

        Dim ds As New dsTache0
        Dim dtTache As dsTache0.crmd_tacheDataTable = ds.crmd_tache

        dtTache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        row.titre = p_titre
        f_Set_tracabilite_datarow_UPDATE(row)

        If Not Controler_Titre(row) Then
            Return False
        End If

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Status changes skip both Controler_Planification and Controler_Titre; the enum is stored as
    ''' a byte.
    ''' </summary>
    Public Function Update_Statut_Tache(ByVal p_id_tache As Integer, ByVal p_nouveau_statut As eStatutTache) As Boolean

        Dim ds As New dsTache0
        Dim dtTache As dsTache0.crmd_tacheDataTable = ds.crmd_tache

        dtTache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        row.id_statut_tache = CByte(p_nouveau_statut)
        f_Set_tracabilite_datarow_UPDATE(row)

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the title rule even though only the description changes, so a task whose stored title
    ''' is blank cannot have its description saved.
    ''' </summary>
    Public Function Update_Description_Tache(ByVal p_id_tache As Integer, ByVal p_description As String) As Boolean

        Dim ds As New dsTache0
        Dim dtTache As dsTache0.crmd_tacheDataTable = ds.crmd_tache

        dtTache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        row.description = p_description
        f_Set_tracabilite_datarow_UPDATE(row)

        If Not Controler_Titre(row) Then
            Return False
        End If

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Read-only check that mirrors the tests in Remove_Tache: a cancelled task, or a user without
    ''' modification rights, gets False and a message.
    ''' </summary>
    Public Function Can_Remove_Tache(ByVal p_id_tache As Integer) As Boolean

        f_Raz_indicateurs()

        Dim ds As New dsTache0

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        If row.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        If Not Controler_Droits_Modification(row) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Cancellation is a soft delete: the row stays and annule is set. When the call comes from
    ''' agenda synchronisation, the rights check is skipped and agenda_annule is also set.
    ''' </summary>
    Public Function Remove_Tache(ByVal p_id_tache As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean

        Dim ds As dsTache0

        f_Raz_indicateurs()

        ds = New dsTache0
        ds.crmd_tache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        If row.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        If Not p_par_synchro_agenda Then
            If Not Controler_Droits_Modification(row) Then
                Return False
            End If
        End If

        row.annule = True
        If p_par_synchro_agenda Then
            row.agenda_annule = True
        End If
        f_Set_tracabilite_datarow_UPDATE(row)

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Undoes Remove_Tache and accepts only a task that is currently cancelled. Both cancellation
    ''' flags are cleared whether or not synchronisation set them.
    ''' </summary>
    Public Function Reactivate_Tache(ByVal p_id_tache As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean

        Dim ds As dsTache0

        f_Raz_indicateurs()

        ds = New dsTache0
        ds.crmd_tache.IdentifyColumns()

        If Not Charger_Detail_Tache(ds, p_id_tache) Then
            Return False
        End If

        Dim row As dsTache0.crmd_tacheRow = ds.crmd_tache.FindByid_tache(p_id_tache)
        If row Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        If Not row.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        row.annule = False
        row.agenda_annule = False
        f_Set_tracabilite_datarow_UPDATE(row)

        oDataBase.BeginTransaction()

        If Not Enregistrer_Detail_Tache(ds, p_id_tache) Then
            oDataBase.Rollback()
            Return False
        End If

        ' Both sync calls run inside the open transaction, and neither result is checked. The
        ' agenda uid is reset only for a user-initiated reactivation of a task whose sync_annule
        ' flag is set.
        _dalAgenda.Colonnes_Sync_Basculer_Annule(p_id_tache, False)

        If Not p_par_synchro_agenda Then
            If row.sync_annule Then
                _dalAgenda.RAZ_Agenda_Uid(p_id_tache)
            End If
        End If

        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Plain load used by the edit methods. Unlike Fill_Detail_Tache, it adds no complement row and
    ''' calls no AcceptChanges, so the loaded rows keep whatever state Fill_Detail_Tache gives them.
    ''' </summary>
    Private Function Charger_Detail_Tache(ByVal ds As dsTache0, ByVal p_id_tache As Integer) As Boolean

        ds.Clear()

        If Not _dalTache.Fill_Detail_Tache(ds, p_id_tache) Then
            _ErrorMsg = _dalTache.ErrorMsg
            ds.Clear()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Expects the caller to have opened the transaction and to roll it back on False.
    ''' Extract_Changes runs before Update_Detail_tache, while the row still holds its pending
    ''' edits.
    ''' </summary>
    Private Function Enregistrer_Detail_Tache(ByVal ds As dsTache0, ByVal p_id_tache As Integer) As Boolean

        If DirectCast(ds.crmd_tache.Rows(0), dsTache0.crmd_tacheRow).id_user_agenda = 0 Then
            _ErrorMsg = ""
            Return False
        End If

        If Not _appModif.Extract_Changes(ds, eSchemaTable.crmd_tache, p_id_tache, ds.crmd_tache.TableName, "") Then
            _ErrorMsg = _appModif.ErrorMsg
            Return False
        End If

        If Not _dalTache.Update_Detail_tache(ds) Then
            _ErrorMsg = _dalTache.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Applies the planning rules and may rewrite the row. A planned task needs a start year of
    ''' 2000 or later, an end year no later than nine years after the current year (in year Y, an
    ''' end in Y+9 passes and Y+10 fails), and an end not before its start.
    ''' </summary>
    Private Function Controler_Planification(ByVal row As dsTache0.crmd_tacheRow) As Boolean

        If row.planifie Then

            If row.date_planif > Constantes.ctDATE_MIN Then

                If row.date_planif.Year < 2000 Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
                    Return False
                End If

                If row.date_fin_planif.Year > Today.Year + 9 Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
                    Return False
                End If

                If row.date_fin_planif < row.date_planif Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
                    Return False
                End If

                ' Whole-day tasks are cut to midnight. A start at 14:00 and an end at 16:00 on the
                ' same day D both become D 00:00, which are equal, so the end moves to D+1 00:00.
                If row.journee_entiere Then
                    row.date_planif = row.date_planif.Date
                    row.date_fin_planif = row.date_fin_planif.Date
                    If row.date_fin_planif = row.date_planif Then
                        row.date_fin_planif = row.date_fin_planif.AddDays(1)
                    End If
                End If

            Else
                ' A task marked as planned but with a start no later than ctDATE_MIN is turned
                ' back into an unplanned task.
                row.date_planif = Constantes.ctDATE_MIN
                row.date_fin_planif = Constantes.ctDATE_MIN
                row.journee_entiere = False
                row.planifie = False
            End If

        Else
            row.date_planif = Constantes.ctDATE_MIN
            row.date_fin_planif = Constantes.ctDATE_MIN
            row.journee_entiere = False
        End If

        ' The due date always loses its time part, whether or not the task is planned.
        row.date_echeance = row.date_echeance.Date

        Return True

    End Function

    ''' <summary>
    ''' Only a title made entirely of whitespace is rejected; the stored title itself is not
    ''' trimmed.
    ''' </summary>
    Private Function Controler_Titre(ByVal row As dsTache0.crmd_tacheRow) As Boolean

        If row.titre.Trim().Length = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Super users pass without checks. Other users need CRM modification rights and must own the
    ''' task's agenda, and the refusal message includes the owner's name from the cache.
    ''' </summary>
    Private Function Controler_Droits_Modification(ByVal row As dsTache0.crmd_tacheRow) As Boolean

        If Not _oBag.UserInfo.SuperUser Then

            If Not _oBag.UserInfo.Modification_CRM_Autorisee Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {})
                Return False
            End If

            If row.id_user_agenda <> _oBag.UserInfo.Id_User Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {_oBaseCliente.Cache.Get_Nom_User(row.id_user_agenda)})
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Fill_Liste and Get_RowCount both call this first, so a count and the list it describes use
    ''' the same required fields and the same filter settings.
    ''' </summary>
    Private Sub Preparer_Champs_Liste(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable)

        Dim x_appSociete As New claAppSociete(_oBag)

        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")

        ' Some fields are added as required only when the checked fields tested here are selected.
        If dt_Champs.FieldChecked("") Or dt_Champs.FieldChecked("") Then
            dt_Champs.RequireField("")
        End If

        If dt_Champs.FieldChecked("") Then
            dt_Champs.RequireField("")
        End If

        If dt_Champs.FieldChecked("") Then
            dt_Champs.RequireField("")
        End If

        With _dalTache
            .dt_Champs = dt_Champs
            .ListeParam_Filtre = _Filtre_DataBase
            .ListeParam_InclureAnnules = _InclureAnnules
            .ListeParam_Id_ToRefresh = _Id_Unique
        End With

    End Sub

    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        Preparer_Champs_Liste(dt_Champs)

        _dalTache.Fill_Liste_Parametrable_Taches(ds_Liste, p_Demande_Requete)

        ' Count and other non-normal requests return before the per-row icon column is added.
        If p_Demande_Requete <> eDemandeRequeteSQL.Normal Then Exit Sub

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount

        Preparer_Champs_Liste(dt_Champs)

        ' A count needs no dataset, so Nothing is passed and the result is read from Result_Count.
        _dalTache.Fill_Liste_Parametrable_Taches(Nothing, eDemandeRequeteSQL.Count)

        Return _dalTache.Result_Count

    End Function

    ''' <summary>
    ''' Builds a filter for the text a user typed. If the text starts with the marker tested here
    ''' and has more than one character, everything after its first character is parsed as an id. An
    ''' id that does not parse becomes -1, and only the id filter is returned.
    ''' </summary>
    Public Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex

        Dim x_id As Integer
        Dim x_filtre As String = String.Empty

        If p_Texte_saisi.StartsWith("") AndAlso p_Texte_saisi.Length > 1 Then
            x_id = -1
            If Not Integer.TryParse(p_Texte_saisi.Substring(1), x_id) Then
                x_id = -1
            End If
            SqlTools.addAnd(x_filtre, String.Format("", x_id))
            Return x_filtre
        End If

        ' Otherwise two LIKE conditions are added to the filter through SqlTools, using the
        ' soundex object's Ref_Exactly setting.
        SqlTools.addLikeMidFilter(x_filtre, p_oSoundex.Ref_Exactly, New String() {""})
        SqlTools.addLikeMidFilter(x_filtre, p_oSoundex.Ref_Exactly, New String() {""})

        Return x_filtre

    End Function

    ''' <summary>
    ''' Counts working days between today and the given date. The count is 0 for today, negative for
    ''' a future date (days still remaining) and positive for a past date (days late), and it stays
    ''' -999 when no date is given.
    ''' </summary>
    Public Shared Sub GetCompteAReboursRetardTache(ByVal p_baseCliente As ClaAppLayer, ByVal p_local As ClaLocalisation, ByVal p_dateComparaison As Date?, ByRef p_nbJourDiff As Integer, ByRef p_libRetard As String)

        Dim x_dateParcours As Date
        Dim x_flagsJoursTravail As Byte
        Dim x_flagJour As Integer
        Dim x_limiter As Boolean
        Dim x_date As Date
        Dim x_dateJour As Date
        Dim x_dateComparaison As Date

        p_libRetard = ""

        x_dateParcours = Date.MinValue
        x_flagsJoursTravail = 0
        x_limiter = False
        p_nbJourDiff = -999
        x_date = Date.Today
        x_dateJour = x_date.Date

        If p_dateComparaison.HasValue Then

            x_flagsJoursTravail = p_baseCliente.UserBaseSettings.Pref_Agenda_Flags_Jours_Semaine_Travail

            x_date = Convert.ToDateTime(p_dateComparaison)
            x_dateComparaison = x_date.Date

            If x_dateComparaison = x_dateJour Then
                p_nbJourDiff = 0
            End If

            ' For a future date, the days from tomorrow through the target are counted. With
            ' Monday to Friday marked as work days (flags 62) on a Friday, a target of the next
            ' Monday counts Saturday (64, not set), Sunday (1, not set) and Monday (2, set),
            ' giving 1 and then -1.
            If x_dateComparaison > x_dateJour Then
                p_nbJourDiff = 0
                x_dateParcours = x_dateJour.AddDays(1)
                Do While x_dateParcours <= x_dateComparaison
                    x_flagJour = Get_Flag_Jour_Semaine(x_dateParcours.DayOfWeek)
                    If (x_flagsJoursTravail And x_flagJour) = x_flagJour Then
                        p_nbJourDiff += 1
                    End If
                    x_dateParcours = x_dateParcours.AddDays(1)
                    If x_limiter AndAlso p_nbJourDiff > 5 Then
                        Exit Do
                    End If
                Loop
                p_nbJourDiff = p_nbJourDiff * -1
            End If

            ' For a past date, the days from the day after the target through today are counted.
            ' Because x_limiter is False, this loop stops once the count passes 100, while the
            ' future-date loop always runs to the target.
            If x_dateComparaison < x_dateJour Then
                p_nbJourDiff = 0
                x_dateParcours = x_dateComparaison.AddDays(1)
                Do While x_dateParcours <= x_dateJour
                    x_flagJour = Get_Flag_Jour_Semaine(x_dateParcours.DayOfWeek)
                    If (x_flagsJoursTravail And x_flagJour) = x_flagJour Then
                        p_nbJourDiff += 1
                    End If
                    x_dateParcours = x_dateParcours.AddDays(1)
                    If Not x_limiter AndAlso p_nbJourDiff > 100 Then
                        Exit Do
                    End If
                Loop
            End If

            ' A label is produced only for counts from -5 to 100. Counts of zero or below use one
            ' text and positive counts another, and both receive the absolute day count.
            If p_nbJourDiff >= -5 AndAlso p_nbJourDiff <= 100 Then
                If p_nbJourDiff <= 0 Then
                    p_libRetard = p_local.GetText(Asy.IdRes, "", "", New String() {Math.Abs(p_nbJourDiff).ToString()})
                Else
                    p_libRetard = p_local.GetText(Asy.IdRes, "", "", New String() {Math.Abs(p_nbJourDiff).ToString()})
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The countdown is hidden only for finished or cancelled tasks.
    ''' </summary>
    Public Shared Function AffiCompteReboursStatutTache(ByVal p_statut As eStatutTache) As Boolean

        Dim x_affiche As Boolean = True

        If p_statut = eStatutTache.Terminee Or p_statut = eStatutTache.Annulee Then
            x_affiche = False
        End If

        Return x_affiche

    End Function

    ''' <summary>
    ''' Turns a DayOfWeek into its bit in the work-day mask as 2 to the power of the day number:
    ''' Sunday 1, Monday 2, and so on up to Saturday 64.
    ''' </summary>
    Private Shared Function Get_Flag_Jour_Semaine(ByVal p_jour As Object) As Integer

        Dim x_puissance As Double = Convert.ToDouble(p_jour)

        Return Convert.ToInt32(Math.Pow(2, x_puissance))

    End Function

End Class
