Imports System.Net.Mail
Imports System.Threading

''' <summary>
''' Sends one e-mail on a worker thread so that an unresponsive mail server cannot hang the
''' caller for longer than SMTPTimeout seconds.
''' </summary>
Public Class ThreadEmail

#Region "Events"
    Public Event ErrorOccurred(ByVal ex As Exception)
#End Region

#Region "Members"
    Public EmailTo As String = String.Empty
    Public EmailFrom As String = String.Empty
    Public EmailSubject As String = String.Empty
    Public EmailPriority As MailPriority = MailPriority.Normal
    Public EmailMessage As String = String.Empty
    Public SMTPHost As String = String.Empty
    ''' <summary>
    ''' In seconds.
    ''' </summary>
    Public SMTPTimeout As Integer = 20
    Public SMTPUserName As String = String.Empty
    Public SMTPPassword As String = String.Empty

    Private m_Sent As Boolean
    Private m_Error As Exception
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns True when the mail went. A failure, or no answer within SMTPTimeout seconds,
    ''' raises ErrorOccurred and returns False.
    ''' </summary>
    Public Function SendEmail() As Boolean
        m_Sent = False
        m_Error = Nothing
        Dim MailThread As New Thread(AddressOf SendNow)
        MailThread.IsBackground = True
        MailThread.Start()
        Try
            ' Thrown here, so that the error report has the method and stack of the timeout
            If Not MailThread.Join(SMTPTimeout * 1000) Then Throw New TimeoutException("No answer from " & SMTPHost & " within " & SMTPTimeout.ToString & " seconds")
        Catch ex As TimeoutException
            m_Error = ex
        End Try
        If Not m_Error Is Nothing Then RaiseEvent ErrorOccurred(m_Error)
        Return m_Sent AndAlso m_Error Is Nothing
    End Function

    Private Sub SendNow()
        Try
            Using Message As New MailMessage(EmailFrom, EmailTo, EmailSubject, EmailMessage)
                Message.Priority = EmailPriority
                Dim Client As New SmtpClient(SMTPHost)
                Client.Timeout = SMTPTimeout * 1000
                Client.Credentials = New System.Net.NetworkCredential(SMTPUserName, SMTPPassword)
                Client.Send(Message)
            End Using
            m_Sent = True
        Catch ex As Exception
            m_Error = ex
        End Try
    End Sub
#End Region

End Class
