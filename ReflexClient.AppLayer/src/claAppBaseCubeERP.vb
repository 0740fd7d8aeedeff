Imports CalreVo.Kernel
Imports ReflexClient.Common

''' <summary>
''' Source de cubes lue directement dans la base d'un ERP (classe de données de l'ERP choisie par la source).
''' </summary>
Public Class claAppBaseCubeERP
    Inherits ReflexClient.AppLayer.claAppBaseCube

    ''' <summary>
    ''' The source string picks the ERP data class that every later call goes through. The base
    ''' class receives the label "ERP" rather than p_Source.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Env_Distant As Integer, ByVal p_Source As String)
        MyBase.New(p_Bag, p_Id_Env_Distant, "ERP")

        ' Only "prileza" and "prosper" create a data object. Any other value leaves _DataERP as
        ' Nothing, so the methods below that call into _DataERP need one of these two sources.
        Select Case p_Source
            Case "prileza"
                _DataERP = New ReflexClient.DataLayer.claDataERPPrileza(p_Id_Env_Distant)
            Case "prosper"
                _DataERP = New ReflexClient.DataLayer.claDataERPProsper(p_Id_Env_Distant)
            Case Else
                _DataERP = Nothing
        End Select
        _Text_Attente_Connexion = Loc.GetText(Asy.IdRes, "MsgConnexionERP", "Connexion à l'ERP en cours...")
    End Sub

    Public Overrides Function Connexion(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo) As Boolean

        ' The indicators are reset first, so any error message left afterwards comes from this
        ' connection attempt.
        f_Raz_indicateurs()

        _BaseInfo = p_BaseInfo
        Me._Code_Societe_ERP = ""
        Me._Raison_Sociale_ERP = ""
        Me._CompteRendu = ""

        ' The connection result is kept in _Base_Connectee as well as returned.
        _Base_Connectee = fa_Connexion_Base()
        Return _Base_Connectee
    End Function

    Public Overrides Function Initialiser_Societe_et_Environnement_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean

        f_Raz_indicateurs()

        ' When the company code is unknown, the data layer's own message is preferred; the
        ' localized text naming the code is used only when that message is empty.
        If Not _DataERP.Init_Societe_ERP(p_Cod_Societe_ERP) Then
            'Code société inconnu : l'appelant propose le choix de la société
            _ErrorMsg = If(String.IsNullOrEmpty(_DataERP.ErrorMsg),
                           Loc.GetText(Asy.IdRes, "MsgErrSocieteERP", "La société {0} n'existe pas dans l'ERP", p_Cod_Societe_ERP),
                           _DataERP.ErrorMsg)
            ' "?" marks the company as unresolved, and the name is cleared, before the caller is
            ' asked to choose a company.
            _Code_Societe_ERP = "?"
            _Raison_Sociale_ERP = ""
            Return False
        End If

        ' Code and name are copied from the data layer as it resolved them, not from the argument.
        _Code_Societe_ERP = _DataERP.Cod_Societe_ERP
        _Raison_Sociale_ERP = _DataERP.Raison_Sociale_ERP

        ' The environment is initialised only once the company is known.
        If Not _DataERP.Init_Environnement_ERP() Then
            _ErrorMsg = _DataERP.ErrorMsg
            Return False
        End If

        ' Versions are read for every configured cube, but the results are ignored. A cube whose
        ' version cannot be read does not fail this call; Controler_Version_Cube reports it later.
        For Each row_Cube As dsCubeSchema.dtCubeInfoRow In _dt_CubeInfoConfigures.Rows
            fa_Init_Version_ERP(CType(row_Cube.TypeCube, eTypeCube))
        Next

        Return True
    End Function

    Public Overrides Function Controler_Version_Base(ByVal p_Version_Base_Cube As String) As Boolean

        f_Raz_indicateurs()

        'Rien a faire : la base de l'ERP n'a pas de version de base cube
        Return True
    End Function

    ''' <summary>La version de l'ERP doit être entre la version minimale et la version maximale du cube.</summary>
    Public Overrides Function Controler_Version_Cube(ByVal p_RowCube As ReflexClient.Common.dsCubeSchema.dtCubeInfoRow) As Boolean

        f_Raz_indicateurs()

        Dim TypeCube As eTypeCube = CType(p_RowCube.TypeCube, eTypeCube)

        If Not fa_Init_Version_ERP(TypeCube) Then
            _ErrorMsg = If(String.IsNullOrEmpty(_DataERP.ErrorMsg),
                           Loc.GetText(Asy.IdRes, "MsgErrVersionERPIntrouvable", "La version de l'ERP est introuvable pour le cube {0}", p_RowCube.NomCube),
                           _DataERP.ErrorMsg)
            Return False
        End If

        ' A missing minimum or maximum for this cube type becomes "", and that value is passed on
        ' to the comparison as is.
        Dim s_Min As String = If(_DataERP.Version_Minimale_ERP.ContainsKey(TypeCube), _DataERP.Version_Minimale_ERP(TypeCube), "")
        Dim s_Max As String = If(_DataERP.Version_Maximale_ERP.ContainsKey(TypeCube), _DataERP.Version_Maximale_ERP(TypeCube), "")
        ' The maximum is stored on this object before the comparison, so it is kept even when the
        ' check then fails.
        _Version_Maximale_ERP(TypeCube) = s_Max

        ' A result of -1 means the ERP version is below the minimum and 1 means it is above the
        ' maximum. Any other result lets the cube through.
        Select Case _DataERP.ControleVersionBaseERP(_Version_ERP(TypeCube), s_Min, s_Max)
            Case -1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrVersionERPMin", "La version {0} de l'ERP est inférieure à la version minimale {1}", _Version_ERP(TypeCube), s_Min)
                Return False
            Case 1
                _ErrorMsg = Loc.GetText(Asy.IdRes, "MsgErrVersionERPMax", "La version {0} de l'ERP est supérieure à la version maximale {1}", _Version_ERP(TypeCube), s_Max)
                Return False
        End Select

        Return True
    End Function

    Public Overrides Function Importer_Source_Donnees(ByVal p_BaseInfo As ReflexClient.Common.claDataBaseInfo, p_Importer As Boolean) As Boolean

        'Rien a faire : les tables de l'ERP sont lues directement
        _CompteRendu = ""
        ' There is nothing to import here, so the report is emptied and the call always succeeds.
        Return True
    End Function

End Class
