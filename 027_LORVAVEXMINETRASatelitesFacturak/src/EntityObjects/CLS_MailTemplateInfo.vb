' Holds the settings for one electronic-invoicing email: sender display name, recipient, subject,
' body, which attachments to include, a report id and two delivery-channel flags. Every field
' starts from a default, and the body is built by GetDefaultEmailBody as the object is
' constructed. FieldName gives a string key for each property, and FindBy compares two templates
' by OperationType alone.
Imports System.Text

Namespace EntityObjects
    Public Class CLS_MailTemplateInfo


#Region "Campos"

        ''' <summary>
        ''' Backs Id, which FieldName maps to the key "num_doc" rather than "Id"; it starts at 0
        ''' until set.
        ''' </summary>
        Private key As Integer = 0
        ''' <summary>
        ''' Backs OperationType, the only value FindBy compares, so templates that share an
        ''' operation type count as matches.
        ''' </summary>
        Private operation As Integer = 0
        Private _displayName As String = "Comunicado de Facturación Electrónica"
        Private _email As String = String.Empty
        Private _subject As String = "Documento de Facturación Electrónica"
        ''' <summary>
        ''' An instance method called from a field initializer runs during construction, so each new
        ''' object gets a body holding the year at the moment it was created.
        ''' </summary>
        Private _body As String = GetDefaultEmailBody()
        ''' <summary>
        ''' Both attachments are on by default, while both delivery flags below start off until a
        ''' caller enables one.
        ''' </summary>
        Private _sendPdfFile As Boolean = True
        Private _sendXmlFile As Boolean = True
        Private _sendIdReport As Integer = 0
        Private _sendByWebService As Boolean = False
        Private _sendByOutlook As Boolean = False

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Gives string keys for each property, one per property; the keys match the property names
        ''' except Id.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const OperationType As String = "OperationType"
            Public Const DisplayName As String = "DisplayName"
            Public Const Email As String = "Email"
            Public Const Subject As String = "Subject"
            Public Const Body As String = "Body"
            Public Const SendPdfFile As String = "SendPdfFile"
            Public Const SendXmlFile As String = "SendXmlFile"
            Public Const SendIdReport As String = "SendIdReport"
            Public Const SendByWebService As String = "SendByWebService"
            Public Const SendByOutlook As String = "SendByOutlook"
        End Class

        Property Id() As Integer
            Get
                Return key
            End Get
            Set(ByVal value As Integer)
                key = value
            End Set
        End Property

        Property OperationType() As Integer
            Get
                Return operation
            End Get
            Set(ByVal value As Integer)
                operation = value
            End Set
        End Property

        Property DisplayName() As String
            Get
                Return _displayName
            End Get
            Set(ByVal value As String)
                _displayName = value
            End Set
        End Property

        Property Email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property

        Property Subject() As String
            Get
                Return _subject
            End Get
            Set(ByVal value As String)
                _subject = value
            End Set
        End Property

        Property Body() As String
            Get
                Return _body
            End Get
            Set(ByVal value As String)
                _body = value
            End Set
        End Property

        Property SendPdfFile() As Boolean
            Get
                Return _sendPdfFile
            End Get
            Set(ByVal value As Boolean)
                _sendPdfFile = value
            End Set
        End Property

        Property SendXmlFile() As Boolean
            Get
                Return _sendXmlFile
            End Get
            Set(ByVal value As Boolean)
                _sendXmlFile = value
            End Set
        End Property

        Property SendIdReport() As Integer
            Get
                Return _sendIdReport
            End Get
            Set(ByVal value As Integer)
                _sendIdReport = value
            End Set
        End Property

        Property SendByWebService() As Boolean
            Get
                Return _sendByWebService
            End Get
            Set(ByVal value As Boolean)
                _sendByWebService = value
            End Set
        End Property

        Property SendByOutlook() As Boolean
            Get
                Return _sendByOutlook
            End Get
            Set(ByVal value As Boolean)
                _sendByOutlook = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Returns True when the argument has the same OperationType as this instance, whatever its
        ''' other fields hold; TemplateInfo must not be Nothing, or reading its property throws.
        ''' </summary>
        Public Function FindBy(ByVal TemplateInfo As CLS_MailTemplateInfo) As Boolean
            Return (TemplateInfo.OperationType = OperationType)
        End Function

        ''' <summary>
        ''' Builds the body from fixed text with CRLF line breaks. The final Trim strips the leading
        ''' and trailing whitespace, including every trailing line break added by the last steps.
        ''' </summary>
        Public Function GetDefaultEmailBody()
            Dim BodyMssg As New StringBuilder
            BodyMssg.AppendFormat("Estimado(a){0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("Su comprobante electrónico ha sido emitido.{0}{0}", vbCrLf)
            ' The text in angle brackets is added exactly as written; nothing in this method
            ' replaces it.
            BodyMssg.AppendFormat("Folio de comprobante electrónico. <XxxxxxxxxxxxxXxxxXxxx>{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("Los archivos con el comprobante fiscal digital en (pdf, xml)se envían {0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            ' Two line breaks come first, then the line that begins with the corner character.
            BodyMssg.AppendFormat("{0}{0}└ Enviar Xml y Pdf a otro correo electrónico", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            ' With vbCrLf as {0} and Now.Year as {1}, this adds two line breaks, the four-digit
            ' year, ". Tel. Ext. " and one more line break.
            BodyMssg.AppendFormat("{0}{0}{1}. Tel. Ext. {0}", vbCrLf, Now.Year)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            Return (BodyMssg.ToString.Trim)
        End Function

        ''' <summary>
        ''' Adds the same text as GetDefaultEmailBody. Without the final Trim, the result keeps the
        ''' trailing run of line breaks, so the two results differ in length.
        ''' </summary>
        Public Function GetDefaultEmailBody2012()
            Dim BodyMssg As New StringBuilder
            BodyMssg.AppendFormat("Estimado(a){0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("Su comprobante electrónico ha sido emitido.{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("Folio de comprobante electrónico. <XxxxxxxxxxxxxXxxxXxxx>{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("Los archivos con el comprobante fiscal digital en (pdf, xml)se envían {0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}└ Enviar Xml y Pdf a otro correo electrónico", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}{1}. Tel. Ext. {0}", vbCrLf, Now.Year)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            BodyMssg.AppendFormat("{0}{0}", vbCrLf)
            ' The untrimmed string ends with the CRLF pairs added by the last two appends.
            Return (BodyMssg.ToString)
        End Function

    End Class

End Namespace
