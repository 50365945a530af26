' Saves one comprobante (invoice) as a new row in the table named by Book_Name, running inside the
' caller's transaction. Insert first looks up the book's numeric id. It then cuts any text that
' comes before the first "<" of the stored XML. Next it turns each property of the info object
' into a column name, a string value and a field type, and passes that list to
' Functions.InsertinBook. On success it writes the new row id and the book id back onto the same
' info object, so callers read the results from that object as well as from the return value.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Cfdi
Imports LORVAVEX.MINETRA.CoreFoundation.Cfdi.v33
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CatalogosDao
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CatalogosDao
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Public Methods"

#Region "Comprobante"


    ''' <summary>
    '''     Save a new record
    ''' </summary>
    ''' <param name="ComprobanteInfo">Objeto Comprobante</param>
    ''' <param name="Book_Name">Nombre Libro</param>
    ''' <param name="Transaction">Indica si es transaccional</param>
    ''' <returns>Return the save status</returns>
    Public Function Insert(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The book id is looked up through a separate object that gets only the connection
            ' string, not the Transaction argument. The id is not sent as a column; it is only
            ' copied onto ComprobanteInfo after the insert succeeds.
            Dim cls_book As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            Dim BookId As Integer = cls_book.GetBookId(Book_Name)
            Dim listFieldsValues As New List(Of CLS_FieldValues)
            ' IndexOf returns -1 when the text has no "<" and 0 when the text already starts with
            ' one, so only a positive index triggers trimming. For example, "abc<x/>" gives 3 and
            ' is cut to "<x/>". The trimmed text replaces the caller's CFDXML. If CFDXML is
            ' Nothing, this call throws, and the Catch block rethrows the error.
            Dim startPosition As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            If startPosition > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(startPosition, ComprobanteInfo.CFDXML.Length - startPosition)
            End If

            ' Each CLS_FieldValues pairs a column name with a string value and a field type that
            ' tells the insert routine how to treat the text. Numeric and date properties become
            ' text through CStr, which uses the current culture's number and date formats, so the
            ' FieldType carries their real meaning.
            With ComprobanteInfo
                listFieldsValues.Add(New CLS_FieldValues("Certificado", .CertificateSerialNumber, ModEnums.FieldType.Text))
                ' Trim also removes trailing whitespace, which the IndexOf step above leaves in
                ' place.
                listFieldsValues.Add(New CLS_FieldValues("CFD_XML", .CFDXML.Trim(), ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Sello_Digital", .DigitalSeal, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Folio_Aprobacion", CStr(.FolioApprovalNumber), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Numero_Control", .FolioNumber, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Ano_Aprobacion", CStr(.FolioApprovalYear), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Serie", .FolioSeries, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Cadena_Original", .OriginalString, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Email_", .Email, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Fecha_Emision", CStr(.InvoiceDate), ModEnums.FieldType.Datetime))
                listFieldsValues.Add(New CLS_FieldValues("Tipo_Comprobante", CStr(.OperationType), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Serie_Id", CStr(.SerieId), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Libro_Serie_Id", CStr(.OperationBookId), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Operacion_Id", CStr(.OperationId), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Rfc_Receptor", .ReceptorRfc, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Receptor", .ReceptorName, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Respuesta", .ReceptorResponse, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Subtotal", CStr(.SubTotal), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Descuento", CStr(.Descuento), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Tasa", CStr(.TasaIVA), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Iva", CStr(.Iva), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Ret_Iva", CStr(.IvaRetenido), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Ret_Isr", CStr(.IsrRetenido), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Total", CStr(.Total), ModEnums.FieldType.Number))
                ' Boolean flags are stored as the numbers 1 or 0. IIf returns an Object that CStr
                ' turns into "1" or "0". IIf evaluates both branches, which is harmless here
                ' because both are constants.
                listFieldsValues.Add(New CLS_FieldValues("Cancelado", CStr(IIf(.IsCancelled, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Enviado", CStr(IIf(.IsSent, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Numero_De_Control", .NumeroControl, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Orden_Compra", .NumeroOrden, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Lote", .NumeroRemision, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Numero_Pedimento", .Pedimento, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Fecha_Pedimento", .FechaPedimento, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Aduana_Sat", .Aduana, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Pagado", CStr(IIf(.IsPaid, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Programado", CStr(IIf(.IsProgramado, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("UUID", .UUID, ModEnums.FieldType.Text))
                ' The timbrado date is sent only when it is later than 1 Jan 1950. An unset Date
                ' (1 Jan 0001) leaves this column out of the list entirely, so the stored value
                ' then comes from whatever the table supplies for a missing column.
                If .FechaTimbrado > #1/1/1950# Then listFieldsValues.Add(New CLS_FieldValues("Fecha_Timbrado", CStr(.FechaTimbrado), ModEnums.FieldType.Datetime))
                listFieldsValues.Add(New CLS_FieldValues("Emisor_Clave", .EmisorClave, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Emisor_Rfc", CStr(.EmisorRFC), ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Razon_Social_Emisor", CStr(.EmisorName), ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Paridad", CStr(.Paridad), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Clave_Cliente", .ClaveCliente, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Guardata", CStr(IIf(.IsInGuardata, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Vigente", CStr(IIf(.IsValid, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Cancelada_en_guardata", CStr(IIf(.IsCancelledInGuardata, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("PSE", .PSECFDI, ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Estatus_Relacion", CStr(IIf(.EstatusRelacion, 1, 0)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Sucursal", .Sucursal, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Total_Letras", .TotalEnLetras, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("No_Cert_SAT", .CertificadoSAT, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Timbre_Digital_SAT", .TimbreDigital, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Lugar_Expedicion", .LugarExpedicion, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("Estado_Pagado", CStr(.EstadoPagado), ModEnums.FieldType.Number))
                ' The cancellation status is converted to its Integer value before CStr, so the
                ' column gets the numeric code and not the enum member's name.
                listFieldsValues.Add(New CLS_FieldValues("Estatus_Cancelacion", CStr(CType(.EstatusCancelacion, Integer)), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("PSE_CFDI_CAN", CStr(.PSECFDICAN), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Folio_Cancelacion", .FolioCancelacion, ModEnums.FieldType.Text))
                listFieldsValues.Add(New CLS_FieldValues("ClienteId", CStr(.IDCliente), ModEnums.FieldType.Number))
                listFieldsValues.Add(New CLS_FieldValues("Agrupacion_Id", CStr(.AgrupacionId), ModEnums.FieldType.Number))
            End With
            ' The column list, the caller's Transaction and the connection string are passed
            ' through. The returned Integer is taken to be the id of the new row.
            Dim result As Integer = Functions.InsertinBook(Book_Name, listFieldsValues, Nothing, Transaction, ConnectionString)
            ' Writing the id and book id back onto the object lets callers link later records to
            ' this comprobante without another query.
            ComprobanteInfo.Id = result
            ComprobanteInfo.ComprobanteBookId = BookId
            Return result
        Catch ex As Exception
            ' Any failure, from the book lookup, the XML handling or the insert, reaches the
            ' caller; no partial result is returned and the object's Id is left unchanged.
            Throw ex
        End Try

    End Function

#End Region


#End Region
End Class
