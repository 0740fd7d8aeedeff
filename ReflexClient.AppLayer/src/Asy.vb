''' <summary>
''' Keeps one shared integer, set to 1 before first use, which any caller can read or overwrite.
''' </summary>
Public Class Asy

    Private Shared _IdRes As Integer

    Shared Sub New()
        IdRes = 1
    End Sub

    Public Shared Property IdRes() As Integer
        Set(value As Integer)
            _IdRes = value
        End Set
        Get
            Return _IdRes
        End Get
    End Property

End Class
