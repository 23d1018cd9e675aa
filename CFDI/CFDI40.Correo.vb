Imports System.IO
Imports System.Net.Mail

Partial Public Class CFDI40
    ''' <summary>
    ''' Sends Body as HTML to one recipient, with the text of the file alternate as its plain-text
    ''' view and the files Attach and Attach2 attached, each only when given. A userName sends
    ''' credentials, and useSSL other than 0 turns SSL on. Answers "Ok." or the error text.
    ''' </summary>
    Public Function SendEmail(ByVal Server As String, ByVal userName As String, ByVal password As String, ByVal fromAddress As String, ByVal fromAddressName As String, ByVal toAddress As String, ByVal toAddressName As String, ByVal Subject As String, ByVal Body As String, Optional ByVal Attach As String = "", Optional ByVal alternate As String = "", Optional ByVal Attach2 As String = "", Optional ByRef port As Integer = 2527, Optional ByRef useSSL As Integer = 0) As String
        Try
            Using mensaje As New MailMessage(New MailAddress(fromAddress, fromAddressName), New MailAddress(toAddress, toAddressName))
                mensaje.Subject = Subject
                ' Of the alternatives, the last is the one preferred, so the plain text goes first.
                If alternate.Trim.Length > 0 Then
                    mensaje.AlternateViews.Add(AlternateView.CreateAlternateViewFromString(File.ReadAllText(alternate), Nothing, "text/plain"))
                    mensaje.AlternateViews.Add(AlternateView.CreateAlternateViewFromString(Body, Nothing, "text/html"))
                Else
                    mensaje.Body = Body
                    mensaje.IsBodyHtml = True
                End If
                If Attach.Trim.Length > 0 Then mensaje.Attachments.Add(New Attachment(Attach))
                If Attach2.Trim.Length > 0 Then mensaje.Attachments.Add(New Attachment(Attach2))
                Dim smtp As New SmtpClient(Server, port)
                smtp.EnableSsl = useSSL <> 0
                If userName.Trim.Length > 0 Then smtp.Credentials = New System.Net.NetworkCredential(userName, password)
                smtp.Send(mensaje)
            End Using
            Return "Ok."
        Catch ex As Exception
            If ex.InnerException Is Nothing Then
                Return "Error: " & ex.Message
            Else
                Return String.Format("Error: {0} {1}", ex.Message, ex.InnerException.Message)
            End If
        End Try
    End Function
End Class
