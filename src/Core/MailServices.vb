Imports System.Net.Mail

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Sends the store's mail through the SMTP server that web.config's system.net/mailSettings
    ''' names.
    ''' </summary>
    Public Class MailServices

        ''' <summary>
        ''' Sends the message: To, Cc and Bcc may each hold several addresses separated by ";" or
        ''' ",", and a BodyFormat of Html sends the body as HTML. False (the error logged) when it
        ''' could not be sent.
        ''' </summary>
        Public Shared Function SendMail(ByVal message As System.Web.Mail.MailMessage) As Boolean
            Try
                Using m As New MailMessage()
                    m.From = New MailAddress(message.From)
                    AddAddresses(m.To, message.To)
                    AddAddresses(m.CC, message.Cc)
                    AddAddresses(m.Bcc, message.Bcc)
                    m.Subject = message.Subject
                    m.Body = message.Body
                    m.IsBodyHtml = (message.BodyFormat = System.Web.Mail.MailFormat.Html)
                    Call New SmtpClient().Send(m)
                End Using
                Return True
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        Private Shared Sub AddAddresses(ByVal target As MailAddressCollection, ByVal addresses As String)
            If addresses Is Nothing Then Return
            For Each a As String In addresses.Split(New Char() {";"c, ","c})
                If a.Trim().Length > 0 Then target.Add(a.Trim())
            Next
        End Sub

    End Class

End Namespace
