' Sends single messages through one SmtpClient that is configured from a DatosServidorSmtp.
' Assigning ServidorSmtp, directly or through a constructor, copies host, port, credentials and
' SSL into the client. Later changes to that DatosServidorSmtp object are not seen until it is
' assigned again. Send builds the message from From and FromName, adds any attachments, and
' reports the outcome as an SmtpStatusCode instead of throwing for SMTP errors.
Imports System.Net.Mail
Imports System.Net

Namespace Mail
<Serializable()> _
Public Class SendMail

#Region "Declaraciones"
    ''' <summary>
    ''' One client is created per SendMail and reused by every Send call, so its settings persist
    ''' between calls.
    ''' </summary>
    Private mobjmailClient As New SmtpClient()
    Private mobjServidorSmtp As DatosServidorSmtp
    Private mstrFromName As String
    Private mstrFrom As String
#Region "Propiedades públicas"
    Public Property ServidorSmtp() As DatosServidorSmtp
        Get
            Return mobjServidorSmtp
        End Get
        Set(ByVal value As DatosServidorSmtp)
            mobjServidorSmtp = value
            ' The value must not be Nothing, because CreaClienteServidorSmtp reads its members at
            ' once.
            CreaClienteServidorSmtp()
        End Set
    End Property


    Public Property FromName() As String
        Get
            Return mstrFromName
        End Get
        Set(ByVal value As String)
            mstrFromName = value
        End Set
    End Property

    Public Property From() As String
        Get
            Return mstrFrom
        End Get
        Set(ByVal value As String)
            mstrFrom = value
        End Set
    End Property
#End Region

#End Region

#Region "Constructores"
    Sub New()

    End Sub

    Sub New(ByVal pobjServidorSmtp As DatosServidorSmtp)
        ServidorSmtp = pobjServidorSmtp
    End Sub

    Sub New(ByVal pstrFromName As String, ByVal pstrFrom As String, ByVal pobjServidorSmtp As DatosServidorSmtp)
        mstrFrom = pstrFrom
        mstrFromName = pstrFromName
        ServidorSmtp = pobjServidorSmtp
    End Sub
#End Region

#Region "Métodos"
    Private Sub CreaClienteServidorSmtp()
        mobjmailClient.Credentials = New NetworkCredential(mobjServidorSmtp.SmtpUsuario, mobjServidorSmtp.SmtpPwd)
        ' SmtpClient rejects ports of 0 or less, so such values leave the client's current port in
        ' place.
        If (mobjServidorSmtp.SmtpServerPort > 0) Then
            mobjmailClient.Port = mobjServidorSmtp.SmtpServerPort
        End If
        mobjmailClient.Host = Me.mobjServidorSmtp.SmtpServidor
        mobjmailClient.EnableSsl = mobjServidorSmtp.smtpSSL
    End Sub

    Public Function Send(ByVal pstrTo As String, ByVal pstrSubject As String, ByVal pstrBody As String, ByVal pbolBodyHTML As Boolean) As SmtpStatusCode
        Return Send(pstrTo, pstrSubject, pstrBody, pbolBodyHTML, Nothing)
    End Function

    Public Function Send(ByVal pstrTo As String, ByVal pstrSubject As String, ByVal pstrBody As String, ByVal pbolBodyHTML As Boolean, ByVal pcolAdjuntos As AttachmentCollection) As SmtpStatusCode
        ' Without server settings, no message is built and nothing is sent.
        If Not (mobjServidorSmtp Is Nothing) Then
            Using objmailMessage As New MailMessage(New MailAddress(mstrFrom, mstrFromName), _
                                               New MailAddress(pstrTo, ""))
                ' Three seconds for plain messages. When there are attachments, the longest wait
                ' SmtpClient accepts (it refuses negative values).
                mobjmailClient.Timeout = 3000
                objmailMessage.Body = pstrBody
                objmailMessage.IsBodyHtml = _
                    pbolBodyHTML
                objmailMessage.Subject = pstrSubject
                ' Attachments are added to the message itself, so disposing the message at the end
                ' of the Using block also disposes them.
                If Not (pcolAdjuntos Is Nothing) Then
                    ' The client is reused, so the timeout is assigned again on every call and
                    ' this long value does not carry over to a later message without attachments.
                    mobjmailClient.Timeout = Integer.MaxValue
                    For Each atc As Attachment In pcolAdjuntos
                        objmailMessage.Attachments.Add(atc)
                    Next
                End If
                Try
                    mobjmailClient.Send(objmailMessage)
                    Return SmtpStatusCode.Ok
                Catch exsmtp As System.Net.Mail.SmtpException
                    Return exsmtp.StatusCode
                End Try

            End Using
        End If
    End Function

#End Region

End Class
End Namespace
