' Specialises the shared cube behaviour for the opportunities table XCUBE_Opport. The constructor
' fills in the table identity through InitCube before the base initialisation runs. Before handing
' off to the base class, Fill_Cube and ListeParam_Fill_Liste each rebuild Filtre_Specifique from
' the filter properties: cancelled opportunities, state, and for the cube also stage and
' probability. Deletion is delegated to the data layer with a key condition built from the row.
' The category overrides map a field name to the labels used when filtering.
Imports CalreVo.Kernel
Imports System.Data
Imports ReflexClient.Caching
Imports System.Windows.Forms
Imports ReflexClient.Common
Imports ReflexClient.BusinessLayer
Imports ReflexClient.DataLayer
Imports ReflexClient.AppLayer
Imports ReflexClient.WinUITools
Imports ReflexClient.Tools
Partial Public Class ClaAppCubeOpport
    Inherits claAppCubeAbstract
    ''' <summary>
    ''' Created only for non-lite instances, so it stays Nothing when the constructor runs with
    ''' p_Lite True.
    ''' </summary>
    Private _oAppSociete As claAppSociete
    Private _oMetaConfig1 As claAppMetaConfig
    Private _oMetaConfig2 As claAppMetaConfig

    Sub New(ByVal p_oBag As claBag,
            ByVal p_Id_env As Integer,
            ByVal p_DepuisSynchro As Boolean,
            ByVal p_DepuisFicheSociete As Boolean,
            ByVal p_Lite As Boolean)


        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' InitCube must run before MyBase.Initialiser_Cube so that the table name, key and
        ' configuration flags are set when the base initialisation happens.
        InitCube()

        MyBase.Initialiser_Cube()
        ' Lite instances return here, skipping the creation of the company helper.
        If p_Lite = True Then
            Return
        End If
        _oAppSociete = New claAppSociete(_oBag)
    End Sub


    Private Const cst_SQL_update_XXX_set_Supprime As String = "Id_XCUBE_Opport = "
    Private Const cst_SQL_where_XOpport_Etat As String = " AND XCUBE_Opport_Etat IN ("
    Private Const cst_sql_degroupecote_def As String = "0"
    Private Const cst_sFiltre_prefixeValeurLY As String = "LY_"
    Private Const cst_sLY As String = "Année précédente"

    ''' <summary>Morceaux SQL et libellés du cube des opportunités.</summary>
    Private NotInheritable Class Consts
        Public Const cSep As String = ","
        Public Const cLEnd As String = ")"
        Public Const cFiltreInclureAnnuleOpportunite As String = "XCUBE_Opport_Annule = 0"
        Public Const cXCUBE_Opport_Etat_LongName As String = "XCUBE_Opport_Etat_LongName"
        Public Const cXCUBE_Opport_IDLabel As String = "Opportunité"
    End Class

    ''' <summary>
    ''' Fixes the cube type, table name, abbreviations and primary key, and enables the CRM-table
    ''' source, the opportunity and salesperson filters, and the list options.
    ''' </summary>
    Private Sub InitCube()
        _TypeCube = eTypeCube.cubeOpport
        _NomTableCube = "XCUBE_Opport"
        _Abreviation = "OPP"
        _AbreviationTableCube = "OPP"
        _PrimaryKeyTableCube = "Id_XCUBE_Opport"
        _Config_DepuisTablesCRM = True
        _Config_FiltreOpport = True
        _Config_FiltreCommerciaux = True
        _Config_frmListe_Options = True
    End Sub

    Public Overrides Function Delete_Record_TableCube(ByVal p_datarow As System.Data.DataRow,
                                                      Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        ' The condition is the key column name followed by the row's key, e.g. a row with
        ' Id_XCUBE_Opport 42 gives "Id_XCUBE_Opport = 42".
        Dim v_sSQL_Update As String = cst_SQL_update_XXX_set_Supprime & p_datarow("Id_XCUBE_Opport")

        Dim v_Retour As Boolean = _oDataCube.Delete_Record_TableCube(v_sSQL_Update, p_Delete_Aussi_Table_Jumelle)
        ' Sets _Result_Count to -1 when the data layer reports failure, and otherwise copies the
        ' count the data layer reports.
        If v_Retour = False Then
            _Result_Count = -1
        Else
            _Result_Count = _oDataCube.Result_Count
        End If
        Return v_Retour
    End Function

    Private Sub Calcul_SQLSelect_Champ_Nomenclature(p_FieldName As String, p_List_LongName As String, p_SQL_charge_nomenclature As Short)
        Dim lo_eCubeStyleMesure As eCubeStyleMesure
        Dim drCubeChamp = _dsCubeSchema.dtCubeChamp.FindByFieldName(p_FieldName)

        ' A field that is not in the cube schema is left alone and nothing is changed.
        If drCubeChamp Is Nothing Then
            Return
        End If

        drCubeChamp.ShortName = p_List_LongName
        drCubeChamp.Cube_LongName = p_List_LongName
        drCubeChamp.List_LongName = p_List_LongName

        ' The style is applied only when it is not negative and parses as an eCubeStyleMesure. The
        ' list style is derived from it together with the field's current decimal digits.
        If p_SQL_charge_nomenclature > -1 AndAlso System.Enum.TryParse(Of eCubeStyleMesure)(p_SQL_charge_nomenclature, lo_eCubeStyleMesure) Then
            drCubeChamp.Cube_MeasureStyle = p_SQL_charge_nomenclature

            drCubeChamp.List_Id_Style = Convert_CubeStyle_to_ListStyle(lo_eCubeStyleMesure, CType(drCubeChamp.List_DecimalDigits, Integer))
        End If

        ' For style 2 the select becomes "<JoinAlias>.<field>,0" and the decimals are set to 3.
        ' This comes after the list style conversion above, so that conversion used the digits
        ' from before the change.
        If p_SQL_charge_nomenclature = 2 Then
            drCubeChamp.Cube_SQLSelect = "" & drCubeChamp.JoinAlias & "." & p_FieldName & Consts.cSep & cst_sql_degroupecote_def

            drCubeChamp.List_DecimalDigits = 3
        End If

    End Sub

    Public Overrides Sub Fill_Cube(ByVal ds As DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)
        ' Reset first so each call builds the filter from the current properties instead of adding
        ' to the previous call's filter.
        Me.Filtre_Specifique = ""
        If FiltreInclureAnnules = False Then
            Me.Filtre_Specifique &= Consts.cFiltreInclureAnnuleOpportunite
        End If

        If FiltreSpecif_Opport_Etat.Length = 1 Then
            Me.Filtre_Specifique &= cst_SQL_where_XOpport_Etat & FiltreSpecif_Opport_Etat
        ElseIf FiltreSpecif_Opport_Etat.Length > 0 Then
            Me.Filtre_Specifique &= cst_SQL_where_XOpport_Etat & FiltreSpecif_Opport_Etat & Consts.cLEnd
        End If
        ' Stage and probability conditions are joined with AND through SqlTools.addAnd. Unlike the
        ' list fill, only the cube fill applies them.
        SqlTools.addAnd(Filtre_Specifique, FiltreSpecif_Opport_Etape)
        SqlTools.addAnd(Filtre_Specifique, FiltreSpecif_Opport_Probabilite)

        ' The base fill runs only after Filtre_Specifique is complete, since it reads the filter
        ' set above.
        MyBase.Fill_Cube(ds, p_demande_requete)

    End Sub

    Public Overrides Sub ListeParam_Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, ByVal p_Demande_Requete As eDemandeRequeteSQL)
        Me.Filtre_Specifique = ""
        ' Makes sure the state long-name column is among the list fields whatever the user chose.
        dt_Champs.RequireField(Consts.cXCUBE_Opport_Etat_LongName)
        If FiltreInclureAnnules = False Then
            Me.Filtre_Specifique &= Consts.cFiltreInclureAnnuleOpportunite
        End If

        If FiltreSpecif_Opport_Etat.Length = 1 Then
            Me.Filtre_Specifique &= cst_SQL_where_XOpport_Etat & FiltreSpecif_Opport_Etat
        ElseIf FiltreSpecif_Opport_Etat.Length > 0 Then
            Me.Filtre_Specifique &= cst_SQL_where_XOpport_Etat & FiltreSpecif_Opport_Etat & Consts.cLEnd
        End If

        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub


    Public Overrides Function Get_Liste_Categories_Filtrage(ByVal p_FieldName As String) As List(Of String)
        Dim Retour As New List(Of String)

        Select Case p_FieldName.ToLower
            Case ""
                Retour.Add("")
                Retour.Add("")
            Case Else
                ' Any other field gives a one-element list holding its own name.
                Retour.Add(p_FieldName)
        End Select

        Return Retour
    End Function

    Public Overrides Function Get_Liste_Categories_Composees(ByVal p_FieldName As String) As List(Of String)
        Dim Retour As New List(Of String)

        Select Case p_FieldName.ToLower
            Case ""
                Retour.Add("")
            Case ""
                Retour.Add("")
        End Select

        Return Retour
    End Function

    Public Overrides Function Get_Categorie_Filtrage(ByVal p_FieldName As String, ByRef p_Code As String) As String
        Select Case p_FieldName.ToLower
            Case ""
                ' A code with the LY_ prefix has the prefix removed through the ByRef parameter,
                ' so the caller gets the bare code, and the previous-year label is returned.
                If p_Code.StartsWith(cst_sFiltre_prefixeValeurLY) Then
                    p_Code = p_Code.Substring(cst_sFiltre_prefixeValeurLY.Length)
                    Return cst_sLY
                Else
                    Return Consts.cXCUBE_Opport_IDLabel
                End If
            Case Else
                ' Other fields use their own name as the filtering category and leave p_Code
                ' unchanged.
                Return p_FieldName
        End Select
    End Function




End Class
