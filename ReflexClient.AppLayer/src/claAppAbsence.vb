' Manages absence records for the application layer: it builds data-layer objects that share the
' inherited oDataBase, stores the list parameters that it copies into the absence data object
' before each list fill, and runs the detail operations (create, edit, change dates, cancel,
' reactivate). Each write first loads or receives the row, checks dates and user rights, and
' stamps traceability. It then opens a transaction, records the changes through m_oAppModif,
' writes the dataset, and commits. Failures are reported by returning False, with the text left in
' _ErrorMsg, usually copied from the data object or the database.
Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel

Partial Public Class claAppAbsence
    Inherits ReflexClient.AppLayer.claAppRoot
    Implements ReflexClient.AppLayer.IAppListeParam

#Region "Déclarations"

    ''' <summary>
    ''' Used only to look up the agenda owner's name for the rights error in Can_EditChange.
    ''' </summary>
    Private m_oBaseCliente As ClaAppLayer

    ''' <summary>
    ''' Main data access object; list parameters are pushed into it by Construire_ListeParam_Select,
    ''' and its ErrorMsg is copied into _ErrorMsg after each failed call.
    ''' </summary>
    Private m_oDataAbsence As claDataAbsence
    ''' <summary>
    ''' Bound to the crmd_absence table, it handles the agenda synchronisation columns of absences
    ''' (initialise, toggle cancelled, reset the uid).
    ''' </summary>
    Private m_oDataAgenda As claDataAgenda
    Private m_oDataGenerique As claDataGenerique
    Private m_oDataSociete As claDataSociete
    ''' <summary>
    ''' Traceability helper: Trace_Add is used for new rows and Extract_Changes for updates, both
    ''' inside the open transaction.
    ''' </summary>
    Private m_oAppModif As claAppModif

    ''' <summary>
    ''' Passed to the data object as ListeParam_InclureAnnules on every list fill or count.
    ''' </summary>
    Private m_InclureAnnules As Boolean = False
    ''' <summary>
    ''' Passed to the data object as ListeParam_Filtre; the DataSet filter below is only stored and
    ''' returned by this class.
    ''' </summary>
    Private m_Filtre_DataBase As String
    Private m_Filtre_DataSet As String
    ''' <summary>
    ''' Starts at -1 and is passed as ListeParam_Id_ToRefresh for both the agenda fill and the
    ''' parametrable lists.
    ''' </summary>
    Private m_Id_Unique As Integer
    Private m_Filtre_Agenda_sur_Day As Boolean
    Private m_Filtre_Agenda_sur_User As Boolean

    ''' <summary>
    ''' Created empty once and returned by reference, so callers fill this same list instance.
    ''' </summary>
    Private m_Tables_Liees As List(Of eSchemaTable)

    Private m_ListeParam_Select As String

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' The data objects are built after MyBase.New because they take _Id_env, _oBag.UserInfo and
    ''' oDataBase from the base class, so all of them share one database object and one transaction.
    ''' </summary>
    Sub New(ByVal p_Bag As claBag, ByVal p_oBaseCliente As ClaAppLayer)

        MyBase.New(p_Bag)
        m_oBaseCliente = p_oBaseCliente

        m_oDataAbsence = New claDataAbsence(_Id_env, _oBag.UserInfo, oDataBase)
        m_oDataAgenda = New claDataAgenda(_Id_env, _oBag.UserInfo, oDataBase, eSchemaTable.crmd_absence)
        m_oDataGenerique = New claDataGenerique(_Id_env, oDataBase)
        m_oDataSociete = New claDataSociete(_Id_env, _oBag.UserInfo, oDataBase)
        m_oAppModif = New claAppModif

        ' The recent and new date thresholds come from the user's global settings and are set once
        ' for the life of this object.
        m_oDataAbsence.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        m_oDataAbsence.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau

        m_Tables_Liees = New List(Of eSchemaTable)

        m_Id_Unique = -1
        m_Filtre_DataBase = ""
        m_Filtre_DataSet = ""
        m_Filtre_Agenda_sur_Day = False
        m_Filtre_Agenda_sur_User = False
        m_ListeParam_Select = ""

    End Sub

#End Region

#Region "IAppListeParam"

    Public Property InclureAnnules As Boolean Implements IAppListeParam.InclureAnnules
        Get
            Return m_InclureAnnules
        End Get
        Set(value As Boolean)
            m_InclureAnnules = value
        End Set
    End Property

    Public Property Filtre_DataBase As String Implements IAppListeParam.Filtre_DataBase
        Get
            Return m_Filtre_DataBase
        End Get
        Set(value As String)
            m_Filtre_DataBase = value
        End Set
    End Property

    Public Property Filtre_DataSet As String Implements IAppListeParam.Filtre_DataSet
        Get
            Return m_Filtre_DataSet
        End Get
        Set(value As String)
            m_Filtre_DataSet = value
        End Set
    End Property

    Public Property ListeParam_Select As String Implements IAppListeParam.ListeParam_Select
        Get
            Return m_ListeParam_Select
        End Get
        Set(value As String)
            m_ListeParam_Select = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string rather than failing when no data object exists.
    ''' </summary>
    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            If m_oDataAbsence Is Nothing Then Return ""
            Return m_oDataAbsence.LastRequest
        End Get
    End Property

    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Get
            Return m_Id_Unique
        End Get
        Set(value As Integer)
            m_Id_Unique = value
        End Set
    End Property

    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return m_Tables_Liees
        End Get
    End Property

    ''' <summary>
    ''' Always empty, so list columns of this class carry no prefix.
    ''' </summary>
    ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return ""
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Id_Unique is copied into the data object before delegating, so the agenda fill uses the
    ''' current value and not one left by an earlier list call.
    ''' </summary>
    Public Sub Fill_Liste_Page_agenda(ByVal ds As dsAgendaEvt1, ByVal p_id_user_agenda As Int16, ByVal p_date_debut As DateTime, ByVal p_date_fin As DateTime)

        m_oDataAbsence.ListeParam_Id_ToRefresh = m_Id_Unique

        m_oDataAbsence.Fill_Liste_Page_agenda(ds, p_id_user_agenda, p_date_debut, p_date_fin)

    End Sub

#Region "Detail"

    ''' <summary>
    ''' Starts an empty detail with one new row whose id is -1; the real id is only assigned later,
    ''' inside Add_Detail_Absence, by GetNextId.
    ''' </summary>
    Public Sub New_Detail_Absence(ByVal ds As dsAbsence0)

        ds.Clear()
        ds.crmd_absence.AddNewRow(-1, _Id_env)

    End Sub

    ''' <summary>
    ''' On failure the dataset is cleared, so the caller never sees a partly filled detail; on
    ''' success AcceptChanges marks the loaded rows unchanged, so later edits count as
    ''' modifications.
    ''' </summary>
    Public Function Fill_Detail_Absence(ByVal ds As dsAbsence0, ByVal p_id_absence As Integer) As Boolean

        ds.Clear()

        If m_oDataAbsence.Fill_Detail_Absence(ds, p_id_absence) = False Then
            _ErrorMsg = m_oDataAbsence.ErrorMsg
            ds.Clear()
            Return False
        End If

        ds.AcceptChanges()
        Return True

    End Function

    ''' <summary>
    ''' GetId_ByTitre_Date returning False means the lookup itself failed, so its error is passed
    ''' on; otherwise Result_Id decides: 0 or less allows the add, while for example 57 means a
    ''' matching absence exists and the add is refused.
    ''' </summary>
    Public Function Can_Add_Absence(ByVal p_titre As String, ByVal p_date_debut As DateTime) As Boolean

        f_Raz_indicateurs()

        Dim Trouve As Boolean = m_oDataAbsence.GetId_ByTitre_Date(p_titre, p_date_debut)

        If Trouve = False Then
            _ErrorMsg = m_oDataAbsence.ErrorMsg
            Return False
        End If

        ' Aucun identifiant trouvé : il n'y en a pas, à priori.
        If m_oDataAbsence.Result_Id <= 0 Then Return True

        _ErrorMsg = Loc.GetText(Asy.IdRes, 62444, t.bdy("", 61113)) ' Cette absence existe déjà.
        Return False

    End Function

    ''' <summary>
    ''' Expects the edited row at index 0. The steps run in a fixed order: reset indicators, stamp
    ''' traceability, validate dates (which may change them), then extract changes, write,
    ''' initialise sync and commit inside one transaction.
    ''' </summary>
    Public Function Update_Detail_Absence(ByVal ds As dsAbsence0) As Boolean

        Dim dr As dsAbsence0.crmd_absenceRow = ds.crmd_absence(0)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_UPDATE(dr)

        ' Validation runs before the transaction opens, so a date error leaves no transaction
        ' open, and any full-day normalisation is included in the recorded changes.
        If Session_Date_Is_Ok(dr) = False Then Return False

        oDataBase.BeginTransaction()

        If f_Update_DataSet_AVEC_tracabilite(ds, dr.id_absence) = False Then
            ' L'erreur est dejà dans le message.
            oDataBase.Rollback()
            Return False
        End If
        ' Sync columns are initialised only when no sync uid was found and the agenda uid is
        ' blank; this runs inside the transaction, so it is committed with the update.
        If dr.sync_uid_non_trouve And String.IsNullOrWhiteSpace(dr.agenda_uid) Then
            m_oDataAgenda.Colonnes_Sync_Initialiser(dr.id_absence)
        End If

        If oDataBase.Commit = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)

        m_oDataGenerique.Update_Date_consultation(eSchemaTable.crmd_absence, p_Id_cle)

    End Sub

    ''' <summary>
    ''' Reloads the absence from the database and changes only the two dates and the full-day flag,
    ''' so other fields keep their stored values.
    ''' </summary>
    Public Function Update_Dates_Absence(ByVal p_id_absence As Integer, ByVal p_date_debut As Date, ByVal p_date_fin As Date, p_journee_entiere As Boolean) As Boolean

        Dim ds As New dsAbsence0
        Dim dt As dsAbsence0.crmd_absenceDataTable = ds.crmd_absence

        dt.IdentifyColumns()

        If f_Fill_Detail_Absence(ds, p_id_absence) = False Then Return False

        ' FindByid_absence returns Nothing when the fill brought back no row for this id.
        Dim dr As dsAbsence0.crmd_absenceRow = ds.crmd_absence.FindByid_absence(p_id_absence)
        If dr Is Nothing Then
            _ErrorMsg = "Erreur technique : l'absence à modifier est absente..."
            Return False
        End If

        dr.date_debut = p_date_debut
        dr.date_fin = p_date_fin
        dr.journee_entiere = p_journee_entiere

        f_Set_tracabilite_datarow_UPDATE(dr)

        ' The new dates are validated after they are assigned, so the full-day normalisation
        ' applies to the values just passed in.
        If Session_Date_Is_Ok(dr) = False Then Return False

        oDataBase.BeginTransaction() ' transaction

        If f_Update_DataSet_AVEC_tracabilite(ds, p_id_absence) = False Then
            ' En cas d'erreur fatale (plantage, perte de connexion), le Rollback n'est pas effectué !
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True ' Commit

    End Function

    ''' <summary>
    ''' Runs the same checks as Remove_Absence without writing anything: missing row (with an empty
    ''' message), already cancelled, or rights refused.
    ''' </summary>
    Public Function Can_Remove_Absence(ByVal p_id_absence As Integer) As Boolean

        f_Raz_indicateurs()

        Dim ds As New dsAbsence0
        Dim Trouve As Boolean = f_Fill_Detail_Absence(ds, p_id_absence)
        If Trouve = False Then
            Return False
        End If

        Dim dr As dsAbsence0.crmd_absenceRow
        dr = ds.crmd_absence.FindByid_absence(p_id_absence)
        If dr Is Nothing Then
            _ErrorMsg = ""
            Return False
        End If

        If dr.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, 62776, t.bdy("", 63154)) ' Cette situation est déjà annulée.
            Return False
        End If

        If Can_EditChange(dr) = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Cancelling is a soft change of the annule flag, not a delete. When called by agenda sync,
    ''' the rights check is skipped and agenda_annule is also set; no date validation is done here.
    ''' </summary>
    Public Function Remove_Absence(ByVal p_id_absence As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean

        f_Raz_indicateurs()

        Dim ds As New dsAbsence0
        ds.crmd_absence.IdentifyColumns()
        Dim Trouve As Boolean = f_Fill_Detail_Absence(ds, p_id_absence)
        If Trouve = False Then
            Return False
        End If

        Dim dr As dsAbsence0.crmd_absenceRow
        dr = ds.crmd_absence.FindByid_absence(p_id_absence)
        If dr Is Nothing Then
            _ErrorMsg = "Erreur technique : la situation à annuler est absente..."
            Return False
        End If

        If dr.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, 57742, t.bdy("", 58804)) ' Cette situation est déjà annulée.
            Return False
        End If

        If p_par_synchro_agenda = False Then
            If Can_EditChange(dr) = False Then Return False
        End If

        dr.annule = True
        If p_par_synchro_agenda Then dr.agenda_annule = True

        f_Set_tracabilite_datarow_UPDATE(dr)

        oDataBase.BeginTransaction() ' transaction

        If f_Update_DataSet_AVEC_tracabilite(ds, p_id_absence) = False Then
            ' En cas d'erreur fatale (plantage, perte de connexion), le Rollback n'est pas effectué !
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True ' Commit

    End Function

    ''' <summary>
    ''' Unlike the update paths, a new row goes through date and rights checks before the
    ''' transaction, and is written without Extract_Changes because Trace_Add already records the
    ''' creation.
    ''' </summary>
    Public Function Add_Detail_Absence(ByVal ds As dsAbsence0) As Boolean

        Dim dr As dsAbsence0.crmd_absenceRow = ds.crmd_absence(0)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_ADD(dr)

        If Session_Date_Is_Ok(dr) = False Then Return False

        If Can_EditChange(dr) = False Then Return False

        oDataBase.BeginTransaction()

        ' The id is taken inside the transaction; 0 signals that GetNextId failed, and the
        ' transaction is rolled back.
        dr.id_absence = CInt(oDataBase.GetNextId(eSchemaTable.crmd_absence))
        If dr.id_absence = 0 Then
            _ErrorMsg = oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If m_oAppModif.Trace_Add(eSchemaTable.crmd_absence, dr.id_absence) = False Then
            _ErrorMsg = m_oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If m_oDataAbsence.Update_Detail_absence(ds) = False Then
            _ErrorMsg = m_oDataAbsence.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Clears both annule and agenda_annule. After the write it toggles the sync columns back to
    ''' not cancelled. If a user, not the sync, reactivates an absence that the external agenda had
    ''' cancelled (sync_annule), the agenda uid is reset as well.
    ''' </summary>
    Public Function Reactivate_Absence(ByVal p_id_absence As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean

        f_Raz_indicateurs()

        Dim ds As New dsAbsence0
        ds.crmd_absence.IdentifyColumns()
        If f_Fill_Detail_Absence(ds, p_id_absence) = False Then Return False

        Dim dr As dsAbsence0.crmd_absenceRow = ds.crmd_absence.FindByid_absence(p_id_absence)
        If dr Is Nothing Then
            _ErrorMsg = "Erreur technique : la situation à rétablir est absente..."
            Return False
        End If

        If dr.annule = False Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "Cette situation n'est pas annulée.", "")
            Return False
        End If

        If p_par_synchro_agenda = False Then
            If Can_EditChange(dr) = False Then Return False
        End If

        dr.annule = False
        dr.agenda_annule = False

        f_Set_tracabilite_datarow_UPDATE(dr)

        oDataBase.BeginTransaction()

        If f_Update_DataSet_AVEC_tracabilite(ds, p_id_absence) = False Then
            oDataBase.Rollback()
            Return False
        End If

        m_oDataAgenda.Colonnes_Sync_Basculer_Annule(p_id_absence, False)

        ' Annulée par l'agenda externe : l'absence y sera renvoyée.
        If p_par_synchro_agenda = False AndAlso dr.sync_annule Then
            m_oDataAgenda.RAZ_Agenda_Uid(p_id_absence)
        End If

        If oDataBase.Commit = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same as Fill_Detail_Absence but without AcceptChanges, and used by the operations that load
    ''' a row before changing it.
    ''' </summary>
    Private Function f_Fill_Detail_Absence(ByVal ds As dsAbsence0, ByVal p_id_absence As Integer) As Boolean

        ds.Clear()

        If m_oDataAbsence.Fill_Detail_Absence(ds, p_id_absence) = False Then
            _ErrorMsg = m_oDataAbsence.ErrorMsg
            ds.Clear()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Changes are extracted for traceability before the dataset is written; if extraction fails
    ''' nothing is written, and the caller rolls back.
    ''' </summary>
    Private Function f_Update_DataSet_AVEC_tracabilite(ByVal ds As dsAbsence0, ByVal p_id_absence As Integer) As Boolean

        ' Update des champs dans le datarow.
        Dim extracted_OK As Boolean = m_oAppModif.Extract_Changes(ds, eSchemaTable.crmd_absence, p_id_absence, ds.crmd_absence.TableName, "")
        If extracted_OK = False Then
            _ErrorMsg = m_oAppModif.ErrorMsg
            Return False
        End If

        If m_oDataAbsence.Update_Detail_absence(ds) = False Then
            _ErrorMsg = m_oDataAbsence.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rejects a start before the year 2000 (including an unset DateTime), an end year more than
    ''' nine years after the current one (year Y+9 passes, Y+10 fails), and an end before the start.
    ''' For a full day, a start at 10:30 and an end at 15:00 on the same day both become midnight,
    ''' and the end then moves to the next midnight.
    ''' </summary>
    Private Function Session_Date_Is_Ok(ByVal x As dsAbsence0.crmd_absenceRow) As Boolean

        Dim d As DateTime = x.date_debut
        If d.Year < 2000 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, 58598, t.bdy("", 61535)) ' Date de début incorrecte.
            Return False
        End If

        If x.date_fin.Year > Today.Year + 9 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, 60634, t.bdy("", 62032)) ' Date de fin incorrecte.
            Return False
        End If

        ' This check runs before normalisation, so equal start and end times pass and are then
        ' widened to one day when journee_entiere is set.
        If x.date_fin < x.date_debut Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, 60992, t.bdy("", 59166)) ' Date de fin antérieure à la Date de début.
            Return False
        End If

        If x.journee_entiere Then
            ' Mise à zéro des heures des dates.
            x.date_debut = x.date_debut.Date
            x.date_fin = x.date_fin.Date
            If x.date_fin = x.date_debut Then x.date_fin = x.date_fin.AddDays(1)
        End If

        Return True

    End Function

    ''' <summary>
    ''' A super user is always allowed. Any other user needs Modification_CRM_Autorisee and must be
    ''' either the creator of the row or the owner of its agenda; otherwise the message names the
    ''' agenda owner.
    ''' </summary>
    Private Function Can_EditChange(ByVal x As dsAbsence0.crmd_absenceRow) As Boolean

        If _oBag.UserInfo.SuperUser = False Then
            If _oBag.UserInfo.Modification_CRM_Autorisee Then
                ' Utilisateur lambda.
                If x.id_user_creation <> _oBag.UserInfo.Id_User Then
                    If x.id_user_agenda = _oBag.UserInfo.Id_User Then
                        ' Il est créateur de l'événement, ou, ce qui se pratique souvent, bénéficiant du droit de placer l'événement.
                    Else
                        _ErrorMsg = Loc.GetText(Asy.IdRes, 57670, t.bdy("", 62217), m_oBaseCliente.Cache.Get_Nom_User(x.id_user_agenda)) ' Vous ne pouvez pas créer ou modifier une absence pour cet utilisateur car son agenda ne vous est pas partagé.
                        Return False
                    End If
                Else
                    ' OK.
                End If
            Else
                ' A user without CRM modification rights is refused whatever row is involved.
                _ErrorMsg = Loc.GetText(Asy.IdRes, 58985, t.bdy("", 60502))
                Return False
            End If
        Else
            ' OK.
        End If

        Return True

    End Function

#End Region

#Region "Listes"

    ''' <summary>
    ''' For any request other than Normal, the method stops right after the fill, so the primary key
    ''' and the row icon column are only added to normal result sets.
    ''' </summary>
    Public Sub Fill_Liste(ds_Liste As DataSet, dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        Construire_ListeParam_Select(dt_Champs)

        m_oDataAbsence.Fill_Liste_Parametrable_Absences(ds_Liste, p_Demande_Requete)

        If p_Demande_Requete <> eDemandeRequeteSQL.Normal Then Exit Sub

        If ds_Liste.Tables(0).Columns.Contains("") Then
            ' Définir la colonne ID du détail comme étant une clé primaire de la table, 
            ' afin de rendre plus efficace la mise à jour de la date de visite. 
            Dim pk(1) As DataColumn
            pk(0) = ds_Liste.Tables(0).Columns("")
            ds_Liste.Tables(0).PrimaryKey = pk
        End If

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    ''' <summary>
    ''' Uses the same parameters as Fill_Liste but passes no dataset and asks only for a count,
    ''' which is read back from Result_Count.
    ''' </summary>
    Public Function Get_RowCount(dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount

        Construire_ListeParam_Select(dt_Champs)

        m_oDataAbsence.Fill_Liste_Parametrable_Absences(Nothing, eDemandeRequeteSQL.CountOnly)

        Return m_oDataAbsence.Result_Count

    End Function

    ''' <summary>
    ''' Copies the current property values into the data object on each call, so changes made
    ''' between two fills take effect; it must run before each Fill_Liste_Parametrable_Absences.
    ''' </summary>
    Private Sub Construire_ListeParam_Select(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable)

        With m_oDataAbsence
            .dt_Champs = dt_Champs
            .ListeParam_Select = m_ListeParam_Select
            .ListeParam_Filtre = m_Filtre_DataBase
            .ListeParam_InclureAnnules = m_InclureAnnules
            .ListeParam_Id_ToRefresh = m_Id_Unique
        End With

    End Sub

    ''' <summary>
    ''' In the prefixed branch, text of one character or less falls through to the soundex filter.
    ''' Otherwise the characters after the first are parsed as an id: a first character followed by
    ''' 125 gives 125, and one followed by abc gives -1. The filter is returned without any soundex
    ''' part.
    ''' </summary>
    Public Function Construire_Filtre_soundex(p_oSoundex As claSoundex, p_Texte_saisi As String, p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex

        Dim Num_id_absence As Integer
        Dim sSql As String = String.Empty

        If p_Texte_saisi.StartsWith("") Then

            If p_Texte_saisi.Length <= 1 Then GoTo Classique

            Num_id_absence = -1
            If Integer.TryParse(p_Texte_saisi.Substring(1), Num_id_absence) = False Then
                Num_id_absence = -1
            End If

            SqlTools.addAnd(sSql, String.Format("", Num_id_absence))
            Return sSql

        End If

' This path builds a like filter from p_oSoundex.Ref_Exactly, not from the raw entered text.
Classique:
        ' ----- Sélection des informations par soundex. -----
        SqlTools.addLikeMidFilter(sSql, p_oSoundex.Ref_Exactly, "")

        Return sSql

    End Function

    ''' <summary>
    ''' An owner with a non-blank private title gets that title. Everyone else gets the motif label
    ''' plus " : " and the public complement when it is not blank; for example, motif Congé with
    ''' complement matin gives "Congé : matin".
    ''' </summary>
    Public Shared Function Construire_Texte_Evenement( _
        ByVal p_est_proprietaire As Boolean _
        , ByVal p_lib_motif_absence As String _
        , ByVal p_Complement_public As String _
        , p_Titre_prive As String _
        ) As String

        Dim Proposer_event_prive As Boolean = p_est_proprietaire

        Dim titre As String = ""
        If Proposer_event_prive = False OrElse String.IsNullOrWhiteSpace(p_Titre_prive) = True Then
            titre = p_lib_motif_absence
            If String.IsNullOrWhiteSpace(p_Complement_public) = True Then
            Else
                titre &= " : " & p_Complement_public
            End If
        Else
            titre = p_Titre_prive
        End If

        ' Titles longer than 200 characters are cut to their first 200, so a 250-character title
        ' loses its last 50.
        If titre.Length <= 200 Then
        Else
            titre = titre.Substring(0, 200)
        End If

        Return titre

    End Function

#End Region


End Class
