Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Cache des listes de référence d'un environnement : personnes (utilisateurs et contacts),
''' sociétés, tables de codes (familles de rendez-vous, types de tâche, motifs d'absence,
''' catégories de notes, étapes de vente, relations) et libellés des codes fixes.
''' Chaque liste est lue dans la base à sa première utilisation.
''' </summary>
Public Class claAppCache

    ''' <summary>
    ''' The environment id is passed to every data object. f_DataCache and ds_User_CodeLibelle
    ''' narrow it with CByte, so it must fit in 0..255.
    ''' </summary>
    Private _Id_env As Integer
    Private _UserInfo As claUserInfo
    Private _VoirAnnules As Boolean
    ''' <summary>
    ''' The loading methods catch exceptions instead of throwing them. Each one clears this field
    ''' first and stores the failure message here, so callers must check it after a load.
    ''' </summary>
    Private _ErrorMsg As String = ""

    ''' <summary>
    ''' The person list stays Nothing until first read; ds_Personne loads it then, and
    ''' Fill_Liste_Personnes replaces it.
    ''' </summary>
    Private _ds_Personne As dsPersonne
    Private _ds_Societe As dsSociete
    ''' <summary>
    ''' For each cached code table, Nothing means "not loaded yet". Fill_Listes_frontales sets them
    ''' all back to Nothing so they are reread on next access.
    ''' </summary>
    Private _ds_CategorieMem As dsCategorieMem0
    Private _ds_EtapeVente As dsEtapeVente0
    Private _ds_FamRdv As dsFamRdv0
    Private _ds_MotifAbsence As dsMotifAbsence0
    Private _ds_Relation As dsRelation0
    Private _ds_TypeTache As dsTypeTache0
    Private _ds_Naf As dsNaf0
    Private _ds_SectActivite As dsSectActivite0
    Private _ds_Commercial As dsCommercial0
    ''' <summary>
    ''' Unlike the code tables, the user list is not reset by Fill_Listes_frontales and stays cached
    ''' for the life of this object.
    ''' </summary>
    Private _ds_User_CodeLibelle As DataSet
    ''' <summary>
    ''' This holds the code tables loaded through f_Code, keyed by their DataSet type. It is cleared
    ''' along with the other code tables.
    ''' </summary>
    Private _ds_Codes As New Dictionary(Of Type, DataSet)

    ''' <summary>
    ''' The fixed-code label dictionaries are filled once, by the constructor, and are never
    ''' reloaded.
    ''' </summary>
    Private _LibFix_AgendaSource As New Dictionary(Of eAgendaSource, String)
    Private _LibFix_ContactSource As New Dictionary(Of eContactSource, String)
    Private _LibFix_ReponseRdv As New Dictionary(Of eReponseRdv, String)
    Private _LibFix_StatutTache As New Dictionary(Of eStatutTache, String)
    Private _LibFix_TypeRelation As New Dictionary(Of Integer, String)
    Private _LibFix_EtatOpport As New Dictionary(Of Integer, String)
    Private _LibFix_potentiel As New Dictionary(Of Integer, String)
    Private _LibFix_Priorite As New Dictionary(Of Integer, String)
    Private _LibFix_StatutGeocod As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' The keys are positions in the domain array built in f_Init_LibFix, not ids read from the
    ''' base.
    ''' </summary>
    Private _LibFix_NomDomaineGenerique As New Dictionary(Of Integer, String)

    Public Sub New(ByVal p_Id_env As Integer, ByVal p_UserInfo As claUserInfo, ByVal p_VoirAnnules As Boolean)
        _Id_env = p_Id_env
        _UserInfo = p_UserInfo
        _VoirAnnules = p_VoirAnnules
        ' The labels are added with Dictionary.Add, which throws on a duplicate key, so
        ' f_Init_LibFix must run only once per instance, as it does here.
        f_Init_LibFix()
    End Sub

#Region "Propriétés"

    Public ReadOnly Property ErrorMsg As String
        Get
            Return _ErrorMsg
        End Get
    End Property

    ''' <summary>Les lignes annulées des tables de codes sont gardées dans les listes.</summary>
    Public Property VoirAnnules As Boolean
        Get
            Return _VoirAnnules
        End Get
        Set(value As Boolean)
            ' A real change drops the cached code tables, so the next access rereads them with or
            ' without cancelled rows. Persons, companies and users are unaffected.
            If value <> _VoirAnnules Then
                _VoirAnnules = value
                Fill_Listes_frontales()
            End If
        End Set
    End Property

    Public ReadOnly Property ds_Personne As dsPersonne
        Get
            ' Fill_Liste_Personnes assigns the dataset even when reading failed. After a failure
            ' this property returns an empty or partial list without retrying, and ErrorMsg holds
            ' the cause.
            If _ds_Personne Is Nothing Then Fill_Liste_Personnes()
            Return _ds_Personne
        End Get
    End Property

    Public ReadOnly Property ds_Societe As dsSociete
        Get
            ' The company list is stored before it is filled, with no try block. An exception from
            ' the fill reaches the caller, and later reads return whatever was filled. This list
            ' is never reset by Fill_Listes_frontales.
            If _ds_Societe Is Nothing Then
                _ds_Societe = New dsSociete
                f_DataCache().Fill_Liste_Societes(_ds_Societe)
            End If
            Return _ds_Societe
        End Get
    End Property

    Public ReadOnly Property ds_CategorieMem As dsCategorieMem0
        Get
            ' The second argument names the key column passed to the generic loader; f_Charger
            ' also drops cancelled rows unless VoirAnnules is set.
            If _ds_CategorieMem Is Nothing Then _ds_CategorieMem = f_Charger(New dsCategorieMem0, "id_categorie_memo")
            Return _ds_CategorieMem
        End Get
    End Property

    Public ReadOnly Property ds_EtapeVente As dsEtapeVente0
        Get
            If _ds_EtapeVente Is Nothing Then _ds_EtapeVente = f_Charger(New dsEtapeVente0, "id_etape_vente")
            Return _ds_EtapeVente
        End Get
    End Property

    Public ReadOnly Property ds_FamRdv As dsFamRdv0
        Get
            If _ds_FamRdv Is Nothing Then _ds_FamRdv = f_Charger(New dsFamRdv0, "id_fam_rdv")
            Return _ds_FamRdv
        End Get
    End Property

    Public ReadOnly Property ds_MotifAbsence As dsMotifAbsence0
        Get
            If _ds_MotifAbsence Is Nothing Then _ds_MotifAbsence = f_Charger(New dsMotifAbsence0, "id_motif_absence")
            Return _ds_MotifAbsence
        End Get
    End Property

    Public ReadOnly Property ds_Relation As dsRelation0
        Get
            If _ds_Relation Is Nothing Then _ds_Relation = f_Charger(New dsRelation0, "id_relation")
            Return _ds_Relation
        End Get
    End Property

    Public ReadOnly Property ds_TypeTache As dsTypeTache0
        Get
            If _ds_TypeTache Is Nothing Then _ds_TypeTache = f_Charger(New dsTypeTache0, "id_type_tache")
            Return _ds_TypeTache
        End Get
    End Property

    Public ReadOnly Property ds_Naf As dsNaf0
        Get
            ' The NAF list goes through Fill_Liste_CodeLibelle_Naf, not f_Charger, so no
            ' cancelled-row filtering is applied, and a failure only shows in ErrorMsg.
            If _ds_Naf Is Nothing Then
                _ds_Naf = New dsNaf0
                Fill_Liste_CodeLibelle_Naf(_ds_Naf)
            End If
            Return _ds_Naf
        End Get
    End Property

    Public ReadOnly Property ds_SectActivite As dsSectActivite0
        Get
            If _ds_SectActivite Is Nothing Then _ds_SectActivite = f_Charger(New dsSectActivite0, "id_sect_activite")
            Return _ds_SectActivite
        End Get
    End Property

    Public ReadOnly Property ds_Commercial As dsCommercial0
        Get
            If _ds_Commercial Is Nothing Then _ds_Commercial = f_Charger(New dsCommercial0, "id_commercial")
            Return _ds_Commercial
        End Get
    End Property

    ''' <summary>Utilisateurs de l'environnement (code, libellé).</summary>
    Public ReadOnly Property ds_User_CodeLibelle As DataSet
        Get
            ' The user list is loaded once. An exception is caught into ErrorMsg, and the dataset
            ' is cached anyway.
            If _ds_User_CodeLibelle Is Nothing Then
                _ErrorMsg = ""
                _ds_User_CodeLibelle = New DataSet
                Try
                    ' CByte throws for an environment id above 255; that exception is caught below
                    ' like a read failure.
                    Call New claDataUser(oDataBase).Fill_Liste_CodeLibelle(_ds_User_CodeLibelle, CByte(_Id_env))
                Catch ex As Exception
                    _ErrorMsg = ex.Message
                End Try
                ' When the fill left no table (for example after an exception), an empty
                ' CodeLibelle table with code and libelle columns is added, so bindings still find
                ' the expected columns.
                If _ds_User_CodeLibelle.Tables.Count = 0 Then
                    _ds_User_CodeLibelle.Tables.Add("CodeLibelle")
                    _ds_User_CodeLibelle.Tables(0).Columns.Add("code", GetType(String))
                    _ds_User_CodeLibelle.Tables(0).Columns.Add("libelle", GetType(String))
                End If
            End If
            Return _ds_User_CodeLibelle
        End Get
    End Property

    Public ReadOnly Property ds_Civilite As dsCivilite0
        Get
            ' Each of these code-table properties delegates to f_Code, which caches one instance
            ' per DataSet type until Fill_Listes_frontales clears the cache.
            Return f_Code(Of dsCivilite0)()
        End Get
    End Property

    Public ReadOnly Property ds_Titre As dsTitre0
        Get
            Return f_Code(Of dsTitre0)()
        End Get
    End Property

    Public ReadOnly Property ds_Service As dsService0
        Get
            Return f_Code(Of dsService0)()
        End Get
    End Property

    Public ReadOnly Property ds_Nationalite As dsNationalite0
        Get
            Return f_Code(Of dsNationalite0)()
        End Get
    End Property

    Public ReadOnly Property ds_TypeEtablis As dsTypeEtablis0
        Get
            Return f_Code(Of dsTypeEtablis0)()
        End Get
    End Property

    Public ReadOnly Property ds_Ambiance As dsAmbiance0
        Get
            Return f_Code(Of dsAmbiance0)()
        End Get
    End Property

    Public ReadOnly Property ds_Mode_Reglement As dsModeReglem0
        Get
            Return f_Code(Of dsModeReglem0)()
        End Get
    End Property

    Public ReadOnly Property ds_Echeance As dsEcheance0
        Get
            Return f_Code(Of dsEcheance0)()
        End Get
    End Property

    Public ReadOnly Property ds_Validite As dsValidite0
        Get
            Return f_Code(Of dsValidite0)()
        End Get
    End Property

    Public ReadOnly Property ds_ScenarioVent As dsScenarioVent0
        Get
            Return f_Code(Of dsScenarioVent0)()
        End Get
    End Property

    Public ReadOnly Property ds_Origine As dsOrigine0
        Get
            Return f_Code(Of dsOrigine0)()
        End Get
    End Property

    Public ReadOnly Property ds_FamOpport As dsFamOpport0
        Get
            Return f_Code(Of dsFamOpport0)()
        End Get
    End Property

    Public ReadOnly Property ds_MotifCloture As dsMotifCloture0
        Get
            Return f_Code(Of dsMotifCloture0)()
        End Get
    End Property

    Public ReadOnly Property ds_Categorie As dsCategorie0
        Get
            Return f_Code(Of dsCategorie0)()
        End Get
    End Property

    Public ReadOnly Property ds_DernEtat As dsDernEtat0
        Get
            Return f_Code(Of dsDernEtat0)()
        End Get
    End Property

    Public ReadOnly Property ds_FormeJuridique As dsFormeJuridi0
        Get
            Return f_Code(Of dsFormeJuridi0)()
        End Get
    End Property

    Public ReadOnly Property ds_Score As dsScore0
        Get
            Return f_Code(Of dsScore0)()
        End Get
    End Property

    Public ReadOnly Property ds_SuiviAffaire As dsSuiviAffaire0
        Get
            Return f_Code(Of dsSuiviAffaire0)()
        End Get
    End Property

    Public ReadOnly Property ds_NivConcur As dsNivConcur0
        Get
            Return f_Code(Of dsNivConcur0)()
        End Get
    End Property

    Public ReadOnly Property ds_ProduitServ As dsProduitServ0
        Get
            Return f_Code(Of dsProduitServ0)()
        End Get
    End Property

    Public ReadOnly Property ds_NivInteret As dsNivInteret0
        Get
            Return f_Code(Of dsNivInteret0)()
        End Get
    End Property

    ''' <summary>États d'une opportunité (id, libelle), pour les listes déroulantes.</summary>
    Public ReadOnly Property dt_EtatOpport As DataTable
        Get
            ' A new table is built on every read from the fixed labels, with its code column named
            ' "id" instead of the default "Code".
            Return f_Table_CodeLibelle(_LibFix_EtatOpport, "id")
        End Get
    End Property

    Public ReadOnly Property dt_Priorite As DataTable
        Get
            Return f_Table_CodeLibelle(_LibFix_Priorite, "id")
        End Get
    End Property

    Public ReadOnly Property dt_Potentiel As DataTable
        Get
            Return f_Table_CodeLibelle(_LibFix_potentiel, "id")
        End Get
    End Property

    Public ReadOnly Property LibFix_AgendaSource As Dictionary(Of eAgendaSource, String)
        Get
            ' These properties return the live dictionaries. A caller that changes one also
            ' changes what Get_SQL_LibFix and the dt_/Fill_ lists produce.
            Return _LibFix_AgendaSource
        End Get
    End Property

    Public ReadOnly Property LibFix_ContactSource As Dictionary(Of eContactSource, String)
        Get
            Return _LibFix_ContactSource
        End Get
    End Property

    Public ReadOnly Property LibFix_ReponseRdv As Dictionary(Of eReponseRdv, String)
        Get
            Return _LibFix_ReponseRdv
        End Get
    End Property

    Public ReadOnly Property LibFix_StatutTache As Dictionary(Of eStatutTache, String)
        Get
            Return _LibFix_StatutTache
        End Get
    End Property

    Public ReadOnly Property LibFix_TypeRelation As Dictionary(Of Integer, String)
        Get
            Return _LibFix_TypeRelation
        End Get
    End Property

    Public ReadOnly Property LibFix_EtatOpport As Dictionary(Of Integer, String)
        Get
            Return _LibFix_EtatOpport
        End Get
    End Property

    Public ReadOnly Property LibFix_potentiel As Dictionary(Of Integer, String)
        Get
            Return _LibFix_potentiel
        End Get
    End Property

    Public ReadOnly Property LibFix_Priorite As Dictionary(Of Integer, String)
        Get
            Return _LibFix_Priorite
        End Get
    End Property

    Public ReadOnly Property LibFix_StatutGeocod As Dictionary(Of Integer, String)
        Get
            Return _LibFix_StatutGeocod
        End Get
    End Property

    ''' <summary>Domaines de messagerie grand public (une adresse sur l'un d'eux ne désigne pas une société).</summary>
    Public ReadOnly Property LibFix_NomDomaineGenerique As Dictionary(Of Integer, String)
        Get
            Return _LibFix_NomDomaineGenerique
        End Get
    End Property

#End Region

#Region "Personnes"

    ''' <summary>
    ''' A fresh dataset is filled and then assigned even when the read threw. The previous list is
    ''' replaced either way, and ErrorMsg tells whether it is complete.
    ''' </summary>
    Public Sub Fill_Liste_Personnes()
        _ErrorMsg = ""
        Dim l_ds As New dsPersonne
        Try
            f_DataCache().Fill_Liste_Personnes(l_ds)
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
        _ds_Personne = l_ds
    End Sub

    Public Sub Rafraichir_Liste_Personnes()
        ' Refreshing is the same full reread; there is no incremental update.
        Fill_Liste_Personnes()
    End Sub

    Public Function Get_User(ByVal p_Id_User As Integer) As dsPersonne.dtPersonneRow
        ' Users and contacts share one table, told apart by id_table; the enum value selects the
        ' user rows.
        Return f_Personne(eSchemaTable.crmp_user, p_Id_User)
    End Function

    Public Function Get_Contact(ByVal p_Id_Contact As Integer) As dsPersonne.dtPersonneRow
        Return f_Personne(eSchemaTable.crmd_contact, p_Id_Contact)
    End Function

    Public Function Get_Nom_User(ByVal p_Id_User As Integer) As String
        Dim l_Row As dsPersonne.dtPersonneRow = Get_User(p_Id_User)
        ' An unknown id gives an empty name rather than Nothing.
        Return If(l_Row Is Nothing, "", l_Row.nom_prenom)
    End Function

    Public Function Get_Contact_par_email(ByVal p_Email As String) As dsPersonne.dtPersonneRow
        Return f_Personne_par_email(p_Email, eSchemaTable.crmd_contact)
    End Function

    ''' <summary>Utilisateur ou contact ayant cette adresse (l'utilisateur d'abord).</summary>
    Public Function Get_Personne_par_email(ByVal p_Email As String) As dsPersonne.dtPersonneRow
        ' The user table is searched first, so an address shared by a user and a contact returns
        ' the user row.
        Dim l_Row As dsPersonne.dtPersonneRow = f_Personne_par_email(p_Email, eSchemaTable.crmp_user)
        If l_Row Is Nothing Then l_Row = f_Personne_par_email(p_Email, eSchemaTable.crmd_contact)
        Return l_Row
    End Function

    Public Function Get_Lib_Commercial(ByVal p_Id_Commercial As Integer) As String
        ' Commercial ids and follow-up ids are looked up as user ids, so both return the user's
        ' name.
        Return Get_Nom_User(p_Id_Commercial)
    End Function

    Public Function Get_Lib_SuiviAffaire(ByVal p_Id_User As Integer) As String
        Return Get_Nom_User(p_Id_User)
    End Function

    Private Function f_Personne(ByVal p_Table As eSchemaTable, ByVal p_Id As Integer) As dsPersonne.dtPersonneRow
        ' This is a linear scan of the cached list, which is loaded first if needed. The first row
        ' matching both table and id wins, and Nothing is returned when none matches.
        For Each l_Row As dsPersonne.dtPersonneRow In ds_Personne.dtPersonne
            If l_Row.id_table = CInt(p_Table) AndAlso l_Row.id_enreg = p_Id Then Return l_Row
        Next
        Return Nothing
    End Function

    Private Function f_Personne_par_email(ByVal p_Email As String, ByVal p_Table As eSchemaTable) As dsPersonne.dtPersonneRow
        ' A blank or whitespace address never matches and returns Nothing without loading the
        ' list.
        If String.IsNullOrWhiteSpace(p_Email) Then Return Nothing
        For Each l_Row As dsPersonne.dtPersonneRow In ds_Personne.dtPersonne
            If l_Row.id_table = CInt(p_Table) AndAlso Not l_Row.IsNull("email") AndAlso
               String.Equals(l_Row.email.Trim(), p_Email.Trim(), StringComparison.OrdinalIgnoreCase) Then Return l_Row
        Next
        Return Nothing
    End Function

#End Region

#Region "Tables de codes"

    ''' <summary>Relire les tables de codes affichées dans les écrans (à la prochaine utilisation).</summary>
    Public Sub Fill_Listes_frontales()
        ' Only the screen code tables are dropped, and each one is reloaded on next access.
        ' Persons, companies, users and fixed labels stay as they are.
        _ds_CategorieMem = Nothing
        _ds_EtapeVente = Nothing
        _ds_FamRdv = Nothing
        _ds_MotifAbsence = Nothing
        _ds_Relation = Nothing
        _ds_TypeTache = Nothing
        _ds_Naf = Nothing
        _ds_SectActivite = Nothing
        _ds_Commercial = Nothing
        _ds_Codes.Clear()
    End Sub

    ''' <summary>La table de codes que l'administration des paramètres édite (Nothing pour une autre table).</summary>
    Public Function Get_Dataset(ByVal p_Id_Table As eSchemaTable) As DataSet
        ' This maps each editable schema table to its cached dataset. Some names differ from their
        ' table: service_relation gives ds_Relation, and utilisat gives ds_SuiviAffaire.
        Select Case p_Id_Table
            Case eSchemaTable.service : Return ds_Service
            Case eSchemaTable.service_relation : Return ds_Relation
            Case eSchemaTable.opportamb : Return ds_Ambiance
            Case eSchemaTable.opportscore1 : Return ds_Score
            Case eSchemaTable.socgrptypeetab : Return ds_TypeEtablis
            Case eSchemaTable.opportclore : Return ds_MotifCloture
            Case eSchemaTable.opportniveauconcurre : Return ds_NivConcur
            Case eSchemaTable.opportniveauinteret : Return ds_NivInteret
            Case eSchemaTable.naf_Division
                ' The NAF division list is built fresh on every call and is not cached.
                Dim l_ds As New dsNafDivision0
                Fill_Liste_CodeLibelle_NafDivision(l_ds)
                Return l_ds
            Case eSchemaTable.Nationalite : Return ds_Nationalite
            Case eSchemaTable.Civilite : Return ds_Civilite
            Case eSchemaTable.Titre : Return ds_Titre
            Case eSchemaTable.soceste : Return ds_FormeJuridique
            Case eSchemaTable.commercial : Return ds_Commercial
            Case eSchemaTable.utilisat : Return ds_SuiviAffaire
            Case eSchemaTable.soccatjuridi : Return ds_Categorie
            Case eSchemaTable.secteuractivite : Return ds_SectActivite
            Case eSchemaTable.opportorigin : Return ds_Origine
            Case eSchemaTable.devisModeReglement : Return ds_Mode_Reglement
            Case eSchemaTable.devisEcheance : Return ds_Echeance
            Case eSchemaTable.devisValidite : Return ds_Validite
            Case eSchemaTable.opportetat : Return ds_DernEtat
            Case eSchemaTable.pense_bete_categorie : Return ds_CategorieMem
            Case eSchemaTable.rdvtype : Return ds_FamRdv
            Case eSchemaTable.action_type_tache : Return ds_TypeTache
            Case eSchemaTable.action_motif_absence : Return ds_MotifAbsence
            Case eSchemaTable.opportgamme : Return ds_ProduitServ
            Case eSchemaTable.opport_famille : Return ds_FamOpport
            Case eSchemaTable.opportetape : Return ds_EtapeVente
            Case eSchemaTable.scenariovente : Return ds_ScenarioVent
            ' Tables without an editable code list give Nothing, which callers must handle.
            Case Else : Return Nothing
        End Select
    End Function

    Public Function Get_Lib_TypeEtablis(ByVal p_Id As Integer) As String
        ' f_Libelle looks the id up through the table's primary key as a Short and reads the label
        ' from the second column.
        Return f_Libelle(ds_TypeEtablis.crmp_type_etablis, p_Id)
    End Function

    Public Function Get_Lib_MotifCloture(ByVal p_Id As Integer) As String
        Return f_Libelle(ds_MotifCloture.crmp_motif_cloture, p_Id)
    End Function

    ''' <summary>Le service du titre (0 s'il n'en a pas).</summary>
    Public Function Get_IdService_Titre(ByVal p_Id_Titre As Integer) As Short
        ' Find converts the id with CShort, so it needs a Short primary key on the title table. A
        ' missing title or a null service both give 0.
        Dim l_Row As DataRow = ds_Titre.crmp_titre.Rows.Find(CShort(p_Id_Titre))
        If l_Row Is Nothing OrElse IsDBNull(l_Row("id_service")) Then Return 0
        Return CShort(l_Row("id_service"))
    End Function

    ''' <summary>Code (0) et libellé (1) du NAF.</summary>
    Public Function Get_Cod_Lib_Naf(ByVal p_Id_Naf As Integer) As String()
        ' A missing NAF gives two empty strings, and a null code or label becomes "" in its own
        ' slot.
        Dim l_Row As dsNaf0.crmp_nafRow = ds_Naf.crmp_naf.FindByid_naf(CShort(p_Id_Naf))
        If l_Row Is Nothing Then Return New String() {"", ""}
        Return New String() {If(l_Row.IsNull("cod_naf"), "", l_Row.cod_naf), If(l_Row.IsNull("lib_naf"), "", l_Row.lib_naf)}
    End Function

    Public Function Get_Lib_Motif_Absence(ByVal p_Id_Motif As Integer) As String
        ' This is a linear scan by id that returns the first match, or "" when none matches.
        For Each l_Row As dsMotifAbsence0.crmp_motif_absenceRow In ds_MotifAbsence.crmp_motif_absence
            If l_Row.id_motif_absence = p_Id_Motif Then Return l_Row.lib_motif_absence
        Next
        Return ""
    End Function

    Public Function Get_couleur_CategorieMem(ByVal p_Id_Categorie As Integer) As Integer
        For Each l_Row As dsCategorieMem0.crmp_categorie_memRow In ds_CategorieMem.crmp_categorie_mem
            ' Zero is returned when the category is not in the cached list.
            If l_Row.id_categorie_memo = p_Id_Categorie Then Return l_Row.code_couleur
        Next
        Return 0
    End Function

    ''' <summary>Libellé de l'étape de vente de ce rang.</summary>
    Public Function Get_Lib_EtapeVente_ByNumOrdre(ByVal p_Num_Ordre As Integer) As String
        ' Only the first table is used. If either the num_ordre or the lib_etape_vente column is
        ' absent the result is "", rows with a null rank are skipped, and the first matching rank
        ' wins.
        Dim l_Table As DataTable = ds_EtapeVente.Tables(0)
        If Not l_Table.Columns.Contains("num_ordre") OrElse Not l_Table.Columns.Contains("lib_etape_vente") Then Return ""
        For Each l_Row As DataRow In l_Table.Rows
            If Not IsDBNull(l_Row("num_ordre")) AndAlso CInt(l_Row("num_ordre")) = p_Num_Ordre Then Return CStr(l_Row("lib_etape_vente"))
        Next
        Return ""
    End Function

    ''' <summary>Liste (code, libellé) d'une table de codes, avec un filtre SQL éventuel.</summary>
    Public Sub Fill_Liste_CodeLibelle(ByRef ds As DataSet, ByVal p_Nom_Table As String, ByVal p_Id_Table As Object, ByVal p_Filtre As String)
        ' The list is read straight from the base and not cached; a failure clears nothing in ds
        ' and only sets ErrorMsg.
        _ErrorMsg = ""
        Try
            f_DataGenerique().Fill_Liste_CodeLibelle(ds, p_Nom_Table, p_Filtre)
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
    End Sub

    Public Sub Fill_Liste_NafDivision(ByVal ds As DataSet)
        Fill_Liste_CodeLibelle_NafDivision(ds)
    End Sub

    Public Sub Fill_Liste_Naf_ByDivision(ByVal ds As DataSet, ByVal p_Cod_Naf_Division As Object)
        ' The cast to dsNaf0 runs inside the delegate, so a dataset of another type throws inside
        ' f_Appel's try and ends up in ErrorMsg.
        f_Appel(Function(d) d.Fill_Liste_Naf_ByDivision(CType(ds, dsNaf0), CStr(p_Cod_Naf_Division)))
    End Sub

    Public Sub Fill_Liste_CodeLibelle_Naf(ByVal ds As DataSet)
        ' An empty division code is passed; this is the call ds_Naf uses to fill its whole list.
        f_Appel(Function(d) d.Fill_Liste_Naf_ByDivision(CType(ds, dsNaf0), ""))
    End Sub

    Public Sub Fill_Liste_CodeLibelle_NafDivision(ByVal ds As DataSet)
        f_Appel(Function(d) d.Fill_Liste_CodeLibelle_NafDivision(ds))
    End Sub

    Public Sub Fill_Liste_CodeLibelle_FormeJuridi(ByVal ds As DataSet)
        f_Appel(Function(d) d.Fill_Liste_CodeLibelle_FormeJuridi(ds))
    End Sub

    Public Sub Fill_Liste_CodeLibelle_ScenarioVent(ByVal ds As DataSet)
        f_Appel(Function(d) d.Fill_Liste_CodeLibelle_ScenarioVent(ds))
    End Sub

    Public Sub Fill_Liste_CodeLibelle_EtatOpport(ByVal ds As DataSet)
        ' These lists come from the fixed labels, not from the base. The caller's dataset is
        ' emptied and given one CodeLibelle table with Code and Libelle columns.
        f_Remplir_CodeLibelle(ds, _LibFix_EtatOpport)
    End Sub

    Public Sub Fill_Liste_CodeLibelle_Potentiel(ByVal ds As DataSet)
        f_Remplir_CodeLibelle(ds, _LibFix_potentiel)
    End Sub

    Public Sub Fill_Liste_CodeLibelle_Priorite(ByVal ds As DataSet)
        f_Remplir_CodeLibelle(ds, _LibFix_Priorite)
    End Sub

    Public Sub Fill_Liste_CodeLibelle_StatutGeocod(ByVal ds As DataSet)
        f_Remplir_CodeLibelle(ds, _LibFix_StatutGeocod)
    End Sub

    Public Sub Fill_Liste_CodeLibelle_TypeRelation(ByVal ds As DataSet)
        f_Remplir_CodeLibelle(ds, _LibFix_TypeRelation)
    End Sub

    ''' <summary>
    ''' Expression SQL donnant le libellé d'un code fixe : CASE sur la colonne du code, nommée p_Alias.
    ''' </summary>
    Public Function Get_SQL_LibFix(ByVal p_Table As eSchemaTableLibFix, ByVal p_Colonne As String, ByVal p_Alias As String) As String
        ' The status-task labels are keyed by an enum, so they are projected to Integer keys to
        ' share the loop below. Any other table falls back to the plain column renamed to p_Alias.
        Dim l_Libelles As IEnumerable(Of KeyValuePair(Of Integer, String))
        Select Case p_Table
            Case eSchemaTableLibFix.typerelation : l_Libelles = _LibFix_TypeRelation
            Case eSchemaTableLibFix.etatopport : l_Libelles = _LibFix_EtatOpport
            Case eSchemaTableLibFix.potentiel : l_Libelles = _LibFix_potentiel
            Case eSchemaTableLibFix.priorite : l_Libelles = _LibFix_Priorite
            Case eSchemaTableLibFix.statutgeocod : l_Libelles = _LibFix_StatutGeocod
            Case eSchemaTableLibFix.statuttache
                l_Libelles = _LibFix_StatutTache.Select(Function(k) New KeyValuePair(Of Integer, String)(CInt(k.Key), k.Value))
            Case Else
                Return p_Colonne & " AS " & p_Alias
        End Select
        ' For example, with priorite, column x.priorite and alias lib, the result is "CASE
        ' x.priorite WHEN 1 THEN … WHEN 5 THEN … ELSE '' END AS lib". Each label goes through
        ' SqlTools.PrepareString, while the column and alias are appended as given.
        Dim l_Sql As New System.Text.StringBuilder("CASE " & p_Colonne)
        For Each l_Libelle As KeyValuePair(Of Integer, String) In l_Libelles
            l_Sql.Append(" WHEN " & l_Libelle.Key & " THEN " & CalreVo.Kernel.SqlTools.PrepareString(l_Libelle.Value, True))
        Next
        ' Codes without a label, such as priority 0, which has no entry, produce an empty string.
        l_Sql.Append(" ELSE '' END AS " & p_Alias)
        Return l_Sql.ToString()
    End Function

#End Region

#Region "Privé"

    Private Function f_DataCache() As claDataCache
        ' A new data object is built on each call, so no connection state is kept between reads.
        ' CByte requires the id to fit a Byte.
        Return New claDataCache(CByte(_Id_env), _UserInfo, oDataBase)
    End Function

    Private Function f_DataGenerique() As claDataGenerique
        Return New claDataGenerique(_Id_env, oDataBase)
    End Function

    ''' <summary>
    ''' This wraps one read. A False return copies the data object's message, and an exception
    ''' copies its message, so ErrorMsg is empty only on success.
    ''' </summary>
    Private Sub f_Appel(ByVal p_Lecture As Func(Of claDataCache, Boolean))
        _ErrorMsg = ""
        Dim l_Data As claDataCache = f_DataCache()
        Try
            If Not p_Lecture(l_Data) Then _ErrorMsg = l_Data.ErrorMsg
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
    End Sub

    ''' <summary>Lire une table de codes de l'environnement (sans les lignes annulées, sauf VoirAnnules).</summary>
    Private Function f_Charger(Of T As DataSet)(ByVal p_ds As T, ByVal p_Cle As String) As T
        ' This fills the dataset's first table, by its own name, with the given key column.
        ' Exceptions are caught, and the filtering below still runs on whatever was read.
        _ErrorMsg = ""
        Dim l_Table As DataTable = p_ds.Tables(0)
        Try
            f_DataGenerique().Fill_Liste_Rapide_avec_Env(p_ds, l_Table.TableName, p_Cle)
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
        ' Cancelled rows are filtered only when the table has an annule column and VoirAnnules is
        ' off.
        If Not _VoirAnnules AndAlso l_Table.Columns.Contains("annule") Then
            ' Select returns a snapshot array, so deleting while looping over it is allowed.
            For Each l_Row As DataRow In l_Table.Select("annule = True")
                l_Row.Delete()
            Next
            ' AcceptChanges removes the deleted rows for good. Without it they would stay in Rows
            ' as Deleted, and reading their values would throw.
            l_Table.AcceptChanges()
        End If
        Return p_ds
    End Function

    Private Shared Function f_Table_CodeLibelle(ByVal p_Libelles As Dictionary(Of Integer, String), Optional ByVal p_Colonne_Code As String = "Code") As DataTable
        ' A new table is built on each call, with Integer codes in dictionary order.
        Dim l_Table As New DataTable("CodeLibelle")
        l_Table.Columns.Add(p_Colonne_Code, GetType(Integer))
        l_Table.Columns.Add("Libelle", GetType(String))
        For Each l_Libelle As KeyValuePair(Of Integer, String) In p_Libelles
            l_Table.Rows.Add(l_Libelle.Key, l_Libelle.Value)
        Next
        Return l_Table
    End Function

    ''' <summary>La table de codes de ce type, lue à sa première utilisation.</summary>
    Private Function f_Code(Of T As {dsTableCode0, New})() As T
        Dim l_ds As DataSet = Nothing
        ' The cache key is the dataset type. The key column is the first column of its first
        ' table, so every dsTableCode0 type must put its id column first.
        If Not _ds_Codes.TryGetValue(GetType(T), l_ds) Then
            Dim l_New As New T
            l_ds = f_Charger(l_New, l_New.Tables(0).Columns(0).ColumnName)
            ' The dataset is cached even when loading failed, so it is not retried until
            ' Fill_Listes_frontales clears the cache.
            _ds_Codes(GetType(T)) = l_ds
        End If
        Return CType(l_ds, T)
    End Function

    Private Shared Function f_Libelle(ByVal p_Table As DataTable, ByVal p_Id As Integer) As String
        ' Rows.Find needs a primary key on the table and converts the id to Short. A missing row
        ' or a null second column gives "".
        Dim l_Row As DataRow = p_Table.Rows.Find(CShort(p_Id))
        If l_Row Is Nothing OrElse IsDBNull(l_Row(1)) Then Return ""
        Return CStr(l_Row(1))
    End Function

    Private Shared Sub f_Remplir_CodeLibelle(ByVal ds As DataSet, ByVal p_Libelles As Dictionary(Of Integer, String))
        ' Every table already in the caller's dataset is removed, not just a previous CodeLibelle
        ' table.
        ds.Tables.Clear()
        ds.Tables.Add(f_Table_CodeLibelle(p_Libelles))
    End Sub

    ''' <summary>Libellés des codes fixes, dans la langue de l'application.</summary>
    Private Sub f_Init_LibFix()
        ' T shortens each localized lookup: the resource key plus the text given alongside it.
        Dim T = Function(p_Cle As String, p_Texte As String) Loc.GetText(Asy.IdRes, p_Cle, p_Texte)

        _LibFix_AgendaSource.Add(eAgendaSource.Inconnue, T("LibFix_Source_Aucune", "Aucune"))
        _LibFix_AgendaSource.Add(eAgendaSource.ReflexClient, T("LibFix_Source_ReflexClient", "ReflexClient"))
        _LibFix_AgendaSource.Add(eAgendaSource.Outlook, T("LibFix_Source_Outlook", "Outlook"))
        _LibFix_AgendaSource.Add(eAgendaSource.Google, T("LibFix_Source_Google", "Google"))

        _LibFix_ContactSource.Add(eContactSource.Inconnue, T("LibFix_Source_Aucune", "Aucune"))
        _LibFix_ContactSource.Add(eContactSource.Outlook, T("LibFix_Source_Outlook", "Outlook"))
        _LibFix_ContactSource.Add(eContactSource.Google, T("LibFix_Source_Google", "Google"))
        _LibFix_ContactSource.Add(eContactSource.BD_CLIENT, T("LibFix_Source_Base", "Base client"))

        _LibFix_ReponseRdv.Add(eReponseRdv.Inconnue, T("LibFix_Reponse_Aucune", "Aucune"))
        _LibFix_ReponseRdv.Add(eReponseRdv.Non_repondu, T("LibFix_Reponse_Attente", "En attente"))
        _LibFix_ReponseRdv.Add(eReponseRdv.Peut_etre, T("LibFix_Reponse_Incertain", "Peut-être"))
        _LibFix_ReponseRdv.Add(eReponseRdv.OUI, T("LibFix_Reponse_Oui", "Accepté"))
        _LibFix_ReponseRdv.Add(eReponseRdv.NON, T("LibFix_Reponse_Non", "Refusé"))

        _LibFix_StatutTache.Add(eStatutTache.Aucun, T("LibFix_Tache_Aucun", "Aucun"))
        _LibFix_StatutTache.Add(eStatutTache.Ouvert, T("LibFix_Tache_Ouvert", "Non commencée"))
        _LibFix_StatutTache.Add(eStatutTache.Commence, T("LibFix_Tache_Commence", "En cours"))
        _LibFix_StatutTache.Add(eStatutTache.EnAttente, T("LibFix_Tache_Attente", "En attente"))
        _LibFix_StatutTache.Add(eStatutTache.Termine, T("LibFix_Tache_Termine", "Terminée"))
        _LibFix_StatutTache.Add(eStatutTache.Annule, T("LibFix_Tache_Annule", "Abandonnée"))

        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Aucun, T("LibFix_Relation_Aucun", "Aucune"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Suspect, T("LibFix_Relation_Suspect", "Suspect"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Prospect, T("LibFix_Relation_Prospect", "Prospect"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Client, T("LibFix_Relation_Client", "Client"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Fournisseur, T("LibFix_Relation_Fournisseur", "Fournisseur"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Partenaire, T("LibFix_Relation_Partenaire", "Partenaire"))
        _LibFix_TypeRelation.Add(eSchemaTypeRelation.Concurrent, T("LibFix_Relation_Concurrent", "Concurrent"))

        ' The opportunity states and potentials use raw integer keys starting at 0. Get_SQL_LibFix
        ' writes these same numbers into its CASE.
        _LibFix_EtatOpport.Add(0, T("LibFix_Opport_EnCours", "En cours"))
        _LibFix_EtatOpport.Add(1, T("LibFix_Opport_Gagnee", "Gagnée"))
        _LibFix_EtatOpport.Add(2, T("LibFix_Opport_Perdue", "Perdue"))
        _LibFix_EtatOpport.Add(3, T("LibFix_Opport_Abandonnee", "Abandonnée"))
        _LibFix_EtatOpport.Add(4, T("LibFix_Opport_Reportee", "Reportée"))
        _LibFix_EtatOpport.Add(5, T("LibFix_Opport_Cloturee", "Clôturée"))

        _LibFix_potentiel.Add(0, T("LibFix_Potentiel_Aucun", "Non défini"))
        _LibFix_potentiel.Add(1, T("LibFix_Potentiel_Faible", "Faible"))
        _LibFix_potentiel.Add(2, T("LibFix_Potentiel_Moyen", "Moyen"))
        _LibFix_potentiel.Add(3, T("LibFix_Potentiel_Fort", "Fort"))

        ' Priorities start at 1, so a stored 0 has no label and gets the empty ELSE branch in SQL.
        _LibFix_Priorite.Add(1, T("LibFix_Priorite_TresBasse", "Très basse"))
        _LibFix_Priorite.Add(2, T("LibFix_Priorite_Basse", "Basse"))
        _LibFix_Priorite.Add(3, T("LibFix_Priorite_Normale", "Normale"))
        _LibFix_Priorite.Add(4, T("LibFix_Priorite_Haute", "Haute"))
        _LibFix_Priorite.Add(5, T("LibFix_Priorite_TresHaute", "Très haute"))

        _LibFix_StatutGeocod.Add(0, T("LibFix_Geocod_Aucun", "Non géocodée"))
        _LibFix_StatutGeocod.Add(1, T("LibFix_Geocod_Ok", "Géocodée"))
        _LibFix_StatutGeocod.Add(2, T("LibFix_Geocod_Approche", "Géocodage approché"))
        _LibFix_StatutGeocod.Add(3, T("LibFix_Geocod_Echec", "Adresse introuvable"))
        _LibFix_StatutGeocod.Add(4, T("LibFix_Geocod_Manuel", "Géocodée à la main"))

        Dim l_Domaines() As String = {"gmail.com", "googlemail.com", "hotmail.com", "hotmail.fr", "outlook.com", "outlook.fr",
                                      "live.com", "live.fr", "msn.com", "yahoo.com", "yahoo.fr", "icloud.com", "me.com",
                                      "orange.fr", "wanadoo.fr", "free.fr", "sfr.fr", "neuf.fr", "laposte.net", "aol.com"}
        ' Each domain's key is its index in the array, 0 to 19 here, so inserting or reordering
        ' entries shifts the keys of those after it.
        For i As Integer = 0 To l_Domaines.Length - 1
            _LibFix_NomDomaineGenerique.Add(i, l_Domaines(i))
        Next
    End Sub

#End Region

End Class
