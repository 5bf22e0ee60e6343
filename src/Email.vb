Imports System.Net
Imports System.Net.Mail

''' <summary>
''' Sends the information as an HTML email through an SMTP server.
''' </summary>
Public Class Email

    '-----------------------
    'Funzione:  Invia una mail in formato HTML
    'Parametri: 1) oggetto della mail
    '           2) corpo HTML della mail
    '           3) mittente, anche utente per l'autenticazione
    '           4) destinatari: la voce "To" contiene uno o più indirizzi separati da virgola
    '           5) server SMTP
    '           6) ssl abilita SSL e l'autenticazione con mittente e password
    '           7) porta del server SMTP
    '           8) password del mittente
    '           9) mostraErrore visualizza il messaggio d'errore se l'invio fallisce
    '           10) verificaSeInviare come passato da SendInfo
    'Ritorna:   True se la mail è stata inviata altrimenti False
    '-----------------------
    Public Function Invia(ByVal oggetto As String, ByVal corpo As String, ByVal mittente As String, ByVal destinatari As Dictionary(Of String, String),
                          ByVal server As String, ByVal ssl As Boolean, ByVal porta As String, ByVal password As String,
                          ByVal mostraErrore As Boolean, ByVal verificaSeInviare As Boolean) As Boolean
        Try
            Using message As New MailMessage()
                message.From = New MailAddress(mittente)
                message.To.Add(destinatari("To"))
                message.Subject = oggetto
                message.Body = corpo
                message.IsBodyHtml = True

                Using client As New SmtpClient(server, CInt(porta))
                    If ssl Then
                        client.EnableSsl = True
                        client.Credentials = New NetworkCredential(mittente, password)
                    End If

                    client.Send(message)
                End Using
            End Using

            Return True
        Catch ex As Exception
            If mostraErrore Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End If

            Return False
        End Try
    End Function

End Class
