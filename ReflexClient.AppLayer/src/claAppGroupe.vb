' Reads and writes group rows (crmd_groupe) for the rest of the client and serves the configurable
' list through IAppListeParam. Every write follows one sequence: reset indicators, set
' traceability on the row, open a transaction on oDataBase, check the label and compute its
' soundex, record the change, write, then commit. Any failure rolls back and leaves its message in
' _ErrorMsg for the caller. Deletion is soft: the annule flag is switched, and a group with
' sociétés attached cannot be deleted. The list settings are kept in fields and copied into _Data
' by Manage_ListeParam_Select before each Fill_Liste query.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.fctGenerales

Partial Public Class claAppGroupe
    Inherits claAppRoot
    Implements IAppListeParam

#Region "ATTRIBUTES"

    ''' <summary>
    ''' Group data access used by every method here; after a lookup returns True, the answer is read
    ''' from its Result_Id or Result_Libelle.
    ''' </summary>
    Private _Data As claDataGroupe
    ''' <summary>
    ''' Left Nothing until CanRemove_Groupe first needs a société count, then built on the same
    ''' oDataBase as _Data.
    ''' </summary>
    Private _DataSociete As claDataSociete
    Private _DataGenerique As claDataGenerique
    Private _oAppModif As claAppModif
    ''' <summary>
    ''' Used only by f_AdoSoundex to fill the soundex column from the label.
    ''' </summary>
    Private _mySoundex As CalreVo.Kernel.claSoundex
    Private _privilege_changerLogin As Boolean

    Private _bIndicateur As Boolean

    ''' <summary>
    ''' Cache for the label of group id 0, filled by f_Get_Default_Lib_Groupe; an empty value means
    ''' it has not been loaded yet.
    ''' </summary>
    Private _ErrorMsg_BeforeGetTelecoms As String = ""
    Private _InclureAnnules As Boolean = False
    ''' <summary>
    ''' Passed to _Data as ListeParam_Id_Groupe by Manage_ListeParam_Select; -1 until a caller sets
    ''' it.
    ''' </summary>
    Private _Id_Unique As Integer = -1
    Private _Filtre_DataBase As String = ""
    Private _Filtre_DataSet As String = ""
    Private _Tables_Liees As List(Of eSchemaTable) = New List(Of eSchemaTable)
    Private _ListeParam_Select As String = ""

    ''' <summary>
    ''' Column that Fill_Liste makes the primary key of the result table when the selection contains
    ''' it.
    ''' </summary>
    Private Const col_id As String = "id_groupe"
    ''' <summary>
    ''' Separator between the default label and the counter that f_AdoSoundex appends, giving
    ''' &lt;label&gt;\1, &lt;label&gt;\2 and so on.
    ''' </summary>
    Private Const costAntislash As String = "\"
    Private Const msgIdcompta As String = "Identifiant de groupe non attribué : "
    Private Const msgtitre_Supprimer As String = "Supprimer"
    Private Const msgcd_Compte_Deja_Supprime As String = "Ce groupe est déjà supprimé."
    Private Const msgcd_Compte_Deja_UnSupprime As String = "Ce groupe n'est pas supprimé."
    Private Const msgLibellé As String = "Groupe"
    Private Const msgErreur As String = "Erreur"
    ''' <summary>
    ''' %1 receives the conflicting label, passed as the extra argument in f_AdoSoundex.
    ''' </summary>
    Private Const msgdéjà_utilisé As String = "Le libellé %1 est déjà utilisé."
    Private Const msgAttention As String = "Attention"
    Private Const msgsoci_élément_lié As String = "Une société est rattachée à ce groupe."
    Private Const msgsoci_élément_li_et As String = "%1 sociétés sont rattachées à ce groupe."

#End Region

#Region "NEW"

    ''' <summary>
    ''' The privilege and the recent/new dates are read from the bag once here, so later changes to
    ''' the bag are not seen by this instance.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag)
        MyBase.New(p_Bag)

        _Data = New claDataGroupe(_Id_env, _oBag.UserInfo, oDataBase)
        _Data.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        _Data.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau
        _DataGenerique = New claDataGenerique(_Id_env, oDataBase)
        _oAppModif = New claAppModif()
        _DataSociete = Nothing
        _mySoundex = New CalreVo.Kernel.claSoundex
        _privilege_changerLogin = _oBag.UserInfo.Privilege.Get(ePrivilege.Changer_Login)
        _bIndicateur = False

    End Sub

#End Region

#Region "READONLY PROPERTIES"

    Public ReadOnly Property LastRequest() As String Implements IAppListeParam.LastRequest
        Get
            If IsNothing(_Data) Then : Return ""
            Else : Return _Data.LastRequest : End If
        End Get

    End Property
    Public ReadOnly Property Prefixe_Colonnes As String Implements IAppListeParam.Prefixe_Colonnes
        Get
            Return ""
        End Get
    End Property
#End Region

#Region "PROPERTIES IAppListeParam"
    Public Property InclureAnnules As Boolean Implements IAppListeParam.InclureAnnules
        Set(ByVal value As Boolean)
            _InclureAnnules = value
        End Set
        Get
            Return _InclureAnnules
        End Get
    End Property

    Public Property Filtre_DataBase() As String Implements IAppListeParam.Filtre_DataBase
        Set(ByVal value As String)
            _Filtre_DataBase = value
        End Set
        Get

            Return _Filtre_DataBase
        End Get
    End Property

    Public Property Filtre_DataSet() As String Implements IAppListeParam.Filtre_DataSet
        Set(ByVal value As String)
            _Filtre_DataSet = value
        End Set
        Get

            Return _Filtre_DataSet
        End Get
    End Property

    Public Property ListeParam_Select() As String Implements IAppListeParam.ListeParam_Select
        Set(ByVal value As String)
            _ListeParam_Select = value
        End Set
        Get

            Return _ListeParam_Select
        End Get
    End Property

    Public Property Id_Unique As Integer Implements IAppListeParam.Id_Unique
        Set(ByVal value As Integer)
            _Id_Unique = value
        End Set
        Get
            Return _Id_Unique
        End Get
    End Property

    Public ReadOnly Property Tables_Liees As List(Of eSchemaTable) Implements IAppListeParam.Tables_Liees
        Get
            Return _Tables_Liees
        End Get
    End Property
#End Region

#Region "Actions Public"

    ''' <summary>
    ''' Clears the dataset before filling it, then calls Set_Filter_Row on each row; AcceptChanges
    ''' marks the loaded rows Unchanged so they are not taken for pending edits.
    ''' </summary>
    Public Sub Fill_Liste_Groupe(ByVal ds As dsGroupe1)
        ds.Clear()
        _Data.Fill_Liste_groupe(ds)
        For Each row As dsGroupe1.crmd_groupeRow In ds.crmd_groupe.Rows
            Call Set_Filter_Row(row)
        Next

        ds.AcceptChanges()

    End Sub

    Public Sub New_Detail_Groupe(ByVal ds As dsGroupe0)
        ds.Clear()
        ' The new row gets id 0; f_AdoSoundex then treats any existing group with the same label
        ' as a clash, and Add_Detail_Groupe replaces the 0 with a real id.
        ds.crmd_groupe.AddNewRow(0, _Id_env)
    End Sub

    Public Sub Fill_Detail_Groupe(ByVal ds As dsGroupe0, p_id_groupe As Integer)
        ds.Clear()
        _Data.Fill_Detail_groupe(ds, p_id_groupe)
    End Sub

    ''' <summary>
    ''' Expects the row to add at index 0 of crmd_groupe. The label check runs before GetNextId, so
    ''' a duplicate label fails before an id is requested. Each failing step rolls back, but a
    ''' failed Commit only returns its error.
    ''' </summary>
    Public Function Add_Detail_Groupe(ByVal ds As dsGroupe0) As Boolean

        Dim drGroupe As dsGroupe0.crmd_groupeRow = CType(ds.crmd_groupe.Rows(0), dsGroupe0.crmd_groupeRow)

        Call f_Raz_indicateurs()

        Call Me.f_Set_tracabilite_datarow_ADD(drGroupe)

        oDataBase.BeginTransaction()

        If Not f_AdoSoundex(drGroupe) Then
            oDataBase.Rollback()
            Return False
        End If

        drGroupe.id_groupe = oDataBase.GetNextId(eSchemaTable.Crm_Groupe)
        ' For an Integer, Nothing compares as 0, so GetNextId returning 0 counts as failure and
        ' the database error is appended to msgIdcompta.
        If drGroupe.id_groupe = Nothing Then
            _ErrorMsg = msgIdcompta & oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _oAppModif.Trace_Add(eSchemaTable.Crm_Groupe, drGroupe.id_groupe) Then
            _ErrorMsg = _oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not _Data.Update_Detail_groupe(ds) Then
            _ErrorMsg = _Data.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Same sequence as Add_Detail_Groupe without id allocation; the row keeps its own id, so
    ''' saving it under its unchanged label passes the duplicate check.
    ''' </summary>
    Public Function Update_Detail_Groupe(ByVal ds As dsGroupe0) As Boolean

        Dim drGroupe As dsGroupe0.crmd_groupeRow = CType(ds.crmd_groupe.Rows(0), dsGroupe0.crmd_groupeRow)

        Call f_Raz_indicateurs()

        Call Me.f_Set_tracabilite_datarow_UPDATE(drGroupe)

        oDataBase.BeginTransaction()

        If Not f_AdoSoundex(drGroupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Update_Entity_Groupe(ds, drGroupe.id_groupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)
        _DataGenerique.Update_Date_consultation(eSchemaTable.Crm_Groupe, p_Id_cle)
    End Sub

    ''' <summary>
    ''' Soft delete: the group is reloaded from the database rather than taken from the screen,
    ''' annule is set and favori cleared. The row is changed before the transaction opens, but it
    ''' lives only in the local dsGroupe, so a failure leaves nothing behind.
    ''' </summary>
    Public Function Remove_Groupe(ByVal p_id_Groupe As Integer) As Boolean

        Call f_Raz_indicateurs()

        Dim dsGroupe As New dsGroupe0
        dsGroupe.crmd_groupe.IdentifyColumns()
        If Not _Data.Fill_Detail_groupe(dsGroupe, p_id_Groupe) Then
            _ErrorMsg = _Data.ErrorMsg
            Return False
        End If

        Dim row As dsGroupe0.crmd_groupeRow = CType(dsGroupe.crmd_groupe.Rows(0), dsGroupe0.crmd_groupeRow)
        ' Deleting twice is refused with a message rather than treated as success.
        If row.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, msgtitre_Supprimer, msgcd_Compte_Deja_Supprime) 'CD_COMPTE_DEJA_SUPPRIME
            Return False
        End If

        row.annule = True
        row.favori = False

        Call Me.f_Set_tracabilite_datarow_UPDATE(row)

        oDataBase.BeginTransaction()

        ' The société count runs after BeginTransaction, between the load and the write.
        If Not CanRemove_Groupe(p_id_Groupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Update_Entity_Groupe(dsGroupe, p_id_Groupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reverses Remove_Groupe by clearing annule; favori, cleared on deletion, stays False.
    ''' </summary>
    Public Function UnRemove_Groupe(ByVal p_id_Groupe As Integer) As Boolean

        Call f_Raz_indicateurs()

        Dim dsGroupe As New dsGroupe0
        dsGroupe.crmd_groupe.IdentifyColumns()
        If Not _Data.Fill_Detail_groupe(dsGroupe, p_id_Groupe) Then
            _ErrorMsg = _Data.ErrorMsg
            Return False
        End If

        Dim row As dsGroupe0.crmd_groupeRow = CType(dsGroupe.crmd_groupe.Rows(0), dsGroupe0.crmd_groupeRow)
        If Not row.annule Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, msgtitre_Supprimer, msgcd_Compte_Deja_UnSupprime) 'CD_COMPTE_DEJA_UNSUPPRIME
            Return False
        End If

        row.annule = False
        Call Me.f_Set_tracabilite_datarow_UPDATE(row)

        oDataBase.BeginTransaction()

        If Not CanUnRemove_Groupe(p_id_Groupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Update_Entity_Groupe(dsGroupe, row.id_groupe) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True



    End Function

    ''' <summary>
    ''' Id 0 returns the cached default label; any other id queries the database on every call and
    ''' returns "" if the lookup fails.
    ''' </summary>
    Public Function Get_Lib_Groupe(ByVal p_Id_Groupe As Integer) As String
        Select Case p_Id_Groupe
            Case 0 : Return f_Get_Default_Lib_Groupe()
            Case Else
                If Not _Data.GetLibelle_ById(p_Id_Groupe) Then : Return "" : End If
                Return _Data.Result_Libelle
        End Select

    End Function

    ''' <summary>
    ''' The first call reads id 0 and caches its label. If the lookup fails, the cache is still
    ''' empty, so "" is returned and the next call tries again; an empty label read from the
    ''' database is also queried again on every call.
    ''' </summary>
    Private Function f_Get_Default_Lib_Groupe() As String

        If _ErrorMsg_BeforeGetTelecoms.Length = 0 Then
            If Not _Data.GetLibelle_ById(0) Then : Return _ErrorMsg_BeforeGetTelecoms : End If
            _ErrorMsg_BeforeGetTelecoms = _Data.Result_Libelle
        End If

        Return _ErrorMsg_BeforeGetTelecoms

    End Function
    Public Sub Fill_Opport_ToolTip(ByVal ds As dsGroupe2, ByVal p_Id_Env As Integer, ByVal p_Id_Groupe As Integer)
        ds.Clear()
        _Data.Fill_Groupe_ToolTip(ds, p_Id_Env, p_Id_Groupe)
    End Sub

#End Region

#Region "Actions Private"

    ''' <summary>
    ''' Records the changes through Extract_Changes before writing, with both text arguments empty.
    ''' It opens no transaction of its own, so each caller rolls back when it returns False.
    ''' </summary>
    Private Function Update_Entity_Groupe(ByVal ds As dsGroupe0, ByVal p_id_groupe As Integer) As Boolean

        If Not _oAppModif.Extract_Changes(ds, eSchemaTable.Crm_Groupe, p_id_groupe, "", "") Then
            _ErrorMsg = _oAppModif.ErrorMsg : Return False
        End If

        If Not _Data.Update_Detail_groupe(ds) Then
            _ErrorMsg = _Data.ErrorMsg : Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns False with _ErrorMsg set when a lookup fails or the label clashes; otherwise it may
    ''' fill a blank label and always sets the soundex.
    ''' </summary>
    Private Function f_AdoSoundex(ByVal curRow As dsGroupe0.crmd_groupeRow) As Boolean

        Dim Id_Groupe As Integer = 1
        Dim cpt As Integer = 0

        ' A label of spaces only counts as blank and is replaced. For example, if <label>\1 and
        ' <label>\2 exist, the loop tries \1, then \2, then \3; Result_Id for \3 is 0, so the loop
        ' stops and the row keeps <label>\3.
        If curRow.lib_groupe.Trim.Length = 0 Then
            While Id_Groupe > 0
                cpt += 1

                curRow.lib_groupe = Loc.GetText(Asy.IdRes, msgLibellé, "") & costAntislash & cpt.ToString

                If Not _Data.GetId_ByLibelle(curRow.lib_groupe) Then
                    _ErrorMsg = _Data.ErrorMsg : Return False
                End If

                Id_Groupe = _Data.Result_Id
            End While

        Else

            ' The label is looked up exactly as entered, with its spaces; trimming only decides
            ' whether it counts as blank.
            If Not _Data.GetId_ByLibelle(curRow.lib_groupe) Then
                _ErrorMsg = _Data.ErrorMsg : Return False
            End If

            Id_Groupe = _Data.Result_Id

            'vérifier qu'on a bien trouvé un id
            If Id_Groupe > 0 And Not Id_Groupe = curRow.id_groupe Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, msgErreur, msgdéjà_utilisé, curRow.lib_groupe)
                Return False
            End If
        End If


        ' The soundex is cut to the MaxLength of the soundex column so the value fits on write.
        curRow.soundex = _mySoundex.CalcSpellingSoundex(curRow.lib_groupe, curRow.crmd_groupeTable.soundexColumn.MaxLength)

        Return True


    End Function


    ''' <summary>
    ''' Counts the sociétés attached to group x. A count of 1 gives the singular message and more
    ''' than 1 the plural message with the count; only a count of 0 or less lets deletion go on.
    ''' </summary>
    Private Function CanRemove_Groupe(ByVal x As Integer) As Boolean
        Dim nb_Users As Integer
        If _DataSociete Is Nothing Then _DataSociete = New claDataSociete(_Id_env, _oBag.UserInfo, oDataBase)

        If Not _DataSociete.Count_ByIdGroupe(x) Then
            _ErrorMsg = _DataSociete.ErrorMsg
            Return False
        End If
        nb_Users = _DataSociete.Result_Count

        Select Case nb_Users
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, msgAttention, msgsoci_élément_lié)
                Return False
            Case Is > 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, msgAttention, msgsoci_élément_li_et, nb_Users.ToString)
                Return False
        End Select

        Return True

    End Function

    Private Function CanUnRemove_Groupe(ByVal x As Integer) As Boolean
        Return True
    End Function

#End Region


#Region "LISTING PARAMETRABLE"

    ''' <summary>
    ''' Copies the list settings into _Data; Fill_Liste calls it before every query so _Data uses
    ''' the current filter, selection, annule setting and Id_Unique.
    ''' </summary>
    Private Sub Manage_ListeParam_Select(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable)
        With _Data
            .dt_Champs = dt_Champs
            .ListeParam_Select = _ListeParam_Select
            .ListeParam_Filtre = _Filtre_DataBase
            .ListeParam_InclureAnnules = _InclureAnnules
            .ListeParam_Id_Groupe = _Id_Unique
        End With
    End Sub

    ''' <summary>Une ligne de la liste des groupes n'a pas de colonnes de filtre (mes, équipe, visible) : rien à poser.</summary>
    Private Sub Set_Filter_Row(ByVal p_row As dsGroupe1.crmd_groupeRow)
    End Sub

    ' Fonction permettant d'obtenir un nombre de lignes pour une requete donnée 
    Public Function Get_RowCount(ByVal dt_Champs As dsListeConfig.dtListeChampDataTable) As Integer Implements IAppListeParam.Get_RowCount
        Return 0
    End Function
    ' Execution de la requete paramétrée 
    Public Sub Fill_Liste(ByVal ds_Liste As DataSet, _
                          ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, _
                          ByVal p_Demande_Requete As eDemandeRequeteSQL) Implements IAppListeParam.Fill_Liste

        Call Manage_ListeParam_Select(dt_Champs)
        ' The same call serves every request type in p_Demande_Requete; only an Executer request
        ' gets the post-processing below.
        _Data.Fill_Liste_Parametrable_Groupes(ds_Liste, p_Demande_Requete)

        If p_Demande_Requete = eDemandeRequeteSQL.Executer Then
            ' Ajout des colonnes Icones pour les liens
            If ds_Liste.Tables(0).Columns.Contains(col_id) Then
                Dim pk(1) As DataColumn
                pk(0) = ds_Liste.Tables(0).Columns(col_id)

                ' A primary key on id_groupe lets callers locate a row with Rows.Find by group id.
                ds_Liste.Tables(0).PrimaryKey = pk
            End If

            Call f_Ajouter_colonne_icone_ligne(ds_Liste)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Construction de la chaine de filtre par Soundex pour les recherche par nom ou libellé
    ''' </summary>
    ''' <param name="p_Texte_saisi">Texte saisi par l'utilisateur pour cibler les valeurs à récupérer</param>
    ''' <returns>Chaine a associer au filtre Where</returns>
    Public Function Construire_Filtre_soundex(p_oSoundex As CalreVo.Kernel.claSoundex, p_Texte_saisi As String, p_Nom_colonne_soundex As String) As String Implements IAppListeParam.Construire_Filtre_soundex

        Dim l_Id As Integer
        Dim results As String = String.Empty

        ' Text starting with "Id=" is taken as an id search: the part after the three characters
        ' is parsed, and a non-numeric part leaves l_Id at -1.
        If p_Texte_saisi.StartsWith("Id=") AndAlso p_Texte_saisi.Length > 1 Then
            l_Id = -1
            If Not Integer.TryParse(p_Texte_saisi.Substring(3), l_Id) Then
                l_Id = -1
            End If
            CalreVo.Kernel.SqlTools.addAnd(results, String.Format("", l_Id))
        Else
            ' Any other text adds three LIKE filters from the soundex object, exact form first on
            ' the named column, then spelling and soundex with an empty column name.
            CalreVo.Kernel.SqlTools.addLikeMidFilter(results, p_oSoundex.Ref_Exactly, p_Nom_colonne_soundex)
            CalreVo.Kernel.SqlTools.addLikeMidFilter(results, p_oSoundex.Ref_Spelling, "")
            CalreVo.Kernel.SqlTools.addLikeMidFilter(results, p_oSoundex.Ref_Soundex, "")
        End If

        Return results

    End Function

End Class
