''' <summary>
''' Identifiant des ressources de textes de ReflexClient.WinForm, passé à GetText et donné par le
''' client à ClaLocalisation.AddRessource (ReflexClient.WinForm.Asy.IdRes).
''' </summary>
Public Class Asy

    Public Shared Property IdRes As Integer = 0

End Class
