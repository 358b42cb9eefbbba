' Sends mail using the settings that MailConfig loads when a MailSender is created. One SendMail
' overload builds a MailMessage from a subject, body and optional attachment and hands it to an
' SmtpClient configured by GetSmtpClient. The other overload turns a MensajeMail into a
' status-prefixed subject and a body, then calls the first.
Imports System.Text

Imports System.Net
Imports System.Net.Mail

Public Class MailSender

    Private _config As ValvoVex.Configuration.MailConfig
    Public ReadOnly Property Config() As ValvoVex.Configuration.MailConfig
        Get
            Return _config
        End Get
    End Property

    Public Sub New()
        _config = New ValvoVex.Configuration.MailConfig
    End Sub


    Public Sub SendMail(ByVal subject As String, ByVal body As String, ByVal attach As Attachment, ByVal isBodyHtml As Boolean)
        ' With no SmtpServer configured, nothing is sent and no error is raised, even in
        ' pickup-directory mode.
        If Not String.IsNullOrWhiteSpace(_config.SmtpServer) Then
            ' Disposing the message also disposes the attachment passed in, so callers can't reuse
            ' it afterwards.
            Using msg As New MailMessage
                msg.From = _config.From
                For Each addr As Net.Mail.MailAddress In _config.To
                    msg.To.Add(addr)
                Next
                msg.Subject = subject
                msg.Body = body
                msg.IsBodyHtml = isBodyHtml
                If attach IsNot Nothing Then msg.Attachments.Add(attach)
                Using smtp As SmtpClient = GetSmtpClient()
                    'Envio el mensaje 
                    smtp.Send(msg)

                End Using
            End Using
        End If
    End Sub
    Private Function GetSmtpClient() As SmtpClient
        Dim smtp As New SmtpClient
        smtp.Host = _config.SmtpServer
        smtp.Timeout = _config.SmtpConnectionTimeout
        smtp.Port = _config.SmtpServerPort
        smtp.DeliveryMethod = _config.SendUsing
        smtp.PickupDirectoryLocation = _config.PickupDirectoryLocation
        If _config.RequiereSSL.HasValue Then
            smtp.EnableSsl = _config.RequiereSSL.Value
        End If
        If _config.RequiereAutenticacion.HasValue Then
            smtp.UseDefaultCredentials = Not _config.RequiereAutenticacion.Value
        End If
        ' Credentials are always assigned from User and Pwd, after the UseDefaultCredentials
        ' choice has been made.
        smtp.Credentials = New Net.NetworkCredential(_config.User, _config.Pwd)

        Return smtp
    End Function

    Public Sub SendMail(ByVal mensajeMail As ValvoVex.Mails.MensajeMail, ByVal nivel As TraceEventType, ByVal isBodyHtml As Boolean)
        Dim sb As New System.Text.StringBuilder
        If mensajeMail.ConError Then
            sb.Append("ERROR - ")
        ElseIf (mensajeMail.ConWarning) Then
            sb.Append("ADVERTENCIA - ")
        Else
            sb.Append("EXITOSO - ")
        End If
        ' Asunto is used as a format string whose {0} receives today's date. For a failed message
        ' with Asunto "Backup {0:d}", the subject becomes "ERROR - Backup " followed by the date,
        ' and stray braces in Asunto throw a FormatException.
        sb.AppendFormat(mensajeMail.Asunto, Today)
        SendMail(sb.ToString, mensajeMail.ContenidoToString(nivel, True), Nothing, isBodyHtml)
    End Sub
End Class
