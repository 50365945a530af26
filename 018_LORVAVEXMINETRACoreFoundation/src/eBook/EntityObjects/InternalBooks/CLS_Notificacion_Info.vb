Namespace eBOOK.EntityObjects.InternalBooks
    ''' <summary>
    ''' A notification (book Notificaciones): the mail sent when the process ProcessCode ends, with
    ''' its e-mail template, an optional sending rule (stored procedure usp_rule) and the detail
    ''' fields laid out as a table.
    ''' </summary>
    Public Class CLS_Notificacion_Info
        Public Enum eSendingMethod
            SMTP = 0
            SENDGRID = 1
        End Enum

        Public Property Id As Integer
        Public Property NotificationCode As String
        Public Property ProcessCode As String
        Public Property EmailTemplateName As String
        Public Property SendingRule As String
        Public Property SendingMethod As eSendingMethod
        Public Property Sender As String
        Public Property TableFieldsdetails As String
        Public Property NumberFieldsToDisplay As Integer
        Public Property GroupFieldDetails As String
    End Class

    ''' <summary>A receiver of a notification (book DestinatariosNotificacion): a user, a position or a group, by code.</summary>
    Public Class CLS_DestinatariosNotificacion_Info
        Public Enum eReceiverType
            USUARIOS = 0
            PUESTOS = 1
            GRUPOS = 2
        End Enum

        Public Property Id As Integer
        Public Property NotificationCode As String
        Public Property ReceiverType As eReceiverType
        Public Property ReceiverCode As String
    End Class
End Namespace
