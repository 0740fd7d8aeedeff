Imports ReflexClient.Common
Imports ReflexClient.DataLayer
''' <summary>
''' Server preferences are kept in private fields behind read-only properties. The fields keep their
''' initial values until Charger_AutoSync_Preferences reads each one from oDataBase.Registre.
''' </summary>
Public Class claAppPrefServeur

    Private Const KEY_GEOLOCALISATION As String = "Geolocalisation"
    ''' <summary>
    ''' The initial value is True, but loading passes False as the second argument of ReadKey.
    ''' Geolocalisation therefore reads True only before the first load.
    ''' </summary>
    Private gblnGeolocalisation As Boolean = True

    Private gstrPaysDefaut As String = ""
    Private gstrSymbDevise As String = ""
    Private gintNbJours_WarningPass As Integer = 0
    Private gstrOpportIndicLib As String = ""
    ''' <summary>
    ''' This initial value matches the default that Charger_AutoSync_Preferences passes when it
    ''' reads the unit.
    ''' </summary>
    Private gstrOpportIndicUnite As eCubeStyleMesure = eCubeStyleMesure.Monetaire
    Private gstrOpportIndicCalculeLib As String = ""
    Private gstrOpportMargeLib As String = ""
    Private gstrOpportPrixMilleLib As String = ""
    Private gstrOpportIndicMargeLib As String = ""
    Private gstrSmtpServer As String = ""
    Private gintSmtpPort As Integer = 0
    Private gstrHttpProxyList As String = ""
    Private gintHttpTimeOut As Integer = 0
    Private gstrAdminName As String = ""
    Private gstrAdminEmail As String = ""
    Private gstrcleAPI_Geolocalisation As String = ""
    Private gstrcleAPI_Geocodage As String = ""


    '**
    '* Les préférences pour les agendas calés sur des mots clés
    '**
    '-- Utiliser les données de l'organisateur
    Private gblnAgendaMCOrga As Boolean = False

    '-- Utiliser les données de la première personne invitée
    Private gblnAgendaMCInvit As Boolean = False

    'Différentes configurations possibles pour l'agenda commercial
    Private gblnAgendaUniqueConf As Boolean = False


    ''' <summary>
    ''' Each property returns the last loaded value, or the field's initial value (an empty string,
    ''' 0, False, or Monetaire for the unit) if nothing has been loaded yet.
    ''' </summary>
    Public ReadOnly Property Pays_Defaut As String
        Get
            Return gstrPaysDefaut
        End Get
    End Property
    Public ReadOnly Property Symb_Devise() As String
        Get
            Return Me.gstrSymbDevise
        End Get


    End Property
    Public ReadOnly Property Geolocalisation() As Boolean
        Get

            Return Me.gblnGeolocalisation
        End Get


    End Property
    Public ReadOnly Property Nb_Jours_Warning_Password() As Integer
        Get
            Return Me.gintNbJours_WarningPass
        End Get


    End Property
    Public ReadOnly Property Opport_Indic_Lib() As String
        Get
            Return Me.gstrOpportIndicLib
        End Get


    End Property
    Public ReadOnly Property Opport_Indic_Unite() As eCubeStyleMesure
        Get
            Return Me.gstrOpportIndicUnite
        End Get
    End Property
    Public ReadOnly Property Opport_Indic_Calcule_Lib() As String
        Get
            Return Me.gstrOpportIndicCalculeLib
        End Get


    End Property
    Public ReadOnly Property Opport_Marge_Lib() As String
        Get
            Return Me.gstrOpportMargeLib
        End Get


    End Property
    Public ReadOnly Property Opport_Prix_Mille_Lib() As String
        Get
            Return Me.gstrOpportPrixMilleLib
        End Get


    End Property
    Public ReadOnly Property Opport_Indic_Marge_Lib() As String
        Get
            Return Me.gstrOpportIndicMargeLib
        End Get


    End Property
    Public ReadOnly Property SmtpServer() As String
        Get
            Return Me.gstrSmtpServer
        End Get


    End Property
    ''' <summary>
    ''' Stays 0 until loading, and is also 0 when the stored text does not begin with a number.
    ''' </summary>
    Public ReadOnly Property SmtpPort() As Int32
        Get
            Return Me.gintSmtpPort
        End Get
    End Property
    Public ReadOnly Property HttpProxyList() As String
        Get
            Return Me.gstrHttpProxyList
        End Get
    End Property
    Public ReadOnly Property HttpTimeOut() As Int32
        Get
            Return Me.gintHttpTimeOut
        End Get
    End Property
    Public ReadOnly Property cleAPI_Geolocalisation() As String
        Get
            Return Me.gstrcleAPI_Geolocalisation
        End Get
    End Property
    Public ReadOnly Property cleAPI_Geocodage() As String
        Get
            Return Me.gstrcleAPI_Geocodage
        End Get
    End Property
    Public ReadOnly Property AdminName() As String
        Get
            Return Me.gstrAdminName


        End Get
    End Property
    Public ReadOnly Property AdminEmail() As String
        Get
            Return Me.gstrAdminEmail


        End Get
    End Property
    '-- Utiliser les données de l'organisateur
    Public ReadOnly Property Agenda_MotCle_Organisateur() As Boolean
        Get
            Return gblnAgendaMCOrga
        End Get
    End Property
    '-- Utiliser les données de la première personne invitée
    Public ReadOnly Property Agenda_MotCle_Invitation() As Boolean
        Get
            Return Me.gblnAgendaMCInvit


        End Get
    End Property
    Public ReadOnly Property Agenda_Config_Unique() As Boolean
        Get
            Return Me.gblnAgendaUniqueConf
        End Get
    End Property
    ''' <summary>Charge les préférences générales, l'AutoSync, la géolocalisation.  Le VPN est chargé antérieurement car la connexion VPN est necessaire pour se connecter à Reflex</summary>
    Public Sub Charger_AutoSync_Preferences()
        ' The reads run one after another with no Try. If one conversion throws, the fields after
        ' it keep their earlier values.
        Me.gblnGeolocalisation = oDataBase.Registre.ReadKey(KEY_GEOLOCALISATION, False)
        Me.gstrPaysDefaut = oDataBase.Registre.ReadKey("", "")
        Me.gstrSymbDevise = oDataBase.Registre.ReadKey("", "")
        ' Val reads only the leading number and ignores the rest: "30 jours" gives 30 and "abc"
        ' gives 0. Val always uses "." as the decimal separator, and CInt rounds to even, so "2.5"
        ' gives 2.
        Me.gintNbJours_WarningPass = CInt(Val(oDataBase.Registre.ReadKey("", "")))
        Me.gstrOpportIndicLib = oDataBase.Registre.ReadKey("", "")
        ' The default is passed as the enum's number in text. A stored value above 255 or below 0
        ' makes CByte throw an OverflowException, which stops the load here.
        Me.gstrOpportIndicUnite = CType(CByte(Val(oDataBase.Registre.ReadKey("", CStr(eCubeStyleMesure.Monetaire)))), eCubeStyleMesure)
        Me.gstrOpportIndicCalculeLib = oDataBase.Registre.ReadKey("", "")
        Me.gstrOpportMargeLib = oDataBase.Registre.ReadKey("", "")
        Me.gstrOpportPrixMilleLib = oDataBase.Registre.ReadKey("", "")
        Me.gstrOpportIndicMargeLib = oDataBase.Registre.ReadKey("", "")
        Me.gstrSmtpServer = oDataBase.Registre.ReadKey("", "")
        ' The port goes through the same Val and CInt conversion, so text that is not a number
        ' gives port 0.
        Me.gintSmtpPort = CInt(Val(oDataBase.Registre.ReadKey("", "")))
        Me.gstrAdminName = oDataBase.Registre.ReadKey("", "")
        Me.gstrAdminEmail = oDataBase.Registre.ReadKey("", "")
        Me.gstrHttpProxyList = oDataBase.Registre.ReadKey("", "")
        ' Same conversion as the port, with 0 when the stored text is not numeric.
        Me.gintHttpTimeOut = CInt(Val(oDataBase.Registre.ReadKey("", "")))
        Me.gstrcleAPI_Geolocalisation = oDataBase.Registre.ReadKey("", "")
        Me.gstrcleAPI_Geocodage = oDataBase.Registre.ReadKey("", "")
        ' The three agenda options are read as Booleans, each with False as its second argument,
        ' matching their initial values.
        Me.gblnAgendaMCOrga = oDataBase.Registre.ReadKey("", False)
        Me.gblnAgendaMCInvit = oDataBase.Registre.ReadKey("", False)
        Me.gblnAgendaUniqueConf = oDataBase.Registre.ReadKey("", False)

    End Sub
End Class
