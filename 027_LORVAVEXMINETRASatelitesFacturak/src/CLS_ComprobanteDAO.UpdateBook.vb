' Writes comprobante records back into a book through Functions.UpdateinBook. Each method packs
' the columns to change into a list of CLS_FieldValues, each holding a column name, a value and a
' ModEnums.FieldType, and passes that list with the record Id and the class's ConnectionString.
' The full Update rewrites nearly every column from a CLS_ComprobanteInfo and then stores the
' book's numeric id on that object. The narrower methods change only the email, the relation list
' or the send status. UpdateEmail and UpdateStatusEnvio address the book by ComprobanteBookId
' rather than by name, so that property must already hold the right id, for example one set by a
' previous full Update.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Full update of one record, located by ComprobanteInfo.Id in the book named Book_Name. It
    ''' returns that Id when UpdateinBook reports a positive result and 0 otherwise. It also changes
    ''' the passed object: CFDXML may be trimmed and ComprobanteBookId is overwritten.
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer

        Try
            ' CLS_Conf_Bloq gets this DAO's connection string before GetBookId is called, and it
            ' turns the book name into the numeric id that is stored on ComprobanteInfo after the
            ' update.
            Dim CLS_ComprobanteBook As New CLS_Conf_Bloq
            CLS_ComprobanteBook.ConnectionString = ConnectionString
            Dim ComprobanteBookId As Integer = CLS_ComprobanteBook.GetBookId(Book_Name)
            Dim Update_Values As New List(Of CLS_FieldValues)
            Dim p_return As Integer
            ' IndexOf is case-sensitive here, so only an uppercase "<CFDI" counts as a match. If
            ' CFDXML is Nothing, this line raises NullReferenceException before anything is
            ' written.
            Dim pos As Integer = ComprobanteInfo.CFDXML.IndexOf("<CFDI")

            ' With input such as "<?xml ...?><CFDI:Comprobante ...>", pos is the offset of
            ' "<CFDI", and everything before it is dropped. A pos of 0 (the text already starts
            ' there) or -1 (no match) leaves the text untouched.
            If pos > 0 Then
                ' Substring(pos, Length - pos) keeps the text from pos to the end. The result is
                ' written back into the caller's object, so the caller sees the trimmed XML after
                ' this call.
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(pos, ComprobanteInfo.CFDXML.Length - pos)
            End If

            With ComprobanteInfo
                ' The list order follows these Add calls; each column name is the first argument
                ' and is paired with the property of the same or similar name.
                Update_Values.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("CFDXML", .CFDXML, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioSeries", .FolioSeries, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("OriginalString", .OriginalString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Version", .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                Update_Values.Add(New CLS_FieldValues("OperationType", .OperationType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("SerieId", .SerieId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("OperationId", .OperationId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("ReceptorRfc", .ReceptorRfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("ReceptorName", .ReceptorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("SubTotal", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Descuento", .Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Iva", .Iva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Total", .Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Pedimento", .Pedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("FechaPedimento", .FechaPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Aduana", .Aduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Boolean flags are stored as 1 for True and 0 for False. The same IIf pattern is
                ' used for IsPaid, IsProgramado, IsInGuardata, IsValid, IsCancelledInGuardata and
                ' EstatusRelacion.
                Update_Values.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("NumeroControl", .NumeroControl, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("NumeroOrden", .NumeroOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("NumeroRemision", .NumeroRemision, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("UUID", .UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' FechaTimbrado is added only when it is later than 1 January 1950. An
                ' uninitialised Date is 1 January 0001, which fails this test, so that column is
                ' simply absent from the list sent to UpdateinBook.
                If .FechaTimbrado > New Date(1950, 1, 1) Then
                    Update_Values.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                End If

                Update_Values.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EmisorName", .EmisorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Moneda", .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Paridad", .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("Departamento", .Departamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IsInGuardata", IIf(.IsInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("IsCancelledInGuardata", IIf(.IsCancelledInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PDFFile", .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Sucursal", .Sucursal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                ' CInt passes EstatusCancelacion as an Integer value to match its
                ' FieldType.Integer tag.
                Update_Values.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("IDCliente", .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
            End With

            ' The record is selected by ComprobanteInfo.Id in the book named Book_Name, and the
            ' third argument is passed as Nothing. p_return is only compared with zero below.
            p_return = Functions.UpdateinBook(Book_Name, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

            ' This assignment runs after UpdateinBook returns, whatever its result, so UpdateEmail
            ' and UpdateStatusEnvio can later address the same book by number. If UpdateinBook
            ' throws, this line is skipped and the old value remains.
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId

            ' For example, p_return = 1 with Id = 42 returns 42, while p_return = 0 returns 0. IIf
            ' yields an Object that is converted to the Integer return type, so a record whose Id
            ' is 0 cannot be told apart from a failed update.
            Return IIf(p_return > 0, ComprobanteInfo.Id, 0)

        Catch ex As Exception
            ' Any exception from the lookup, the XML trimming or the update reaches the caller.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' This overload writes only the Email column of record Id in the book named Book_Name. It
    ''' always returns 1 and ignores UpdateinBook's result, so a failure shows up only as an
    ''' exception.
    ''' </summary>
    Public Function Update(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer

        Try

            Dim Update_Values As New List(Of CLS_FieldValues)

            ' Valor is stored as text exactly as given, with no check for being empty or Nothing.
            Update_Values.Add(New CLS_FieldValues("Email", Valor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            Functions.UpdateinBook(Book_Name, Update_Values, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as the previous overload, but the only column written is ListaRelacion. It
    ''' likewise returns 1 whenever no exception occurs.
    ''' </summary>
    Public Function UpdateLista(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer

        Try

            Dim Update_Values As New List(Of CLS_FieldValues)

            Update_Values.Add(New CLS_FieldValues("ListaRelacion", Valor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            Functions.UpdateinBook(Book_Name, Update_Values, Nothing, Id, ConnectionString)
            Return 1
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes only the Email property of ComprobanteInfo. The book is chosen by ComprobanteBookId
    ''' rather than by name, and UpdateinBook's result is returned unchanged instead of being mapped
    ''' to the Id.
    ''' </summary>
    Public Function UpdateEmail(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim Update_Values As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                Update_Values.Add(New CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            End With
            ' ComprobanteInfo.Id selects the record, and the numeric overload of UpdateinBook is
            ' used here.
            Return Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the send-status group in one call: IsSent as 1 or 0, plus Email and PDFFile. The book
    ''' is addressed by ComprobanteBookId, as in UpdateEmail, and UpdateinBook's result is returned
    ''' directly.
    ''' </summary>
    Public Function UpdateStatusEnvio(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim Update_Values As New List(Of CLS_FieldValues)
            With ComprobanteInfo
                ' The same Boolean-to-1/0 conversion as in the full Update, so both methods store
                ' IsSent in the same form.
                Update_Values.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                Update_Values.Add(New CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                Update_Values.Add(New CLS_FieldValues("PDFFile", .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            End With
            Return Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, Update_Values, Nothing, ComprobanteInfo.Id, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
