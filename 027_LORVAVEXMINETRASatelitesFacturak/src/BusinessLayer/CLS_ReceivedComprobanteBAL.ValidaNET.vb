Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace BusinessLayer
Partial Public Class CLS_ReceivedComprobanteBAL

    ''' <summary>
    ''' Verifica que exista la plantilla de correo con los documentos importados que
    ''' CLS_ImportCFDBAL.SendResultsToAdmin envía al administrador. Se crea sólo
    ''' cuando falta, así que una plantilla editada no se sobreescribe.
    ''' </summary>
    Public Sub VerifyImportantDocuments()
        Try
            Dim emailBAL As New CLS_EmailTemplate
            Dim emailTemplate As CLS_EmailTemplateInfo = emailBAL.GetEmailTemplate("IBENU_FinishImportDocuments")
            If emailTemplate Is Nothing OrElse emailTemplate.Id <= 0 Then
                emailTemplate = New CLS_EmailTemplateInfo With
                            {.Subject = "Documentos importados",
                            .Name = "IBENU_FinishImportDocuments",
                          .EmailSender = "reportes@notificaciones-cfdi.example",
                          .DisplayName = "Facturas Electrónicas"}
                ' SendResultsToAdmin replaces [SB_NewCFDS] with the imported rows and
                ' [NA_Company_Name] with the company's name.
                Dim body As New StringBuilder("")
                body.AppendLine("[NA_Company_Name]")
                body.AppendLine()
                body.AppendLine("Resultado del proceso de importación de comprobantes.")
                body.AppendLine()
                body.AppendLine("[SB_NewCFDS]")
                emailTemplate.Body = body.ToString()
                emailBAL.Save(emailTemplate)
            End If
        Catch ex As Exception
            Dim msgFormat As String = "Error al verificar la plantilla de documentos importados. {0}"
            Console.WriteLine(String.Format(msgFormat, ex.Message))
            Throw New Exception(String.Format(msgFormat, ex.Message))
        End Try
    End Sub

End Class
End Namespace
