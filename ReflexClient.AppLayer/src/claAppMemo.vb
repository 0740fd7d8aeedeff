' Provides the application-level operations for notes (memos) attached to a record of one table:
' list and detail loading, creation, editing, soft deletion, attachments and a parameterised list
' view. Each public operation hands its dataset to the claDataMemo layer, records change traces
' through claAppModif and delegates attachments to claAppPJ. Write operations clear the error
' indicators first, check the title, then group the database calls in a BeginTransaction/Commit
' pair and roll back on the first failure. On failure a method returns False and leaves the
' message in _ErrorMsg. The list interface expects filter properties to be set before Fill_Liste,
' which copies them into the data layer.
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.Common.Datasets_dérivés

Partial Public Class claAppMemo
    Inherits claAppRoot
    Implements IAppListeParam

#Region "Variables"
    ''' <summary>
    ''' Kept from the constructor argument.
    ''' </summary>
    Private _AppBaseCliente As ClaAppLayer

    Private _AppModif As claAppModif
    Private _AppPJ As claAppPJ
    ''' <summary>
    ''' Data access for notes; created with the table given to the constructor and reused by every
    ''' fill and update.
    ''' </summary>
    Private _Data As DataLayer.claDataMemo
    Private _DataSoc As DataLayer.claDataSociete
    Private _DataGen As DataLayer.claDataGenerique
    ''' <summary>
    ''' Table the notes belong to; stamped into new rows and used for the column prefix.
    ''' </summary>
    Private _Id_Table As eSchemaTable

    Private _Date_Debut_Periode As Date
    Private _Date_Fin_Periode As Date
    Private _InclureAnnules As Boolean = False

    ''' <summary>
    ''' Note id passed to the data layer as ListeParam_Id_Memo when the list is prepared; starts at
    ''' -1.
    ''' </summary>
    Private _Id_unique As Integer
    ''' <summary>
    ''' Database filter text copied to the data layer as ListeParam_Filtre before each list fill.
    ''' </summary>
    Private _Filtre_DataBase As String
    Private _Filtre_DataSet As String

    '====================================================================================
    ' Conteneur des Tables liée aux colonnes filtrées dans la DB
    '====================================================================================
    Private _ListeParam_Liste_Tables As SortedList(Of eSchemaTable, String)

    '====================================================================================
    ' Liste des Tables liées.
    '====================================================================================
    Private _Tables_Liees As List(Of eSchemaTable)

#End Region

    ''' <summary>
    ''' The data layer must exist before its dates and the label for notes with no company are set
    ''' on it. _Id_Table is assigned after _Data is built, so the constructor passes p_Id_Table
    ''' directly to the objects that need it.
    ''' </summary>
    Public Sub New(p_Bag As Common.claBag,
                   p_oBaseCliente As ClaAppLayer,
                   p_Id_Table As eSchemaTable)
        MyBase.New(p_Bag)
        _AppBaseCliente = p_oBaseCliente

        _ListeParam_Liste_Tables = New SortedList(Of eSchemaTable, String)

        _ListeParam_Select = String.Empty

        _Data = New DataLayer.claDataMemo(CByte(_Id_env), _oBag.UserInfo, oDataBase, p_Id_Table)
        _Data.Date_Recent = _oBag.UserGlobalSettings.Date_Recent

        _DataSoc = New DataLayer.claDataSociete(CByte(_Id_env), _oBag.UserInfo, oDataBase)
        _Data.Lib_SansSociete = Loc.GetText(Asy.IdRes, "Contact_Memo") ' 'cependant, aucune modification n'a été effectuée'"   '@20902**

        _DataGen = New DataLayer.claDataGenerique(_Id_env, oDataBase)

        _AppModif = New claAppModif

        _Filtre_DataBase = String.Empty
        _Filtre_DataSet = String.Empty
        _Id_unique = -1

        _ListeParam_Filtre_Notes = String.Empty
        _ListeParam_Filtre_Fiches = String.Empty

        'Variables supplémentaires
        _Id_Table = p_Id_Table
        _AppPJ = New claAppPJ(_oBag, p_Id_Table)
        _Data.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau
        _Tables_Liees = New List(Of eSchemaTable)

    End Sub

    ''' <summary>
    ''' Returns an empty string instead of failing when the data layer has not been created.
    ''' </summary>
    Public ReadOnly Property LastRequest() As String _
           Implements IAppListeParam.LastRequest
        Get
            If _Data Is Nothing Then
                Return ""
            Else
                Return _Data.LastRequest
            End If
        End Get
    End Property

#Region "Proprietés pour IAppListeParam"

    Public ReadOnly Property Prefixe_Colonnes As String _
           Implements IAppListeParam.Prefixe_Colonnes
        Get
            ' Resolved from the schema on each call, so it follows the table chosen in the
            ' constructor.
            Return oDataBase.Schema.Get_NomTable(_Id_Table)
        End Get
    End Property


    Public Property InclureAnnules() As Boolean _
        Implements IAppListeParam.InclureAnnules
        Get
            Return _InclureAnnules
        End Get
        Set(ByVal Value As Boolean)
            _InclureAnnules = Value
        End Set
    End Property

    Public Property Filtre_DataBase() As String _
           Implements IAppListeParam.Filtre_DataBase
        Get
            Return _Filtre_DataBase
        End Get
        Set(ByVal Value As String)
            _Filtre_DataBase = Value
        End Set
    End Property

    Public Property Filtre_DataSet() As String _
           Implements IAppListeParam.Filtre_DataSet
        Get
            Return _Filtre_DataSet
        End Get
        Set(ByVal Value As String)
            _Filtre_DataSet = Value
        End Set
    End Property

    Private _ListeParam_Filtre_Notes As String
    Private _ListeParam_Filtre_Fiches As String
    ''' <summary>
    ''' Auto-property; the constructor sets its backing field to an empty string.
    ''' </summary>
    Public Property ListeParam_Select As String Implements IAppListeParam.ListeParam_Select
    Public Property Id_Unique() As Integer Implements IAppListeParam.Id_Unique
        Get
            Return _Id_unique
        End Get
        Set(ByVal Value As Integer)
            _Id_unique = Value
        End Set
    End Property
    ''' <summary>
    ''' Handed by reference to the data layer in f_Preparer_Filtres_Liste, so a list replaced here
    ''' takes effect on the next Fill_Liste.
    ''' </summary>
    Public Property ListeParam_Liste_Tables() As SortedList(Of eSchemaTable, String)
        Get
            Return _ListeParam_Liste_Tables
        End Get
        Set(value As SortedList(Of eSchemaTable, String))
            _ListeParam_Liste_Tables = value
        End Set
    End Property

    Public Property ListeParam_Filtre_Notes() As String
        Get
            Return _ListeParam_Filtre_Notes
        End Get
        Set(ByVal Value As String)
            _ListeParam_Filtre_Notes = Value
        End Set
    End Property

    Public Property ListeParam_Filtre_Fiches() As String
        Get
            Return _ListeParam_Filtre_Fiches
        End Get
        Set(ByVal Value As String)
            _ListeParam_Filtre_Fiches = Value
        End Set
    End Property

    Public ReadOnly Property Tables_Liees() As List(Of eSchemaTable) _
           Implements IAppListeParam.Tables_Liees
        Get
            ' Returns the live list, so callers can add tables to it directly.
            Return _Tables_Liees
        End Get
    End Property

#End Region

    '==================================================================================================
    '1. Traitement de l'affichage de la liste des memos pour l'entité donnée
    '==================================================================================================
    Public Sub Fill_Liste_Memo(ds As dsMemo1, p_id_cle As Integer)

        ' Clearing first keeps rows from a previous entity out of the result.
        ds.Clear()

        _Data.Fill_Liste_Memo(ds, p_id_cle, #12/31/2999#)

        'Chargement des PJ pour chaque memo
        _AppPJ.Fill_Liste_PJ_Tous_les_memos_1_Entite(ds, p_id_cle)

        ' Marks all loaded rows as unchanged so that later change detection does not treat them as
        ' new.
        ds.AcceptChanges()
        Return
    End Sub
    ''' <summary>
    ''' Loads one note into ds and returns False with the data layer's message if it cannot be read;
    ''' ds is cleared again on failure so the caller never works on partial rows.
    ''' </summary>
    Public Function Fill_Detail_Memo(ds As dsMemo0,
                                     p_id_Memo As Integer
                                     ) As Boolean

        ds.Clear()

        If _Data.Fill_Detail_Memo(ds, p_id_Memo) = False Then
            _ErrorMsg = _Data.ErrorMsg
            ds.Clear()
            Return False
        End If

        ds.AcceptChanges()
        Return True

    End Function
    ''' <summary>
    ''' Same pattern as Fill_Detail_Memo, but fills the combined note-and-attachments dataset
    ''' through the tooltip query.
    ''' </summary>
    Public Function Fill_Detail_Memo_Et_Pj(ds As dsMemo2,
                                           p_id_Memo As Integer
                                           ) As Boolean

        ds.Clear()

        If _Data.Fill_Detail_Memo_ToolTip(ds, p_id_Memo) = False Then
            _ErrorMsg = _Data.ErrorMsg
            ds.Clear()
            Return False
        End If

        ds.AcceptChanges()
        Return True

    End Function
    ''' <summary>Nouvelle note rattachée à l'enregistrement p_Id_Cle de la table de la classe.</summary>
    Public Sub New_Detail_Memo(ds As dsMemo0, p_Id_Cle As Integer)

        ' Builds a blank row in the Added state; id_memo stays 0 until Add_Detail_Memo asks the
        ' database for the next id. The dataset keeps only this row because of the Clear.
        Dim dr As dsMemo0.crmd_memoRow

        ds.Clear()
        dr = ds.crmd_memo.Newcrmd_memoRow()
        dr.id_memo = 0
        dr.id_env = CByte(_Id_env)
        dr.id_table = CShort(_Id_Table)
        dr.id_cle_table = p_Id_Cle
        dr.id_categorie_memo = 0
        dr.titre = ""
        dr.memo = ""
        dr.code_couleur = ""
        dr.annule = False
        dr.id_user_creation = CShort(_Id_user)
        dr.id_user_modif = CShort(_Id_user)
        ds.crmd_memo.Addcrmd_memoRow(dr)

    End Sub

    ''' <summary>Enregistre les changements d'une note (contrôles, traçabilité).</summary>
    Public Function Update_Detail_Memo(ds As dsMemo0) As Boolean

        ' Precondition: the dataset holds the note in its first row, as left by Fill_Detail_Memo
        ' or New_Detail_Memo.
        Dim dr As dsMemo0.crmd_memoRow = CType(ds.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)

        Call f_Raz_indicateurs()

        ' Traceability fields are stamped before validation, so a rejected title still leaves the
        ' row stamped.
        Call f_Set_tracabilite_datarow_UPDATE(dr)

        ' Validation fails before the transaction is opened, so nothing needs rolling back.
        If f_Controle_Saisie_Memo(dr) = False Then Return False

        oDataBase.BeginTransaction()

        If f_Enregistrer_Modification_Memo(ds, dr.id_memo) = False Then
            oDataBase.Rollback()
            Return False
        End If

        ' A failed commit is reported from the database object, not from the data layer.
        If oDataBase.Commit() = False Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Inserts the note built by New_Detail_Memo. The Do loop runs once: each failure exits it with
    ''' bOk False, and success sets bOk True, which ends it. It serves as a block that can be left
    ''' early.
    ''' </summary>
    Public Function Add_Detail_Memo(ds As dsMemo0) As Boolean

        Dim dr As dsMemo0.crmd_memoRow
        Dim bOk As Boolean

        dr = CType(ds.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)

        Call f_Raz_indicateurs()

        Call f_Set_tracabilite_datarow_ADD(dr)

        'Controles obligatoires
        If f_Controle_Saisie_Memo(dr) = False Then Return False

        bOk = False
        Do While bOk = False
            oDataBase.BeginTransaction()

            ' The new id is written into the row before the trace and the update, so both use the
            ' same id. A returned 0 is treated as failure.
            dr.id_memo = CInt(oDataBase.GetNextId(eSchemaTable.crmd_memo))
            If dr.id_memo = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "The_creation_of_the_note_failed_0") &
                       oDataBase.ErrorMsg
                oDataBase.Rollback()
                bOk = False
                Exit Do
            End If

            'Inscription de la tache dans MARKUP
            If _AppModif.Trace_Add(eSchemaTable.crmd_memo, dr.id_memo) = False Then
                _ErrorMsg = _AppModif.ErrorMsg
                oDataBase.Rollback()
                bOk = False
                Exit Do
            End If

            'Inscription de la tache dans DOCUMENT
            'Rien à ajouter dans Document

            'Mise à jour des champs du memo
            If _Data.Update_Detail_Memo(ds) = False Then
                _ErrorMsg = _Data.ErrorMsg
                oDataBase.Rollback()
                bOk = False
                Exit Do
            End If

            'Validation de la création du memo
            If oDataBase.Commit() = False Then
                _ErrorMsg = oDataBase.ErrorMsg
                bOk = False
                Exit Do
            End If

            bOk = True
        Loop

        Return bOk

    End Function
    ''' <summary>
    ''' Records a change to a stored note without an edited dataset: it reloads the note, stamps it
    ''' as modified and extracts changes, then saves through f_Enregistrer_Modification_Memo, which
    ''' extracts changes a second time with its own label. No transaction is opened here. The Do
    ''' loop only allows early exit.
    ''' </summary>
    Public Function Tracer_Modification_Memo(p_Id_memo As Integer) As Boolean

        Dim dsMemo As dsMemo0
        Dim drMemo As dsMemo0.crmd_memoRow
        Dim bOk As Boolean

        Call f_Raz_indicateurs()

        bOk = False
        Do While bOk = False
            dsMemo = New dsMemo0

            With dsMemo.crmd_memo
                ' Column identification is prepared on the empty table before it is filled.
                .IdentifyColumns()

                If _Data.Fill_Detail_Memo(dsMemo, p_Id_memo) = False Then
                    _ErrorMsg = _Data.ErrorMsg
                    Exit Do
                End If

                drMemo = CType(dsMemo.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)
                Call f_Set_tracabilite_datarow_UPDATE(drMemo)

                If _AppModif.Extract_Changes(dsMemo, eSchemaTable.crmd_memo, p_Id_memo, String.Empty, String.Empty) = False Then
                    _ErrorMsg = _AppModif.ErrorMsg
                    Exit Do
                End If

            End With

            bOk = True
        Loop

        If bOk = False Then Return False

        ' Reached only when the load and first extraction succeeded, so dsMemo is set.
        Return f_Enregistrer_Modification_Memo(dsMemo, p_Id_memo)

    End Function
    ''' <summary>
    ''' Passes the note id straight to the generic data layer for the crmd_memo table.
    ''' </summary>
    Public Sub Update_Date_consultation(p_Id_cle As Integer)
        _DataGen.Update_Date_consultation(eSchemaTable.crmd_memo, p_Id_cle)
    End Sub

    ''' <summary>
    ''' Deletes a note by setting annule to True rather than removing the row, then removes all its
    ''' attachments. The first loop loads and marks the note; the second writes the change and the
    ''' attachment removal in one transaction.
    ''' </summary>
    Public Function Remove_Memo(p_id_Memo As Integer) As Boolean

        Dim dsMemo As dsMemo0
        Dim drMemo As dsMemo0.crmd_memoRow
        Dim bOk As Boolean

        Call f_Raz_indicateurs()

        bOk = False
        Do While bOk = False
            dsMemo = New dsMemo0

            With dsMemo.crmd_memo
                .IdentifyColumns()

                If _Data.Fill_Detail_Memo(dsMemo, p_id_Memo) = False Then
                    _ErrorMsg = _Data.ErrorMsg
                    Exit Do
                End If

                drMemo = CType(dsMemo.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)

                'Tag du memo comme effacé
                If drMemo.annule Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "YesNo_Delete")
                    Exit Do
                End If

                drMemo.annule = True

            End With

            bOk = True
        Loop

        If bOk = False Then Return False

        bOk = False
        Do While bOk = False
            'Inscription de la suppression dans MARKUP
            Call f_Set_tracabilite_datarow_UPDATE(drMemo)
            oDataBase.BeginTransaction()
            'Inscription de la suppression dans DOCUMENT
            If f_Enregistrer_Modification_Memo(dsMemo, p_id_Memo) = False Then
                oDataBase.Rollback()
                bOk = False
                Exit Do
            End If
            'Suppression de toutes les PJ du memo
            If _AppPJ.Remove_Toutes_PJ_Memo(p_id_Memo) = False Then
                oDataBase.Rollback()
                ' After the rollback the connection is switched back to the main database.
                oDataBase.UseBaseCRM()
                bOk = False
                Exit Do
            End If
            'Validation la suppression du memo
            If oDataBase.Commit() = False Then
                _ErrorMsg = oDataBase.ErrorMsg
                bOk = False
                Exit Do
            End If

            bOk = True
        Loop

        Return bOk

    End Function
    ''' <summary>
    ''' Maps a numeric table id to a localised heading. The Enum.IsDefined check stops an undefined
    ''' number from being cast; it stays unknown and yields an empty string, as does any defined
    ''' table without a case here. For example, a value matching pmeg_gen_service returns the
    ''' "DepartementsHeader_1" text.
    ''' </summary>
    Public Function GetLibTable(ByVal p_idTable As Int16) As String
        Dim lIdTable As eSchemaTable = eSchemaTable.unknown

        If System.Enum.IsDefined(GetType(eSchemaTable), CInt(p_idTable)) Then
            lIdTable = CType(p_idTable, eSchemaTable)
        End If

        Select Case lIdTable
            Case eSchemaTable.pmeg_gen_activite
                Return Loc.GetText(Asy.IdRes, "ActivitiesHeader_1") ' "Activités"   '@20603
            Case eSchemaTable.pmeg_gen_groupe_personne
                Return Loc.GetText(Asy.IdRes, "ResourcesGroupsHeader_1") ' "Groupes de personnes"   '@20608
            Case eSchemaTable.pmeg_gen_fonction
                Return Loc.GetText(Asy.IdRes, "FunctionsHeader_1") ' "Fonctions"                    '@20605
            Case eSchemaTable.pmeg_gen_type_lien_personne
                Return Loc.GetText(Asy.IdRes, "LinksListsHeader_1") ' "Etats de liaison"          '@20609
            Case eSchemaTable.pmeg_gen_service
                Return Loc.GetText(Asy.IdRes, "DepartementsHeader_1") ' "Services"                    '@20606
            Case eSchemaTable.sy_Signet
                Return Loc.GetText(Asy.IdRes, "Bookmark") ' "signet"                    '@20640
            Case eSchemaTable.cribl_liste
                Return Loc.GetText(Asy.IdRes, "Campaign") ' "liste de suivi"                    '@20639
            Case eSchemaTable.unknown
                Return String.Empty
        End Select

        Return String.Empty

    End Function
    ''' <summary>
    ''' Shared save step for Tracer_Modification_Memo and Remove_Memo: change extraction must come
    ''' before the update, because writing the row changes what can be compared. It opens no
    ''' transaction; the caller owns it.
    ''' </summary>
    Private Function f_Enregistrer_Modification_Memo(dsMemo As dsMemo0, p_Id_memo As Integer) As Boolean

        Dim bOk As Boolean

        bOk = False
        Do While bOk = False

            If _AppModif.Extract_Changes(dsMemo, eSchemaTable.crmd_memo, p_Id_memo, Loc.GetText(Asy.IdRes, "Close_Note_Suppress"), String.Empty) = False Then
                _ErrorMsg = _AppModif.ErrorMsg
                bOk = False
                Exit Do
            End If

            'Mise à jour du memo
            If _Data.Update_Detail_Memo(dsMemo) = False Then
                _ErrorMsg = _Data.ErrorMsg
                bOk = False
                Exit Do
            End If

            bOk = True
        Loop

        Return bOk

    End Function
    ''' <summary>
    ''' The filters must be copied to the data layer before the query runs. Only a Normal request
    ''' gets the icon column; other request kinds return right after the query.
    ''' </summary>
    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        f_Preparer_Filtres_Liste(dt_Champs)

        _Data.Fill_Liste_Parametrable_Notes(ds_Liste, p_Demande_Requete)

        If p_Demande_Requete <> eDemandeRequeteSQL.Normal Then Exit Sub

        f_Ajouter_colonne_icone_ligne(ds_Liste)

    End Sub

    ''' <summary>
    ''' Always returns 0 whatever fields are passed.
    ''' </summary>
    Public Function Get_RowCount(dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer _
           Implements IAppListeParam.Get_RowCount

        Return 0   'A ne pas utiliser pour une page web

    End Function
    ''' <summary>
    ''' Copies the list settings of this object into the data layer, so any property change must
    ''' happen before Fill_Liste. The claAppSociete instance is created from the shared bag.
    ''' </summary>
    Private Sub f_Preparer_Filtres_Liste(dt_Champs As dsListeConfig.dtListeChampDataTable)

        Dim oAppSoc As New claAppSociete(_oBag)

        'Requêtage de la liste des Memos
        dt_Champs.RequireField(Loc.GetText(Asy.IdRes, "Time_1"))     'Date de début de période   '@20997
        dt_Champs.RequireField(Loc.GetText(Asy.IdRes, "Weekly_1"))    'Date de fin de période     '@20998
        dt_Champs.RequireField(Loc.GetText(Asy.IdRes, "Modified_1"))  'Fichier des PJ            '@21045
        dt_Champs.RequireField("")
        dt_Champs.RequireField("")

        ' Shares the field table and the table list by reference with the data layer, not by copy.
        With _Data
            .dt_Champs = dt_Champs
            .ListeParam_Liste_Tables = _ListeParam_Liste_Tables
            .ListeParam_Filtre = _Filtre_DataBase
            .ListeParam_Filtre_Fiches = _ListeParam_Filtre_Fiches
            .ListeParam_InclureAnnules = _InclureAnnules
            .ListeParam_Id_Memo = _Id_unique
        End With

    End Sub

    ''' <summary>
    ''' Two cases: text that starts with the prefix and has more characters takes the special
    ''' branch, and anything else becomes a mid-text LIKE filter on the given column. Text that is
    ''' exactly one character long also takes the LIKE path.
    ''' </summary>
    Public Function Construire_Filtre_soundex(ByVal p_oSoundex As claSoundex,
                                               ByVal p_Texte_saisi As String,
                                               ByVal p_Nom_colonne_soundex As String) As String _
           Implements IAppListeParam.Construire_Filtre_soundex
        Dim sFiltre As String = String.Empty
        Dim idSign As Integer

        If p_Texte_saisi.StartsWith(cFirstLetter_Filtre_Soundex_Prefix) Then
            If p_Texte_saisi.Length > 1 Then
                idSign = -1
                ' Everything after the first character is parsed as an integer; prefix followed by
                ' "42" gives 42, followed by "ab" gives -1.
                If Integer.TryParse(p_Texte_saisi.Substring(1), idSign) = False Then
                    idSign = -1
                End If

                SqlTools.addAnd(sFiltre, String.Format("", idSign))
                Return sFiltre
            End If
        End If

        ' The searched value comes from the soundex object's Ref_Exactly, not from the raw text
        ' typed.
        SqlTools.addLikeMidFilter(sFiltre, p_oSoundex.Ref_Exactly, p_Nom_colonne_soundex)

        Return sFiltre

    End Function

#Region "Gestion des PJ"

    Public Sub Fill_Liste_PJ(ds As dsDocHeader1,
                              p_id_memo As Integer)
        _AppPJ.Fill_Liste_PJ_1_Memo(ds, p_id_memo)
    End Sub

    ''' <summary>
    ''' Takes the table, record key and note id from the first row, so the note must already be
    ''' saved with a real id. After the file is attached, the note is traced as modified through
    ''' Tracer_Modification_Memo.
    ''' </summary>
    Public Function Add_PJ_Fichier(ds As dsMemo0,
                                    ByVal p_Chemin As String) As Boolean

        Dim dr As dsMemo0.crmd_memoRow

        dr = CType(ds.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)
        With dr
            If _AppPJ.Add_PJ_Fichier(.id_table, .id_cle_table, .id_memo, p_Chemin) = False Then
                _ErrorMsg = _AppPJ.ErrorMsg
                Return False
            End If
            Tracer_Modification_Memo(.id_memo)
        End With

        Return True

    End Function
    ''' <summary>
    ''' Same as Add_PJ_Fichier, but the attachment content comes from the byte array instead of
    ''' being read from the path.
    ''' </summary>
    Public Function Add_PJ_Buffer(ds As dsMemo0,
                          ByVal p_Chemin As String,
                          ByRef p_Donnees_Ori() As Byte) As Boolean

        Dim dr As dsMemo0.crmd_memoRow

        dr = CType(ds.crmd_memo.Rows(0), dsMemo0.crmd_memoRow)
        With dr
            If _AppPJ.Add_PJ_Buffer(.id_table, .id_cle_table, .id_memo, p_Chemin, p_Donnees_Ori) = False Then
                _ErrorMsg = _AppPJ.ErrorMsg
                Return False
            End If
            Tracer_Modification_Memo(.id_memo)
        End With

        Return True

    End Function
    ''' <summary>
    ''' Passes only the document id to the attachment layer and copies its message on failure.
    ''' </summary>
    Public Function Remove_PJ(p_id_Doc As Integer) As Boolean
        If _AppPJ.Remove_PJ(p_id_Doc) = False Then
            _ErrorMsg = _AppPJ.ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' On success the ByRef argument receives the temporary file name chosen by the attachment
    ''' layer.
    ''' </summary>
    Public Function Extract_PJ_To_TempFile(p_Row As dsDocHeader1.crmd_doc_headerRow,
                                           ByRef p_NomFichier_Temp As String) As Boolean

        If _AppPJ.Extract_PJ_To_TempFile(p_Row, p_NomFichier_Temp) = False Then
            _ErrorMsg = _AppPJ.ErrorMsg
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Overload for callers holding only the document id, file name and extension instead of a
    ''' header row.
    ''' </summary>
    Public Function Extract_PJ_To_TempFile(p_id_doc As Integer,
                                            p_nom_fichier As String,
                                            p_extension_doc As String,
                                            ByRef p_NomFichier_Temp As String) As Boolean
        If _AppPJ.Extract_PJ_To_TempFile(p_id_doc, p_nom_fichier, p_extension_doc, p_NomFichier_Temp) = False Then
            _ErrorMsg = _AppPJ.ErrorMsg
            Return False
        End If

        Return True

    End Function

#End Region

    Private Function f_Controle_Saisie_Memo(dr As dsMemo0.crmd_memoRow) As Boolean

        ' Trim makes a title made only of spaces count as empty; "   " has length 0 after trimming
        ' and is rejected.
        If dr.titre.Trim.Length = 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "The_title_is_empty_0")
            Return False
        End If

        Return True   'ok

    End Function

End Class
