Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Utilisateurs : détail, listes, connexion (login et mot de passe) qui charge l'utilisateur dans le bag,
''' préférences de l'utilisateur rangées dans le registre de la base.
''' </summary>
Partial Public Class claAppUser
    Inherits claAppRoot

    ''' <summary>
    ''' Data-layer access for users, bound to the database chosen by the constructor: the open
    ''' database, a server base, or the synchronisation's server database.
    ''' </summary>
    Private _oData As claDataUser

    ''' <summary>Racine des clés de registre des préférences d'un utilisateur.</summary>
    Private Const c_Racine_Registre_User As String = "\USER\"

    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)
        _oData = New claDataUser(oDataBase)
    End Sub

    ''' <summary>Les utilisateurs de la base serveur que p_oBaseServeur a ouverte.</summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oBaseServeur As claAppBaseServeur)
        MyBase.New(p_oBag)
        _oData = New claDataUser(p_oBaseServeur.DB)
    End Sub

    ''' <summary>Les utilisateurs de la base serveur de la synchronisation p_oSynchro ; sans synchronisation,
    ''' ceux de la base ouverte (comme New(p_oBag)).</summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oSynchro As claAppSynchroCRM)
        MyBase.New(p_oBag)
        _oData = New claDataUser(If(p_oSynchro Is Nothing, oDataBase, p_oSynchro.DatabaseServeur))
    End Sub

#Region "Connexion"

    ''' <summary>Charge l'utilisateur de ce login dans le bag si le mot de passe est le sien.</summary>
    Public Function Lecture_User_ET_Password(ByVal p_Login As String, ByVal p_Password As String) As Boolean
        Return f_Lecture_User(p_Login, True, p_Password)
    End Function

    ''' <summary>Recharge l'utilisateur de ce login dans le bag (déjà identifié, ou mode batch).</summary>
    Public Function Lecture_User_SANS_Password(ByVal p_Login As String) As Boolean
        Return f_Lecture_User(p_Login, False, "")
    End Function

    ''' <summary>
    ''' Shared by both login entry points. Each check returns False with _ErrorMsg set, and the
    ''' bag's UserInfo is touched only by the final f_Charger_UserInfo call, so a failed login
    ''' leaves the current user unchanged.
    ''' </summary>
    Private Function f_Lecture_User(ByVal p_Login As String, ByVal p_Controler_Password As Boolean, ByVal p_Password As String) As Boolean
        Dim ds As New dsUser0
        Dim dr As dsUser0.crmp_userRow

        f_Raz_indicateurs()

        If String.IsNullOrWhiteSpace(p_Login) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgLoginVide", "Le login doit être renseigné.")
            Return False
        End If

        ' GetId_ByLogin reports whether the query succeeded; a Result_Id of 0 or less means no
        ' user has this login.
        If Not _oData.GetId_ByLogin(p_Login) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        If _oData.Result_Id <= 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgLoginInconnu", "Utilisateur inconnu : %1", p_Login)
            Return False
        End If

        ' A successful fill that returns no row is also a failure, and it reports whatever error
        ' the data layer holds.
        If Not _oData.Fill_Detail_User(ds, _oData.Result_Id) OrElse ds.crmp_user.Count = 0 Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        dr = ds.crmp_user(0)

        ' A null stored password counts as empty, so it matches only an empty p_Password. Without
        ' password control this comparison is skipped entirely.
        If p_Controler_Password AndAlso If(dr.IsNull("password"), "", dr.password) <> p_Password Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgPasswordIncorrect", "Mot de passe incorrect.")
            Return False
        End If

        ' A null actif counts as active; only an explicit False blocks the login.
        If Not dr.IsNull("actif") AndAlso Not dr.actif Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgUserInactif", "L'utilisateur %1 est désactivé.", p_Login)
            Return False
        End If

        f_Charger_UserInfo(ds)
        Return True
    End Function

    ''' <summary>L'utilisateur lu, ses droits et ses partages deviennent l'utilisateur du bag.</summary>
    Private Sub f_Charger_UserInfo(ByVal ds As dsUser0)
        Dim dr As dsUser0.crmp_userRow = ds.crmp_user(0)

        With _oBag.UserInfo
            .Initialiser()
            .Id_User = dr.id_user
            .Login = dr.login
            ' Trim removes the space left when prenom or nom is empty, so an empty prenom gives
            ' just the nom.
            .Nom_Prenom = (dr.prenom & " " & dr.nom).Trim()
            .Email = If(dr.IsNull("email"), "", dr.email)
            .Telephone = If(dr.IsNull("telephone"), "", dr.telephone)
            .Id_Commercial = If(dr.IsNull("id_commercial"), 0, dr.id_commercial)
            .Id_Profil = If(dr.IsNull("id_profil"), 0, dr.id_profil)
            .Date_Maj_Password = If(dr.IsNull("date_maj_password"), DateTime.MinValue, dr.date_maj_password)
            .Id_Env = If(dr.IsNull("id_env"), CByte(0), dr.id_env)
            ' An environment counts as defined only when Id_Env is above 0. A null id_env becomes
            ' 0, which leaves Lib_Env empty and skips the environment rights below.
            .Environnement_Defini = .Id_Env > 0
            .Lib_Env = If(.Environnement_Defini, New claAppEnv(_oBag).Get_Lib_Env(.Id_Env), "")
            .Restriction_Societe.Id = If(dr.IsNull("id_rest_societe"), 0, dr.id_rest_societe)
            .Restriction_Etablis.Id = If(dr.IsNull("id_rest_etablis"), 0, dr.id_rest_etablis)

            ' f_Role turns each role column into a Long, giving 0 when the value is null or
            ' unreadable.
            .Privilege.Roles = f_Role(dr, "roles")
            .Privilege.Roles_Cube = f_Role(dr, "roles_cube")
            .Privilege.Roles_Confidentiel = f_Role(dr, "roles_confidentiel")
            .SuperUser = .Privilege.Get(ePrivilege.SuperUser)

            ' Droits de l'environnement (comme claUserPrivilege.Appliquer_Droits, interne à 006).
            If .Environnement_Defini Then
                ' When no environment is defined, these four rights are not assigned here and keep
                ' whatever Initialiser gave them.
                .Voir_Toutes_les_Societes = .Privilege.Get(ePrivilege.OptionVoirToutesLesSocietes)
                .Voir_Enregistrements_Annules = .Privilege.Get(ePrivilege.OptionVoirEnrAnnules)
                .Modification_CRM_Autorisee = .Privilege.Get(ePrivilege.OptionModifierCRM)
                .Modification_CUBE_Autorisee = Not .Privilege.Get(ePrivilege.OptionModifierCubes)
            End If
            ' Seeing all opportunities and all agendas depends on SuperUser alone, whatever the
            ' environment.
            .Voir_Toutes_les_Opportunites = .SuperUser
            .Voir_Tous_les_Agendas = .SuperUser

            ' Partages : utilisateurs dont on voit les opportunités (module 3) ou l'agenda (module 1).
            For Each l_Part As dsUser0.crmp_user_partRow In ds.crmp_user_part.Rows
                ' Partage rows that point to other tables are skipped, and modules other than
                ' opportunities and agenda fall through the Select Case without effect.
                If l_Part.id_table <> eSchemaTable.crmp_user Then Continue For
                Select Case CType(l_Part.id_module, eModuleCRM)
                    Case eModuleCRM.OPPORTUNITES
                        .Liste_Users_Partage_Opport.Add(CShort(l_Part.id_enreg))
                    Case eModuleCRM.AGENDA
                        .Liste_Users_Partage_Agenda.Add(CShort(l_Part.id_enreg))
                End Select
            Next
        End With
    End Sub

    ''' <summary>
    ''' Role columns hold text. A null value gives 0, and text that Long.TryParse rejects, such as
    ''' "12a", also leaves 0.
    ''' </summary>
    Private Shared Function f_Role(ByVal dr As dsUser0.crmp_userRow, ByVal p_Colonne As String) As Long
        If dr.IsNull(p_Colonne) Then Return 0
        Dim l_Role As Long
        Long.TryParse(CStr(dr(p_Colonne)), l_Role)
        Return l_Role
    End Function

    ''' <summary>Un utilisateur de l'environnement 1 (l'utilisateur principal) existe.</summary>
    Public Function User_Env_1_Existe() As Boolean
        Return New claAppEnv(_oBag).Exists_1_User(1)
    End Function

#End Region

#Region "Détail"

    ''' <summary>
    ''' Blank user for the creation screen. Id 0 marks it as new, the roles are the text "0" that
    ''' f_Role reads as 0, and the environment comes from _Id_env.
    ''' </summary>
    Public Sub New_Detail_User(ByVal ds As dsUser0)
        Dim dr As dsUser0.crmp_userRow

        ds.Clear()
        dr = ds.crmp_user.Newcrmp_userRow()
        dr.id_user = 0
        dr.id_env = CByte(_Id_env)
        dr.login = ""
        dr.nom = ""
        dr.prenom = ""
        dr.email = ""
        dr.telephone = ""
        dr.password = ""
        dr.roles = "0"
        dr.roles_cube = "0"
        dr.roles_confidentiel = "0"
        dr.id_commercial = 0
        dr.id_profil = 0
        dr.id_rest_etablis = 0
        dr.id_rest_societe = 0
        dr.actif = True
        ds.crmp_user.Addcrmp_userRow(dr)
    End Sub

    Public Function Fill_Detail_User(ByVal ds As dsUser0, ByVal p_id_user As Integer) As Boolean
        f_Raz_indicateurs()
        ds.Clear()
        If Not _oData.Fill_Detail_User(ds, p_id_user) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        ' AcceptChanges leaves the loaded rows Unchanged, so only later edits are pending when
        ' Update_Detail_User saves.
        ds.AcceptChanges()
        Return True
    End Function

    ''' <summary>Création : login obligatoire et libre, nouvel identifiant, enregistrement.</summary>
    Public Function Add_Detail_User(ByVal ds As dsUser0) As Boolean
        Dim dr As dsUser0.crmp_userRow = ds.crmp_user(0)

        f_Raz_indicateurs()
        ' The login check runs before the transaction opens, so a rejected login never begins one.
        If Not f_Controler_Login(dr) Then Return False

        oDataBase.BeginTransaction()

        ' GetNextId returning 0 is treated as failure; CShort throws OverflowException if the next
        ' id exceeds 32767.
        dr.id_user = CShort(oDataBase.GetNextId(eSchemaTable.crmp_user))
        If dr.id_user = 0 Then
            _ErrorMsg = oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        For Each l_Part As dsUser0.crmp_user_partRow In ds.crmp_user_part.Rows
            ' Partage rows take the new user id. Deleted rows are skipped because writing a field
            ' of a deleted DataRow throws DeletedRowInaccessibleException.
            If l_Part.RowState <> DataRowState.Deleted Then l_Part.id_user = dr.id_user
        Next

        Return f_Enregistrer(ds)
    End Function

    Public Function Update_Detail_User(ByVal ds As dsUser0) As Boolean
        f_Raz_indicateurs()
        If Not f_Controler_Login(ds.crmp_user(0)) Then Return False

        oDataBase.BeginTransaction()
        Return f_Enregistrer(ds)
    End Function

    ''' <summary>
    ''' Expects a transaction already begun by Add_Detail_User or Update_Detail_User, and ends it
    ''' with a rollback on save failure or with a commit.
    ''' </summary>
    Private Function f_Enregistrer(ByVal ds As dsUser0) As Boolean
        If Not _oData.Update_Detail_User(ds) Then
            _ErrorMsg = _oData.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If
        If Not oDataBase.Commit() Then
            _ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>Le login est renseigné et aucun autre utilisateur ne l'a.</summary>
    Private Function f_Controler_Login(ByVal dr As dsUser0.crmp_userRow) As Boolean
        If String.IsNullOrWhiteSpace(dr.login) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgLoginVide", "Le login doit être renseigné.")
            Return False
        End If
        If Not _oData.GetId_ByLogin(dr.login) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        ' The login may belong only to this row's own id, so an update that keeps its login
        ' passes. A new user still has id_user 0 during Add_Detail_User's check, so any existing
        ' match rejects it.
        If _oData.Result_Id > 0 AndAlso _oData.Result_Id <> dr.id_user Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgLoginUtilise", "Le login %1 est déjà utilisé.", dr.login)
            Return False
        End If
        Return True
    End Function

    Public Function Desactiver_User(ByVal p_id_user As Integer) As Boolean
        f_Raz_indicateurs()
        If Not _oData.Desactiver_User(p_id_user) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

    Public Function Get_Password_User(ByVal p_id_user As Integer) As String
        Return _oData.GetPassword_ById(p_id_user)
    End Function

    Public Function Update_Password(ByVal p_id_user As Integer, ByVal p_Password As String) As Boolean
        f_Raz_indicateurs()
        If Not _oData.Update_Password(p_id_user, p_Password) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        ' Only a change to the logged-in user's own password updates the bag's password date,
        ' setting it to today.
        If p_id_user = _oBag.UserInfo.Id_User Then _oBag.UserInfo.Date_Maj_Password = Today
        Return True
    End Function

#End Region

#Region "Listes"

    Public Sub Fill_Liste_User(ByVal ds As dsUser1)
        ds.Clear()
        _oData.Fill_Liste_User(ds)
    End Sub

    Public Sub Fill_Liste_User_Admin(ByVal ds As dsUser1)
        ds.Clear()
        _oData.Fill_Liste_User_Admin(ds)
    End Sub

    ''' <summary>Nom et prénom d'un utilisateur de la liste (vide s'il n'y est pas).</summary>
    Public Function Get_Nom_Prenom_User(ByVal ds As dsUser1, ByVal p_id_user As Integer) As String
        Return f_Valeur_User(ds, p_id_user, "nom_prenom_user")
    End Function

    ''' <summary>Adresse électronique d'un utilisateur de la liste (vide s'il n'y est pas ou n'en a pas).</summary>
    Public Function Get_Email_User(ByVal ds As dsUser1, ByVal p_id_user As Integer) As String
        Return f_Valeur_User(ds, p_id_user, "email")
    End Function

    Private Shared Function f_Valeur_User(ByVal ds As dsUser1, ByVal p_id_user As Integer, ByVal p_Colonne As String) As String
        ' A missing column or an absent user gives an empty string. Only the first row with a
        ' matching id is read, and DBNull also gives an empty string.
        If Not ds.crmp_user.Columns.Contains(p_Colonne) Then Return ""
        For Each dr As DataRow In ds.crmp_user.Rows
            If CInt(dr("id_user")) = p_id_user Then Return If(IsDBNull(dr(p_Colonne)), "", CStr(dr(p_Colonne)))
        Next
        Return ""
    End Function

#End Region

#Region "Préférences"

    Private Function f_Cle(ByVal p_Cle As String) As String
        ' Keys are scoped to the logged-in user: for Id_User 12 and key "Couleurs" the full key is
        ' \USER\12\Couleurs.
        Return c_Racine_Registre_User & _oBag.UserInfo.Id_User.ToString() & "\" & p_Cle
    End Function

    Public Function LireRegistre(ByVal p_Cle As String, ByVal p_Valeur_Defaut As String) As String
        Return oDataBase.Registre.ReadKey(f_Cle(p_Cle), p_Valeur_Defaut)
    End Function

    Public Sub EcrireRegistre(ByVal p_Cle As String, ByVal p_Valeur As String)
        oDataBase.Registre.WriteKey(f_Cle(p_Cle), p_Valeur)
    End Sub

    ''' <summary>Les 16 couleurs personnalisées, séparées par des points-virgules.</summary>
    Public Sub MemoriseCustomColor(ByVal p_Cle As String, ByVal p_Couleurs As Int32())
        ' String.Join writes the values as given, so {255, 0} becomes "255;0". The count is not
        ' checked here, while LireCustomColor reads back only the first 16.
        EcrireRegistre(p_Cle, String.Join(";", p_Couleurs))
    End Sub

    ''' <summary>Les 16 couleurs personnalisées (blanc pour celles qui manquent).</summary>
    Public Function LireCustomColor(ByVal p_Cle As String) As Int32()
        ' Bound 15 gives 16 slots, indices 0 to 15.
        Dim l_Couleurs(15) As Int32
        Dim l_Lues As String() = LireRegistre(p_Cle, "").Split(";"c)
        For i As Integer = 0 To 15
            ' Missing or non-numeric entries become &HFFFFFF. An absent key reads as "", which
            ' splits into one empty entry, so all 16 colours come back white; a stored "255;x"
            ' gives 255 followed by 15 whites.
            If i >= l_Lues.Length OrElse Not Int32.TryParse(l_Lues(i), l_Couleurs(i)) Then l_Couleurs(i) = &HFFFFFF
        Next
        Return l_Couleurs
    End Function

#End Region

End Class
