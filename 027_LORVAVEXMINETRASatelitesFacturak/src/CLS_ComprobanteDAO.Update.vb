' Updates an existing comprobante record, identified by its Id, in a monthly book table. The
' overloads without a book name build one from "cat_comprobante_" plus a four-digit year and a
' two-digit month, or use the bare prefix for years before 2010, and then delegate to another
' Update overload. The core overload, which takes a book name and a transaction, does the real
' work. It cuts any text before the XML, builds a list of column, value and type entries from the
' info object, and hands the list to Functions.UpdateinBook. It returns the Id when the update
' reports success and 0 otherwise, and it also sets the info object's ComprobanteBookId.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "INSERT | UPDATE"

    ''' <summary>
    ''' Metodo para actualizar un Comprobante
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The book id is looked up by name on a separate CLS_Conf_Bloq object that uses this
            ' DAO's connection string, not the passed transaction. It is copied onto
            ' ComprobanteInfo only at the end, after UpdateinBook returns without throwing.
            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}.GetBookId(Book_Name)
            Dim Result As Integer = 0

            ' Holds one CLS_FieldValues per column to write. Each entry carries the enum member's
            ' name as the column name, the value from ComprobanteInfo, and the FieldType tag for
            ' the data layer. A column that is not added to this list is not part of the update.
            Dim Registro_Comprobante As New List(Of CLS_FieldValues)


            'Se trata de establecer el origen del CFD mandando solo la parte importante
            Dim Index As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            ' IndexOf gives -1 when there is no "<" and 0 when the XML already starts with it, and
            ' in both cases the string is kept as it is. For "abc<x/>", Index is 3 and
            ' Substring(3, 7 - 3) leaves "<x/>". A Nothing CFDXML makes IndexOf throw, and that
            ' exception reaches the caller through the Catch. The cut rewrites
            ' ComprobanteInfo.CFDXML itself, so the caller's object keeps the shortened text.
            If Index > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(Index, ComprobanteInfo.CFDXML.Length - Index)
            End If

            With ComprobanteInfo
                'Cfds
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.CertificateSerialNumber.ToString, .CertificateSerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String)) 'Numero de certificado del CFD
                ' Trim drops trailing whitespace, and drops leading whitespace only when the text
                ' has no "<" at all. The trimmed copy is what gets written, while
                ' ComprobanteInfo.CFDXML itself is left untrimmed.
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.CFDXML.ToString, .CFDXML.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.DigitalSeal.ToString, .DigitalSeal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.FolioApprovalNumber.ToString, .FolioApprovalNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer)) 'Número de aprobacion del CFD
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.FolioNumber.ToString, .FolioNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.FolioApprovalYear.ToString, .FolioApprovalYear, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))  'Número de ano de aprobacion del CFD
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.FolioSeries.ToString, .FolioSeries, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.OriginalString.ToString, .OriginalString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.Version.ToString, .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.Email.ToString, .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.InvoiceDate.ToString, .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_DateTime))

                'ComprobanteS
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.OperationType.ToString, .OperationType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.SerieId.ToString, .SerieId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.OperationBookId.ToString, .OperationBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.OperationId.ToString, .OperationId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.ReceptorRFC.ToString, .ReceptorRfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.ReceptorName.ToString, .ReceptorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.ReceptorResponse.ToString, .ReceptorResponse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.SubTotal.ToString, .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Descuento.ToString, .Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.TasaIVA.ToString, .TasaIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IVA.ToString, .Iva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IVARetenido.ToString, .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.ISRRetenido.ToString, .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Total.ToString, .Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                ' Boolean flags are stored as the integer 1 or 0 through IIf, so a True
                ' IsCancelled is written as 1. IsSent, IsPaid, IsProgramado, the Guardata flags,
                ' IsValid and EstatusRelacion follow the same pattern.
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsCancelled.ToString, IIf(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsSent.ToString, IIf(.IsSent, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))  'Esta enviado
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.NumeroControl.ToString, .NumeroControl, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.NumeroOrden.ToString, .NumeroOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.NumeroRemision.ToString, .NumeroRemision, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Pedimento.ToString, .Pedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.FechaPedimento.ToString, .FechaPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Aduana.ToString, .Aduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsPaid.ToString, IIf(.IsPaid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))  'Se pagó
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsProgramado.ToString, IIf(.IsProgramado, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.UUID.ToString, .UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                ' FechaTimbrado is written only when it is later than 1 January 1950. An unset
                ' DateTime, whose value is 1 January 0001, is therefore left out of the field list
                ' instead of being written.
                If .FechaTimbrado > New DateTime(1950, 1, 1) Then
                    Registro_Comprobante.Add(New CLS_FieldValues(CfdGenericFields.FechaTimbrado.ToString, .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_DateTime))
                End If

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EmisorClave.ToString, .EmisorClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EmisorRFC.ToString, .EmisorRFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EmisorName.ToString, .EmisorName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Moneda.ToString, .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Paridad.ToString, .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.ClaveCliente.ToString, .ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Departamento.ToString, .Departamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsInGuardata.ToString, IIf(.IsInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsValid.ToString, IIf(.IsValid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IsCancelledInGuardata.ToString, IIf(.IsCancelledInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                ' PSECFDI is always written, even when it is 0, unlike PSECFDICAN below, which is
                ' skipped unless it is positive.
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.PSECFDI.ToString, .PSECFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.TotalEnLetras.ToString, .TotalEnLetras, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.CertificadoSAT.ToString, .CertificadoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.TimbreDigital.ToString, .TimbreDigital, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EstatusRelacion.ToString, IIf(.EstatusRelacion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.Sucursal.ToString, .Sucursal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.LugarExpedicion.ToString, .LugarExpedicion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EstadoPagado.ToString, .EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.EstatusCancelacion.ToString, .EstatusCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                ' PSECFDICAN is added only when it is positive, so a zero or negative value leaves
                ' that column out of this update.
                If .PSECFDICAN > 0 Then
                    Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.PSECFDICAN.ToString, .PSECFDICAN, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
                End If
                ' FolioCancelacion is omitted when it is Nothing, empty or only whitespace, so an
                ' update without a cancellation folio does not send a blank one.
                If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.FolioCancelacion.ToString, .FolioCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_String))

                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.IDCliente.ToString, .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))

                ' Para indicar una agrupación de comprobantes ya sea facturas o notas cargo / credito
                Registro_Comprobante.Add(New CLS_FieldValues(ComprobanteGenericFields.AgrupacionId.ToString, .AgrupacionId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LORVAVEX_Integer))
            End With

            ' UpdateinBook receives the book name, the field list, Nothing as its third argument,
            ' the record Id, the caller's transaction and the connection string. Its integer
            ' result is only tested for being greater than zero.
            Result = Functions.UpdateinBook(Book_Name, Registro_Comprobante, Nothing, ComprobanteInfo.Id, Transaction, Me.ConnectionString)

            ' This is set whether or not Result was positive, as long as the update call did not
            ' throw.
            ComprobanteInfo.ComprobanteBookId = BookId

            ' IIf returns an Object, which is converted to Integer on return. The result is the
            ' record Id when UpdateinBook reported a positive result, otherwise 0. A comprobante
            ' whose Id is 0 therefore returns 0 either way.
            Return IIf(Result > 0, ComprobanteInfo.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Metodo para actualizar un Comprobante
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As DateTime = Nothing) As Integer
        Try
            ' Chooses the monthly book from Fechafacturacion when one is given, otherwise from
            ' InvoiceDate, and runs the update inside the caller's transaction.
            Dim ID As Integer = 0
            Dim Book_Name As String = ""
            Dim Year As String
            Dim Month As String

            ' An omitted Fechafacturacion is Nothing, which for DateTime is DateTime.MinValue.
            ' Explicitly passing MinValue therefore also falls back to InvoiceDate.
            If Fechafacturacion <> Nothing Then
                Year = Format(Fechafacturacion.Year, "0000")
                ' The month is zero-padded by hand, so month 3 becomes "03" and month 11 stays
                ' "11". IIf evaluates both branches, but each branch only builds a string.
                Month = CStr(IIf(Fechafacturacion.Month < 10, String.Format("0{0}", Fechafacturacion.Month), Fechafacturacion.Month.ToString))
            Else
                Year = Format(ComprobanteInfo.InvoiceDate.Year, "0000")
                Month = CStr(IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString))
            End If
            ' With Fechafacturacion set to 15 March 2023, the name is "cat_comprobante_202303".
            Book_Name = String.Format("{0}{1}{2}", "cat_comprobante_", Year, Month)
            ' The pre-2010 test always reads InvoiceDate, even when Fechafacturacion chose the
            ' year and month. An InvoiceDate in 2009 sends the update to the bare
            ' "cat_comprobante_" book whatever Fechafacturacion is. An InvoiceDate in 2012 with a
            ' Fechafacturacion in January 2008 still gives "cat_comprobante_200801".
            If ComprobanteInfo.InvoiceDate.Year < 2010 Then Book_Name = "cat_comprobante_"
            ' The core overload's result is passed straight back: the Id on success, otherwise 0.
            ID = Update(ComprobanteInfo, Book_Name, Transaction)
            Return ID
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Metodo para actualizar un Comprobante
    ''' </summary>
    Public Function Update(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Derives the book name from InvoiceDate alone and passes it to the Update overload that
        ' takes a book name but no transaction.
        Dim Fecha As DateTime
        Dim Year As String
        Dim Month As String
        Dim Book_Name As String
        Try
            Fecha = ComprobanteInfo.InvoiceDate
            Year = Format(Fecha.Year, "0000")
            Fecha = ComprobanteInfo.InvoiceDate
            ' Uses the same manual padding as the transactional overload, so an InvoiceDate of 2
            ' November 2015 gives "11" and the book "cat_comprobante_201511".
            Month = CStr(IIf(Fecha.Month < 10, String.Format("0{0}", Fecha.Month), Fecha.Month.ToString))
            Book_Name = String.Format("{0}{1}{2}", "cat_comprobante_", Year, Month)
            ' Any InvoiceDate year before 2010 selects the unsuffixed book "cat_comprobante_".
            ' This includes an unset DateTime in year 1.
            If Fecha.Year < 2010 Then Book_Name = "cat_comprobante_"
            Return Update(ComprobanteInfo, Book_Name)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
