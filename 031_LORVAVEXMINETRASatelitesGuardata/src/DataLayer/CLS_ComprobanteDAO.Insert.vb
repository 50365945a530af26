' Inserts one comprobante row into a named book as part of a transaction the caller supplies. The
' method looks up the book's id with a CLS_Conf_Bloq reader. It removes any characters before the
' first "<" in the XML and flattens the entity's properties into a list of column name, value and
' type entries. InsertinBook then writes that list. The new row id and the book id are stored back
' on the entity that was passed in, so the caller's object changes as a side effect, and the row
' id is also returned.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


#Region " Insert "
    ''' <summary>
    ''' ComprobanteInfo.CFDXML must not be Nothing, because IndexOf is called on it before anything
    ''' else. Book_Name is used twice, once for the id lookup and once for the insert, so both refer
    ''' to the same book.
    ''' </summary>
    Public Function Insert(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
        ' Any exception, from the lookup or the insert, reaches the caller. The caller owns
        ' Transaction and decides whether to roll it back.
        Try

            ' The lookup object gets this DAO's connection string so it reads from the same
            ' database. It is not given Transaction, so it does not take part in the caller's
            ' transaction.
            Dim bdao As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq With {
                .ConnectionString = ConnectionString
            }
            Dim ComprobanteBookId As Integer = bdao.GetBookId(Book_Name)
            Dim FieldValuesList As New List(Of CLS_FieldValues)
            ' IndexOf returns -1 when there is no "<" and 0 when the text already starts with it.
            ' In both cases the condition below is false and the XML is left as it is.
            Dim index As Integer = ComprobanteInfo.CFDXML.IndexOf("<")

            If index > 0 Then
                ' The Substring length is the rest of the string, so everything from the first "<"
                ' onward is kept. For example, "ab<x/>" has an index of 2 and becomes "<x/>". This
                ' rewrites the caller's property, not just the value that is stored.
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(index, ComprobanteInfo.CFDXML.Length - index)
            End If
            With ComprobanteInfo
                FieldValuesList.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, FieldType.NORMAL))
                ' Trim applies only to the stored value, so leading and trailing whitespace goes
                ' into the column without being kept on the entity.
                FieldValuesList.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioSeries", .FolioSeries, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("OriginalString", .OriginalString, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Version", .Version, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Email", .Email, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.Fecha))
                FieldValuesList.Add(New CLS_FieldValues("OperationType", .OperationType, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("SerieId", .SerieId, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("OperationId", .OperationId, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorName", .ReceptorName, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("SubTotal", .SubTotal, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Descuento", .Descuento, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IVA", .Iva, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Total", .Total, FieldType.Numerico))
                ' Boolean flags are stored as 1 or 0 under the Numerico type. IIf returns Object,
                ' so the value reaches CLS_FieldValues boxed. The other IIf(..., 1, 0) entries
                ' below follow the same pattern.
                FieldValuesList.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("NoControl", .NumeroControl, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("NoRemision", .NumeroRemision, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Pedimento", .Pedimento, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Aduana", .Aduana, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("UUID", .UUID, FieldType.NORMAL))
                ' The timbrado date is written only when it is later than 1 January 1950. An unset
                ' Date, which defaults to 1 January 0001, leaves the column out of the insert
                ' altogether instead of writing that placeholder.
                If .FechaTimbrado > #01/01/1950# Then
                    FieldValuesList.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, FieldType.Fecha))
                End If
                FieldValuesList.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("EmisorName", .EmisorName, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Moneda", .Moneda, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("IsInGuardata", IIf(.IsInGuardata, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("IsCancelledInGuardata", IIf(.IsCancelledInGuardata, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, FieldType.Numerico))
                ' EstatusRelacion is treated as a truth value here and reduced to 1 or 0, like the
                ' other flags above.
                FieldValuesList.Add(New CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("Sucursal", .Sucursal, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Numerico))
                ' EstatusCancelacion is converted to Integer explicitly before it is stored as a
                ' number.
                FieldValuesList.Add(New CLS_FieldValues("EstatusCancelacion", CInt(.EstatusCancelacion), FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion, FieldType.NORMAL))
                FieldValuesList.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Numerico))
                FieldValuesList.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, FieldType.Numerico))

            End With

            ' Transaction is passed through, so the row commits or rolls back with the caller's
            ' other work. The returned Integer is used as the new row's id.
            Dim ComprobanteId As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Book_Name, FieldValuesList, Nothing, Transaction, ConnectionString)

            ' Both ids are written back so the caller can read them from the entity after the
            ' insert, without needing to use the return value.
            ComprobanteInfo.Id = ComprobanteId
            ComprobanteInfo.ComprobanteBookId = ComprobanteBookId

            Return ComprobanteId
        Catch ex As Exception

            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
