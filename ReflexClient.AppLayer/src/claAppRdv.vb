' Application-layer logic for appointments: one crmd_rdv row plus its crmd_rdv_particip rows in a
' dsRdv0 dataset, validated, traced and saved through the data-access objects built in the
' constructor, plus the list and agenda screens that read them. Each write follows the same order:
' load or receive the dataset, stamp the audit columns, run the f_Check_ validations, open a
' transaction on oDataBase, record changes through fo_AppModif, save through fo_DataAccess_Rdv,
' then commit, rolling back on a failed step. Errors are reported by returning False with
' _ErrorMsg set, so callers must test the result and read the message. The list parameters held in
' the fields are copied into fo_DataAccess_Rdv by f_Init_Parametres_Liste just before each list or
' count query.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel


Partial Public Class claAppRdv
    Inherits claAppRoot
    Implements IAppListeParam

    ''' <summary>
    ''' Used here only to look up a user's display name for the error text in
    ''' f_Check_Supprimable_Si_Agenda.
    ''' </summary>
    Private fo_oBaseCliente As ClaAppLayer
    ''' <summary>
    ''' Main appointment data access: loads and saves rows, runs the list queries and keeps its own
    ''' copies of the list parameters, which is why they are pushed into it before each query.
    ''' </summary>
    Private fo_DataAccess_Rdv As ReflexClient.DataLayer.claDataRdv
    ''' <summary>
    ''' Bound to the crmd_rdv table and used only for the external-agenda synchronisation columns
    ''' (reset, cancel toggle, uid clearing).
    ''' </summary>
    Private fo_DataAccess_Agenda As ReflexClient.DataLayer.claDataAgenda
    Private fo_DataAccess_Generique As ReflexClient.DataLayer.claDataGenerique
    Private fo_DataAccess_Societe As ReflexClient.DataLayer.claDataSociete
    Private fo_DataAccess_Opport As ReflexClient.DataLayer.claDataOpport
    ''' <summary>
    ''' Records creations (Trace_Add) and field changes (Extract_Changes); every call here is made
    ''' inside the same open transaction as the save it describes.
    ''' </summary>
    Private fo_AppModif As claAppModif
    Private fo_AppPJ As claAppPJ
    Private fb_ListeParam_InclureAnnules As Boolean = False
    Private fs_ListeParam_Filtre As String = ""
    Private fs_Filtre_DataSet As String = ""
    ''' <summary>
    ''' Defaults to -1, is exposed as Id_Unique, and is copied to the data layer's
    ''' ListeParam_Id_ToRefresh before list and agenda fills.
    ''' </summary>
    Private fi_ListeParam_Id_ToRefresh As Integer = -1
    Private fs_ListeParam_Filtre_Liste_Email As String = ""
    Private fb_Essai_Synchro_Agenda As Boolean = False
    Private fb_Reset_Flag_Push As Boolean = False
    ''' <summary>
    ''' Filled once in the constructor with three tables, and returned by Tables_Liees as this same
    ''' list instance, so a caller that edits the returned list edits this field.
    ''' </summary>
    Private fo_Tables_Liees As New List(Of eSchemaTable)
    Private fs_ListeParam_Select As String = ""

    ''' <summary>
    ''' All data-access objects receive the same oDataBase from the base class, the object on which
    ''' this class opens, commits and rolls back its transactions.
    ''' </summary>
    Public Sub New(p_Bag As Common.claBag, p_oBaseCliente As ClaAppLayer)
        MyBase.New(p_Bag)

        fo_oBaseCliente = p_oBaseCliente
        fo_DataAccess_Rdv = New ReflexClient.DataLayer.claDataRdv(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        fo_DataAccess_Agenda = New ReflexClient.DataLayer.claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, eSchemaTable.crmd_rdv)
        fo_DataAccess_Generique = New ReflexClient.DataLayer.claDataGenerique(_Id_env, oDataBase)
        fo_DataAccess_Societe = New ReflexClient.DataLayer.claDataSociete(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        fo_DataAccess_Opport = New ReflexClient.DataLayer.claDataOpport(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        fo_AppModif = New claAppModif()
        fo_AppPJ = New claAppPJ(_oBag, eSchemaTable.crmd_rdv)

        ' The recent/new date thresholds are read from the user settings once, at construction.
        fo_DataAccess_Rdv.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        fo_DataAccess_Rdv.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau

        fo_Tables_Liees.Add(eSchemaTable.crmd_societe)
        fo_Tables_Liees.Add(eSchemaTable.crmd_contact)
        fo_Tables_Liees.Add(eSchemaTable.crmd_opport)
    End Sub

    Public Property InclureAnnules As Boolean Implements IAppListeParam.InclureAnnules
        Set(value As Boolean)
            fb_ListeParam_InclureAnnules = value
        End Set
        Get
            Return fb_ListeParam_InclureAnnules
        End Get
    End Property

    Public Property Filtre_DataBase As String Implements IAppListeParam.Filtre_DataBase
        Set(value As String)
            fs_ListeParam_Filtre = value
        End Set
        Get
            Return fs_ListeParam_Filtre
        End Get
    End Property

    Public Property Filtre_DataSet As String Implements IAppListeParam.Filtre_DataSet
        Set(value As String)
            fs_Filtre_DataSet = value
        End Set
        Get
            Return fs_Filtre_DataSet
        End Get
    End Property

    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return ""
        End Get
    End Property

    Public Property ListeParam_Filtre_Liste_Email As String
        Set(value As String)
            fs_ListeParam_Filtre_Liste_Email = value
        End Set
        Get
            Return fs_ListeParam_Filtre_Liste_Email
        End Get
    End Property

    Public Property ListeParam_Select As String Implements IAppListeParam.ListeParam_Select
        Set(value As String)
            fs_ListeParam_Select = value
        End Set
        Get
            Return fs_ListeParam_Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the SQL text last built by the data layer, or an empty string while that object is
    ''' absent.
    ''' </summary>
    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            If Me.fo_DataAccess_Rdv Is Nothing Then
                Return ""
            Else
                Return Me.fo_DataAccess_Rdv.LastRequest
            End If
        End Get
    End Property

    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Set(value As Integer)
            fi_ListeParam_Id_ToRefresh = value
        End Set
        Get
            Return fi_ListeParam_Id_ToRefresh
        End Get
    End Property

    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return fo_Tables_Liees
        End Get
    End Property

    ''' <summary>
    ''' The id to refresh is copied first because the data-access object reads its own copy of it,
    ''' not this class's field.
    ''' </summary>
    Public Sub Fill_Liste_Page_agenda(ds As Common.dsAgendaEvt1, p_id_user_agenda As Int16, p_date_debut As Date, p_date_fin As Date)
        fo_DataAccess_Rdv.ListeParam_Id_ToRefresh = fi_ListeParam_Id_ToRefresh
        fo_DataAccess_Rdv.Fill_Liste_Page_agenda(ds, p_id_user_agenda, p_date_debut, p_date_fin)
    End Sub

    ''' <summary>
    ''' Starts a blank appointment: the -1 id is a placeholder that Add_Detail_Rendezvous overwrites
    ''' with GetNextId, and the single complement row is added so the screen always has one to bind
    ''' to.
    ''' </summary>
    Public Sub New_Detail_Rendezvous(ds As dsRdv0)

        ds.Clear()

        ds.crmd_rdv.AddNewRow(-1, CByte(Me._Id_env))
        ds.complement.AddNewRow()
    End Sub

    ''' <summary>
    ''' Loads the appointment and its participants, then fills one complement row with the company
    ''' label and opportunity subject looked up from the row's ids; a failed load or lookup clears
    ''' the whole dataset and returns False with the data layer's message.
    ''' </summary>
    Public Function Fill_Detail_Rendezvous(ds As dsRdv0, p_id_rdv As Integer) As Boolean
        Dim lb_Rdv_Found As Boolean
        Dim lo_Row_Rdv_Principale As dsRdv0.crmd_rdvRow
        Dim lo_Row_Complement As dsRdv0.complementRow
        Dim lb_Result_Success As Boolean

        With ds

            .Clear()

            lb_Rdv_Found = fo_DataAccess_Rdv.Fill_Detail_Rdv_et_Liste_participants(ds, p_id_rdv)

            If Not lb_Rdv_Found Then
                Me._ErrorMsg = fo_DataAccess_Rdv.ErrorMsg
                ds.Clear()
                lb_Result_Success = False
                GoTo Exit_Function
            End If

            ' A successful load with no rdv row adds no complement row and still succeeds.
            If ds.crmd_rdv.Rows.Count > 0 Then

                lo_Row_Rdv_Principale = CType(ds.crmd_rdv.Rows(0), dsRdv0.crmd_rdvRow)

                lo_Row_Complement = ds.complement.AddNewRow()

                ' Ids of zero or below mean no linked company, so the lookup is skipped and
                ' lib_societe stays unset; the opportunity test below works the same way.
                If lo_Row_Rdv_Principale.id_societe > 0 Then

                    If Not Me.fo_DataAccess_Societe.Get_Lib_Societe(lo_Row_Rdv_Principale.id_societe) Then
                        Me._ErrorMsg = Me.fo_DataAccess_Societe.ErrorMsg
                        ds.Clear()
                        lb_Result_Success = False
                        GoTo Exit_Function
                    End If

                    lo_Row_Complement.lib_societe = Me.fo_DataAccess_Societe.Result_Libelle

                End If

                If lo_Row_Rdv_Principale.id_opport > 0 Then

                    If Not Me.fo_DataAccess_Opport.Get_Objet_Opport(lo_Row_Rdv_Principale.id_opport) Then

                        Me._ErrorMsg = Me.fo_DataAccess_Opport.ErrorMsg

                        ds.Clear()
                        lb_Result_Success = False
                        GoTo Exit_Function

                    End If

                    lo_Row_Complement.objet_opport = Me.fo_DataAccess_Opport.Result_Libelle

                End If

            End If

            ' Marks the loaded rows and the new complement row as unchanged, so later GetChanges
            ' and Extract_Changes calls see only the user's edits and not the load itself.
            ds.AcceptChanges()

            lb_Result_Success = True

        End With

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' The dataset is cleared first so rows from an earlier fill cannot mix with this result.
    ''' </summary>
    Public Function Fill_Liste_Rdv_Par_Uid(ds As dsRdv0, p_id_rdv As Integer, p_agenda_uid_orga As String) As Boolean

        ds.Clear()

        Return fo_DataAccess_Rdv.Fill_Liste_Rdv_Par_Uid(ds, p_id_rdv, p_agenda_uid_orga)

    End Function

    ''' <summary>
    ''' Refuses a new appointment when one already exists with the same title and start date: a
    ''' lookup giving Result_Id 57, for example, returns False; a Result_Id of 0 or below allows it.
    ''' A failed lookup also returns False, with the data layer's message.
    ''' </summary>
    Public Function Can_Add_Rendezvous(p_titre As String, p_date_debut As Date) As Boolean
        Dim lb_Success As Boolean

        Me.f_Raz_indicateurs()

        If Me.fo_DataAccess_Rdv.GetId_ByTitre_Date(p_titre, p_date_debut) Then

            If fo_DataAccess_Rdv.Result_Id > 0 Then

                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "")

                lb_Success = False

            Else

                lb_Success = True

            End If

        Else
            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg

            lb_Success = False

        End If

        Return lb_Success

    End Function

    ''' <summary>
    ''' Expects ds.crmd_rdv to hold at least one row; row 0 is the appointment saved. All
    ''' validations run before the transaction, so invalid input never opens one; inside it the new
    ''' id is fetched first because Trace_Add and f_MaJ_Id_Participants both need it.
    ''' </summary>
    Public Function Add_Detail_Rendezvous(ds As dsRdv0) As Boolean
        Dim lb_Success As Boolean
        Dim lo_DatarowRdv As dsRdv0.crmd_rdvRow

        lo_DatarowRdv = CType(ds.crmd_rdv.Rows(0), dsRdv0.crmd_rdvRow)

        Me.f_Raz_indicateurs()

        ' Audit columns are stamped before the checks; the checks may still rewrite the row
        ' (all-day dates truncated, emails trimmed and lowercased), and those rewritten values are
        ' what gets saved.
        Me.f_Set_tracabilite_datarow_ADD(lo_DatarowRdv)

        If Not Me.f_Check_Dates_Valides(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Titre_Valide(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Organisateur(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Participants_Valides(lo_DatarowRdv, ds) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        oDataBase.BeginTransaction()
        ' An id of 0 from GetNextId is taken as failure, and the transaction is rolled back
        ' through the RollBack label.
        lo_DatarowRdv.id_rdv = CInt(oDataBase.GetNextId(eSchemaTable.crmd_rdv))

        If lo_DatarowRdv.id_rdv = 0 Then
            Me._ErrorMsg = ("Récupération Id Table Contact : " & oDataBase.ErrorMsg)
            lb_Success = False
            GoTo RollBack
        End If

        If Not Me.fo_AppModif.Trace_Add(eSchemaTable.crmd_rdv, lo_DatarowRdv.id_rdv) Then
            Me._ErrorMsg = Me.fo_AppModif.ErrorMsg
            lb_Success = False
            GoTo RollBack
        End If

        If Not Me.f_MaJ_Id_Participants(lo_DatarowRdv, ds) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Tracer_Creation_Participants(lo_DatarowRdv, ds) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        ' The insert calls the data layer directly rather than f_MaJ_Rdv_et_Participants, so no
        ' Extract_Changes runs on the new rdv row: its creation is recorded by Trace_Add above,
        ' and participant rows are written even for an invitation.
        If Not Me.fo_DataAccess_Rdv.Update_Detail_rdv_et_Liste_participants(ds) Then

            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg

            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function

        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

        GoTo Exit_Function

RollBack:

        oDataBase.Rollback()

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Same checks as Add_Detail_Rendezvous but keeps the existing id; participant rows added while
    ''' editing get ids and creation traces, then f_MaJ_Rdv_et_Participants records the field
    ''' changes and saves, all in one transaction.
    ''' </summary>
    Public Function Update_Detail_Rendezvous(ds As dsRdv0) As Boolean
        Dim lo_DatarowRdv As dsRdv0.crmd_rdvRow
        Dim lb_Success As Boolean

        lo_DatarowRdv = CType(ds.crmd_rdv.Rows(0), dsRdv0.crmd_rdvRow)

        Me.f_Raz_indicateurs()

        Me.f_Set_tracabilite_datarow_UPDATE(lo_DatarowRdv)

        If Not Me.f_Check_Dates_Valides(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Titre_Valide(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Organisateur(lo_DatarowRdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Participants_Valides(lo_DatarowRdv, ds) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Id_Participants(lo_DatarowRdv, ds) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Tracer_Creation_Participants(lo_DatarowRdv, ds) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_MaJ_Rdv_et_Participants(lo_DatarowRdv, ds) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        ' When synchronisation flagged the agenda uid as not found and the row has no uid, the
        ' sync columns are reinitialised inside the same transaction, just before the commit.
        If lo_DatarowRdv.sync_uid_non_trouve And String.IsNullOrWhiteSpace(lo_DatarowRdv.agenda_uid) Then
            fo_DataAccess_Agenda.Colonnes_Sync_Initialiser(lo_DatarowRdv.id_rdv)
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

Exit_Function:

        Return lb_Success

    End Function

    Public Sub Update_Date_consultation(p_Id_cle As Integer)

        Me.fo_DataAccess_Generique.Update_Date_consultation(eSchemaTable.crmd_rdv, p_Id_cle)

    End Sub

    ''' <summary>
    ''' Reloads the appointment from the database, changes only the dates and the all-day flag, and
    ''' runs only the date check, so an all-day flag set here still gets its dates truncated and its
    ''' timezone cleared before saving.
    ''' </summary>
    Public Function Update_Dates_Rendezvous(p_id_rdv As Integer, p_date_debut As Date, p_date_fin As Date, p_journee_entiere As Boolean) As Boolean
        Dim lo_ds_Rdv As New dsRdv0
        Dim lo_rdv_row As dsRdv0.crmd_rdvRow
        Dim lb_Success As Boolean

        lo_ds_Rdv.crmd_rdv.IdentifyColumns()
        lo_ds_Rdv.crmd_rdv_particip.IdentifyColumns()

        If Not (Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv)) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_rdv_row = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)

        If lo_rdv_row Is Nothing Then
            Me._ErrorMsg = "Problème dans Update_Dates_Rendezvous : row Rdv non trouvé"
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_rdv_row.date_debut = p_date_debut
        lo_rdv_row.date_fin = p_date_fin
        lo_rdv_row.journee_entiere = p_journee_entiere

        Me.f_Set_tracabilite_datarow_UPDATE(lo_rdv_row)

        If Not f_Check_Dates_Valides(lo_rdv_row) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_rdv_row, lo_ds_Rdv) Then

            oDataBase.Rollback()

            lb_Success = False
            GoTo Exit_Function
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Reloads the appointment, replaces the title and runs only the title check before saving; a
    ''' blank title returns False with no transaction opened.
    ''' </summary>
    Public Function Update_Titre_Rendezvous(p_id_rdv As Integer, p_titre As String) As Boolean

        Dim lo_ds_crmd_rdv As New dsRdv0
        Dim lo_datarow_rdv As dsRdv0.crmd_rdvRow
        Dim lb_Success As Boolean

        lo_ds_crmd_rdv.crmd_rdv.IdentifyColumns()
        lo_ds_crmd_rdv.crmd_rdv_particip.IdentifyColumns()

        If Not (Me.f_Selection_Row_Rdv(lo_ds_crmd_rdv, p_id_rdv)) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv = lo_ds_crmd_rdv.crmd_rdv.FindByid_rdv(p_id_rdv)

        If lo_datarow_rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans Update_Titre_Rendezvous : row Rdv non trouvé"
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv.titre = p_titre

        Me.f_Set_tracabilite_datarow_UPDATE(lo_datarow_rdv)

        If Not f_Check_Titre_Valide(lo_datarow_rdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_datarow_rdv, lo_ds_crmd_rdv) Then

            oDataBase.Rollback()

            lb_Success = False
            GoTo Exit_Function
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Reloads the appointment and replaces the place; no check applies to the place, so any text,
    ''' empty included, is saved.
    ''' </summary>
    Public Function Update_Lieu_Rendezvous(p_id_rdv As Integer, p_lieu As String) As Boolean
        Dim lo_ds_Rdv As New dsRdv0
        Dim lo_datarow_rdv As dsRdv0.crmd_rdvRow
        Dim lb_Success As Boolean

        lo_ds_Rdv.crmd_rdv.IdentifyColumns()
        lo_ds_Rdv.crmd_rdv_particip.IdentifyColumns()

        If Not (Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv)) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)

        If lo_datarow_rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans Update_Lieu_Rendezvous : row Rdv non trouvé"
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv.lieu = p_lieu

        Me.f_Set_tracabilite_datarow_UPDATE(lo_datarow_rdv)

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_datarow_rdv, lo_ds_Rdv) Then
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Changes one participant's response, found by its own id rather than the appointment's. The
    ''' change is extracted before the save, as in f_MaJ_Rdv_et_Participants, and the parent
    ''' appointment's consultation date is updated between the save and the commit.
    ''' </summary>
    Public Function Update_Reponse_Participant(p_id_rdv_particip As Integer, p_Reponse As eReponseRdv) As Boolean
        Dim lo_ds_rdv As New dsRdv0
        Dim lo_datarow_rdv_particip As dsRdv0.crmd_rdv_participRow
        Dim lb_Success As Boolean
        Dim lb_Result_OK As Boolean
        Dim lo_Table As dsRdv0.crmd_rdv_participDataTable

        lo_Table = lo_ds_rdv.crmd_rdv_particip
        lo_Table.IdentifyColumns()

        If Not Me.fo_DataAccess_Rdv.Fill_Detail_Rdv_particip(lo_ds_rdv, p_id_rdv_particip) Then
            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv_particip = lo_ds_rdv.crmd_rdv_particip.FindByid_rdv_particip(p_id_rdv_particip)

        If lo_datarow_rdv_particip Is Nothing Then
            Me._ErrorMsg = "Impossible de retrouver le participant"
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_datarow_rdv_particip.reponse = CByte(p_Reponse)

        oDataBase.BeginTransaction()

        lb_Result_OK = Me.fo_AppModif.Extract_Changes(lo_ds_rdv, eSchemaTable.crmd_rdv_particip, p_id_rdv_particip, lo_ds_rdv.crmd_rdv_particip.TableName, "")

        If Not lb_Result_OK Then
            Me._ErrorMsg = Me.fo_AppModif.ErrorMsg
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function

        End If

        If Not Me.fo_DataAccess_Rdv.Update_Detail_rdv_particip(lo_ds_rdv) Then
            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg
            oDataBase.Rollback()
            lb_Success = False
            GoTo Exit_Function

        End If

        ' Update_Date_consultation is a Sub, so a failure there does not stop the commit.
        Me.Update_Date_consultation(lo_datarow_rdv_particip.id_rdv)

        If Not oDataBase.Commit Then

            Me._ErrorMsg = oDataBase.ErrorMsg
            oDataBase.Rollback()

            lb_Success = False
            GoTo Exit_Function

        End If

        lb_Success = True

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Runs the same refusals as Remove_Rendezvous without changing anything: appointment missing,
    ''' already cancelled, or blocked by f_Check_Supprimable_Si_Agenda.
    ''' </summary>
    Public Function Can_Remove_Rendezvous(p_id_rdv As Integer) As Boolean
        Dim lb_Success As Boolean
        Dim lo_ds_Rdv As dsRdv0
        Dim lo_Row_Rdv As dsRdv0.crmd_rdvRow

        Me.f_Raz_indicateurs()

        lo_ds_Rdv = New dsRdv0

        If Not Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_Row_Rdv = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)

        If lo_Row_Rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans Remove_Rendezvous"
            lb_Success = False
            GoTo Exit_Function
        End If

        If lo_Row_Rdv.annule Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "L'élément semble déja supprimé", "")
            lb_Success = False
            GoTo Exit_Function
        End If

        If Not Me.f_Check_Supprimable_Si_Agenda(lo_Row_Rdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lb_Success = True

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Logical deletion: the row is kept with annule set and saved through
    ''' f_MaJ_Rdv_et_Participants, which for a non-invitation also saves the participant rows loaded
    ''' with it.
    ''' </summary>
    Public Function Remove_Rendezvous(p_id_rdv As Integer, Optional p_par_synchro_agenda As Boolean = False) As Boolean
        Dim lb_Success As Boolean
        Dim lb_Result_OK As Boolean
        Dim lo_ds_Rdv As dsRdv0
        Dim lo_Row_Rdv As dsRdv0.crmd_rdvRow

        'Suppression Logique du rendez-vous et de ses participants
        Me.f_Raz_indicateurs()

        lo_ds_Rdv = New dsRdv0
        lo_ds_Rdv.crmd_rdv.IdentifyColumns()
        lo_ds_Rdv.crmd_rdv_particip.IdentifyColumns()

        If Not Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv) Then
            lb_Success = False
            GoTo Exit_Function
        End If

        lo_Row_Rdv = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)

        If lo_Row_Rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans Remove_Rendezvous"
            lb_Success = False
            GoTo Exit_Function
        End If

        If lo_Row_Rdv.annule Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "L'élément semble déja supprimé", "")
            lb_Success = False
            GoTo Exit_Function
        End If

        ' No check on this path: a deletion requested by agenda synchronisation skips
        ' f_Check_Supprimable_Si_Agenda entirely, user-rights tests included.
        If p_par_synchro_agenda Then

        Else

            lb_Result_OK = Me.f_Check_Supprimable_Si_Agenda(lo_Row_Rdv)

            If Not lb_Result_OK Then
                lb_Success = False
                GoTo Exit_Function
            End If

        End If

        lo_Row_Rdv.annule = True

        ' Only a synchronisation-driven deletion sets agenda_annule; a deletion made in the
        ' application leaves it as loaded.
        If p_par_synchro_agenda Then
            lo_Row_Rdv.agenda_annule = True
        End If

        Me.f_Set_tracabilite_datarow_UPDATE(lo_Row_Rdv)

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_Row_Rdv, lo_ds_Rdv) Then

            oDataBase.Rollback()

            lb_Success = False
            GoTo Exit_Function
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            lb_Success = False
        Else
            lb_Success = True
        End If

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Rétablit un rendez-vous annulé (et ses participants) ; hors synchronisation d'agenda, un rendez-vous dont
    ''' l'agenda externe avait constaté l'annulation perd son identifiant d'agenda pour y être renvoyé.
    ''' </summary>
    Public Function Reactivate_Rendezvous(p_id_rdv As Integer, Optional p_par_synchro_agenda As Boolean = False) As Boolean
        Dim lo_ds_Rdv As New dsRdv0
        Dim lo_Row_Rdv As dsRdv0.crmd_rdvRow

        Me.f_Raz_indicateurs()

        lo_ds_Rdv.crmd_rdv.IdentifyColumns()
        lo_ds_Rdv.crmd_rdv_particip.IdentifyColumns()

        If Not Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv) Then Return False

        lo_Row_Rdv = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)
        If lo_Row_Rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans Reactivate_Rendezvous : row Rdv non trouvé"
            Return False
        End If

        ' Only a cancelled appointment can be restored; any other row returns False before a
        ' transaction is opened.
        If Not lo_Row_Rdv.annule Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "L'élément n'est pas supprimé", "")
            Return False
        End If

        ' Both cancel flags are cleared whichever path cancelled the appointment.
        lo_Row_Rdv.annule = False
        lo_Row_Rdv.agenda_annule = False
        Me.f_Set_tracabilite_datarow_UPDATE(lo_Row_Rdv)

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_Row_Rdv, lo_ds_Rdv) Then
            oDataBase.Rollback()
            Return False
        End If

        ' The sync columns are switched back to not cancelled inside the same transaction, so a
        ' rollback of the commit undoes them together with the row.
        Me.fo_DataAccess_Agenda.Colonnes_Sync_Basculer_Annule(p_id_rdv, False)

        ' sync_annule is read from the row as it was loaded, before this call changed anything.
        If Not p_par_synchro_agenda AndAlso lo_Row_Rdv.sync_annule Then
            Me.fo_DataAccess_Agenda.RAZ_Agenda_Uid(p_id_rdv)
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>Réponse de l'utilisateur à l'invitation d'un rendez-vous (lue sur son agenda externe).</summary>
    Public Function Update_Reponse_Invitation(p_id_rdv As Integer, p_Reponse As eReponseRdv) As Boolean
        ' The new response is cast to a byte; none of the f_Check_ validations run on this path.
        Return f_Update_Colonne_Rendezvous(p_id_rdv, Sub(r) r.reponse = CByte(p_Reponse))
    End Function

    ''' <summary>Description d'un rendez-vous (lue sur l'agenda externe).</summary>
    Public Function Update_Description_Rendezvous(p_id_rdv As Integer, p_description As String) As Boolean
        Return f_Update_Colonne_Rendezvous(p_id_rdv, Sub(r) r.description = p_description)
    End Function

    ''' <summary>Charge un rendez-vous, change une colonne, trace et enregistre le rendez-vous et ses participants.</summary>
    Private Function f_Update_Colonne_Rendezvous(p_id_rdv As Integer, p_Changer As Action(Of dsRdv0.crmd_rdvRow)) As Boolean
        Dim lo_ds_Rdv As New dsRdv0
        Dim lo_Row_Rdv As dsRdv0.crmd_rdvRow

        Me.f_Raz_indicateurs()

        lo_ds_Rdv.crmd_rdv.IdentifyColumns()
        lo_ds_Rdv.crmd_rdv_particip.IdentifyColumns()

        If Not Me.f_Selection_Row_Rdv(lo_ds_Rdv, p_id_rdv) Then Return False

        lo_Row_Rdv = lo_ds_Rdv.crmd_rdv.FindByid_rdv(p_id_rdv)
        If lo_Row_Rdv Is Nothing Then
            Me._ErrorMsg = "Problème dans la mise à jour du rendez-vous : row Rdv non trouvé"
            Return False
        End If

        p_Changer(lo_Row_Rdv)
        Me.f_Set_tracabilite_datarow_UPDATE(lo_Row_Rdv)

        oDataBase.BeginTransaction()

        If Not Me.f_MaJ_Rdv_et_Participants(lo_Row_Rdv, lo_ds_Rdv) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Passes the id list to the data layer unchanged and returns its pair of counts as is.
    ''' </summary>
    Public Function Count_Rdv_Recurrent(p_liste_id As List(Of Integer)) As Tuple(Of Integer, Integer)
        Return fo_DataAccess_Rdv.Count_Rdv_Recurrent_Occurence(p_liste_id)
    End Function

    ''' <summary>
    ''' Gives database ids to participant rows in the Added state and links them to the appointment;
    ''' rows already loaded keep theirs. With two added rows, the first id comes from GetNextId and
    ''' the second is requested as the one following the first, so one pass hands out a run of ids.
    ''' Invitations carry no participant handling and succeed at once.
    ''' </summary>
    Private Function f_MaJ_Id_Participants(p_Datarow_Rdv As dsRdv0.crmd_rdvRow, p_ds As dsRdv0) As Boolean
        Dim lo_Row_participant As dsRdv0.crmd_rdv_participRow
        Dim li_Id_participant As Integer
        Dim lb_Result_Success As Boolean

        If p_Datarow_Rdv.invitation Then

            lb_Result_Success = True

        Else

            li_Id_participant = 0

            For Each lo_Row_participant In p_ds.crmd_rdv_particip.Rows

                If lo_Row_participant.RowState = DataRowState.Added Then

                    If li_Id_participant = 0 Then
                        li_Id_participant = CInt(oDataBase.GetNextId(eSchemaTable.crmd_rdv_particip))
                    Else
                        li_Id_participant = CInt(oDataBase.GetNextIdFollowing(eSchemaTable.crmd_rdv_particip, CLng(li_Id_participant)))
                    End If

                    lo_Row_participant.id_rdv_particip = li_Id_participant

                    ' The id is tested after assignment: a 0 returned by either id call stops the
                    ' loop with False, and the caller rolls back.
                    If lo_Row_participant.id_rdv_particip = 0 Then
                        Me._ErrorMsg = ("Récupération Id Table Contact : " & oDataBase.ErrorMsg)
                        lb_Result_Success = False
                        GoTo Exit_Function
                    End If

                    lo_Row_participant.id_rdv = p_Datarow_Rdv.id_rdv

                End If

            Next lo_Row_participant

            lb_Result_Success = True

        End If

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' Must run after f_MaJ_Id_Participants, because each creation trace uses the participant id
    ''' assigned there. Added participants get one Trace_Add each; then all modified rows of the
    ''' dataset go to Extract_Changes in one call, with -1 and the participant key column name
    ''' passed in place of a single id.
    ''' </summary>
    Private Function f_Tracer_Creation_Participants(p_Datarow_Rdv As dsRdv0.crmd_rdvRow, p_ds As dsRdv0) As Boolean
        Dim lo_Table As dsRdv0.crmd_rdv_participDataTable
        Dim lo_Row_Particip As dsRdv0.crmd_rdv_participRow
        Dim lb_Result_Success As Boolean
        Dim lds_Changes As dsRdv0

        If p_Datarow_Rdv.invitation Then
            lb_Result_Success = True
            GoTo Exit_Function
        End If

        ' GetChanges returns Nothing when no row is in the Added state, hence the test before
        ' looping.
        lo_Table = CType(p_ds.crmd_rdv_particip.GetChanges(DataRowState.Added), dsRdv0.crmd_rdv_participDataTable)

        If Not lo_Table Is Nothing Then

            For Each lo_Row_Particip In lo_Table.Rows

                If Not fo_AppModif.Trace_Add(eSchemaTable.crmd_rdv_particip, lo_Row_Particip.id_rdv_particip) Then
                    Me._ErrorMsg = Me.fo_AppModif.ErrorMsg
                    lb_Result_Success = False
                    GoTo Exit_Function
                End If

            Next lo_Row_Particip

        End If

        ' When nothing is modified the dataset is Nothing and the OrElse short-circuit treats that
        ' as success without calling Extract_Changes.
        lds_Changes = CType(p_ds.GetChanges(DataRowState.Modified), dsRdv0)

        If lds_Changes Is Nothing OrElse fo_AppModif.Extract_Changes(lds_Changes, eSchemaTable.crmd_rdv_particip, -1, p_ds.crmd_rdv_particip.TableName,
                                                                     p_ds.crmd_rdv_particip.id_rdv_participColumn.ColumnName) Then

        Else
            Me._ErrorMsg = Me.fo_AppModif.ErrorMsg
            lb_Result_Success = False
            GoTo Exit_Function

        End If

        lb_Result_Success = True

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' Clears before loading and again on failure, so a caller never works on rows left from an
    ''' earlier load or a partial fill; the data layer's message is copied into _ErrorMsg.
    ''' </summary>
    Private Function f_Selection_Row_Rdv(ds As dsRdv0, p_id_rdv As Integer) As Boolean
        Dim lb_Result_OK As Boolean

        ds.Clear()

        lb_Result_OK = Me.fo_DataAccess_Rdv.Fill_Detail_Rdv_et_Liste_participants(ds, p_id_rdv)

        If lb_Result_OK Then

        Else
            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg
            ds.Clear()

        End If

        Return lb_Result_OK

    End Function

    ''' <summary>
    ''' Records the appointment's field changes first, then saves: an invitation saves only the rdv
    ''' row, any other appointment saves the row and its participants. Callers open the transaction
    ''' beforehand and roll back on False.
    ''' </summary>
    Private Function f_MaJ_Rdv_et_Participants(p_datarow_rdv As dsRdv0.crmd_rdvRow, p_GD As dsRdv0) As Boolean
        Dim lb_Result_OK As Boolean
        Dim lb_Result_Success As Boolean

        lb_Result_OK = Me.fo_AppModif.Extract_Changes(p_GD, eSchemaTable.crmd_rdv, p_datarow_rdv.id_rdv, p_GD.crmd_rdv.TableName, "")

        If lb_Result_OK Then

        Else
            Me._ErrorMsg = Me.fo_AppModif.ErrorMsg
            lb_Result_Success = False
            GoTo Exit_Function

        End If

        If p_datarow_rdv.invitation Then

            lb_Result_OK = Me.fo_DataAccess_Rdv.Update_Detail_rdv(p_GD)

        Else

            lb_Result_OK = Me.fo_DataAccess_Rdv.Update_Detail_rdv_et_Liste_participants(p_GD)

        End If

        If Not lb_Result_OK Then

            Me._ErrorMsg = Me.fo_DataAccess_Rdv.ErrorMsg

            lb_Result_Success = False
            GoTo Exit_Function

        Else

            lb_Result_Success = True

        End If

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' Validates and normalises the dates in place. Accepted only when the start year is 2000 or
    ''' later, the end year is at most the current year plus nine, and the end is not before the
    ''' start; equal start and end pass.
    ''' </summary>
    Private Function f_Check_Dates_Valides(p_row_rdv As dsRdv0.crmd_rdvRow) As Boolean
        Dim lb_Result_Success As Boolean

        With p_row_rdv

            If .date_debut.Year < 2000 Then

                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Date de début du Rendez-vous Invalide", "")

                lb_Result_Success = False

            ' With a current year Y, an end date in year Y+9 passes and one in Y+10 is refused.
            ElseIf .date_fin.Year > Today.Year + 9 Then

                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "L'année de la date de début du Rendez-vous est trop spacée", "")

                lb_Result_Success = False

            ElseIf System.DateTime.Compare(.date_fin, .date_debut) < 0 Then

                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "La date de fin du Rendez-vous semble être antérieure à la date de début", "")

                lb_Result_Success = False

            Else

                ' All-day appointments are cut to midnight; equal dates then get one extra day.
                ' Example: a single-day all-day slot from 14:00 to 16:00 becomes midnight to
                ' midnight of the next day, and the timezone is cleared.
                If .journee_entiere Then

                    .date_debut = .date_debut.Date
                    .date_fin = .date_fin.Date

                    If System.DateTime.Compare(.date_fin, .date_debut) = 0 Then
                        .date_fin = .date_fin.AddDays(1)
                    End If

                    .timezone = String.Empty

                End If

                lb_Result_Success = True

            End If

        End With

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' Only the trimmed length counts, so a title made of spaces is refused.
    ''' </summary>
    Private Function f_Check_Titre_Valide(p_row_rdv As dsRdv0.crmd_rdvRow) As Boolean
        Dim lb_Success As Boolean

        If p_row_rdv.titre.Trim.Length = 0 Then

            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Saisir le titre", "")

            lb_Success = False

        Else
            lb_Success = True

        End If

        Return lb_Success

    End Function

    ''' <summary>
    ''' Keeps invitation flag and origin consistent: an invitation needs id_origine_creation 2 and a
    ''' non-blank invitation email, lowercased and trimmed, with an undefined response turned into
    ''' Oui. A non-invitation must not have origin 2 and gets its invitation email emptied and its
    ''' response reset to Indefini.
    ''' </summary>
    Private Function f_Check_Organisateur(p_row_rdv As dsRdv0.crmd_rdvRow) As Boolean
        Dim lb_Success As Boolean

        If p_row_rdv.invitation Then

            If p_row_rdv.id_origine_creation <> 2 Then

                Me._ErrorMsg = String.Format("Incohérence reçue id_origine_creation = {0}; invitation = {1}", p_row_rdv.id_origine_creation, p_row_rdv.invitation)

                lb_Success = False
                GoTo Exit_Function

            End If

            If p_row_rdv.Isemail_invitationNull OrElse String.IsNullOrWhiteSpace(p_row_rdv.email_invitation) Then

                Me._ErrorMsg = String.Format("", p_row_rdv.invitation)

                lb_Success = False
                GoTo Exit_Function

            End If

            p_row_rdv.email_invitation = p_row_rdv.email_invitation.Trim.ToLower

            If p_row_rdv.reponse = eReponseRdv.Indefini Then
                p_row_rdv.reponse = CByte(eReponseRdv.Oui)
            End If

        Else

            If p_row_rdv.id_origine_creation = 2 Then

                Me._ErrorMsg = String.Format("Incohérence reçue id_origine_creation = {0}; invitation = {1}", p_row_rdv.id_origine_creation, p_row_rdv.invitation)

                lb_Success = False
                GoTo Exit_Function

            End If

            p_row_rdv.email_invitation = ""

            p_row_rdv.reponse = CByte(eReponseRdv.Indefini)

        End If

        lb_Success = True

Exit_Function:

        Return lb_Success

    End Function

    ''' <summary>
    ''' Invitations skip participant checks. Otherwise every participant needs an email, normalised
    ''' to trimmed lowercase, and no user id above zero or email may appear twice. Because each row
    ''' is normalised just before its own lookup, two entries differing only by surrounding spaces
    ''' are caught when the later of the two rows is reached.
    ''' </summary>
    Private Function f_Check_Participants_Valides(p_row_rdv As dsRdv0.crmd_rdvRow, ds As dsRdv0) As Boolean
        Dim lb_Result_Success As Boolean
        Dim lo_Row_Participant As dsRdv0.crmd_rdv_participRow

        If p_row_rdv.invitation Then
            lb_Result_Success = True
            GoTo Exit_Function
        End If

        For Each lo_Row_Participant In ds.crmd_rdv_particip.Rows

            If String.IsNullOrWhiteSpace(lo_Row_Participant.email) Then
                Me._ErrorMsg = "Saisir l'adresse e-mail d'un participant à votre invitation"
                lb_Result_Success = False
                GoTo Exit_Function
            End If

            lo_Row_Participant.email = lo_Row_Participant.email.Trim.ToLower

            If lo_Row_Participant.id_user > 0 Then
                ' Select returns every row matching the filter, this row included, so a count
                ' above one means a duplicate.
                If ds.crmd_rdv_particip.Select(String.Format("id_user = {0}", lo_Row_Participant.id_user), "").Length > 1 Then
                    Me._ErrorMsg = String.Format("Le participant du rendez-vous est présent plusieurs fois pour le user d'id {0}", lo_Row_Participant.id_user)
                    lb_Result_Success = False
                    GoTo Exit_Function
                End If
            End If

            If ds.crmd_rdv_particip.Select(String.Format("email = {0}", SqlTools.PrepareString(lo_Row_Participant.email, True)), "").Length > 1 Then
                Me._ErrorMsg = String.Format("Le participant du rendez-vous est présent plusieurs fois pour email = {0}", lo_Row_Participant.email)
                lb_Result_Success = False
                GoTo Exit_Function
            End If

        Next lo_Row_Participant

        lb_Result_Success = True

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' When the row is linked to the external agenda (non-blank uid that synchronisation found),
    ''' invitations and recurring occurrences cannot be deleted here. These tests come before the
    ''' super-user check, so they apply to super users too; other users then need CRM modification
    ''' rights and must own the appointment's agenda.
    ''' </summary>
    Private Function f_Check_Supprimable_Si_Agenda(p_Datarow_Rdv As dsRdv0.crmd_rdvRow) As Boolean
        Dim lb_Result_Success As Boolean

        If String.IsNullOrWhiteSpace(p_Datarow_Rdv.agenda_uid) Then
            'continuer

        ElseIf p_Datarow_Rdv.sync_uid_non_trouve Then
            'continuer

        Else
            If p_Datarow_Rdv.invitation Then
                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "L'élément provient de l'Agenda externe.\rPour le supprimer veuillez locallement le supprimer et synchroniser", "")
                lb_Result_Success = False
                GoTo Exit_Function
            End If

            If p_Datarow_Rdv.occurrence Then
                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
                lb_Result_Success = False
                GoTo Exit_Function
            End If

        End If

        If _oBag.UserInfo.SuperUser Then
            lb_Result_Success = True
            GoTo Exit_Function
        End If

        If Not _oBag.UserInfo.Modification_CRM_Autorisee Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
            lb_Result_Success = False
            GoTo Exit_Function
        End If

        If p_Datarow_Rdv.id_user_agenda <> _oBag.UserInfo.Id_User Then

            ' The owning user's name comes from the application cache and is passed to Loc.GetText
            ' along with the message.
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "Saisie RDV invalide pour d'autres users", "", fo_oBaseCliente.Cache.Get_Nom_User(p_Datarow_Rdv.id_user_agenda))

            lb_Result_Success = False
            GoTo Exit_Function

        End If

        lb_Result_Success = True

Exit_Function:

        Return lb_Result_Success

    End Function

    ''' <summary>
    ''' Declares in p_dt_Champs the columns the query needs, adding some only when a related field
    ''' is checked, then copies the current list parameters into fo_DataAccess_Rdv. It runs before
    ''' every list fill and every count, so both queries see the same settings.
    ''' </summary>
    Private Sub f_Init_Parametres_Liste(p_dt_Champs As dsListeConfig.dtListeChampDataTable)
        Dim lo_AppSociete As New claAppSociete(_oBag)

        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")
        p_dt_Champs.RequireField("")

        If p_dt_Champs.FieldChecked("") Then
            p_dt_Champs.RequireField("")
        End If

        If p_dt_Champs.FieldChecked("") Then
            p_dt_Champs.RequireField("")
        End If

        If p_dt_Champs.FieldChecked("") Then
            p_dt_Champs.RequireField("")
            p_dt_Champs.RequireField("")
        End If

        With fo_DataAccess_Rdv
            .dt_Champs = p_dt_Champs
            .ListeParam_Filtre = fs_ListeParam_Filtre
            .ListeParam_Filtre_Liste_Email = fs_ListeParam_Filtre_Liste_Email
            .ListeParam_InclureAnnules = fb_ListeParam_InclureAnnules
            .ListeParam_Id_ToRefresh = fi_ListeParam_Id_ToRefresh
        End With

    End Sub

    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        f_Init_Parametres_Liste(dt_Champs)

        fo_DataAccess_Rdv.Fill_Liste_Parametrable_Rdv(ds_Liste, p_Demande_Requete)

        ' Only a Normal request gets the row icon column; other request kinds return right after
        ' the data-layer call.
        If p_Demande_Requete <> eDemandeRequeteSQL.Normal Then Exit Sub

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    Public Function Get_RowCount(dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount

        f_Init_Parametres_Liste(dt_Champs)

        ' No dataset is passed in Count mode; the number is read back from Result_Count after the
        ' call.
        fo_DataAccess_Rdv.Fill_Liste_Parametrable_Rdv(Nothing, eDemandeRequeteSQL.Count)

        Return fo_DataAccess_Rdv.Result_Count

    End Function

    ''' <summary>
    ''' When the typed text passes the prefix test and is longer than one character, the text after
    ''' its first character is parsed as an id and that filter alone is returned: a one-character
    ''' prefix followed by 42 yields id 42, followed by letters yields -1. Any other input falls
    ''' through to the two LIKE filters.
    ''' </summary>
    Public Function Construire_Filtre_soundex(p_oSoundex As claSoundex, p_Texte_saisi As String, p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex
        Dim li_Id As Integer
        Dim ls_Filtre As String = String.Empty

        If p_Texte_saisi.StartsWith("") Then

            If p_Texte_saisi.Length > 1 Then

                li_Id = -1

                ' Integer.TryParse sets the output to 0 on failure, so -1 is set again here.
                If Not Integer.TryParse(p_Texte_saisi.Substring(1), li_Id) Then
                    li_Id = -1
                End If

                SqlTools.addAnd(ls_Filtre, String.Format("", li_Id))

                Return ls_Filtre

            End If

        End If

        ' Both mid-string LIKE conditions are appended to ls_Filtre through
        ' SqlTools.addLikeMidFilter, each using the soundex object's Ref_Exactly text.
        SqlTools.addLikeMidFilter(ls_Filtre, p_oSoundex.Ref_Exactly, New String() {""})

        SqlTools.addLikeMidFilter(ls_Filtre, p_oSoundex.Ref_Exactly, New String() {""})

        Return ls_Filtre

    End Function

End Class
