Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Writes the full invoice record to row ComprobanteInfo.Id in the named book. This
    ''' includes the XML, seals, amounts, taxes, parties, stamp and status flags.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer

        Try
            Dim CLS_ComprobanteBook As New CLS_Conf_Bloq
            CLS_ComprobanteBook.ConnectionString = ConnectionString
            ' The id is looked up only so it can be copied to ComprobanteBookId after the
            ' update. The update itself goes by Book_Name.
            Dim ComprobanteBookId As Integer = CLS_ComprobanteBook.GetBookId(Book_Name)
            Dim Update_Values As New List(Of CLS_FieldValues)
            Dim p_return As Integer
            ' Anything before the first "<CFDI" (such as an XML declaration) is cut off, and
            ' the trimmed text is written back to ComprobanteInfo, so the caller sees it too.
            ' Example: with "<CFDI" at index 21, the first 21 characters are dropped. If the
            ' tag is missing (-1) or already at index 0, the XML is left as is. A Nothing
            ' CFDXML makes IndexOf throw before anything is saved.
            Dim pos As Integer = ComprobanteInfo.CFDXML.IndexOf("<CFDI")

            If pos > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(pos, ComprobanteInfo.CFDXML.Length - pos)
            End If

            With ComprobanteInfo
                Update_Values.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("CFDXML", .CFDXML, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioSeries", .FolioSeries, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("OriginalString", .OriginalString, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Version", .Version, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Email", .Email, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.Date))
                Update_Values.Add(New CLS_FieldValues("OperationType", .OperationType, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("SerieId", .SerieId, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("OperationId", .OperationId, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("ReceptorRfc", .ReceptorRfc, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("ReceptorName", .ReceptorName, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("SubTotal", .SubTotal, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Descuento", .Descuento, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Iva", .Iva, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Total", .Total, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Pedimento", .Pedimento, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FechaPedimento", .FechaPedimento, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Aduana", .Aduana, FieldType.Text))
                ' Boolean flags are stored as the integers 1 and 0, here and in the flag
                ' fields below.
                Update_Values.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("NumeroControl", .NumeroControl, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("NumeroOrden", .NumeroOrden, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("NumeroRemision", .NumeroRemision, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("UUID", .UUID, FieldType.Text))
                ' FechaTimbrado is written only when it is later than 1 Jan 1950. An unset
                ' Date (year 1) or any earlier date is left out of the update, so the stored
                ' stamp date stays as it was.
                If .FechaTimbrado > New Date(1950, 1, 1) Then
                    Update_Values.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, FieldType.Date))
                End If

                Update_Values.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EmisorName", .EmisorName, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Moneda", .Moneda, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IsInGuardata", IIf(.IsInGuardata, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsCancelledInGuardata", IIf(.IsCancelledInGuardata, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PDFFile", .PDFFile, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Sucursal", .Sucursal, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Integer))
                ' EstatusCancelacion is stored as its integer value.
                Update_Values.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, FieldType.Integer))
            End With

            p_return = Functions.UpdateinBook(Book_Name, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

            ' The book id is set even when no row was updated. UpdateEmail and
            ' UpdateStatusEnvio address the book by this id, not by name.
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId

            ' Returns the invoice Id when UpdateinBook reports more than zero, otherwise 0, so
            ' 0 means nothing was written.
            Return IIf(p_return > 0, ComprobanteInfo.Id, 0)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Overwrites only the Email field of row Id. It always returns 1, whatever UpdateinBook
    ''' reports. Failures reach the caller only as exceptions.
    ''' </summary>
    Public Function Update(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer

        Try

            Dim Update_Values As New List(Of CLS_FieldValues)

            Update_Values.Add(New CLS_FieldValues("Email", Valor, FieldType.Text))
            Functions.UpdateinBook(Book_Name, Update_Values, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Overwrites only ListaRelacion of row Id. As with the e-mail overload, it returns 1
    ''' whatever the update reports.
    ''' </summary>
    Public Function UpdateLista(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer

        Try

            Dim Update_Values As New List(Of CLS_FieldValues)

            Update_Values.Add(New CLS_FieldValues("ListaRelacion", Valor, FieldType.Text))
            Functions.UpdateinBook(Book_Name, Update_Values, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Uses ComprobanteBookId, not a book name, so the id must already be set, for example by
    ''' Update. The result of UpdateinBook is returned unchanged.
    ''' </summary>
    Public Function UpdateEmail(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim Update_Values As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                Update_Values.Add(New CLS_FieldValues("Email", .Email, FieldType.Text))
            End With
            Return Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes only the send flag, the e-mail and the PDF file, and leaves every other field of
    ''' the stored invoice untouched.
    ''' </summary>
    Public Function UpdateStatusEnvio(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim Update_Values As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                Update_Values.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Email", .Email, FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("PDFFile", .PDFFile, FieldType.Text))
            End With
            Return Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
