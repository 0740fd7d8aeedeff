Imports CalreVo.Kernel
Imports ReflexClient.Common

''' <summary>
''' Source de cubes "passerelle" : une autre base ReflexClient dont l'environnement distant a déjà
''' synchronisé ses cubes (son registre tient la configuration et l'historique écrits par ses propres
''' écrans de mise à jour, sous "\id_env\cle"). Sert aussi à la consolidation (environnement 1).
''' </summary>
Public Class claAppBaseCubePass
    Inherits ReflexClient.AppLayer.claAppBaseCube

    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Env_Distant As Integer)
        MyBase.New(p_Bag, p_Id_Env_Distant, "Passerelle")

        _DataERP = New ReflexClient.DataLayer.claDataERPPasserelle(p_Id_Env_Distant)
        _Text_Attente_Connexion = Loc.GetText(Asy.IdRes, "MsgConnexionPasserelle", "Connexion à la passerelle en cours...")
    End Sub

    Public Overrides Function Connexion(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo) As Boolean

        f_Raz_indicateurs()

        _BaseInfo = p_BaseInfo
        Me._Code_Societe_ERP = ""
        Me._Raison_Sociale_ERP = ""
        Me._CompteRendu = ""

        _Base_Connectee = fa_Connexion_Base()
        If _Base_Connectee Then Lire_Infos_Passerelle()

        Return _Base_Connectee
    End Function

    ''' <summary>Connexion à une base de consolidation : pas de société unique, environnement ERP -1.</summary>
    Public Function Connexion_Consolidation(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo) As Boolean

        If Not Connexion(p_BaseInfo) Then Return False

        _Type_Base_Consolidation = eTypeBaseConsolidation.Maitre
        Return True
    End Function

    Public Overrides Function Initialiser_Societe_et_Environnement_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean

        f_Raz_indicateurs()

        'La société est celle que la passerelle a synchronisée
        If _DataERP.Init_Societe_ERP(p_Cod_Societe_ERP) Then
            _Code_Societe_ERP = _DataERP.Cod_Societe_ERP
            _Raison_Sociale_ERP = _DataERP.Raison_Sociale_ERP
        End If

        For Each row_Cube As dsCubeSchema.dtCubeInfoRow In _dt_CubeInfoConfigures.Rows
            fa_Init_Version_ERP(CType(row_Cube.TypeCube, eTypeCube))
        Next

        Return True
    End Function

    Public Function Lire_Libelle_Environnement() As Boolean

        f_Raz_indicateurs()

        If Not _DataERP.Init_Libelle_Environnement() Then
            _ErrorMsg = If(String.IsNullOrEmpty(_DataERP.ErrorMsg),
                           Loc.GetText(Asy.IdRes, "MsgErrEnvPasserelle", "L'environnement {0} n'existe pas dans la base passerelle", _Id_env),
                           _DataERP.ErrorMsg)
            Return False
        End If

        Return True
    End Function

    ''' <summary>La base passerelle doit avoir la même version de base cube que la base cliente.</summary>
    Public Overrides Function Controler_Version_Base(ByVal p_Version_Base_Cube As String) As Boolean

        f_Raz_indicateurs()

        Dim s_Version_Passerelle As String = _DataERP.Registre.ReadKey(Utf8ToStr(58609), Utf8ToStr(59604))

        If StringTools.Comparer_Versions(s_Version_Passerelle, p_Version_Base_Cube, 0) <> 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrVersionPasserelle", "La version de la base passerelle ({0}) est différente de celle de la base cliente ({1})", s_Version_Passerelle, p_Version_Base_Cube)
            Return False
        End If

        Return True
    End Function

    Public Overrides Function Controler_Version_Cube(ByVal p_RowCube As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow) As Boolean

        f_Raz_indicateurs()

        'Le cube doit avoir été synchronisé par la passerelle
        If Not fa_Init_Version_ERP(CType(p_RowCube.TypeCube, eTypeCube)) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrCubePasserelle", "Le cube {0} n'a pas été synchronisé par la passerelle", p_RowCube.NomCube)
            Return False
        End If

        Return True
    End Function

    Public Overrides Function Importer_Source_Donnees(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo, p_Importer As Boolean) As Boolean

        'Rien a faire : les tables cube de la passerelle sont lues directement
        _CompteRendu = ""
        Return True
    End Function

    ''' <summary>Les cubes de la liste que la base de consolidation consolide (clé "&lt;cube&gt;Consolider").</summary>
    Public Function Charger_Liste_Cubes_Consolides(ByVal p_Liste_Cubes As List(Of eTypeCube)) As List(Of eTypeCube)

        Dim Liste As New List(Of eTypeCube)
        Dim b_Consolide As Boolean

        For Each TypeCube As eTypeCube In p_Liste_Cubes
            If Boolean.TryParse(Registre_ReadKey_Passerelle(TypeCube.ToString & "Consolider", "False"), b_Consolide) AndAlso b_Consolide Then
                Liste.Add(TypeCube)
            End If
        Next

        Return Liste
    End Function

    Private Sub Lire_Infos_Passerelle()

        _Type_Source_Passerelle = Registre_ReadKey_Passerelle("ERP", "")
        _Date_Config_Cube_Passerelle = Lire_Date_Passerelle("DateConfigCube")
        _Date_Synchronisation = Lire_Date_Passerelle("DateSynchro")
        _Date_Fraicheur = Lire_Date_Passerelle("DateFraicheur")
    End Sub

    Private Function Lire_Date_Passerelle(ByVal p_Key As String) As DateTime

        Dim d As DateTime
        If DateTime.TryParse(Registre_ReadKey_Passerelle(p_Key, ""), d) Then Return d
        Return DateTime.MinValue
    End Function

    'Clé du registre de la passerelle pour son environnement, écrite comme claAppCubeAbstract.Registre_WriteKey_Env
    Private Function Registre_ReadKey_Passerelle(ByVal p_Key As String, ByVal p_ValeurDefaut As String) As String
        Return _DataERP.Registre.ReadKey("\" & _Id_env & "\" & p_Key, p_ValeurDefaut)
    End Function

End Class
