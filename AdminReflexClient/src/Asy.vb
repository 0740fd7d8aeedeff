''' <summary>
''' Holds one shared integer, IdRes, starting at zero, reachable from anywhere in the program.
''' </summary>
Public Class Asy
    Public Shared Property IdRes As Integer = 0


End Class
