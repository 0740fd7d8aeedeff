' Connects an administration session to an ERP database and reads its parameter lists.
' Connexion_Admin first calls Terminate to drop any earlier connection, then has
' Initialize_DataERP_Admin pick a data-access class from the source type, initializes it for CRM
' and then for the company code given at construction, records the base id and versions, and
' checks the base version against the version the scripts expect. Fill_Liste_Param and
' Test_Table_Importable work through the same _DataERP object, so they need a prior successful
' connection. Errors reach the caller as False, with _ErrorMsg set from the data object when it
' fails.
#Region "Imports"

Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports CalreVo.Kernel

#End Region

Public Class claAppBaseCRMERP
    Inherits claAppRoot

#Region "Membres"

    ''' <summary>
    ''' Set by Initialize_DataERP_Admin when the source type is known, and set back to Nothing by
    ''' Terminate.
    ''' </summary>
    Private _DataERP As claDataERPAbstract = Nothing
    ''' <summary>
    ''' Passed to Init_Societe_ERP on every connection attempt.
    ''' </summary>
    Private _Cod_ERP_Env As String
    Private _DataBaseInfo As claDataBaseInfo
    Private _Nom_Base As String
    ''' <summary>
    ''' Set True only after both the CRM and the company initialization succeed, and cleared by
    ''' Terminate. Fill_Liste_Param refuses to run while it is False.
    ''' </summary>
    Private _Connected As Boolean
    Private _Type_Client As String
    Private _Id_Base As Integer
    Private _Version_Bdd_a_Importer As String
    ''' <summary>
    ''' Holds "0" until Init_ConnexionOut reads the registry value.
    ''' </summary>
    Private _Version_Base As String
    Private _Version_Minimal_Compatible As String


#End Region

#Region "Propriétés"

    Public ReadOnly Property Type_Client As String
        Get
            Return _Type_Client
        End Get
    End Property

#End Region


#Region " New & Terminate "

    ''' <summary>
    ''' Only stores the environment id and the ERP code after resetting the fields to defaults; no
    ''' connection is opened here.
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Env As Integer, ByVal p_Cod_ERP_Env As String)
        MyBase.New(p_Bag)

        _Cod_ERP_Env = ""
        _Nom_Base = ""
        _Connected = False
        _Type_Client = ""
        _Id_Base = CInt("0")
        _Version_Bdd_a_Importer = ""
        _Version_Base = "0"
        _Version_Minimal_Compatible = "0"
        _Id_env = p_Id_Env
        _Cod_ERP_Env = p_Cod_ERP_Env

    End Sub

#End Region

#Region "Connexion à une base ERP"

    ''' <summary>
    ''' Each step stops at the first failure with a message box and returns False, so a True result
    ''' means the object was created, CRM and company initialization passed, the base id was not -1
    ''' and the versions match.
    ''' </summary>
    Public Function Connexion_Admin(ByVal p_BaseInfo As claDataBaseInfo) As Boolean

        Dim l_Step As String = ""

        _ErrorMsg = ""
        ' Called first so that an object or flags from a previous connection cannot survive a new
        ' attempt that fails.
        Terminate()

        If Not Initialize_DataERP_Admin(p_BaseInfo.Source, p_BaseInfo.Nom_Base) Then
            MsgBox(Loc.GetText(Asy.IdRes, "msgConnexionBase", "msgBaseIncorrecte", New String() {}), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "msgTitle_Reflex")
            Return False
        End If

        If Not _DataERP.Initialize_CRM(p_BaseInfo) Then
            _ErrorMsg = _DataERP.ErrorMsg
            MsgBox(Loc.GetText(Asy.IdRes, "msgConnexionBase", "msgBaseIncorrecte", New String() {}) & vbCrLf & vbCrLf & _
             "Détail de l'erreur : " & _ErrorMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "msgTitle_Reflex")
            Return False
        End If

        If Not _DataERP.Init_Societe_ERP(_Cod_ERP_Env) Then
            _ErrorMsg = _DataERP.ErrorMsg
            MsgBox(Loc.GetText(Asy.IdRes, "msgConnexionBase", "msgBaseIncorrecte", New String() {}) & vbCrLf & vbCrLf & _
             "Détail de l'erreur : " & _ErrorMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "msgTitle_Reflex")
            Return False
        End If

        _Connected = True
        ' Keeps the source type that chose the data-access class, and the Type_Client property
        ' exposes it.
        _Type_Client = p_BaseInfo.Source

        If _DataERP.Id_Base = -1 Then
            MsgBox(Loc.GetText(Asy.IdRes, "", "", New String() {}), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "msgTitle_Reflex")
            Return False
        End If

        ' Runs only once Id_Base has been checked, so connection info is read from an initialized
        ' data object.
        Init_ConnexionOut(p_BaseInfo.DataBaseName)

        ' A nonzero comparison result rejects the connection. A result of 1 and any other nonzero
        ' result take separate branches, and both return False.
        If StringTools.Comparer_Versions(_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) <> 0 Then
            If StringTools.Comparer_Versions(_Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) = 1 Then
                MsgBox(Loc.GetText(Asy.IdRes, "", "", New String() {claDataBaseScripts.VersionBaseActuelle, _Version_Base}) & "" & _
                 Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & _
                 Loc.GetText(Asy.IdRes, "", "", New String() {}), MsgBoxStyle.Critical, l_Step)
            Else
                MsgBox(Loc.GetText(Asy.IdRes, "", "", New String() {claDataBaseScripts.VersionBaseActuelle, _Version_Base}) & "" & _
                 Loc.GetText(Asy.IdRes, "", "", New String() {}) & "" & _
                 Loc.GetText(Asy.IdRes, "", "", New String() {}), MsgBoxStyle.Critical, l_Step)
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' "PrilezaAdmin" gives claDataERPPrileza and "ConfigPrilezaAdmin" gives claDataERPProsper. Any
    ''' other value, including an empty string, leaves _DataERP Nothing and returns False.
    ''' </summary>
    Public Function Initialize_DataERP_Admin(ByVal p_Type_client As String, ByVal p_Nom_base As String) As Boolean

        Select Case p_Type_client
            Case "PrilezaAdmin"
                _DataERP = New claDataERPPrileza(_Id_env)
            Case "ConfigPrilezaAdmin"
                _DataERP = New claDataERPProsper(_Id_env)
            Case Else
                _DataERP = Nothing
        End Select

        If _DataERP Is Nothing Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Terminate"

    ''' <summary>
    ''' Can be called when nothing is connected. The null check then skips the data object, and only
    ''' the flags are reset.
    ''' </summary>
    Public Sub Terminate()

        If Not _DataERP Is Nothing Then
            _DataERP.Terminate()
            _DataERP = Nothing
        End If

        _Connected = False
        _Type_Client = ""

    End Sub

#End Region

#Region "Lecture info connexion : Id_Base"

    ''' <summary>
    ''' Called only after Init_Societe_ERP succeeded, so _DataERP is set. Both versions are read
    ''' from the "Manager" key.
    ''' </summary>
    Private Sub Init_ConnexionOut(ByVal p_Nom_base As String)
        _Nom_Base = p_Nom_base
        _Id_Base = _DataERP.Id_Base
        _Version_Bdd_a_Importer = _DataERP.Registre.ReadKey("", "")
        _Version_Base = _DataERP.Registre.ReadKey("NumVersion", "Manager")
        _Version_Minimal_Compatible = _DataERP.Registre.ReadKey("NumVerMin", "Manager")
    End Sub

#End Region

#Region " 1 - Parametre ERP "

    'true teste si la table est importable dans Reflex
    Public Function Test_Table_Importable(ByVal p_Id_Table As eSchemaTable) As Boolean

        ' Needs _DataERP to be set by an earlier connection attempt, because there is no check
        ' here.
        Return _DataERP.Test_Table_Importable(p_Id_Table)

    End Function

    Public Function Fill_Liste_Param(ByVal ds As dsParamERP0, ByVal p_id_Table As eSchemaTable) As Boolean

        Dim l_Ok As Boolean = True

        _ErrorMsg = ""

        With ds
            ' Clearing before any check leaves the dataset empty on every failure path.
            .Clear()
        End With

        If Not _Connected Then
            MsgBox("msgBaseNonConnectee", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        If _DataERP Is Nothing Then
            MsgBox("msgDataERPIncorrect", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Select Case p_id_Table
            Case eSchemaTable.PARAM_CATEGORIE_CONTACT
                l_Ok = _DataERP.Fill_Liste_Categorie(ds)
            Case eSchemaTable.PARAM_ORIGINE_CONTACT
                l_Ok = _DataERP.Fill_Liste_Origine(ds)
            Case eSchemaTable.PARAM_SECTEUR_ACTIVITE
                l_Ok = _DataERP.Fill_Liste_Sect_activite(ds)
            Case eSchemaTable.PARAM_COMMERCIAL
                l_Ok = _DataERP.Fill_Liste_Commercial(ds)
            Case eSchemaTable.PARAM_SUIVI_AFFAIRE
                l_Ok = _DataERP.Fill_Liste_Suivi_affaire(ds)
            Case eSchemaTable.PARAM_SECTEUR_GEOGRAPHIQUE
                l_Ok = _DataERP.Fill_Liste_Sect_geo(ds)
            Case eSchemaTable.PARAM_MODE_REGLEMENT
                l_Ok = _DataERP.Fill_Liste_Mode_Reglement(ds)
            Case eSchemaTable.PARAM_ECHEANCE_REGLMT
                l_Ok = _DataERP.Fill_Liste_Echeance(ds)
            Case eSchemaTable.PARAM_VALIDITE_REGLMT
                l_Ok = _DataERP.Fill_Liste_Validite(ds)
            Case eSchemaTable.PARAM_TITRE_CONTACT
                l_Ok = _DataERP.Fill_Liste_Titre(ds)
            Case eSchemaTable.PARAM_CIVILITE_CONTACT
                l_Ok = _DataERP.Fill_Liste_Civilite(ds)
            Case eSchemaTable.PARAM_FORME_JURIDIQUE
                l_Ok = _DataERP.Fill_Liste_Forme_juridi(ds)
            Case Else
                ' Unknown table ids take this branch, and the method then returns False.
                MsgBox("msgTableNonReconnue" & p_id_Table & ")", MsgBoxStyle.OkOnly, Nothing)
                l_Ok = False
        End Select

        ' A failure copies the data object's message into _ErrorMsg for the caller.
        If Not l_Ok Then
            _ErrorMsg = _DataERP.ErrorMsg
            Return False
        End If

        'Gestion des RTRIM --------------------------------------------------
        For Each l_Row As dsParamERP0.param_erpRow In ds.param_erp.Rows
            l_Row.cod_param_erp = l_Row.cod_param_erp.TrimEnd()
            l_Row.lib_param_erp = l_Row.lib_param_erp.TrimEnd()
        Next

        ' Accepting the changes here means the trimming is not reported as pending row
        ' modifications.
        ds.AcceptChanges()

        Return True

    End Function

#End Region

End Class
