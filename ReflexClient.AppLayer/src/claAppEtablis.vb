' Application logic for establishment records (table crmd_etablissement). It builds and loads
' detail datasets, creates, updates, cancels and restores records inside database transactions,
' and feeds a configurable list through IAppListeParam. Data access goes through claData objects
' that share oDataBase, so all writes made in one call join the same transaction. claAppModif
' records the trace of additions and changes, and claAppCache turns numeric codes into display
' labels. Each write follows one order: reset indicators, stamp traceability, begin the
' transaction, run checks, write, then commit; on any failure it rolls back and leaves the reason
' in _ErrorMsg.
Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports OnlineTools
Imports CalreVo.Kernel

Partial Public Class claAppEtablis
    Inherits claAppRoot
    Implements IAppListeParam
    Private _oAppModif As claAppModif
    ''' <summary>
    ''' Used only to turn relation-type, potential and geocoding-status codes into labels for list
    ''' and detail rows.
    ''' </summary>
    Private _oAppCache As claAppCache

    Private _oDataEtablis As claDataEtablis
    Private _oDataSociete As claDataSociete
    Private _oDataContact As claDataContact
    ''' <summary>
    ''' Stays Nothing until CheckDoublon first needs opportunity counts, and is then created on the
    ''' shared oDataBase.
    ''' </summary>
    Private _oDataOpport As claDataOpport
    Private _oDataGenerique As claDataGenerique

    Dim _capture_droit As Boolean = False
    ''' <summary>
    ''' Caches the principal contact's name after the first successful lookup; an empty result is
    ''' not cached, so the lookup is retried on the next call.
    ''' </summary>
    Private _result_id_contact_principal As String = ""

    ''' <summary>
    ''' Caches the label returned for establishment id 0 by _Libelle_Etablissement, with the same
    ''' retry-on-empty rule.
    ''' </summary>
    Private _Detail_Etablis_LibEtablis As String = ""

    Private _Filtre_DB_InclureAnnules As Boolean = False
    ''' <summary>
    ''' -1 is the default value, passed to the data layer as ListeParam_Id_ToRefresh by
    ''' Set_RequiredFields.
    ''' </summary>
    Private _Filtre_DB_Id_Opened As Integer = -1


    Private _Filtre_DB As String = ""
    Private _Filtre_DS As String = ""
    ''' <summary>
    ''' Starts empty; Tables_Liees returns this same instance, so callers add to it directly.
    ''' </summary>
    Private _oListe_TablesLiees As List(Of eSchemaTable) = New List(Of eSchemaTable)
    Private _ListeParam_Select As String = ""


    Public Sub New(p_obag As claBag)
        MyBase.New(p_obag)
        ' All data objects receive oDataBase, which lets their reads and writes run inside the
        ' transactions opened in this class.
        _oDataEtablis = New claDataEtablis(_Id_env, _oBag.UserInfo, oDataBase)
        _oDataSociete = New claDataSociete(_Id_env, _oBag.UserInfo, oDataBase)
        _oDataContact = New claDataContact(_Id_env, _oBag.UserInfo, oDataBase)
        _oDataGenerique = New claDataGenerique(_Id_env, oDataBase)
        _oDataOpport = Nothing
        _oAppModif = New claAppModif()
        _oAppCache = New claAppCache(_Id_env, p_obag.UserInfo, False)
    End Sub

    Public Property InclureAnnules As Boolean Implements IAppListeParam.InclureAnnules
        Get
            Return _Filtre_DB_InclureAnnules
        End Get
        Set(value As Boolean)
            _Filtre_DB_InclureAnnules = value
        End Set
    End Property

    ''' <summary>
    ''' Read only when Set_RequiredFields copies it into the data layer, so a change takes effect on
    ''' the next Get_RowCount or Fill_Liste.
    ''' </summary>
    Public Property Filtre_DataBase As String Implements IAppListeParam.Filtre_DataBase
        Get
            Return _Filtre_DB
        End Get
        Set(value As String)
            _Filtre_DB = value
        End Set
    End Property

    Public Property Filtre_DataSet As String Implements IAppListeParam.Filtre_DataSet
        Get
            Return _Filtre_DS
        End Get
        Set(value As String)
            _Filtre_DS = value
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

    ''' <summary>
    ''' Stored in _Filtre_DB_Id_Opened and handed to the data layer as the id to refresh.
    ''' </summary>
    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Get
            Return _Filtre_DB_Id_Opened
        End Get
        Set(value As Integer)
            _Filtre_DB_Id_Opened = value
        End Set
    End Property

    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            ' Returns an empty string instead of failing when no data object exists.
            If _oDataEtablis Is Nothing Then
                Return ""
            Else
                Return _oDataEtablis.LastRequest
            End If
        End Get
    End Property

    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _oListe_TablesLiees
        End Get
    End Property

    Private Function _Nom_Prenom_Contact_Principal_Etablis() As String
        ' Lecture table Contact pour le principal

        If _result_id_contact_principal.Length <> 0 Then Return _result_id_contact_principal

        ' A failed lookup returns "" and leaves the cache empty.
        If _oDataContact.GetNom_ByIdContact(0) = False Then Return ""

        _result_id_contact_principal = _oDataContact.Result_Nom_Prenom
        Return _result_id_contact_principal
    End Function

    Private Function _Libelle_Etablissement() As String

        If _Detail_Etablis_LibEtablis.Length <> 0 Then Return _Detail_Etablis_LibEtablis

        If _oDataEtablis.GetLib_ByIdEtablissement(0) = False Then Return ""

        _Detail_Etablis_LibEtablis = _oDataEtablis.Result_Libelle
        Return _Detail_Etablis_LibEtablis
    End Function

    Public Sub Fill_Liste_Etablis(ds As dsEtablissement1, p_id_societe As Integer)
        ds.Clear()
        _oDataEtablis.Fill_Liste_Etablis(ds, p_id_societe)
    End Sub

    Public Sub Fill_Liste_Etablis_avec_Societe(ds As dsEtablissement1, p_Where As String)
        ds.Clear()
        _oDataEtablis.Fill_Liste_Etablis_avec_Societe(ds, p_Where)

        ' Each row's relation label is filled from the cache, because the data layer supplies only
        ' id_type_relation.
        For Each dr As dsEtablissement1.crmd_etablissementRow In ds.crmd_etablissement.Rows
            dr.lib_type_relation = _oAppCache.LibFix_TypeRelation(dr.id_type_relation)
        Next
    End Sub

    Public Sub New_Detail_Etablis(ds As dsEtablissement0, p_id_societe As Integer)
        Dim dr_complement As dsEtablissement0.complementRow

        ds.Clear()

        ' Company id 0 shows a message box and leaves the dataset cleared, with no rows.
        If p_id_societe = 0 Then
            MsgBox(CStr(Res.Code(60204)))
            Exit Sub
        End If

        Dim mydatarow As dsEtablissement0.crmd_etablissementRow

        ' The row gets id 0 here; Add_Detail_Etablis later replaces it with the next id from the
        ' database.
        mydatarow = ds.crmd_etablissement.AddNewRow(0, _Id_env)
        mydatarow.id_societe = p_id_societe

        ' Exactly one complement row is added, because Update_Detail_Etablis reads
        ' complement.Rows(0).
        dr_complement = ds.complement.NewcomplementRow()
        dr_complement.nom_prenom_contact_etablis = _Nom_Prenom_Contact_Principal_Etablis()
        ds.complement.AddcomplementRow(dr_complement)

        ' Unlike Fill_Detail_Etablis, this does not accept changes on the whole dataset, so the
        ' new establishment row stays in the Added state for the insert.
        Init_Complement_Etablis(ds)

    End Sub

    ''' <summary>Détail d'un établissement et son complément (contact principal) ; dataset vide si absent.</summary>
    Public Sub Fill_Detail_Etablis(ds As dsEtablissement0, p_id_etablissement As Integer)
        Dim dr_complement As dsEtablissement0.complementRow

        ds.Clear()
        _oDataEtablis.Fill_Detail_Etablis(ds, p_id_etablissement)
        ' An unknown id leaves both tables empty and adds no complement row.
        If ds.crmd_etablissement.Rows.Count = 0 Then Exit Sub

        dr_complement = ds.complement.NewcomplementRow()
        dr_complement.nom_prenom_contact_etablis = Get_Contact_Principal(p_id_etablissement).Libelle
        ds.complement.AddcomplementRow(dr_complement)

        Init_Complement_Etablis(ds)
        ' The loaded rows become Unchanged, so only edits made afterwards show up as pending
        ' changes.
        ds.AcceptChanges()
    End Sub

    ''' <summary>Le complément est calculé, pas saisi : il ne compte pas comme une modification.</summary>
    Private Sub Init_Complement_Etablis(ds As dsEtablissement0)
        ds.complement.AcceptChanges()
    End Sub

    ''' <summary>Création d'un établissement : libellé, identifiant, traçabilité puis enregistrement.</summary>
    Public Function Add_Detail_Etablis(ds As dsEtablissement0) As Boolean
        ' Expects the single row prepared by New_Detail_Etablis.
        Dim dr_etablis As dsEtablissement0.crmd_etablissementRow = ds.crmd_etablissement.Rows(0)

        f_Raz_indicateurs()

        ' Traceability is stamped before the transaction begins, so it is already on the row when
        ' it is written.
        f_Set_tracabilite_datarow_ADD(dr_etablis)
        oDataBase.BeginTransaction()

        ' Runs inside the transaction so that the generated label is checked against the same data
        ' the insert will see.
        If CheckLibelle(dr_etablis) = False Then GoTo Rollback_Return

        dr_etablis.id_etablissement = oDataBase.GetNextId(eSchemaTable.crmd_etablissement)
        ' An id of 0 is treated as failure of id allocation, and the data layer's message is kept.
        If dr_etablis.id_etablissement = 0 Then
            MyBase._ErrorMsg = oDataBase.ErrorMsg
            GoTo Rollback_Return
        End If

        If _oAppModif.Trace_Add(eSchemaTable.crmd_etablissement, dr_etablis.id_etablissement) = False Then
            MyBase._ErrorMsg = _oAppModif.ErrorMsg
            GoTo Rollback_Return
        End If

        If _oDataEtablis.Update_Detail_Etablis(ds) = False Then
            MyBase._ErrorMsg = _oDataEtablis.ErrorMsg
            GoTo Rollback_Return
        End If

        ' A failed commit returns False directly and does not go through the rollback label.
        If oDataBase.Commit = False Then
            MyBase._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
Rollback_Return:   'Add_Detail_Etablis
        oDataBase.Rollback()
        Return False
    End Function

    Public Function Update_Detail_Etablis(ds As dsEtablissement0) As Boolean
        Dim dr_etablis As dsEtablissement0.crmd_etablissementRow, dr_complement As dsEtablissement0.complementRow

        dr_etablis = ds.crmd_etablissement.Rows(0)

        ' Requires the complement row added by New_Detail_Etablis or Fill_Detail_Etablis; an empty
        ' complement table throws here.
        dr_complement = ds.complement.Rows(0)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_UPDATE(dr_etablis) ' mets modifdate, modif_id_utilisateur, maj etc
        oDataBase.BeginTransaction()

        ' An update that blanks the label gets a generated unique label, the same as on creation.
        If CheckLibelle(dr_etablis) = False Then GoTo Rollback_Return

        If Update_Etablis_int(ds, dr_etablis.id_etablissement) = False Then GoTo Rollback_Return

        If oDataBase.Commit = False Then
            MyBase._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
Rollback_Return:   'Update_Detail_Etablis
        oDataBase.Rollback()
        Return False
    End Function

    Public Sub Update_Date_consultation(p_Id_cle As Integer)
        _oDataGenerique.Update_Date_consultation(eSchemaTable.crmd_etablissement, p_Id_cle)
    End Sub

    Public Function Remove_Etablis(p_id_Etablissement As Integer) As Boolean
        ' uniquement changer l'indicateur de suppression
        Dim dsCRM As dsEtablissement0
        Dim dtCRM As dsEtablissement0.crmd_etablissementDataTable
        Dim drCRM As dsEtablissement0.crmd_etablissementRow

        f_Raz_indicateurs()

        ' Loads a fresh copy of the stored row into a private dataset, so any dataset the caller
        ' is editing is left untouched.
        dsCRM = New dsEtablissement0()
        dtCRM = dsCRM.crmd_etablissement
        dtCRM.IdentifyColumns()
        If Not _oDataEtablis.Fill_Detail_Etablis(dsCRM, p_id_Etablissement) Then
            MyBase._ErrorMsg = _oDataEtablis.ErrorMsg
            Return False
        End If

        'update
        drCRM = dsCRM.crmd_etablissement.Rows(0)

        ' An establishment that is already cancelled returns an error before any transaction is
        ' opened.
        If drCRM.annule Then GoTo IsAlreadyAnnule

        drCRM.annule = True

        f_Set_tracabilite_datarow_UPDATE(drCRM) ' mets modifdate, modif_id_utilisateur, maj etc

        oDataBase.BeginTransaction()

        ' Cancellation is refused while any contact or opportunity is still attached; the rollback
        ' then discards nothing written yet.
        If CheckDoublon(p_id_Etablissement) = False Then GoTo Rollback_Return

        If Update_Etablis_int(dsCRM, p_id_Etablissement) = False Then GoTo Rollback_Return

        If oDataBase.Commit = False Then
            MyBase._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
Rollback_Return:
        oDataBase.Rollback()
        Return False
IsAlreadyAnnule:
        ' Only this path and the rollback return False after f_Raz_indicateurs; the message comes
        ' from localized resources.
        MyBase._ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(60569), Res.Code(62240))
        Return False

    End Function

    Public Function UnRemove_Etablis(p_id_Etablissement As Integer) As Boolean
        ' uniquement changer l'indicateur de suppression
        Dim dsCRM As dsEtablissement0
        Dim drCRM As dsEtablissement0.crmd_etablissementRow

        f_Raz_indicateurs()

        dsCRM = New dsEtablissement0()
        dsCRM.crmd_etablissement.IdentifyColumns()
        If Not _oDataEtablis.Fill_Detail_Etablis(dsCRM, p_id_Etablissement) Then
            MyBase._ErrorMsg = _oDataEtablis.ErrorMsg
            Return False
        End If

        'update
        drCRM = dsCRM.crmd_etablissement.Rows(0)

        ' Mirror of Remove_Etablis: restoring a row that is not cancelled fails without opening a
        ' transaction.
        If drCRM.annule = False Then GoTo IsNotAnnule

        drCRM.annule = False

        f_Set_tracabilite_datarow_UPDATE(drCRM) ' mets modifdate, modif_id_utilisateur, maj etc

        oDataBase.BeginTransaction()

        If CheckRestauration(p_id_Etablissement) = False Then GoTo Rollback_Return

        If Update_Etablis_int(dsCRM, p_id_Etablissement) = False Then GoTo Rollback_Return

        If oDataBase.Commit = False Then
            MyBase._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
Rollback_Return:    'Unremove_etablis
        oDataBase.Rollback()
        Return False

IsNotAnnule:    'Unremove_etablis   
        MyBase._ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(60602), Res.Code(63467))
        Return False
    End Function


    Public Function Get_Lib_Etablis(Id_Etablissement As Integer) As String
        ' A non-zero id is looked up directly; id 0 goes through the cached lookup in
        ' _Libelle_Etablissement.
        If Id_Etablissement <> 0 Then
            If _oDataEtablis.GetLib_ByIdEtablissement(Id_Etablissement) = True Then
                Return _oDataEtablis.Result_Libelle
            Else
                Return ""
            End If
        End If

        Return _Libelle_Etablissement()
    End Function

    Public Function Get_Cod_Pays(id_Etablissement As Integer) As String
        Dim retval As String = ""

        ' Zero and negative ids return "" without querying; the country code is read from
        ' Result_Libelle.
        If id_Etablissement > 0 Then
            If _oDataEtablis.GetPays_ByIdEtablissement(id_Etablissement) = True Then
                Return _oDataEtablis.Result_Libelle
            Else
                Return ""
            End If
        End If

        Return retval
    End Function

    Public Function Get_Contact_Principal(id_Etablissement As Integer) As claElement

        ' Three outcomes: a found contact with its id and name; id 0 with the cached name from the
        ' id-0 lookup; or id 0 with "" when the query fails.
        If _oDataContact.Get_Contact_Principal_Etablis(id_Etablissement) = True Then
            If _oDataContact.Result_Id <> 0 Then
                Return New claElement(_oDataContact.Result_Id, _oDataContact.Result_Nom_Prenom, False)
            Else
                Return New claElement(0, _Nom_Prenom_Contact_Principal_Etablis(), False)
            End If
        Else
            Return New claElement(0, "", False)
        End If

    End Function

    Private Function Update_Etablis_int(ds As dsEtablissement0, id_etablissement As Integer) As Boolean
        Dim ok As Boolean

        ' Changes are extracted while the dataset still holds its pending edits, before the data
        ' layer writes them.
        If _oAppModif.Extract_Changes(ds, eSchemaTable.crmd_etablissement, id_etablissement,
                                      Res.Code(62301), "") = False Then
            _ErrorMsg = _oAppModif.ErrorMsg
            Return False
        End If

        ok = _oDataEtablis.Update_Detail_Etablis(ds)

        If ok = False Then
            _ErrorMsg = _oDataEtablis.ErrorMsg
            Return False
        End If

        Return True
    End Function

    Private Function CheckLibelle(x As dsEtablissement0.crmd_etablissementRow) As Boolean
        Dim i As Integer
        ' Only a blank or whitespace-only label is replaced; a label the user typed is never
        ' checked for duplicates here.
        If x.lib_etablis.Trim.Length = 0 Then
            i = 0

label_again:    'CheckLibelle
            ' Counter starts at 1 and grows until no establishment of the same company has that
            ' label; if suffixes 1 and 2 are taken, suffix 3 is kept.
            i += 1
            x.lib_etablis = Loc.GetText(Asy.IdRes, Res.Code(58586), Res.Code(60777)) + Res.Code(60748) + i.ToString
            If _oDataEtablis.GetId_ByLibelle(x.id_societe, x.lib_etablis) = False Then
                MyBase._ErrorMsg = _oDataEtablis.ErrorMsg
                GoTo IsFailed    ' normallement jamais ici?
            Else
                ' Result_Id > 0 means the candidate label already exists, so the next number is
                ' tried.
                If _oDataEtablis.Result_Id > 0 Then GoTo label_again
            End If
        End If

        Return True

IsFailed:   'CheckLibelle
        Return False
    End Function

    Private Function CheckDoublon(x As Integer) As Boolean
        Dim ok As Boolean

        ok = _oDataContact.Count_ByIdEtablissement(x)
        If ok = False Then
            _ErrorMsg = _oDataContact.ErrorMsg
            GoTo IsFailed
        End If


        ' Contact counts: 1 gets the singular message, any higher count the message with the
        ' number, and 0 passes on to the opportunity check.
        Select Case _oDataContact.Result_Count
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(60693), Res.Code(59439))
                GoTo IsFailed
            Case Is > 0
                _ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(60891), Res.Code(62006), _oDataContact.Result_Count.ToString)
                GoTo IsFailed
        End Select

        If _oDataOpport Is Nothing Then _oDataOpport = New claDataOpport(_Id_env, _oBag.UserInfo, oDataBase)

        If Not _oDataOpport.Count_ByIdEtablis(x) Then
            _ErrorMsg = _oDataOpport.ErrorMsg
            GoTo IsFailed
        End If

        ' Opportunity counts follow the same rule: 1 singular, above 1 with the count, 0 allows
        ' the cancellation.
        Select Case _oDataOpport.Result_Count
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(60533), Res.Code(62889))
                GoTo IsFailed
            Case Is > 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, Res.Code(63155), Res.Code(58548), _oDataOpport.Result_Count.ToString)
                GoTo IsFailed
        End Select

        Return True

IsFailed:   'CheckDoublon
        Return False

    End Function

    Private Function CheckRestauration(p_id_Etablissement As Integer) As Boolean
        Return True
    End Function

    Public Function Get_RowCount(dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount
        ' The list configuration and filters must reach the data layer before the query, so both
        ' list entry points call this first.
        Set_RequiredFields(dt_Champs)
        ' No dataset is needed with CountOnly; the count comes back in Result_Count.
        _oDataEtablis.Fill_Liste_Parametrable_Etablissements(Nothing, eDemandeRequeteSQL.CountOnly)
        Return _oDataEtablis.Result_Count
    End Function

    Public Sub Fill_Liste(ds_Liste As DataSet, dt_Champs As dsListeConfig.dtListeChampDataTable,
                          p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste
        Dim has_LibelleAdaptatif As Boolean = False
        Dim x_type_relation, x_soc_potentiel As Boolean
        Dim x_statut_geocod, x_statut_geocod_manu As Boolean

        Set_RequiredFields(dt_Champs)

        _oDataEtablis.Fill_Liste_Parametrable_Etablissements(ds_Liste, p_Demande_Requete)

        ' Count-only or other requests stop after the query; computed columns, key and icon are
        ' added only for a full list.
        If p_Demande_Requete <> eDemandeRequeteSQL.Liste Then Exit Sub

        'faire ds_liste_retour.Tables(0).Columns...  pour les champs constumisés
        If dt_Champs.FieldChecked(Res.Code(59542)) Then
            x_type_relation = True
            has_LibelleAdaptatif = True
            ds_Liste.Tables(0).Columns.Add(Res.Code(59542))
        End If


        If dt_Champs.FieldChecked(Res.Code(60708)) Then
            x_soc_potentiel = True
            has_LibelleAdaptatif = True
            ds_Liste.Tables(0).Columns.Add(Res.Code(60708))
        End If

        If dt_Champs.FieldChecked(Res.Code(60727)) Then
            x_statut_geocod = True
            has_LibelleAdaptatif = True
            ds_Liste.Tables(0).Columns.Add(Res.Code(60727))
        End If

        ' The checked field and the added column use different resource codes; the loop writes
        ' into the added column.
        If dt_Champs.FieldChecked(Res.Code(62089)) Then
            x_statut_geocod_manu = True
            has_LibelleAdaptatif = True
            ds_Liste.Tables(0).Columns.Add(Res.Code(60531))
        End If

        If has_LibelleAdaptatif Then
            Dim dr As DataRow
            For Each dr In ds_Liste.Tables(0).Rows
                ' CInt needs a non-null code in the source column, which Set_RequiredFields asks
                ' the data layer to include when the matching field is checked.
                If x_type_relation Then dr(Res.Code(59542)) = _oAppCache.LibFix_TypeRelation(CInt(dr(Res.Code(63116))))
                If x_soc_potentiel Then dr(Res.Code(60708)) = _oAppCache.LibFix_potentiel(CInt(dr(Res.Code(61478))))
                If x_statut_geocod Then dr(Res.Code(60727)) = _oAppCache.LibFix_StatutGeocod(CInt(dr(Res.Code(60908))))
                If x_statut_geocod_manu Then dr(Res.Code(60531)) = _oAppCache.LibFix_StatutGeocod(CInt(dr(Res.Code(59059))))
            Next
        End If

        ' A primary key is set only when the resource-named column is present in the result.
        If ds_Liste.Tables(0).Columns.Contains(Res.Code(62746)) Then
            Dim aPrimkeys(1) As DataColumn
            aPrimkeys(0) = ds_Liste.Tables(0).Columns(Res.Code(62746))
            ds_Liste.Tables(0).PrimaryKey = aPrimkeys
        End If

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    Private Sub Set_RequiredFields(x As dsListeConfig.dtListeChampDataTable)
        ' These six fields are requested on every query, whatever the user selected.
        x.RequireField(Res.Code(811))
        x.RequireField(Res.Code(61371))
        x.RequireField(Res.Code(62264))
        x.RequireField(Res.Code(59987))
        x.RequireField(Res.Code(60805))
        x.RequireField(Res.Code(62519))

        ' Each checked field also pulls in the column its displayed value depends on.
        If x.FieldChecked(Res.Code(59667)) Then x.RequireField(Res.Code(62952))
        If x.FieldChecked(Res.Code(63659)) Then x.RequireField(Res.Code(62590))
        If x.FieldChecked(Res.Code(62363)) Then x.RequireField(Res.Code(63051))
        If x.FieldChecked(Res.Code(58560)) Then x.RequireField(Res.Code(57434))
        If x.FieldChecked(Res.Code(58510)) Then x.RequireField(Res.Code(57539))

        ' Copies the current filter state into the data layer, which keeps it until the next call.
        With _oDataEtablis
            .dt_Champs = x
            .ListeParam_Filtre = _Filtre_DB
            .ListeParam_InclureAnnules = _Filtre_DB_InclureAnnules
            .ListeParam_Id_ToRefresh = _Filtre_DB_Id_Opened
        End With

    End Sub
    Public Function Construire_Filtre_soundex(p_oSoundex As claSoundex,
                                              ByVal p_Texte_saisi As String,
                                              p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex
        Dim p_Where As String = String.Empty

        ' With the resource prefix, the text after the first two characters is upper-cased and
        ' single quotes are doubled for the SQL literal; two characters or fewer fall through to
        ' the tests below.
        If p_Texte_saisi.StartsWith(Res.Code(60232)) Then
            If p_Texte_saisi.Length > 2 Then
                SqlTools.addAnd(p_Where, String.Format(Res.Code(60395), p_Texte_saisi.Substring(2).ToUpper().Replace("'", "''")))
                Return p_Where
            End If
        End If

        ' "#42" gives (crmd_etablissement.id_etablissement=42); text that is not a number gives id
        ' -1.
        If p_Texte_saisi.StartsWith("#") AndAlso p_Texte_saisi.Length > 1 Then
            Dim Id As Integer

            Id = -1
            If Integer.TryParse(p_Texte_saisi.Substring(1), Id) = False Then Id = -1
            SqlTools.addAnd(p_Where, String.Format("(crmd_etablissement.id_etablissement={0})", Id))
        Else
            ' Free text adds an exact match on the given column and spelling and soundex matches
            ' on etablis_rue, all through the claSoundex references.
            SqlTools.addLikeMidFilter(p_Where, p_oSoundex.Ref_Exactly, p_Nom_colonne_soundex)

            SqlTools.addLikeMidFilter(p_Where, p_oSoundex.Ref_Spelling, "etablis_rue")

            SqlTools.addLikeMidFilter(p_Where, p_oSoundex.Ref_Soundex, "etablis_rue")
        End If
        Return p_Where

    End Function


End Class
