' Business wrapper that owns one data-layer message object and forwards most reads, counts and
' deletes to it unchanged. ConnectionString is stored on that object, so it must be set before any
' call reaches the database, and SendNotificationEmail hands the same string to the user lookup.
' Save runs ConfigurationIsValid first, then inserts or updates depending on Id. For new messages
' needing read confirmation, it writes the generated Id back with a second update. Validation
' failures surface as exceptions whose text starts with a braced field tag, never as a False
' result.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Namespace ABCP.BusinessLayer
    Public Class CLS_Message
        ''' <summary>
        ''' The single data-access instance shared by every method; the ConnectionString property
        ''' reads and writes it directly.
        ''' </summary>
        Private objDAC As New DataLayer.CLS_Message
        Property ConnectionString As String
            Get
                Return objDAC.ConnectionString
            End Get
            Set(value As String)
                objDAC.ConnectionString = value
            End Set
        End Property
        Public Function GetNewMessageCount(UserId As Integer) As Integer
            Return objDAC.GetNewMessageCount(UserId)
        End Function
        Public Function GetNewFlagsCount(UserId As Integer) As Integer
            Return objDAC.GetNewFlagsCount(UserId)
        End Function
        Public Function GetNewFlags(UserId As Integer) As List(Of CLS_MessageInfo)
            Return objDAC.GetNewFlags(UserId)
        End Function
        Public Function GetMessage(Id As Integer) As CLS_MessageInfo
            Return objDAC.GetMessage(Id)
        End Function
        Public Function GetAllMessageByUser(UserId As Integer) As DataTable
            Return objDAC.GetAllMessageByUser(UserId)
        End Function
        Public Function GetAllFlagsByUser(UserId As Integer) As DataTable
            Return objDAC.GetAllFlagsByUser(UserId)
        End Function
        ''' <summary>
        ''' Returns the new or existing Id. If the insert yields zero or less, no branch returns, so
        ''' the result is the Integer default 0 and no exception is raised.
        ''' </summary>
        Public Function Save(MessageInfo As CLS_MessageInfo) As Integer
            If Not MessageInfo Is Nothing Then
                If ConfigurationIsValid(MessageInfo) Then
                    ' Id 0 marks an unsaved message; any other value is treated as an existing row
                    ' and updated.
                    If MessageInfo.Id = 0 Then
                        Dim Id = objDAC.Insert(MessageInfo)
                        If Id > 0 Then
                            ' The confirmation reference needs the row's own Id, which exists only
                            ' after the insert, hence the second Update: an insert returning 42
                            ' sets both Id and IdConfirmationMessage to 42 and persists them.
                            If MessageInfo.NeedReadConfirmation Then
                                MessageInfo.Id = Id
                                MessageInfo.IdConfirmationMessage = Id
                                objDAC.Update(MessageInfo)
                            End If
                            Return Id
                        End If
                    Else
                        objDAC.Update(MessageInfo)
                        Return MessageInfo.Id
                    End If
                End If
            Else
                Throw New Exception("{Nothing}, Crear una instancia de {MessageInfo} antes de usarla.")
            End If
        End Function

        ''' <summary>
        ''' Null arguments throw before any lookup. True is returned only when the destination user
        ''' exists, has a valid address and has UseMail set; every other path ends without a Return
        ''' and yields False.
        ''' </summary>
        Public Function SendNotificationEmail(FlagInfo As CLS_MessageInfo, EstuderConfigurationInfo As CLS_EstuderConfigurationInfo) As Boolean
            If FlagInfo Is Nothing Then
                Throw New ArgumentNullException("FlagInfo, Flag info instance is null.")
            End If
            If EstuderConfigurationInfo Is Nothing Then
                Throw New Exception("FlagInfo, Flag info instance is null.")
            End If
            If FlagInfo.DestinationId > 0 Then
                ' A user business object is built per call with this instance's connection string,
                ' so the user lookup and the message data use the same database.
                Dim objUserDAC = New BusinessLayer.CLS_User() With {.ConnectionString = ConnectionString}
                Dim objDestination = objUserDAC.GetEntityObject(FlagInfo.DestinationId)
                If Not objDestination Is Nothing Then
                    If CLS_Email.IsValidEmailAddress(objDestination.Email) AndAlso objDestination.UseMail Then
                        ' SmtpLogin is passed twice, so the configured login fills both of those
                        ' argument positions.
                        CLS_Email.SendNotificationEmail(EstuderConfigurationInfo.SmtpServer, EstuderConfigurationInfo.SmtpPort, EstuderConfigurationInfo.SmtpLogin, EstuderConfigurationInfo.SmtpPass, EstuderConfigurationInfo.SmtpSSL, EstuderConfigurationInfo.SmtpLogin, objDestination.Email, FlagInfo.ScheduleCode, FlagInfo.Asunto, FlagInfo.Message, FlagInfo.InitialDate, FlagInfo.FinalDate, FlagInfo.Ubicacion)
                        Return True
                    End If
                End If
            End If

        End Function
        Public Function FindBy(MessageInfo As CLS_MessageInfo) As List(Of CLS_MessageInfo)
            Return objDAC.FindBy(MessageInfo)
        End Function
        ''' <summary>
        ''' Either returns True or throws; it never returns False. Each exception raised inside is
        ''' caught, printed to the console and rethrown as a new Exception with a period appended.
        ''' For example, "{Asunto}, Es necesario introducir un asunto." reaches the caller ending in
        ''' "..", without the original as inner exception.
        ''' </summary>
        Public Function ConfigurationIsValid(MessageInfo As CLS_MessageInfo) As Boolean
            Try
                If Not MessageInfo Is Nothing Then
                    With MessageInfo
                        If .DestinationId <= 0 Then
                            Throw New Exception("{Destination}, Es necesario seleccionar el usuario destino.")
                        End If
                        ' Messages must have HTMLField and Asunto; every other type, Flag
                        ' included, needs only the plain Message text.
                        If .MessageType = CLS_MessageInfo.eMessageType.Message Then
                            If String.IsNullOrEmpty(.HTMLField) Then
                                Throw New Exception("{Mensaje}, Es necesario introducir un mensaje.")
                            End If
                            If String.IsNullOrEmpty(.Asunto) Then
                                Throw New Exception("{Asunto}, Es necesario introducir un asunto.")
                            End If
                        Else
                            If String.IsNullOrEmpty(.Message) Then
                                Throw New Exception("{Mensaje}, Es necesario introducir un mensaje.")
                            End If
                        End If
                        If .SenderId <= 0 Then
                            Throw New Exception("{Sender}, Es necesario introducir el identificador del usuario remitente.")
                        End If
                        If String.IsNullOrEmpty(.SenderName) Then
                            Throw New Exception("{Sender}, Es necesario introducir el nombre del usuario remitente.")
                        End If
                        ' For flags, dates before 1 January 1950 count as not entered, which also
                        ' catches an unset DateTime default.
                        If .MessageType = CLS_MessageInfo.eMessageType.Flag Then
                            If DateTime.Compare(.InitialDate, New DateTime(1950, 1, 1)) < 0 Then
                                Throw New Exception("{InitialDate}, Es necesario introducir una fecha inicial.")
                            End If
                            If DateTime.Compare(.FinalDate, New DateTime(1950, 1, 1)) < 0 Then
                                Throw New Exception("{FinalDate}, Es necesario introducir una fecha final.")
                            End If
                            ' An end before the start is replaced rather than rejected: start
                            ' 10:00 and end 09:00 give an end of 10:30.
                            If DateTime.Compare(.InitialDate, .FinalDate) > 0 Then
                                .FinalDate = .InitialDate.AddMinutes(30)
                            End If
                        End If
                        Return True
                    End With
                Else
                    Throw New Exception("{Nothing}, Crear una instancia de {MessageInfo} antes de usarla.")
                End If
            Catch ex As Exception
                Dim strMessage As String = String.Format("{0}.", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function
        Public Function Delete(MessageId As Integer) As Integer
            Return objDAC.Delete(MessageId)
        End Function
        Public Function GetFlagsByUser(UserId As Integer) As List(Of CLS_MessageInfo)
            Return objDAC.GetFlagsByUser(UserId)
        End Function
        Public Function GetAllSendedMessageByUser(SenderId As Integer) As DataTable
            Return objDAC.GetAllSendedMessageByUser(SenderId)
        End Function

        Public Function SetNotReaded(Id As Integer) As Integer
            Return objDAC.SetNotReaded(Id)
        End Function

        Public Sub DeleteAllMessage()
            objDAC.DeleteAllMessage()
        End Sub

        Public Function DeleteSendedMail(Id As Integer) As Integer
            Return objDAC.DeleteSendedMail(Id)
        End Function

        ''' <summary>
        ''' SmtpPort arrives as text and goes through CInt, so a non-numeric port throws. Any
        ''' failure is rethrown as a new Exception carrying only the message text, and True means
        ''' only that the send call finished.
        ''' </summary>
        Public Function SendByMail(SmtpServer As String, SmtpPort As String, SmtpLogin As String, SmtpPass As String, StrFrom As String, DisplayNameFrom As String, StrTo As List(Of String), StrSubject As String, StrMessage As String, HighPriority As Boolean, UseHTML As Boolean, AttachFileList As List(Of String), EnableSSL As Boolean) As Boolean
            Try
                CLS_Email.SendEmailMessage(SmtpServer, CInt(SmtpPort), SmtpLogin, SmtpPass, StrFrom, DisplayNameFrom, StrTo, StrSubject, StrMessage, HighPriority, UseHTML, AttachFileList, EnableSSL)
                Return True
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class
End Namespace
