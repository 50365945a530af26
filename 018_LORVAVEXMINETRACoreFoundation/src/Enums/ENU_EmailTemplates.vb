Namespace Enums
    ''' <summary>
    ''' Names of the e-mail templates (book EmailTemplate) that the satellites look up by name.
    ''' The cancellation request is the template CancelaNET and Facturak's cancellations save
    ''' under SolicitudCancelacionFacturas.
    ''' </summary>
    Public NotInheritable Class ENU_EmailTemplates
        Private Sub New()
        End Sub

        Public Const TEMPLATE_CANCELATION_REQUEST As String = "SolicitudCancelacionFacturas"
    End Class
End Namespace
