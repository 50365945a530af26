Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The e-mail templates book: templates are kept by name and sent over the SMTP server of
    ''' the system configuration.
    ''' </summary>
    Public Class CLS_EmailTemplate
        Inherits CLS_InternalBook

        Private ReadOnly m_DataLayer As New CLS_EmailTemplateDAL

        Public Overrides Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property BookName As String
            Get
                Return CLS_EmailTemplateDAL.Book
            End Get
        End Property

        Public Overrides ReadOnly Property BookDescription As String
            Get
                Return "Plantillas de correo electrónico"
            End Get
        End Property

        ''' <summary>The template with that name, or Nothing when there is none.</summary>
        Public Function GetEmailTemplate(ByVal Name As String) As CLS_EmailTemplateInfo
            Return m_DataLayer.GetEmailTemplate(Name)
        End Function

        ''' <summary>Inserts a new template (Id 0) or updates it; returns its Id.</summary>
        Public Function Save(ByVal Template As CLS_EmailTemplateInfo) As Integer
            If Template.Id = 0 Then
                Template.Id = m_DataLayer.InsertRecord(Template)
            Else
                m_DataLayer.UpdateRecord(Template)
            End If
            Return Template.Id
        End Function

        ''' <summary>Sends the template over the SMTP server of the system configuration.</summary>
        Public Sub SendEmail(ByVal Template As CLS_EmailTemplateInfo, ByVal Receivers As List(Of String))
            Dim Configuration As New Estuder.BusinessLayer.CLS_ClientConfiguration
            SendEmail(Template, Receivers, Configuration.GetConfig())
        End Sub

        ''' <summary>
        ''' Sends the template's subject and HTML body, with the files in FilesPath attached, from
        ''' its sender (shown as its display name) to the receivers, over the given SMTP server.
        ''' </summary>
        Public Sub SendEmail(ByVal Template As CLS_EmailTemplateInfo, ByVal Receivers As List(Of String), ByVal GeneralConfig As CLS_EstuderConfigurationInfo)
            With GeneralConfig
                Dim Sender As String = If(String.IsNullOrEmpty(Template.EmailSender) OrElse Not Template.EmailSender.Contains("@"), .SmtpLogin, Template.EmailSender)
                Dim DisplayName As String = If(String.IsNullOrEmpty(Template.DisplayName), Sender, Template.DisplayName)
                CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, Sender, DisplayName, Receivers,
                                           Template.Subject, Template.Body, False, True, Template.FilesPath, .SmtpSSL)
            End With
        End Sub
    End Class
End Namespace
