Imports System.Net.Mail

''' <summary>
''' Builds the same message as Mail but with no attachment, so it needs no file on disk.
''' </summary>
Public Class Mails
    Private _Mail As MailMessage
    Public Sub New(ByVal FromName As String,
               ByVal FromMail As String,
               ByVal ToName As String,
               ByVal ToMail As String,
               ByVal Subject As String,
               ByVal Body As String,
               Optional ByVal isHTML As Boolean = False)

        _Mail = New MailMessage()


        _Mail.Subject = Subject
        _Mail.Body = Body

        _Mail.From = New MailAddress(FromMail, FromName)
        _Mail.To.Add(New MailAddress(ToMail, ToName))

        ' isHTML defaults to False, so the body is plain text unless the caller passes True.
        _Mail.IsBodyHtml = isHTML

        ' Pour les textes accentués ou avec des caractères différents
        _Mail.BodyEncoding = System.Text.Encoding.GetEncoding(1252)
        ' Subject and body are both encoded with code page 1252.
        _Mail.SubjectEncoding = System.Text.Encoding.GetEncoding(1252)

    End Sub
End Class
