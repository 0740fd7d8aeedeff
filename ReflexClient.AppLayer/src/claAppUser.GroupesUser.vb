Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>Groupes d'utilisateurs, utilisateurs d'un environnement et commerciaux (écrans d'administration).</summary>
Partial Public Class claAppUser

    ''' <summary>
    ''' Each list method clears the dataset before the data layer fills it, so rows from an earlier
    ''' call never accumulate.
    ''' </summary>
    Public Sub Fill_Liste_User_ByIdEnv(ByVal ds As dsUser1, ByVal p_Id_Env As Integer, ByVal p_Avec_Annules As Boolean, ByVal p_Avec_Admin As Boolean)
        ds.Clear()
        _oData.Fill_Liste_User_ByIdEnv(ds, p_Id_Env, p_Avec_Annules, p_Avec_Admin)
    End Sub

    Public Sub Fill_Liste_Commercial(ByVal ds As dsCommercial0)
        ds.Clear()
        _oData.Fill_Liste_Commercial(ds)
    End Sub

    Public Sub Fill_Liste_Groupe_User(ByVal ds As dsGroupeUser1)
        ds.Clear()
        _oData.Fill_Liste_Groupe_User(ds)
    End Sub

    ''' <summary>
    ''' Groupes et utilisateurs d'un environnement (-1 : tous) pour les partages ; p_avec_NR garde le groupe
    ''' « non renseigné ». La liste porte toujours les groupes et leurs utilisateurs (p_avec_Users).
    ''' </summary>
    Public Sub Fill_Liste_Groupe_ET_User(ByVal ds As dsGroupeUser2, ByVal p_Id_Env As Integer, ByVal p_avec_NR As Boolean, ByVal p_avec_Users As Boolean)
        ds.Clear()
        _oData.Fill_Liste_Groupe_ET_User(ds, p_Id_Env, p_avec_NR)
    End Sub

    ''' <summary>Les utilisateurs du groupe deviennent ceux de la liste (lignes de détail ajoutées ou retirées).</summary>
    Public Sub Set_Users_Groupe(ByVal ds As dsGroupeUser0, ByVal p_Liste_Id_User As List(Of Integer))
        ' The group id comes from the first header row, so the dataset must hold one; an empty
        ' crmp_groupe_user table throws here.
        Dim l_Id_Groupe As Integer = ds.crmp_groupe_user(0).id_groupe_user

        ' Select() returns a snapshot array of non-deleted rows, so deleting rows inside the loop
        ' does not disturb the enumeration.
        For Each l_Det As dsGroupeUser0.crmp_groupe_user_detRow In ds.crmp_groupe_user_det.Select()
            If Not p_Liste_Id_User.Contains(l_Det.id_user) Then l_Det.Delete()
        Next

        For Each l_Id_User As Integer In p_Liste_Id_User
            ' Ids already present are skipped. A duplicate in the list is added only once, because
            ' its second occurrence finds the row just added; {4, 4} yields one detail row for
            ' user 4.
            If ds.crmp_groupe_user_det.Select("id_user = " & l_Id_User.ToString()).Length > 0 Then Continue For
            Dim l_Det As dsGroupeUser0.crmp_groupe_user_detRow = ds.crmp_groupe_user_det.Newcrmp_groupe_user_detRow()
            ' Placeholder id. f_Enregistrer_Groupe assigns the real one to each Added row when
            ' saving.
            l_Det.id_groupe_user_det = 0
            l_Det.id_groupe_user = l_Id_Groupe
            ' CShort throws OverflowException for ids above 32767.
            l_Det.id_user = CShort(l_Id_User)
            ds.crmp_groupe_user_det.Addcrmp_groupe_user_detRow(l_Det)
        Next
    End Sub

    ''' <summary>Le groupe et ses lignes de détail (ses utilisateurs).</summary>
    Public Function Fill_Detail_Groupe_User(ByVal ds As dsGroupeUser0, ByVal p_id_groupe_user As Integer) As Boolean
        ds.Clear()
        f_Raz_indicateurs()
        If _oData.Fill_Detail_Groupe_User(ds, p_id_groupe_user) Then Return True
        _ErrorMsg = _oData.ErrorMsg
        Return False
    End Function

    Public Function Add_Detail_Groupe_User(ByVal ds As dsGroupeUser0) As Boolean
        Dim dr As dsGroupeUser0.crmp_groupe_userRow = ds.crmp_groupe_user(0)

        f_Raz_indicateurs()
        ' The transaction opened here is ended by f_Enregistrer_Groupe with a commit or a
        ' rollback. Only a failed id allocation rolls back here.
        oDataBase.BeginTransaction()

        dr.id_groupe_user = CInt(oDataBase.GetNextId(eSchemaTable.crmp_groupe_user))
        ' GetNextId returning 0 is treated as failure.
        If dr.id_groupe_user = 0 Then
            _ErrorMsg = oDataBase.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        Return f_Enregistrer_Groupe(ds)
    End Function

    Public Function Update_Detail_Groupe_User(ByVal ds As dsGroupeUser0) As Boolean
        f_Raz_indicateurs()
        oDataBase.BeginTransaction()
        Return f_Enregistrer_Groupe(ds)
    End Function

    ''' <summary>Les lignes de détail nouvelles prennent le groupe et un identifiant, puis tout est enregistré.</summary>
    Private Function f_Enregistrer_Groupe(ByVal ds As dsGroupeUser0) As Boolean
        ' Header id: freshly allocated for a new group, or the existing one for an update.
        Dim l_Id_Groupe As Integer = ds.crmp_groupe_user(0).id_groupe_user
        Dim l_Id_Det As Long = 0

        ' Only rows in the Added state get an id. Existing detail rows keep theirs, and deleted
        ' rows are left to the data layer's update.
        For Each l_Det As dsGroupeUser0.crmp_groupe_user_detRow In ds.crmp_groupe_user_det.Select("", "", DataViewRowState.Added)
            l_Det.id_groupe_user = l_Id_Groupe
            ' The first new row takes GetNextId and each later one takes GetNextIdFollowing from
            ' the previous id. Three new rows therefore make one GetNextId call and two
            ' GetNextIdFollowing calls.
            l_Id_Det = If(l_Id_Det = 0, oDataBase.GetNextId(eSchemaTable.crmp_groupe_user_det), oDataBase.GetNextIdFollowing(eSchemaTable.crmp_groupe_user_det, l_Id_Det))
            l_Det.id_groupe_user_det = CInt(l_Id_Det)
        Next

        If Not _oData.Update_Detail_Groupe_User(ds) Then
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

    ''' <summary>Le groupe « non renseigné » (0), où vont les utilisateurs des groupes supprimés, reste.</summary>
    Public Function Validate_Remove_Groupe_User(ByVal p_id_groupe_user As Integer) As Boolean
        f_Raz_indicateurs()
        ' Rejects 0 and any negative id, so only positive group ids reach the deletion.
        If p_id_groupe_user <= 0 Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgGroupeNonRenseigne", "Le groupe « non renseigné » ne peut pas être supprimé.")
            Return False
        End If
        Return True
    End Function

    Public Function Remove_Groupe_User(ByVal p_id_groupe_user As Integer) As Boolean
        f_Raz_indicateurs()
        If Not Validate_Remove_Groupe_User(p_id_groupe_user) Then Return False

        ' The deletion runs in its own transaction, which is rolled back if the data layer reports
        ' failure.
        oDataBase.BeginTransaction()
        If Not _oData.Remove_Groupe_User(p_id_groupe_user) Then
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

End Class
