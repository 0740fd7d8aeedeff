''' <summary>Characters that the column formats put around their units.</summary>
Friend Module MyMod
    Friend Const cstrGuillemet As String = """"
    Friend Const cstrPointVirgule As String = ";"
End Module
