Public Class Asy

    Private Shared ce As Integer

    Shared Sub New()
        ' Runs before the first access to Asy, so IdRes starts at 1.
        IdRes = 1
    End Sub

    Public Shared Property IdRes() As Integer
        Set(value As Integer)
            ce = value
        End Set
        Get
            Return ce
        End Get
    End Property

End Class
