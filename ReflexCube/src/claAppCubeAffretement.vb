' Specialises the cube base class for the freight-chartering cube, backed by table CubeAffretement
' with primary key IDCODESTAT. The constructor fills the cube's identity and option fields, then
' runs the base initialisation. Configuration refresh reads the registry restriction and currency
' settings. Before each data or list fill, a SQL filter is built in Filtre_Specifique and then
' handed over to the matching base method.
Imports ReflexClient.AppLayer
Imports ReflexClient.DataLayer
Imports ReflexClient.Common

Partial Public Class claAppCubeAffretement : Inherits claAppCubeAbstract

    Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_env As Integer, ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean, ByVal p_Lite As Boolean)
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' Runs before Initialiser_Cube so the table name, key, abbreviations and registry key are
        ' already set when the base initialisation runs.
        Me.Preparer_Instance()
        MyBase.Initialiser_Cube()
    End Sub

    Private Sub Preparer_Instance()
        _TypeCube = eTypeCube.cubeAffretement
        _NomTableCube = "CubeAffretement"
        _Abreviation = "AFF"
        _AbreviationTableCube = "AFF"
        _PrimaryKeyTableCube = "IDCODESTAT"
        _Cle_Registre_RestrictionCodesERP = "Restrict\Affretement"
        ' The registry key assigned just above is read back in
        ' MiseAJour_Actualiser_Parametres_Configuration to get the commercial or buyer code
        ' restriction.
        _ExternalPushKey = "Affretement"
        _Config_FiltreCommerciaux = True
        _Config_FiltreAffretement = True
        _Config_frmListe_Options = True
    End Sub

    Public Overrides Function Delete_Record_TableCube(p_datarow As DataRow, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        Dim w_Sql_Delete_Affret_Affectes As String

        ' Removes the CODESTAT row whose idcodestat matches the row's IDCODESTAT value,
        ' concatenated straight into the SQL text.
        w_Sql_Delete_Affret_Affectes = "DELETE FROM CODESTAT where idcodestat = " & p_datarow("IDCODESTAT")

        If Me._oDataCube.Delete_Record_TableCube(w_Sql_Delete_Affret_Affectes, False) Then
            ' On success the count reported by the data layer is kept; on failure _Result_Count is
            ' set to -1 so callers can tell a failure from zero deleted rows.
            _Result_Count = _oDataCube.Result_Count
            Delete_Record_TableCube = True
        Else
            _Result_Count = -1
            Delete_Record_TableCube = False
        End If

    End Function

    Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()

        ' Settings are reset first, so a registry key that is now absent reads back as the empty
        ' default rather than keeping its old value.
        Call Me.f_Raz_Parametres_Configuration()

        '-- Param 2 : Restriction des codes commerciaux ou acheteurs
        Filtre_Commerciaux_ou_Acheteurs = Me.Registre_ReadKey_Env(Me._Cle_Registre_RestrictionCodesERP, "", False)

        '-- Param 1 : Devise du cube
        Parametre_Devise = Me.Registre_ReadKey_Env("Devise", "", False)

        '-- Actualiser les param de codes stat lies aux Affret
        Call Me.f_MiseAJour_Actualiser_Parametres_Code_Stat_Affret()

    End Sub

    Public Overrides Sub Completer_Table_Categories()

        Dim w_chEnvCstSearch As String

        Call Me.f_Schema_Ajouter_Categories_Code_Stat_Affret(w_chEnvCstSearch)

        ' Each test checks whether the first named column is accepted; if it is not, every column
        ' in that block is disabled.
        If Not (Me.f_Accepter_Colonne("LIBELLETRIPARTITE")) Then
            Me.f_Desactiver_Colonne("LIBELLETRIPARTITE")
            Me.f_Desactiver_Colonne("DATEENVOITRIPARTITE")
        End If

        If Not (Me.f_Accepter_Colonne("POIGNEEPRINCIPALE")) Then
            Me.f_Desactiver_Colonne("POIGNEEPRINCIPALE")
            Me.f_Desactiver_Colonne("PALETTEEQUIVALENTE")
        End If

        If Not (Me.f_Accepter_Colonne("STATUTCLIENT")) Then
            Me.f_Desactiver_Colonne("TYPECLIENT")
            Me.f_Desactiver_Colonne("TOPCLIENT")
        End If

        If Not (Me.f_Accepter_Colonne("CATEGORIE")) Then
            Me.f_Desactiver_Colonne("CATEGORIE")
            Me.f_Desactiver_Colonne("LIBCATEGORIE")
        End If

        If Not (Me.f_Accepter_Colonne("RESPONSABLEEXPLOITATION")) Then
            Me.f_Desactiver_Colonne("RESPONSABLEEXPLOITATION")
            Me.f_Desactiver_Colonne("NOMRESPEXPLOITATION")
        End If

        If Not (Me.f_Accepter_Colonne("CATEGORIETRANSPORTEUR")) Then
            Me.f_Desactiver_Colonne("CATEGORIETRANSPORTEUR")
            Me.f_Desactiver_Colonne("CATEGORIETRANSPORTEURCOUTREEL")
            Me.f_Desactiver_Colonne("NBREJOURTRANSPORTEUR")
        End If

        If Not (Me.f_Accepter_Colonne(Constantes.cCSTDepotPtePrinc)) Then
            Me.f_Desactiver_Colonne("DEPOTMRPP")
        End If

    End Sub

    Private Sub SetFiltreSpecifique()
        If Not FiltreSpecif_Aff_Definitif Then
            ' Only tightens the filter when non-definitive chartering is selected; with cancelled
            ' rows excluded the result is "(JS <> 'ANN') AND (EXPEFFECTIF = 0)".
            Filtre_Specifique &= " AND (EXPEFFECTIF = 0)"
        End If
    End Sub

    Public Overrides Sub Fill_Cube(ds As DataSet, p_demande_requete As eDemandeRequeteSQL)

        ' The filter is rebuilt from empty on every call, so a clause left over from an earlier
        ' fill is never carried over.
        Filtre_Specifique = ""

        If Not FiltreInclureAnnules Then Filtre_Specifique = "(JS <> 'ANN')"

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            ' Appended only when a restriction was read from the registry; the clause targets the
            ' METCOMMER column.
            Filtre_Specifique += f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("METCOMMER")
        End If

        SetFiltreSpecifique()

        MyBase.Fill_Cube(ds, p_demande_requete)

    End Sub

    Public Overrides Sub ListeParam_Fill_Liste(ds_Liste As DataSet, dt_Champs As ReflexClient.Common.dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)

        ' Uses the same filter steps as Fill_Cube, so the list and the cube select the same rows.
        Filtre_Specifique = ""

        If Not FiltreInclureAnnules Then Filtre_Specifique = "(JS <> 'ANN')"

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            Filtre_Specifique += f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("METCOMMER")
        End If

        SetFiltreSpecifique()

        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub

End Class
