' Sends the email notifications for invoice cancellation requests and records supplier
' cancellation answers, with each request identified by its UUID. Each Notificar method follows
' the same path. It reads the general configuration through CLS_CONFIG99 and checks the SMTP
' settings. It builds a recipient list from semicolon-separated addresses and loads a stored email
' template. It then substitutes placeholders and sends through CLS_Email.SendEmailMessage.
' GetPlantilla and GetPlantillaCancelacion produce the HTML blocks that go into those templates.
' ReponderSolicitudesCancelacion and ReponderSolicitudes feed requests to ReponderSolicitud, which
' repoints the global database connections per RFC through LoadXMLConfig, LoadConfigurationByRFC
' and ChangeConfig99Connection. Progress and errors are reported as events on a
' CLS_BackgroundCallBack, and notification failures are rethrown wrapped in
' Literales.ErrorEnviarCorreoMasivo.
Imports System.Threading.Tasks
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace BusinessLayer
Partial Public Class CLS_Cancelacion_BAL
    ''' <summary>
    ''' Only the two summary methods read this list, and only to choose which sentence replaces
    ''' Literales.UUIDs. A non-null, non-empty list gives Se_consultaron_las_siguientes_e, and
    ''' anything else gives No_se_consultaron_nuevas_Cancel. The UUIDs themselves are never printed
    ''' by this class.
    ''' </summary>
    Public Property LastConsultedUUIDs As List(Of String)

    ''' <summary>
    ''' These are template names passed to CLS_EmailTemplate.GetEmailTemplate.
    ''' PlantillaDeCorreoConDisenAceptacion and PlantillaDeCorreoConDiseñoAceptacion hold the same
    ''' string, so either constant loads the same stored template.
    ''' </summary>
    Public Structure EmailTemplateNames
        ''' <summary>
        ''' A Visual Basic Structure must declare at least one instance member variable. This
        ''' private field supplies it, since constants alone do not count.
        ''' </summary>
        Private _reservado As Integer
        Public Const PlantillaDeCorreoConDisenoConsulta As String = "PlantillaDeConsultaDeCancelaciones"
        Public Const PlantillaDeCorreoConDisenAceptacion As String = "PlantillaDeAceptacionDeCancelaciones"
        Public Const SolicitudCancelacionFacturas As String = "SolicitudCancelacionFacturas"
        Public Const ConsultaCancelacionFacturas As String = "ConsultaCancelacionFacturas"
        Public Const AceptarCancelacionDeProveedor As String = "AceptarCancelacionDeProveedor"
        Public Const RechazarCancelacionDeProveedor As String = "RechazarCancelacionDeProveedor"
        Public Const PlantillaDeCorreoConDiseñoAceptacion As String = "PlantillaDeAceptacionDeCancelaciones"
        Public Const PlantillaDeCorreoConDiseñoRechazo As String = "PlantillaDeRechazoDeCancelaciones"

    End Structure


#Region "Definir emails de los responsables de error y cancelaciones"

    ''' <summary>
    ''' Emails the addresses in AdministratorEmail about an error code. A null or empty codError
    ''' returns False before anything is read. Otherwise the method returns True once
    ''' SendEmailMessage returns. Any failure, including a missing configuration, template or
    ''' recipient, is rethrown as a new exception that carries only the original message.
    ''' </summary>
    Public Function NotificarErrorAdministradores(codError As String) As Boolean
        Try
            If String.IsNullOrEmpty(codError) Then
                Return False
            End If

            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            ' GetConfig's result replaces the freshly created instance, so this Nothing check is
            ' what guards every later use of config99Info.
            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                ' Under the license serial matched by the enclosing If, a blank SmtpPass is
                ' accepted, and only the server, a port above zero and the login are required.
                ' Every other serial also needs a non-blank password in the Else branch.
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    ' The password is blanked on the object returned by GetConfig just before the
                    ' exception is raised.
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If
            Dim emails As New List(Of String)
            ' AdministratorEmail may hold several addresses separated by Literales.Punto_y_coma.
            ' Empty pieces are dropped by the split, and blank or invalid ones by the checks
            ' below. For example, a valid address, an empty piece and a malformed address leave a
            ' list of one. A null AdministratorEmail throws here and ends in the catch.
            Dim aux = config99Info.AdministratorEmail.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            ' Having no usable recipient is raised as an exception rather than returned as False,
            ' so callers cannot tell it apart from an SMTP failure except by its message.
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If


            'Declarar variables del email
            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            ' The template supplies the sender address and display name. Its subject and body are
            ' overwritten right after.
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate("PlantillaDeConsultaDeCancelaciones")

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: PlantillaDeConsultaDeCancelaciones")

            emailTemplate.Subject = "Error al consultar cancelaciones"

            ' Because the body becomes this fixed sentence, the Replace calls below change only
            ' placeholders that occur in the sentence itself.
            emailTemplate.Body = "Han ocurrido errores al consultar cancelaciones"
            'Plantillas
            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()

            Dim UUIDList As String = Literales.No_hay_peticiones_de_cancelacion
            ' GetCompaniaInfo is read for the company name. A Nothing result makes .RazonSocial
            ' throw, which lands in the catch below.
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, UUIDList)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            emailTemplate.Body = emailTemplate.Body.Replace("@ErrorMessage", Literales.Detalles_del_error)
            ' The caller's codError goes into the Literales.Codigo_de_error placeholder, the only
            ' place the error code appears.
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Codigo_de_error, codError)

            ' The method returns True only after SendEmailMessage completes without throwing. An
            ' empty body returns False without sending.
            If Not String.IsNullOrEmpty(emailTemplate.Body) Then
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

                Return True

            End If

            Return False

        Catch ex As Exception
            ' Every exception, including those thrown on purpose above, is rewrapped with
            ' Literales.ErrorEnviarCorreoMasivo. Only ex.Message survives, not the stack trace or
            ' inner exception.
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow as NotificarErrorAdministradores, but the recipients come from
    ''' emailCancelanet and there is no early return. A null emailCancelanet throws on Split and is
    ''' rewrapped, and a string with no valid address fails the recipient check.
    ''' </summary>
    Public Function NotificarErrorResponsables(emailCancelanet As String) As Boolean
        Try

            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If
            Dim emails As New List(Of String)
            Dim aux = emailCancelanet.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If


            'Declarar variables del email
            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate("PlantillaDeConsultaDeCancelaciones")

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: PlantillaDeConsultaDeCancelaciones")

            emailTemplate.Subject = "Error al consultar"

            emailTemplate.Body = "Han ocurrido errores al consultar las facturas con peticiones de cancelación"
            'Plantillas
            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()

            ' UUID_Cancelaciones_Lista receives the Error_al_cancelar_cantidad_de_facturas text
            ' here, not a list of UUIDs.
            Dim UUIDList As String = Literales.Error_al_cancelar_cantidad_de_facturas
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, UUIDList)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            ' "@ErrorMessage" receives a fixed detail text with a "Details: " prefix. This variant
            ' fills no error-code placeholder.
            emailTemplate.Body = emailTemplate.Body.Replace("@ErrorMessage", "Details: " + Literales.Error_Al_Cancelar_Facturas__No_fueron_encontradas)

            If Not String.IsNullOrEmpty(emailTemplate.Body) Then
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

                Return True

            End If

            Return False

        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Sends the stored summary template to the semicolon-separated addresses in CancelacionInfo,
    ''' with dt rendered as HTML by GetPlantilla. Unlike the error notices, the template's own
    ''' subject and body are kept, and only their placeholders change.
    ''' ReponderSolicitudesCancelacion calls this once per processed row, passing a one-row table.
    ''' </summary>
    Public Function NotificarResumenCancelacionResponsables(CancelacionInfo As String, dt As DataTable) As Boolean
        Try

            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If
            Dim emails As New List(Of String)
            Dim aux = CancelacionInfo.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If

            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate("PlantillaDeConsultaDeCancelaciones")

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: PlantillaDeConsultaDeCancelaciones")

            'Plantillas
            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            ' str carries the sentence chosen from LastConsultedUUIDs into the Literales.UUIDs
            ' placeholder.
            Dim str As String = String.Empty
            Dim UUIDList As String = Literales.Error_al_cancelar_cantidad_de_facturas

            If LastConsultedUUIDs IsNot Nothing AndAlso LastConsultedUUIDs.Count > 0 Then
                str = Literales.Se_consultaron_las_siguientes_e
            Else
                str = Literales.No_se_consultaron_nuevas_Cancel
            End If


            emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, UUIDList)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUIDs, str)
            ' GetPlantilla runs even if the body has no Literales.Table placeholder. A row it
            ' cannot render, such as an EstatusCancelacion text that is not an enum name,
            ' therefore still makes the whole send fail.
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Table, GetPlantilla(dt))

            If Not String.IsNullOrEmpty(emailTemplate.Body) Then
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

                Return True

            End If

            Return False
        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function

#Region "PLANTILLAS HTML"
    ''' <summary>
    ''' Administrator counterpart of NotificarResumenCancelacionResponsables. Recipients come from
    ''' AdministratorEmail, and UUID_Cancelaciones_Lista receives No_hay_peticiones_de_cancelacion
    ''' instead of the error-count text.
    ''' </summary>
    Public Function NotificarResumenCancelacionAdministrador(dt As DataTable) As Boolean
        Try


            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If


            Dim emails As New List(Of String)
            Dim aux = config99Info.AdministratorEmail.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If

            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate("PlantillaDeConsultaDeCancelaciones")

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: PlantillaDeConsultaDeCancelaciones")

            'Plantillas
            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            Dim str As String = String.Empty
            Dim UUIDList As String = Literales.No_hay_peticiones_de_cancelacion
            ' Same choice as in the responsables summary: any non-empty LastConsultedUUIDs selects
            ' the "consulted" sentence.
            If LastConsultedUUIDs IsNot Nothing AndAlso LastConsultedUUIDs.Count > 0 Then
                str = Literales.Se_consultaron_las_siguientes_e
            Else
                str = Literales.No_se_consultaron_nuevas_Cancel
            End If


            emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, UUIDList)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUIDs, str)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Table, GetPlantilla(dt))


            If Not String.IsNullOrEmpty(emailTemplate.Body) Then
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

                Return True

            End If

            Return False

        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Mails the issuer addresses in CancelacionInfo.EmailEmisor about one request. It uses the
    ''' SolicitudCancelacionFacturas template when IsDecline is True and
    ''' AceptarCancelacionDeProveedor otherwise. There is no empty-body check, so it returns True
    ''' whenever SendEmailMessage returns.
    ''' </summary>
    Public Function NotificarRespuestaAProveedor(CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, Comments As String) As Boolean
        Try


            ' The null check comes before any configuration read, so a missing request fails
            ' without touching SMTP settings.
            If CancelacionInfo Is Nothing Then Throw New Exception("No ha sido posible obtener la solicitud de cancelación")

            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If


            Dim emails As New List(Of String)
            Dim aux = CancelacionInfo.EmailEmisor.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If

            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            ' The same If expression is repeated in the error text below, so a failed lookup names
            ' the template that was actually requested.
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate(If(IsDecline, EmailTemplateNames.SolicitudCancelacionFacturas, EmailTemplateNames.AceptarCancelacionDeProveedor))

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: {If(IsDecline, EmailTemplateNames.SolicitudCancelacionFacturas, EmailTemplateNames.AceptarCancelacionDeProveedor)}")

            'Cambiar variables
            emailTemplate.Body = emailTemplate.Body.Replace("@UUID", CancelacionInfo.UUID)
            ' "@RFCEmisor" must be replaced before "@RFC". "@RFC" is a prefix of "@RFCEmisor", so
            ' swapping the two lines would turn "@RFCEmisor" into the receptor RFC followed by the
            ' text "Emisor".
            emailTemplate.Body = emailTemplate.Body.Replace("@RFCEmisor", CancelacionInfo.RFCEmisor)
            emailTemplate.Body = emailTemplate.Body.Replace("@RFC", CancelacionInfo.RFCReceptor)
            emailTemplate.Body = emailTemplate.Body.Replace("@MONTO", CancelacionInfo.FechaEmision)
            ' "c2" formats with the current culture's currency settings. For example, 1234.5
            ' becomes 1,234.50 with that culture's symbol and separators.
            emailTemplate.Body = emailTemplate.Body.Replace("@TOTAL", CancelacionInfo.Total.ToString("c2"))
            emailTemplate.Body = emailTemplate.Body.Replace("@FECHA", CancelacionInfo.FechaCancelacion)
            emailTemplate.Body = emailTemplate.Body.Replace("@Comentarios", Comments)

            ' Only "@RFC" is replaced in the subject, with the receptor RFC.
            emailTemplate.Subject = emailTemplate.Subject.Replace("@RFC", CancelacionInfo.RFCReceptor)

            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' HTML-design version for one request. IsDecline selects the rejection design template, and
    ''' False selects the acceptance design. The Literales.Table placeholder receives
    ''' GetPlantillaCancelacion for this request, and Comments fills the
    ''' Literales.Cancelacion_de_las_facturas placeholder. ReponderSolicitud calls it with IsDecline
    ''' False and the request's MotivoCancelacion as Comments.
    ''' </summary>
    Public Function NotificarRespuestaAProveedorPlantilla(CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, Comments As String) As Boolean
        Try
            ' This fixed sentence is what replaces Literales.UUID_Cancelaciones_Lista below. It is
            ' never used as an address.
            Dim emailDefinido = "No ha sido posible determinar el email del emisor"
            If CancelacionInfo Is Nothing Then Throw New Exception("No ha sido posible obtener la solicitud de cancelación")
            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If


            Dim emails As New List(Of String)
            ' When reached from ReponderSolicitud, EmailEmisor already has motivo and the
            ' configured AdminEmail appended, so all of those addresses receive the same message.
            Dim aux = CancelacionInfo.EmailEmisor.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
            For Each correo In aux
                If Not String.IsNullOrWhiteSpace(correo) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                        emails.Add(correo)
                    End If
                End If
            Next
            If emails.Count <= 0 Then
                Throw New Exception("No ha sido posible determinar el email de envio...")
            End If

            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate(If(IsDecline, EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo, EmailTemplateNames.PlantillaDeCorreoConDisenAceptacion))

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: {If(IsDecline, EmailTemplateNames.SolicitudCancelacionFacturas, EmailTemplateNames.AceptarCancelacionDeProveedor)}")

            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()

            emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, emailDefinido)
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            ' The single-request overload of GetPlantillaCancelacion is used here. Its exceptions
            ' come back wrapped twice, first by that method and then by the catch below.
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Table, GetPlantillaCancelacion(CancelacionInfo))
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Cancelacion_de_las_facturas, Comments)
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Sends one combined email for several requests. The recipients are the union of every
    ''' request's EmailEmisor, and the table placeholder receives one block per request from the
    ''' list overload of GetPlantillaCancelacion. Aceptar False selects the rejection design
    ''' template and True the acceptance one. A null or empty list throws before the configuration
    ''' is read.
    ''' </summary>
    Public Function NotificarRespuestaMultipleAProveedorPlantilla(CancelacionesInfo As List(Of CLS_FacturasCancelacion_Info), Aceptar As Boolean) As Boolean
        Try
            Dim emailDefinido = "No ha sido posible determinar el email del emisor"
            If CancelacionesInfo Is Nothing OrElse CancelacionesInfo.Count <= 0 Then Throw New Exception("No ha sido posible obtener la solicitud de cancelación")
            Dim config99Info As New CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim config99Bal As New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99()
            config99Info = config99Bal.GetConfig()

            If config99Info Is Nothing Then Throw New Exception("No ha sido posible obtener la configuración general...")
            'Validar el servidor de correo
            If PROCNASA.[GLOBAL].CONFIG.LicenseSerial = "LICENSE_SERIAL_PLACEHOLDER" Then
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) Then
                    config99Info.SmtpPass = String.Empty
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            Else
                If String.IsNullOrWhiteSpace(config99Info.SmtpServer) OrElse config99Info.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(config99Info.SmtpLogin) OrElse String.IsNullOrWhiteSpace(config99Info.SmtpPass) Then
                    Throw New Exception(Literales.M10PorFavorValidarEnvioComuniqueAdministradorDefinidoConfiguracion())
                End If
            End If

            Dim emailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
            Dim _EmailTemplateBAL_PROV As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
            emailTemplate = _EmailTemplateBAL_PROV.GetEmailTemplate(If(Aceptar = False, EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo, EmailTemplateNames.PlantillaDeCorreoConDisenAceptacion))

            If emailTemplate Is Nothing Then Throw New Exception($"Error al consultar la plantilla de correo: {If(Aceptar = False, EmailTemplateNames.SolicitudCancelacionFacturas, EmailTemplateNames.AceptarCancelacionDeProveedor)}")

            Dim _CompaniasBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()

            ' The HTML is built before recipients are gathered, so a request that cannot be
            ' rendered stops the send before any address is collected.
            Dim PlantillaHTML As String = GetPlantillaCancelacion(CancelacionesInfo)
            Dim emails As New List(Of String)

            For Each item In CancelacionesInfo
                ' A request with a null EmailEmisor throws here, and the whole combined email is
                ' abandoned.
                Dim aux = item.EmailEmisor.Split({Literales.Punto_y_coma}, StringSplitOptions.RemoveEmptyEntries)
                For Each correo In aux
                    If Not String.IsNullOrWhiteSpace(correo) Then
                        If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(correo) Then
                            ' Duplicates are detected with the VB = operator, so an address shared
                            ' by several requests receives one message.
                            If Not emails.Exists(Function(x) x = correo) Then
                                emails.Add(correo)
                            End If
                        End If
                    End If
                Next

                ' These replacements run once per request. After the first pass the placeholders
                ' are gone and later passes change nothing, so the result equals doing them once.
                emailTemplate.Body = emailTemplate.Body.Replace(Literales.RazonSocial, _CompaniasBAL.GetCompaniaInfo().RazonSocial)
                emailTemplate.Body = emailTemplate.Body.Replace(Literales.fecha, FormatDateTime(Date.Now, DateFormat.LongDate))
                emailTemplate.Body = emailTemplate.Body.Replace(Literales.UUID_Cancelaciones_Lista, emailDefinido)
            Next
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Hora_Actual, Date.Now.ToLongTimeString())
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Table, PlantillaHTML)
            ' The comments placeholder gets a fixed phrase. Each request's own reason appears
            ' inside the table from GetPlantillaCancelacion.
            emailTemplate.Body = emailTemplate.Body.Replace(Literales.Cancelacion_de_las_facturas, "Cancelacion de las facturas")
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(
                config99Info.SmtpServer, config99Info.SmtpPort, config99Info.SmtpLogin, config99Info.SmtpPass, emailTemplate.EmailSender,
                emailTemplate.DisplayName, emails, emailTemplate.Subject, emailTemplate.Body, False, True, Nothing, config99Info.SmtpSSL)

            Return True

        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnviarCorreoMasivo, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Renders each DataTable row as a block of labelled fields between fixed HTML head and closing
    ''' literals. The columns read must exist, as they do in the table from
    ''' ConfiguracionTablaComprobantes. A missing column, a Total that cannot convert to Double, or
    ''' an unknown status throws and is rewrapped with
    ''' Error_al_consultar_la_plantilla_para_notificaciones. An empty table yields only the page
    ''' skeleton.
    ''' </summary>
    Public Function GetPlantilla(dt As DataTable) As String
        Try
            Dim _plantilla As New Text.StringBuilder
            Dim dr As DataRow
            Dim estatus As String
            Dim fechaString As Date
            _plantilla.AppendLine(Literales.DocType_html_PUBLIC_Trans)
            _plantilla.AppendLine(Literales.html_xmlns_http_www_w3_org_1999_xhtml_xml_lang_es)
            _plantilla.AppendLine(Literales.head)
            _plantilla.AppendLine(Literales.h3)
            _plantilla.AppendLine(Literales.meta_content_text_html_charset_utf_8)
            _plantilla.AppendLine(Literales.title & "Facturas con peticiones de cancelacion" & Literales.title_t_title)
            _plantilla.AppendLine(Literales._style)
            _plantilla.AppendLine(Literales._head)
            _plantilla.AppendLine(Literales.body)

            For Each dr In dt.Rows
                ' A blank FechaEmision prints as empty. Otherwise the text is parsed by CDate with
                ' the current culture and shown as a short date, so text in an unparseable format
                ' throws.
                If String.IsNullOrWhiteSpace(dr(Literales.FechaEmision).ToString()) Then
                    estatus = String.Empty
                Else
                    fechaString = CDate(dr(Literales.FechaEmision).ToString())
                    estatus = fechaString.ToShortDateString().ToString()
                End If
                _plantilla.AppendLine(Literales.tr & Literales.td)
                ' In ConfiguracionTablaComprobantes tables, Total is stored as text. Assigning it
                ' to Double relies on implicit conversion, so DBNull or non-numeric text throws.
                Dim Monto As Double = dr(Literales.Total)

                ' Text fields go through HtmlEncode so characters such as & or < in a company name
                ' do not break the markup. The amount and date are produced by this code.
                _plantilla.AppendLine($"RFC: <b>{System.Net.WebUtility.HtmlEncode(dr(Literales.RFCEmisor).ToString())}</b><br>")
                _plantilla.AppendLine($"Proveedor: <b>{System.Net.WebUtility.HtmlEncode(dr(Literales.EmisorRazonSocial).ToString())} </b><br>")
                _plantilla.AppendLine($"Folio de la factura: <b>{System.Net.WebUtility.HtmlEncode(dr(Literales.UUID).ToString())} </b><br>")
                _plantilla.AppendLine($"Monto de la factura: <b>{Monto.ToString("c2")} </b><br>")
                _plantilla.AppendLine($"Fecha de emision de la factura: <b>{estatus}</b><br>")
                ' Enum.Parse accepts either a member name or its numeric value as text. For
                ' example, "EnProceso" becomes EnProceso, which GetEstatusCancelacion shows as
                ' Literales.En_proceso. Any other text throws ArgumentException.
                _plantilla.AppendLine($"Estatus de la factura: <b>{GetEstatusCancelacion(CType(System.Enum.Parse(GetType(CLS_ComprobanteInfo.eEstatusCancelacion), CStr(dr(Literales.EstatusCancelacion))), CLS_ComprobanteInfo.eEstatusCancelacion))}</b><br>")
                _plantilla.AppendLine(Literales._table)
            Next

            _plantilla.AppendLine(Literales._body)
            _plantilla.AppendLine(Literales._html)

            Return _plantilla.ToString
        Catch ex As Exception
            Throw New Exception($"{String.Format(Literales.Error_al_consultar_la_plantilla_para_notificaciones, ex.Message)}")
        End Try
    End Function

    ''' <summary>
    ''' Maps a cancellation status to its display text. A value outside the nine listed cases, such
    ''' as an undefined number cast to the enum, returns an empty string instead of throwing.
    ''' </summary>
    Public Shared Function GetEstatusCancelacion(EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As String
        Select Case EstatusCancelacion
            Case CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                Return Literales.Ninguno
            Case CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                Return Literales.Cancelada
            Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                Return Literales.Cancelado_SIN_Aceptacion
            Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                Return Literales.Cancelado_CON_Aceptacion
            Case CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                Return Literales.Aceptacion_Cancelacion
            Case CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                Return Literales.Plazo_Vencido
            Case CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                Return Literales.En_proceso
            Case CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                Return Literales.Solicitud_Rechazada
            Case CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                Return Literales.Rechazo_Cancelacion
        End Select
        Return String.Empty
    End Function
    ''' <summary>
    ''' Builds the HTML body for one request, shown from the receptor side (RFCReceptor and
    ''' ReceptorRazonSocial). A FechaEmision equal to Date.MinValue, the default of an unset Date,
    ''' prints as empty. The second "Fecha de emision" line is filled with today's short date rather
    ''' than FechaEmision.
    ''' </summary>
    Public Function GetPlantillaCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info) As String
        Try
            Dim fechaResult As String
            Dim fechaString As Date
            If Date.MinValue = CancelacionInfo.FechaEmision Or String.IsNullOrWhiteSpace(CStr(CancelacionInfo.FechaEmision)) Then
                fechaResult = String.Empty
            Else
                fechaString = CancelacionInfo.FechaEmision
                fechaResult = fechaString.ToShortDateString().ToString()
            End If


            ' The builder starts with the doctype, and the empty AppendLine ends that line, giving
            ' the same first lines as GetPlantilla.
            Dim _plantilla As New Text.StringBuilder(Literales.DocType_html_PUBLIC_Trans)
            _plantilla.AppendLine()
            _plantilla.AppendLine(Literales.html_xmlns_http_www_w3_org_1999_xhtml_xml_lang_es)
            _plantilla.AppendLine(Literales.head)
            _plantilla.AppendLine(Literales.h3)
            _plantilla.AppendLine(Literales.meta_content_text_html_charset_utf_8)
            _plantilla.AppendLine(Literales.title_Facturas_con_peticiones_de_cancelacion)
            _plantilla.AppendLine(Literales._style2)
            _plantilla.AppendLine(Literales._head)
            _plantilla.AppendLine(Literales.body)

            _plantilla.AppendLine(Literales.tr & Literales.td)
            _plantilla.AppendLine($"Folio de la factura: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.UUID.ToString())} </b><br>")
            _plantilla.AppendLine($"RFC: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.RFCReceptor)}</b><br>")
            ' ReceptorRazonSocial.ToString() throws on Nothing, which ends in the catch, so a
            ' request without a receptor name cannot be rendered.
            _plantilla.AppendLine($"Proveedor: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.ReceptorRazonSocial.ToString())}</b><br>")
            _plantilla.AppendLine($"Fecha de emision de la factura: <b>{fechaResult}</b><br>")
            _plantilla.AppendLine($"Monto de la factura: <b>{CancelacionInfo.Total.ToString("c2")}</b><br>")
            _plantilla.AppendLine($"Fecha de emision de la factura: <b>{DateTime.Now.ToShortDateString().ToString()}</b><br>")
            _plantilla.AppendLine(Literales._table)

            _plantilla.AppendLine(Literales._body)
            _plantilla.AppendLine(Literales._html)

            Return _plantilla.ToString
        Catch ex As Exception
            Throw New Exception($"{String.Format(Literales.Error_al_consultar_la_plantilla_para_notificaciones, ex.Message)}")
        End Try
    End Function

    ''' <summary>
    ''' Repeats the single-request layout for each request, and after each block adds the request's
    ''' MotivoCancelacion in a bold section. The current-date line uses the long date format here. A
    ''' null list throws on For Each and is rewrapped, and an empty list yields only the skeleton.
    ''' </summary>
    Public Function GetPlantillaCancelacion(CancelacionesInfo As List(Of CLS_FacturasCancelacion_Info)) As String
        Try

            Dim _plantilla As New Text.StringBuilder(Literales.DocType_html_PUBLIC_Trans)
            _plantilla.AppendLine()
            _plantilla.AppendLine(Literales.html_xmlns_http_www_w3_org_1999_xhtml_xml_lang_es)
            _plantilla.AppendLine(Literales.head)
            _plantilla.AppendLine(Literales.h3)
            _plantilla.AppendLine(Literales.meta_content_text_html_charset_utf_8)
            _plantilla.AppendLine(Literales.title_Facturas_con_peticiones_de_cancelacion)
            _plantilla.AppendLine(Literales._style2)
            _plantilla.AppendLine(Literales._head)
            _plantilla.AppendLine(Literales.body)

            For Each CancelacionInfo In CancelacionesInfo

                Dim fechaResult As String
                Dim fechaString As Date
                ' FechaEmision is checked per request, so one unset date leaves only that block's
                ' date empty.
                If Date.MinValue = CancelacionInfo.FechaEmision Or String.IsNullOrWhiteSpace(CStr(CancelacionInfo.FechaEmision)) Then
                    fechaResult = String.Empty
                Else
                    fechaString = CancelacionInfo.FechaEmision
                    fechaResult = fechaString.ToShortDateString().ToString()
                End If


                _plantilla.AppendLine(Literales.tr & Literales.td)
                _plantilla.AppendLine($"Folio de la factura: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.UUID.ToString())} </b><br>")
                _plantilla.AppendLine($"RFC: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.RFCReceptor)}</b><br>")
                _plantilla.AppendLine($"Proveedor: <b>{System.Net.WebUtility.HtmlEncode(CancelacionInfo.ReceptorRazonSocial.ToString())}</b><br>")
                _plantilla.AppendLine($"Fecha de emision de la factura: <b>{fechaResult}</b><br>")
                _plantilla.AppendLine($"Monto de la factura: <b>{CancelacionInfo.Total.ToString("c2")}</b><br>")
                _plantilla.AppendLine($"Fecha de emision de la factura: <b>{Date.Now.ToLongDateString().ToString()}</b><br>")
                _plantilla.AppendLine(Literales._table)
                _plantilla.AppendLine(Literales._body2)
                ' MotivoCancelacion is placed as is into {0}, so markup it carries takes effect in
                ' the email. An example is the <br> that CheckSolicitudDeCancelacion writes.
                _plantilla.AppendLine(String.Format("<b>Motivo de la cancelacion:</b><br><hr><font " & Literales.language_javascript_type_text_javascript & "><b>{0}</b></font><hr><br>", CancelacionInfo.MotivoCancelacion))
                _plantilla.AppendLine(Literales._table)
            Next
            _plantilla.AppendLine(Literales._body)
            _plantilla.AppendLine(Literales._html)

            Return _plantilla.ToString
        Catch ex As Exception
            Throw New Exception($"{String.Format(Literales.Error_al_consultar_la_plantilla_para_notificaciones, ex.Message)}")
        End Try
    End Function

    ''' <summary>
    ''' Creates the empty table whose column names ReponderSolicitudesCancelacion, GetPlantilla and
    ''' NotificarResumenCancelacionResponsables read. Columns.Add with only a name creates String
    ''' columns. That is why readers convert with CInt, CDate and CDbl, and why Field(Of String)
    ''' works on RFCEmisor. Any added or renamed column must match those readers.
    ''' </summary>
    Public Function ConfiguracionTablaComprobantes() As DataTable
        Try
            Dim dt As New DataTable
            dt.Columns.Add(Literales.Id)
            dt.Columns.Add(Literales.RFCEmisor)
            dt.Columns.Add(Literales.RFCReceptor)
            dt.Columns.Add(Literales.UUID)
            dt.Columns.Add(Literales.FechaSolicitud)
            dt.Columns.Add(Literales.EmisorRazonSocial)
            dt.Columns.Add(Literales.ReceptorRazonSocial)
            dt.Columns.Add(Literales.FechaEmision)
            dt.Columns.Add(Literales.Total)
            dt.Columns.Add(Literales.EstatusCancelacion)
            dt.Columns.Add(Literales.EmailEmisor)
            dt.Columns.Add(Literales.MotivoDecline)
            dt.Columns.Add(Literales.Motivo)
            dt.Columns.Add(Literales.Nombre)

            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorAlConfigurarLaTablaDeFacturasConException, ex.Message))
        End Try

    End Function
#End Region

#Region "Metodos para realizar Consultas respecto a las cancelaciones"

    ''' <summary>
    ''' Looks up each UUID through CLS_FacturasCancelacion_BAL.GetCancelacionInfo and keeps only
    ''' results with a positive Id. A null or empty list returns Nothing, not an empty list, so
    ''' callers must check for both. A repeated UUID yields the same request twice.
    ''' </summary>
    Public Function GetSolicitudes(UUIDs As List(Of String)) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If UUIDs IsNot Nothing AndAlso UUIDs.Count > 0 Then
                Dim Peticiones As New List(Of CLS_FacturasCancelacion_Info)
                Dim _Cancelaciones_BAL As New CLS_FacturasCancelacion_BAL
                For Each uuid In UUIDs
                    Dim Peticion As CLS_FacturasCancelacion_Info = _Cancelaciones_BAL.GetCancelacionInfo(uuid)
                    If Peticion IsNot Nothing AndAlso Peticion.Id > 0 Then
                        Peticiones.Add(Peticion)
                    End If
                Next
                Return Peticiones
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format(Literales.Error_al_consultar_las_solicitudes_de_cancelacion, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Answers every row of dt, accepting or rejecting according to AceptacionSolicitudes. Rows are
    ''' processed in groups by RFCEmisor, and each group gets one combined notification covering the
    ''' rows that answered without a message. Each row runs inside its own Try, so a bad row is
    ''' reported through CallBack and the loop continues. The closing
    ''' AbrirModuloDeBuscarCancelacionesRecibidas event fires whether or not the run fails.
    ''' </summary>
    Public Sub ReponderSolicitudesCancelacion(ByRef CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack,
                                              ByRef dt As DataTable,
                                              AceptacionSolicitudes As Boolean)

        Try
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.LeerConfiguracionDelServicio})
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.RespondiendoSolicitudes, .MssgGral = Literales.Respondiendo_Solicitudes, .MssgDet = Literales.Cada_Respuesta_es_enviada_por_separado})
            Dim RFCEmisor As String = String.Empty
            ' The cancellation configuration is loaded once for the whole run. If there is no
            ' company or the file cannot be loaded, control goes straight to the outer catch.
            Dim _cancelacionCFDI As CLS_CancelacionConfig_Info = LoadXMLConfig()
            ' Field(Of String) works because the column is String-typed. DBNull values group under
            ' a Nothing key.
            Dim RFCGroup = dt.AsEnumerable().GroupBy(Function(x) x.Field(Of String)(Literales.RFCEmisor))

            ' rowIndex counts processed rows across all groups and is never reset. It is sent as
            ' IntValue so the caller can match each event to a row, and the Finally below
            ' increments it even when a row fails.
            Dim rowIndex As Integer = 0
            For Each Rfc In RFCGroup
                Dim SolicitudesAProcesar As New List(Of CLS_FacturasCancelacion_Info)
                Dim _Cancelaciones_BAL As New CLS_Cancelacion_BAL

                ' Single quotes in the key are doubled for the Select expression, so a key AB'C
                ' becomes 'AB''C'. A Nothing key becomes an empty literal.
                For Each Factura In dt.Select($"{Literales.RFCEmisor} = '{If(Rfc.Key, String.Empty).Replace("'", "''")}'")
                    Dim _Cancelaciones_Info As CLS_FacturasCancelacion_Info
                    Try
                        ' The project connection follows each row's RFCReceptor. When it differs
                        ' from the previous row's value, LoadConfigurationByRFC repoints the
                        ' global connection strings and a new CLS_Cancelacion_BAL is created.
                        ' RFCEmisor keeps its value between groups, so a receptor that repeats
                        ' across a group boundary reuses the connection. An unconfigured RFC
                        ' throws, and only that row is reported as failed.
                        Dim RFCEmisorTemp As String = Convert.ToString(Factura(Literales.RFCReceptor))
                        If RFCEmisorTemp <> RFCEmisor Then
                            LoadConfigurationByRFC(RFCEmisorTemp, _cancelacionCFDI)
                            _Cancelaciones_BAL = New CLS_Cancelacion_BAL
                            RFCEmisor = RFCEmisorTemp
                        End If

                        _Cancelaciones_Info = New CLS_FacturasCancelacion_Info()
                        ' Each required column is converted with CInt, CDate, CDbl or CStr, so a
                        ' DBNull in any of them sends the row to the catch. Motivo goes through
                        ' Convert.ToString, which turns DBNull into an empty string, and
                        ' ReponderSolicitud then answers with its missing-reason message.
                        _Cancelaciones_Info.Id = CInt(Factura(Literales.Id))
                        _Cancelaciones_Info.RFCEmisor = CStr(Factura(Literales.RFCEmisor))
                        _Cancelaciones_Info.RFCReceptor = CStr(Factura(Literales.RFCReceptor))
                        _Cancelaciones_Info.UUID = CStr(Factura(Literales.UUID))
                        _Cancelaciones_Info.FechaSolicitud = CDate(Factura(Literales.FechaSolicitud))
                        _Cancelaciones_Info.EmisorRazonSocial = CStr(Factura(Literales.EmisorRazonSocial))
                        _Cancelaciones_Info.ReceptorRazonSocial = CStr(Factura(Literales.ReceptorRazonSocial))
                        _Cancelaciones_Info.FechaEmision = CDate(Factura(Literales.FechaEmision))
                        _Cancelaciones_Info.Total = CDbl(Factura(Literales.Total))
                        _Cancelaciones_Info.EstatusCancelacion = CType(System.Enum.Parse(GetType(CLS_ComprobanteInfo.eEstatusCancelacion), CStr(Factura(Literales.EstatusCancelacion))), CLS_ComprobanteInfo.eEstatusCancelacion)
                        _Cancelaciones_Info.EmailEmisor = CStr(Factura(Literales.EmailEmisor))
                        _Cancelaciones_Info.MotivoCancelacion = Convert.ToString(Factura(Literales.Motivo))

                        CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.RespondiendoSolicitudes, .MssgGral = Literales.Proveedor, .MssgDet = _Cancelaciones_Info.UUID})
                        ' NotificarProveedor False means no per-request email is sent here, and
                        ' the MotivoDecline column is passed as motivo, which ReponderSolicitud
                        ' appends to the recipients. A blank result counts as success. That
                        ' includes Nothing, which is returned for a request whose Id is zero or
                        ' less.
                        Dim Mensaje As String = ReponderSolicitud(CallBack, _Cancelaciones_Info, AceptacionSolicitudes, CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, CStr(Factura(Literales.MotivoDecline)), False)
                        If String.IsNullOrWhiteSpace(Mensaje) Then SolicitudesAProcesar.Add(_Cancelaciones_Info)
                        ' The per-row summary goes to the original EmailEmisor column value. If it
                        ' throws, the row is reported through the catch as failed even though its
                        ' answer may already be saved.
                        NotificarResumenCancelacionResponsables(CStr(Factura(Literales.EmailEmisor)), {Factura}.CopyToDataTable())
                        ' A successful pass fires two events for the same row. The first always
                        ' carries the success text, and the second carries either that text or
                        ' ReponderSolicitud's message.
                        CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ActualizarSolicitudDeCancelacion, .MssgGral = Literales.Se_actualizo_el_estatus_de_la_solicitud, .MssgDet = _Cancelaciones_Info.UUID, .StrValue = System.Enum.GetName(GetType(CLS_ComprobanteInfo.eEstatusCancelacion), _Cancelaciones_Info.EstatusCancelacion), .IntValue = rowIndex})
                        CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ActualizarSolicitudDeCancelacion, .MssgGral = If(String.IsNullOrWhiteSpace(Mensaje), Literales.Se_actualizo_el_estatus_de_la_solicitud, Mensaje), .MssgDet = _Cancelaciones_Info.UUID, .StrValue = System.Enum.GetName(GetType(CLS_ComprobanteInfo.eEstatusCancelacion), _Cancelaciones_Info.EstatusCancelacion), .IntValue = rowIndex})

                    Catch ex As Exception
                        ' The failure event reports the row's original EstatusCancelacion text,
                        ' since the request object may not have been built.
                        CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ActualizarSolicitudDeCancelacion, .MssgGral = String.Format(Literales.Ocurrieron_errores_al_reponder_la_solicit, ex.Message), .MssgDet = CStr(Factura(Literales.UUID)), .StrValue = CStr(Factura(Literales.EstatusCancelacion)), .IntValue = rowIndex})
                    Finally
                        rowIndex += 1
                    End Try
                Next
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.RespondiendoSolicitudes, .MssgGral = Literales.Se_respondieron_todas_las_solicitudes, .MssgDet = Literales.Iniciando_envio_de_notificaciones})
                ' One combined email per group uses the group's last BAL instance.
                ' ReponderSolicitud has already extended each request's EmailEmisor, so the union
                ' includes the motives and AdminEmail. An exception here leaves the group loop for
                ' the outer catch, and any remaining groups are skipped.
                If SolicitudesAProcesar.Count > 0 Then _Cancelaciones_BAL.NotificarRespuestaMultipleAProveedorPlantilla(SolicitudesAProcesar, AceptacionSolicitudes)
                SolicitudesAProcesar = New List(Of CLS_FacturasCancelacion_Info)
            Next
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.FinDeProcesoDeReponderCancelaciones, .MssgGral = Literales.Fin_del_proceso_de_cancelaciones})

        Catch ex As Exception
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ErrorEnElProcesoDeReponderCancelaciones, .MssgError = String.Format(Literales.No_ha_sido_posible_responder_las_solicitudes, ex.Message)})
        Finally
            ' Always signals the caller to reopen the received-cancellations module, after success
            ' or error.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.AbrirModuloDeBuscarCancelacionesRecibidas})
        End Try
    End Sub

    ''' <summary>
    ''' Validates one request, records the answer, and optionally emails the issuer. It returns
    ''' Nothing when the request is null or has no positive Id. It returns a message when the status
    ''' is not EnProceso or when RFCEmisor or MotivoCancelacion is blank. Otherwise it returns
    ''' String.Empty on success or the collected notification error text. The request object is
    ''' changed in place, including EmailEmisor.
    ''' </summary>
    Private Function ReponderSolicitud(CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack,
                                       SolicitudInfo As CLS_FacturasCancelacion_Info,
                                       AceptacionSolicitudes As Boolean,
                                       TipoOperacion As CLS_FacturasCancelacion_Info.eTipoCancelacion,
                                       motivo As String,
                                       NotificarProveedor As Boolean) As String

        Try
            ' The configuration file is read again on every call, so each answer sees the current
            ' AdminEmail.
            Dim _cancelacionCFDI As CLS_CancelacionConfig_Info = LoadXMLConfig()
            Dim Result As String = Nothing
            If SolicitudInfo Is Nothing OrElse SolicitudInfo.Id <= 0 Then
                Return Nothing
            Else
                CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.RespondiendoSolicitudes, .MssgGral = Literales.Proveedor, .MssgDet = SolicitudInfo.UUID})

                Dim _Cancelaciones_BAL As New CLS_FacturasCancelacion_BAL()
                Dim CancelacionCFDI_BAL As New CLS_CancelacionCFDI
                Dim _Cancelacion_BAL As New CLS_Cancelacion_BAL
                Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                Dim GeneralConfigInfo As New CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo

                GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()
                If SolicitudInfo Is Nothing Then
                    Return Literales.unable_to_reject_this_voucher
                End If

                ' Only requests still EnProceso can be answered. The message is formatted with
                ' FolioSerie, FolioNumber and RFCEmisor.
                If SolicitudInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    Return String.Format(Literales.No_puede_rechazar_esta_solicitud_de_cancelacion_debido_a_que_la_factur, SolicitudInfo.FolioSerie, SolicitudInfo.FolioNumber, SolicitudInfo.RFCEmisor)
                End If

                If String.IsNullOrWhiteSpace(SolicitudInfo.RFCEmisor) Then
                    Return String.Format(Literales.no_ha_sido_definido_el_emisor_del_cfdi, SolicitudInfo.UUID)
                End If
                If String.IsNullOrWhiteSpace(SolicitudInfo.MotivoCancelacion) Then
                    Return Literales.Please_specify_the_reason_for_the_cancellation
                End If

                ' Requests answered on behalf of a client are addressed to the receptor's email.
                ' Every other operation type is addressed to the issuer's email.
                Dim EmailToSend As String = If(TipoOperacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, SolicitudInfo.EmailReceptor, SolicitudInfo.EmailEmisor)
                If Not String.IsNullOrWhiteSpace(EmailToSend) Then
                    ' motivo is appended through Literales.Punto_y_coma_y_0 so that it becomes
                    ' extra entries when the list is split later. With a blank address, motivo
                    ' alone is used. Entries that are not valid addresses are dropped by the send
                    ' methods.
                    EmailToSend += String.Format(Literales.Punto_y_coma_y_0, motivo)
                Else
                    EmailToSend = motivo
                End If


                'Obtener configuraciones
                If GeneralConfigInfo IsNot Nothing Then
                    'Configurar el Certificado Testing/Produccion
                    If GeneralConfigInfo.CFDIEnProduccion Then
                        ' In production, the accept or reject call goes to CLS_CancelacionCFDI,
                        ' and the local request is neither changed nor saved here. Outside
                        ' production, the status fields below are set and saved. If
                        ' GeneralConfigInfo is Nothing, neither path runs.
                        If AceptacionSolicitudes Then
                            CancelacionCFDI_BAL.AceptarCancelacion(SolicitudInfo.UUID, SolicitudInfo.MotivoCancelacion)
                        Else
                            CancelacionCFDI_BAL.RechazarCancelacion(SolicitudInfo.UUID, SolicitudInfo.MotivoCancelacion)
                        End If
                    Else 'Actualizar el estatus de la solicitud
                        ' Date, user login, operation type and both status fields are set together
                        ' before Save so the stored record is consistent.
                        SolicitudInfo.FechaCancelacion = Date.Now
                        SolicitudInfo.UsuarioEstatus = PROCNASA.[GLOBAL].gUsuario.Login
                        SolicitudInfo.Tipo = TipoOperacion
                        SolicitudInfo.Estatus = If(AceptacionSolicitudes, Literales.Aceptada, Literales.Rechazada)
                        SolicitudInfo.EstatusCancelacion = If(AceptacionSolicitudes, CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion, CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion)
                        _Cancelaciones_BAL.Save(SolicitudInfo)
                    End If
                End If
                Try
                    SolicitudInfo.EmailEmisor = EmailToSend
                    ' The configured AdminEmail is added to the same recipient string, so
                    ' administrators receive every supplier notification.
                    If _cancelacionCFDI IsNot Nothing AndAlso Not String.IsNullOrEmpty(_cancelacionCFDI.GeneralConfig.AdminEmail) Then
                        SolicitudInfo.EmailEmisor += Literales.Punto_y_coma & _cancelacionCFDI.GeneralConfig.AdminEmail
                    End If
                    If NotificarProveedor Then
                        _Cancelacion_BAL.NotificarRespuestaAProveedorPlantilla(SolicitudInfo, False, SolicitudInfo.MotivoCancelacion)
                    End If
                Catch ex As Exception
                    ' Result starts as Nothing, and += treats Nothing as empty, so the first
                    ' caught message becomes the result. Notification failures are therefore
                    ' returned rather than thrown.
                    Result += ex.Message
                End Try
                If String.IsNullOrWhiteSpace(Result) Then
                    Return String.Empty
                Else
                    Return Result
                End If
            End If
        Catch ex As Exception
            ' Unexpected errors are reported through CallBack, and the method returns instead of
            ' throwing, so the caller's loop continues.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ErrorEnElProcesoDeReponderCancelaciones, .MssgError = ex.Message})
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decides whether a request falls into automatic rejection and may write a fixed reason into
    ''' MotivoCancelacion. It returns True when the emission period is old enough, or whenever
    ''' RejectAfterHours is above zero. It returns False only when neither condition holds. Errors,
    ''' including a Nothing Config, are rethrown with
    ''' ErrorEnElProcesoDeConsultarLasCancelacionesCon_PROVEEDORCANCELA.
    ''' </summary>
    Private Function CheckSolicitudDeCancelacion(ByRef SolicitudInfo As CLS_FacturasCancelacion_Info, Config As CLS_CancelacionConfig_Info) As Boolean
        Try
            Dim fechaCancelacionSAT As Date
            Dim fechaSolicitud As Date
            fechaCancelacionSAT = SolicitudInfo.FechaEmision
            fechaSolicitud = SolicitudInfo.FechaSolicitud
            'Condicion para validar que tipo de Configuracion se realizara se mostrara al usuario.
            Dim mes As Integer
            Dim mesActual As Integer
            ' When TypeRejectPrevious equals Literales.Meses, years are compared. Otherwise month
            ' numbers are compared on their own, ignoring the year.
            If Config.GeneralConfig.TypeRejectPrevious = Literales.Meses Then
                mes = fechaCancelacionSAT.Year
                mesActual = Date.Now.Year
            Else
                mes = fechaCancelacionSAT.Month
                mesActual = Date.Now.Month
            End If

            ' Example with RejectPrevious 2: an emission month of 3 against a current month of 5
            ' gives 3 <= 3, so the request is rejected. An emission month of 12 against a current
            ' month of 1 gives 12 <= -1, which is false.
            If mes <= (mesActual - Config.GeneralConfig.RejectPrevious) Then
                SolicitudInfo.MotivoCancelacion = Literales.Motivo_de_la_cancelacion__El_proveedor_
                Return True
            Else
                If Config.GeneralConfig.RejectAfterHours > 0 Then
                    ' Example with RejectAfterHours 24: a request made 30 hours ago gets the
                    ' automatic reason. One made 80 hours ago is past the 72-hour ceiling and
                    ' keeps its reason, yet True is still returned.
                    If mes > (mesActual - Config.GeneralConfig.RejectPrevious) AndAlso DateDiff(DateInterval.Hour, fechaSolicitud, Date.Now) >= Config.GeneralConfig.RejectAfterHours AndAlso DateDiff(DateInterval.Hour, fechaSolicitud, Date.Now) <= 72 Then
                        SolicitudInfo.MotivoCancelacion = "Motivo de la cancelación:<br> El proveedor no devolvio el pago pendiente en el tiempo definido por lo tanto se rechaza de forma automática..."
                    End If
                    Return True
                End If

                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorEnElProcesoDeConsultarLasCancelacionesCon_PROVEEDORCANCELA, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Async Sub, so callers cannot await it. Completion is known only from the
    ''' FinDeProcesoDeReponderCancelaciones or error event. Every request is accepted with
    ''' NotificarProveedor set, and the motivo and email arguments are not forwarded.
    ''' </summary>
    Public Async Sub ReponderSolicitudes(CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack, solicitudes As List(Of CLS_FacturasCancelacion_Info), motivo As String, email As String)
        Try
            Dim Cronometro As Stopwatch = Stopwatch.StartNew()
            Dim Tareas As New List(Of Task(Of CLS_FacturasCancelacion_Info))
            For Each Solicitud In solicitudes
                Try
                    CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.RespondiendoSolicitudes, .MssgGral = Literales.Respondiendo_solicitud, .MssgDet = Literales.Enviando_respuesta})
                    ' ReponderSolicitudAsync contains no Await, so each call runs
                    ' ReponderSolicitud to completion on this thread and returns an
                    ' already-completed task. Requests are therefore answered one after another in
                    ' list order.
                    Dim Tarea As Task(Of CLS_FacturasCancelacion_Info) = ReponderSolicitudAsync(CallBack, Solicitud, True, CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, String.Empty)
                    Tareas.Add(Tarea)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            Next
            ' The tasks are already complete, so WhenAll returns at once with the same request
            ' objects in order.
            Dim Respuestas As CLS_FacturasCancelacion_Info() = Await Task.WhenAll(Tareas)
            For Each Respuesta In Respuestas
                ' ReponderSolicitudAsync returns the object it received, so this lookup by UUID
                ' finds a match and fires one SolicitudRespondida event per request.
                If solicitudes.Find(Function(x) x.UUID = Respuesta.UUID) IsNot Nothing Then
                    CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.SolicitudRespondida})
                End If
            Next
            Cronometro.Stop()
            Console.WriteLine(Cronometro.Elapsed.Seconds)
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.FinDeProcesoDeReponderCancelaciones, .MssgGral = Literales.Fin_del_proceso_de_cancelaciones})
        Catch ex As Exception
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = Literales.ErrorEnElProcesoDeReponderCancelaciones, .MssgError = String.Format(Literales.Error_al_responder_las_solicitudes_0, ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' The string result of ReponderSolicitud is discarded. The caller learns of validation
    ''' messages only through the events ReponderSolicitud fires itself, and receives the same,
    ''' possibly modified, request object.
    ''' </summary>
    Private Async Function ReponderSolicitudAsync(CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack, SolicitudInfo As CLS_FacturasCancelacion_Info,
                                            AceptacionSolicitudes As Boolean,
                                            TipoOperacion As CLS_FacturasCancelacion_Info.eTipoCancelacion,
                                            motivo As String) As Task(Of CLS_FacturasCancelacion_Info)

        ReponderSolicitud(CallBack, SolicitudInfo, AceptacionSolicitudes, TipoOperacion, motivo, True)
        Return SolicitudInfo
    End Function

    ''' <summary>
    ''' Repoints the process-wide PROCNASA configuration at the project with this Id. That changes
    ''' its name, license data and the three connection strings used by later data access. It
    ''' returns True only when the project was found with a positive Id. Any exception is swallowed
    ''' and gives False, which may leave the settings assigned before the exception already changed.
    ''' </summary>
    Public Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
        Try
            If ProjectId > 0 Then
                Dim ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                Dim _licenseServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                ' The license service activation runs before the lookup. Its result is not checked
                ' here.
                _licenseServiceProxy.LicenseServiceActive()
                ProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(ProjectId)
                ' The locally registered project is preferred, and the license service is asked
                ' only when that lookup returns Nothing.
                If ProjectInfo Is Nothing Then ProjectInfo = _licenseServiceProxy.GetProject(ProjectId)
                If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                    With PROCNASA.[GLOBAL].CONFIG
                        .ProjectName = ProjectInfo.ConfigurationName
                        .LicenseSerial = ProjectInfo.LicenseSerial
                        .LicenseObjectId = ProjectInfo.LicenseObjectId
                        .ProjectCode = CStr(ProjectInfo.Id)

                        ' Each connection string is built from its own server, user, password and
                        ' database.
                        .SystemConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                        .EstuderConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EstuderServer, ProjectInfo.EstuderUser, ProjectInfo.EstuderPassword, ProjectInfo.EstuderDatabase)
                        .PassConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)

                        ' The older CONN_STRING names are assigned after the new strings are
                        ' built, so both sets of names hold the same values.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                    End With

                    Return True
                End If
            End If


        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns the cancellation configuration for the current project, creating a default when
    ''' needed. The default holds one project entry that maps the company RFC to the current
    ''' ProjectCode. A missing company, a non-numeric ProjectCode or a load failure is rethrown with
    ''' ErrorAlCargarLaConfiguracionDeLpesSatPeticionDeCancel.
    ''' </summary>
    Public Function LoadXMLConfig() As CLS_CancelacionConfig_Info
        Try
            Dim _companiaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim _Company = _companiaBAL.GetCompaniaInfo()

            If _Company Is Nothing Then
                Throw New Exception(Literales.Realizar_una_actualizacion_de_la_compania)
            End If

            Dim DefaultCFDICancelacion As New CLS_CancelacionConfig_Info
            DefaultCFDICancelacion.ProjectsConfig = New List(Of CancelacionConfigProjectsConfig)
            ' CInt throws for a non-numeric ProjectCode, which ends in the catch.
            DefaultCFDICancelacion.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With {.RFC = _Company.Rfc, .ProjectId = CInt(PROCNASA.[GLOBAL].CONFIG.ProjectCode)})

            ' The file name includes the project code, so ProjectCode 7 uses
            ' CANCELACIONCFDI_7.xml. The object returned from LoadOrSaveFromFile replaces the
            ' default built above.
            DefaultCFDICancelacion = DefaultCFDICancelacion.LoadOrSaveFromFile($"CANCELACIONCFDI_{PROCNASA.[GLOBAL].CONFIG.ProjectCode}.xml")

            ' With zero or one entries, the list is reset to the single entry for the current
            ' company and project, so a stale single entry in the file is overridden.
            If DefaultCFDICancelacion.ProjectsConfig.Count <= 1 Then
                DefaultCFDICancelacion.ProjectsConfig.Clear()
                DefaultCFDICancelacion.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With {.RFC = _Company.Rfc, .ProjectId = CInt(PROCNASA.[GLOBAL].CONFIG.ProjectCode)})
            End If

            ' When several projects are configured, Attemps is set to 0 on the returned object.
            If DefaultCFDICancelacion.ProjectsConfig.Count > 1 Then
                DefaultCFDICancelacion.GeneralConfig.Attemps = 0
            End If
            Return DefaultCFDICancelacion
        Catch ex As Exception
            Throw New Exception(String.Format(Literales.ErrorAlCargarLaConfiguracionDeLpesSatPeticionDeCancel, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Switches the global connections to the project configured for RFC, matching by exact string
    ''' equality. Without a match, the exception message depends on the setup: with several projects
    ''' configured it says none is set up for that RFC, and with one it says the RFC's project was
    ''' not found.
    ''' </summary>
    Private Sub LoadConfigurationByRFC(RFC As String, CFDICancelacionCfg As CLS_CancelacionConfig_Info)

        Dim projectconfigbyrfc = CFDICancelacionCfg.ProjectsConfig.Find(Function(x) x.RFC = RFC)
        If projectconfigbyrfc IsNot Nothing Then
            ' ChangeConfig99Connection's Boolean result is ignored, so a failed switch leaves the
            ' previous connections in place without raising an error.
            ChangeConfig99Connection(projectconfigbyrfc.ProjectId)
            Return
        ElseIf CFDICancelacionCfg.ProjectsConfig.Count > 1 Then
            Throw New Exception(String.Format(Literales.No_hay_un_proyecto_configurado_0, RFC))
        Else
            Throw New Exception(String.Format(Literales.No_se_encontro_el_proyecto_del_RFC_0, RFC))
        End If
    End Sub

#End Region

End Class
End Namespace
