Imports System.Net.Mail

''' <summary>
''' Envio de e-mail pelo servidor SMTP da configuração.
''' </summary>
Public Class EmailBll

    ''' <summary>
    ''' Envia a mensagem com os anexos; html diz se o corpo é HTML e remetente, quando dado, substitui
    ''' o e-mail remetente da configuração. Devolve False se o envio falha.
    ''' </summary>
    Public Function Enviar(destinatarios As MailAddressCollection, mensagem As String, assunto As String, anexos As List(Of Attachment), html As Boolean, remetente As String) As Boolean
        Dim config = New ConfigBLL().retornaConfig()
        Try
            Using email As New MailMessage With {.From = New MailAddress(If(remetente = "", config.emailRemetente, remetente)), .Subject = assunto, .Body = mensagem, .IsBodyHtml = html},
                  smtp As New SmtpClient(config.smtpServidor, config.smtpPorta) With {.EnableSsl = config.smtpSSL = "S"}
                For Each destinatario In destinatarios
                    email.To.Add(destinatario)
                Next
                For Each anexo In anexos
                    email.Attachments.Add(anexo)
                Next
                If config.smtpUsuario <> "" Then smtp.Credentials = New Net.NetworkCredential(config.smtpUsuario, config.smtpSenha)
                smtp.Send(email)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
