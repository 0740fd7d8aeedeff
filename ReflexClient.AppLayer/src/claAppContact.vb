' Application-layer logic for contacts: it loads contact lists and detail datasets, and creates,
' updates, logically removes and restores a contact, each write inside one database transaction. A
' write first resets the result flags, then stamps the row through the inherited traceability
' helpers, opens the transaction and runs checks and side updates in a fixed order. Any failure
' rolls back and returns False with _ErrorMsg set. The "principal" flags of other contacts are
' kept in step, changes are logged through claAppModif, and the interactive metadata blocks go
' through claAppMeta. For parameterised lists, the IAppListeParam properties only store values,
' and Setup_ListeParam copies them into claDataContact before every query.
#Region "Imports"
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
#End Region

Partial Public Class claAppContact
    Inherits claAppRoot
    Implements IAppListeParam

#Region "Constructeur"
    ''' <summary>
    ''' Builds the helpers that share this instance's environment id, user and database.
    ''' _oDataOpport starts as Nothing and the opportunity, competitor and partner data objects are
    ''' only created when a removal needs them.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag)
        MyBase.New(p_Bag)
        _oAppModif = New claAppModif
        _oAppCache = New claAppCache(_Id_env, p_Bag.UserInfo, False)
        _oAppMeta = New claAppMeta(_oBag, eSchemaTable.crmd_contact)
        _oDataContact = New claDataContact(_Id_env, _oBag.UserInfo, oDataBase)
        ' The recent and new date thresholds are copied once from the user's global settings, so
        ' later changes to those settings do not reach this instance.
        _oDataContact.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        _oDataContact.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau
        _oDataOpport = Nothing
        _oDataGene_Fiche = New claDataGenerique(_Id_env, oDataBase)
        _oSoundexEX = New claSoundex
        ' Read once here; Set_Filter_Row uses it to make every row visible to users with this
        ' privilege.
        _Acces_Non_Commercial = _oBag.UserInfo.Privilege.Get(ePrivilege.Acces_Non_Commercial)
        _Recherche_Demandee = False
        ' Exposed through Tables_Liees as the tables this contact list is linked to: société,
        ' opportunity and établissement.
        _Tables_Liees.Add(eSchemaTable.crmd_societe)
        _Tables_Liees.Add(eSchemaTable.crmd_opport)
        _Tables_Liees.Add(eSchemaTable.crmd_etablissement)
    End Sub
#End Region

#Region "Variables privées"
    Private _oAppModif As claAppModif
    Private _oAppCache As claAppCache
    Private _oAppMeta As claAppMeta

    Private _oDataContact As claDataContact
    Private _oDataOpport As claDataOpport
    Private _oDataOpportPart As claDataOpportPart
    Private _oDataOpportConc As claDataOpportConc

    Private _oDataGene_Fiche As claDataGenerique
    Private _oSoundexEX As claSoundex

    ''' <summary>
    ''' Each write method resets the three result flags below and then sets them, so the caller must
    ''' read them after the call and before the next write.
    ''' </summary>
    Private _Acces_Non_Commercial As Boolean
    Private _Recherche_Demandee As Boolean
    Private _Contact_Principal_est_remplace As Boolean = False
    Private _Raffraichir_Liste_Personnes As Boolean = False
    Private _Table_Societe_est_modifiee As Boolean = False
    Private _InclureAnnules As Boolean = False
    ''' <summary>
    ''' Passed to the data layer as ListeParam_Id_Contact by Setup_ListeParam; the list query
    ''' receives -1 unless a caller sets another value.
    ''' </summary>
    Private _Id_Unique As Integer = -1
    ''' <summary>
    ''' Unlike the other list settings, Filtre_DataSet is only stored here and is never handed to
    ''' claDataContact by Setup_ListeParam.
    ''' </summary>
    Private _Filter_DataBase As String = ""
    Private _Filter_DataSet As String = ""
    Private _Tables_Liees As New List(Of eSchemaTable)
    Private _ListeParam_Select As String = ""

#End Region


#Region "Variables publiques"
    Public Property AppMeta As claAppMeta
        Get
            Return _oAppMeta
        End Get
        Set(value As claAppMeta)
            _oAppMeta = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the last SQL text reported by the data layer, or an empty string if it does not
    ''' exist.
    ''' </summary>
    Public ReadOnly Property LastRequest As String Implements IAppListeParam.LastRequest
        Get
            If Not _oDataContact Is Nothing Then
                Return _oDataContact.LastRequest
            End If
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Contact_principal_est_remplace As Boolean
        Get
            Return _Contact_Principal_est_remplace
        End Get
    End Property

    Public ReadOnly Property Table_Societe_est_modifiee As Boolean
        Get
            Return _Table_Societe_est_modifiee
        End Get
    End Property

    Public ReadOnly Property Raffraichir_Liste_Personnes As Boolean
        Get
            Return _Raffraichir_Liste_Personnes
        End Get
    End Property

    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return cCrmd_Contact_Prefix
        End Get
    End Property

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
            Return _Filter_DataBase
        End Get
        Set(value As String)
            _Filter_DataBase = value
        End Set
    End Property

    Public Property Filtre_DataSet As String Implements IAppListeParam.Filtre_DataSet
        Get
            Return _Filter_DataSet
        End Get
        Set(value As String)
            _Filter_DataSet = value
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
    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Get
            Return _Id_Unique
        End Get
        Set(value As Integer)
            _Id_Unique = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so a caller that adds to it changes the linked tables of this
    ''' instance.
    ''' </summary>
    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _Tables_Liees
        End Get
    End Property
#End Region

#Region "Getions des liste de personnes"
    ''' <summary>
    ''' Renseigne la table des contacts
    ''' </summary>
    ''' <param name="ds">La table des contacts</param>
    Public Sub Fill_Liste_Contacts(ByVal ds As dsContact1)
        ' Clearing first keeps rows from an earlier load from mixing with the new result.
        ds.Clear()
        _oDataContact.Fill_Liste_Contacts(ds)
        ' The relation label and the three filter flags are computed client-side for every loaded
        ' row.
        For Each x As dsContact1.crmd_contactRow In ds.crmd_contact.Rows
            x.lib_type_relation = _oAppCache.LibFix_TypeRelation(x.id_type_relation)
            Set_Filter_Row(x)
        Next
        ' AcceptChanges marks the computed columns as unchanged, so they never show up as pending
        ' edits of the loaded rows.
        ds.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Renseigne les propriétés de filtage d'un row
    ''' </summary>
    ''' <param name="p_row">Le datarow d'un contact</param>
    Public Sub Set_Filter_Row(ByVal p_row As dsContact1.crmd_contactRow)
        ' Is_Filter_Equipe is not set anywhere else in the method, so the team flag is written as
        ' False.
        Dim Is_Filter_Equipe As Boolean = False
        Dim Is_Filter_Moi As Boolean = False
        Dim Is_Filter_Visible As Boolean = False
        'Filtre moi
        If _oBag.UserInfo.Id_Commercial > 0 Then
            ' The plain Or evaluates all three comparisons; a match on any one of the three
            ' commercial columns is enough. Example: a user with commercial 12 and a row with
            ' id_commercial_2 = 12 gives filtre_mes True. The outer test on Id_Commercial > 0
            ' keeps a user with id 0 from matching rows whose commercial columns are 0.
            If p_row.id_commercial = _oBag.UserInfo.Id_Commercial Or p_row.id_commercial_2 = _oBag.UserInfo.Id_Commercial Or p_row.id_commercial_3 = _oBag.UserInfo.Id_Commercial Then
                Is_Filter_Moi = True
            End If
        End If
        'filtre visible
        If _Acces_Non_Commercial Then
            ' With the non-commercial access privilege every row is visible, whoever its
            ' commercials are.
            Is_Filter_Visible = True
        Else
            ' Without the privilege a row is visible only through the team or "mine" flag.
            Is_Filter_Visible = Is_Filter_Equipe Or Is_Filter_Moi
        End If
        p_row.filtre_equipe = Is_Filter_Equipe
        p_row.filtre_mes = Is_Filter_Moi
        p_row.filtre_visible = Is_Filter_Visible

    End Sub

    ''' <summary>
    ''' Renseigne les tables de detail orientées "client"
    ''' </summary>
    ''' <param name="ds">Le dataset de structure client</param>
    ''' <param name="dsMeta">Le dataset de structure meta</param>
    ''' <param name="p_id_contact">L'identifiant contact à renseigner</param>
    Public Sub Fill_Detail_Contact(ByVal ds As dsContact0, ByVal dsMeta As dsMetaData0, ByVal p_id_contact As Integer)
        ' The contact dataset is cleared before the fill, while the metadata dataset is handed to
        ' claAppMeta without being cleared here.
        ds.Clear()
        _oDataContact.Fill_Detail_Contact(ds, p_id_contact)
        _oAppMeta.Fill_Blocs_Meta_data(dsMeta, p_id_contact)
    End Sub

    ''' <summary>
    ''' Créer un nouveau contact dans la bdd
    ''' </summary>
    ''' <param name="ds">Le détail du contact</param>
    ''' <param name="dsMeta">Les propriété de l'objet intercatif du contact</param>
    Public Sub New_Detail_Contact(ByVal ds As dsContact0, ByVal dsMeta As dsMetaData0)
        ' The new row gets contact id 0 and the current environment; Add_Detail_Contact replaces
        ' the id with one taken from the database sequence.
        ds.Clear()
        ds.crmd_contact.AddNewRow(0, _Id_env)
        _oAppMeta.New_Blocs_Meta_data(dsMeta)
    End Sub

    ''' <summary>
    ''' Mettre à jour un contact
    ''' </summary>
    ''' <param name="ds">Le détail du contact</param>
    ''' <param name="dsMeta">Les propriétés de l'objet interactif</param>
    ''' <returns>True si mis a jour avec succés</returns>
    Public Function Update_Detail_Contact(ByVal ds As dsContact0, ByVal dsMeta As dsMetaData0) As Boolean
        Dim RowContact As dsContact0.crmd_contactRow
        ' Every detail write works on the first row of crmd_contact only, so the dataset must hold
        ' exactly the one contact being saved.
        RowContact = CType(ds.crmd_contact.Rows(0), dsContact0.crmd_contactRow)
        ' Flags are reset before any work, so after a failed call they only reflect the steps done
        ' before the failure.
        f_Raz_indicateurs()
        _Contact_Principal_est_remplace = False
        _Table_Societe_est_modifiee = False
        _Raffraichir_Liste_Personnes = False
        ' This runs before the row is saved, while the Original version still holds the loaded
        ' values it needs for its comparison.
        RowContact_RaffraichirListe(ds)
        f_Set_tracabilite_datarow_UPDATE(RowContact)
        ' From here on every failure path calls Rollback before returning, so a partial update of
        ' principals or trace entries is never committed.
        oDataBase.BeginTransaction()
        ' Fills a blank name with a generated unique one and recomputes the soundex before
        ' anything is written.
        If Not RowContact_Controle_Nom(RowContact) Then
            oDataBase.Rollback()
            Return False
        End If
        ' The société principal is handled before the établissement principal, and both run before
        ' the contact row itself is written by the trace step.
        If Detail_Met_A_Jour_les_responsables(ds) Then
        Else
            oDataBase.Rollback()
            Return False
        End If
        If Detail_Met_A_Jour_les_principaux(ds) Then
        Else
            oDataBase.Rollback()
            Return False
        End If
        ' Logs the column changes of the row and then writes it, inside the same transaction as
        ' the principal changes.
        If Detail_Met_A_Jour_Tracabilite_UPDATE(ds, RowContact.id_contact) Then
        Else
            oDataBase.Rollback()
            Return False
        End If
        'Media
        If _oAppMeta.Update_Blocs_Meta_data(dsMeta, RowContact.id_contact) Then
        Else
            ' Only the metadata and commit failures copy an error here; the earlier helpers set
            ' _ErrorMsg themselves.
            _ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        ' A failed commit returns False without a Rollback call.
        If oDataBase.Commit() Then
        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Créer le contact dans la bdd (son identifiant est attribué ici)
    ''' </summary>
    ''' <param name="ds">Le détail du contact</param>
    ''' <param name="dsMeta">Les propriétés de l'objet interactif</param>
    ''' <returns>True si créé avec succés</returns>
    Public Function Add_Detail_Contact(ByVal ds As dsContact0, ByVal dsMeta As dsMetaData0) As Boolean
        Dim RowContact As dsContact0.crmd_contactRow
        RowContact = CType(ds.crmd_contact.Rows(0), dsContact0.crmd_contactRow)
        f_Raz_indicateurs()
        _Contact_Principal_est_remplace = False
        _Table_Societe_est_modifiee = False
        ' A new contact always asks the caller to refresh the person lists, unlike an update,
        ' which only asks when a listed field changed.
        _Raffraichir_Liste_Personnes = True
        f_Set_tracabilite_datarow_ADD(RowContact)
        oDataBase.BeginTransaction()
        If Not RowContact_Controle_Nom(RowContact) Then
            oDataBase.Rollback()
            Return False
        End If
        ' The id is taken from the database sequence inside the transaction, after the name check,
        ' so a rejected name uses up no id.
        RowContact.id_contact = CInt(oDataBase.GetNextId(eSchemaTable.crmd_contact))
        ' A returned id of 0 is treated as the sequence call failing.
        If RowContact.id_contact = 0 Then
            _ErrorMsg = oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        ' The creation is logged as one add entry instead of a column-by-column diff as in an
        ' update.
        If Not _oAppModif.Trace_Add(eSchemaTable.crmd_contact, RowContact.id_contact) Then
            _ErrorMsg = _oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        ' OrElse skips the établissement step when the société step fails; for a new row both
        ' helpers see no Original version, so the original société and établissement count as 0
        ' and the principal flags as False.
        If Not Detail_Met_A_Jour_les_responsables(ds) OrElse Not Detail_Met_A_Jour_les_principaux(ds) Then
            oDataBase.Rollback()
            Return False
        End If
        ' Writes the row directly, since the add trace was already logged above.
        If Not _oDataContact.Update_Detail_Contact(ds) Then
            _ErrorMsg = _oDataContact.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        'Media
        If Not _oAppMeta.Update_Blocs_Meta_data(dsMeta, RowContact.id_contact) Then
            _ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        ' As in the update, a failed commit returns without calling Rollback.
        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Suppression logique d'un contact
    ''' </summary>
    ''' <param name="p_id_Contact">L'identifiant du contact</param>
    Public Function Remove_Contact(ByVal p_id_Contact As Integer) As Boolean
        Dim ds As dsContact0
        Dim rowContact As dsContact0.crmd_contactRow
        f_Raz_indicateurs()
        _Contact_Principal_est_remplace = False
        _Table_Societe_est_modifiee = False
        ds = New dsContact0
        ' The contact is read back from the database instead of taken from the caller, so removal
        ' always starts from the stored state.
        ds.crmd_contact.IdentifyColumns()
        'Vérification de l'existance
        If _oDataContact.Fill_Detail_Contact(ds, p_id_Contact) Then
        Else
            _ErrorMsg = _oDataContact.ErrorMsg
            Return False
        End If
        rowContact = CType(ds.crmd_contact.Rows(0), dsContact0.crmd_contactRow)
        ' Removing a contact that is already cancelled is refused with a localised message and no
        ' transaction is opened.
        If rowContact.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "textDejaRemove1", "textDejaRemove2")
            Return False
        End If

        ' Besides cancelling, the contact loses its favourite, société principal and établissement
        ' principal flags; these changes are saved and logged by the trace step below.
        rowContact.annule = True
        rowContact.favori = False
        rowContact.principal = False
        'Test ajouté car pour l'instant il est possible de mettre le principal d'un établissement à Vrai ALORS que le père (société) a un principal à Faux
        rowContact.principal_etablis = False
        f_Set_tracabilite_datarow_UPDATE(rowContact)
        ' The opportunity checks run inside the transaction, so a contact still linked to any
        ' opportunity record is rejected before the row is written.
        oDataBase.BeginTransaction()
        'Vérification si il n'y a pas d'opportunités
        If Not Detail_Met_A_Jours_cliente(p_id_Contact) Then
            oDataBase.Rollback()
            Return False
        End If

        ' Saves the cancelled row and logs its changed columns.
        If Detail_Met_A_Jour_Tracabilite_UPDATE(ds, p_id_Contact) Then
        Else
            oDataBase.Rollback()
            Return False
        End If

        'Media
        If _oAppMeta.Remove_Meta_data_ByCle(p_id_Contact) Then
        Else
            ' The metadata blocks keyed by this contact id are removed in the same transaction as
            ' the contact.
            _ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'FIN de transaction 
        If oDataBase.Commit() Then
        Else
            ' The transaction ends here; a failed commit is reported through the database error
            ' message.
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Restauration logique d'un contact
    ''' </summary>
    ''' <param name="p_id_Contact">L'identifiant du contact</param>
    Public Function UnRemove_Contact(ByVal p_id_Contact As Integer) As Boolean
        Dim ds As dsContact0
        Dim rowContact As dsContact0.crmd_contactRow
        f_Raz_indicateurs()
        _Contact_Principal_est_remplace = False
        _Table_Societe_est_modifiee = False
        'Vérification de l'existance
        ds = New dsContact0
        ds.crmd_contact.IdentifyColumns()
        If _oDataContact.Fill_Detail_Contact(ds, p_id_Contact) Then
        Else
            _ErrorMsg = _oDataContact.ErrorMsg
            Return False
        End If
        rowContact = CType(ds.crmd_contact.Rows(0), dsContact0.crmd_contactRow)
        ' Restoring is refused with a localised message unless the stored row is cancelled.
        If rowContact.annule Then
        Else
            _ErrorMsg = Loc.GetText(Asy.IdRes, "textDejaUnRemove1", "textDejaUnRemove2")
            Return False
        End If
        ' Only the cancel flag is restored; the favourite and principal flags cleared by
        ' Remove_Contact stay False.
        rowContact.annule = False
        f_Set_tracabilite_datarow_UPDATE(rowContact)

        oDataBase.BeginTransaction()
        ' Runs the restore-side checks inside the transaction, before the row is written.
        If Detail_UnRemove_A_Jours_cliente(p_id_Contact) Then
        Else
            oDataBase.Rollback()
            Return False
        End If

        If Detail_Met_A_Jour_Tracabilite_UPDATE(ds, p_id_Contact) Then
        Else
            oDataBase.Rollback()
            Return False
        End If

        'Media
        If _oAppMeta.UnRemove_Meta_data_ByCle(p_id_Contact) Then
        Else
            _ErrorMsg = _oAppMeta.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        'FIN de transaction 
        If oDataBase.Commit() Then
        Else
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        ' The sync reset runs only after a successful commit and outside the transaction, using
        ' the uid of the restored row.
        _oDataContact.Reset_Contact_UID_Sync(rowContact.contact_uid)
        Return True
    End Function
#End Region

#Region "Données statistiques"
    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)
        ' Stores the consultation date for this contact's record through the generic record
        ' helper.
        _oDataGene_Fiche.Update_Date_consultation(eSchemaTable.crmd_contact, p_Id_cle)
    End Sub
#End Region


#Region "Extraction de données"
    ''' <summary>
    ''' Retourne le nom prénom d'un contact
    ''' </summary>
    ''' <param name="ds">La table de contacts</param>
    ''' <param name="Id_Contact">L'identifiant du contact</param>
    ''' <returns>Le nom prénom du contact</returns>
    Public Function Get_Nom_Prenom_Contact(ByVal ds As dsContact1, ByVal Id_Contact As Integer) As String
        ' Looks the contact up by primary key in the given list dataset; an id not in it gives an
        ' empty string.
        Dim dt As dsContact1.crmd_contactRow = ds.crmd_contact.FindByid_contact(Id_Contact)


        If dt Is Nothing Then Return String.Empty


        Return dt.nom_prenom_contact

    End Function


    ''' <summary>
    ''' Retourne le nombre total de résultats de requetes lancées par Fill_Liste_Parametrable_XX
    ''' </summary>
    ''' <returns>Le nombre total de résultats</returns>
    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        ' The list settings must be copied into the data layer before each query, or it would run
        ' with those of the previous call.
        Setup_ListeParam(dt_Champs)

        _oDataContact.Fill_Liste_Parametrable_Contacts(ds_Liste, p_Demande_Requete)

        ' Non-normal requests, such as a row count, return without the icon column.
        If p_Demande_Requete <> eDemandeRequeteSQL.Normal Then Exit Sub

        ' The icon column is only added to a normal result set.
        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount
        Setup_ListeParam(dt_Champs)
        ' Runs the same parameterised query in row-count mode with no target dataset; the total is
        ' read from Result_Count afterwards.
        _oDataContact.Fill_Liste_Parametrable_Contacts(Nothing, eDemandeRequeteSQL.RowCount)
        Return _oDataContact.Result_Count
    End Function

#End Region

#Region "Méthodes privées"
    ''' <summary>
    ''' Permet de construire un filtre de recherche par soundex
    ''' </summary>
    ''' <param name="p_oSoundex">Le cache utilisé pour la recherche</param>
    ''' <param name="p_Texte_saisi">Le texte saisi par l'utilisateur</param>
    ''' <param name="p_Nom_colonne_soundex">Le nom de la colonne soundex</param>
    ''' <returns>Le filtre de recherche</returns>
    Public Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex
        ' Text that starts with the search prefix and has more characters is a search by contact
        ' id; anything else, including the prefix on its own, is a name search.
        Dim Filtre As String = String.Empty
        Dim IdContact As Integer


        If p_Texte_saisi.StartsWith(cFirstLetter_Filtre_Soundex_Prefix) Then
            'Recherche libre par code
            If p_Texte_saisi.Length > 1 Then
                ' A suffix that is not a number makes the id -1 instead of raising. Example:
                ' prefix + "42" gives id_contact = 42, while prefix + "4a" gives id_contact = -1.
                IdContact = -1
                If Not Integer.TryParse(p_Texte_saisi.Substring(1), IdContact) Then
                    IdContact = -1
                End If
                ' Returns at once, so an id search never adds the name filters.
                SqlTools.addAnd(Filtre, String.Format(csCrmd_Contact_Id_contact & " = {0}", IdContact))
                Return Filtre
            End If
        End If
        'Recherche libre par nom
        SqlTools.addLikeMidFilter(Filtre, p_oSoundex.Ref_Exactly, p_Nom_colonne_soundex)
        ' The name search combines the exact and soundex values on the given soundex column with
        ' the spelling value on the first-name column.
        SqlTools.addLikeMidFilter(Filtre, p_oSoundex.Ref_Spelling, csCrmd_Contact_Prenom)
        SqlTools.addLikeMidFilter(Filtre, p_oSoundex.Ref_Soundex, p_Nom_colonne_soundex)
        Return Filtre
    End Function

    ''' <summary>
    ''' Extrait les modifications du contact et les enregistre
    ''' </summary>
    ''' <param name="x">Le dataset à traiter</param>
    ''' <param name="p_id_contact">L'identifiant du contact</param>
    ''' <returns>True si OK</returns>
    Private Function Detail_Met_A_Jour_Tracabilite_UPDATE(ByVal x As dsContact0, ByVal p_id_contact As Integer) As Boolean
        ' Changes are extracted from the dataset before it is written, while the row still holds
        ' both its Original and Current versions.
        Dim Detail_UPDATE_Reussi As Boolean = _oAppModif.Extract_Changes(x, eSchemaTable.crmd_contact, p_id_contact, "", "")
        If Detail_UPDATE_Reussi Then
        Else
            _ErrorMsg = _oAppModif.ErrorMsg
            Return False
        End If
        ' Writes the contact row after its changes have been logged; both steps use the
        ' transaction opened by the caller.
        If _oDataContact.Update_Detail_Contact(x) Then
        Else
            _ErrorMsg = _oDataContact.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Permet de svoir si on doit lever notre flag raffraichir liste
    ''' </summary>
    ''' <param name="x">Le dataset du contact</param>
    Private Sub RowContact_RaffraichirListe(ByVal x As dsContact0)
        ' Only the first contact row is checked, the same row the write methods save.
        Dim l_Row_Contact As dsContact0.crmd_contactRow = CType(x.crmd_contact.Rows(0), dsContact0.crmd_contactRow)

        With l_Row_Contact

            ' A row with no Original version, such as one just added, never raises the refresh
            ' flag here.
            If .HasVersion(DataRowVersion.Original) Then
                ' Any change to name, first name, personal email, work email or société between
                ' the loaded and current values asks the caller to refresh the person lists.
                If .Item(x.crmd_contact.nomColumn.ColumnName, DataRowVersion.Original) <> .nom _
                    OrElse .Item(x.crmd_contact.prenomColumn.ColumnName, DataRowVersion.Original) <> .prenom _
                    OrElse .Item(x.crmd_contact.email_persoColumn.ColumnName, DataRowVersion.Original) <> .email_perso _
                    OrElse .Item(x.crmd_contact.email_proColumn.ColumnName, DataRowVersion.Original) <> .email_pro _
                    OrElse .Item(x.crmd_contact.id_societeColumn.ColumnName, DataRowVersion.Original) <> .id_societe _
                    Then
                    _Raffraichir_Liste_Personnes = True
                End If
            End If
        End With


    End Sub
#End Region



    ''' <summary>
    ''' Pushes the stored list settings into claDataContact; Fill_Liste and Get_RowCount both call
    ''' it before querying.
    ''' </summary>
    Private Sub Setup_ListeParam(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable)
        With _oDataContact
            .dt_Champs = dt_Champs
            .ListeParam_Select = _ListeParam_Select
            .ListeParam_Filtre = _Filter_DataBase
            .ListeParam_InclureAnnules = _InclureAnnules
            .ListeParam_Id_Contact = _Id_Unique
        End With
    End Sub

    ''' <summary>
    ''' Donne un nom unique au contact s'il n'en a pas et calcule son soundex
    ''' </summary>
    ''' <param name="RowContact">Le datarow du contact</param>
    ''' <returns>True si OK</returns>
    Private Function RowContact_Controle_Nom(ByVal RowContact As dsContact0.crmd_contactRow) As Boolean
        ' Starting the found id at 1 makes the loop run at least once when the name is blank.
        Dim l_Id_Trouve As Integer = 1
        Dim l_Compteur As Integer = 0

        ' Only a blank or whitespace-only name is replaced; any other name is kept as typed.
        If RowContact.nom.Trim().Length = 0 Then
            ' Tries candidate names with counter 1, 2, 3 and so on, and stops at the first one for
            ' which the lookup by name returns no id greater than 0.
            Do While l_Id_Trouve > 0
                l_Compteur += 1
                RowContact.nom = Loc.GetText(Asy.IdRes, "", "") & "" & l_Compteur.ToString()
                If Not _oDataContact.GetId_ByNom(RowContact.nom) Then
                    _ErrorMsg = _oDataContact.ErrorMsg
                    Return False
                End If
                ' A lookup error ends the method with False, and the caller then rolls back its
                ' transaction.
                l_Id_Trouve = _oDataContact.Result_Id
            Loop
        End If

        ' The soundex is built from name and first name together, with the soundex column's
        ' MaxLength passed as the limit, and is recomputed on every save.
        RowContact.soundex = _oSoundexEX.CalcSpellingSoundex(RowContact.nom & "" & RowContact.prenom, RowContact.crmd_contactTable.soundexColumn.MaxLength)
        Return True
    End Function

    Private Function Detail_Met_A_Jour_les_responsables(ByVal x As dsContact0) As Boolean
        ' Works on the same first row the caller saves, and must run before the row is written,
        ' while its Original version still exists.
        Dim l_Row_TrtInCours As dsContact0.crmd_contactRow = CType(x.crmd_contact.Rows.Item(0), dsContact0.crmd_contactRow)
        Dim ld_IdSociete_Ori As Integer
        Dim lb_Principal_Ori As Boolean
        Dim lb_Ok As Boolean
        Dim ll_Col_Princip As Integer
        Dim ll_ListeContact As List(Of Integer)

        With l_Row_TrtInCours

            ' Without an Original version the contact counts as having had société 0 and no
            ' principal flag.
            If .HasVersion(DataRowVersion.Original) Then
                ld_IdSociete_Ori = CInt(.Item(cCrmd_Contact_Id_societe, DataRowVersion.Original))
                lb_Principal_Ori = CBool(.Item(cCrmd_Contact_Principal, DataRowVersion.Original))
            Else
                ld_IdSociete_Ori = 0
                lb_Principal_Ori = False
            End If

            ' Ok means neither the société nor the société principal flag changed; any change
            ' releases the principal of the original société.
            If ld_IdSociete_Ori = .id_societe And lb_Principal_Ori = .principal Then
                lb_Ok = True
            Else
                lb_Ok = False
            End If
            If lb_Ok Then
            Else
                'On retire le principal à la société d'origine
                Detail_Remove_Principal(eSchemaTable.crmd_societe, ld_IdSociete_Ori)
                ' Set whenever the société or the société principal flag changed, even when the
                ' contact is not principal now.
                _Table_Societe_est_modifiee = True
            End If

            'Le contact n'est pas principal, rien d'autre à faire
            If Not .principal Then
                ' A contact that is not principal now leaves the other contacts of its société
                ' alone.
                Return True
            End If

            'Le contact était déjà le principal de la même société
            If ld_IdSociete_Ori = .id_societe And lb_Principal_Ori Then
                ' Nothing to hand over when the contact was already principal of the same société.
                Return True
            End If

            ' Other contacts of the new société that are currently principal lose the flag, so the
            ' société ends up with this contact as its only principal.
            ll_ListeContact = _oDataContact.Get_List_Contact_Principal(.id_societe)
            ' The column index of the principal flag is used when the change is logged for each
            ' other contact.
            ll_Col_Princip = _oAppModif.ColumnName_2_IdColumn(x.crmd_contact, cCrmd_Contact_Principal)

            ' Example: contact 8 moved from société 5 to société 7 as principal, while contact 3
            ' was principal of 7; contact 3 gets a logged update and principal False, and the
            ' replaced flag is raised.
            For Each ld_IdContact As Integer In ll_ListeContact
                'Dans le cas d'un contact principal que l'on passe a false, la liste revois automatiquement le principal false
                If ld_IdContact <> .id_contact Then
                    ' Each other contact's change is logged before its column is written, so the
                    ' log and the data move together inside the transaction.
                    If _oAppModif.Trace_Update(eSchemaTable.crmd_contact, ll_Col_Princip, ld_IdContact, True) Then
                    Else
                        _ErrorMsg = _oAppModif.ErrorMsg
                        Return False
                    End If
                    ' The other contact's flag is written straight to the database by id, not
                    ' through the dataset the caller holds.
                    If _oDataContact.Update_Column_ByIdContact(ld_IdContact, cCrmd_Contact_Principal, False) Then
                    Else
                        _ErrorMsg = _oDataContact.ErrorMsg
                        Return False
                    End If
                    Detail_Remove_Principal(eSchemaTable.crmd_contact, ld_IdContact)
                    ' Tells the caller that another contact lost its principal flag.
                    _Contact_Principal_est_remplace = True
                End If
            Next
        End With
        Return True
    End Function

    Private Function Detail_Met_A_Jour_les_principaux(ByVal x As dsContact0) As Boolean
        ' Same rule as for the société principal, applied to the établissement and its
        ' principal_etablis flag.
        Dim l_Row_TrtInCours As dsContact0.crmd_contactRow = CType(x.crmd_contact.Rows.Item(0), dsContact0.crmd_contactRow)
        Dim ld_IdEtablis_Ori As Integer
        Dim lb_Principal_Etablis_Ori As Boolean
        Dim lb_Ok As Boolean
        Dim ll_Col_Princip As Integer
        Dim ll_ListeContact As List(Of Integer)

        With l_Row_TrtInCours

            If .HasVersion(DataRowVersion.Original) Then
                ' Without an Original version the contact counts as having had établissement 0 and
                ' no établissement principal flag.
                ld_IdEtablis_Ori = CInt(.Item(cCrmd_Contact_Id_etablissement, DataRowVersion.Original))
                lb_Principal_Etablis_Ori = CBool(.Item(cCrmd_Contact_Principal_etablis, DataRowVersion.Original))
            Else
                ld_IdEtablis_Ori = 0
                lb_Principal_Etablis_Ori = False
            End If

            ' A change of établissement or of its principal flag releases the principal of the
            ' contact's current société, not of the original one.
            If ld_IdEtablis_Ori = .id_etablissement And lb_Principal_Etablis_Ori = .principal_etablis Then
                lb_Ok = True
            Else
                lb_Ok = False
            End If

            If lb_Ok Then
            Else
                'On retire le principal à la société du contact
                Detail_Remove_Principal(eSchemaTable.crmd_societe, .id_societe)
                _Table_Societe_est_modifiee = True
            End If

            'Le contact n'est pas principal de l'établissement, rien d'autre à faire
            If Not .principal_etablis Then
                Return True
            End If

            'Le contact était déjà le principal du même établissement
            If ld_IdEtablis_Ori = .id_etablissement And lb_Principal_Etablis_Ori Then
                Return True
            End If

            ' Other contacts that are principal of the new établissement lose the établissement
            ' flag; the logging and per-id write follow the same order as for the société.
            ll_ListeContact = _oDataContact.Get_List_Contact_Principal_Etablis(.id_etablissement)
            ll_Col_Princip = _oAppModif.ColumnName_2_IdColumn(x.crmd_contact, cCrmd_Contact_Principal_etablis)

            For Each ld_IdContact As Integer In ll_ListeContact
                'Dans le cas d'un contact principal que l'on passe a false, la liste revois automatiquement le principal false
                If ld_IdContact <> .id_contact Then
                    If _oAppModif.Trace_Update(eSchemaTable.crmd_contact, ll_Col_Princip, ld_IdContact, True) Then
                    Else
                        _ErrorMsg = _oAppModif.ErrorMsg
                        Return False
                    End If
                    If _oDataContact.Update_Column_ByIdContact(ld_IdContact, cCrmd_Contact_Principal_etablis, False) Then
                    Else
                        _ErrorMsg = _oDataContact.ErrorMsg
                        Return False
                    End If
                    Detail_Remove_Principal(eSchemaTable.crmd_contact, ld_IdContact)
                    ' Replacing an établissement principal raises the same flag as replacing a
                    ' société principal.
                    _Contact_Principal_est_remplace = True
                End If
            Next
        End With
        Return True
    End Function

    Private Function Detail_Met_A_Jours_cliente(ByVal x As Integer) As Boolean

        With _oDataOpport


            ' The opportunity data object is created on first use and then kept for later
            ' removals.
            If _oDataOpport Is Nothing Then
                _oDataOpport = New claDataOpport(_Id_env, _oBag.UserInfo, oDataBase)
            End If

            ' A failed count stops the check with the data layer's error.
            If Not _oDataOpport.Count_ByIdContact(x) Then
                _ErrorMsg = _oDataOpport.ErrorMsg
                Return False
            End If
            Dim nb As Integer = _oDataOpport.Result_Count
            ' Any linked opportunity blocks the removal; one gives the singular message, more give
            ' the plural one with the count. Example: 3 linked opportunities give the plural text
            ' with "3".
            Select Case nb
                Case 0 'RAS
                Case 1
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportSingulier1", "textOpportSingulier2")
                    Return False
                Case Is > 1
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportPluriel1", "textOpportPluriel2", nb.ToString)
                    Return False
            End Select

        End With

        ' Competitor links are checked next, with the same rule: zero passes, one or more fails
        ' with a singular or plural message.
        If _oDataOpportConc Is Nothing Then
            _oDataOpportConc = New claDataOpportConc(_Id_env, oDataBase)
        End If
        If Not _oDataOpportConc.Count_ByContact(x) Then
            _ErrorMsg = _oDataOpportConc.ErrorMsg
            Return False
        End If
        Dim nb2 As Integer = _oDataOpportConc.Result_Count
        Select Case nb2
            Case 0 'RAS
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportConcSingulier1", "textOpportConcSingulier2")
                Return False
            Case Is > 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportConcPluriel1", "textOpportConcPluriel2", nb2.ToString)
                Return False
        End Select

        ' Partner links are checked last; the removal goes ahead only when all three counts are
        ' zero.
        If _oDataOpportPart Is Nothing Then
            _oDataOpportPart = New claDataOpportPart(_Id_env, oDataBase)
        End If
        If Not _oDataOpportPart.Count_ByContact(x) Then
            _ErrorMsg = _oDataOpportPart.ErrorMsg
            Return False
        End If
        Dim nb3 As Integer = _oDataOpportPart.Result_Count
        Select Case nb3
            Case 0 'RAS
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportPartSingulier1", "textOpportPartSingulier2")
                Return False
            Case Is > 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "textOpportPartPluriel1", "textOpportPartPluriel2", nb3.ToString)
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Retire le principal d'une société ou d'un contact. Le principal d'une société se lit sur le drapeau de ses
    ''' contacts (Get_Contact_Principal), que l'appelant a déjà changé et tracé : rien d'autre n'est stocké.
    ''' </summary>
    Private Sub Detail_Remove_Principal(ByVal p_Id_Table As eSchemaTable, ByVal p_Id_Cle As Integer)
    End Sub

    ''' <summary>
    ''' Returns True in every case, so the restore checks never stop UnRemove_Contact.
    ''' </summary>
    Private Function Detail_UnRemove_A_Jours_cliente(ByVal x As Integer) As Boolean

        Return True
    End Function



End Class
