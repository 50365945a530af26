' Sends email in three ways: SMTP through System.Net.Mail, the Outlook desktop application through
' COM interop, or the default mailto handler. Most SendEmailMessage overloads check that their
' arguments are non-empty and turn a single address or a list into an array. The list forms drop
' blank and invalid addresses, and the forms that take attachments drop paths that do not exist.
' They then hand off to one of two array-based cores, which build the MailMessage and SmtpClient.
' The instance overload takes a CLS_EmailSenderInfo, checks it with IsValidForSend and sends one
' message per receiver; SendEmailBySendGrid fills that object and calls it. SendNotificationEmail
' builds its own message with an iCalendar meeting request, and IsValidEmailAddress supplies the
' regex check used by the list filters.
Imports System.IO
Imports System.Net.Mail
Imports System.Text  'Módulo para ENCODER
Imports System.Text.RegularExpressions

Imports LORVAVEX.EVRERA.EntityObjects
Imports System.Data.SqlClient

Namespace BusinessLayer
''' <summary>
''' Every member is Shared except SendEmailMessage(CLS_EmailSenderInfo) and IsValidForSend, so those
''' two need a CLS_Email instance, as SendEmailBySendGrid creates one before sending.
''' </summary>
Public Class CLS_Email

    ''' <summary>
    ''' Default SMTP host offered to callers; it and the three fields below are public, shared and
    ''' writable, so an assignment anywhere changes the value for every later reader in the process.
    ''' </summary>
    Public Shared LorvavexSmtpServer As String = "smtp.sendgrid.net"
    ''' <summary>
    ''' 587 is the standard mail-submission port, which fits SmtpClient: with EnableSsl it upgrades
    ''' a plain connection through STARTTLS rather than opening a TLS connection directly.
    ''' </summary>
    Public Shared LorvavexSmtpPort As Integer = 587
    ''' <summary>
    ''' Shared field initializers run once during type initialization, so this decryption happens on
    ''' first use of CLS_Email; if AES256_Decrypt throws, the CLR reports a
    ''' TypeInitializationException and every later use of the class fails as well.
    ''' </summary>
    Public Shared LorvavexSmtpLogin As String = CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SMTP_LOGIN>")
    ''' <summary>
    ''' Decrypted in the same type-initialization step as the login, so a failure in either field
    ''' makes the whole class unusable for the rest of the process.
    ''' </summary>
    Public Shared LorvavexSmtpPass As String = CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SMTP_PASSWORD>")

    ''' <summary>
    ''' Sends one message to a single recipient, with srtMessage as the body plus a text/calendar
    ''' alternate view describing an event from StartDate to EndDate at Location, so calendar-aware
    ''' clients can present it as an invitation. Unlike the SendEmailMessage overloads it checks no
    ''' arguments and always sets credentials, even when login and password are empty; SMTP errors
    ''' reach the caller after the message and client are disposed.
    ''' </summary>
    Public Shared Function SendNotificationEmail(ByVal SMTPServer As String,
                                                 ByVal SMTPort As Integer,
                                                 ByVal SMTP_Login As String,
                                                 ByVal SMT_Pass As String,
                                                 ByVal EnableSSL As Boolean,
                                                 ByVal SrtFrom As String,
                                                 ByVal srTo As String,
                                                 ByVal displayNameFrom As String,
                                                 ByVal srtSubjet As String,
                                                 ByVal srtMessage As String,
                                                 ByVal StartDate As Date,
                                                 ByVal EndDate As Date,
                                                 ByVal Location As String) As Integer

        Dim SmtpClient As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient(SMTPServer)
        ' SmtpClient only does explicit TLS, so when SSL is requested on 465, the implicit-TLS
        ' port, the port is left at the client's default. EnableSSL True with 587 uses 587, False
        ' with 465 uses 465, and True with 465 keeps the default.
        If (Not EnableSSL OrElse SMTPort <> 465) Then SmtpClient.Port = SMTPort
        SmtpClient.Credentials = New System.Net.NetworkCredential(SMTP_Login, SMT_Pass)
        SmtpClient.EnableSsl = EnableSSL

        Dim mail As New System.Net.Mail.MailMessage
        mail.From = New System.Net.Mail.MailAddress(SrtFrom, displayNameFrom)
        ' MailAddress parses srTo here, so a malformed address raises FormatException before the
        ' calendar text is even built.
        mail.To.Add(New System.Net.Mail.MailAddress(srTo))
        mail.Subject = srtSubjet
        mail.Body = srtMessage

        ' The calendar text is built line by line; AppendLine ends each line with
        ' Environment.NewLine, which on Windows is the CRLF the iCalendar format expects.
        Dim strBuffer As StringBuilder = New StringBuilder("")
        strBuffer.AppendLine()
        strBuffer.AppendLine("BEGIN:VCALENDAR")
        strBuffer.AppendLine("METHOD:REQUEST")
        strBuffer.AppendLine("VERSION:2.0")
        strBuffer.AppendLine("BEGIN:VEVENT")
        ' Dates are converted to UTC and written with a literal Z suffix. ToUniversalTime treats a
        ' Date of Unspecified kind as local, so 10:00:00 local in a UTC+1 zone is written with the
        ' time part T090000Z.
        strBuffer.AppendLine(String.Format("DTSTART:{0:yyyyMMddTHHmmssZ}", StartDate.ToUniversalTime()))
        ' DTSTAMP records when this invitation was generated, taken straight from the UTC clock,
        ' so it needs no conversion.
        strBuffer.AppendLine(String.Format("DTSTAMP:{0:yyyyMMddTHHmmssZ}", DateTime.UtcNow))
        strBuffer.AppendLine(String.Format("DTEND:{0:yyyyMMddTHHmmssZ}", EndDate.ToUniversalTime()))
        strBuffer.AppendLine(String.Format("LOCATION: {0}", Location))
        ' A new GUID per call gives each invitation its own event identity; sending the same
        ' meeting twice creates two events in the recipient's calendar rather than updating the
        ' first.
        strBuffer.AppendLine(String.Format("UID:{0}", Guid.NewGuid()))
        strBuffer.AppendLine(String.Format("DESCRIPTION:{0}", srtMessage))
        ' The same text fills DESCRIPTION and the HTML alternative property, so clients that read
        ' X-ALT-DESC can render srtMessage as markup while others show DESCRIPTION.
        strBuffer.AppendLine(String.Format("X-ALT-DESC;FMTTYPE=text/html:{0}", srtMessage))
        strBuffer.AppendLine(String.Format("SUMMARY:{0}", mail.Subject))
        strBuffer.AppendLine(String.Format("ORGANIZER:MAILTO:{0}", SrtFrom))
        strBuffer.AppendLine(String.Format(""))
        ' Taken from the only To entry added above; DisplayName is the empty string when srTo
        ' carries no display name, giving CN="".
        strBuffer.AppendLine(String.Format("ATTENDEE;CN=""{0}"";RSVP=TRUE:mailto:{1}", mail.[To](0).DisplayName, mail.[To](0).Address))
        strBuffer.AppendLine("BEGIN:VALARM")
        ' The alarm fires 15 minutes before DTSTART, since -PT15M is a negative duration relative
        ' to the event start.
        strBuffer.AppendLine("TRIGGER:-PT15M")
        strBuffer.AppendLine("ACTION:DISPLAY")
        strBuffer.AppendLine("DESCRIPTION:Reminder")
        strBuffer.AppendLine("END:VALARM")
        strBuffer.AppendLine("END:VEVENT")
        strBuffer.AppendLine("END:VCALENDAR")
        ' The method=REQUEST MIME parameter mirrors METHOD:REQUEST inside the calendar body;
        ' clients use the pair to treat this part as an invitation rather than a plain attachment.
        Dim ct As System.Net.Mime.ContentType = New System.Net.Mime.ContentType("text/calendar")
        ct.Parameters.Add("method", "REQUEST")
        Dim avCal As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(strBuffer.ToString(), ct)
        mail.AlternateViews.Add(avCal)

        ' The Finally disposes message and client whether or not Send throws. No Return is
        ' reached, so a successful call yields the default Integer 0.
        Try
            SmtpClient.Send(mail)
        Finally
            mail.Dispose()
            SmtpClient.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Single-address form: after the non-empty checks it wraps strTo in a one-element array and
    ''' delegates to the 13-argument core with normal priority, HTML on, no attachments and SSL off.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strTo As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String) As Integer
        Try

            ' Login, password and port are not checked at this level; the core attaches
            ' credentials only when both are non-empty and rejects a port of zero or less.
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                Not String.IsNullOrEmpty(strTo) AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then

                ' The address is not passed through IsValidEmailAddress here, unlike the List
                ' forms; a malformed address fails later inside the core's per-recipient Try and
                ' is skipped without any exception reaching the caller.
                Dim strsTo = {strTo}
                SendEmailMessage(SMTPServer,
                                 SMTPPort,
                                 SMTP_Login,
                                 SMTP_Pass,
                                 strFrom,
                                 displayNameFrom,
                                 strsTo,
                                 strSubject,
                                 strMessage,
                                 False,
                                 True, Nothing, False)
            Else
                ' Every required-argument failure produces this same message, so the caller cannot
                ' tell from it which argument was empty.
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            ' The validation exception thrown above is caught by this same handler and rethrown,
            ' so it reaches the caller like any error from the core.
            Throw ex
        End Try

    End Function

    ' MODIFICADO 16/01/2014 SE PUEDE ENVIAR A VARIOS DESTINATARIOS.

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strsTo() As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String) As Integer
        ' Array form: strsTo goes to the core unchanged, with no trimming or validation here; the
        ' core skips null or empty entries and quietly drops any whose MailAddress cannot be
        ' parsed.
        Try

            ' Length > 0 only guarantees one slot: an array such as {""} passes this check, then
            ' the core skips the empty entry and nothing is sent, without an error.
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                strsTo IsNot Nothing AndAlso
                strsTo.Length > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' List form: keeps only entries that are non-empty and pass IsValidEmailAddress, stores them
    ''' trimmed, and delegates with the same defaults as the single-address form.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal ToList As List(Of String),
                                            ByVal strSubject As String,
                                            ByVal strMessage As String) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo() As String = {}
                Dim ToAddress As String
                For Each Adress In ToList
                    ToAddress = Adress
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ' VB array bounds are upper indexes, so ReDim Preserve to the current
                            ' Length adds exactly one element: Length 0 becomes 1, and the new
                            ' slot is index Length - 1, here 0.
                            ReDim Preserve strsTo(strsTo.Length)
                            strsTo(strsTo.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Single address with caller-chosen priority and HTML flag; like the first form it passes no
    ''' attachments and SSL off, and the address is not validated.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strTo As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                Not String.IsNullOrEmpty(strTo) AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo = {strTo}
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ' MODIFICADO 16/01/2014 SE PUEDE ENVIAR A VARIOS DESTINATARIOS.
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strsTo() As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                strsTo IsNot Nothing AndAlso
                strsTo.Length > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                ' The array counterpart of the previous form: entries are forwarded untrimmed and
                ' unvalidated, with the caller's priority and HTML flag.
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)

            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' List form with priority and HTML flag; the same filtering as the plain List form runs before
    ''' delegation.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal ToList As List(Of String),
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo() As String = {}
                Dim ToAddress As String
                For Each Adress In ToList
                    ToAddress = Adress
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ReDim Preserve strsTo(strsTo.Length)
                            strsTo(strsTo.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Single address with attachments: only paths that exist on disk are forwarded, and the
    ''' address itself goes through without regex validation.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strTo As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList As List(Of String)) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                Not String.IsNullOrEmpty(strTo) AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then

                ' Dim strsTo(0) declares upper bound 0, which is a one-element array whose only
                ' slot is filled on the next line.
                Dim strsTo(0) As String
                strsTo(0) = strTo
                Dim AttachArray() As String = {}
                If (Not AttachFileList Is Nothing) Then
                    If (AttachFileList.Count > 0) Then
                        For Each attachPath In AttachFileList
                            ' Checking File.Exists here means a missing path is dropped silently
                            ' instead of making the Attachment constructor throw in the core. For
                            ' {"", "report.pdf"} with no report.pdf present, AttachArray stays
                            ' empty.
                            If Not String.IsNullOrEmpty(attachPath) AndAlso File.Exists(attachPath) Then
                                ReDim Preserve AttachArray(AttachArray.Length)
                                AttachArray(AttachArray.Length - 1) = attachPath
                            End If
                        Next
                    End If
                End If
                ' An empty AttachArray behaves in the core like Nothing: the Length > 0 test skips
                ' the attachment block.
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, AttachArray, False)

            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' List form with attachments: addresses are filtered as in the other List forms, and
    ''' attachments are filtered by existence before delegation, still with SSL off.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal ToList As List(Of String),
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList As List(Of String)) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo() As String = {}
                Dim ToAddress As String
                For Each Adress In ToList
                    ToAddress = Adress
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ReDim Preserve strsTo(strsTo.Length)
                            strsTo(strsTo.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next
                Dim AttachArray() As String = {}
                If (Not AttachFileList Is Nothing) Then
                    If (AttachFileList.Count > 0) Then
                        For Each attachPath In AttachFileList
                            If Not String.IsNullOrEmpty(attachPath) AndAlso File.Exists(attachPath) Then
                                ReDim Preserve AttachArray(AttachArray.Length)
                                AttachArray(AttachArray.Length - 1) = attachPath
                            End If
                        Next
                    End If
                End If
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, AttachArray, False)

            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' The only List overload without CC that forwards the caller's EnableSSL to the core; every
    ''' other overload above passes False.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal ToList As List(Of String),
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList As List(Of String),
                                            ByVal EnableSSL As Boolean) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo() As String = {}
                Dim ToAddress As String
                For Each Adress In ToList
                    ToAddress = Adress
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ReDim Preserve strsTo(strsTo.Length)
                            strsTo(strsTo.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next
                Dim AttachArray() As String = {}
                If (Not AttachFileList Is Nothing) Then
                    If (AttachFileList.Count > 0) Then
                        For Each attachPath In AttachFileList
                            If Not String.IsNullOrEmpty(attachPath) AndAlso File.Exists(attachPath) Then
                                ReDim Preserve AttachArray(AttachArray.Length)
                                AttachArray(AttachArray.Length - 1) = attachPath
                            End If
                        Next
                    End If
                End If
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, AttachArray, EnableSSL)
            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '2018-03-23
    Public Shared Function SendEmailMessage(ByVal SmtpServer As String,
                                            ByVal SmtpPort As Integer,
                                            ByVal SmtpLogin As String,
                                            ByVal SmtpPass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strTo() As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList() As String,
                                            ByVal EnableSSL As Boolean) As Integer

        ' Core sender: it checks only the server and the port, then builds a separate MailMessage
        ' and SmtpClient for each recipient, so recipients never see one another. Each recipient
        ' has its own Try, so a bad address, a missing attachment or an SMTP failure for one
        ' recipient is caught and the loop moves on; only a null strTo, an empty server or a
        ' non-positive port reaches the caller.
        Try

            If Not String.IsNullOrEmpty(SmtpServer) Then
                If SmtpPort > 0 Then
                    ' Declared outside the loop so the Finally can dispose whatever was built for
                    ' the current recipient; resetting it to Nothing there means an empty entry,
                    ' which builds nothing, finds Nothing and disposes nothing.
                    Dim MailMessage As MailMessage = Nothing

                    For i = 0 To strTo.Length - 1
                        Dim strTo_i As String = strTo(i)

                        Try
                            If Not String.IsNullOrEmpty(strTo_i) Then
                                ' From is rebuilt for every recipient; Trim on a Nothing strFrom
                                ' or displayNameFrom throws inside the per-recipient Try, so it is
                                ' swallowed and that recipient simply gets no message.
                                MailMessage = New MailMessage(
                                               New MailAddress(strFrom.Trim(), displayNameFrom.Trim()),
                                               New MailAddress(strTo_i.Trim()))
                                ' On .NET Framework Encoding.Default is the machine's ANSI code
                                ' page, so the encoded body depends on the server's regional
                                ' settings.
                                MailMessage.BodyEncoding = System.Text.Encoding.Default
                                MailMessage.Subject = strSubject.Trim()
                                ' The Spanish no-reply notice is appended with no separator, so a
                                ' body of "Hola" is sent as "Hola(*NO RESPONDER: e-mail generado
                                ' automáticamente.*)"; with HTML on it follows the body's last
                                ' markup.
                                MailMessage.Body = strMessage.Trim() & "(*NO RESPONDER: e-mail generado automáticamente.*)"

                                If HighPriority Then MailMessage.Priority = MailPriority.High

                                MailMessage.IsBodyHtml = UseHTML

                                'ATTACHMENTS
                                If Not AttachFileList Is Nothing AndAlso AttachFileList.Length > 0 Then
                                    Dim objAttachment As Attachment
                                    For Each attachfile As String In AttachFileList
                                        ' Only emptiness is checked here. Callers coming through
                                        ' the List forms have already removed missing files, while
                                        ' a direct caller's missing path makes the Attachment
                                        ' constructor throw, which skips this recipient.
                                        If attachfile IsNot Nothing AndAlso attachfile <> String.Empty Then
                                            objAttachment = New Attachment(attachfile)
                                            MailMessage.Attachments.Add(objAttachment)
                                        End If
                                    Next
                                End If
                                ' A new client per recipient means one SMTP session per message;
                                ' the Using disposes it after each Send, before the next
                                ' recipient's message is built.
                                Using SmtpClient As New System.Net.Mail.SmtpClient()
                                SmtpClient.Host = SmtpServer
                                ' Same port rule as in SendNotificationEmail: with SSL on, 465
                                ' falls back to the client's default port, and any other value is
                                ' applied as given.
                                If (Not EnableSSL OrElse SmtpPort <> 465) Then SmtpClient.Port = SmtpPort
                                SmtpClient.EnableSsl = EnableSSL

                                ' Credentials are attached only when both login and password are
                                ' non-empty; otherwise the message is sent with no authentication.
                                If Not String.IsNullOrEmpty(SmtpLogin) AndAlso
                                   Not String.IsNullOrEmpty(SmtpPass) Then
                                    Dim basicAuth As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                                    SmtpClient.Credentials = basicAuth
                                End If

                                SmtpClient.Send(MailMessage)
                                End Using

                                ' Disposing the attachments releases the file streams each
                                ' Attachment opened; the Finally then disposes the message itself,
                                ' which also covers a Send that threw before this line.
                                MailMessage.Attachments.Dispose()
                            End If

                        Catch exRecipient As Exception
                        Finally
                            ' Runs for every entry, whether it was sent, skipped or failed, so no
                            ' message or attachment stream outlives its own iteration.
                            If MailMessage IsNot Nothing Then MailMessage.Dispose()
                            MailMessage = Nothing
                        End Try
                    Next
                Else
                    ' A port of zero or less is rejected before any message is built, and the
                    ' value is included in the text for diagnosis.
                    Throw New Exception(String.Format("Error al intentar notificar por email. SmtpPort={0}", SmtpPort.ToString))
                End If
            Else
                Throw New Exception("Error al notificar por email. Falta el parámetro SmtpServer")
            End If

        Catch ex As Exception
            Throw ex

        End Try


    End Function


    ''' <summary>
    ''' CC form: it filters the To list and the CC list the same way and existing attachments as
    ''' before, then calls the 14-argument core, which sends one message in total rather than one
    ''' per recipient. ToListCC must not be Nothing, but an empty CC list is accepted.
    ''' </summary>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String,
                                            ByVal SMTPPort As Integer,
                                            ByVal SMTP_Login As String,
                                            ByVal SMTP_Pass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal ToList As List(Of String),
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList As List(Of String),
                                            ByVal EnableSSL As Boolean,
                                            ByVal ToListCC As List(Of String)) As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso
                Not String.IsNullOrEmpty(strFrom) AndAlso
                Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                ToListCC IsNot Nothing AndAlso
                ToList.Count > 0 AndAlso
                Not String.IsNullOrEmpty(strMessage) AndAlso
                Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo() As String = {}
                Dim ToAddress As String
                For Each Adress In ToList
                    ToAddress = Adress
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ReDim Preserve strsTo(strsTo.Length)
                            strsTo(strsTo.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next

                'ToListCC
                Dim CCAddress() As String = {}
                ' CC entries get the same non-empty check, IsValidEmailAddress test and Trim as To
                ' entries; ToAddress is reused as the scratch variable.
                For Each CC In ToListCC
                    ToAddress = CC
                    If Not String.IsNullOrEmpty(ToAddress) Then
                        If (IsValidEmailAddress(ToAddress)) Then
                            ReDim Preserve CCAddress(CCAddress.Length)
                            CCAddress(CCAddress.Length - 1) = ToAddress.Trim
                        End If
                    End If
                Next
                '/ToListCC

                Dim AttachArray() As String = {}
                If (Not AttachFileList Is Nothing) Then
                    If (AttachFileList.Count > 0) Then
                        For Each attachPath In AttachFileList
                            If Not String.IsNullOrEmpty(attachPath) AndAlso File.Exists(attachPath) Then
                                ReDim Preserve AttachArray(AttachArray.Length)
                                AttachArray(AttachArray.Length - 1) = attachPath
                            End If
                        Next
                    End If
                End If
                SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, AttachArray, EnableSSL, CCAddress)

            Else
                Throw New Exception("Error al enviar email: los parámetros no pueden ser nulos o vacíos")
            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '2018-03-23
    Public Shared Function SendEmailMessage(ByVal SmtpServer As String,
                                            ByVal SmtpPort As Integer,
                                            ByVal SmtpLogin As String,
                                            ByVal SmtpPass As String,
                                            ByVal strFrom As String,
                                            ByVal displayNameFrom As String,
                                            ByVal strTo() As String,
                                            ByVal strSubject As String,
                                            ByVal strMessage As String,
                                            ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean,
                                            ByVal AttachFileList() As String,
                                            ByVal EnableSSL As Boolean,
                                            ByVal strToCC() As String) As Integer

        ' Builds a single message: the first To entry is the only To recipient and every strToCC
        ' entry is added as CC. There is no per-recipient catch here, unlike the 13-argument core,
        ' so any bad address, missing attachment or SMTP error propagates to the caller.
        Try

            If Not String.IsNullOrEmpty(SmtpServer) Then
                If SmtpPort > 0 Then
                    ' strTo(0) needs at least one element: an empty array raises
                    ' IndexOutOfRangeException, which the outer handler rethrows, while a null or
                    ' empty first entry sends nothing and raises no error.
                    If Not String.IsNullOrEmpty(strTo(0)) Then
                        Using MailMessage As New MailMessage(
                                           New MailAddress(strFrom.Trim(), displayNameFrom.Trim()),
                                           New MailAddress(strTo(0).Trim()))

                        For i = 0 To strToCC.Length - 1
                            Dim strCC_i As String = strToCC(i)
                            ' CC entries are parsed without further checks here; a null strToCC or
                            ' an unparsable entry throws before anything is sent.
                            Dim _CC As New MailAddress(strCC_i)
                            MailMessage.CC.Add(_CC)
                        Next

                        ' Same encoding, trimming, no-reply suffix, priority and HTML handling as
                        ' the 13-argument core, so both paths produce identical bodies.
                        MailMessage.BodyEncoding = System.Text.Encoding.Default
                        MailMessage.Subject = strSubject.Trim()
                        MailMessage.Body = strMessage.Trim() & "(*NO RESPONDER: e-mail generado automáticamente.*)"

                        If HighPriority Then MailMessage.Priority = MailPriority.High

                        MailMessage.IsBodyHtml = UseHTML

                        'ATTACHMENTS
                        If Not AttachFileList Is Nothing AndAlso AttachFileList.Length > 0 Then
                            Dim objAttachment As Attachment
                            For Each attachfile As String In AttachFileList
                                If attachfile IsNot Nothing AndAlso attachfile <> String.Empty Then
                                    objAttachment = New Attachment(attachfile)
                                    MailMessage.Attachments.Add(objAttachment)
                                End If
                            Next
                        End If

                        ' One client for the single message, with the same 465 port rule and the
                        ' same rule that credentials need both login and password.
                        Using SmtpClient As New System.Net.Mail.SmtpClient()
                        SmtpClient.Host = SmtpServer
                        If (Not EnableSSL OrElse SmtpPort <> 465) Then SmtpClient.Port = SmtpPort
                        SmtpClient.EnableSsl = EnableSSL

                        If Not String.IsNullOrEmpty(SmtpLogin) AndAlso
                            Not String.IsNullOrEmpty(SmtpPass) Then
                            Dim basicAuth As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                            SmtpClient.Credentials = basicAuth
                        End If

                        SmtpClient.Send(MailMessage)
                        End Using

                        ' Attachment streams are released first, then the outer Using disposes the
                        ' message.
                        MailMessage.Attachments.Dispose()
                        End Using
                    End If
                Else
                    Throw New Exception(String.Format("Error al intentar notificar por email. SmtpPort={0}", SmtpPort.ToString))
                End If
            Else
                Throw New Exception("Error al notificar por email. Falta el parámetro SmtpServer")
            End If

        Catch ex As Exception
            Throw ex

        End Try


    End Function

    ''' <summary>
    ''' Sends one separate message per ReceiverList entry using the same settings. IsValidForSend
    ''' throws rather than returning False, so the If only guards the normal path. With no
    ''' per-recipient catch, a failure on the third of five receivers leaves the first two sent and
    ''' the last two unsent, and the exception reaches the caller.
    ''' </summary>
    Public Function SendEmailMessage(ByVal EmailConfiguration As CLS_EmailSenderInfo) As Integer
        Try
            If IsValidForSend(EmailConfiguration) Then
                With EmailConfiguration
                    For Each email In .ReceiverList
                        Using mailMessage As New MailMessage(
                                               New MailAddress(.Sender, .DisplayName),
                                               New MailAddress(email))
                            mailMessage.BodyEncoding = System.Text.Encoding.Default
                            mailMessage.Subject = .Subject
                            ' Subject and Body are not trimmed here, unlike the array cores; the
                            ' same no-reply notice is appended directly after the body.
                            mailMessage.Body = .Body & "(*NO RESPONDER: e-mail generado automáticamente.*)"

                            If .HighPriority Then mailMessage.Priority = MailPriority.High

                            mailMessage.IsBodyHtml = .UseHtml

                            'ATTACHMENTS
                            If (Not .AttachmentList Is Nothing) AndAlso (.AttachmentList.Count > 0) Then
                                For Each attachfile As String In .AttachmentList
                                    ' Only empty paths are skipped; a path to a missing file makes
                                    ' the Attachment constructor throw, which ends the whole send
                                    ' rather than just this receiver.
                                    If Not String.IsNullOrEmpty(attachfile) Then
                                        mailMessage.Attachments.Add(New Attachment(attachfile))
                                    End If
                                Next
                            End If

                            Using SmtpClient As New SmtpClient()
                            SmtpClient.Host = .SmtpServer
                            ' SSL on port 465 keeps the client's default port, as in the other
                            ' senders; any other combination applies .SmtpPort.
                            If (Not .EnableSSL OrElse .SmtpPort <> 465) Then SmtpClient.Port = .SmtpPort
                            SmtpClient.EnableSsl = .EnableSSL

                            ' IsValidForSend already requires SmtpLogin, so in practice an empty
                            ' SmtpPassword is what decides whether the send is unauthenticated.
                            If Not String.IsNullOrEmpty(.SmtpLogin) AndAlso
                                Not String.IsNullOrEmpty(.SmtpPassword) Then
                                SmtpClient.Credentials = New System.Net.NetworkCredential(.SmtpLogin, .SmtpPassword)
                            End If

                            SmtpClient.Send(mailMessage)
                            End Using
                            ' Releases the attachment file streams before the Using disposes the
                            ' message; the client was already disposed when its Using ended.
                            mailMessage.Attachments.Dispose()
                        End Using
                    Next
                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Sends through the Outlook desktop application over COM interop, so Outlook must be installed
    ''' and the mail leaves through the profile Outlook is using, with no SMTP settings involved.
    ''' The body is always set as HTML, and recipients are joined into Outlook's ';'-separated To
    ''' and CC strings. Any error is rewrapped in a new Exception that keeps only the message text.
    ''' </summary>
    Public Shared Function SendEmailByOutlook(ByVal sSubject As String,
                                            ByVal sBody As String,
                                            ByVal sTo As List(Of String),
                                            ByVal sCC As List(Of String),
                                            ByVal AttachFileList As List(Of String)) As Integer
        Try
            Dim Application As New Microsoft.Office.Interop.Outlook.Application
            Dim Item As Microsoft.Office.Interop.Outlook._MailItem = _
                CType(Application.CreateItem( _
                    Microsoft.Office.Interop.Outlook.OlItemType.olMailItem),  _
                Microsoft.Office.Interop.Outlook._MailItem)
            Item.Subject = sSubject
            Item.HTMLBody = sBody

            If sTo IsNot Nothing Then
                If sTo.Count > 0 Then
                    Dim sTo_ As String
                    For Each _sTo As String In sTo
                        sTo_ = _sTo
                        If IsNothing(Item.To) Then Item.To = sTo_ Else Item.To = String.Format("{0};{1}", Item.To, sTo_)
                    Next
                End If
            End If

            If sCC IsNot Nothing Then
                If sCC.Count > 0 Then
                    Dim sCC_ As String
                    For Each _sCC As String In sCC
                        sCC_ = _sCC
                        If IsNothing(Item.CC) Then Item.CC = sCC_ Else Item.CC = String.Format("{0};{1}", Item.CC, sCC_)
                    Next
                End If
            End If


            If AttachFileList IsNot Nothing Then
                If AttachFileList.Count > 0 Then
                    For Each file In AttachFileList
                        If (file IsNot Nothing AndAlso file <> String.Empty) Then
                            Dim att As String = file
                            ' The file name without extension becomes the attachment's display
                            ' name, so a path ending in report.pdf is shown as report.
                            Dim filename As String = Path.GetFileNameWithoutExtension(file)
                            If (file <> String.Empty) Then
                                ' The position argument is the body length, so the attachment is
                                ' placed at the character position just past the HTML body text;
                                ' Int leaves the integer length unchanged.
                                Dim Pos As Integer = Int(sBody.Length)
                                Item.Attachments.Add(att,  , Pos, filename)
                            End If
                        End If
                    Next
                End If
            End If

            ' Outlook sends the item; a COM failure here or above is caught and rethrown with only
            ' its message.
            Item.Send()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills a CLS_EmailSenderInfo with HTML and SSL forced on and sends it through the instance
    ''' SendEmailMessage. CC addresses are appended to the same ReceiverList as the To addresses, so
    ''' each CC recipient gets a separate copy as a direct To recipient. Errors come back as a new
    ''' Exception carrying only the original message.
    ''' </summary>
    Public Shared Function SendEmailBySendGrid(ByVal SmtpServer As String,
                                            ByVal SmtpPort As Integer,
                                            ByVal SmtpLogin As String,
                                            ByVal SmtpPass As String,
                                            ByVal sSubject As String,
                                            ByVal sBody As String,
                                            ByVal sFrom As String,
                                            ByVal sFromName As String,
                                            ByVal sTo As List(Of String),
                                            ByVal sCC As List(Of String),
                                            ByVal AttachFileList As List(Of String))
        Try
            ' An instance is needed because the CLS_EmailSenderInfo overload and IsValidForSend
            ' are not Shared.
            Dim cls As New CLS_Email
            Dim ema As New CLS_EmailSenderInfo

            ema.SmtpServer = SmtpServer
            ema.SmtpPort = SmtpPort
            ema.SmtpLogin = SmtpLogin
            ema.SmtpPassword = SmtpPass

            ' sFrom, sFromName and sBody are trimmed, so Nothing in any of them throws
            ' NullReferenceException here, which the caller sees as a plain Exception with that
            ' message; sSubject is used untrimmed.
            ema.Sender = sFrom.Trim()
            ema.Subject = sSubject
            ema.UseHtml = True
            ema.Body = sBody.Trim()
            ema.DisplayName = sFromName.Trim
            ' With SSL forced on, a port of 465 would leave the client on its default port, so
            ' callers pass a STARTTLS port such as the 587 in LorvavexSmtpPort.
            ema.EnableSSL = True


            Dim AttachArray As New Specialized.StringCollection
            If (Not AttachFileList Is Nothing) Then
                If (AttachFileList.Count > 0) Then
                    For Each file In AttachFileList
                        ' Attachment paths are checked only for emptiness; a path that does not
                        ' exist is kept and makes the send loop throw when it builds the
                        ' Attachment.
                        If (file IsNot Nothing AndAlso file <> String.Empty) Then AttachArray.Add(file)
                    Next
                End If
            End If
            ema.AttachmentList = AttachArray


            Dim To_ As New Specialized.StringCollection
            For Each t In sTo
                ' Trim on a Nothing entry throws, so every entry must be non-null, and sTo and sCC
                ' themselves must not be Nothing because For Each reads them directly; empty
                ' strings are kept and fail later when MailAddress parses them.
                To_.Add(t.Trim)
            Next

            For Each t In sCC
                To_.Add(t.Trim)
            Next

            ema.ReceiverList = To_

            ' IsValidForSend runs first inside this call, so an empty server, a port of zero or
            ' less, an empty login, no receivers or an empty sender raises a validation exception
            ' that is rewrapped below.
            cls.SendEmailMessage(ema)


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reports the first problem found by throwing an Exception with a Spanish message and never
    ''' returns False, so True is the only value it can return. Checks run in order: null object,
    ''' server, port greater than 0, login, at least one receiver, sender. SmtpPassword, Subject,
    ''' Body and the attachments are not checked.
    ''' </summary>
    Public Function IsValidForSend(ByVal EmailConfiguration As CLS_EmailSenderInfo) As Boolean
        If EmailConfiguration Is Nothing Then Throw New Exception("La configuración de correo no puede ser nula")
        With EmailConfiguration
            If String.IsNullOrEmpty(.SmtpServer) Then Throw New Exception("Se debe configurar un servidor para enviar correo")
            If .SmtpPort <= 0 Then Throw New Exception("El puerto del servidor para enviar correo es inválido")
            If String.IsNullOrEmpty(.SmtpLogin) Then Throw New Exception("El servidor para correo de correo requiere un login para envío")
            If (.ReceiverList Is Nothing) OrElse (.ReceiverList.Count <= 0) Then Throw New Exception("Debe especificar al menos un receptor")
            If String.IsNullOrEmpty(.Sender) Then Throw New Exception("Debe indicar el remitente del mensaje")
        End With

        Return True
    End Function

    Public Shared Function IsValidEmailAddress(ByVal EmailAddress As String) As Boolean
        Dim strRegextoTest As String = "^(?:[a-z0-9!#$%&'*+/=?^_{|}~-]+(?:\.[a-z0-9!#$%&'*+/=?^_{|}~-]+)*|" +
          """(?:[\x01-\x08\x0b\x0c\x0e-\x1f\x21\x23-\x5b\x5d-\x7f]|\\[\x01-\x09\x0b\x0c\x0e-\x7f])*"")@" +
          "(?:(?:[a-z0-9](?:[a-z0-9-]*[a-z0-9])?\.)+[a-z0-9](?:[a-z0-9-]*[a-z0-9])?|\[(?:(?:(2(5[0-5]|[0-4][0-9])" +
          "|1[0-9][0-9]|[1-9]?[0-9]))\.){3}(?:(2(5[0-5]|[0-4][0-9])|1[0-9][0-9]|[1-9]?[0-9])|[a-z0-9-]*[a-z0-9]:" +
          "(?:[\x01-\x08\x0b\x0c\x0e-\x1f\x21-\x5a\x53-\x7f]|\\[\x01-\x09\x0b\x0c\x0e-\x7f])+)\])$"

        Try
            ' Splitting on ';' lets one string carry several addresses; an input without ';'
            ' yields a one-element array holding the whole string.
            Dim Emails As String() = EmailAddress.Split(";"c)

            If Not Emails Is Nothing Then
                If Emails.Length > 0 Then
                    For Each Mail As String In Emails
                        If Not String.IsNullOrEmpty(Mail) AndAlso Not String.IsNullOrEmpty(Mail.Trim) Then
                            ' The classes are lowercase only; IgnoreCase lets capital letters
                            ' match them as well.
                            If Not Regex.Match(Mail.Trim, strRegextoTest, RegexOptions.IgnoreCase).Success Then
                                Return False
                            End If
                        End If
                    Next
                End If
            End If

            Return True
        Catch ex As Exception
            ' Validation errors are written to the console before being rethrown, so they stay
            ' visible even if the caller discards the exception.
            Console.WriteLine(String.Format("Error al intentar validar la dirección de correo electrónico. Error devuelto: {0}", ex.Message))
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Opens the machine's default mail handler by launching a mailto: URI through Process.Start.
    ''' It returns True whenever the launch does not throw. Any failure is written to the console
    ''' and rethrown as a new Exception whose message has a Spanish prefix.
    ''' </summary>
    Public Shared Function PerformMailTo(ByVal EmailAddress As String,
                                         Optional ByVal Subject As String = "",
                                         Optional ByVal Body As String = "") As Boolean

        Try
            Dim retorno As Boolean = True
            Dim strLink As String = EmailAddress

            If LCase(Microsoft.VisualBasic.Left(strLink, 7)) <> "mailto:" Then strLink = String.Format("mailto:{0}", strLink)
            If Subject <> String.Empty Then strLink = strLink & "?subject=" & Uri.EscapeDataString(Subject)
            If Body <> String.Empty Then
                ' '?' opens the query when only a body is given, and '&' joins the body to an
                ' existing subject parameter, so the URI always has exactly one '?'.
                strLink = strLink & IIf(Subject = String.Empty, "?", "&")
                strLink = String.Format("{0}body={1}", strLink, Uri.EscapeDataString(Body))
            End If

            ' Launching a bare URI relies on the shell resolving the mailto scheme to the
            ' registered handler; if none is registered, Process.Start throws and the handler
            ' below wraps the error.
            System.Diagnostics.Process.Start(strLink)

            Return retorno
        Catch ex As Exception
            Dim strError As String = String.Format("Error al abrir cliente de correo automático: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

End Class
End Namespace
