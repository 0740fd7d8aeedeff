Imports ReflexClient.Common
Imports ReflexClient.DataLayer

''' <summary>
''' Registre de la base maître (table sys_registre) : des valeurs rangées par chapitre, sous-chapitre
''' et clé. Le registre est chargé dans un dataset, lu et modifié en mémoire, puis enregistré.
''' </summary>
Public Class claAppRegistreMaster

    Private Const c_Col_Chapitre As String = "chapitre"
    Private Const c_Col_SousChapitre As String = "sous_chapitre"
    Private Const c_Col_Cle As String = "cle"
    Private Const c_Col_Valeur As String = "valeur"

    Private _oData As claDataRegistreMaster
    Private _ds As New dsSysRegistre0
    ''' <summary>Valeurs (par clé) du sous-chapitre chargé par Fill_Dico_SousChapitre.</summary>
    Private _Dico As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal p_Base As claDataBase)
        _oData = New claDataRegistreMaster(p_Base)
    End Sub

    ''' <summary>Charger le registre de la base.</summary>
    Public Sub Fill_SysRegistre()
        _ds.Clear()
        _oData.Fill_SysRegistre(_ds)
    End Sub

    ''' <summary>Enregistrer dans la base les valeurs modifiées.</summary>
    Public Sub Update_SysRegistre()
        _oData.Update_SysRegistre(_ds)
    End Sub

    ''' <summary>Supprimer un chapitre dans la base, puis recharger le registre.</summary>
    Public Sub Delete_Chapitre_Base(ByVal p_Chapitre As String)
        _oData.Delete_Chapitre(p_Chapitre)
        Fill_SysRegistre()
    End Sub

    ''' <summary>Sous-chapitres d'un chapitre, chacun une fois, dans l'ordre du registre.</summary>
    Public Function Get_Liste_SousChapitre_Dataset(ByVal p_Chapitre As String) As List(Of String)
        Dim l_Liste As New List(Of String)
        For Each l_Row As DataRow In f_Lignes(p_Chapitre)
            Dim l_SousChapitre As String = CStr(l_Row(c_Col_SousChapitre))
            If Not l_Liste.Contains(l_SousChapitre) Then l_Liste.Add(l_SousChapitre)
        Next
        Return l_Liste
    End Function

    ''' <summary>Écrire une valeur en mémoire (la ligne est créée si elle n'existe pas).</summary>
    Public Sub Set_Valeur_Dataset(ByVal p_Chapitre As String, ByVal p_SousChapitre As String, ByVal p_Cle As String, ByVal p_Valeur As String)
        For Each l_Row As DataRow In f_Lignes(p_Chapitre)
            If String.Equals(CStr(l_Row(c_Col_SousChapitre)), p_SousChapitre, StringComparison.OrdinalIgnoreCase) AndAlso
               String.Equals(CStr(l_Row(c_Col_Cle)), p_Cle, StringComparison.OrdinalIgnoreCase) Then
                l_Row(c_Col_Valeur) = p_Valeur
                Return
            End If
        Next
        Dim l_New As DataRow = _ds.sys_registre.NewRow()
        l_New(c_Col_Chapitre) = p_Chapitre
        l_New(c_Col_SousChapitre) = p_SousChapitre
        l_New(c_Col_Cle) = p_Cle
        l_New(c_Col_Valeur) = p_Valeur
        _ds.sys_registre.Rows.Add(l_New)
    End Sub

    ''' <summary>Charger les valeurs d'un sous-chapitre pour Get_Valeur_Dico.</summary>
    Public Sub Fill_Dico_SousChapitre(ByVal p_Chapitre As String, ByVal p_SousChapitre As String)
        _Dico.Clear()
        For Each l_Row As DataRow In f_Lignes(p_Chapitre)
            If String.Equals(CStr(l_Row(c_Col_SousChapitre)), p_SousChapitre, StringComparison.OrdinalIgnoreCase) Then
                _Dico(CStr(l_Row(c_Col_Cle))) = If(IsDBNull(l_Row(c_Col_Valeur)), "", CStr(l_Row(c_Col_Valeur)))
            End If
        Next
    End Sub

    Public Function Get_Valeur_Dico(ByVal p_Cle As String, ByVal p_ValeurDefaut As String) As String
        Dim l_Valeur As String = Nothing
        If _Dico.TryGetValue(p_Cle, l_Valeur) Then Return l_Valeur
        Return p_ValeurDefaut
    End Function

    Public Function Get_Valeur_Dico_Bool(ByVal p_Cle As String, ByVal p_ValeurDefaut As Boolean) As Boolean
        Dim l_Valeur As Boolean
        If Boolean.TryParse(Get_Valeur_Dico(p_Cle, ""), l_Valeur) Then Return l_Valeur
        Return p_ValeurDefaut
    End Function

    Private Function f_Lignes(ByVal p_Chapitre As String) As List(Of DataRow)
        Dim l_Lignes As New List(Of DataRow)
        If Not _ds.sys_registre.Columns.Contains(c_Col_Chapitre) Then Return l_Lignes
        For Each l_Row As DataRow In _ds.sys_registre.Rows
            If l_Row.RowState <> DataRowState.Deleted AndAlso String.Equals(CStr(l_Row(c_Col_Chapitre)), p_Chapitre, StringComparison.OrdinalIgnoreCase) Then
                l_Lignes.Add(l_Row)
            End If
        Next
        Return l_Lignes
    End Function

End Class
