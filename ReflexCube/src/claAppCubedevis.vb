' Builds the quote cube, a concrete cube on the "CubeDevis" table keyed by dev_id, on top of
' claAppCubeAbstract. The constructor sets the table identity and option flags before the base
' cube is initialised. The overrides then handle record deletion, switch the three numbered quote
' and client parameter columns on or off, and build Filtre_Specifique from the user's filter
' flags. Fill_Cube and ListeParam_Fill_Liste each rebuild that filter from scratch and then hand
' it to the base class, which runs the query.
Option Explicit On
Option Infer On

Imports System.Data.SqlClient
Imports ReflexClient.Common
Imports ReflexClient.BusinessLayer
Imports ReflexClient.DataLayer
Imports System.Windows.Forms
Imports ReflexClient.AppLayer
Imports ReflexClient.AppLayer.eDemandeRequeteSQL

Public Class claAppCubedevis
    Inherits claAppCubeAbstract


    ''' <summary>
    ''' The call order matters: the base constructor runs first, then InitialiserInstance sets the
    ''' table fields, and only then does Initialiser_Cube run, so it sees this cube's values.
    ''' </summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_env As Integer, ByVal p_DepuisSynchro As Boolean,
                   ByVal p_DepuisFicheSociete As Boolean, ByVal p_Lite As Boolean)
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        InitialiserInstance()
        MyBase.Initialiser_Cube()
    End Sub
    ''' <summary>
    ''' These fields are what the base class reads to find the cube table, its primary key, its
    ''' abbreviation and its registry restriction key, and to decide which filter options to offer.
    ''' </summary>
    Private Sub InitialiserInstance()
        _TypeCube = eTypeCube.cubeDevis
        _NomTableCube = "CubeDevis"
        _Abreviation = "DEV"
        _AbreviationTableCube = "DEV"
        _IdTableCube = eSchemaTable.tabDevis
        _PrimaryKeyTableCube = "dev_id"
        _Cle_Registre_RestrictionCodesERP = "Restrict\Devis"
        _ExternalPushKey = "Devis"
        _Config_FiltreCommerciaux = True
        _Config_FiltreDevis = True
        _Config_frmListe_Options = True
    End Sub

    Public Overrides Function Delete_Record_TableCube(ByVal p_datarow As DataRow,
                                                       Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        ' The WHERE clause joins literal fragments with the values of two columns of the given
        ' row, so the row must contain both columns.
        Dim loWhere As String = StringCipher.zd("", 63144) & p_datarow(StringCipher.zd("", 62954)) & StringCipher.zd("", 62263) & p_datarow(StringCipher.zd("", 57515))
        Dim loSuccess As Boolean
        loSuccess = _oDataCube.Delete_Record_TableCube(loWhere, False)
        If loSuccess = False Then
            ' A failed delete sets the count to -1 so callers can tell it apart from a delete that
            ' matched zero rows.
            _Result_Count = -1
            Return loSuccess
        End If
        _Result_Count = _oDataCube.Result_Count
        Return loSuccess
    End Function

    Public Overrides Sub Completer_Table_Categories()
        Dim dtCubeChamp As dsCubeSchema.dtCubeChampDataTable = _dsCubeSchema.dtCubeChamp
        Dim sNomColonneDansCube As String
        Dim bCreeDimension As Boolean

        ' The loop index runs from 1 to 3 to build the column suffix, while the parameter arrays
        ' are zero-based; for example, i = 2 builds a name ending in "2" and reads element 1.
        For i As Integer = 1 To 3
            sNomColonneDansCube = StringCipher.zd("", 62132) & i.ToString

            If Me.Parametre_Devis_znum(i - 1).Actif Then
                bCreeDimension = True
            Else : bCreeDimension = False
            End If
            ' A column is enabled only when its parameter is active and f_Accepter_Colonne also
            ' accepts the column name.
            bCreeDimension = bCreeDimension AndAlso Me.f_Accepter_Colonne(sNomColonneDansCube)

            Me.f_Activer_ou_Desactiver_Colonne(sNomColonneDansCube,
                                          Me.Parametre_Devis_znum(i - 1).Libelle,
                                           bCreeDimension)

            sNomColonneDansCube = StringCipher.zd("", 61321) & i.ToString

            If Me.Parametre_Client_zpar(i - 1).Actif Then
                bCreeDimension = True
            Else : bCreeDimension = False
            End If
            bCreeDimension = bCreeDimension AndAlso Me.f_Accepter_Colonne(sNomColonneDansCube)

            Me.f_Activer_ou_Desactiver_Colonne(sNomColonneDansCube,
                                          Me.Parametre_Client_zpar(i - 1).Libelle,
                                           bCreeDimension)
        Next
        ' Rejecting the first column also disables the second one, so the two columns are always
        ' switched off together.
        If Not Me.f_Accepter_Colonne(StringCipher.zd("", 61149)) Then
            Me.f_Desactiver_Colonne(StringCipher.zd("", 61149))
            Me.f_Desactiver_Colonne(StringCipher.zd("", 61585))
        End If
    End Sub
    Public Overrides Sub Fill_Cube(ByVal ds As DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)
        Me.Filtre_Specifique = ""
        ' Unless FiltreInclureAnnules is set, rows with dev_etat equal to 3 are excluded; the
        ' clauses added next are appended to this string.
        Me.Filtre_Specifique = If(FiltreInclureAnnules, "", "AND dev.dev_etat <> 3")
        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then _
            Me.Filtre_Specifique &= Me.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(StringCipher.zd("", 62532))
        Me.Filtre_Specifique &= StringCipher.zd("", 57871)
        Me.Filtre_Specifique &= If(FiltreSpecif_Dev_Acceptes, StringCipher.zd("", 60099), "")
        Me.Filtre_Specifique &= If(FiltreSpecif_Dev_Renouvellement, StringCipher.zd("", 59667), "")

        ' The base fill uses the Filtre_Specifique string built above.
        MyBase.Fill_Cube(ds, p_demande_requete)
    End Sub
    Public Overloads Overrides Sub ListeParam_Fill_Liste(ByVal ds_Liste As DataSet,
                                                         ByVal dt_Champs As dsListeConfig.dtListeChampDataTable,
                                                         ByVal p_Demande_Requete As eDemandeRequeteSQL)
        ' The filter is reset on every call, so clauses from an earlier call do not pile up.
        Me.Filtre_Specifique = ""
        Me.Filtre_Specifique = If(FiltreInclureAnnules, "", StringCipher.zd("", 61330))
        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then _
             Me.Filtre_Specifique &= Me.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(StringCipher.zd("", 58255))
        ' Only the list filter has the representative-quotes option, which Fill_Cube does not
        ' apply.
        Me.Filtre_Specifique &= If(FiltreSpecif_Dev_Representatifs, StringCipher.zd("", 57720), "")
        Me.Filtre_Specifique &= If(FiltreSpecif_Dev_Acceptes, StringCipher.zd("", 58932), "")
        Me.Filtre_Specifique &= If(FiltreSpecif_Dev_Renouvellement, StringCipher.zd("", 60545), "")
        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub

End Class
