''' <summary>
''' Ouverture d'une adresse internet dans le navigateur par défaut du poste.
''' </summary>
Public Class claWebClient

    ''' <summary>
    ''' Ouvre p_Url ; une adresse saisie sans protocole ("www.exemple.fr") est ouverte en http.
    ''' Renvoie False (après un message) si le navigateur n'a pas pu être lancé.
    ''' </summary>
    Public Shared Function Atteindre_URL(ByVal p_Url As String) As Boolean
        If String.IsNullOrWhiteSpace(p_Url) Then Return False
        Dim sUrl As String = p_Url.Trim()
        If Not sUrl.Contains("://") Then sUrl = "http://" & sUrl
        Try
            Process.Start(sUrl)
            Return True
        Catch ex As Exception
            MsgBox(sUrl & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

End Class
