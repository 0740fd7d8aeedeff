Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Configuration des champs personnalisés (méta-champs) d'une table : onglets, champs, séparateurs,
''' listes de valeurs ; et leur place dans les listes paramétrables (groupes et champs).
''' </summary>
Public Class claAppMetaConfig
    Inherits claAppRoot

    ''' <summary>
    ''' The table is fixed at construction. It scopes the rows that New_Detail_Champ creates and the
    ''' tabs that ListeParam_Get_table_Groupes lists.
    ''' </summary>
    Private _Id_Table As eSchemaTable
    Private _oData As claDataMetaConfig
    ''' <summary>
    ''' _ds_MetaList and _dt_Contexte are built on first read only, then kept for the life of the
    ''' instance.
    ''' </summary>
    Private _ds_MetaList As dsMetaList0
    Private _dt_Contexte As DataTable

    ''' <summary>
    ''' _Id_env is set before _oData is created, so the data object gets the same environment and
    ''' table as this instance.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_env As Integer, ByVal p_Id_Table As eSchemaTable)
        MyBase.New(p_oBag)
        _Id_env = p_Id_env
        _Id_Table = p_Id_Table
        _oData = New claDataMetaConfig(p_Id_env, p_Id_Table, oDataBase)
    End Sub

#Region "Propriétés"

    ''' <summary>Listes de valeurs des méta-champs de l'environnement.</summary>
    Public ReadOnly Property ds_MetaList As dsMetaList0
        Get
            ' If the fill fails, f_Executer only records the message in _ErrorMsg. The empty
            ' dataset stays cached, and later reads do not try again.
            If _ds_MetaList Is Nothing Then
                _ds_MetaList = New dsMetaList0
                ' Fills the first table of the dataset, found by its name, with "id_meta_list" as
                ' the key column.
                f_Executer(Sub() Call New claDataGenerique(_Id_env, oDataBase).Fill_Liste_Rapide_avec_Env(_ds_MetaList, _ds_MetaList.Tables(0).TableName, "id_meta_list"))
            End If
            Return _ds_MetaList
        End Get
    End Property

    ''' <summary>Tables qui peuvent avoir des méta-champs (contexte), code et libellé.</summary>
    Public ReadOnly Property dt_Contexte As DataTable
        Get
            If _dt_Contexte Is Nothing Then
                _dt_Contexte = New DataTable("Contexte")
                _dt_Contexte.Columns.Add("Code", GetType(Integer))
                _dt_Contexte.Columns.Add("Libelle", GetType(String))
                ' This is a fixed list of eight tables. Code holds the enum's integer value.
                ' Libelle is looked up under "Contexte_" plus the enum name, with the enum name
                ' passed as the default text.
                For Each l_Table As eSchemaTable In {eSchemaTable.crmd_societe, eSchemaTable.crmd_contact, eSchemaTable.crmd_etablissement,
                                                     eSchemaTable.crmd_opport, eSchemaTable.crmd_rdv, eSchemaTable.crmd_tache,
                                                     eSchemaTable.crmd_memo, eSchemaTable.crmd_projet}
                    _dt_Contexte.Rows.Add(CInt(l_Table), Loc.GetText(Asy.IdRes, "Contexte_" & l_Table.ToString(), l_Table.ToString()))
                Next
            End If
            Return _dt_Contexte
        End Get
    End Property

#End Region

#Region "Champs"

    ''' <summary>
    ''' Like every Fill_ method here, this one runs through f_Executer: an error is not raised to
    ''' the caller but left in _ErrorMsg, which the caller must check.
    ''' </summary>
    Public Sub Fill_Liste_Champs(ByVal ds As dsMetaChamp0)
        f_Executer(Sub() _oData.Fill_Liste_Champs(ds))
    End Sub

    Public Sub Fill_Detail_Champ(ByVal ds As dsMetaChamp0, ByVal p_id_meta_champ As Integer)
        f_Executer(Sub() _oData.Fill_Detail_Champ(ds, p_id_meta_champ))
    End Sub

    ''' <summary>Nouvelle ligne de champ (non enregistrée), du type donné.</summary>
    Public Function New_Detail_Champ(ByVal ds As dsMetaChamp0, ByVal p_Type_Champ As eTypeMetaChamp) As Boolean
        ' The table is cleared first, so on success ds holds exactly one row. Add_Splitter relies
        ' on this when it reads row 0. id_meta_champ and num_champ both take the same next number
        ' from _oData.
        f_Raz_indicateurs()
        Try
            ds.crmp_meta_champ.Clear()
            Dim l_Row As dsMetaChamp0.crmp_meta_champRow = ds.crmp_meta_champ.Newcrmp_meta_champRow()
            l_Row.id_meta_champ = _oData.Get_Next_num_champ()
            l_Row.num_champ = l_Row.id_meta_champ
            l_Row.id_table = CShort(_Id_Table)
            l_Row.type_champ = CShort(p_Type_Champ)
            l_Row.lib_champ = ""
            l_Row.actif = True
            l_Row.id_meta_list = 0
            l_Row.nb_decimale = 0
            l_Row.ecran_nb_lignes = 1
            ds.crmp_meta_champ.Addcrmp_meta_champRow(l_Row)
            Return True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adding goes through the same save path as updating. Any difference lies in the rows that ds
    ''' carries.
    ''' </summary>
    Public Function Add_Detail_Champ(ByVal ds As dsMetaChamp0) As Boolean
        Return Update_Detail_Champ(ds)
    End Function

    Public Function Update_Detail_Champ(ByVal ds As dsMetaChamp0) As Boolean
        f_Raz_indicateurs()
        If Not _oData.Update_Detail_Champ(ds) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

    Public Function Get_Next_num_ligne(ByVal p_Id_Onglet As Integer, ByVal p_num_colonne As Integer) As Integer
        Return _oData.Get_Next_num_ligne(p_Id_Onglet, p_num_colonne)
    End Function

    Public Function Update_Onglet_Colonne_Champ(ByVal p_id_Meta_champ As Integer, ByVal p_id_onglet As Integer, ByVal p_num_colonne As Integer) As Boolean
        f_Raz_indicateurs()
        If Not _oData.Update_Onglet_Colonne_Meta_Champ(p_id_Meta_champ, p_id_onglet, p_num_colonne) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>Séparateur : un champ vide placé en bas d'une colonne d'un onglet.</summary>
    Public Function Add_Splitter(ByVal p_Id_Onglet As Integer, ByVal p_num_colonne As Integer, ByVal p_Type As eTypeMetaChamp) As Boolean
        ' The order matters here. The new row must exist before it is placed, and it is placed
        ' after the current last line of that tab column, then saved.
        Dim ds As New dsMetaChamp0
        If Not New_Detail_Champ(ds, p_Type) Then Return False
        Dim l_Row As dsMetaChamp0.crmp_meta_champRow = ds.crmp_meta_champ(0)
        l_Row.id_meta_onglet = p_Id_Onglet
        l_Row.ecran_num_colonne = CShort(p_num_colonne)
        ' The narrowing CShort conversions sit outside any Try. A line or column number above
        ' 32767 therefore throws to the caller instead of returning False.
        l_Row.ecran_num_ligne = CShort(Get_Next_num_ligne(p_Id_Onglet, p_num_colonne))
        Return Add_Detail_Champ(ds)
    End Function

    ''' <summary>
    ''' The champ is removed by id alone, whatever its type.
    ''' </summary>
    Public Function Remove_Splitter(ByVal p_id_Meta_champ As Integer) As Boolean
        f_Raz_indicateurs()
        If Not _oData.Remove_Champ(p_id_Meta_champ) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Onglets et listes de valeurs"

    Public Sub Fill_Liste_Onglets_ByTable(ByVal ds As dsMetaOnglet0, ByVal p_id_table As Integer, ByVal p_trier_par_libelle As Boolean)
        f_Executer(Sub() _oData.Fill_Liste_Onglets_ByTable(ds, p_id_table, p_trier_par_libelle))
    End Sub

    Public Function Exists_1_Champ_ByOnglet(ByVal p_Id_Onglet As Integer) As Boolean
        Return _oData.Exists_1_Champ_ByOnglet(p_Id_Onglet)
    End Function

    ''' <summary>Enregistrer les onglets modifiés (un onglet supprimé est remplacé par p_Id_Remplacement).</summary>
    Public Function Remove_Onglet(ByVal ds As DataSet, ByVal p_Id_Table As Integer, ByVal p_Id_Remplacement As Integer) As Boolean
        f_Raz_indicateurs()
        ' A Nothing dataset counts as nothing to save and returns True.
        If ds Is Nothing Then Return True
        Try
            Dim l_Generique As New claDataGenerique(_Id_env, oDataBase)
            ' The adapter is built on the first table of ds, so the modified tabs must sit in
            ' Tables(0).
            l_Generique.Initialiser_Adapter_Liste(ds, ds.Tables(0).TableName)
            If Not l_Generique.Update_Liste(ds) Then
                _ErrorMsg = l_Generique.ErrorMsg
                Return False
            End If
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function

    Public Sub Fill_Liste_Meta_Elt_ByList(ByVal ds As dsMetaListElt0, ByVal p_id_Meta_list As Integer)
        f_Executer(Sub() _oData.Fill_Liste_Meta_Elt_ByList(ds, p_id_Meta_list))
    End Sub

    Public Sub Fill_Liste_Meta_Elt_ByList(ByVal ds As dsMetaListElt0, ByVal p_id_Meta_list As Integer, ByVal p_trier_par_libelle As Boolean)
        f_Executer(Sub() _oData.Fill_Liste_Meta_Elt_ByList(ds, p_id_Meta_list, p_trier_par_libelle))
    End Sub

#End Region

#Region "Listes paramétrables"

    ''' <summary>Un groupe par onglet de méta-champs de la table (nommé p_Prefixe et le n° d'onglet).</summary>
    Public Sub ListeParam_Get_table_Groupes(ByRef p_dt_Groupes As dsListeConfig.dtListeGroupeDataTable, ByVal p_ParentName As String, ByVal p_Prefixe As String)
        Dim ds As New dsMetaOnglet0
        Fill_Liste_Onglets_ByTable(ds, CInt(_Id_Table), False)
        ' Compute on an empty table returns DBNull, which CInt cannot convert, hence the row-count
        ' guard. New groups continue after the existing maximum: with positions 1 to 4 already
        ' present, three tabs get 5, 6 and 7. An empty table starts at 1.
        Dim l_Position As Integer = If(p_dt_Groupes.Rows.Count = 0, 0, CInt(p_dt_Groupes.Compute("MAX([Position])", "")))
        For Each l_Onglet As DataRow In ds.Tables(0).Rows
            Dim l_Groupe As dsListeConfig.dtListeGroupeRow = p_dt_Groupes.NewdtListeGroupeRow()
            ' The key is p_Prefixe followed by the tab id, for example "mc" and 12 give "mc12".
            ' ListeParam_Get_table_Champs builds the same key from id_meta_onglet, so both calls
            ' must use the same prefix for fields to land in their tab's group.
            l_Groupe.GroupName = p_Prefixe & CStr(l_Onglet("id_meta_onglet"))
            l_Groupe.LongName = CStr(l_Onglet("lib_meta_onglet"))
            l_Groupe.ParentName = p_ParentName
            l_Position += 1
            l_Groupe.Position = l_Position
            p_dt_Groupes.Rows.Add(l_Groupe)
        Next
    End Sub

    ''' <summary>Les méta-champs actifs de la table, dans le groupe de leur onglet (voir ListeParam_Get_table_Groupes).</summary>
    Public Sub ListeParam_Get_table_Champs(ByVal p_dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Prefixe As String)
        Dim ds As New dsMetaChamp0
        Fill_Liste_Champs(ds)
        For Each l_Champ As dsMetaChamp0.crmp_meta_champRow In ds.crmp_meta_champ
            ' Inactive fields and champs of type empty, which are how Add_Splitter creates
            ' separators, are left out of the lists.
            If Not l_Champ.actif OrElse l_Champ.type_champ = eTypeMetaChamp.empty Then Continue For
            ' The field key is the prefix plus num_champ. When AddNewRow returns Nothing, the
            ' champ is skipped.
            Dim l_Row As dsListeConfig.dtListeChampRow = p_dt_Champs.AddNewRow(p_Prefixe & CStr(l_Champ.num_champ))
            If l_Row Is Nothing Then Continue For
            l_Row.GroupName = p_Prefixe & CStr(l_Champ.id_meta_onglet)
            l_Row.HeaderText = l_Champ.lib_champ
            l_Row.LongName = l_Champ.lib_champ
            l_Row.Num_Champ = l_Champ.num_champ
            l_Row.Id_Meta_List = l_Champ.id_meta_list
            l_Row.DecimalDigits = l_Champ.nb_decimale
            ' Every listed meta-field starts neither checked nor required.
            l_Row.Checked = False
            l_Row.Required = False
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Indicators are reset, then the action runs, and any exception becomes _ErrorMsg. Nothing is
    ''' rethrown or returned, so callers learn of a failure only through ErrorMsg.
    ''' </summary>
    Private Sub f_Executer(ByVal p_Action As Action)
        f_Raz_indicateurs()
        Try
            p_Action()
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
    End Sub

End Class
