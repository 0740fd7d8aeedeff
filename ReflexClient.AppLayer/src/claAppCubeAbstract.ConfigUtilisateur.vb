Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public MustInherit Class claAppCubeAbstract : Inherits claAppRoot

#Region " DECLARATIONS "

    Protected _oDataLayer As claDataBaseClient
    Protected _NomTableRestriction As String
    Public Filtre_Commerciaux_ou_Acheteurs As String
    Public Filtre_Restriction_Complement_SQL As String

#Region " SCHEMA "

#End Region

#End Region

#Region " INTERFACE PUBLIQUE "

#Region " CONFIGURATION UTILISATEUR "

    ''' <summary>
    ''' Only rows changed since the table's last AcceptChanges are examined, because GetChanges
    ''' returns just those rows. Each changed measure is matched to a schema field by FieldName, and
    ''' its GroupName and Position are copied into the schema and the environment registry where
    ''' they differ. Measures with no matching schema field are ignored.
    ''' </summary>
    Public Sub Memoriser_Position_Mesures(ByVal p_dtMesure As dsCubeConfig.dtCubeMesureDataTable)

        ' GetChanges returns Nothing when no row was added, modified or deleted, and in that case
        ' the method does nothing at all.
        Dim dt As dsCubeConfig.dtCubeMesureDataTable = p_dtMesure.GetChanges
        Dim liste_cle As String
        Dim sauve As Boolean = False
        If Not dt Is Nothing Then
            For Each l_Cube_Mesure As dsCubeConfig.dtCubeMesureRow In dt.Rows
                ' The lookup is by FieldName alone, so a measure whose field is missing from
                ' _dsCubeSchema.dtCubeChamp is skipped without any error.
                Dim g_Cube_Champ As dsCubeSchema.dtCubeChampRow = _dsCubeSchema.dtCubeChamp.FindByFieldName(l_Cube_Mesure.FieldName)
                If Not g_Cube_Champ Is Nothing Then
                    If g_Cube_Champ.GroupName <> l_Cube_Mesure.GroupName Then
                        g_Cube_Champ.GroupName = l_Cube_Mesure.GroupName
                        ' The registry key is built from the schema field's RacineCle and not from
                        ' the measure row, so both writes for a field go under that field's own
                        ' root.
                        liste_cle = g_Cube_Champ.RacineCle & ""
                        Registre_WriteKey_Env(liste_cle, l_Cube_Mesure.GroupName, False)
                        sauve = True
                    End If
                    ' Position is compared with the measure's PositionDispo, which is the value
                    ' written to both the schema and the registry.
                    If g_Cube_Champ.Position <> l_Cube_Mesure.PositionDispo Then
                        g_Cube_Champ.Position = l_Cube_Mesure.PositionDispo
                        liste_cle = g_Cube_Champ.RacineCle & ""
                        Registre_WriteKey_Env(liste_cle, l_Cube_Mesure.PositionDispo, False)
                        sauve = True
                    End If
                End If
            Next
            ' sauve is set only when some value really changed. So an edit that changes nothing
            ' leaves the last-config timestamp alone and keeps the schema's pending changes.
            If sauve Then
                Registre_WriteKey_Env(cst_Derniere_Config_Cube, DateTimeTools.DateTimeToISO(Now), False)
                ' AcceptChanges makes the copied values the new baseline of _dsCubeSchema, so a
                ' later GetChanges there will not report them again.
                _dsCubeSchema.AcceptChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows are handled by state. Added rows go to GroupeRow_Enregistrer. Deleted rows are removed
    ''' through GroupeRow_Supprimer only when the schema holds a non-standard group of that name.
    ''' Other changed rows have their LongName, ParentName and Position compared with the schema
    ''' group, and each difference is written to the schema and the registry.
    ''' </summary>
    Public Sub Memoriser_Position_Groupes(ByVal p_dtGroupe As dsMesureConfig.dtGroupeDataTable)
        Dim dtPref As dsMesureConfig.dtGroupeDataTable = p_dtGroupe.GetChanges
        Dim liste_cle As String
        Dim sauve As Boolean = False
        If Not dtPref Is Nothing Then
            For Each l_Groupe As dsMesureConfig.dtGroupeRow In dtPref.Rows
                ' An added row is saved as a whole and then skips the field-by-field comparison
                ' below.
                If l_Groupe.RowState = DataRowState.Added Then
                    GroupeRow_Enregistrer(l_Groupe)
                    sauve = True
                    Continue For
                ElseIf l_Groupe.RowState = DataRowState.Deleted Then
                    ' Reading a column of a Deleted row throws in ADO.NET. RejectChanges restores
                    ' the row in this GetChanges copy so that GroupName can be read. The caller's
                    ' p_dtGroupe is not the table being changed here.
                    l_Groupe.RejectChanges()
                    Dim g_Gr = _dsCubeSchema.dtCubeGroupe.FindByGroupName(l_Groupe.GroupName)
                    ' Groups flagged Standard, and names unknown to the schema, are never deleted.
                    ' Their deletion is dropped silently by the Continue For below.
                    If Not g_Gr Is Nothing AndAlso Not g_Gr.Standard Then
                        GroupeRow_Supprimer(l_Groupe)
                        sauve = True
                        Continue For
                    End If
                    Continue For
                End If
                Dim g_Groupe = _dsCubeSchema.dtCubeGroupe.FindByGroupName(l_Groupe.GroupName)
                If Not g_Groupe Is Nothing Then
                    If g_Groupe.LongName <> l_Groupe.LongName Then
                        g_Groupe.LongName = l_Groupe.LongName
                        ' For comparisons the key root comes from the edited group row's
                        ' RacineCle, whereas the measure method uses the schema row's root.
                        liste_cle = l_Groupe.RacineCle & ""
                        Registre_WriteKey_Env(liste_cle, l_Groupe.LongName, False)
                        sauve = True
                    End If
                    If g_Groupe.ParentName <> l_Groupe.ParentName Then
                        g_Groupe.ParentName = l_Groupe.ParentName
                        liste_cle = l_Groupe.RacineCle & ""
                        Registre_WriteKey_Env(liste_cle, l_Groupe.ParentName, False)
                        sauve = True
                    End If
                    If g_Groupe.Position <> l_Groupe.Position Then
                        g_Groupe.Position = l_Groupe.Position
                        liste_cle = l_Groupe.RacineCle & ""
                        Registre_WriteKey_Env(liste_cle, l_Groupe.Position, False)
                        sauve = True
                    End If
                End If
            Next
            If sauve Then
                ' Groups are reloaded from their sources before AcceptChanges, so the refreshed
                ' rows become the accepted baseline.
                Refresh_Groupes()
                Registre_WriteKey_Env(cst_Derniere_Config_Cube, DateTimeTools.DateTimeToISO(Now), False)
                _dsCubeSchema.AcceptChanges()
            End If
        End If

    End Sub

#End Region

    ''' <summary>Recharger les groupes du schéma (standard, puis ceux du registre) après leur enregistrement.</summary>
    Private Sub Refresh_Groupes()
        Dim ds_registre As New dsRegistre0
        ' The registry read is filtered by the cube-config constant joined with the trimmed
        ' environment id and a semicolon.
        oDataBase.Registre.Fill_Liste_Registre(ds_registre, cst_REGISTRE_CONFIG_Cube_All & _Id_env.ToString.Trim & ";")
        ' Clearing the table first means groups are rebuilt from scratch and not merged with the
        ' old rows.
        _dsCubeSchema.dtCubeGroupe.Clear()
        LoadListeGroupes()
        ' Charge_RegistreGroupes runs twice on the same registry data, first with True and then
        ' with False, after LoadListeGroupes has supplied the standard groups.
        Charge_RegistreGroupes(ds_registre, True)
        Charge_RegistreGroupes(ds_registre, False)
    End Sub

#Region " REMPLISSAGE DES LISTE DE CHOIX POUR LES FILTRES "


    ''' <summary>
    ''' ds is replaced by a new DataSet, so the caller always receives a fresh object. p_Nom_Table
    ''' chooses the source: geographic lists through claDataGeo, several code lists through
    ''' _oAppCache, users through claDataUser, and anything else through FillBindingSource or the
    ''' generic loader. Every branch except the FillBindingSource one returns True whatever the
    ''' loader did.
    ''' </summary>
    Public Function Fill_Liste_CodeLibelle(ByRef ds As DataSet, ByVal p_FieldName As String, ByVal p_Nom_Table As String, ByVal p_Filtre As String) As Boolean

        Dim l_oDataGenerique As New claDataGenerique(_Id_env, oDataBase)
        ds = New DataSet
        Select Case p_Nom_Table
            Case cst_fld_Dept_Code
                ' CByte throws an OverflowException if _Id_env is above 255. The same narrowing
                ' applies to the other claDataGeo and claDataUser branches.
                Call New claDataGeo(CByte(_Id_env), oDataBase).Fill_Liste_CodeLibelle_Departements(ds)
            Case cst_fld_Reg_Code
                Call New claDataGeo(CByte(_Id_env), oDataBase).Fill_Liste_CodeLibelle_Regions(ds)
            Case cst_fld_Pays_Code
                Call New claDataGeo(CByte(_Id_env), oDataBase).Fill_Liste_CodeLibelle_Pays(ds)
            Case cst_fld_Naf_Code
                _oAppCache.Fill_Liste_CodeLibelle_Naf(ds)
            Case "commande_divisionnaf_code"
                _oAppCache.Fill_Liste_CodeLibelle_NafDivision(ds)
            Case cst_fld_Societe_ScenarioVent_Code
                _oAppCache.Fill_Liste_CodeLibelle_ScenarioVent(ds)
            Case cst_fld_Societe_FormeJuridique_Code
                _oAppCache.Fill_Liste_CodeLibelle_FormeJuridi(ds)
            Case cst_fld_User_Nom
                Call New claDataUser(oDataBase).Fill_Liste_CodeLibelle(ds, CByte(_Id_env))
            Case cst_fld_Contact_TypeRelation_Code
                _oAppCache.Fill_Liste_CodeLibelle_TypeRelation(ds)
            Case cst_fld_Opport_Potentiel_Code
                _oAppCache.Fill_Liste_CodeLibelle_Potentiel(ds)
            Case cst_fld_Opport_EtatOpport_Code
                _oAppCache.Fill_Liste_CodeLibelle_EtatOpport(ds)
            Case cst_fld_Opport_Priorite_Code
                _oAppCache.Fill_Liste_CodeLibelle_Priorite(ds)
            Case cst_fld_Contact_Statut_geo
                _oAppCache.Fill_Liste_CodeLibelle_StatutGeocod(ds)
            Case Else
                ' When this prefix test succeeds, FillBindingSource's success flag is returned and
                ' the generic loader below is never reached.
                If p_Nom_Table.StartsWith("") Then
                    Return FillBindingSource(ds, p_FieldName, p_Nom_Table, p_Filtre)
                End If
                ' This generic loader runs only for names that failed the prefix test, and it is
                ' given the table name and the caller's filter.
                Call New claDataGenerique(_Id_env, oDataBase).Fill_Liste_CodeLibelle(ds, p_Nom_Table, p_Filtre)
        End Select
        Return True
    End Function

#End Region


    ''' <summary>
    ''' The indicators are reset first. A restriction clause is added only when either restriction
    ''' field is non-blank, and the list is then filled through _oDataCube. An exception is
    ''' swallowed: the cube layer's ErrorMsg is kept in _ErrorMsg and False is returned.
    ''' </summary>
    Private Function FillBindingSource(ByRef ds As DataSet, ByVal p_Nom_Table As String, ByVal p_FieldName As String, ByVal p_Filtre As String) As Boolean
        f_Raz_indicateurs()
        Dim l_filtre As String
        Dim NomTablePK As String
        Dim isForeignKey As Boolean
        If Not String.IsNullOrWhiteSpace(Filtre_Restriction_Complement_SQL) OrElse Not String.IsNullOrWhiteSpace(Filtre_Commerciaux_ou_Acheteurs) Then
            ' Lowercasing makes the prefix test and the Replace case-insensitive with respect to
            ' the incoming name.
            p_Nom_Table = p_Nom_Table.ToLower
            If p_Nom_Table.StartsWith(cst_Prefixe_RestritcionViaCommercial) Then p_Nom_Table = p_Nom_Table.Replace(cst_Prefixe_RestritcionViaCommercial, cst_Prefixe_ValeurProposee)
            ' Substring(5) drops the first five characters of p_FieldName, so a value of
            ' "abcdeXYZ" gives the proposed-value prefix followed by "XYZ". A name shorter than
            ' five characters throws ArgumentOutOfRangeException.
            Dim l_PK_Prop As String = cst_Prefixe_ValeurProposee & p_FieldName.Substring(5)
            ' The format constant takes four arguments: the derived key, the table name, the cube
            ' table name and the environment id as text.
            l_filtre = String.Format(cst_Select_Hierarchie_Cube_TableChamp_Autre_que_Restriction, l_PK_Prop, p_Nom_Table, _NomTableCube, _Id_env.ToString)
            isForeignKey = False
            NomTablePK = _oDataLayer.Schema.Get_PrimaryKeyTable(_NomTableRestriction, isForeignKey)
            ' The commercial/buyer clause is built from the primary-key table that the schema
            ' reports for _NomTableRestriction.
            l_filtre = l_filtre & f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(NomTablePK) & ""
            ' The restriction text is joined to the caller's filter with SqlTools.addAnd before
            ' the fill call.
            SqlTools.addAnd(p_Filtre, l_filtre)
        End If

        Try
            _oDataCube.Fill_Liste_CodeLibelle(ds, p_FieldName, p_Filtre)
        Catch
            _ErrorMsg = _oDataCube.ErrorMsg
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The dataset is always recreated and filled from the restriction table with an empty filter.
    ''' No success flag is returned.
    ''' </summary>
    Public Sub Fill_Liste_CodeLibelle_Restriction(ByRef ds As DataSet)
        ds = New DataSet
        _oDataCube.Fill_Liste_CodeLibelle(ds, _NomTableRestriction, "")
    End Sub


    Public Sub Initialiser_Base_Demo_VersionERP()
        With New claDataERPPrileza(1)
            For Each ligne In .Version_Minimale_ERP
                If String.IsNullOrWhiteSpace(ligne.Value) Then Continue For
                ' Entries with a blank value are skipped. Each remaining key is turned into an
                ' integer and appended to the constant, so key 3 writes under
                ' cst_Version_Minimale_ERP & "3".
                Registre_WriteKey_Env(cst_Version_Minimale_ERP & CInt(ligne.Key).ToString, ligne.Value, False)
            Next
        End With

    End Sub

#End Region


End Class
