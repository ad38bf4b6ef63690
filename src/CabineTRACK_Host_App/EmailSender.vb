Imports System.Threading
Imports System.Net.Mail
Imports RenleTro
Imports RenleTro.Logger

Namespace CabineTRACK_Host_App

    Public Class EmailSender

        ''' <summary>
        ''' Holds the settings values read at the moment of queuing, so the background send does not
        ''' read settings again apart from the enabled flag.
        ''' </summary>
        Private NotInheritable Class MailJob

            Public SmtpHost As String
            Public MailFrom As String
            Public MailTo As String
            Public MailSubject As String
            Public MailBody As String

            Public Sub New(ByVal SmtpHost As String,
                           ByVal MailFrom As String,
                           ByVal MailTo As String,
                           ByVal MailSubject As String,
                           ByVal MailBody As String)
                Me.SmtpHost = SmtpHost
                Me.MailFrom = MailFrom
                Me.MailTo = MailTo
                Me.MailSubject = MailSubject
                Me.MailBody = MailBody
            End Sub

            Protected Friend Function CreateSmtpClient() As SmtpClient
                Dim clnt As New SmtpClient(Me.SmtpHost)
                ' Authenticates to the SMTP server as the Windows account the process runs under.
                clnt.Credentials = Net.CredentialCache.DefaultNetworkCredentials
                Return clnt
            End Function

            Protected Friend Function CreateMailMessage() As MailMessage
                Return New MailMessage(Me.MailFrom, Me.MailTo, Me.MailSubject, Me.MailBody)
            End Function
        End Class

        Public Shared ReadOnly Property IsEnabled As Boolean
            Get
                Return My.Settings.Email_Enabled
            End Get
        End Property

        ''' <summary>
        ''' Returns True once the job is queued, not when mail is delivered. A disabled mailer or a
        ''' null or empty body returns False and queues nothing.
        ''' </summary>
        Public Shared Function SendNotification(ByVal Body As String) As Boolean
            If Not (IsEnabled) Then Return False
            If String.IsNullOrEmpty(Body) Then Return False

            Try
                Dim mailJob As MailJob = New MailJob(My.Settings.Email_SMTPServerName,
                                                     My.Settings.Email_FromAddress,
                                                     My.Settings.Email_ToAddress,
                                                     My.Settings.Email_Subject,
                                                     Body)

                ' The send runs on a thread-pool thread, so the caller never waits for SMTP.
                ThreadPool.QueueUserWorkItem(AddressOf mailer_proc, mailJob)
                Return True
            Catch ex As Exception
                Logger.LogMessage(LogLevel.Error, "Failed to send email", ex)
                Return False
            End Try
        End Function

        Private Shared Sub mailer_proc(ByVal state As Object)
            ' The enabled flag is checked again on the worker thread, so turning mail off after
            ' queuing stops the send.
            If (IsEnabled) Then
                Dim job As MailJob = TryCast(state, MailJob)
                If Not (job Is Nothing) Then
                    Try
                        Using clnt As SmtpClient = job.CreateSmtpClient(), msg As MailMessage = job.CreateMailMessage()
                            Try
                                clnt.Send(msg)
                            Catch ex As Exception
                                ' One retry after a one-second pause. If the second Send also
                                ' throws, the outer handler logs it, and Using still disposes both
                                ' the client and the message.
                                Thread.Sleep(1000)
                                clnt.Send(msg)
                            End Try
                        End Using
                    Catch ex As Exception
                        Logger.LogMessage(LogLevel.Error, "Failed to dispatch email via SMTP", ex)
                    End Try
                End If
            End If
        End Sub

    End Class

End Namespace
