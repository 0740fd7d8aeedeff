Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Public Class claAppAnnonce : Inherits claAppRoot : Implements IAppListeParam

#Region " Attributes "
  ''' <summary>
  ''' Data layer that does the real reads and writes for announcements; it receives the list
  ''' parameters pushed by Set_Parametres_Liste_Parametrable_Annonces and keeps the last SQL request
  ''' returned by LastRequest.
  ''' </summary>
  Private _dv As claDataAnnonce

  ''' <summary>
  ''' Used only by Update_Detail_Annonce, to set up the mandatory synchronisation columns of an
  ''' announcement inside the open transaction.
  ''' </summary>
  Private _dvAgenda As claDataAgenda
  Private _dvGen As claDataGenerique
  Private _dvSoc As claDataSociete
  ''' <summary>
  ''' Records the creation trace in Add_Detail_Annonce and extracts field-level changes in
  ''' MAJ_Date_Synchro, each time before the data layer writes the row.
  ''' </summary>
  Private _AppModif As claAppModif

  ' Appelants Annonces
  Private _Annonce_InclureAnnules As Boolean = False  ' Default
  Private _Annonce_Filtre_DataBase As String = ""     ' Permanent -> Valeur par défaut à l'initialisation
  Private _Annonce_Filtre_DataSet As String = ""      ' Temporaire
  ''' <summary>
  ''' Starts at -1; read and written through Id_Unique and copied to the data layer before every
  ''' list or agenda fill.
  ''' </summary>
  Private _Annonce_Id_ToRefresh As Integer = -1       ' Id à rafraichir après Retour à la liste
  Private _Annonce_Epinglee As Boolean = False
  Private _Annonce_Chercher_Appel_Ligne As Boolean = False
  Private _Annonce_Tables_Liees As New List(Of eSchemaTable)

  Private _ListeParam_Select As String = ""

  ' Colonne clé de la liste (cLISTE_ALIAS + cNUM_COLONNE_ALIAS), préfixe d'une recherche par numéro,
  ' et habillage de la colonne du titre dans le filtre de recherche.
  Private Const cLISTE_ALIAS As String = "id_"
  ''' <summary>
  ''' Joined with cLISTE_ALIAS it gives "id_annonce", the column Fill_Liste makes the primary key of
  ''' the list table when the query returned it.
  ''' </summary>
  Private Const cNUM_COLONNE_ALIAS As String = "annonce"
  ''' <summary>
  ''' A search text such as "*42" starts with this star and is turned into a search by id in
  ''' Construire_Filtre_soundex.
  ''' </summary>
  Private Const cSTAR As String = "*"
  Private Const cPREFIXE_ENTITY_ALIAS As String = ""
  Private Const cSUFFIXE_COL_ALIAS_SOUND As String = ""

#End Region

#Region " Properties "

  Public Property InclureAnnules() As Boolean Implements IAppListeParam.InclureAnnules
    Get
      Return _Annonce_InclureAnnules
    End Get
    Set (ByVal Value As Boolean)
      _Annonce_InclureAnnules = Value
    End Set
  End Property

  Public Property Filtre_DataBase() As String Implements IAppListeParam.Filtre_DataBase
    Get
      Return _Annonce_Filtre_DataBase
    End Get
    Set (ByVal Value As String)
      _Annonce_Filtre_DataBase = Value
    End Set
  End Property

  Public Property Filtre_DataSet() As String Implements IAppListeParam.Filtre_DataSet
    Get
      Return _Annonce_Filtre_DataSet
    End Get
    Set (ByVal Value As String)
      _Annonce_Filtre_DataSet = Value
    End Set
  End Property

  Public Property ListeParam_Select() As String Implements IAppListeParam.ListeParam_Select
    Get
      Return _ListeParam_Select
    End Get
    Set (ByVal Value As String)
      _ListeParam_Select = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the data layer's last request, or an empty string while _dv is Nothing.
  ''' </summary>
  Public ReadOnly Property LastRequest() As String Implements IAppListeParam.LastRequest
    Get
      If Not _dv Is Nothing Then
        Return (_dv.LastRequest)
      End If
      Return ("")
    End Get
  End Property

  ''' <summary>
  ''' Exposes the id to refresh after returning to the list; the -1 default is kept until a caller
  ''' sets it.
  ''' </summary>
  Public Property Id_Unique() As Integer Implements IAppListeParam.Id_Unique
    Get
      Return (_Annonce_Id_ToRefresh)
    End Get
    Set
      _Annonce_Id_ToRefresh = Value
    End Set
  End Property

  Public ReadOnly Property Tables_Liees() As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
    Get
      Return (_Annonce_Tables_Liees)
    End Get
  End Property

  Public ReadOnly Property Prefixe_Colonnes() As String Implements IAppListeParam.Prefixe_Colonnes
    Get
      Return ""
    End Get
  End Property

#End Region ' Properties

#Region " Constructors "
  ''' <summary>
  ''' The base constructor runs first; CByte narrows _Id_env for three of the data classes and
  ''' throws an OverflowException if the value is outside 0 to 255.
  ''' </summary>
  Public Sub New(ByVal p_Bag As claBag)
    MyBase.New(p_Bag)

    ' Instanciation du à claDataAnnonce
    _dv = New claDataAnnonce(CByte(_Id_env), _oBag.UserInfo, oDataBase)
    ' This agenda data class is bound to the CRMD_Annonce table, so its sync helpers act on
    ' announcements.
    _dvAgenda = New claDataAgenda(CByte(_Id_env), _oBag.UserInfo, oDataBase, eSchemaTable.CRMD_Annonce)
    _dvGen = New claDataGenerique(_Id_env, oDataBase)
    _dvSoc = New claDataSociete(CByte(_Id_env), _oBag.UserInfo, oDataBase)
    _AppModif = New claAppModif

    ' The recent and new date thresholds are copied once here, so settings changed later are not
    ' seen by this instance.
    _dv.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
    _dv.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau

  End Sub

#End Region ' Constructors

#Region " Fill Liste Page Agenda "

  ''' <summary>Chargement des Annonces pour la page agenda</summary>
  Public Sub Fill_Liste_Page_agenda(ByVal ds As dsAgendaEvt1, ByVal p_id_user_agenda As Short, ByVal p_date_debut As Date, ByVal p_date_fin As Date)
    ' Pushes the id to refresh before the fill so the data layer can use it for the agenda page
    ' too.
    _dv.ListeParam_Id_ToRefresh = _Annonce_Id_ToRefresh

    _dv.Fill_Liste_Page_agenda(ds, p_id_user_agenda, p_date_debut, p_date_fin)
  End Sub

#End Region

#Region " Interface "

  ''' <summary>
  ''' Constructeur de la detail
  ''' </summary>
  Public Sub New_Detail_Annonce(ByVal ds As dsAnnonce0)

    ' The DataSet is cleared first because Add_Detail_Annonce reads row 0: the single row added
    ' here with id -1 is the one later saved.
    ds.Clear()

    ' ajout de la ligne dans la table annonce 
    ds.crmd_annonce.AddNewRow(-1, CByte(_Id_env))

  End Sub

  ''' <summary>
  ''' Same load as Charger_Detail_Annonce but public; on failure the DataSet is cleared again so the
  ''' caller never keeps a half-filled set.
  ''' </summary>
  Public Function Fill_Detail_Annonce(ByVal ds As dsAnnonce0, ByVal p_id_annonce As Integer) As Boolean


    ' RAZ de la table avant le chargement
    ds.Clear()

    ' Chargement
    If Not _dv.Fill_Detail_Annonce(ds, p_id_annonce) Then
      _ErrorMsg = _dv.ErrorMsg
      ds.Clear()
      Return (False)
    End If


    ' Marks the loaded rows as unchanged, so only edits made after this call count as changes for
    ' the later update.
    ds.AcceptChanges()

    Return (True)

  End Function

  ''' <summary>
  ''' All checks run before BeginTransaction, so a rejected input returns False with nothing to roll
  ''' back; Ctrl_Dates may rewrite the dates before the other checks see the row.
  ''' </summary>
  Public Function Add_Detail_Annonce(ByVal ds As dsAnnonce0) As Boolean
    Dim x As dsAnnonce0.crmd_annonceRow

    x = ds.crmd_annonce(0)

    ' Initialisation des indicateurs avant traitement
    f_Raz_indicateurs()

    f_Set_tracabilite_datarow_ADD(x)

    ' Controles des dates
    If Not Ctrl_Dates(x) Then
      Return (False)
    End If

    ' A row with no maintainer group (0) is refused here; MAJ_Date_Synchro applies the same rule
    ' for updates.
    If (x.id_groupe_user = 0) Then

      _ErrorMsg = "No_Maintainer_Selected"
      Return (False)

    End If

    ' Controles des données 
    If Not Ctrl_Saisie(x) Then
      Return (False)
    End If

    ' Transaction Begin
    oDataBase.BeginTransaction()

    ' A fresh id from the database replaces the -1 given in New_Detail_Annonce; 0 is treated as a
    ' failure to get one.
    x.id_annonce = CInt(oDataBase.GetNextId(eSchemaTable.CRMD_Annonce))

    If x.id_annonce = 0 Then
      _ErrorMsg = "Invalid_id" & oDataBase.ErrorMsg
      GoTo Error_transaction
    End If

    ' Trace
    If Not _AppModif.Trace_Add(eSchemaTable.CRMD_Annonce, x.id_annonce) Then
      _ErrorMsg = _AppModif.ErrorMsg
      GoTo Error_transaction
    End If

    ' Every failure after BeginTransaction jumps to the label below, which rolls back.
    If Not _dv.Update_Detail_Annonce(ds) Then
      _ErrorMsg = _dv.ErrorMsg
      GoTo Error_transaction
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      _ErrorMsg = oDataBase.ErrorMsg
      Return (False)
    End If

    ' Returning here keeps a successful add from falling into the rollback below.
    Return (True)

    ' Erreur => Rollback
Error_transaction:
    ' Reached only by GoTo after an error inside the transaction.
    oDataBase.Rollback()
    Return (False)

  End Function

  ''' <summary>
  ''' Unlike Add_Detail_Annonce, the maintainer group check happens inside MAJ_Date_Synchro, after
  ''' the transaction opens, and a False result is followed by a rollback.
  ''' </summary>
  Public Function Update_Detail_Annonce(ByVal ds As dsAnnonce0) As Boolean
    Dim x As dsAnnonce0.crmd_annonceRow

    x = ds.crmd_annonce(0)

    ' Initialisation des indicateurs avant traitement
    f_Raz_indicateurs()

    f_Set_tracabilite_datarow_UPDATE(x)

    ' Controles des dates
    If Not Ctrl_Dates(x) Then
      Return (False)
    End If

    ' Controles des données 
    If Not Ctrl_Saisie(x) Then
      Return (False)
    End If

    ' Transaction Begin
    oDataBase.BeginTransaction()

    ' Maj des dates de synchro
    If Not MAJ_Date_Synchro(ds, x.id_annonce) Then
      oDataBase.Rollback()
      Return (False)
    End If

    ' And evaluates both sides; the sync columns are set up only when the sync uid was not found
    ' and the agenda uid is blank, and still inside the transaction.
    If x.sync_uid_non_trouve And String.IsNullOrWhiteSpace(x.agenda_uid) Then
      ' Initialisation des colonnes de synchronisation obligatoires (drapeau AGL_Sync)
      _dvAgenda.Colonnes_Sync_Initialiser(x.id_annonce)
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      ' The jump lands on a label with no code, so the function ends and returns the default
      ' False.
      _ErrorMsg = oDataBase.ErrorMsg
      GoTo Error_transaction
    End If

    Return (True)

' Nothing follows the label: the function ends here and returns the default False.
Error_transaction:

  End Function

  Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)

    _dvGen.Update_Date_consultation(eSchemaTable.CRMD_Annonce, p_Id_cle)

  End Sub

#End Region ' Interface

#Region " Modification "

  ''' <summary>
  ''' Loads a fresh copy of the announcement, changes only its two dates and runs only the date
  ''' checks, not the title check.
  ''' </summary>
  Public Function Update_Dates_Annonce(ByVal p_id_annonce As Integer, ByVal p_date_debut As Date, ByVal p_date_fin As Date) As Boolean

    Dim ds As New dsAnnonce0
    Dim dt As dsAnnonce0.crmd_annonceDataTable = ds.crmd_annonce

    dt.IdentifyColumns()

    ' Charger_Detail_Annonce clears the DataSet first, so no row from an earlier id can remain.
    If Not Charger_Detail_Annonce(ds, p_id_annonce) Then
      Return (False)
    End If

    Dim x As dsAnnonce0.crmd_annonceRow = ds.crmd_annonce.FindByid_annonce(p_id_annonce)
    If x Is Nothing Then
      _ErrorMsg = "Nothing_found"
      Return (False)
    End If

    x.date_debut = p_date_debut
    x.date_fin = p_date_fin
    f_Set_tracabilite_datarow_UPDATE(x)

    ' For an unplanned announcement Ctrl_Dates overwrites both dates with ctDATE_MIN, so the dates
    ' passed in are not kept.
    If Not Ctrl_Dates(x) Then
      Return (False)
    End If

    ' Transaction Begin
    oDataBase.BeginTransaction()

    ' Maj des dates de synchro
    If Not MAJ_Date_Synchro(ds, p_id_annonce) Then
      oDataBase.Rollback()
      Return (False)
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      _ErrorMsg = oDataBase.ErrorMsg
      GoTo Error_transaction
    End If

    Return (True)

Error_transaction:

  End Function

  ''' <summary>
  ''' Mirror of Update_Dates_Annonce for the title: only Ctrl_Saisie runs, so a blank or
  ''' whitespace-only title is refused before any transaction.
  ''' </summary>
  Public Function Update_Titre_Annonce(ByVal p_id_annonce As Integer, ByVal p_titre As String) As Boolean

    Dim ds As New dsAnnonce0
    Dim dt As dsAnnonce0.crmd_annonceDataTable = ds.crmd_annonce

    dt.IdentifyColumns()

    If Not Charger_Detail_Annonce(ds, p_id_annonce) Then
      Return (False)
    End If

    Dim x As dsAnnonce0.crmd_annonceRow = ds.crmd_annonce.FindByid_annonce(p_id_annonce)
    If x Is Nothing Then
      _ErrorMsg = "Nothing_found"
      Return (False)
    End If
    x.titre = p_titre
    f_Set_tracabilite_datarow_UPDATE(x)

    If Not Ctrl_Saisie(x) Then
      Return (False)
    End If

    ' Transaction Begin
    oDataBase.BeginTransaction()

    ' Maj des dates de synchro
    If Not MAJ_Date_Synchro(ds, p_id_annonce) Then
      oDataBase.Rollback()
      Return (False)
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      _ErrorMsg = oDataBase.ErrorMsg
      GoTo Error_transaction
    End If

    Return (True)

Error_transaction:

  End Function

#End Region ' Modification

#Region " Suppression Annonce "

  ''' <summary>
  ''' Runs the same checks as Remove_Annonce without changing anything, so a caller can ask before
  ''' offering a removal.
  ''' </summary>
  Public Function Can_Remove_Annonce(ByVal p_id_annonce As Integer) As Boolean

    Dim x As dsAnnonce0.crmd_annonceRow

    ' Initialisation des indicateurs avant traitement
    f_Raz_indicateurs()

    Dim ds As New dsAnnonce0

    ' Chargement
    If Not Charger_Detail_Annonce(ds, p_id_annonce) Then
      Return (False)
    End If

    ' Normalement un seul
    x = ds.crmd_annonce.FindByid_annonce(p_id_annonce)
    If x Is Nothing Then
      _ErrorMsg = "Nothing_found"
      Return (False)
    End If

    ' Suppression interdite si elle est déjà annulée
    If x.annule Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Error_Supress1", "Suppression_Reglement")
      Return (False)
    End If

    ' The answer depends on the user's rights: always True for a super user, otherwise the CRM
    ' modification right and being the creator.
    Return (Ctrl_Dependances(x))

  End Function

  ''' <summary>
  ''' Removal only sets the annule flag; the row stays in the table and can be restored by
  ''' Reactivate_Annonce.
  ''' </summary>
  Public Function Remove_Annonce(ByVal p_id_annonce As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean
    Dim ds As dsAnnonce0
    Dim dt As dsAnnonce0.crmd_annonceRow

    ' Initialisation des indicateurs avant traitement
    f_Raz_indicateurs()

    ds = New dsAnnonce0
    ds.crmd_annonce.IdentifyColumns()

    ' Chargement
    If Not Charger_Detail_Annonce(ds, p_id_annonce) Then
      Return (False)
    End If

    ' Normalement un seul
    dt = ds.crmd_annonce.FindByid_annonce(p_id_annonce)
    If dt Is Nothing Then
      _ErrorMsg = "Nothing_found"
      Return (False)
    End If

    ' Suppression interdite si elle est déjà annulée
    If dt.annule Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Error_Supress1", "Suppression_Annonce")
      Return (False)
    End If

    ' With p_par_synchro_agenda set, the rights check is skipped.
    If Not p_par_synchro_agenda Then

      ' Controle des dependances
      If Not Ctrl_Dependances(dt) Then
        Return (False)
      End If

    End If

    ' Ecriture en bdd du flag annulé
    dt.annule = True

    ' The agenda cancel flag is set only when the call does not come with p_par_synchro_agenda.
    If Not p_par_synchro_agenda Then
      dt.agenda_annule = True
    End If

    f_Set_tracabilite_datarow_UPDATE(dt)

    ' Transaction Begin
    oDataBase.BeginTransaction()

    ' Maj des dates de synchro
    If Not MAJ_Date_Synchro(ds, p_id_annonce) Then
      oDataBase.Rollback()
      Return (False)
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      _ErrorMsg = oDataBase.ErrorMsg
      GoTo Error_transaction
    End If

    Return (True)

Error_transaction:

  End Function

  ''' <summary>
  ''' Reverse of Remove_Annonce: only a cancelled announcement passes, and both cancel flags are
  ''' cleared whatever p_par_synchro_agenda is.
  ''' </summary>
  Public Function Reactivate_Annonce(ByVal p_id_annonce As Integer, Optional ByVal p_par_synchro_agenda As Boolean = False) As Boolean
    Dim ds As New dsAnnonce0
    Dim dt As dsAnnonce0.crmd_annonceRow

    ' Initialisation des indicateurs avant traitement
    f_Raz_indicateurs()

    ds.crmd_annonce.IdentifyColumns()

    ' Chargement
    If Not Charger_Detail_Annonce(ds, p_id_annonce) Then
      Return (False)
    End If

    dt = ds.crmd_annonce.FindByid_annonce(p_id_annonce)
    If dt Is Nothing Then
      _ErrorMsg = "Nothing_found"
      Return (False)
    End If

    ' Seule une annonce annulée se rétablit
    If Not dt.annule Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Error_Reactivate", "Reactivation_Annonce")
      Return (False)
    End If

    If Not p_par_synchro_agenda Then
      If Not Ctrl_Dependances(dt) Then
        Return (False)
      End If
    End If

    dt.annule = False
    dt.agenda_annule = False

    f_Set_tracabilite_datarow_UPDATE(dt)

    ' Transaction Begin
    oDataBase.BeginTransaction()

    If Not MAJ_Date_Synchro(ds, p_id_annonce) Then
      oDataBase.Rollback()
      Return (False)
    End If

    ' COMMIT
    If Not oDataBase.Commit() Then
      ' Here a failed commit returns False directly instead of jumping to a label.
      _ErrorMsg = oDataBase.ErrorMsg
      Return (False)
    End If

    Return (True)

  End Function

#End Region ' Suppression

#Region " Ctrls "

  ''' <summary>
  ''' Shared loader for the edit methods: clear, fill by id and, on failure, copy the data-layer
  ''' error and clear again.
  ''' </summary>
  Private Function Charger_Detail_Annonce(ByVal x As dsAnnonce0, ByVal p_id_annonce As Integer) As Boolean

    ' RAZ de la table avant le chargement
    x.Clear()

    ' Chargement
    If Not _dv.Fill_Detail_Annonce(x, p_id_annonce) Then
      _ErrorMsg = _dv.ErrorMsg
      x.Clear()
      Return (False)
    End If

    Return (True)

  End Function

  Private Function MAJ_Date_Synchro(ByVal x As dsAnnonce0, ByVal p_id_annonce As Integer) As Boolean
    Dim y As dsAnnonce0.crmd_annonceRow

    ' Reads row 0, so callers must have loaded or created exactly the announcement being saved.
    ' Every caller runs this inside an open transaction and rolls back when it returns False.
    y = x.crmd_annonce(0)

    ' Groupe utilisateur obligatoire
    If y.id_groupe_user = 0 Then
      _ErrorMsg = "No_Maintainer_Selected"
      Return (False)
    End If

    ' Extraction des changements au niveau du champs par rapport à la synchro
    If Not _AppModif.Extract_Changes(x, eSchemaTable.CRMD_Annonce, p_id_annonce, x.crmd_annonce.TableName, "") Then
      _ErrorMsg = _AppModif.ErrorMsg
      GoTo Error_transaction
    End If

    ' mise à jour de la fiche Annonce
    If Not _dv.Update_Detail_Annonce(x) Then
      _ErrorMsg = _dv.ErrorMsg
      GoTo Error_transaction
    End If

    Return (True)

Error_transaction:
    Return (False)


  End Function

  Private Function Ctrl_Dates(ByVal x As dsAnnonce0.crmd_annonceRow) As Boolean

    ' Worked example for a planned row: start 2024-03-05 10:00 and end 2024-03-05 09:00 fail the
    ' end-before-start check, which runs before the hours are removed; 14:30 to 16:00 pass, both
    ' become 2024-03-05, and the end is moved to 2024-03-06.
    If Not x.planifie Then

      ' Annonce libres plannings -> pas de dates
      x.date_debut = Constantes.ctDATE_MIN
      x.date_fin = Constantes.ctDATE_MIN

      Return (True)

    End If

    ' Date de début
    If x.date_debut.Year < 2000 Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Date_debut_invalide", "Date_debut")
      Return (False)
    End If

    ' Date de fin
    If x.date_fin.Year > Today.Year + 9 Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Date_fin_invalide", "Date_fin")
      Return (False)
    End If

    ' Compared before truncation, so the time of day still counts here.
    If x.date_fin < x.date_debut Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Date_fin_anterieure", "Date_debut")
      Return (False)
    End If

    ' Suppression des heures
    x.date_debut = x.date_debut.Date
    x.date_fin = x.date_fin.Date

    ' After truncation, equal dates would give an empty range; one day is added so the end comes
    ' after the start.
    If x.date_fin = x.date_debut Then
      x.date_fin = x.date_fin.AddDays(1)
    End If

    Return (True)

  End Function

  ''' <summary>
  ''' Trim makes a title of spaces count as missing.
  ''' </summary>
  Private Function Ctrl_Saisie(ByVal x As dsAnnonce0.crmd_annonceRow) As Boolean

    ' Titre
    If (x.titre.Trim().Length = 0) Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Titre_Manquant", "Annonce")
      Return (False)
    End If

    Return (True)

  End Function

  ''' <summary>
  ''' Checks run in this order: a super user always passes, then the CRM modification right is
  ''' required, then the user must be the creator of the row.
  ''' </summary>
  Private Function Ctrl_Dependances(ByVal x As dsAnnonce0.crmd_annonceRow) As Boolean

    If _oBag.UserInfo.SuperUser Then
      Return (True)
    End If

    If Not _oBag.UserInfo.Modification_CRM_Autorisee Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "User_Modif", "Modif_Reglement")
      Return (False)
    End If

    If (x.id_user_creation <> _oBag.UserInfo.Id_User) Then
      _ErrorMsg = Loc.GetText(Asy.IdRes, "Wrong_user", "Annonce_alt")
      Return (False)
    Else

      Return (True)
    End If

  End Function

#End Region ' Ctrls

#Region " Liste "

  ''' <summary>Alimente le DataSet de la liste</summary>
  Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

    ' The parameters must be pushed before the fill, because the data layer builds its query from
    ' them.
    Set_Parametres_Liste_Parametrable_Annonces(dt_Champs)
    _dv.Fill_Liste_Parametrable_Annonces(ds_Liste, p_Demande_Requete)

    ' Only a list request gets the key and icon column; a count request leaves the DataSet
    ' untouched.
    If p_Demande_Requete = eDemandeRequeteSQL.Liste Then

      If ds_Liste.Tables(0).Columns.Contains(cLISTE_ALIAS + cNUM_COLONNE_ALIAS) Then

        Dim pk(1) As DataColumn
        pk(0) = ds_Liste.Tables(0).Columns(cLISTE_ALIAS + cNUM_COLONNE_ALIAS)
        ds_Liste.Tables(0).PrimaryKey = pk

      End If

      ' Ajout de la colonne icone dans le ds_Liste
      f_Ajouter_colonne_icone_ligne(ds_Liste)

    End If

  End Sub

  ''' <summary>
  ''' Shared by Fill_Liste and Get_RowCount, so the count and the list use the same filter, cancel
  ''' option and refresh id.
  ''' </summary>
  Private Sub Set_Parametres_Liste_Parametrable_Annonces(ByVal x As dsListeConfig.dtListeChampDataTable)

    Dim g As New claAppSociete(_oBag)

    ' These columns are forced into the query whatever fields the list configuration selects.
    x.RequireField("id_user_creation")
    x.RequireField("id_groupe_user")
    x.RequireField("id_societe")
    x.RequireField("id_contact")
    x.RequireField("annule")

    With _dv

      ' The field table is handed to the data layer, which keeps it for the next fill.
      .dt_Champs = x

      ' Filtre
      .ListeParam_Filtre = _Annonce_Filtre_DataBase
      .ListeParam_InclureAnnules = _Annonce_InclureAnnules
      .ListeParam_Id_ToRefresh = _Annonce_Id_ToRefresh

    End With

  End Sub

  Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount

    Set_Parametres_Liste_Parametrable_Annonces(dt_Champs)

    ' Count request: no DataSet is passed and the number is read from Result_Count.
    _dv.Fill_Liste_Parametrable_Annonces(Nothing, eDemandeRequeteSQL.Count)

    Return (_dv.Result_Count)

  End Function

  ''' <summary>
  ''' Example: "*42" gives "id = 42"; "*" alone is too short and goes to the title search, which
  ''' matches p_oSoundex.Ref_Exactly against crmd_annonce.titre.
  ''' </summary>
  Public Function Construire_Filtre_soundex(ByVal p_oSoundex As CalreVo.Kernel.claSoundex, ByVal p_Texte_saisi As String, ByVal p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex

    Dim inf_critere As String = String.Empty    ' Critere de recherche
    Dim critere As Integer                      ' Id rch

    ' Construction d'un critère
    If p_Texte_saisi.StartsWith(cSTAR) AndAlso p_Texte_saisi.Length > 1 Then

      ' recherche par id
      critere = -1
      ' Parses what follows the star; "*abc" fails to parse.
      If Not Integer.TryParse(p_Texte_saisi.Substring(1), critere) Then
        ' TryParse sets the output to 0 on failure, so -1 is restored: "*abc" gives "id = -1".
        critere = -1
      End If

      ' on ajout le filtre par le critere id 
      CalreVo.Kernel.SqlTools.addAnd(inf_critere, String.Format("id = {0}", critere))

    Else

      ' on ajout le filtre soundex
      CalreVo.Kernel.SqlTools.addLikeMidFilter(inf_critere, p_oSoundex.Ref_Exactly, cPREFIXE_ENTITY_ALIAS & "crmd_annonce.titre" & cSUFFIXE_COL_ALIAS_SOUND)

    End If

    Return (inf_critere)

  End Function

#End Region

End Class
