Imports System.Net.Mail

Namespace Global.SendEmailViaSMTP
    ''' <summary>
    ''' Sends one e-mail through System.Net.Mail. The server, port, sender and credentials are the
    ''' defaults of the program's configuration (system.net/mailSettings in its .config file).
    ''' </summary>
    Public Class clsSMTP
        Public Property IsHTML As Boolean

        ''' <summary>
        ''' True once the server has taken the message; a failure throws. Empty CcAddress,
        ''' AttachmentPath or FromAddress are left out (FromAddress then comes from the
        ''' configuration).
        ''' </summary>
        Public Function SendMail(ByVal ToAddress As String, ByVal CcAddress As String, ByVal Subject As String, ByVal Body As String, ByVal AttachmentPath As String, ByVal FromAddress As String) As Boolean
            Using msg As New MailMessage(), smtp As New SmtpClient()
                If FromAddress <> "" Then msg.From = New MailAddress(FromAddress)
                msg.To.Add(ToAddress)
                If CcAddress <> "" Then msg.CC.Add(CcAddress)
                msg.Subject = Subject
                msg.Body = Body
                msg.IsBodyHtml = IsHTML
                If AttachmentPath <> "" Then msg.Attachments.Add(New Attachment(AttachmentPath))
                smtp.Send(msg)
            End Using
            Return True
        End Function
    End Class
End Namespace
