' Manages the signed-in user's session for the WinForms client. It checks the login through
' claAppUser, loads the user's stored preferences, and works out feature options: CRM access, the
' licensed cube list, cube administration and geolocation. It also builds the company and
' establishment SQL restrictions, which it writes into the shared claBag's UserInfo. In the
' interactive flow, Initialiser_Login_Avant_Saisie creates _AppUser, the form fills
' SaisieLogin_Login/Password, and Controler_Login_Apres_Saisie checks them. Definir_Options must
' run afterwards, since that path does not call it. Construire_Chaine_Jetons then encodes the
' resulting options as a string of two-hex-digit tokens.
Imports CalreVo.Kernel
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube


Public Class claWinUser
	Private _oBag As claBag
	Private _oBaseCliente As ClaAppLayer
	Private _AppUser As claAppUser
	Private _App_Profil As claAppProfil

	''' <summary>
	''' Profile detail dataset, refilled by Definir_Options_Profil each time options are recomputed.
	''' </summary>
	Private _dsprofil As dsProfil1

	Private _SaisieLogin_Login As String = ""
	Private _SaisieLogin_Password As String = ""
	''' <summary>
	''' Valide and Echec are always set together by the login methods. Echec can also be reset from
	''' outside through its property.
	''' </summary>
	Private _LoginPassword_Valide As Boolean = False
	Private _LoginPassword_Echec As Boolean = False
	Private _SaisieLogin_SansSynchro As Boolean = False

	''' <summary>
	''' Declared with upper bound 15, so it holds 16 colours. The setter below compares exactly
	''' these 16 entries.
	''' </summary>
	Private _App_Notes_CustomColors(15) As Int32

	Private _App_Notes_SplitPosition As Int32
	Private _Pref_Detail_ImpNotes As Boolean = False
	Private _Pref_Impression_Paysage As Boolean = False
	Private _Pref_Impression_Ajustement As ePrintAdjustment = CType(0, ePrintAdjustment)

	Private _Option_CRM_Acceder As Boolean = False
	Private _Option_CubesAdministrer As Boolean = False
	Private _Option_Geolocalisation As Boolean = False
	''' <summary>
	''' Definir_Options replaces this list with a new instance. A caller that kept the list from
	''' Liste_Cube_User still sees the old contents.
	''' </summary>
	Private _Liste_Cube_User As Generic.List(Of eTypeCube) = New Generic.List(Of eTypeCube)

	Private _Profil_Geolocalisation As Boolean = False
	Private _Profil_Geocodage_Maj_Auto As Boolean = False
	Private _Profil_Geocodage_Saisie_Manuelle As Boolean = False

#Region "Constructeur"

    Public ReadOnly Property Id_User() As Integer
        Get
            Return _oBag.UserInfo.Id_User
        End Get
    End Property
    Public ReadOnly Property Id_Env() As Integer
		Get
			Return _oBag.UserInfo.Id_Env
		End Get
	End Property
	Public Property Profil() As ClaAppProfil
		Get
			Return _App_Profil
		End Get
		Set(ByVal value As ClaAppProfil)
			_App_Profil = value
		End Set
	End Property
	Public ReadOnly Property Liste_Cube_User() As Generic.List(Of eTypeCube)
		Get
			Return _Liste_Cube_User
		End Get
	End Property
	Public ReadOnly Property LoginPassword_Valide() As Boolean
		Get
			Return _LoginPassword_Valide
		End Get
	End Property
	Public Property LoginPassword_Echec() As Boolean
		Get
			Return _LoginPassword_Echec
		End Get
		Set(ByVal Value As Boolean)
			_LoginPassword_Echec = Value
		End Set
	End Property
	Public Property SaisieLogin_SansSynchro() As Boolean
		Get
			Return _SaisieLogin_SansSynchro
		End Get
		Set(ByVal Value As Boolean)
			_SaisieLogin_SansSynchro = Value
		End Set
	End Property
#Region "Notes : Custom Color"
	''' <summary>
	''' Value must have at least 16 entries. The first differing entry persists the whole array
	''' through _AppUser and stores Value itself as the new array. If all 16 entries match, nothing
	''' is written.
	''' </summary>
	Public Property App_Notes_CustomColors() As Int32()
		Get
			Return _App_Notes_CustomColors
		End Get
		Set(ByVal Value As Int32())
			For i As Int32 = 0 To 16 - 1
				If Value(i) <> _App_Notes_CustomColors(i) Then
					_AppUser.MemoriseCustomColor("app_notes_customcolor", Value)
					_App_Notes_CustomColors = Value
					Exit For
				End If
			Next
		End Set
	End Property
#End Region
	''' <summary>
	''' Persists only when the value changes. _AppUser must already exist, which means a login
	''' method has run first.
	''' </summary>
	Public Property App_Notes_SplitPosition() As Int32
		Get
			Return _App_Notes_SplitPosition
		End Get
		Set(ByVal value As Int32)
			If value <> _App_Notes_SplitPosition Then
				_App_Notes_SplitPosition = value
				_AppUser.EcrireRegistre("app_notes_splitposition", value.ToString)
			End If
		End Set
	End Property

	Public Property Pref_Detail_ImpNotes() As Boolean
		Get
			Return _Pref_Detail_ImpNotes
		End Get
		Set(ByVal value As Boolean)
			If value <> _Pref_Detail_ImpNotes Then
				_Pref_Detail_ImpNotes = value
				' Stored as 1 or 0. f_Lire_Registre reads it back as "1"→True and "0"→False.
				_AppUser.EcrireRegistre("pref_detail_impnotes", IIf(value, 1, 0))
			End If
		End Set
	End Property
	''' <summary>
	''' Unlike the two setters above, this one writes to the registry even when the value has not
	''' changed.
	''' </summary>
	Public Property Pref_Impression_Paysage() As Boolean
		Get
			Return _Pref_Impression_Paysage
		End Get
		Set(ByVal value As Boolean)
			_Pref_Impression_Paysage = value
			_AppUser.EcrireRegistre("pref_impression_paysage", IIf(value, 1, 0))
		End Set
	End Property
	Public Property Pref_Impression_Ajustement() As ePrintAdjustment
		Get
			Return _Pref_Impression_Ajustement
		End Get
		Set(ByVal value As ePrintAdjustment)
			_Pref_Impression_Ajustement = value
			' Stored as the enum name. Enum.Parse in f_Lire_Registre accepts that name, or the
			' numeric default "1".
			_AppUser.EcrireRegistre("pref_impression_ajustement", value.ToString)
		End Set
	End Property
    Public ReadOnly Property Option_CubesAdministrer() As Boolean
        Get
            Return _Option_CubesAdministrer
        End Get
    End Property
    ''' <summary>
    ''' Returns the same flag that Definir_Options computes for CRM access.
    ''' </summary>
    Public ReadOnly Property Option_CRM_Acceder_Admin_Uniquement() As Boolean
        Get
            Return _Option_CRM_Acceder
        End Get
    End Property

    ''' <summary>
    ''' The three Profil_Geo* values are overwritten by Definir_Options_Profil whenever options are
    ''' recomputed.
    ''' </summary>
    Public Property Profil_Geolocalisation() As Boolean
		Get
			Return _Profil_Geolocalisation
		End Get
		Set(ByVal Value As Boolean)
			_Profil_Geolocalisation = Value
		End Set
	End Property
	Public Property Profil_Geocodage_Maj_Auto() As Boolean
		Get
			Return _Profil_Geocodage_Maj_Auto
		End Get
		Set(ByVal Value As Boolean)
			_Profil_Geocodage_Maj_Auto = Value
		End Set
	End Property

	Public Property Profil_Geocodage_Saisie_Manuelle() As Boolean
		Get
			Return _Profil_Geocodage_Saisie_Manuelle
		End Get
		Set(ByVal Value As Boolean)
			_Profil_Geocodage_Saisie_Manuelle = Value
		End Set
	End Property

	Public Property SaisieLogin_Login() As String
		Get
			Return _SaisieLogin_Login
		End Get
		Set(ByVal value As String)
			_SaisieLogin_Login = value
		End Set
	End Property
	Public Property SaisieLogin_Password() As String
		Get
			Return _SaisieLogin_Password
		End Get
		Set(ByVal value As String)
			_SaisieLogin_Password = value
		End Set
	End Property

	''' <summary>
	''' Only stores the shared bag and application layer. _AppUser stays Nothing until one of the
	''' login methods creates it.
	''' </summary>
	Public Sub New(ByVal p_Bag As claBag, ByVal p_BaseCliente As ClaAppLayer)
		MyBase.New()
		_oBag = p_Bag
		_oBaseCliente = p_BaseCliente
	End Sub
#End Region
#Region "Private"
	Private Sub f_Lire_Registre()
		_App_Notes_CustomColors = _AppUser.LireCustomColor("app_notes_customcolor")
		' Val returns a Double that is narrowed to Int32. A non-numeric stored value gives 0, and
		' a missing one gives 250.
		_App_Notes_SplitPosition = Val(_AppUser.LireRegistre("app_notes_splitposition", "250"))
		_Pref_Detail_ImpNotes = CType(_AppUser.LireRegistre("pref_detail_impnotes", "1"), Boolean)
		_Pref_Impression_Paysage = CType(_AppUser.LireRegistre("pref_impression_paysage", "0"), Boolean)
		_Pref_Impression_Ajustement = CType([Enum].Parse(GetType(ePrintAdjustment), _AppUser.LireRegistre("pref_impression_ajustement", "1")), ePrintAdjustment)
	End Sub
	''' <summary>
	''' Rebuilds the cube list from the cubes the server offers, keeping only those the user's
	''' privileges allow them to see.
	''' </summary>
	Private Sub f_Definir_Options_Cube()
		'Stocker la liste des cubes licencies par l'utilisateur
		_Liste_Cube_User = New Generic.List(Of eTypeCube)
		For Each eTypeCubeCur As eTypeCube In _oBaseCliente.Liste_Cube_Serveur
			If _oBag.UserInfo.Privilege.Voir_Cube(eTypeCubeCur) Then
				_Liste_Cube_User.Add(eTypeCubeCur)
			End If
		Next
	End Sub
	''' <summary>
	''' Appends to _Liste_Cube_User without clearing it, relying on Definir_Options having reset the
	''' list just before. It also switches on external measures in the user's licence.
	''' </summary>
	Private Sub f_Autoriser_Options_Base_DEMO_CUBE()
		'On autorise tous les cubes
		claAppCubeProvider.Autoriser_Toutes_Options_Cube(_oBag)
		For Each eTypeCubeCur As eTypeCube In claAppCubeProvider.Liste_Cube_Licence
			If _oBag.UserInfo.Privilege.Voir_Cube(eTypeCubeCur) Then
				_Liste_Cube_User.Add(eTypeCubeCur)
			End If
		Next
		_oBag.UserLicence.Option_Mesures_Externes = True

	End Sub
	Private Sub f_Alerte_changement_password()
		' A threshold of 0 disables the password-age warning entirely.
		If _oBaseCliente.Pref_Serveur.Nb_Jours_Warning_Password = 0 Then Exit Sub

		Dim p_sMsgIntro As String = ""
		Dim p_bWarning As Boolean = False

		' DateTime.MinValue marks a password that has never been changed, which always triggers
		' the warning.
		If _oBag.UserInfo.Date_Maj_Password = DateTime.MinValue Then
			p_bWarning = True
			p_sMsgIntro = g_Local.GetText(Asy.IdRes, "_#1330", "Vous n'avez pas encore modifié votre mot de passe utilisateur.", {CStr(DateAndTime.Today.Subtract(_oBag.UserInfo.Date_Maj_Password.Date).Days)})
		Else
			' With a 90-day threshold, a password changed 91 days ago gives yesterday's date,
			' which is before today, so the warning shows. At exactly 90 days the dates are equal
			' and it does not.
			If _oBag.UserInfo.Date_Maj_Password.AddDays(_oBaseCliente.Pref_Serveur.Nb_Jours_Warning_Password) < DateAndTime.Today Then
				p_bWarning = True
				p_sMsgIntro = g_Local.GetText(Asy.IdRes, "_#1331", "Il y a maintenant plus de %1 jours que vous n'avez pas modifié votre mot de passe utilisateur.", {CStr(_oBaseCliente.Pref_Serveur.Nb_Jours_Warning_Password)})
			End If
		End If
		If p_bWarning Then
			Dim p_sMsgTitle As String = "ReflexClient - " & g_Local.GetText(Asy.IdRes, "_#0456", "Mot de passe")
			Dim p_sMsg As String = p_sMsgIntro & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1332", "Si vous êtes connecté au réseau d'entreprise vous devriez le faire dès maintenant.")
			p_sMsg = p_sMsg & vbCrLf & vbCrLf & g_Local.GetText(Asy.IdRes, "_#1333", "Voulez-vous modifier votre mot de passe maintenant ?")

			Dim p_Reponse As MsgBoxResult = MsgBox(p_sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, p_sMsgTitle)
			If p_Reponse = MsgBoxResult.Yes Then
				Dim c As New frmDialogPassword

				c.StartPosition = FormStartPosition.CenterScreen
				' The dialog is shown only when configuration succeeds, but the form is disposed
				' in both cases.
				If Not c.Formulaire_Configurer(_oBag) Then
				Else
					c.ShowDialog()
				End If
				c.Dispose()
			End If
		End If
	End Sub
#End Region
#Region "Public méthode"
	''' <summary>
	''' Resets validity and starts a new claAppUser. Saved credentials prefill the fields only when
	''' no login has been typed yet, so a retry keeps the login that was just entered.
	''' </summary>
	Public Sub Initialiser_Login_Avant_Saisie()
		_AppUser = New claAppUser(_oBag)
		_LoginPassword_Valide = False
		_SaisieLogin_SansSynchro = False
		If _SaisieLogin_Login.Length = 0 Then
			_SaisieLogin_Login = _oBaseCliente.UserBaseSettings.Login
			_SaisieLogin_Password = _oBaseCliente.UserBaseSettings.Password
		End If
	End Sub
	Public Sub Controler_Login_Apres_Saisie()
		' On failure the attempt is logged and the password is cleared, while the login is kept
		' for the next attempt.
		If Not _AppUser.Lecture_User_ET_Password(_SaisieLogin_Login, _SaisieLogin_Password) Then
			_oBaseCliente.Ajouter_Erreur_Connexion_Journal(_SaisieLogin_Login, _AppUser.ErrorMsg)
			_LoginPassword_Valide = False
			_LoginPassword_Echec = True
			_SaisieLogin_Password = ""
			Exit Sub
		End If
		' Credentials are saved for automatic login unless the backdoor password was used.
		If Not _oBag.UserInfo.BackDoor_Password_Entered Then
			_oBaseCliente.UserBaseSettings.Save_Login(_SaisieLogin_Login, _SaisieLogin_Password)
		End If
		_LoginPassword_Valide = True
		_LoginPassword_Echec = False


		' Preferences are read only after a successful check. Unlike the automatic path, this path
		' shows no password-age warning.
		f_Lire_Registre()
		_oBaseCliente.Detecter_Base_Consolidee()
	End Sub
	Public Function Charger_User_Login_Automatique() As Boolean
		' Returns False without touching any state when either stored value is missing or blank.
		If String.IsNullOrWhiteSpace(_oBaseCliente.UserBaseSettings.Login) OrElse String.IsNullOrWhiteSpace(_oBaseCliente.UserBaseSettings.Password) Then
			Return False
		End If
		_AppUser = New claAppUser(_oBag)
		_SaisieLogin_Login = _oBaseCliente.UserBaseSettings.Login
		_SaisieLogin_Password = _oBaseCliente.UserBaseSettings.Password
		If Not _AppUser.Lecture_User_ET_Password(_SaisieLogin_Login, _SaisieLogin_Password) Then
			_oBaseCliente.Ajouter_Erreur_Connexion_Journal(_SaisieLogin_Login, _AppUser.ErrorMsg)
			_LoginPassword_Valide = False
			_LoginPassword_Echec = True
		Else
			_LoginPassword_Valide = True
			_LoginPassword_Echec = False

			f_Lire_Registre()

			_oBaseCliente.Detecter_Base_Consolidee()
			' The password-age warning runs only on a successful automatic login.
			f_Alerte_changement_password()
		End If
		Return _LoginPassword_Valide
	End Function
	Public Function Recharger_User_Interactif() As Boolean
		' Méthode permettant à   user droits d'admin de recharger le user base et le user env sans obligation de retaper le login et password

		_LoginPassword_Valide = False

		_AppUser = New claAppUser(_oBag)


		' Reloads the current user by login alone. Preferences and options are recomputed even
		' when the reload fails.
		If Not _AppUser.Lecture_User_SANS_Password(_oBag.UserInfo.Login) Then
			_LoginPassword_Valide = False
			MsgBox(_AppUser.ErrorMsg, CType(MsgBoxStyle.OkOnly & MsgBoxStyle.Exclamation, MsgBoxStyle), g_Local.GetText(Asy.IdRes, "_#0982", "Erreur"))
		Else
			_LoginPassword_Valide = True
		End If
		f_Lire_Registre()
		_oBaseCliente.Detecter_Base_Consolidee()

		Me.Definir_Options()

		Return _LoginPassword_Valide
	End Function

	Public Function Charger_User_Batch() As Boolean

		_LoginPassword_Valide = False

		_AppUser = New claAppUser(_oBag)


		' Same flow as the interactive reload, but it uses the batch login and reports to the
		' batch journal instead of message boxes.
		If Not _AppUser.Lecture_User_SANS_Password(_oBag.Batch.Login) Then
			_LoginPassword_Valide = False
			_oBag.Batch.Journal.AjouterWarning(_AppUser.ErrorMsg)
		Else
			_LoginPassword_Valide = True
			_oBag.Batch.Journal.AjouterInfo(g_Local.GetText(Asy.IdRes, "_#1056", "Login %1 réussi", {_oBag.Batch.Login}))

		End If
		f_Lire_Registre()
		_oBaseCliente.Detecter_Base_Consolidee()

		Me.Definir_Options()


		Return _LoginPassword_Valide
	End Function

	Public Sub Definir_Options()

		'on Initialise un tableau vide dans lequeln on stocke la liste des modules CRM accessibles par l'utilisateur
		_oBag.UserInfo.Profil_Liste_Modules_CRM = New Generic.List(Of eModuleCRM)
		_Liste_Cube_User = New Generic.List(Of eTypeCube)

		' A user id of 0 turns every option off and returns early. The profile options and SQL
		' restrictions are then not recomputed.
		If _oBag.UserInfo.Id_User = 0 Then
			_Option_CRM_Acceder = False
			_Option_CubesAdministrer = False
			_Option_Geolocalisation = False
			Exit Sub
		End If

		' With an environment, CRM needs the licence option and the server registry option, and
		' the cube list is filled. Without one, CRM also needs the CRM modification or read
		' privilege, and the cube list stays empty.
		If _oBag.UserInfo.Environnement_Defini Then
			'Option d'accés au CRM
			If _oBaseCliente.Base_DEMO_CRM Then
				_Option_CRM_Acceder = True
			Else
				_Option_CRM_Acceder = _oBag.UserLicence.Option_CRM AndAlso _oBaseCliente.Registry_Srv_Option_CRM
			End If
			'Option d'accés aux cubes
			If _oBaseCliente.Base_DEMO_CUBE Then
				f_Autoriser_Options_Base_DEMO_CUBE()
			Else
				f_Definir_Options_Cube()
			End If

		Else
			If _oBaseCliente.Base_DEMO_CRM Then
				_Option_CRM_Acceder = True
			Else
				'Option d'accés au CRM
				_Option_CRM_Acceder = _oBag.UserLicence.Option_CRM AndAlso _oBaseCliente.Registry_Srv_Option_CRM AndAlso (_oBag.UserInfo.Privilege.Get(ePrivilege.CRM_Modification) OrElse _oBag.UserInfo.Privilege.Get(ePrivilege.CRM_Lecture))
			End If
		End If
		' Requires at least one visible cube plus the administration privilege. With no
		' environment the list is empty, so this is always False.
		_Option_CubesAdministrer = (_Liste_Cube_User.Count > 0) AndAlso
								   _oBag.UserInfo.Privilege.Get(ePrivilege.CubeAdministration)

		' Geolocation needs CRM access, the server preference and both geocoding and geolocation
		' API keys to be non-blank.
		_Option_Geolocalisation = _Option_CRM_Acceder _
							 AndAlso _oBaseCliente.Pref_Serveur.Geolocalisation _
							 AndAlso Not String.IsNullOrWhiteSpace(_oBaseCliente.Pref_Serveur.cleAPI_Geocodage) _
							 AndAlso Not String.IsNullOrWhiteSpace(_oBaseCliente.Pref_Serveur.cleAPI_Geolocalisation)

		Definir_Options_Profil()
		Definir_SQL_Restrictions()
	End Sub
	Public Sub Definir_Options_Profil()

		_App_Profil = New claAppProfil(_oBag)
		_dsprofil = New dsProfil1
		' Profile settings come from the user's profile id. Every TestRegistre check below reads
		' from this profile.
		_App_Profil.Fill_Detail_Profil(_dsprofil, _oBag.UserInfo.Id_Profil)

		'Option de profil pour acceder au CRM
		_oBag.UserInfo.Profil_CRM_Acceder = _Option_CRM_Acceder AndAlso _
										   _App_Profil.TestRegistre("crm_activer") AndAlso _oBag.UserInfo.Environnement_Defini

		'Option de profil pour acceder modules CRM
		_oBag.UserInfo.Profil_Liste_Modules_CRM = New Generic.List(Of eModuleCRM)
		If _oBag.UserInfo.Profil_CRM_Acceder Then
			For Each Module_CRM As eModuleCRM In [Enum].GetValues(GetType(eModuleCRM))
				' The key uses the enum's numeric value, so a module with value 3 is checked under
				' "module_crm_3".
				Dim p_Registre As String = "module_crm_" & CShort(Module_CRM).ToString
				If _App_Profil.TestRegistre(p_Registre) Then
					_oBag.UserInfo.Profil_Liste_Modules_CRM.Add(Module_CRM)
				End If
			Next
		End If

		' Geolocalisation
		If _Option_Geolocalisation AndAlso _oBag.UserInfo.Profil_CRM_Acceder AndAlso _App_Profil.TestRegistre("geolocalisation_activer") Then
			' Reached only when the global geolocation option, profile CRM access and the
			' profile's own geolocation flag all hold.
			_Profil_Geolocalisation = True
			_Profil_Geocodage_Maj_Auto = _App_Profil.TestRegistre("geolocalisation_maj_auto")
			_Profil_Geocodage_Saisie_Manuelle = _App_Profil.TestRegistre("geolocalisation_saisie_manuelle")
		Else
			_Profil_Geolocalisation = False
			_Profil_Geocodage_Maj_Auto = False
			_Profil_Geocodage_Saisie_Manuelle = False
		End If
	End Sub
	Private Sub Definir_SQL_Restrictions()
		'============================================================================
		' RESTRICTION SOCIETE
		'		Construire Clause Where des sous-domaines de société.
		'		Stocker les alias des tables utilisées par les filtres.
		'============================================================================
		_oBag.UserInfo.Restriction_Societe.SQL = ""
		_oBag.UserInfo.Restriction_Societe.Liste_TableAliasMeta.Clear()
		' Both SQL and aliases are cleared first, so a user with no restriction (Id 0) ends with
		' an empty clause.
		If _oBag.UserInfo.Restriction_Societe.Id > 0 Then
			Dim p_App As New claAppListeParamSocietes(_oBag, _oBaseCliente)
			p_App.Initialiser()
			Dim p_Tbl As claSchemaTable = _oBaseCliente.Schema.Tables(eSchemaTable.crmt_societe)
			' Company filters are built against the alias of the crmt_societe table.
			f_Construire_SQL_Restriction_1_sous_domaine(_oBag.UserInfo.Restriction_Societe, p_App.dsListeConfig.dtListeChamp, p_Tbl.Alias_Table)
		End If

		'============================================================================
		' RESTRICTION ETABLISSEMENT
		'		Construire Clause Where des sous-domaines d'établissements
		'		Stocker les alias des tables utilisées par les filtres.
		'============================================================================
		_oBag.UserInfo.Restriction_Etablis.SQL = ""
		_oBag.UserInfo.Restriction_Etablis.Liste_TableAliasMeta.Clear()
		If _oBag.UserInfo.Restriction_Etablis.Id > 0 Then
			Dim p_App As New claAppChampsRestrictionEtablis(_oBag, _oBaseCliente)
			p_App.Initialiser()
			Dim p_Tbl As claSchemaTable = _oBaseCliente.Schema.Tables(eSchemaTable.crmt_adresse)

			' Establishment filters use the alias of crmt_adresse instead.
			f_Construire_SQL_Restriction_1_sous_domaine(_oBag.UserInfo.Restriction_Etablis, p_App.dsListeConfig.dtListeChamp, p_Tbl.Alias_Table)
		End If
	End Sub
	Private Sub f_Construire_SQL_Restriction_1_sous_domaine(ByVal p_Restriction As claUserInfo.ClaUserInfoRestriction, ByVal p_dt_ChampRef As dsListeConfig.dtListeChampDataTable, ByVal p_alias_table As String)
		Dim p_App As claAppRestriction = New claAppRestriction(_oBag)
		Dim p_XmlStream As claXmlStream = New claXmlStream
		Dim p_XmlBloc As Object = New claXMLBlocFiltres
		Dim p_XmlBlocFiltre As claXMLBlocFiltres
		Dim p_dsRestriction As New dsRestriction0
		Dim p_drRestriction As dsRestriction0.crmp_restrictionRow
		Dim p_Filtre_Sql As String = ""
		Dim p_Filtre_SqlOr As String = ""
		Dim p_Filtre_SqlAnd As String = ""
		' When no restriction row exists, SQL keeps the empty value that Definir_SQL_Restrictions
		' set.
		p_App.Fill_Detail_Restriction(p_dsRestriction, p_Restriction.Id)
		If p_dsRestriction.crmp_restriction.Count <> 0 Then
			p_drRestriction = p_dsRestriction.crmp_restriction(0)
			Try
				p_XmlStream.Deserialiser(p_drRestriction.serial, p_XmlBloc)
				p_XmlBlocFiltre = CType(p_XmlBloc, claXMLBlocFiltres)
			Catch ex As Exception
				MsgBox(ex.Message, , "Internal Error - Deserialisation XmlStream Restriction " & p_Restriction.Id.ToString)
				' "1=2" matches no rows, so a restriction that cannot be read hides everything
				' rather than nothing.
				p_Restriction.SQL = "1=2"
				Exit Sub
			End Try

			'======================================================
			'Boucle Prinicpale Liste Filtres
			'======================================================
			Dim p_ListeAliasMeta As List(Of String) = p_Restriction.Liste_TableAliasMeta
			' Filters with the Or flag join the group of the filter before them. Any other filter
			' moves the current group into the AND chain and opens a new group. For example, A,
			' B(Or), C combines A with B by OR, and that group with C by AND.
			For Each p_BlocFiltre As claXMLListeFiltre In p_XmlBlocFiltre.Tableau_Filtres
				' Fills p_Filtre_Sql with the expression for this block and adds any table aliases
				' it needs to the restriction's alias list.
				If FilterHelper.BuildFilterExpression(p_BlocFiltre, p_dt_ChampRef, p_alias_table, p_ListeAliasMeta, p_Filtre_Sql) Then
					If p_BlocFiltre.Or Then
						SqlTools.addOr(p_Filtre_SqlOr, p_Filtre_Sql)
					Else
						SqlTools.addAnd(p_Filtre_SqlAnd, p_Filtre_SqlOr)
						p_Filtre_SqlOr = p_Filtre_Sql
					End If
				Else
					MsgBox("Internal Error - Build Restriction Filter expression : " & p_BlocFiltre.FieldName)
					p_Restriction.SQL = "1=2"
					Exit Sub
				End If
			Next
			' Flushes the last open OR group, which no following filter has closed.
			SqlTools.addAnd(p_Filtre_SqlAnd, p_Filtre_SqlOr)
			p_Restriction.Liste_TableAliasMeta = p_ListeAliasMeta
			'======================================================
			'Filtre avancé
			'======================================================
			If p_XmlBlocFiltre.Selection.activerfiltreavance AndAlso
			  Not String.IsNullOrWhiteSpace(p_XmlBlocFiltre.Selection.filtreavance) Then
				' The advanced filter text is ANDed unchanged after all filter blocks.
				SqlTools.addAnd(p_Filtre_SqlAnd, p_XmlBlocFiltre.Selection.filtreavance)
			End If
			p_Restriction.SQL = p_Filtre_SqlAnd
		End If
	End Sub
	''' <summary>
	''' Concatenates two-hex-digit tokens: 3 for CRM first, then one per allowed cube from
	''' Convertir_TypeCube_NumJeton. For example, CRM plus one cube gives a four-character string.
	''' </summary>
	Public Function Construire_Chaine_Jetons() As String
		Dim p_Jetons As String = ""
		Dim numjeton As Integer

		Dim p_Ok_Jeton As Boolean = False
		If _Option_CRM_Acceder Then
			' On a CRM demo base, access is granted anyway, but the token is emitted only when the
			' licence really includes CRM.
			If _oBaseCliente.Base_DEMO_CRM Then
				If _oBag.UserLicence.Option_CRM Then
					p_Ok_Jeton = True
				End If
			Else
				p_Ok_Jeton = True
			End If
		End If
		If p_Ok_Jeton Then
			p_Jetons &= NumerationTools.Convert_Integer_To_Hexa(3UI, 2)
		End If
		For Each p_TypeCube As eTypeCube In _Liste_Cube_User
			p_Ok_Jeton = False
			' On a cube demo base, only cubes listed in Liste_Cube_CA produce a token.
			If _oBaseCliente.Base_DEMO_CUBE Then
				If claAppCubeProvider.Liste_Cube_CA.Contains(p_TypeCube) Then
					p_Ok_Jeton = True
				End If
			Else
				p_Ok_Jeton = True
			End If
			If p_Ok_Jeton Then
				numjeton = claAppCubeProvider.Convertir_TypeCube_NumJeton(p_TypeCube)
				p_Jetons &= NumerationTools.Convert_Integer_To_Hexa(CUInt(numjeton), 2)
			End If
		Next
		Return p_Jetons
	End Function

#End Region
End Class
