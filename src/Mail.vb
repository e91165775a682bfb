Imports System.Net.Mail

''' <summary>
''' Builds a MailMessage with one named sender, one named recipient and one file attachment, and
''' keeps it in _Mail.
''' </summary>
Public Class Mail
    Private _Mail As MailMessage
    ''' <summary>
    ''' isHTML defaults to False, so the body is sent as plain text unless a caller asks for HTML.
    ''' </summary>
    Public Sub New(ByVal FromName As String,
               ByVal FromMail As String,
               ByVal ToName As String,
               ByVal ToMail As String,
               ByVal Subject As String,
               ByVal Body As String,
               ByVal attach As String,
               Optional ByVal isHTML As Boolean = False)

        _Mail = New MailMessage()


        _Mail.Subject = Subject
        _Mail.Body = Body

        _Mail.From = New MailAddress(FromMail, FromName)
        _Mail.To.Add(New MailAddress(ToMail, ToName))

        _Mail.IsBodyHtml = isHTML

        ' attach is a file path. The Attachment constructor opens that file, so a missing or
        ' unreadable path makes construction fail.
        _Mail.Attachments.Add(New Attachment(attach))

        ' Pour les textes accentués ou avec des caractères différents
        _Mail.BodyEncoding = System.Text.Encoding.GetEncoding(1252)
        ' Body and subject share code page 1252.
        _Mail.SubjectEncoding = System.Text.Encoding.GetEncoding(1252)

    End Sub
End Class
