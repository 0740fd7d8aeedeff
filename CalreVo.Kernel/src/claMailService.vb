Imports System.Net.Mail

''' <summary>
''' Envoi de courriels par un serveur SMTP (Send) et ouverture d'un nouveau message dans la
''' messagerie du poste (Nouveau_Message). Les listes d'adresses sont séparées par ';' ou ','.
''' </summary>
Public Class claMailService

    Public Property SmtpServer As String = ""
    Public Property SmtpPort As Integer = 25
    Public Property From As String = ""
    Public Property [To] As String = ""
    Public Property Cc As String = ""
    Public Property Bcc As String = ""
    Public Property Subject As String = ""
    Public Property Body As String = ""

    ''' <summary>True après un Send qui n'a pas pu joindre le serveur SMTP.</summary>
    Public ReadOnly Property Flag_erreur_transport As Boolean
    Public ReadOnly Property ErrorMsg As String = ""

    ''' <summary>Envoie le message ; False en cas d'échec (voir ErrorMsg et Flag_erreur_transport).</summary>
    Public Function Send() As Boolean
        _Flag_erreur_transport = False
        _ErrorMsg = ""
        Try
            Using oMsg As New MailMessage()
                oMsg.From = New MailAddress(From)
                f_Ajouter_Adresses(oMsg.To, [To])
                f_Ajouter_Adresses(oMsg.CC, Cc)
                f_Ajouter_Adresses(oMsg.Bcc, Bcc)
                oMsg.Subject = Subject
                oMsg.Body = Body
                Using oClient As New SmtpClient(SmtpServer, If(SmtpPort > 0, SmtpPort, 25))
                    oClient.Send(oMsg)
                End Using
            End Using
            Return True
        Catch ex As SmtpException
            _ErrorMsg = ex.Message
            ' Serveur injoignable : l'échec vient du transport, pas du message.
            _Flag_erreur_transport = ex.StatusCode = SmtpStatusCode.GeneralFailure OrElse
                TypeOf ex.InnerException Is Net.WebException OrElse TypeOf ex.InnerException Is Net.Sockets.SocketException
            Return False
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    Private Shared Sub f_Ajouter_Adresses(ByVal p_Liste As MailAddressCollection, ByVal p_Adresses As String)
        If String.IsNullOrWhiteSpace(p_Adresses) Then Return
        For Each sAdresse As String In p_Adresses.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            If sAdresse.Trim().Length > 0 Then p_Liste.Add(sAdresse.Trim())
        Next
    End Sub

    ''' <summary>
    ''' Ouvre un nouveau message adressé à p_Adresse dans la messagerie du poste (lien mailto).
    ''' </summary>
    Public Shared Function Nouveau_Message(ByVal p_Adresse As String) As Boolean
        Try
            Process.Start("mailto:" & p_Adresse.Trim())
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, p_Adresse)
            Return False
        End Try
    End Function

End Class
