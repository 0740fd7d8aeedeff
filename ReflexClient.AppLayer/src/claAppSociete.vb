Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

''' <summary>
''' Manages companies: it reads lists and detail records through claDataSociete, writes changes
''' inside database transactions with change tracing, and answers the configurable-list interface.
''' </summary>
Public Class claAppSociete
    Inherits claAppRoot
    Implements IAppListeParam

#Region "Fields"
    ''' <summary>
    ''' Traces additions and extracts field changes before each company write.
    ''' </summary>
    Private _AppModif As claAppModif
    ''' <summary>
    ''' Gives labels by id for relation type, potential and geocoding status when lists are filled.
    ''' </summary>
    Private _AppCache As claAppCache
    Private _AppMeta As claAppMeta
    Private _AppMetaConfig As claAppMetaConfig

    ''' <summary>
    ''' Created in the constructor and used by every read and write here; the establishment,
    ''' subsidiary and opportunity objects are only created on first use.
    ''' </summary>
    Private _DataSociete As claDataSociete
    Private _DataEtablis As claDataEtablis
    Private _DataContact As claDataContact
    Private _DataFiliale As claDataFiliale
    Private _DataOpport As claDataOpport
    Private _DataOpportPart As claDataOpportPart
    Private _DataOpportConc As claDataOpportConc
    Private _Data_Generique As claDataGenerique

    Private _oSoundex As claSoundex

    ''' <summary>
    ''' Read once from the user's privileges; when True, Set_Filter_Row marks every company visible.
    ''' </summary>
    Private _enTalkOK As Boolean
    Private _enCtxMenuShowing As Boolean

    ''' <summary>
    ''' Set by Update_Detail_Societe and read through Raffraichir_Liste_Personnes.
    ''' </summary>
    Private _RaffraichirListePersonnes As Boolean = False

    ''' <summary>
    ''' Per-instance caches, filled on first successful read and never reset by this class.
    ''' </summary>
    Private _LibIdem_NomPrenomDeLaFiche As String = ""
    Private _LibIdem As String = ""

#End Region

#Region "Properties"
    Public Sub New(ByVal p_Bag As claBag)
        MyBase.New(p_Bag)

        _AppCache = New claAppCache(_Id_env, _oBag.UserInfo, False)
        _AppModif = New claAppModif

        _AppMeta = New claAppMeta(_oBag, eSchemaTable.crmd_societe)
        _AppMetaConfig = New claAppMetaConfig(_oBag, _Id_env, eSchemaTable.crmd_societe)

        ' The recent and new date thresholds come from the user's global settings and are given to
        ' the data layer once.
        _DataSociete = New claDataSociete(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        _DataSociete.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        _DataSociete.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau

        _DataContact = New claDataContact(CByte(_Id_env), _oBag.UserInfo, oDataBase)

        _Data_Generique = New claDataGenerique(_Id_env, oDataBase)
        ' Left empty here; _Verifier_Dependances and _Delete_Filiales create these when first
        ' needed.
        _DataEtablis = Nothing
        _DataFiliale = Nothing
        _DataOpport = Nothing

        _oSoundex = New claSoundex
        _enTalkOK = _oBag.UserInfo.Privilege.Get(ePrivilege.TALK_ENABLED)

        _enCtxMenuShowing = False
        ' Groups are declared as a table linked to company lists.
        _Tables_Liees.Add(eSchemaTable.crmd_groupe)

    End Sub

#Region "Properties used by IAppListeParam"

    ''' <summary>
    ''' Given to the data layer as ListeParam_InclureAnnules each time _MajListeParam runs.
    ''' </summary>
    Private _inclure_annules As Boolean = False
    ''' <summary>
    ''' Propriété remplie par VisuPrincipale
    ''' </summary>
    Public Property InclureAnnules() As Boolean Implements IAppListeParam.InclureAnnules
        Get
            Return _inclure_annules
        End Get
        Set(ByVal Value As Boolean)
            _inclure_annules = Value
        End Set
    End Property


    ''' <summary>
    ''' -1 by default; given to the data layer as ListeParam_Id_Societe by _MajListeParam.
    ''' </summary>
    Private _Id_Unique As Integer = -1
    ''' <summary>
    ''' Propriété remplie par VisuPrincipale
    ''' </summary>
    Public Property Id_Unique() As Integer Implements IAppListeParam.Id_Unique
        Get
            Return _Id_Unique
        End Get
        Set(ByVal Value As Integer)
            _Id_Unique = Value
        End Set
    End Property


    ''' <summary>
    ''' Given to the data layer as ListeParam_Filtre by _MajListeParam.
    ''' </summary>
    Private _Filtre_DataBase As String = ""
    ''' <summary>
    ''' Propriété remplie par VisuPrincipale
    ''' </summary>
    Public Property Filtre_DataBase() As String Implements IAppListeParam.Filtre_DataBase
        Get
            Return _Filtre_DataBase
        End Get
        Set(ByVal Value As String)
            _Filtre_DataBase = Value
        End Set
    End Property

    Private _Filtre_DataSet As String = ""
    ''' <summary>
    ''' Propriété remplie par VisuPrincipale
    ''' </summary>
    Public Property Filtre_DataSet() As String Implements IAppListeParam.Filtre_DataSet
        Get
            Return _Filtre_DataSet
        End Get
        Set(ByVal Value As String)
            _Filtre_DataSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled in the constructor; the property returns this list itself, so changes made by callers
    ''' are kept.
    ''' </summary>
    Private _Tables_Liees As New List(Of eSchemaTable)
    Public ReadOnly Property Tables_Liees() As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _Tables_Liees
        End Get
    End Property


    Private _VueAppelante As String = ""
    Public Property ListeParam_Select() As String Implements IAppListeParam.ListeParam_Select
        Get
            Return _VueAppelante
        End Get
        Set(ByVal Value As String)
            _VueAppelante = Value
        End Set
    End Property
#End Region


    Public ReadOnly Property Raffraichir_Liste_Personnes() As Boolean
        Get
            Return _RaffraichirListePersonnes
        End Get
    End Property

    Public Property AppMeta() As claAppMeta
        Get
            Return _AppMeta
        End Get
        Set(ByVal Value As claAppMeta)
            _AppMeta = Value
        End Set
    End Property

    Public ReadOnly Property LastRequest() As String Implements IAppListeParam.LastRequest
        Get
            ' No data object gives an empty string rather than an error.
            If _DataSociete Is Nothing Then
                Return ""
            End If
            Return _DataSociete.LastRequest
        End Get
    End Property

    Public ReadOnly Property Prefixe_Colonnes() As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return CrmSvrResString.MSG_FILL_LISTE_SOCIETE_PREFIXE_COLONNES
        End Get
    End Property

#End Region

#Region "Méthodes Publiques"

    Public Sub Fill_Liste_Societes(ByVal ds As dsSociete1)
        Call ds.Clear()

        Call _DataSociete.Fill_Liste_Societes(ds)

        ' Each row is enriched after the read: group label cleared when there is no group (id 0),
        ' relation-type label taken from the cache, filter flags computed.
        For Each DataRowLu As dsSociete1.crmd_societeRow In ds.crmd_societe.Rows
            With DataRowLu
                If .id_groupe = 0 Then
                    .lib_groupe = ""
                End If
                .lib_type_relation = _AppCache.LibFix_TypeRelation(.id_type_relation)
                Me.Set_Filter_Row(DataRowLu)
            End With
        Next

        ' Accepting changes makes these computed values the rows' original state, so they don't
        ' show as pending edits.
        ds.AcceptChanges()

    End Sub

    Public Sub Fill_Liste_Concurrents(ByVal ds As dsSociete1, ByVal p_Id_Societe As Integer)
        Call ds.Clear()

        Call _DataSociete.Fill_Liste_Concurrents(ds, p_Id_Societe)

        ' Same pass as Fill_Liste_Societes, without the relation-type label.
        For Each DataRowLu As dsSociete1.crmd_societeRow In ds.crmd_societe.Rows
            With DataRowLu
                If .id_groupe = 0 Then
                    .lib_groupe = ""
                End If

                Me.Set_Filter_Row(DataRowLu)
            End With
        Next

        ds.AcceptChanges()

    End Sub

    Public Sub Fill_Liste_Partenaires(ByVal ds As dsSociete1, ByVal p_Id_Societe As Integer)
        Call ds.Clear()

        Call _DataSociete.Fill_Liste_Partenaires(ds, p_Id_Societe)

        For Each DataRowLu As dsSociete1.crmd_societeRow In ds.crmd_societe.Rows
            With DataRowLu
                If .id_groupe = 0 Then
                    .lib_groupe = ""
                End If

                Me.Set_Filter_Row(DataRowLu)
            End With
        Next

        ds.AcceptChanges()

    End Sub

    Public Sub Fill_Liste_Concurrents_Groupe(ByVal ds As dsSociete1, ByVal p_Id_Groupe As Integer)
        Call ds.Clear()

        Call _DataSociete.Fill_Liste_Concurrents_Groupe(ds, p_Id_Groupe)

        ' Same per-row pass as Fill_Liste_Concurrents, for a whole group.
        For Each DataRowLu As dsSociete1.crmd_societeRow In ds.crmd_societe.Rows
            With DataRowLu
                If .id_groupe = 0 Then
                    .lib_groupe = ""
                End If

                Me.Set_Filter_Row(DataRowLu)
            End With
        Next

        ds.AcceptChanges()

    End Sub

    Public Sub Fill_Liste_Partenaires_Groupe(ByVal ds As dsSociete1, ByVal p_Id_Groupe As Integer)
        Call ds.Clear()

        Call _DataSociete.Fill_Liste_Partenaires_Groupe(ds, p_Id_Groupe)

        ' Same per-row pass as Fill_Liste_Partenaires, for a whole group.
        For Each DataRowLu As dsSociete1.crmd_societeRow In ds.crmd_societe.Rows
            With DataRowLu
                If .id_groupe = 0 Then
                    .lib_groupe = ""
                End If

                Me.Set_Filter_Row(DataRowLu)
            End With
        Next

        ds.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Computes three flags per row: filtre_mes when the user matches one of the three commercial
    ''' columns, filtre_equipe which stays False here, and filtre_visible from the rules below.
    ''' </summary>
    Public Sub Set_Filter_Row(ByVal p_row As dsSociete1.crmd_societeRow)
        Dim filtre_mes As Boolean
        Dim filtre_equipe As Boolean = False
        Dim filtre_visible As Boolean

        filtre_mes = False
        filtre_visible = False

        ' Les commerciaux voient les sociétés dont ils sont l'un des responsables
        If _oBag.UserInfo.Id_Commercial > 0 Then
            ' Only users with a commercial id above 0 are matched; for others filtre_mes stays
            ' False.
            If p_row.id_commercial = _oBag.UserInfo.Id_Commercial OrElse _
              p_row.id_commercial_2 = _oBag.UserInfo.Id_Commercial OrElse _
              p_row.id_commercial_3 = _oBag.UserInfo.Id_Commercial Then
                filtre_mes = True
            End If
        End If

        ' Visibility order: talk privilege first, then relation types 4, 5 and 6, otherwise only
        ' the user's own companies. Example: without the privilege, a row of relation type 2 whose
        ' id_commercial_3 equals the user's id is visible through filtre_mes.
        If _enTalkOK Then
            filtre_visible = True

        ElseIf p_row.id_type_relation = 6 OrElse _
          p_row.id_type_relation = 4 OrElse _
          p_row.id_type_relation = 5 Then
            filtre_visible = True

        Else
            ' filtre_equipe is always False at this point, so this equals filtre_mes.
            filtre_visible = filtre_equipe Or filtre_mes
        End If

        p_row.filtre_equipe = filtre_equipe
        p_row.filtre_mes = filtre_mes
        p_row.filtre_visible = filtre_visible

    End Sub

    Public Function Get_Lib_Societe(ByVal p_Id_Societe As Integer) As String

        ' Id 0 has its own cached label; other ids are read each time, and a failed read gives an
        ' empty string.
        If p_Id_Societe = 0 Then
            Return Get_Lib_Idem()
        End If

        If _DataSociete.Get_Lib_Societe(p_Id_Societe) = False Then
            Return ""
        Else
            Return _DataSociete.Result_Libelle
        End If

    End Function

    Private Function Get_Lib_Idem() As String

        ' Cached after the first successful read; a failed read returns the still empty cache, so
        ' the next call tries again.
        If _LibIdem.Length <> 0 Then
            Return _LibIdem
        End If

        If _DataSociete.Get_Lib_Societe(0) = False Then
            Return _LibIdem
        End If

        _LibIdem = _DataSociete.Result_Libelle

        Return _LibIdem
    End Function

    Public Function Get_Id_Societe_By_Nom_Domaine(ByVal p_nomDomaine As String) As Integer

        Dim l_Id_Societe As Integer = -1

        ' Tries the web site domain, then the company e-mail domains, then the contacts' e-mail
        ' domains, stopping at the first id other than -1; an empty or null domain gives -1 at
        ' once.
        If String.IsNullOrEmpty(p_nomDomaine) = False Then

            l_Id_Societe = _DataSociete.Get_Id_Societe_By_Nom_Domaine_Site_Web(p_nomDomaine)

            If l_Id_Societe = -1 Then
                l_Id_Societe = _DataSociete.Get_Id_Societe_By_Nom_Domaine_Email(p_nomDomaine)
            End If

            If l_Id_Societe = -1 Then
                l_Id_Societe = _DataSociete.Get_Id_Societe_By_Nom_Domaine_Email_Contacts(p_nomDomaine)
            End If
        End If

        Return l_Id_Societe
    End Function

    Public Sub Fill_Detail_Societe(ByVal ds As dsSociete0, ByVal dsMeta As dsMetaData0, ByVal p_id_societe As Integer)
        Dim DataRow As dsSociete0.crmd_societeRow
        Dim l_Contact_Principal As claElement

        ds.Clear()

        Call _DataSociete.Fill_Detail_Societe(ds, p_id_societe)

        ' L'absence de société n'est pas une erreur fonctionnelle
        If ds.crmd_societe.Rows.Count > 0 Then

            DataRow = ds.crmd_societe.Rows(0)

            With DataRow
                ' A null ERP code becomes an empty string, so the typed property can be read
                ' without a null check.
                If .Iscod_societe_erpNull Then
                    .cod_societe_erp = ""
                End If
            End With


            ' The complement row holds the main contact's id and name, computed here rather than
            ' read with the company.
            Dim l_Row_Complement As dsSociete0.complementRow = ds.complement.NewcomplementRow

            ds.complement.AddcomplementRow(l_Row_Complement)

            l_Contact_Principal = Get_Contact_Principal(p_id_societe)

            l_Row_Complement.id_contact = l_Contact_Principal.Id
            l_Row_Complement.nom_prenom_contact = l_Contact_Principal.Libelle

            ' Accepting changes makes the loaded values the original version, which
            ' Set_Raffraichir_Liste_Personnes later compares with the edits.
            ds.AcceptChanges()
        End If

        ' Lecture des blocs Meta
        Call _AppMeta.Fill_Blocs_Meta_data(dsMeta, p_id_societe)

    End Sub

    ''' <summary>Une nouvelle société (une ligne) et son complément sans contact principal.</summary>
    Public Sub New_Detail_Societe(ByVal ds As dsSociete0, ByVal dsMeta As dsMetaData0)
        ds.Clear()
        ds.crmd_societe.AddNewRow(0, CByte(_Id_env))

        ' The complement row holds contact id 0 and an empty name, so a new detail has the same
        ' two tables as a loaded one.
        Dim l_Row_Complement As dsSociete0.complementRow = ds.complement.NewcomplementRow
        l_Row_Complement.id_contact = 0
        l_Row_Complement.nom_prenom_contact = ""
        ds.complement.AddcomplementRow(l_Row_Complement)

        Call _AppMeta.New_Blocs_Meta_data(dsMeta)
    End Sub

    Public Function Add_Detail_Societe(ByVal ds As dsSociete0, ByVal dsMeta As dsMetaData0) As Boolean

        ' Only row 0 is inserted; any step that fails rolls back and returns False with _ErrorMsg
        ' set.
        Dim DataRow As dsSociete0.crmd_societeRow = ds.crmd_societe.Rows(0)

        Call Raz_Indicateurs()

        Call f_Set_tracabilite_datarow_ADD(DataRow)

        ' The transaction opens after the traceability fields are set, so the soundex, the label
        ' check, the id, the trace and both saves commit or roll back together.
        oDataBase.BeginTransaction()
        'gestion du Soundex pour la société

        If Set_Soundex_Societe(DataRow) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' This runs after Set_Soundex_Societe, which may have replaced an empty label with a
        ' generated one, so the final label is the one checked.
        If Is_Libelle_Societe_Disponible(DataRow) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' Attribution de l'identifiant de la nouvelle société
        DataRow.id_societe = CInt(oDataBase.GetNextId(eSchemaTable.crmd_societe))

        ' Comparing an Integer with Nothing compares it with 0: a zero id means none was
        ' allocated, and the database message is appended to the fixed prefix.
        If DataRow.id_societe = Nothing Then
            _ErrorMsg = CrmSvrResString.MSG_DATA_ADD_RAISON & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If


        ' The addition is traced under the new id before the row itself is saved.
        If _AppModif.Trace_Add(eSchemaTable.crmd_societe, DataRow.id_societe) = False Then
            _ErrorMsg = _AppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' Ends any pending edit on the row, so the save uses its current values.
        DataRow.EndEdit()

        ' Ajout du dataRowelement d'ordre 1
        If _DataSociete.Update_Detail_Societe(ds) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' Ajout des blocs meta
        If _AppMeta.Update_Blocs_Meta_data(dsMeta, DataRow.id_societe) = False Then
            ' The meta blocks are saved under the id allocated above, inside the same transaction.
            _ErrorMsg = _AppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit() = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False

        Else
            Return True
        End If

    End Function

    Public Function Update_Detail_Societe(ByVal ds As dsSociete0, ByVal dsMeta As dsMetaData0) As Boolean

        Dim DataRow As dsSociete0.crmd_societeRow = ds.crmd_societe.Rows(0)
        Dim DataRow_Complement As dsSociete0.complementRow = ds.complement.Rows(0)

        Call Raz_Indicateurs()

        ' Reset on each update, so the flag reflects only this call.
        _RaffraichirListePersonnes = False

        ' Raffraichit la liste si le libellé, le groupe ou le type de relation de la société ont été modifiés
        Call Set_Raffraichir_Liste_Personnes(ds)

        Call f_Set_tracabilite_datarow_UPDATE(DataRow)

        oDataBase.BeginTransaction()

        ' The soundex is computed again from the label, which may have changed; an emptied label
        ' is replaced by a generated one.
        If Set_Soundex_Societe(DataRow) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' Mise à jour du dataRowelement d'ordre 1
        If Update_Detail_Societe_Trace(ds, DataRow.id_societe) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' Mise à jour des blocs meta
        If _AppMeta.Update_Blocs_Meta_data(dsMeta, DataRow.id_societe) = False Then
            _ErrorMsg = _AppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit Then
            Return True

        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

    End Function

    ' Géré.
    Public Function Remove_Societe(ByVal p_id_Societe As Integer) As Boolean
        Dim DataRow As dsSociete0.crmd_societeRow

        Call Raz_Indicateurs()

        ' Works on a fresh copy loaded here, not on a caller's dataset, so only the fields changed
        ' below are pending when the change is traced.
        Dim ds = New dsSociete0
        Dim dataTable = ds.crmd_societe
        dataTable.IdentifyColumns()

        If _DataSociete.Fill_Detail_Societe(ds, p_id_Societe) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If

        DataRow = ds.crmd_societe.Rows(0)

        ' A second cancel is refused before any transaction starts.
        If DataRow.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, CrmSvrResString.MSG_DATA_ALREADY_CANCELLED, "Cette société est déjà annulée.", New String() {})
            Return False
        End If

        ' Cancelling is a logical removal: the row stays in place, flagged annule, taken out of
        ' its group and no longer a favourite.
        DataRow.annule = True
        DataRow.id_groupe = 0
        DataRow.favori = False

        Call f_Set_tracabilite_datarow_UPDATE(DataRow)

        oDataBase.BeginTransaction()

        ' Dependencies are checked inside the transaction; any attached contact, establishment or
        ' opportunity, or a role as competitor or partner, stops the cancel.
        If _Verifier_Dependances(p_id_Societe) = False Then
            oDataBase.Rollback()
            Return False
        End If

        If Update_Detail_Societe_Trace(ds, p_id_Societe) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' The company's meta data is removed by its key in the same transaction.
        If _AppMeta.Remove_Meta_data_ByCle(p_id_Societe) = False Then
            _ErrorMsg = _AppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' On annule aussi toutes les filiales rattachées à cette société
        If _Delete_Filiales(p_id_Societe) = False Then
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit Then
            Return True

        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

    End Function

    ' Géré.
    Public Function UnRemove_Societe(ByVal p_id_Societe As Integer) As Boolean
        Dim DataRow As dsSociete0.crmd_societeRow

        Call Raz_Indicateurs()

        Dim ds = New dsSociete0

        ds.crmd_societe.IdentifyColumns()

        If _DataSociete.Fill_Detail_Societe(ds, p_id_Societe) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If

        DataRow = ds.crmd_societe.Rows(0)

        ' Only a cancelled company can be restored; other companies are refused before any write.
        If DataRow.annule = False Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, CrmSvrResString.MSG_DATA_NOT_ALREADY_CANCELLED, "Cette société n'est pas annulée.", New String() {})
            Return False
        End If

        DataRow.annule = False
        ' The group is cleared again, so a restored company starts with no group; favori is left
        ' as it is.
        DataRow.id_groupe = 0

        Call f_Set_tracabilite_datarow_UPDATE(DataRow)

        oDataBase.BeginTransaction()

        ' Mise à jour du dataRowelement d'ordre 1
        If Update_Detail_Societe_Trace(ds, p_id_Societe) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' The meta step of Remove_Societe, done the other way round, inside the same transaction.
        If _AppMeta.UnRemove_Meta_data_ByCle(p_id_Societe) = False Then
            _ErrorMsg = _AppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If oDataBase.Commit Then
            Return True

        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

    End Function

    ' Géré.
    Public Function Update_Type_Relation(ByVal p_id_societe As Integer, _
                                               ByVal p_id_TypeRelation As Integer) As Boolean

        ' Each single-column update goes through Update_Column with the typed column's name, so it
        ' is traced and saved in its own transaction.
        Return Update_Column(p_id_societe, CrmdSociete.Col.id_type_relation.Name, p_id_TypeRelation)

    End Function

    ' Géré.
    Public Function Update_Code_ERP(ByVal p_id_societe As Integer, _
                                          ByVal p_code_ERP As String) As Boolean

        Return Update_Column(p_id_societe, CrmdSociete.Col.cod_societe_erp.Name, p_code_ERP)

    End Function

    ' Géré.
    Public Function Update_Groupe(ByVal p_id_societe As Integer, _
                                        ByVal p_id_groupe As Integer) As Boolean

        Return Update_Column(p_id_societe, CrmdSociete.Col.id_groupe.Name, p_id_groupe)

    End Function

    ' Modifie le champ "date_consultation".
    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)
        ' This write is neither traced nor run inside a transaction of this class.
        _Data_Generique.Update_Date_consultation(eSchemaTable.crmd_societe, p_Id_cle)
    End Sub

    ' Non géré.
    Public Function Get_Element_Societe(ByVal p_Id_Societe As Integer) As claElementSociete
        Return _DataSociete.Get_Element_Societe(p_Id_Societe)
    End Function

    ' Retourne le code pays le l'ID passé en paramètre.
    Public Function Get_Cod_Pays(ByVal ds As dsSociete1, ByVal Id_Societe As Integer) As String
        ' Looks in a list dataset that is already loaded, not in the database; FindByid_societe
        ' needs that table to be keyed on id_societe. An id of 0 or less, or an id not found,
        ' gives an empty string.
        If Id_Societe <= 0 Then
            Return ""
        End If

        Dim DataRowLu As dsSociete1.crmd_societeRow = ds.crmd_societe.FindByid_societe(Id_Societe)

        If DataRowLu Is Nothing Then
            Return ""
        End If

        Return DataRowLu.cod_pays
    End Function

    ' Retourne le contact principal d'une société (renvoie une chaîne vide si pas de contact principal).
    Public Function Get_Contact_Principal(ByVal id_Societe As Integer) As claElement
        'Avec la version 7.2, on utilise le champs id_contact_principal
        If _DataContact.Get_Contact_Principal(id_Societe) = True Then
            ' Result_Id equal to Nothing means 0: the read worked but no main contact is set, so
            ' the element gets id 0 and the name from Get_Nom_Prenom.
            If _DataContact.Result_Id <> Nothing Then
                Return New claElement(_DataContact.Result_Id, _DataContact.Result_Nom_Prenom, False)
            Else
                Return New claElement(0, Get_Nom_Prenom, False)
            End If
        Else
            ' A failed read gives id 0 and an empty name.
            Return New claElement(0, "", False)
        End If
    End Function

    ' Retourne le type de relation d'une personne morale
    Public Function Get_Type_Relation(ByVal p_Id_Societe As Integer) As eSchemaTypeRelation
        Dim l_Id_Type_Relation As Integer = 0
        Dim l_Type_Relation As eSchemaTypeRelation

        ' If the read fails, the id stays 0 and is parsed like any other value.
        If _DataSociete.Get_Type_Relation(p_Id_Societe) Then
            l_Id_Type_Relation = _DataSociete.Result_Id
        End If

        ' The id is parsed from its decimal text; if parsing fails, the enum's default value is
        ' returned.
        If [Enum].TryParse(Of eSchemaTypeRelation)(CStr(l_Id_Type_Relation), l_Type_Relation) = False Then
            l_Type_Relation = Nothing
        End If

        Return l_Type_Relation
    End Function

    Public Function Get_Societe_By_CodeERP(ByVal p_cod_societe_erp As String, ByRef p_Id_Societe As Integer, ByRef p_Annule As Boolean) As Boolean
        Return _DataSociete.Get_Societe_By_CodeERP(_Id_env, p_cod_societe_erp, p_Id_Societe, p_Annule)
    End Function

#End Region

#Region "Méthodes Privées"

    Private Sub Raz_Indicateurs()
        Call f_Raz_indicateurs()
    End Sub

    ' Met à jour un rowelement de table.
    Private Function Update_Column(ByVal p_Id_Societe As Integer, _
                                        ByVal ChmpNameToUpdate As String, _
                                        ByVal p_NewValue As Object) As Boolean
        ' Loads the company again, sets one column by name, traces the change and saves it in a
        ' transaction of its own.
        Dim DataRowLu As dsSociete0.crmd_societeRow
        ' Pour que la table soit en mode IdentifyColumns
        Dim ds As New dsSociete0
        Dim dtLu As dsSociete0.crmd_societeDataTable = ds.crmd_societe

        dtLu.IdentifyColumns()

        If _DataSociete.Fill_Detail_Societe(ds, p_Id_Societe) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If

        DataRowLu = ds.crmd_societe.Rows(0)
        ' The value is set through the untyped indexer, so it must suit the column's type; because
        ' only one column changes, the traced changes hold only this field.
        DataRowLu(ChmpNameToUpdate) = p_NewValue

        ' Tracabilité
        Call f_Set_tracabilite_datarow_UPDATE(DataRowLu)

        oDataBase.BeginTransaction()

        If Update_Detail_Societe_Trace(ds, p_Id_Societe) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            oDataBase.Rollback()
            Return False

        ElseIf oDataBase.Commit Then
            Return True

        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

    End Function

    ' Trace les modifications puis met à jour la société en base.
    Private Function Update_Detail_Societe_Trace(ByVal ds As dsSociete0, ByVal p_Id_Societe As Integer) As Boolean

        ' Changes are extracted before the save, while the row still holds both its original and
        ' current values.
        If _AppModif.Extract_Changes(ds, eSchemaTable.crmd_societe, p_Id_Societe, ds.crmd_societe.TableName, "") = False Then
            _ErrorMsg = _AppModif.ErrorMsg
            Return False
        End If

        If _DataSociete.Update_Detail_Societe(ds) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If

        Return True

    End Function

    Private Sub Set_Raffraichir_Liste_Personnes(ByVal ds As dsSociete0)
        Dim DataRow_Ordre1 As dsSociete0.crmd_societeRow = ds.crmd_societe.Rows(0)

        ' A row with no original version, such as a new one, never sets the flag. Example: a label
        ' changed from A to B sets it, and so does a group changed from 3 to 0.
        If DataRow_Ordre1.HasVersion(DataRowVersion.Original) Then
            If (DataRow_Ordre1(ds.crmd_societe.lib_societeColumn.ColumnName, DataRowVersion.Original) <> DataRow_Ordre1.lib_societe) OrElse _
              (DataRow_Ordre1(ds.crmd_societe.id_groupeColumn.ColumnName, DataRowVersion.Original) <> DataRow_Ordre1.id_groupe) OrElse _
              (DataRow_Ordre1(ds.crmd_societe.id_type_relationColumn.ColumnName, DataRowVersion.Original) <> DataRow_Ordre1.id_type_relation) Then

                _RaffraichirListePersonnes = True
            End If
        End If

    End Sub

    ' Si le libellé de la société est vide, on lui attribue un libellé par défaut
    ' suivi du premier numéro d'ordre libre, puis on calcule le soundex.
    Private Function Set_Soundex_Societe(ByVal DataRow As dsSociete0.crmd_societeRow) As Boolean
        Const Suffixe As String = "_Legacy"
        Dim l_Existing_Id_Societe As Integer = 1
        Dim i As Integer = 0

        If DataRow.lib_societe.Trim().Length = 0 Then
            ' The counter starts at 1, so the loop runs at least once and tries suffixes 1, 2 and
            ' so on until the lookup finds no id. Example, with the default text: if
            ' Société_Legacy1 exists as id 42 and Société_Legacy2 is free, the label becomes
            ' Société_Legacy2.
            Do While l_Existing_Id_Societe > 0
                i += 1
                DataRow.lib_societe = Loc.GetText(Asy.IdRes, CrmSvrResString.MSG_DATA_OPPORT_ADD_LIB_COPIE, "Société", New String() {}) & Suffixe & i.ToString

                ' A failed lookup stops here with the data layer's message and leaves the last
                ' tried label on the row.
                If _DataSociete.GetId_ByLibelle(DataRow.lib_societe) = False Then
                    _ErrorMsg = _DataSociete.ErrorMsg
                    Return False
                End If

                l_Existing_Id_Societe = _DataSociete.Result_Id
            Loop
        End If

        ' The soundex column's MaxLength is passed, so the computed code is sized to that column.
        DataRow.soundex = _oSoundex.CalcSpellingSoundex(DataRow.lib_societe, DataRow.crmd_societeTable.soundexColumn.MaxLength)

        Return True
    End Function

    ' Méthode permettant de savoir si le nom de société existe déjà.
    Private Function Is_Libelle_Societe_Disponible(ByVal DataRow As dsSociete0.crmd_societeRow) As Boolean

        If _DataSociete.GetId_ByLibelle(DataRow.lib_societe) = False Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If

        ' No id found (0 or less) means the label is free; finding the row's own id also counts as
        ' free, so a company can keep its label.
        If _DataSociete.Result_Id <= 0 Then
            Return True
        End If

        If _DataSociete.Result_Id = DataRow.id_societe Then
            Return True
        End If

        _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_LIBELLE_EXISTE", "La société {0} existe déjà.", New String() {DataRow.lib_societe})
        Return False

    End Function

    ''' <summary>
    ''' Fonctionne à condition de ne pas changer d'id_fiche entre deux appels successifs !
    ''' </summary>
    Private Function Get_Nom_Prenom() As String

        ' Only a non-empty name is cached, so an empty result is read again on the next call.
        If _LibIdem_NomPrenomDeLaFiche.Length = 0 Then
            If _DataContact.GetNom_ByIdContact(Nothing) = False Then
                Return ""
            End If

            _LibIdem_NomPrenomDeLaFiche = _DataContact.Result_Nom_Prenom
        End If

        Return _LibIdem_NomPrenomDeLaFiche

    End Function

    ' Supprime toutes les filiales de la societe p_id_Societe (annulation temporaire).
    Private Function _Delete_Filiales(ByVal p_id_Societe As Integer) As Boolean

        Dim Id_Filiales As New dsFiliale1

        ' The local copy only tests whether the data object exists; once created, it is kept in
        ' _DataFiliale.
        Dim l_DataFiliale = _DataFiliale

        If l_DataFiliale Is Nothing Then
            _DataFiliale = New claDataFiliale(CByte(_Id_env), _oBag.UserInfo, oDataBase)

        End If

        ' Reads the subsidiaries attached to the company; each one is traced as a logical removal
        ' before it is removed.
        _DataFiliale.Fill_Liste_Filiale(Id_Filiales, p_id_Societe)

        For Each dataRowLu As dsFiliale1.crmd_filialeRow In Id_Filiales.crmd_filiale.Rows

            If _AppModif.Trace_Logical_Remove(eSchemaTable.crmd_filiale, dataRowLu.id_filiale) = False Then
                _ErrorMsg = _AppModif.ErrorMsg
                oDataBase.Rollback()
                Return False
            End If

            If _DataFiliale.Remove_Filiale(dataRowLu.id_filiale) = False Then
                _ErrorMsg = _DataFiliale.ErrorMsg
                oDataBase.Rollback()
                Return False
            End If

        Next

        Return True

    End Function

    ' Vérifie qu'aucun contact, établissement ou opportunité n'est encore rattaché à la société.
    Private Function _Verifier_Dependances(ByVal p_id_Societe As Integer) As Boolean
        ' Each kind of dependency is counted in turn, and the first non-zero count stops the
        ' check: a singular message for 1, otherwise a message holding the count.
        Dim l_Count As Integer

        ' Contacts
        If _DataContact.Count_ByIdSociete(p_id_Societe) = False Then
            _ErrorMsg = _DataContact.ErrorMsg
            Return False
        End If

        l_Count = _DataContact.Result_Count

        If l_Count = 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_CONTACT", "Un contact est rattaché à cette société.", New String() {})
            Return False
        End If

        ' Reached only when the count isn't 1, so this fires for 2 or more.
        If l_Count > 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_CONTACTS", "{0} contacts sont rattachés à cette société.", New String() {l_Count.ToString})
            Return False
        End If

        ' Etablissements
        If _DataEtablis Is Nothing Then
            _DataEtablis = New claDataEtablis(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        End If

        If _DataEtablis.Count_ByIdSociete(p_id_Societe) = False Then
            _ErrorMsg = _DataEtablis.ErrorMsg
            Return False
        End If

        l_Count = _DataEtablis.Result_Count

        If l_Count = 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_ETABLIS", "Un établissement est rattaché à cette société.", New String() {})
            Return False
        End If

        If l_Count > 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_ETABLISS", "{0} établissements sont rattachés à cette société.", New String() {l_Count.ToString})
            Return False
        End If

        ' Opportunités
        If _DataOpport Is Nothing Then
            _DataOpport = New claDataOpport(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        End If

        If _DataOpport.Count_ByIdSociete(p_id_Societe) = False Then
            _ErrorMsg = _DataOpport.ErrorMsg
            Return False
        End If

        l_Count = _DataOpport.Result_Count

        If l_Count = 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORT", "Une opportunité est rattachée à cette société.", New String() {})
            Return False
        End If

        If l_Count > 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORTS", "{0} opportunités sont rattachées à cette société.", New String() {l_Count.ToString})
            Return False
        End If

        ' Opportunités où la société est concurrente
        If _DataOpportConc Is Nothing Then
            ' Built without user info, unlike the contact, establishment and opportunity objects.
            _DataOpportConc = New claDataOpportConc(CByte(_Id_env), oDataBase)
        End If

        If _DataOpportConc.Count_BySociete(p_id_Societe) = False Then
            _ErrorMsg = _DataOpportConc.ErrorMsg
            Return False
        End If

        l_Count = _DataOpportConc.Result_Count

        If l_Count = 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORT_CONC", "Cette société est concurrente sur une opportunité.", New String() {})
            Return False
        End If

        If l_Count > 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORTS_CONC", "Cette société est concurrente sur {0} opportunités.", New String() {l_Count.ToString})
            Return False
        End If

        ' Opportunités où la société est partenaire
        If _DataOpportPart Is Nothing Then
            _DataOpportPart = New claDataOpportPart(CByte(_Id_env), oDataBase)
        End If

        If Not _DataOpportPart.Count_BySociete(p_id_Societe) Then
            _ErrorMsg = _DataOpportPart.ErrorMsg
            Return False
        End If

        l_Count = _DataOpportPart.Result_Count

        If l_Count = 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORT_PART", "Cette société est partenaire sur une opportunité.", New String() {})
            Return False
        End If

        If l_Count > 1 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MSG_DATA_SOCIETE_REMOVE_OPPORTS_PART", "Cette société est partenaire sur {0} opportunités.", New String() {l_Count.ToString})
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Méthodes de gestion de la liste"

    Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount
        ' The parameters are prepared as for Fill_Liste, but only a count is asked for, with no
        ' dataset; the number comes back in Result_Count.
        _MajListeParam(dt_Champs)
        _DataSociete.Fill_Liste_Parametrable_Societes(Nothing, eDemandeRequeteSQL.COUNT_SELECT)
        Return _DataSociete.Result_Count

    End Function

    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste
        Dim ColonneAModifier As Boolean = False, GroupeAModifier As Boolean = False, PotentielAModifier As Boolean = False, StatutAModifier As Boolean = False
        Dim DataRowLu As DataRow

        _MajListeParam(dt_Champs)

        _DataSociete.Fill_Liste_Parametrable_Societes(ds_Liste, p_Demande_Requete)

        ' Only a full select gets the label columns and the key; other request kinds return right
        ' after the read.
        If p_Demande_Requete <> eDemandeRequeteSQL.FULL_SELECT Then
            Exit Sub
        End If

        ' A label column the user didn't pick is added and filled from the cache, using the id
        ' column that _MajListeParam always requests. Example: if potentiel isn't checked, a
        ' potentiel column is added and each row's fk_potentiel is turned into its label.
        If dt_Champs.FieldChecked(CrmSocieteColumn.type_relation) = False Then
            GroupeAModifier = True
            ColonneAModifier = True
            ds_Liste.Tables(0).Columns.Add(CrmSocieteColumn.type_relation)
        End If

        If dt_Champs.FieldChecked(CrmSocieteColumn.potentiel) = False Then
            PotentielAModifier = True
            ColonneAModifier = True
            ds_Liste.Tables(0).Columns.Add(CrmSocieteColumn.potentiel)
        End If

        If dt_Champs.FieldChecked(CrmSocieteColumn.statut_geocodage) = False Then
            StatutAModifier = True
            ColonneAModifier = True
            ds_Liste.Tables(0).Columns.Add(CrmSocieteColumn.statut_geocodage)
        End If

        ' One pass over the rows fills every added column.
        If ColonneAModifier Then
            For Each DataRowLu In ds_Liste.Tables(0).Rows
                If GroupeAModifier Then
                    DataRowLu(CrmSocieteColumn.type_relation) = _AppCache.LibFix_TypeRelation(CInt(DataRowLu(CrmSocieteColumn.id_type_relation)))
                End If

                If PotentielAModifier Then
                    DataRowLu(CrmSocieteColumn.potentiel) = _AppCache.LibFix_potentiel(CInt(DataRowLu(CrmSocieteColumn.fk_potentiel)))
                End If

                If StatutAModifier Then
                    DataRowLu(CrmSocieteColumn.statut_geocodage) = _AppCache.LibFix_StatutGeocod(CInt(DataRowLu(CrmSocieteColumn.i_statut_geocodage)))
                End If
            Next
        End If

        ' The list table is keyed on id_societe when that column came back.
        If ds_Liste.Tables(0).Columns.Contains(CrmSocieteColumn.id_societe) Then
            Dim ColPrimKey(1) As DataColumn
            ColPrimKey(0) = ds_Liste.Tables(0).Columns(CrmSocieteColumn.id_societe)
            ds_Liste.Tables(0).PrimaryKey = ColPrimKey
        End If

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    ''' <summary>
    ''' Forces the id and code columns that Fill_Liste and its row pass read, adds columns that
    ''' depend on the user's choices, then passes the columns and list parameters to the data layer;
    ''' it runs before every list request.
    ''' </summary>
    Private Sub _MajListeParam(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable)
        dt_Champs.RequireField(CrmSocieteColumn.id_societe)
        dt_Champs.RequireField(CrmSocieteColumn.id_type_relation)
        dt_Champs.RequireField(CrmSocieteColumn.fk_potentiel)
        dt_Champs.RequireField(CrmSocieteColumn.i_statut_geocodage)
        dt_Champs.RequireField(CrmSocieteColumn.favori)

        'Colonnes pouvant dépendre de l'utilisateur
        If dt_Champs.FieldChecked(CrmSocieteColumn.id_type_relation) Then
            ' Picking the relation type also brings in i_commer_pref.
            dt_Champs.RequireField(CrmSocieteColumn.i_commer_pref)
        End If

        If dt_Champs.FieldChecked(CrmSocieteColumn.groupe_attache) Then
            dt_Champs.RequireField(CrmSocieteColumn.group_id)
        End If

        If dt_Champs.FieldChecked(CrmSocieteColumn.statut_geocodage) Then
            dt_Champs.RequireField(CrmSocieteColumn.i_statut_geocodage)
        End If

        'Envoi des paramètres de la requête à la couche Data
        With _DataSociete
            ' These are set on the data object before each list request, so later changes to the
            ' properties take effect on the next Get_RowCount or Fill_Liste.
            .dt_Champs = dt_Champs
            .ListeParam_Filtre = _Filtre_DataBase
            .ListeParam_InclureAnnules = _inclure_annules
            .ListeParam_Id_Societe = _Id_Unique
        End With

    End Sub

#End Region

    ''' <summary>
    ''' Construit une condition de filtre soundex, ainsi que des autres filtres d'autocompletion (%, ... %, _régionale)
    ''' </summary>
    Public Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex

        Dim sw_filtre As String = String.Empty
        Dim i_Num_Id As Integer

        ' After '#', a number gives an id filter, and other text longer than one character
        ' searches the soundex column. Example: '#12' fails this test because '12' parses, and
        ' gives id_societe =12; '#ab' gives upper(soundex) LIKE '%B%', since the first two
        ' characters are dropped.
        If p_Texte_saisi.StartsWith("#") AndAlso p_Texte_saisi.Length > 2 AndAlso Not Integer.TryParse(p_Texte_saisi.Substring(1), i_Num_Id) Then
            SqlTools.addAnd(sw_filtre, String.Format(" upper(soundex) LIKE '%{0}%'", p_Texte_saisi.Substring(2).ToUpper.Replace("'", "''")))

        ElseIf p_Texte_saisi.StartsWith("#") AndAlso p_Texte_saisi.Length > 1 Then
            ' '#x' also lands here because its length is 2: the parse fails and the filter becomes
            ' id_societe =-1.
            i_Num_Id = -1
            If Integer.TryParse(p_Texte_saisi.Substring(1), i_Num_Id) = False Then
                i_Num_Id = -1
            End If
            SqlTools.addAnd(sw_filtre, String.Format(" id_societe ={0}", i_Num_Id))

        Else
            'Construction d'un filtre SQL LIKE formaté correctement
            SqlTools.addLikeMidFilter(sw_filtre, p_oSoundex.Ref_Exactly, p_Nom_colonne_soundex)
            ' The three soundex references are each added by addLikeMidFilter; a lone '#' also
            ' ends up in this branch.
            SqlTools.addLikeMidFilter(sw_filtre, p_oSoundex.Ref_Spelling, "soundex")
            SqlTools.addLikeMidFilter(sw_filtre, p_oSoundex.Ref_Soundex, "soundex")

        End If

        Return sw_filtre

    End Function

End Class
