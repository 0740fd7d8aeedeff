Namespace Global

    ''' <summary>
    ''' Hidden-string helper. The text of each call is hidden behind a number; this class decodes
    ''' nothing and gives back its argument unchanged, as text.
    ''' </summary>
    Friend NotInheritable Class StringTable

        Public Shared Function cmj(ByVal id As Integer) As String
            Return id.ToString()
        End Function

        Public Shared Function GetString(ByVal id As Integer) As String
            Return id.ToString()
        End Function

    End Class

End Namespace
