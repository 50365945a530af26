' Updates one stored comprobante row in a book table chosen by month, by turning the info object's
' properties into a list of column/value pairs and passing it to the book update routine. Both
' shorter overloads build a book name from a date and then call the overload that takes an
' explicit book name. That overload does the field mapping and the update. On success it writes
' the book id back onto the info object and returns the record's id; otherwise it returns zero.
' Each overload rethrows any exception it catches.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.ControlClasses

Namespace DataLayer
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Updates the row whose id is ComprobanteInfo.Id in the named book, inside Transaction when
    ''' one is given. It returns that id when the update routine reports a positive count, otherwise
    ''' 0.
    ''' </summary>
    Public Overloads Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            'Obteniendo el Id del Libro.
            Dim l_Book_Dao As New eBOOK.DataLayer.CLS_Conf_Bloq()
            ' The book lookup uses this DAO's connection string, so the id comes from the same
            ' database the update writes to.
            l_Book_Dao.ConnectionString = Me.ConnectionString
            ' The id is read here but is stored on ComprobanteInfo only after the update call
            ' returns.
            Dim l_Book_Id As Integer = l_Book_Dao.GetBookId(Book_Name)
            Dim l_ls_FVs As New List(Of CLS_FieldValues)
            ' CFDXML must not be Nothing here, because IndexOf is called on it directly.
            Dim l_Pos = ComprobanteInfo.CFDXML.IndexOf("<")
            ' Drops any text before the first "<" so the stored XML begins at its first tag. For
            ' example, "xx<cfdi" gives l_Pos 2 and keeps "<cfdi". A position of 0, or -1 when
            ' there is no "<", leaves the text as is. The change is made on the caller's object.
            If l_Pos > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(l_Pos, ComprobanteInfo.CFDXML.Length - l_Pos)
            End If

            With ComprobanteInfo
                l_ls_FVs.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber))
                ' The XML is also trimmed of surrounding whitespace before it is stored.
                l_ls_FVs.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim))
                l_ls_FVs.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal))
                ' The third argument tags numeric and date columns; pairs without it use the
                ' constructor's default field type.
                l_ls_FVs.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                l_ls_FVs.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("FolioSeries", .FolioSeries))

                l_ls_FVs.Add(New CLS_FieldValues("OriginalString", .OriginalString))
                l_ls_FVs.Add(New CLS_FieldValues("Version", .Version))
                l_ls_FVs.Add(New CLS_FieldValues("Email", .Email))
                l_ls_FVs.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                l_ls_FVs.Add(New CLS_FieldValues("OperationType", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("SerieId", .SerieId, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("OperationId", .OperationId, eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                l_ls_FVs.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc))
                l_ls_FVs.Add(New CLS_FieldValues("ReceptorName", .ReceptorName))
                l_ls_FVs.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse))
                l_ls_FVs.Add(New CLS_FieldValues("SubTotal", .SubTotal, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("Descuento", .Descuento, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' These three amounts are converted to text with CStr, which follows the current
                ' culture's number format, and are then tagged Numeric.
                l_ls_FVs.Add(New CLS_FieldValues("IVA", CStr(.Iva), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IvaRetenido", CStr(.IvaRetenido), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IsrRetenido", CStr(.IsrRetenido), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("Total", .Total, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' Each Boolean is stored as 1 or 0. IIf returns Object, so the value passed is a
                ' boxed Integer.
                l_ls_FVs.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("NoControl", .NumeroControl))
                l_ls_FVs.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden))
                l_ls_FVs.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
                l_ls_FVs.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                ' FechaPedimento is passed without a field type, unlike InvoiceDate and
                ' FechaTimbrado.
                l_ls_FVs.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento))
                l_ls_FVs.Add(New CLS_FieldValues("Aduana", .Aduana))
                l_ls_FVs.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IsProgramado", IIf(.IsProgramado, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("UUID", .UUID))
                ' FechaTimbrado is added only when it is later than 1 Jan 1950. An unset Date
                ' (0001-01-01) is therefore left out of the field list instead of being written.
                If .FechaTimbrado > New Date(1950, 1, 1) Then
                    l_ls_FVs.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If

                l_ls_FVs.Add(New CLS_FieldValues("EmisorClave", .EmisorClave))
                l_ls_FVs.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC))
                l_ls_FVs.Add(New CLS_FieldValues("EmisorName", .EmisorName))
                l_ls_FVs.Add(New CLS_FieldValues("Moneda", .Moneda))

                l_ls_FVs.Add(New CLS_FieldValues("Paridad", .Paridad, eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                l_ls_FVs.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente))
                l_ls_FVs.Add(New CLS_FieldValues("Departamento", .Departamento))

                l_ls_FVs.Add(New CLS_FieldValues("IsInGuardata", IIf(.IsInGuardata, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("IsCancelledInGuardata", IIf(.IsCancelledInGuardata, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                l_ls_FVs.Add(New CLS_FieldValues("PSECFDI", .PSECFDI, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("TotalEnLetras", .TotalEnLetras))
                l_ls_FVs.Add(New CLS_FieldValues("CertificadoSAT", .CertificadoSAT))
                l_ls_FVs.Add(New CLS_FieldValues("TimbreDigital", .TimbreDigital))
                l_ls_FVs.Add(New CLS_FieldValues("EstatusRelacion", IIf(.EstatusRelacion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                l_ls_FVs.Add(New CLS_FieldValues("Sucursal", .Sucursal))
                l_ls_FVs.Add(New CLS_FieldValues("LugarExpedicion", .LugarExpedicion))
                l_ls_FVs.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, eBOOK.DataLayer.ModEnums.FieldType.Numeric))

                l_ls_FVs.Add(New CLS_FieldValues("EstatusCancelacion", .EstatusCancelacion, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' PSECFDICAN is included only when positive, and FolioCancelacion only when it is
                ' not blank. Zero, Nothing or whitespace values leave these columns out of the
                ' list.
                If .PSECFDICAN > 0 Then
                    l_ls_FVs.Add(New CLS_FieldValues("PSECFDICAN", .PSECFDICAN, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                End If
                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then
                    l_ls_FVs.Add(New CLS_FieldValues("FolioCancelacion", .FolioCancelacion))
                End If

                l_ls_FVs.Add(New CLS_FieldValues("IDCliente", .IDCliente, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                l_ls_FVs.Add(New CLS_FieldValues("AgrupacionId", .AgrupacionId, eBOOK.DataLayer.ModEnums.FieldType.Numeric))
            End With

            ' Transaction can be Nothing, as the single-argument overload passes it.
            Dim l_Result As Integer = eBOOK.DataLayer.Functions.UpdateinBook(Book_Name, l_ls_FVs, Nothing, ComprobanteInfo.Id, Transaction, Me.ConnectionString)

            ComprobanteInfo.ComprobanteBookId = l_Book_Id
            ' With l_Result 1 the method returns ComprobanteInfo.Id; with 0 it returns 0. IIf
            ' evaluates both branches and the result is converted from Object to Integer.
            Return IIf(l_Result > 0, ComprobanteInfo.Id, 0)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Picks the book from Fechafacturacion when it is supplied, otherwise from InvoiceDate, then
    ''' calls the book-name overload with the given transaction.
    ''' </summary>
    Public Overloads Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As Date = Nothing) As Integer
        Try
            Dim mes As String
            Dim ano As String
            ' A Date set to Nothing equals Date.MinValue. Omitting the argument, or passing
            ' MinValue, therefore falls back to InvoiceDate.
            If Fechafacturacion <> Nothing Then
                ' The "0#" format leaves a four-digit year unchanged, so 2023 gives "2023".
                ano = Format(Fechafacturacion.Year, "0#")
                ' Months are padded to two digits: March gives "03", November gives "11".
                mes = IIf(Fechafacturacion.Month < 10, $"0{Fechafacturacion.Month}", Fechafacturacion.Month.ToString)
            Else
                ano = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                mes = IIf(ComprobanteInfo.InvoiceDate.Month < 10, $"0{ComprobanteInfo.InvoiceDate.Month}", ComprobanteInfo.InvoiceDate.Month.ToString)
            End If

            ' For example, InvoiceDate in March 2023 gives m_BookNamePrefix followed by "202303".
            Dim Book_Name = $"{m_BookNamePrefix}{ano}{mes}"
            ' This test always reads InvoiceDate, even when Fechafacturacion chose the month. Any
            ' invoice dated before 2010 goes to the book named by the bare prefix.
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                Book_Name = m_BookNamePrefix
            End If
            Return Update(ComprobanteInfo, Book_Name, Transaction)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same naming rule as the transaction overload, but it always uses InvoiceDate and runs the
    ''' update with no transaction.
    ''' </summary>
    Public Overloads Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim ano As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            ' Pads the month the same way, so January gives "01".
            Dim mes As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, $"0{ComprobanteInfo.InvoiceDate.Month}", ComprobanteInfo.InvoiceDate.Month.ToString)
            Dim Book_Name = $"{m_BookNamePrefix}{ano}{mes}"

            ' Pre-2010 invoices use the bare prefix here too, so both convenience overloads
            ' resolve the same book for the same InvoiceDate.
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then
                Book_Name = m_BookNamePrefix
            End If
            Return Update(ComprobanteInfo, Book_Name, Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
