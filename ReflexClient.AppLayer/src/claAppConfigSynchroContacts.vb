' Keeps the user's contact synchronisation preferences in memory and moves them to and from
' registry keys through oDataBase.Registre. Charger_Preferences_Base reads every key named in
' claKeyRefAppSpe and turns the stored text back into typed values. For the source and the
' first-sync flag it falls back to a default when the text does not parse.
' Sauvegarder_Preferences_Synchro_Contact writes all of them back as text in the form the loader
' parses, while Retirer_Indicateur_Premiere_Synchro_Contacts updates only the first-sync flag. The
' properties are plain accessors over the fields, so whatever is set between a load and a save is
' what gets persisted.
Imports ReflexClient.DataLayer

Public Class claAppConfigSynchroContacts
    REM ----------------------------------------------------------------------------------------------------------------------------------
    REM                                                      DECLARATION DES MEMBRES DE LA CLASSE
    REM ----------------------------------------------------------------------------------------------------------------------------------
    Private m_oBaseClient As ClaAppLayer
    ''' <summary>
    ''' Starts at -1, the same text value as SYNC_PREF_CODE_USER_DEFAULT, so an object that was
    ''' never loaded and a load that got the default look alike.
    ''' </summary>
    Private m_code_user As Short = -1

    REM Ensemble des préférence de l'utilisateur:
    Private m_Source As eContactSource
    Private m_GmailMailbox As String = String.Empty
    Private m_GmailEmail As String = String.Empty
    Private m_Groupe As String = String.Empty
    Private m_Libelle_Groupe As String = String.Empty
    Private m_refXmlDoc As Integer = -1
    Private m_Est_Premiere As Boolean = False

    REM ----------------------------------------------------------------------------------------------------------------------------------
    REM                                                      DEFINITION DES PROPRIETES
    REM ----------------------------------------------------------------------------------------------------------------------------------
    Public Property Id_User As Short
        Get
            Return m_code_user
        End Get
        Set(value As Short)
            m_code_user = value
        End Set
    End Property

    Public Property Source As eContactSource
        Get
            Return m_Source
        End Get
        Set(value As eContactSource)
            m_Source = value
        End Set
    End Property

    Public ReadOnly Property Libelle_Source As String
        Get
            ' Returns an empty label while the application layer has no cache; otherwise the label
            ' is looked up with the current m_Source as key.
            Return If(m_oBaseClient.Cache Is Nothing, "", m_oBaseClient.Cache.LibFix_ContactSource.Item(m_Source))
        End Get
    End Property

    Public Property Id_Mailbox As String
        Get
            Return m_GmailMailbox
        End Get
        Set(value As String)
            m_GmailMailbox = value
        End Set
    End Property

    Public Property Email As String
        Get
            Return m_GmailEmail
        End Get
        Set(value As String)
            m_GmailEmail = value
        End Set
    End Property

    Public Property Id_Groupe As String
        Get
            Return m_Groupe
        End Get
        Set(value As String)
            m_Groupe = value
        End Set
    End Property

    Public Property Nom_Groupe As String
        Get
            Return m_Libelle_Groupe
        End Get
        Set(value As String)
            m_Libelle_Groupe = value
        End Set
    End Property

    Public Property Id_XmlDoc As Integer
        Get
            Return m_refXmlDoc
        End Get
        Set(value As Integer)
            m_refXmlDoc = value
        End Set
    End Property

    Public Property Est_Premiere As Boolean
        Get
            Return m_Est_Premiere
        End Get
        Set(value As Boolean)
            m_Est_Premiere = value
        End Set
    End Property
    REM ----------------------------------------------------------------------------------------------------------------------------------
    REM                                                      DEFINITION DES METHODES
    REM ----------------------------------------------------------------------------------------------------------------------------------
    Public Sub New(p_oBaseCliente As ClaAppLayer)
        m_oBaseClient = p_oBaseCliente
    End Sub

    Public Sub Charger_Preferences_Base()
        REM - Récuperation du code utilisateur à qui appartient la configuration:
        Dim l_iCode_User As Short = Convert.ToInt16(oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_CODE_USER, claKeyRefAppSpe.SYNC_PREF_CODE_USER_DEFAULT))
        Me.Id_User = l_iCode_User

        REM - Récupération de la source utilisée pour la synchro des contacts:
        Dim l_bSuccess As Boolean
        Dim l_bByteTmp As Byte
        ' Parsing as Byte mirrors how Sauvegarder_Preferences_Synchro_Contact writes the source,
        ' as CByte(Source).ToString.
        l_bSuccess = Byte.TryParse(oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_SOURCE, claKeyRefAppSpe.SYNC_PREF_SOURCE_DEFAULT), l_bByteTmp)
        If l_bSuccess = False Then l_bByteTmp = 0
        ' Values that parse but name no enum member end as eUnknown. Example: "7" parses to 7, and
        ' if no member has value 7 then Source becomes eUnknown; "300" overflows a Byte, so it
        ' becomes 0 on the previous line and 0 is then checked the same way.
        If [Enum].IsDefined(GetType(eContactSource), l_bByteTmp) = False Then Me.Source = eContactSource.eUnknown Else Me.Source = l_bByteTmp

        REM - MAILBOX: Récupération de la boîte mail choisie par l'utilisateur pour la synchro:
        Me.Id_Mailbox = oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_MAILBOX, "")

        REM - EMAIL: Récupération de l'adresse email concernée par la configuration:
        Me.Email = oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_EMAIL, "")

        Me.Id_Groupe = oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_ID_GROUPE, "")
        ' CInt converts the stored text; the fallback "-1" matches the initial value of
        ' m_refXmlDoc.
        Me.Id_XmlDoc = CInt(oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_ID_XMLDOC, claKeyRefAppSpe.SYNC_PREF_ID_XMLDOC_DEFAULT))
        Me.Nom_Groupe = oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_NOM_GROUPE, "")
        ' Lecture de la clé de base de registre permettant d'indiquer si c'est la première synchro de contact ou non
        If Boolean.TryParse(oDataBase.Registre.ReadKey(claKeyRefAppSpe.SYNC_PREF_PREMIERE, claKeyRefAppSpe.SYNC_PREF_PREMIERE_DEFAULT), Me.Est_Premiere) = False Then Me.Est_Premiere = False
    End Sub

    ''' <summary>
    ''' Writes every preference as text under the same keys Charger_Preferences_Base reads, so a
    ''' later load reads back what was written here.
    ''' </summary>
    Public Sub Sauvegarder_Preferences_Synchro_Contact()
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_CODE_USER, Me.Id_User.ToString)
        ' Stored as its numeric value, not its name, because the loader parses it as a Byte.
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_SOURCE, CByte(Me.Source).ToString)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_MAILBOX, Me.Id_Mailbox)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_EMAIL, Me.Email)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_ID_GROUPE, Me.Id_Groupe)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_ID_XMLDOC, Me.Id_XmlDoc.ToString)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_NOM_GROUPE, Me.Nom_Groupe)
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_PREMIERE, Me.Est_Premiere.ToString)
    End Sub

    ''' <summary>
    ''' Clears the first-sync flag in memory and writes only SYNC_PREF_PREMIERE, leaving the other
    ''' stored keys as they were.
    ''' </summary>
    Public Sub Retirer_Indicateur_Premiere_Synchro_Contacts()
        Me.Est_Premiere = False
        oDataBase.Registre.WriteKey(claKeyRefAppSpe.SYNC_PREF_PREMIERE, Me.Est_Premiere.ToString)
    End Sub
End Class

''' <summary>Clés de registre des préférences de synchronisation des contacts.</summary>
Friend NotInheritable Class claKeyRefAppSpe
    ''' <summary>
    ''' Each _DEFAULT text is a fallback the loader parses like a stored value. The mailbox, email
    ''' and group keys have none, because the loader passes an empty string inline.
    ''' </summary>
    Public Const SYNC_PREF_CODE_USER As String = "SYNC_CONTACT_CODE_USER"
    Public Const SYNC_PREF_CODE_USER_DEFAULT As String = "-1"
    Public Const SYNC_PREF_SOURCE As String = "SYNC_CONTACT_SOURCE"
    Public Const SYNC_PREF_SOURCE_DEFAULT As String = "0"
    Public Const SYNC_PREF_MAILBOX As String = "SYNC_CONTACT_MAILBOX"
    Public Const SYNC_PREF_EMAIL As String = "SYNC_CONTACT_EMAIL"
    Public Const SYNC_PREF_ID_GROUPE As String = "SYNC_CONTACT_ID_GROUPE"
    Public Const SYNC_PREF_NOM_GROUPE As String = "SYNC_CONTACT_NOM_GROUPE"
    Public Const SYNC_PREF_ID_XMLDOC As String = "SYNC_CONTACT_ID_XMLDOC"
    Public Const SYNC_PREF_ID_XMLDOC_DEFAULT As String = "-1"
    Public Const SYNC_PREF_PREMIERE As String = "SYNC_CONTACT_PREMIERE"
    ''' <summary>
    ''' Must stay text that Boolean.TryParse accepts, since it goes through the same parse as a
    ''' stored value.
    ''' </summary>
    Public Const SYNC_PREF_PREMIERE_DEFAULT As String = "False"
End Class
