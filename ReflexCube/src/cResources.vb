''' <summary>Texts of the cube by number (entries "Chaine_&lt;number&gt;" of Strings.resx).</summary>
Friend NotInheritable Class cResources

    Public Shared Function Chaine(ByVal p_Id As Integer) As String
        Return If(My.Resources.Strings.ResourceManager.GetString("Chaine_" & p_Id, My.Resources.Strings.Culture), "")
    End Function

End Class
