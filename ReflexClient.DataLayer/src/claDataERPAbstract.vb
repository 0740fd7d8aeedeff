' Holds the shared state and query helpers for reading from one remote ERP environment, identified
' by the id passed to the constructor, while ERP-specific behaviour comes from overridable members
' that derived classes replace. One of the three Initialize_ methods must run before any Fill_,
' Count_ or Get_ call, because those build their queries through the connection and data-object
' provider set up there. Each query helper prefixes the table name with
' Prefixe_Tables_Temporaires, filters on the remote environment id and stores its text in
' _LastRequest before running it. Results reach the caller through the passed DataSet or through
' Result_Count, MaxDate and MinDate. Terminate closes the connection only when an Initialize_
' method opened it.
Option Strict Off
Option Explicit On
Imports ReflexClient.Common
Imports CalreVo.Data
Imports CalreVo.Kernel

Partial Public Class claDataERPAbstract
    Inherits claDataBase


    ''' <summary>
    ''' Remote environment id given to the constructor; every query built here appends it as text to
    ''' restrict rows to this environment.
    ''' </summary>
    Friend _idEnvDistant As Integer
    Friend _envDistantLabel As String = ""
    Friend _societeCode As String = ""
    ''' <summary>
    ''' Set to -1 by the constructor and not changed by the code shown.
    ''' </summary>
    Friend _idEnvErp As Integer
    Protected _oRegistre As claDataRegistre
    ''' <summary>
    ''' True only after fb_Open succeeded in Initialize_CRM or Initialize_Cube; Terminate uses it to
    ''' decide whether to close the connection.
    ''' </summary>
    Private _initDone As Boolean = False
    ''' <summary>
    ''' Prepended to every table name used in queries, except in Fill_Liste_Bloc when the request is
    ''' not a plain RequeteSelect.
    ''' </summary>
    Protected _Prefixe_Tables_Temporaires As String = String.Empty
    ''' <summary>
    ''' Written by Count_NbEnr_Table and reset to 0 by Init_Erreur at the start of every query
    ''' helper, so it only reflects the most recent call.
    ''' </summary>
    Friend _resultCount As Integer
    ''' <summary>
    ''' Date.MinValue after Get_Max_Date_Table finds no date, which the date-filtered fills also
    ''' treat as "no date filter".
    ''' </summary>
    Friend _maxDate As Date
    ''' <summary>
    ''' Date.MaxValue after Get_Min_Date_Table finds no date.
    ''' </summary>
    Friend _minDate As Date
    Friend _parameterActive As Boolean = False
    Friend _parameterLabel As String = ""
    ''' <summary>
    ''' Replaced with fresh dictionaries by Init_Dictionnaires_Version in the constructor; the three
    ''' version maps always share the same keys and start with empty strings.
    ''' </summary>
    Friend _versionErp As Dictionary(Of eTypeCube, String) = New Dictionary(Of eTypeCube, String)
    Friend _versionMinimaleErp As Dictionary(Of eTypeCube, String) = New Dictionary(Of eTypeCube, String)
    Friend _versionMaximaleErp As Dictionary(Of eTypeCube, String) = New Dictionary(Of eTypeCube, String)
    Friend _companyName As String = ""
    ''' <summary>
    ''' Only when this is True and the caller asks for the twin table does Fill_Bloc and
    ''' Fill_Bloc_Date add the primary-key join clause.
    ''' </summary>
    Friend _keyFilterDisabled As Boolean = False

    ''' <summary>
    ''' Starts with no ERP environment (-1) and a provider that has no connection yet; the version
    ''' dictionaries are filled here so they are never empty of cube keys.
    ''' </summary>
    Public Sub New(ByVal p_Id_Env_Distant As Integer)
        _idEnvDistant = p_Id_Env_Distant
        _idEnvErp = -1
        _oDataObjectProvider = New claDataObjectProvider()
        Init_Dictionnaires_Version()
    End Sub

    Public Property Registre() As claDataRegistre
        Get
            Return _oRegistre
        End Get
        Set(ByVal Value As claDataRegistre)
            _oRegistre = Value
        End Set
    End Property

    Public ReadOnly Property Id_Env_ERP() As Integer
        Get
            Return _idEnvErp
        End Get
    End Property

    Public ReadOnly Property Id_Env_Distant() As Integer
        Get
            Return _idEnvDistant
        End Get
    End Property

    Public ReadOnly Property Lib_Env_Distant() As String
        Get
            Return _envDistantLabel
        End Get
    End Property

    Public ReadOnly Property Result_Count() As Integer
        Get
            Return _resultCount
        End Get
    End Property

    Public ReadOnly Property MaxDate() As Date
        Get
            Return _maxDate
        End Get
    End Property

    Public ReadOnly Property MinDate() As Date
        Get
            Return _minDate
        End Get
    End Property

    Public ReadOnly Property ParametreActif() As Boolean
        Get
            Return _parameterActive
        End Get
    End Property

    Public ReadOnly Property ParametreLibelle() As String
        Get
            Return _parameterLabel
        End Get
    End Property

    Public ReadOnly Property Version_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _versionErp
        End Get
    End Property

    Public ReadOnly Property Version_Minimale_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _versionMinimaleErp
        End Get
    End Property

    Public ReadOnly Property Version_Maximale_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _versionMaximaleErp
        End Get
    End Property

    Public ReadOnly Property Cod_Societe_ERP() As String
        Get
            Return _societeCode
        End Get
    End Property

    Public ReadOnly Property Raison_Sociale_ERP() As String
        Get
            Return _companyName
        End Get
    End Property

    Public Property Prefixe_Tables_Temporaires() As String
        Get
            Return _Prefixe_Tables_Temporaires
        End Get
        Set(ByVal Value As String)
            _Prefixe_Tables_Temporaires = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens the connection, then requires a working registry and a numeric base id from it; any
    ''' failure after the open calls Terminate, which closes the connection because _initDone is
    ''' already True.
    ''' </summary>
    Public Function Initialize_CRM(ByVal p_BaseInfo As claDataBaseInfo) As Boolean
        Init_Erreur()
        Me._initDone = False

        If Not Me.fb_Initialiser_Infos_Connexion(p_BaseInfo) Then
            Return False
        End If

        If Not Me.fb_Open() Then
            Return False
        End If
        ' Set before the registry checks so the Terminate calls below actually close the
        ' connection.
        Me._initDone = True

        '  Ouverture ou création de la table Registre
        _oRegistre = New claDataRegistre(Me._connection)
        ' A registry that fails its test is reported and the connection is closed, so the object
        ' is left uninitialized.
        If Not _oRegistre.TestRegistry Then
            Me.f_Catch_Error(TextLookup.hd("", 59993), "", TextLookup.hd("", 59176), "")
            Me.Terminate()
            Return False
        End If
        ' RECHERCHE IDENTIFIANT DE LA BASE DANS LA TABLE REGISTRE
        Try
            ' Any exception, including a missing key or a value that CType cannot turn into
            ' Integer, lands in the Catch, which resets the id to -1 and tears the connection
            ' down.
            _connection.Id_Base = CType(_oRegistre.ReadKey(TextLookup.hd("", 57422), TextLookup.hd("", 61515)), Integer)
        Catch ex As Exception
            _connection.Id_Base = -1
            Me.f_Catch_Error(TextLookup.hd("", 59108), "", TextLookup.hd("", 59176), "")
            Me.Terminate()
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Same open sequence as Initialize_CRM but without checking or reading the registry; the base
    ''' id is forced to -1 instead.
    ''' </summary>
    Public Overridable Function Initialize_Cube(ByVal p_BaseInfo As claDataBaseInfo) As Boolean
        Init_Erreur()
        Me._initDone = False

        If Not Me.fb_Initialiser_Infos_Connexion(p_BaseInfo) Then
            Return False
        End If
        If Not Me.fb_Open() Then
            Return False
        End If
        Me._initDone = True
        _oRegistre = New claDataRegistre(Me._connection)
        Me._connection.Id_Base = -1
        Return True

    End Function

    ''' <summary>
    ''' Borrows the connection of another already-open base rather than opening one, and binds a new
    ''' provider to it; _initDone stays False, so Terminate leaves the borrowed connection open for
    ''' its owner.
    ''' </summary>
    Public Overridable Function Initialize_Cube_From_Cnx(ByVal p_BaseInfo As claDataBaseInfo, ByVal p_base As claDataBase) As Boolean
        Init_Erreur()
        Me._initDone = False
        _InfoBase = p_BaseInfo
        _connection = p_base.Connection
        Me._oDataObjectProvider = New claDataObjectProvider(Me._connection)
        Return True

    End Function

    ''' <summary>
    ''' Safe to call repeatedly: after the first call _initDone is False and fb_Close is not called
    ''' again.
    ''' </summary>
    Public Sub Terminate()
        '  La base de donnée est fermée
        If Me._initDone Then
            Me.fb_Close()
        End If

        '  L'objet de connexion à la base de donnée est libéré
        Me._initDone = False
    End Sub

    ''' <summary>
    ''' The Fill_Liste_ members and this test return False in this class; derived classes override
    ''' them to supply ERP-specific data into the given dataset.
    ''' </summary>
    Public Overridable Function Test_Table_Importable(ByVal p_Id_Table As eSchemaTable) As Boolean
        Return False
    End Function

    Public Overridable Function Fill_Liste_Categorie(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Origine(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Sect_activite(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Commercial(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Suivi_affaire(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Sect_geo(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Mode_Reglement(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Echeance(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Validite(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Titre(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Civilite(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function
    Public Overridable Function Fill_Liste_Forme_juridi(ByVal ds As dsParamERP0) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Clears the label read through Lib_Env_Distant and reports False until a derived class
    ''' provides one.
    ''' </summary>
    Public Overridable Function Init_Libelle_Environnement() As Boolean
        _envDistantLabel = ""
        Return False
    End Function

    Public Overridable Function Init_Version_ERP(ByVal p_TypeCube As eTypeCube) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns True without storing the code, so Cod_Societe_ERP stays empty unless a derived class
    ''' sets _societeCode.
    ''' </summary>
    Public Overridable Function Init_Societe_ERP(ByVal p_Cod_Societe_ERP As String) As Boolean
        Return True
    End Function

    Public Overridable Function Init_Environnement_ERP() As Boolean
        Return True
    End Function


    Public Overridable Function Get_Libelle_Parametre(ByVal p_ParametreERP As eParametreERP, ByVal p_Indice As Integer) As Boolean
        Return False
    End Function

    Public Overridable Function Fill_Liste_Mesures_ERP( _
        ByVal dt As dsMesureConfig.dtMesureDataTable, _
        ByVal p_AbreviationTableCube As String, _
        ByVal p_AbreviationCube As String) As Boolean
        Return False
    End Function

    Public Overridable Function Fill_Liste_CodeLibelle_Societe(ByVal ds As System.Data.DataSet) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns -1 when the ERP version is empty or below the minimum, 1 when above the maximum, and
    ''' 0 otherwise; an empty minimum or maximum skips that bound, and the minimum is checked first
    ''' so a version failing both returns -1. Only the first three dot-separated numbers are
    ''' compared.
    ''' </summary>
    Public Overridable Function ControleVersionBaseERP(ByVal p_Version_ERP As String, ByRef p_Version_Minimale As String, ByRef p_Version_Maximale As String) As Integer
        Dim Version_ERP_Int As Integer() = Nothing
        Dim Version_Min_Int As Integer() = Nothing
        Dim Version_Max_Int As Integer() = Nothing
        Dim l_Valeur_ERP As Integer
        Dim l_Valeur_Min As Integer
        Dim l_Valeur_Max As Integer

        If p_Version_ERP.Length = 0 Then
            Return -1
        End If

        Dim Version_Split_ERP As String() = p_Version_ERP.Split("."c)
        ' Segments that are not integers are left at the array default of 0, so "12.x.3" compares
        ' as 12.0.3.
        Version_ERP_Int = Array.CreateInstance(GetType(Integer), Version_Split_ERP.Length)
        For i As Integer = 0 To Version_Split_ERP.Length - 1
            If Integer.TryParse(Version_Split_ERP(i), l_Valeur_ERP) Then
                Version_ERP_Int(i) = l_Valeur_ERP
            End If
        Next

        If p_Version_Minimale.Length > 0 Then
            'Version ERP supérieure à la version minimale
            Dim Version_Min_Split As String() = p_Version_Minimale.ToString.Split("."c)
            Version_Min_Int = Array.CreateInstance(GetType(Integer), Version_Min_Split.Length)
            For i As Integer = 0 To Version_Min_Split.Length - 1
                If Integer.TryParse(Version_Min_Split(i), l_Valeur_Min) Then
                    Version_Min_Int(i) = l_Valeur_Min
                End If
            Next
            Dim PremiereIterationIsZero As Boolean = False
            '*****Exemple*****
            'Version ERP      : 12.1.0
            'Version minimale : 12.4.0

            'Si les valeurs des indexes de V.ERP sont inférieures à celles de V.minimale, la version est refusée
            'Si les valeurs des indexes de V.ERP sont strictement égales à celles de V.minimale, passer à l'index suivant
            If Version_ERP_Int(0) < Version_Min_Int(0) Then
                PremiereIterationIsZero = True
            ElseIf (Version_ERP_Int(0) = Version_Min_Int(0)) _
            AndAlso (Version_Split_ERP.Length > 1) AndAlso (Version_Min_Split.Length > 1) Then
                If Version_ERP_Int(1) < Version_Min_Int(1) Then
                    PremiereIterationIsZero = True
                ElseIf (Version_ERP_Int(1) = Version_Min_Int(1)) _
                AndAlso (Version_Split_ERP.Length > 2) AndAlso (Version_Min_Split.Length > 2) _
                AndAlso (Version_ERP_Int(2) < Version_Min_Int(2)) Then
                    PremiereIterationIsZero = True
                End If
            End If

            If PremiereIterationIsZero Then
                Return -1
            End If
        End If

        If p_Version_Maximale.Length > 0 Then
            Dim Version_Max_Split As String() = p_Version_Maximale.ToString.Split("."c)
            Version_Max_Int = Array.CreateInstance(GetType(Integer), Version_Max_Split.Length)
            For i As Integer = 0 To Version_Max_Split.Length - 1
                If Integer.TryParse(Version_Max_Split(i), l_Valeur_Max) Then
                    Version_Max_Int(i) = l_Valeur_Max
                End If
            Next

            Dim PremiereIterationIsZero As Boolean = False
            '*****Exemple*****
            'Version ERP      : 12.7.0
            'Version maximale : 12.4.0

            'Si les valeurs des indexes de V.ERP sont supérieures à celles de V.maximale, la version est refusée
            'Si les valeurs des indexes de V.ERP sont strictement égales à celles de V.maximale, passer à l'index suivant
            If Version_ERP_Int(0) > Version_Max_Int(0) Then
                PremiereIterationIsZero = True
            ElseIf (Version_ERP_Int(0) = Version_Max_Int(0)) _
            AndAlso (Version_Split_ERP.Length > 1) AndAlso (Version_Max_Split.Length > 1) Then
                If Version_ERP_Int(1) > Version_Max_Int(1) Then
                    PremiereIterationIsZero = True
                ElseIf (Version_ERP_Int(1) = Version_Max_Int(1)) _
                AndAlso (Version_Split_ERP.Length > 2) AndAlso (Version_Max_Split.Length > 2) _
                AndAlso (Version_ERP_Int(2) > Version_Max_Int(2)) Then
                    PremiereIterationIsZero = True
                End If
            End If

            If PremiereIterationIsZero Then
                Return 1
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Builds a query from looked-up fragments, the table name, the environment id and the optional
    ''' complement, records it in _LastRequest and, except for RequeteSelectSansResultat, fills the
    ''' given dataset with it.
    ''' </summary>
    Public Function Fill_Liste_Bloc( _
    ByVal ds As DataSet, _
    ByVal p_NomTableCube As String, _
    ByVal p_ComplementSelect As String, _
    ByVal p_Demande_Requete As eDemandeRequeteSQL) As Boolean
        Dim l_db_adaptor As claDataAdapter

        l_db_adaptor = _oDataObjectProvider.NewDataAdapter
        Init_Erreur()

        ' Ajout de l'alias de la table en cours
        If p_Demande_Requete = eDemandeRequeteSQL.RequeteSelect Then
            p_NomTableCube = _Prefixe_Tables_Temporaires & p_NomTableCube
        End If

        With l_db_adaptor
            .SelectText = TextLookup.hd("", 57867) & p_NomTableCube & TextLookup.hd("", 62391)
            .SelectText = .SelectText & TextLookup.hd("", 61472) & CStr(_idEnvDistant)
            .SelectText = .SelectText & gf_Trait_Complement_Select(p_ComplementSelect)
            .SelectText = .SelectText & TextLookup.hd("", 58825)
            .SelectText = .SelectText & TextLookup.hd("", 60088)

            .AddTableMappings(TextLookup.hd("", 59894))

            ' Renseigne du _LastRequest pour le SELECT
            _LastRequest = .SelectText

            ' The query text is still built and stored in _LastRequest before this early return,
            ' so the caller can read it without any execution.
            If p_Demande_Requete = eDemandeRequeteSQL.RequeteSelectSansResultat Then
                ' La requete de sélection étant doublée d'un CREATE TABLE, la demande de recordset retourne une erreur ODBC !
                Return True
            End If

            ' REMPLISSAGE de la table temporaire
            If Not .Fill(ds) Then
                ' Unlike Fill_Bloc, the adapter message is copied as-is rather than going through
                ' f_Catch_Error.
                _ErrorMsg = .ErrorMsg
                Return False
            End If
        End With

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the dataset for one block: the tables are cleared, the schema is read from the same
    ''' query, ChangeDatatypeDecimal is applied to it, and only then are rows loaded; any step that
    ''' fails reports through f_Catch_Error and returns False.
    ''' </summary>
    Public Function Fill_Bloc(ByVal ds As DataSet, ByVal p_CubeInfo As dsCubeSchema.dtCubeInfoRow, ByVal p_num_bloc As String, ByVal p_ComplementSelect As String, ByVal p_ListeColonnesSelect As String, ByVal p_TableJumelleAGerer As Boolean) As Boolean
        Dim NomTable As String
        Dim l_db_Adaptor As claDataAdapter

        Init_Erreur()

        l_db_Adaptor = _oDataObjectProvider.NewDataAdapter
        ' ajout de l'alias de la table en cours
        NomTable = _Prefixe_Tables_Temporaires & p_CubeInfo.NomTableCube
        With l_db_Adaptor
            .SelectText = TextLookup.hd("", 59296) & p_ListeColonnesSelect & TextLookup.hd("", 60124) & NomTable & TextLookup.hd("", 58059)

            ' Both flags must be True; the join uses the cube's ';'-separated primary key list
            ' expanded by gf_ListeIdentBASE.
            If p_TableJumelleAGerer AndAlso _keyFilterDisabled Then
                .SelectText = .SelectText & TextLookup.hd("", 59848) & NomTable & TextLookup.hd("", 60839) & gf_ListeIdentBASE(p_CubeInfo.PrimaryKeyTableCube) & TextLookup.hd("", 61952)
            End If

            .SelectText = .SelectText & TextLookup.hd("", 60713) & CStr(_idEnvDistant)
            ' The block number is inserted as raw text between two fragments.
            .SelectText = .SelectText & TextLookup.hd("", 63094) & p_num_bloc & TextLookup.hd("", 58628)
            .SelectText = .SelectText & gf_Trait_Complement_Select(p_ComplementSelect)

            .AddTableMappings(TextLookup.hd("", 62242))

            ' Renseigne du _LastRequest pour le SELECT
            _LastRequest = .SelectText

            ' Effacement du dataset
            ds.Tables.Clear()

            ' Récupération du schema
            If Not .FillSchema(ds, TextLookup.hd("", 62242)) Then
                f_Catch_Error(TextLookup.hd("", 59883) & .ErrorMsg, "", TextLookup.hd("", 63075), NomTable)
                Return False
            End If

            ' Test du schéma
            If ds.Tables.Count = 0 Then
                f_Catch_Error(TextLookup.hd("", 62486), "", TextLookup.hd("", 63075), NomTable)
                Return False
            End If

            ' Runs between reading the schema and loading the rows, so the rows are loaded into
            ' the columns as this call leaves them.
            DatasetTools.ChangeDatatypeDecimal(ds)
            ' REMPLISSAGE
            If Not .Fill(ds) Then
                ' Unlike the schema errors, which carry the table name, a fill error carries the
                ' query text and the block number.
                f_Catch_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 63075), p_num_bloc)
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Same sequence as Fill_Bloc, plus an optional minimum-date condition whose syntax depends on
    ''' the connection's engine; engines other than SQL Server and Access make the call fail before
    ''' any query runs.
    ''' </summary>
    Public Function Fill_Bloc_Date( _
            ByRef ds As DataSet, _
            ByVal p_CubeInfo As dsCubeSchema.dtCubeInfoRow, _
            ByVal p_num_bloc As String, _
            ByVal p_DateMin As Date, _
            ByVal p_ComplementSelect As String, _
            ByVal p_ListeColonnesSelect As String, _
            ByVal p_TableJumelleAGerer As Boolean) As Boolean

        Dim NomTable As String
        Dim l_db_Adaptor As claDataAdapter
        Dim l_DataEngine As eDataEngine

        Init_Erreur()

        l_db_Adaptor = _oDataObjectProvider.NewDataAdapter
        ' ajout de l'alias de la table en cours
        NomTable = _Prefixe_Tables_Temporaires & p_CubeInfo.NomTableCube
        With l_db_Adaptor
            .SelectText = TextLookup.hd("", 63669) & p_ListeColonnesSelect & TextLookup.hd("", 60751) & NomTable & TextLookup.hd("", 61109)

            If p_TableJumelleAGerer AndAlso _keyFilterDisabled Then
                .SelectText = .SelectText & TextLookup.hd("", 63654) & NomTable & TextLookup.hd("", 60793) & gf_ListeIdentBASE(p_CubeInfo.PrimaryKeyTableCube) & TextLookup.hd("", 62817)
            End If

            .SelectText = .SelectText & TextLookup.hd("", 58947) & CStr(_idEnvDistant)
            .SelectText = .SelectText & TextLookup.hd("", 63186) & p_num_bloc & TextLookup.hd("", 61330)
            ' The complement is wrapped between two copies of the same looked-up fragment, unlike
            ' Fill_Bloc which appends it bare.
            .SelectText = .SelectText & TextLookup.hd("", 60998) & gf_Trait_Complement_Select(p_ComplementSelect) & TextLookup.hd("", 60998)

            ' Les moteurs reconnaissant la notation réservée # utilisent la syntaxe WHERE <FIELD> >= #date#
            If p_DateMin <> Date.MinValue Then
                l_DataEngine = _connection.DataEngine
                ' Engines are compared by enum name; Access is matched by its literal name, so it
                ' depends on the eDataEngine member being spelled that way.
                Select Case l_DataEngine.ToString()
                    Case eDataEngine.SQLServer.ToString()
                        ' SQL Server gets the date through SQLvalue_Date, whereas Fill_Table_Date
                        ' uses SQLvalue_DateTime for the same engine.
                        .SelectText = .SelectText & TextLookup.hd("", 60895) & _oDataObjectProvider.SQLvalue_Date(p_DateMin)
                    Case "Access"
                        ' Access gets the date formatted with a looked-up pattern and enclosed
                        ' between two fragments, matching the # notation described above.
                        .SelectText = .SelectText & TextLookup.hd("", 61051) & p_DateMin.ToString(TextLookup.hd("", 62000)) & TextLookup.hd("", 58267)
                    Case Else
                        f_Catch_Error(TextLookup.hd("", 57887), .SelectText, TextLookup.hd("", 61318), p_num_bloc)
                        Return False
                End Select
            End If

            .AddTableMappings(TextLookup.hd("", 62694))

            ' Renseigne du _LastRequest pour le SELECT
            _LastRequest = .SelectText

            ' Effacement du dataset
            ds.Tables.Clear()

            ' Récupération du schema
            If Not .FillSchema(ds, TextLookup.hd("", 62694)) Then
                f_Catch_Error(TextLookup.hd("", 57467) & .ErrorMsg, "", TextLookup.hd("", 61318), NomTable)
                Return False
            End If

            ' Test du schéma
            If ds.Tables.Count = 0 Then
                f_Catch_Error(TextLookup.hd("", 62186), "", TextLookup.hd("", 61318), NomTable)
                Return False
            End If

            DatasetTools.ChangeDatatypeDecimal(ds)
            ' REMPLISSAGE
            If Not .Fill(ds) Then
                f_Catch_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 61318), p_num_bloc)
                Return False
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Turns a ';'-separated key list into one text made of a fragment, the key, another fragment
    ''' and the key again for each entry, with a separator fragment between entries; for "A;B" that
    ''' is two such pieces joined once. An empty list returns "".
    ''' </summary>
    Private Function gf_ListeIdentBASE(ByVal p_Liste_idents As String) As String

        Dim current_Field_ID As String
        Dim s_temp As String = ""
        Dim k As Integer

        If p_Liste_idents.Length = 0 Then
            Return ""
        End If

        Dim k_IdentTable As String() = p_Liste_idents.Split(";"c)
        k = 0

        Do While k < k_IdentTable.Length
            current_Field_ID = k_IdentTable(k)
            If s_temp.Length > 0 Then
                s_temp = s_temp & TextLookup.hd("", 59085)
            End If
            s_temp = s_temp & TextLookup.hd("", 60366) & current_Field_ID & TextLookup.hd("", 60752) & current_Field_ID
            k = k + 1
        Loop

        Return s_temp

    End Function

    ''' <summary>
    ''' Reads the prefixed table filtered on the environment id into the dataset under the
    ''' unprefixed name, so callers find it by p_NomTable; the dataset is not cleared, and the
    ''' schema is read first only when p_AvecSchema is True.
    ''' </summary>
    Public Function Fill_Table(ByVal ds As DataSet, ByVal p_NomTable As String, ByVal p_AvecSchema As Boolean) As Boolean
        Dim l_db_Adaptor As claDataAdapter

        Init_Erreur()

        l_db_Adaptor = _oDataObjectProvider.NewDataAdapter
        ' ajout de l'alias de la table en cours
        Dim NomTable As String
        NomTable = _Prefixe_Tables_Temporaires & p_NomTable

        With l_db_Adaptor
            .SelectText = TextLookup.hd("", 62925) & NomTable
            .SelectText = .SelectText & TextLookup.hd("", 57516) & CStr(_idEnvDistant)

            ' Mapping to the unprefixed name keeps dataset table names stable whatever prefix is
            ' in use.
            .AddTableMappings(p_NomTable)

            If p_AvecSchema Then
                ' Récupération du schema
                If Not .FillSchema(ds, p_NomTable) Then
                    f_Catch_Error(TextLookup.hd("", 59139) & .ErrorMsg, "", TextLookup.hd("", 58188), p_NomTable)
                    Return False
                End If
            End If

            ' REMPLISSAGE
            If Not .Fill(ds) Then
                f_Catch_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 58188), p_NomTable)
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Like Fill_Table without the schema step, plus an optional minimum-date condition chosen per
    ''' engine as in Fill_Bloc_Date; Date.MinValue adds no condition.
    ''' </summary>
    Public Function Fill_Table_Date(ByVal ds As DataSet, ByVal p_NomTable As String, ByVal p_DateMin As Date) As Boolean
        Dim l_db_Adaptor As claDataAdapter
        Dim l_DataEngine As eDataEngine

        Init_Erreur()

        l_db_Adaptor = _oDataObjectProvider.NewDataAdapter
        ' ajout de l'alias de la table en cours
        Dim NomTable As String
        NomTable = _Prefixe_Tables_Temporaires & p_NomTable

        With l_db_Adaptor
            .SelectText = TextLookup.hd("", 60409) & NomTable
            .SelectText = .SelectText & TextLookup.hd("", 61798) & CStr(_idEnvDistant)

            If p_DateMin <> Date.MinValue Then
                l_DataEngine = _connection.DataEngine
                Select Case l_DataEngine.ToString()
                    Case eDataEngine.SQLServer.ToString()
                        .SelectText = .SelectText & TextLookup.hd("", 61394) & _oDataObjectProvider.SQLvalue_DateTime(p_DateMin)
                    Case "Access"
                        .SelectText = .SelectText & TextLookup.hd("", 59697) & p_DateMin.ToString(TextLookup.hd("", 63020)) & TextLookup.hd("", 59779)
                    Case Else
                        f_Catch_Error(TextLookup.hd("", 57807), .SelectText, TextLookup.hd("", 60850), p_NomTable)
                        Return False
                End Select
            End If

            .AddTableMappings(p_NomTable)

            ' Remplissage de la table temporaire
            If Not .Fill(ds) Then
                f_Catch_Error(.ErrorMsg, .SelectText, TextLookup.hd("", 60850), p_NomTable)
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' The return value only reports whether the scalar query ran; the count itself is read
    ''' afterwards from Result_Count.
    ''' </summary>
    Public Function Count_NbEnr_Table(ByVal p_NomTable As String, ByVal p_ComplementSelect As String) As Boolean
        Dim NomTable As String
        Dim l_db_Cmd As claDataCommand

        Init_Erreur()

        ' ajout de l'alias de la table en cours
        NomTable = _Prefixe_Tables_Temporaires & p_NomTable
        l_db_Cmd = _oDataObjectProvider.NewDataCommand
        With l_db_Cmd
            .CommandText = TextLookup.hd("", 59338) & NomTable & TextLookup.hd("", 61224) & CStr(_idEnvDistant)
            .CommandText = .CommandText & gf_Trait_Complement_Select(p_ComplementSelect)

            _LastRequest = .CommandText
            ' Execution de la requete
            If Not .ExecuteScalar Then
                _ErrorMsg = .ErrorMsg
                Return False
            End If

            ' La table temporaire peut être vide
            If .NotFound Then
                Return True
            End If

            ' CType throws if the scalar cannot be converted to Integer; that exception is not
            ' caught here.
            _resultCount = CType(.Result, Integer)
        End With

        Return True
    End Function

    ''' <summary>
    ''' Stores the scalar result in _maxDate for MaxDate; a query error returns False and leaves the
    ''' previous _maxDate untouched.
    ''' </summary>
    Public Function Get_Max_Date_Table(ByVal p_NomTable As String) As Boolean
        Dim NomTable As String
        Dim l_db_Cmd As claDataCommand

        Init_Erreur()

        ' ajout de l'alias de la table en cours
        NomTable = _Prefixe_Tables_Temporaires & p_NomTable
        l_db_Cmd = _oDataObjectProvider.NewDataCommand

        With l_db_Cmd
            .CommandText = TextLookup.hd("", 62233) & NomTable & TextLookup.hd("", 59779) & CStr(_idEnvDistant)

            If Not .ExecuteScalar Then
                f_Catch_Error(.ErrorMsg, .CommandText, TextLookup.hd("", 61343), p_NomTable)
                Return False
            End If

            ' A database NULL, as for a table with no dates, becomes Date.MinValue instead of
            ' raising a cast error.
            If IsDBNull(.Result) Then
                ' Aucune date trouvée
                _maxDate = Date.MinValue
            Else
                _maxDate = CType(.Result, Date)
            End If
        End With

        Return True
    End Function

    ''' <summary>
    ''' Mirror of Get_Max_Date_Table writing _minDate; its no-date sentinel is Date.MaxValue, the
    ''' opposite end, so a range of MinDate to MaxDate on an empty table is inverted.
    ''' </summary>
    Public Function Get_Min_Date_Table(ByVal p_NomTable As String) As Boolean
        Dim NomTable As String
        Dim l_db_Cmd As claDataCommand

        Init_Erreur()

        ' ajout de l'alias de la table en cours
        NomTable = _Prefixe_Tables_Temporaires & p_NomTable
        l_db_Cmd = _oDataObjectProvider.NewDataCommand

        With l_db_Cmd
            .CommandText = TextLookup.hd("", 63239) & NomTable & TextLookup.hd("", 60607) & CStr(_idEnvDistant)

            If Not .ExecuteScalar Then
                f_Catch_Error(.ErrorMsg, .CommandText, TextLookup.hd("", 61808), p_NomTable)
                Return False
            End If

            If IsDBNull(.Result) Then
                ' Aucune date trouvée
                _minDate = Date.MaxValue
            Else
                _minDate = CType(.Result, Date)
            End If
        End With

        Return True

    End Function

    ''' <summary>
    ''' Returns "" for a blank or whitespace-only complement, so callers can append the result
    ''' unconditionally; otherwise the trimmed text gets one of two leading fragments depending on
    ''' whether its upper-cased form starts with a looked-up token.
    ''' </summary>
    Private Function gf_Trait_Complement_Select( _
        ByVal p_ComplementSelect As String) As String
        Dim l_TrimmedComplementSelect As String = p_ComplementSelect.Trim
        p_ComplementSelect = l_TrimmedComplementSelect

        If p_ComplementSelect.Length <= 0 Then
            Return ""
        End If

        If p_ComplementSelect.ToUpper.StartsWith(TextLookup.hd("", 62659)) Then
            Return TextLookup.hd("", 57846) & p_ComplementSelect
        Else
            Return TextLookup.hd("", 61148) & p_ComplementSelect
        End If
    End Function

    ''' Effacer le message d'erreur et les résultats de la dernière lecture
    Protected Sub Init_Erreur()
        ' Every query helper starts here, so any error and result state from a previous call is
        ' dropped first.
        f_Raz_Result()
        _resultCount = 0
    End Sub

    ''' <summary>
    ''' Adds one empty entry per distinct eTypeCube value greater than 0 and below 999 to all three
    ''' version dictionaries.
    ''' </summary>
    Private Sub Init_Dictionnaires_Version()
        Dim l_PositionCube As Short
        Dim l_list_TypeCube() As String
        Dim I As Int32
        Dim l_CubeType As String
        _versionErp = New Dictionary(Of eTypeCube, String)
        _versionMinimaleErp = New Dictionary(Of eTypeCube, String)
        _versionMaximaleErp = New Dictionary(Of eTypeCube, String)
        l_list_TypeCube = [Enum].GetNames(GetType(eTypeCube))
        For I = 0 To l_list_TypeCube.Length - 1
            l_CubeType = l_list_TypeCube(I)
            ' Valeur numérique du type de cube ; plusieurs noms de eTypeCube partagent une valeur : chaque cube une fois.
            l_PositionCube = CShort([Enum].Parse(GetType(eTypeCube), l_CubeType))
            ' The ContainsKey check on _versionErp alone is enough because the three dictionaries
            ' are always added to together; when two names map to the same value, only the first
            ' one adds keys.
            If l_PositionCube > 0 AndAlso Not _versionErp.ContainsKey(CType(l_PositionCube, eTypeCube)) Then
                If l_PositionCube < 999 Then
                    _versionErp.Add(CType(l_PositionCube, eTypeCube), "")
                    _versionMinimaleErp.Add(CType(l_PositionCube, eTypeCube), "")
                    _versionMaximaleErp.Add(CType(l_PositionCube, eTypeCube), "")
                End If
            End If
        Next
    End Sub

End Class
