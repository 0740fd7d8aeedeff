Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Restrictions d'accès (filtres enregistrés qui limitent les sociétés ou les établissements qu'un utilisateur
''' voit) : détail, listes (toutes, ou celles d'un sous-domaine), désactivation.
''' </summary>
Partial Public Class claAppRestriction
    Inherits claAppRoot

    ''' <summary>
    ''' The data object is built by the constructor that was used, so its sub-domain is fixed for
    ''' the instance; Fill_Liste_Restriction reads through it.
    ''' </summary>
    Private _oData As claDataRestriction

    Public Sub New(ByVal p_oBag As claBag)
        MyBase.New(p_oBag)
        _oData = New claDataRestriction(oDataBase)
    End Sub

    ''' <summary>Restrictions d'un sous-domaine (1 : établissements, 3 : sociétés...).</summary>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_Sous_Domaine As Byte)
        MyBase.New(p_oBag)
        ' The sub-domain goes to the data layer, which uses it for Fill_Liste_Restriction.
        _oData = New claDataRestriction(oDataBase, p_Id_Sous_Domaine)
    End Sub

    Public Sub New_Detail_Restriction(ByVal ds As dsRestriction0, ByVal p_Id_Env As Integer)
        Dim dr As dsRestriction0.crmp_restrictionRow

        ' Leaves exactly one row with id 0, active by default; Add_Detail_Restriction later
        ' replaces the 0 with a new id.
        ds.Clear()
        dr = ds.crmp_restriction.Newcrmp_restrictionRow()
        dr.id_restriction = 0
        ' id_env is set through the untyped indexer, by column name.
        dr("id_env") = p_Id_Env
        dr.lib_restriction = ""
        dr.requete_sql = ""
        dr.serial = ""
        dr.actif = True
        ds.crmp_restriction.Addcrmp_restrictionRow(dr)
    End Sub

    Public Function Fill_Detail_Restriction(ByVal ds As dsRestriction0, ByVal p_id_restriction As Integer) As Boolean
        f_Raz_indicateurs()
        ds.Clear()
        If Not _oData.Fill_Detail_Restriction(ds, p_id_restriction) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        ' Accepting changes makes the loaded row unchanged, so only later edits are pending when
        ' Update_Detail_Restriction saves.
        ds.AcceptChanges()
        Return True
    End Function

    Public Function Update_Detail_Restriction(ByVal ds As dsRestriction0) As Boolean
        f_Raz_indicateurs()
        ' The row's own id is passed along, so keeping an unchanged label isn't reported as a
        ' duplicate.
        If Not f_Controler_Libelle(ds.crmp_restriction(0)) Then Return False
        Return f_Enregistrer(ds)
    End Function

    ''' <summary>
    ''' The data layer's message is copied into _ErrorMsg on failure, so callers read errors from
    ''' this object only.
    ''' </summary>
    Private Function f_Enregistrer(ByVal ds As dsRestriction0) As Boolean
        If Not _oData.Update_Detail_Restriction(ds) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

    ''' <summary>Le libellé est renseigné et aucune autre restriction ne le porte.</summary>
    Private Function f_Controler_Libelle(ByVal dr As dsRestriction0.crmp_restrictionRow) As Boolean
        If String.IsNullOrWhiteSpace(dr.lib_restriction) Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgRestrictionLibelle", "Le libellé de la restriction doit être renseigné.")
            Return False
        End If
        ' The lookup leaves the id that carries this label in Result_Id, or 0 or less when none
        ' does.
        If Not _oData.GetId_ByLibRestriction(dr.lib_restriction) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        ' Example: while editing restriction 7 with label X, a lookup returning 7 passes and a
        ' lookup returning 9 fails.
        If _oData.Result_Id > 0 AndAlso _oData.Result_Id <> dr.id_restriction Then
            _ErrorMsg = Loc.GetText(Asy.IdRes, "msgRestrictionDoublon", "Une restriction porte déjà le libellé %1.", dr.lib_restriction)
            Return False
        End If
        Return True
    End Function

    ''' <summary>Restrictions du sous-domaine donné à la construction.</summary>
    Public Sub Fill_Liste_Restriction(ByVal ds As dsRestriction0)
        ds.Clear()
        _oData.Fill_Liste_Restriction(ds)
    End Sub

    ''' <summary>Toutes les restrictions, pour leur administration (sous-domaine 0).</summary>
    Public Sub Fill_Liste_Restriction_Admin(ByVal ds As dsRestriction0)
        ds.Clear()
        ' A separate data object with sub-domain 0 is used, so the sub-domain given at
        ' construction doesn't apply here.
        Call New claDataRestriction(oDataBase, 0).Fill_Liste_Restriction(ds)
    End Sub

    Public Function Desactiver_Restriction(ByVal p_id_restriction As Integer) As Boolean
        f_Raz_indicateurs()
        ' The restriction is only made inactive through the data layer; no label check is made.
        If Not _oData.Desactiver_Restriction(p_id_restriction) Then
            _ErrorMsg = _oData.ErrorMsg
            Return False
        End If
        Return True
    End Function

End Class
