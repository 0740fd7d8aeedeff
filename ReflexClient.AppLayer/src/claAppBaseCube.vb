' Connects to an ERP data source through the claDataERPAbstract object held in _DataERP and caches
' what that object reports: company, versions per cube type, parameter labels and a consolidation
' type. fa_Connexion_Base needs _BaseInfo and _DataERP to be set already. It validates both,
' initializes the cube (logging to the batch journal in batch mode), then derives
' _Type_Base_Consolidation from registry keys. The Overridable entry points here only fail with a
' fixed message. The Fill_*, Get_* and Count_* methods delegate to _DataERP, most without a null
' check, and copy its error text into the inherited _ErrorMsg. Terminate releases _DataERP.
Imports CalreVo.Kernel
Imports ReflexClient.SolutionLayer
Imports ReflexClient.DataLayer
Imports System.Data.SqlClient
Imports ReflexClient.Common
Imports ReflexClient.Common.dsCubeSchema

Partial Public MustInherit Class claAppBaseCube
    Inherits claAppRoot

#Region "Déclaration des variables"
    'PROTEGES
    Protected _DataERP As claDataERPAbstract

    'Code Interne donné par l'ERP
    Protected _Code_Societe_ERP As String = ""

    'Raison sociale
    Protected _Raison_Sociale_ERP As String = ""

    'iD : Database
    Protected _BaseInfo As claDataBaseInfo

    'Paramètres pour le controle de saisie
    Protected _ParametreActif As Boolean = False
    ''' <summary>
    ''' Set together with _ParametreActif by Get_Libelle_Parametre and reset to an empty string when
    ''' that lookup fails.
    ''' </summary>
    Protected _ParametreLibelle As String = ""

    'Version de l'ERP 
    Protected _Version_ERP As New Dictionary(Of eTypeCube, String)

    'Version_Minimale de l'ERP (custo client)
    Protected _Version_Minimale_ERP As New Dictionary(Of eTypeCube, String)

    'Version_Maximale de l'ERP (custo client)
    Protected _Version_Maximale_ERP As New Dictionary(Of eTypeCube, String)

    'Source de données
    Protected _Type_Source As String = ""
    Protected _Type_Source_Passerelle As String = ""

    'Type de base de consolidation
    Protected _Type_Base_Consolidation As eTypeBaseConsolidation = eTypeBaseConsolidation.Invalide_pour_Collaboration

    'Date de configuration de la passerelle
    Protected _Date_Config_Cube_Passerelle As DateTime = DateTime.MinValue

    'Date de synchronisation
    Protected _Date_Synchronisation As DateTime = DateTime.MinValue

    'Date de fraicheur des données
    Protected _Date_Fraicheur As DateTime = DateTime.MinValue

    Protected _Text_Attente_Connexion As String = String.Empty

    ''' <summary>
    ''' Table of configured cubes exposed through dt_CubeInfoConfigures, whose setter can replace it
    ''' with another instance.
    ''' </summary>
    Protected _dt_CubeInfoConfigures As New dtCubeInfoDataTable

    Protected Property _CompteRendu As String
    ''' <summary>
    ''' Sent as the maximum in every progress event, so with the default of 100 the percentage given
    ''' to fa_Progression_Raffraichir_Action reads directly as a percent.
    ''' </summary>
    Protected _MaxValue_Progression As Integer = 100

    'Indicateurs 
    Protected _Base_Initialisee As Boolean = False
    ''' <summary>
    ''' Terminate resets this flag to False whether or not a data object was present.
    ''' </summary>
    Protected _Base_Connectee As Boolean = False

#End Region

#Region "Déclaration des événements"

    'Barre de progression
    Public Event Progression_Raffraichir_Action As ProcessingStepEventHandler

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' The remote environment id is stored in the inherited _Id_env, which later builds registry
    ''' keys such as "Env_&lt;id&gt;_Existe_Config". No data object is created here, so _DataERP
    ''' stays Nothing until a derived class assigns it.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Env_Distant As Integer, ByVal p_Type_Source As String)
        MyBase.New(p_Bag)
        _Id_env = p_Id_Env_Distant
        _Type_Source = p_Type_Source
    End Sub

#End Region

#Region "Propriétés"

    Public ReadOnly Property CompteRendu() As String
        Get
            Return _CompteRendu
        End Get
    End Property

    Public ReadOnly Property Text_Attente_Connexion() As String
        Get
            Return _Text_Attente_Connexion
        End Get
    End Property


    Public ReadOnly Property BaseInfo() As claDataBaseInfo
        Get
            Return _BaseInfo
        End Get
    End Property

    Public ReadOnly Property ParametreActif() As Boolean
        Get
            Return _ParametreActif
        End Get
    End Property

    Public ReadOnly Property ParametreLibelle() As String
        Get
            Return _ParametreLibelle
        End Get
    End Property

    Public ReadOnly Property Version_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _Version_ERP
        End Get
    End Property

    Public ReadOnly Property Version_Minimale_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _Version_Minimale_ERP
        End Get
    End Property

    Public ReadOnly Property Version_Maximale_ERP() As Dictionary(Of eTypeCube, String)
        Get
            Return _Version_Maximale_ERP
        End Get
    End Property

    Public ReadOnly Property Code_Societe_ERP() As String
        Get
            Return _Code_Societe_ERP
        End Get
    End Property

    Public ReadOnly Property Raison_Sociale_ERP() As String
        Get
            Return _Raison_Sociale_ERP
        End Get
    End Property

    Public ReadOnly Property Type_Source() As String
        Get
            Return _Type_Source
        End Get
    End Property

    Public ReadOnly Property Type_Source_Passerelle() As String
        Get
            Return _Type_Source_Passerelle
        End Get
    End Property

    Public ReadOnly Property Type_Base_Consolidation() As eTypeBaseConsolidation
        Get
            Return _Type_Base_Consolidation
        End Get
    End Property

    Public ReadOnly Property Date_Config_Cube_Passerelle() As DateTime
        Get
            Return _Date_Config_Cube_Passerelle
        End Get
    End Property

    Public ReadOnly Property Date_Synchronisation() As DateTime
        Get
            Return _Date_Synchronisation
        End Get
    End Property

    Public ReadOnly Property Date_Fraicheur() As DateTime
        Get
            Return _Date_Fraicheur
        End Get
    End Property

    Public ReadOnly Property Id_Env_ERP() As Integer
        Get
            ' These pass-through properties return -1, an empty string or "" while _DataERP is
            ' Nothing, so they can be read before connection or after Terminate without failing.
            Return If(_DataERP Is Nothing, -1, _DataERP.Id_Env_ERP)
        End Get
    End Property

    Public ReadOnly Property Id_Env_Distant() As Integer
        Get
            Return If(_DataERP Is Nothing, -1, _DataERP.Id_Env_Distant)
        End Get
    End Property

    Public ReadOnly Property Lib_Env_Distant() As String
        Get
            Return If(_DataERP Is Nothing, String.Empty, _DataERP.Lib_Env_Distant)
        End Get
    End Property

    Public ReadOnly Property LastRequest() As String
        Get
            Return If(_DataERP Is Nothing, "", _DataERP.LastRequest)
        End Get
    End Property

    'Tout ce qui concerne la connexion au serveur SQL : Driver, Serveur, Base de données, Login, Password
    Public ReadOnly Property DataERP() As claDataERPAbstract
        Get
            Return _DataERP
        End Get
    End Property

    Public ReadOnly Property Base_Initialisee() As Boolean
        Get
            Return _Base_Initialisee
        End Get
    End Property

    ReadOnly Property Base_Connectee As Boolean
        Get
            Return _Base_Connectee
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other properties this one is writable, and the setter swaps the whole table
    ''' reference rather than copying rows into the existing table.
    ''' </summary>
    Property dt_CubeInfoConfigures As dtCubeInfoDataTable
        Get
            Return _dt_CubeInfoConfigures
        End Get
        Set(value As dtCubeInfoDataTable)
            _dt_CubeInfoConfigures = value
        End Set
    End Property
#End Region

#Region "Methodes"

    ''' <summary>
    ''' Raises the progress event with this instance as sender, the current _MaxValue_Progression as
    ''' maximum and an empty final argument.
    ''' </summary>
    Protected Sub fa_Progression_Raffraichir_Action(p_pourcent As Integer, p_Lib_Action As String)
        RaiseEvent Progression_Raffraichir_Action(Me, New ProcessingStepEventArgs(p_pourcent, _MaxValue_Progression, p_Lib_Action, ""))
    End Sub

    ''' <summary>
    ''' The default implementation always fails, so a derived class must override it to connect. The
    ''' same holds for the next four methods, each with its own message.
    ''' </summary>
    Public Overridable Function Connexion(p_BaseInfo As claDataBaseInfo) As Boolean
        _ErrorMsg = "pas de connexion ODBC"
        Return False
    End Function

    Public Overridable Function Initialiser_Societe_et_Environnement_ERP(p_Cod_Societe_ERP As String) As Boolean
        _ErrorMsg = "pas de requete"
        Return False
    End Function

    Public Overridable Function Controler_Version_Base(p_Version_Base_Cube As String) As Boolean
        _ErrorMsg = "pas de controle"
        Return False
    End Function

    Public Overridable Function Controler_Version_Cube(p_RowCube As dtCubeInfoRow) As Boolean
        _ErrorMsg = "pas de controle"
        Return False
    End Function


    ''' <summary>
    ''' Default import always fails with a fixed message, and p_Importer is ignored here.
    ''' </summary>
    Public Overridable Function Importer_Source_Donnees(ByVal p_BaseInfo As claDataBaseInfo, p_Importer As Boolean) As Boolean
        _ErrorMsg = "Impossible de restructurer le cube"
        Return False
    End Function

    ''' <summary>
    ''' Setting _DataERP to Nothing after its Terminate makes the pass-through properties fall back
    ''' to their defaults. A second call only resets the flag.
    ''' </summary>
    Public Overridable Sub Terminate()
        If _DataERP IsNot Nothing Then
            _DataERP.Terminate()
            _DataERP = Nothing
        End If
        _Base_Connectee = False
    End Sub

    ''' <summary>
    ''' ds is ByRef and replaced by a new DataSet, so the caller's reference points to the new
    ''' object. A successful fill with no table or no rows still returns False with a localized
    ''' message; for example, one table with 0 rows fails.
    ''' </summary>
    Public Function Fill_Liste_CodeLibelle_Societe(ByRef ds As DataSet) As Boolean
        Dim Result As Boolean
        ds = New DataSet
        If _DataERP.Fill_Liste_CodeLibelle_Societe(ds) Then
            If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "jDictionnaire", "?", Loc.GetText(Asy.IdRes, "Liste des Sociétés", "L'ERP ne contient aucune Société"))
                Result = False
            Else
                Result = True
            End If
        Else
            _ErrorMsg = _DataERP.ErrorMsg
            Result = False
        End If
        Return Result
    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   Méthode de connexion à la source : permet de vérifier si 
    '                       la source est installée sur le poste destinataire et 
    '                       lui associe un driver valide pour la connexion
    'Alimente           :   
    'Dépend de          :   
    '
    '   Modifications   :   Date - créateur 
    '                           Description 
    '----------------------------------------------------------------------------------------------------
    Protected Function fa_Connexion_Base() As Boolean

        ' Each check runs only while Result is still True, so _ErrorMsg keeps the first failure.
        ' The _BaseInfo null check must come first because the later checks dereference it.
        Dim Result As Boolean = True
        Dim s_Libelle_Base As String = String.Empty
        If _BaseInfo Is Nothing Then
            _ErrorMsg = "Erreur nulle BaseInfo"
            Result = False
        End If
        If Result AndAlso _DataERP Is Nothing Then
            _ErrorMsg = "Erreur DataERP nul, veuiller contacter le support technique"
            Result = False
        End If
        If Result AndAlso String.IsNullOrWhiteSpace(_BaseInfo.DataSourceName) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "jDictionnaire", "La source de données est vide !")
            Result = False
        End If
        If Result Then
            ' The base label is captured before the name check so the final message can show it.
            ' If an earlier check failed it stays empty and the message shows empty brackets.
            s_Libelle_Base = _BaseInfo.Libelle_Base
            If String.IsNullOrWhiteSpace(_BaseInfo.DataBaseName) Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "jDictionnaire", "Le nom de la base est vide !")
                Result = False
            End If
        End If

        If Result Then
            ' Interactive and batch modes both run f_Initialiser_Cube. The batch path also writes
            ' the attempt and any error to the batch journal.
            If Not _oBag.GlobalInfo.ModeBatch Then
                Result = f_Initialiser_Cube()
            Else
                Result = f_Connexion_Base_Batch()
            End If
        End If

        ' The registry-based consolidation type is computed only after a successful connection.
        If Result Then
            f_Definir_Type_Base_Consolidation()
        Else
            _Type_Base_Consolidation = eTypeBaseConsolidation.Invalide_pour_Collaboration
        End If
        If Not Result Then
            ' The detailed error is kept and placed after a localized header naming the base,
            ' separated by Cr_Tab.
            _ErrorMsg = Loc.GetText(Asy.IdRes, "jDictionnaire", "Impossible de se connecter à la base [{0}] de l'ERP", s_Libelle_Base) + Cr_Tab + _ErrorMsg
        End If
        Return Result
    End Function

    Private Function f_Initialiser_Cube() As Boolean
        Dim b_Result As Boolean
        Dim s_Err As String
        ' On failure the data object's error text is copied first. The extra installation check
        ' runs only when Moteur equals the one engine literal tested, and its result is appended
        ' to that text.
        b_Result = _DataERP.Initialize_Cube(_BaseInfo)
        If b_Result Then
        Else
            _ErrorMsg = _DataERP.ErrorMsg
            If Not _BaseInfo.Moteur = "MS ACCESS" Then
            Else
                s_Err = (New claOracleInfo).Controler_Installation(_BaseInfo.DriverName)
                ' A non-empty result from Controler_Installation means something is missing, so an
                ' installation requirement followed by that result is appended to _ErrorMsg.
                If Not String.IsNullOrWhiteSpace(s_Err) Then
                    _ErrorMsg += "Vous devez d'abord installer Oracle Home User version 11.2.0" + s_Err
                End If
            End If
        End If
        Return b_Result
    End Function


    ''' <summary>En mode batch, la connexion est journalisée dans le journal du batch.</summary>
    Private Function f_Connexion_Base_Batch() As Boolean
        ' The attempt is logged before the connection and the error after it, and the result is
        ' returned unchanged.
        _oBag.Batch.Journal.AjouterInfo(Loc.GetText(Asy.IdRes, "ConnexionERP", "Connexion à la base [{0}] de l'ERP", _BaseInfo.Libelle_Base))
        Dim b_Result As Boolean = f_Initialiser_Cube()
        If Not b_Result Then _oBag.Batch.Journal.AjouterInfo(_ErrorMsg)
        Return b_Result
    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   Méthode de lecture de la version de l'ERP : permet de savoir 

    '                       si la version de l'ERP est configurée dans la base de données
    'Alimente           :   
    'Dépend de          :   
    '
    '   Modifications   :  Date - créateur 
    '                       Description 
    '----------------------------------------------------------------------------------------------------
    Protected Function fa_Init_Version_ERP(p_TypeCube As eTypeCube) As Boolean
        'Retourner la version minimale de l'ERP, pour ne pas bloquer l'économie de crédit
        _Version_Minimale_ERP(p_TypeCube) = _DataERP.Version_Minimale_ERP(p_TypeCube)

        ' The version is cleared before the query, so a failed Init_Version_ERP leaves "" for this
        ' cube type instead of a stale value. The minimum version above is written whatever the
        ' outcome.
        _Version_ERP(p_TypeCube) = ""

        Dim Result As Boolean

        If Not _DataERP.Init_Version_ERP(p_TypeCube) Then
            Result = False
        Else
            _Version_ERP(p_TypeCube) = _DataERP.Version_ERP(p_TypeCube)
            Result = True
        End If

        Return Result
    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   test si la connexion réseau est disponible
    'Dépend de          :   
    '
    '   Modifications   :   Date - créateur 
    '                           Description 
    '----------------------------------------------------------------------------------------------------
    Protected Function fa_Tester_Connexion_Reseau(p_TypeClient As String) As Boolean
        ' The reset runs before the availability test, so it happens even when the method then
        ' returns False.
        f_Raz_indicateurs()

        If Not CalreVo.Kernel.SystemTools.IsNetworkAvailable() Then
            ' The localized header names the client type and is followed by the network advice
            ' after Cr_Tab.
            _ErrorMsg = Loc.GetText(Asy.IdRes, "jDictionnaire", "Test de connexion au {0}", p_TypeClient) + Cr_Tab + Loc.GetText(Asy.IdRes, "jDictionnaire", "Vous n'êtes pas connecté à Internet. Vérifiez votre connexion réseau ou contactez votre administrateur réseau.")
            Return False
        End If

        Return True

    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   Détermine le type de base de consolidation
    'Alimente           :   
    'Dépend de          :   
    '
    '   Modifications   :   Date - créateur 
    '                           Description 
    '----------------------------------------------------------------------------------------------------
    Private Sub f_Definir_Type_Base_Consolidation()

        ' A "Directe" source is always Invalide_pour_Collaboration and reads no registry key.
        If _Type_Source = "Directe" Then
            _Type_Base_Consolidation = eTypeBaseConsolidation.Invalide_pour_Collaboration
        Else
            ' CBool converts the registry strings, so values such as "True", "False" or numeric
            ' text are accepted, and text it cannot convert raises an InvalidCastException.
            Dim b_Activer_Base_Test As Boolean = CBool(_DataERP.Registre.ReadKey("Activer_Base_Test", "Global"))
            Dim b_Mode_Interdiction_recu As Boolean = CBool(_DataERP.Registre.ReadKey("Mode_Interdiction_recu", "Global"))
            ' The test-base flag takes precedence over the configuration check. For example,
            ' Activer_Base_Test true with Mode_Interdiction_recu true gives Invalide; with
            ' Mode_Interdiction_recu false it gives Valide.
            If b_Activer_Base_Test Then
                If b_Mode_Interdiction_recu Then
                    _Type_Base_Consolidation = eTypeBaseConsolidation.Invalide
                Else
                    _Type_Base_Consolidation = eTypeBaseConsolidation.Valide
                End If
            Else
                ' tester s'il existe une configuration
                Dim s_Key As String = "Env_" & _Id_env & "_Existe_Config"
                ' With _Id_env = 3 the key read is "Env_3_Existe_Config". Only the exact value "1"
                ' counts as configured, and the empty default falls to
                ' Invalide_pour_Collaboration.
                If _DataERP.Registre.ReadKey(s_Key, "") = "1" Then
                    _Type_Base_Consolidation = eTypeBaseConsolidation.Valide
                Else
                    _Type_Base_Consolidation = eTypeBaseConsolidation.Invalide_pour_Collaboration
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clear removes the rows of every table but keeps the schema. _ErrorMsg is overwritten even on
    ''' success, so it mirrors the data object's last message. The same pattern applies to the Fill
    ''' methods that follow.
    ''' </summary>
    Public Function Fill_ListeBloc(ds As DataSet, p_NomTableCube As String, p_complement_select As String, p_Demande_Requete As eDemandeRequeteSQL) As Boolean

        ds.Clear()
        Dim b_Result As Boolean = _DataERP.Fill_Liste_Bloc(ds, p_NomTableCube, p_complement_select, p_Demande_Requete)
        _ErrorMsg = _DataERP.ErrorMsg

        Return b_Result
    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   Dans Cette méthode gére des tables jumelles
    '   Modifications   :   Date - créateur 
    '                           Description 
    '----------------------------------------------------------------------------------------------------
    Public Function Fill_Bloc(ds As DataSet, p_CubeInfo As dtCubeInfoRow, p_num_bloc As String, p_complement_select As String, p_ListeColonnesSelect As String, p_TableJumelleAGerer As Boolean) As Boolean

        ds.Clear()
        Dim b_Result As Boolean = _DataERP.Fill_Bloc(ds, p_CubeInfo, p_num_bloc, p_complement_select, p_ListeColonnesSelect, p_TableJumelleAGerer)
        _ErrorMsg = _DataERP.ErrorMsg

        Return b_Result

    End Function

    ''' <summary>
    ''' ds is ByRef, yet it is only cleared and passed on, never reassigned.
    ''' </summary>
    Public Function Fill_Bloc_Date(ByRef ds As DataSet, p_CubeInfo As dtCubeInfoRow, p_num_bloc As String, p_MinDate As DateTime, p_complement_select As String, p_ListeColonnesSelect As String, p_TableJumelleAGerer As Boolean) As Boolean

        ds.Clear()
        Dim b_Result As Boolean = _DataERP.Fill_Bloc_Date(ds, p_CubeInfo, p_num_bloc, p_MinDate, p_complement_select, p_ListeColonnesSelect, p_TableJumelleAGerer)
        _ErrorMsg = _DataERP.ErrorMsg

        Return b_Result
    End Function
    Public Function Fill_Table(ds As DataSet, p_NomTable As String) As Boolean

        ds.Clear()
        ' The third argument is always False through this wrapper.
        Dim b_Result As Boolean = _DataERP.Fill_Table(ds, p_NomTable, False)
        _ErrorMsg = _DataERP.ErrorMsg

        Return b_Result
    End Function

    Public Function Fill_Table_Date(ds As DataSet, p_NomTable As String, p_MinDate As DateTime) As Boolean

        ds.Clear()
        Dim b_Result As Boolean = _DataERP.Fill_Table_Date(ds, p_NomTable, p_MinDate)
        _ErrorMsg = _DataERP.ErrorMsg

        Return b_Result
    End Function

    Public Function Get_Max_Date_Table(p_NomTable As String) As DateTime
        ' A failed read returns DateTime.MinValue here, while Get_Min_Date_Table returns
        ' DateTime.MaxValue, so each failure gives the opposite end of the date range.
        Return If(_DataERP.Get_Max_Date_Table(p_NomTable), _DataERP.MaxDate, DateTime.MinValue)
    End Function

    Public Function Get_Min_Date_Table(p_NomTable As String) As DateTime
        Return If(_DataERP.Get_Min_Date_Table(p_NomTable), _DataERP.MinDate, DateTime.MaxValue)
    End Function

    Public Function Count_NbEnr_Table(p_NomTable As String, p_ComplementSelect As String) As Integer
        ' A failed count returns 0, which callers cannot tell apart from an empty table.
        If _DataERP.Count_NbEnr_Table(p_NomTable, p_ComplementSelect) Then Return _DataERP.Result_Count
        Return 0
    End Function

    'pour les contrôle de la saisie de paramètres manuel, il faut connaitre le libellé
    Public Function Get_Libelle_Parametre(p_ParametreERP As eParametreERP, Optional p_Indice As Integer = 0) As Boolean

        If _DataERP.Get_Libelle_Parametre(p_ParametreERP, p_Indice) Then
            'Récupération du libellé paramétre et de l'activation du contrôle
            _ParametreActif = _DataERP.ParametreActif
            ' The localized placeholder replaces an empty label only when the control is inactive.
            ' An active parameter with an empty label keeps the empty string.
            If Not _ParametreActif AndAlso _DataERP.ParametreLibelle.Length = 0 Then
                _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "?Sans Objet")
            Else
                _ParametreLibelle = _DataERP.ParametreLibelle
            End If

            'correction du libellé de l'utilisateur paramètre CEGID (code exercice)
            If _Type_Source = "ERP_Paie" AndAlso p_ParametreERP = eParametreERP.Perspective Then
                ' The label is rewritten only for an "ERP_Paie" source, the Perspective parameter
                ' and an active control.
                If _ParametreActif Then
                    f_Corriger_Libelle_Parametre()
                End If
            End If

            Return True
        Else
            ' On failure both cached values are cleared, so earlier results do not remain visible
            ' through ParametreActif or ParametreLibelle.
            _ParametreActif = False
            _ParametreLibelle = ""
            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------------------
    'Description        :   Corrige les libellés des paramètres de saisie (demande utilisateur)
    'Dépend de          :   
    '
    '   Modifications   :   Date - créateur 
    '                       Description 
    '----------------------------------------------------------------------------------------------------
    Private Sub f_Corriger_Libelle_Parametre()
        ' Maps a raw label to localized text. For example "Exo" becomes the budget-year text, and
        ' any label outside the six listed becomes the "?Sans Objet" placeholder.
        Select Case _ParametreLibelle
            Case "Exo" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Exercice budgétaire")
            Case "Perspective" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Perspective budgétaire")
            Case "PerspectiveSalarie" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Perspective Salariés")
            Case "PerspectiveUniteAdm" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Perspective Unité Adm.")
            Case "Affectation" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Affectation")
            Case "Collectif" : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "Collectif")
            Case Else : _ParametreLibelle = Loc.GetText(Asy.IdRes, "jDictionnaire", "?Sans Objet")
        End Select
    End Sub

    'Récupère les mesures accessibles par l'utilisateur
    Public Function Fill_Liste_Mesures_ERP(dt As dsMesureConfig.dtMesureDataTable, p_AbreviationTableCube As String, p_AbreviationCube As String) As Boolean
        ' The table is emptied before delegating, and unlike the Fill methods above this one does
        ' not copy the data object's error into _ErrorMsg.
        dt.Clear()
        Return _DataERP.Fill_Liste_Mesures_ERP(dt, p_AbreviationTableCube, p_AbreviationCube)
    End Function

    Public Function Registre_ReadKey_Env(p_Key As String, p_ValeurDefaut As String) As String
        ' A key without the "Env_" prefix is scoped to this environment. With _Id_env = 3,
        ' "Langue" becomes "Env_3_Langue", while "Env_5_Langue" is used as given and reads
        ' environment 5.
        Dim s_Key As String = If(p_Key.StartsWith("Env_"), p_Key, "Env_" & _Id_env & "_" & p_Key)
        Return _DataERP.Registre.ReadKey(s_Key, p_ValeurDefaut)
    End Function

    Public Sub Fill_Liste_Registre_Env(ByRef ds As dsRegistre0, ByVal p_Key As String)
        Dim s_Key As String = If(p_Key.StartsWith("Env_"), p_Key, "Env_" & _Id_env & "_" & p_Key)
        ' Uses the same key scoping as Registre_ReadKey_Env and clears the dataset before
        ' Fill_Liste_Registre fills it.
        ds.Clear()
        _DataERP.Registre.Fill_Liste_Registre(ds, s_Key)
    End Sub

#End Region

End Class
