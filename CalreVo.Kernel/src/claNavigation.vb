''' <summary>
''' Navigation d'une fiche de détail :
''' - la liste des clés (identifiants) parcourue par Premier/Précédent/Suivant/Dernier, et son
'''   index courant ;
''' - le livre de bord : l'historique des clés affichées, parcouru comme celui d'un navigateur.
''' </summary>
Public Class claNavigation

    Private _Keys As New List(Of Integer)
    Private _Index As Integer = 0

    Private _LivreBord As New List(Of Integer)
    Private _LivreBord_Index As Integer = -1

    ' Clé affichée par la fiche (dernière clé rendue par GetCurrentKey).
    Private _CurrentKey As Integer = -1

    ''' <summary>
    ''' Vide la liste des clés et revient en première position ; p_Capacite est le nombre de clés
    ''' qui vont être ajoutées.
    ''' </summary>
    Public Sub Reset(ByVal p_Capacite As Integer)
        _Keys = New List(Of Integer)(Math.Max(p_Capacite, 0))
        _Index = 0
    End Sub

    ''' <summary>Ajoute une clé en fin de liste et renvoie sa position.</summary>
    Public Function Add(ByVal p_Key As Integer) As Integer
        _Keys.Add(p_Key)
        Return _Keys.Count - 1
    End Function

    ''' <summary>Position courante dans la liste des clés.</summary>
    Public Property Index As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    Public Function CanGoBackward() As Boolean
        Return _Keys.Count > 0 AndAlso _Index > 0
    End Function

    Public Function CanGoForward() As Boolean
        Return _Index >= 0 AndAlso _Index < _Keys.Count - 1
    End Function

    Public Sub First()
        If _Keys.Count > 0 Then _Index = 0
    End Sub

    Public Sub Previous()
        If CanGoBackward() Then _Index -= 1
    End Sub

    Public Sub [Next]()
        If CanGoForward() Then _Index += 1
    End Sub

    Public Sub Last()
        If _Keys.Count > 0 Then _Index = _Keys.Count - 1
    End Sub

    ''' <summary>
    ''' Clé à afficher : celle de la position courante du livre de bord si p_Depuis_LivreBord,
    ''' sinon celle de la position courante de la liste. -1 s'il n'y en a pas.
    ''' </summary>
    Public Function GetCurrentKey(ByVal p_Depuis_LivreBord As Boolean) As Integer
        If p_Depuis_LivreBord Then
            If _LivreBord_Index < 0 OrElse _LivreBord_Index >= _LivreBord.Count Then Return -1
            _CurrentKey = _LivreBord(_LivreBord_Index)
            ' Une clé de la liste retrouvée par le livre de bord y redevient la position courante.
            If _Keys.Contains(_CurrentKey) Then _Index = _Keys.IndexOf(_CurrentKey)
        Else
            If _Index < 0 OrElse _Index >= _Keys.Count Then Return -1
            _CurrentKey = _Keys(_Index)
        End If
        Return _CurrentKey
    End Function

    ''' <summary>True si la clé affichée fait partie de la liste des clés.</summary>
    Public Function IsNavigationKey() As Boolean
        Return _Index >= 0 AndAlso _Index < _Keys.Count AndAlso _Keys(_Index) = _CurrentKey
    End Function

    ''' <summary>Retire une clé de la liste ; la position courante reste sur la même clé si possible.</summary>
    Public Sub RemoveKey(ByVal p_Key As Integer)
        Dim i As Integer = _Keys.IndexOf(p_Key)
        If i < 0 Then Return
        _Keys.RemoveAt(i)
        If i < _Index OrElse _Index >= _Keys.Count Then _Index -= 1
        _LivreBord_Retirer(p_Key)
    End Sub

    ''' <summary>
    ''' Retire la clé courante ; renvoie True s'il reste une clé, qui devient la clé courante.
    ''' </summary>
    Public Function RemoveCurrentKey() As Boolean
        If _Index >= 0 AndAlso _Index < _Keys.Count Then
            Dim iKey As Integer = _Keys(_Index)
            _Keys.RemoveAt(_Index)
            If _Index >= _Keys.Count Then _Index = _Keys.Count - 1
            _LivreBord_Retirer(iKey)
        End If
        Return _Keys.Count > 0
    End Function

#Region "Livre de bord"

    ''' <summary>
    ''' Inscrit la clé courante de la liste dans le livre de bord, après la position courante
    ''' (l'historique qui la suivait est abandonné, comme dans un navigateur).
    ''' </summary>
    Public Sub LivreBord_Write()
        If _Index < 0 OrElse _Index >= _Keys.Count Then Return
        Dim iKey As Integer = _Keys(_Index)
        _CurrentKey = iKey
        If _LivreBord_Index >= 0 AndAlso _LivreBord_Index < _LivreBord.Count AndAlso _LivreBord(_LivreBord_Index) = iKey Then Return
        If _LivreBord_Index < _LivreBord.Count - 1 Then
            _LivreBord.RemoveRange(_LivreBord_Index + 1, _LivreBord.Count - _LivreBord_Index - 1)
        End If
        _LivreBord.Add(iKey)
        _LivreBord_Index = _LivreBord.Count - 1
    End Sub

    Public Function LivreBord_CanGoBackward() As Boolean
        Return _LivreBord_Index > 0
    End Function

    Public Function LivreBord_CanGoForward() As Boolean
        Return _LivreBord_Index >= 0 AndAlso _LivreBord_Index < _LivreBord.Count - 1
    End Function

    Public Sub LivreBord_Previous()
        If LivreBord_CanGoBackward() Then _LivreBord_Index -= 1
    End Sub

    Public Sub LivreBord_Next()
        If LivreBord_CanGoForward() Then _LivreBord_Index += 1
    End Sub

    Private Sub _LivreBord_Retirer(ByVal p_Key As Integer)
        For i As Integer = _LivreBord.Count - 1 To 0 Step -1
            If _LivreBord(i) = p_Key Then
                _LivreBord.RemoveAt(i)
                If i <= _LivreBord_Index Then _LivreBord_Index -= 1
            End If
        Next
        If _LivreBord_Index < 0 AndAlso _LivreBord.Count > 0 Then _LivreBord_Index = 0
    End Sub

#End Region

End Class
