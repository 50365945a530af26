Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer.Interfaces
    Partial Public Class CLS_ConcentradorDAO

        Public Function InsertToHub(row As DataRow, project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo,
                                    hub As EntityObjects.Interfaces.CLS_ConcentradorInfo,
                                    connectionStringLocal As String, connectionStringRemote As String) As Object

            Try
                ' A null row returns without error. On every path the function returns Nothing, so
                ' failure is signalled only by an exception.
                If row Is Nothing Then Return Nothing

                Dim prefacturaId As Integer
                Dim sucursal As Object

                Dim Comprobante As New CLS_ComprobanteInfo
                ' The comprobante built here is used only for the existence check against both
                ' databases.
                Comprobante = llenado(row)

                Dim bookServiceIva = New BusinessLayer.CLS_ComprobanteBAL()
                ' When the invoice already exists in the hub, the whole row is rejected with an
                ' exception rather than skipped. Serie, Folio and Fecha are included in the
                ' message to identify it.
                If bookServiceIva.ExisteComprobanteConcentrador(Comprobante, connectionStringLocal, connectionStringRemote) Then

                    Dim CX As String = CType(IIf(IsDBNull(row("Serie")), String.Empty, row("Serie")), String)
                    Dim CY As String = CType(IIf(IsDBNull(row("Folio")), String.Empty, row("Folio")), String)
                    Dim CZ As String = CType(IIf(IsDBNull(row("Fecha")), String.Empty, row("Fecha")), String)

                    ' Serie, Folio and Fecha are converted to text only for this message, and
                    ' nulls show as empty.
                    Throw New Exception("No se pudo dar de alta en el book comprobante la serie " & CX & " es la operación: " & CY & " Con la fecha: " & CZ)

                End If

                prefacturaId = 0
                sucursal = IIf(IsDBNull(row("Serie")), String.Empty, row("Serie"))
                ' Only the first detail whose serieSucursal equals the row's Serie is used.
                ' prefacturaId stays 0 when nothing matches, and the row is then rejected.
                For Each detail In hub.Detalle
                    If sucursal = detail.serieSucursal Then
                        ' bookDestino must fit in Int16. Values above 32767 make Convert.ToInt16
                        ' throw OverflowException.
                        prefacturaId = Convert.ToInt16(detail.bookDestino)
                        Exit For
                    End If
                Next
                If prefacturaId = 0 Then
                    Throw New Exception("La Serie " & sucursal & " se encuentra asignada a más de un libro origen")
                End If

                Dim sbSerie = New BusinessLayer.CLS_SerieBAL()
                ' The series is looked up in the central database. At the later lookup the
                ' overload without a connection string is used.
                Dim srieAcumulado As CLS_SerieInfo = sbSerie.GetSeriesBySerie(sucursal, connectionStringRemote)

                If srieAcumulado Is Nothing Then
                    Throw New Exception("La Serie " & sucursal & " no existe.")
                End If

                Dim srieAcumuladoId As Integer = srieAcumulado.BookId

                ' The destination book in the hub settings must be the same book the series
                ' belongs to in the central database. If they differ, the row is rejected before
                ' anything is written.
                If prefacturaId <> srieAcumuladoId Then
                    Throw New Exception("El Libro asignado para la " & "Serie " & prefacturaId & " " & sucursal & " no corresponde al libro destino de la serie.")
                End If

                Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG

                Dim documentValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With documentValues
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoCertificado", IIf(IsDBNull(row("NoCertificado")), String.Empty, row("NoCertificado")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Sello", IIf(IsDBNull(row("Sello")), String.Empty, row("Sello")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CadenaOriginal", IIf(IsDBNull(row("CadenaOriginal")), String.Empty, row("CadenaOriginal")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoAprobacion", IIf(IsDBNull(row("NoAprobacion")), String.Empty, row("NoAprobacion")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio", IIf(IsDBNull(row("Folio")), String.Empty, row("Folio")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AnoAprobacion", IIf(IsDBNull(row("AnoAprobacion")), String.Empty, row("AnoAprobacion")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie", IIf(IsDBNull(row("Serie")), String.Empty, row("Serie")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CadenaOriginal", IIf(IsDBNull(row("CadenaOriginal")), String.Empty, row("CadenaOriginal")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", IIf(IsDBNull(row("Version")), String.Empty, row("Version")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Contacto_Email", IIf(IsDBNull(row("Contacto_Email")), String.Empty, row("Contacto_Email")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha", row("Fecha"), eBOOK.DataLayer.ModEnums.FieldType._Date))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOperacion", IIf(IsDBNull(row("TipoOperacion")), String.Empty, row("TipoOperacion")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie_Id", IIf(IsDBNull(row("Serie_Id")), String.Empty, row("Serie_Id")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("bookOrigen", IIf(IsDBNull(row("bookOrigen")), String.Empty, row("bookOrigen")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Operacion_Id", IIf(IsDBNull(row("Operacion_Id")), String.Empty, row("Operacion_Id")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Receptor_Cliente_RFC", IIf(IsDBNull(row("Receptor_Cliente_RFC")), String.Empty, row("Receptor_Cliente_RFC")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Receptor_Cliente_Nombre", IIf(IsDBNull(row("Receptor_Cliente_Nombre")), String.Empty, row("Receptor_Cliente_Nombre")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Receptor_Response", IIf(IsDBNull(row("Receptor_Response")), String.Empty, row("Receptor_Response")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", IIf(IsDBNull(row("SubTotal")), String.Empty, row("SubTotal")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva", IIf(IsDBNull(row("Iva")), String.Empty, row("Iva")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Total", IIf(IsDBNull(row("Total")), String.Empty, row("Total")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    ' IsCancelled and IsSent are evaluated as Boolean, so a null in either column
                    ' throws InvalidCastException.
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", IIf(row("IsCancelled"), 1, 0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsSent", IIf(row("IsSent"), 1, 0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroControl", IIf(IsDBNull(row("NumeroControl")), String.Empty, row("NumeroControl")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", IIf(IsDBNull(row("Pedimento")), String.Empty, row("Pedimento")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaPedimento", IIf(IsDBNull(row("FechaPedimento")), String.Empty, row("FechaPedimento")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Aduana", IIf(IsDBNull(row("Aduana")), String.Empty, row("Aduana")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    ' IsPaid is stored as 1 when the branch column is null and as 0 when it holds
                    ' any value.
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid", IIf(IsDBNull(row("IsPaid")), 1, 0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", IIf(IsDBNull(row("UUID")), String.Empty, row("UUID")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", IIf(IsDBNull(row("FechaTimbrado")), String.Empty, row("FechaTimbrado")), eBOOK.DataLayer.ModEnums.FieldType._Date))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Emisor_Clave", IIf(IsDBNull(row("Emisor_Clave")), String.Empty, row("Emisor_Clave")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Emisor_Rfc", IIf(IsDBNull(row("Emisor_Rfc")), String.Empty, row("Emisor_Rfc")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Emisor_Nombre", IIf(IsDBNull(row("Emisor_Nombre")), String.Empty, row("Emisor_Nombre")), eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("codeProject", IIf(IsDBNull(row("codeProject")), String.Empty, row("codeProject")), eBOOK.DataLayer.ModEnums.FieldType._Money))
                End With

                ' Fecha must not be null, because Convert.ToDateTime throws InvalidCastException
                ' on DBNull. Fecha is also passed to the field list above without a null check.
                Dim fecha As DateTime = Convert.ToDateTime(row("Fecha"))

                Dim year As Object
                Dim month As Object
                Dim operationId As Object
                Dim result As Integer

                '==========================================================
                ' Add document to book
                '==========================================================

                year = Format(fecha.Year, "0000")
                ' Pads the month to two digits, for example 3 becomes "03" and 11 stays "11". In
                ' "0{00}" the placeholder {00} is index 0.
                month = IIf(fecha.Month < 10, String.Format("0{00}", fecha.Month), fecha.Month.ToString())
                ' The operation id names a monthly book, such as Comprobantes_YYYY_03. The same
                ' name is used again for the post-insert update and as the local book name passed
                ' to UpdateSendToHub.
                operationId = String.Format("{0}_{1}_{2}", "Comprobantes", year, month)

                ' A result above zero is the id of the new document. When it is zero or less, none
                ' of the following steps run and the branch document is not flagged as sent.
                result = eBOOK.DataLayer.Functions.AddDocumentEx(operationId, documentValues, Nothing, connectionStringRemote)
                If result > 0 Then

                    Dim operacionBal As New CLS_OperacionBAL
                    Dim operationInfo As New CLS_OperacionInfo

                    Dim serieInfo As CLS_SerieInfo
                    ' bookOrigen and Operacion_Id must hold numeric values. A null becomes an
                    ' empty string, and Convert.ToInt32 then throws FormatException.
                    Dim bookId As Integer = Convert.ToInt32(IIf(IsDBNull(row("bookOrigen")), String.Empty, row("bookOrigen")))
                    Dim id_operacion As Integer = Convert.ToInt32(IIf(IsDBNull(row("Operacion_Id")), String.Empty, row("Operacion_Id")))
                    Dim _serie As String = IIf(IsDBNull(row("Serie")), String.Empty, row("Serie"))
                    Dim _folio As String = IIf(IsDBNull(row("Folio")), String.Empty, row("Folio"))
                    Dim _fecha As String = IIf(IsDBNull(row("Fecha")), String.Empty, row("Fecha"))
                    Dim serieBal = New BusinessLayer.CLS_SerieBAL()
                    serieInfo = serieBal.GetSeriesBySerie(_serie.ToString)
                    operationInfo = operacionBal.GetOperacionByComprobante(serieInfo, bookId, id_operacion)
                    operationInfo.FolioSerie = _serie.ToString()
                    operationInfo.FolioNumber = _folio
                    operationInfo.InvoiceDate = _fecha

                    ' The pre-invoice goes into the destination book chosen from the hub settings.
                    ' The id it returns is written back to the hub copy as Operacion_Id at the
                    ' next step, so that copy points at the pre-invoice and no longer at the
                    ' branch operation.
                    Dim IdServerDestino As Integer = InsertToHubPrefactura(operationInfo, project, prefacturaId, connectionStringRemote)


                    Dim documentValues2 As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    documentValues2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("bookOrigen", CStr(prefacturaId), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    documentValues2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Operacion_Id", CStr(IdServerDestino), eBOOK.DataLayer.ModEnums.FieldType._Money))

                    ' result is the id of the document that AddDocumentEx created. The update
                    ' rewrites bookOrigen and Operacion_Id on that same document in the monthly
                    ' book.
                    Call eBOOK.DataLayer.Functions.UpdatenotAbleMinAllowedDate(operationId, documentValues2, Nothing, result, connectionStringRemote)

                    '**************Se Obtien La variable del Concentrador si la opción de Obtenidendo el RFC siendo publico, dar de alta el cliente si no existe
                    Dim cliburcatil = New CLS_ClienteBAL()
                    ' The receiver is saved to the catalog for every invoice, before the
                    ' general-public check.
                    cliburcatil.SaveToFillCatalog(operationInfo.Receptor, connectionStringRemote)

                    ' Only this exact text marks a general-public sale, including the accent, the
                    ' capitals and the parentheses. Any other wording skips customer registration
                    ' and payment posting.
                    If operationInfo.Observaciones10 = "Operaciones genericas (PÚBLICO EN GENERAL)" Then

                        Dim DaoCliente As New CLS_ClienteDAO
                        Dim cli As CLS_ClienteInfo
                        cli = Nothing
                        cli = DaoCliente.GetClienteByRfc_Concentrador(operationInfo.Receptor.Rfc, connectionStringRemote, 0)
                        If cli Is Nothing Then
                            ' Customers sharing the generic RFC are told apart by ControlInterno,
                            ' which is taken from ExtraNumerico10.
                            operationInfo.Receptor.ControlInterno = operationInfo.ExtraNumerico10.ToString.Trim
                            cliburcatil.SaveToFillCatalog(operationInfo.Receptor, connectionStringRemote)
                        Else
                            If cli.ControlInterno = String.Empty Then
                                cli.ControlInterno = operationInfo.ExtraNumerico10.ToString.Trim
                                result = DaoCliente.Update(cli, connectionStringRemote)
                            Else
                                ' When the stored ControlInterno differs from this sale's value, a
                                ' further customer with the same RFC is inserted instead of the
                                ' existing one being changed.
                                If cli.Rfc <> operationInfo.Receptor.Rfc Or cli.ControlInterno <> Convert.ToDouble(operationInfo.ExtraNumerico10) Then
                                    operationInfo.Receptor.ControlInterno = operationInfo.ExtraNumerico10.ToString.Trim
                                    result = DaoCliente.Insert(operationInfo.Receptor, connectionStringRemote)
                                End If
                            End If
                        End If

                        cli = Nothing
                        ' Re-read by RFC plus ControlInterno so the record carries its Id even
                        ' when it was inserted just above; the two steps below need that Id.
                        cli = DaoCliente.GetClienteBy_RfcControlInterno_Concentrador(operationInfo.Receptor.Rfc, operationInfo.ExtraNumerico10, connectionStringRemote)

                        AltaCuentaContable_Clientes(cli, connectionStringRemote)
                        Add_Comprobante_Cliente_En_Catalogo_Clientes(cli, connectionStringRemote)

                        cli = Nothing
                        ' Re-read after the ledger account is created so that CveCtaContable is
                        ' filled in; ContabilizaPago posts against that key, so this second read
                        ' must stay after AltaCuentaContable_Clientes.
                        cli = DaoCliente.GetClienteBy_RfcControlInterno_Concentrador(operationInfo.Receptor.Rfc, operationInfo.ExtraNumerico10, connectionStringRemote)

                        ContabilizaPago(cli, operationInfo, connectionStringRemote)

                    End If

                    ' The local document is flagged as sent only after every earlier step
                    ' succeeds. Any exception above leaves IsSendToHub unset in the branch
                    ' database. The value of NUM_DOC is matched against the Folio column of the
                    ' local book.
                    Call UpdateSendToHub(operationId, row("NUM_DOC"), connectionStringLocal)
                    Return Nothing

                End If

                Return Nothing


            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a branch row to CLS_ComprobanteInfo, replacing nulls with empty strings except
        ''' where another default is written.
        ''' </summary>
        Public Function llenado(row As DataRow) As CLS_ComprobanteInfo
            Dim Comprobante As New CLS_ComprobanteInfo
            With Comprobante
                .CertificateSerialNumber = IIf(IsDBNull(row("NoCertificado")), String.Empty, row("NoCertificado"))
                .CFDXML = IIf(IsDBNull(row("Sello")), String.Empty, row("Sello"))
                .DigitalSeal = IIf(IsDBNull(row("CadenaOriginal")), String.Empty, row("CadenaOriginal"))
                .FolioApprovalNumber = IIf(IsDBNull(row("NoAprobacion")), String.Empty, row("NoAprobacion"))
                .FolioNumber = IIf(IsDBNull(row("Folio")), String.Empty, row("Folio"))
                .FolioApprovalYear = IIf(IsDBNull(row("AnoAprobacion")), String.Empty, row("AnoAprobacion"))
                .FolioSeries = IIf(IsDBNull(row("Serie")), String.Empty, row("Serie"))
                .OriginalString = IIf(IsDBNull(row("CadenaOriginal")), String.Empty, row("CadenaOriginal"))
                .Version = IIf(IsDBNull(row("Version")), String.Empty, row("Version"))
                .Email = IIf(IsDBNull(row("Contacto_Email")), String.Empty, row("Contacto_Email"))
                .InvoiceDate = IIf(IsDBNull(row("Fecha")), String.Empty, row("Fecha"))
                .OperationType = IIf(IsDBNull(row("TipoOperacion")), String.Empty, row("TipoOperacion"))
                .SerieId = IIf(IsDBNull(row("Serie_Id")), String.Empty, row("Serie_Id"))
                .OperationBookId = IIf(IsDBNull(row("bookOrigen")), String.Empty, row("bookOrigen"))
                .OperationId = IIf(IsDBNull(row("Operacion_Id")), String.Empty, row("Operacion_Id"))
                .ReceptorRfc = IIf(IsDBNull(row("Receptor_Cliente_RFC")), String.Empty, row("Receptor_Cliente_RFC"))
                .ReceptorName = IIf(IsDBNull(row("Receptor_Cliente_Nombre")), String.Empty, row("Receptor_Cliente_Nombre"))
                .ReceptorResponse = IIf(IsDBNull(row("Receptor_Response")), String.Empty, row("Receptor_Response"))
                .SubTotal = IIf(IsDBNull(row("SubTotal")), String.Empty, row("SubTotal"))
                .Iva = IIf(IsDBNull(row("Iva")), String.Empty, row("Iva"))
                .Total = IIf(IsDBNull(row("Total")), String.Empty, row("Total"))
                .IsCancelled = IIf(row("IsCancelled"), 1, 0)
                .IsSent = IIf(row("IsSent"), 1, 0)
                .NumeroControl = IIf(IsDBNull(row("NumeroControl")), String.Empty, row("NumeroControl"))
                .Pedimento = IIf(IsDBNull(row("Pedimento")), String.Empty, row("Pedimento"))
                .FechaPedimento = IIf(IsDBNull(row("FechaPedimento")), String.Empty, row("FechaPedimento"))
                .Aduana = IIf(IsDBNull(row("Aduana")), String.Empty, row("Aduana"))
                .IsPaid = IIf(IsDBNull(row("IsPaid")), 1, 0)
                .UUID = IIf(IsDBNull(row("UUID")), String.Empty, row("UUID"))
                ' A missing stamping date defaults to "1900-01-01" in this object, while the field
                ' list in InsertToHub sends an empty string instead.
                .FechaTimbrado = IIf(IsDBNull(row("FechaTimbrado")), "1900-01-01", row("FechaTimbrado"))
                .EmisorClave = IIf(IsDBNull(row("Emisor_Clave")), String.Empty, row("Emisor_Clave"))
                .EmisorRFC = IIf(IsDBNull(row("Emisor_Rfc")), String.Empty, row("Emisor_Rfc"))
                .EmisorName = IIf(IsDBNull(row("Emisor_Nombre")), String.Empty, row("Emisor_Nombre"))
                .codeProject = CType(IIf(IsDBNull(row("codeProject")), String.Empty, row("codeProject")), String)
            End With
            Return Comprobante
        End Function

        ''' <summary>
        ''' Builds the pre-invoice header from the operation and adds one item list per detail line
        ''' in the order of OperationInfo.Detalle. It returns the id from InsertinBook, which the
        ''' caller stores as Operacion_Id.
        ''' </summary>
        Public Function InsertToHubPrefactura(OperationInfo As CLS_OperacionInfo,
                                        project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo,
                                        bookId_SerieHub As Integer, remoteConnection As String) As Integer
            Try
                Dim DocumentValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With DocumentValues
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", OperationInfo.ExpedidoEn.Nombre, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClienteRFC", OperationInfo.Receptor.Rfc, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClienteNombreComercial", OperationInfo.Receptor.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClienteRazonSocial", OperationInfo.Receptor.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_DomFiscalCalle", OperationInfo.Receptor.DomicilioFical.Calle, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalnoExterior", OperationInfo.Receptor.DomicilioFical.noExterior, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalnoInterior", OperationInfo.Receptor.DomicilioFical.noInterior, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalreferencia", OperationInfo.Receptor.DomicilioFical.Referencia, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalcolonia", OperationInfo.Receptor.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscallocalidad", OperationInfo.Receptor.DomicilioFical.Localidad, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalmunicipio", OperationInfo.Receptor.DomicilioFical.Municipio, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalestado", OperationInfo.Receptor.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalpais", OperationInfo.Receptor.DomicilioFical.Pais, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("clienter_domfiscalcp", OperationInfo.Receptor.DomicilioFical.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Contacto_Email", OperationInfo.Receptor.Email, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", OperationInfo.CondicionesPago, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetodoPago", OperationInfo.MetodoPago, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormaPago", OperationInfo.FormaPago, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", OperationInfo.Moneda, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", CStr(OperationInfo.Paridad), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    ' TasaIva is converted to Int32 with banker's rounding. For example 16.5
                    ' becomes 16, 15.5 becomes 16 and 0.16 becomes 0.
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TasaIva", CStr(CType(OperationInfo.TasaIva, Int32)), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroDocumento", OperationInfo.NumeroOrden, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroControl", OperationInfo.NumeroControl, eBOOK.DataLayer.ModEnums.FieldType._String))
                    ' Comprobante_id is filled with the same NumeroControl value as the field
                    ' above.
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Comprobante_id", OperationInfo.NumeroControl, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", OperationInfo.MotivoDescuento, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoPorciento", CStr(OperationInfo.DescuentoPorciento), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoImporte", CStr(OperationInfo.DescuentoImporte), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subtotal", CStr(OperationInfo.Subtotal), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalImporte", CStr(OperationInfo.TotalImporte), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIva", CStr(OperationInfo.TotalIva), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domfiscalcalle", OperationInfo.ExpedidoEn.Calle, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilionoexterior", OperationInfo.ExpedidoEn.NoExterior, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilionointerior", OperationInfo.ExpedidoEn.NoInterior, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domiciliolreferencia", OperationInfo.ExpedidoEn.Referencia, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilioloacalidad", OperationInfo.ExpedidoEn.Colonia, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domiciliolmunicipio", OperationInfo.ExpedidoEn.Localidad, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilioloestado", OperationInfo.ExpedidoEn.Municipio, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilioloapais", OperationInfo.ExpedidoEn.Estado, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_Domicilioloacp", OperationInfo.ExpedidoEn.Pais, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("expedidoen_DomicilioCP", OperationInfo.ExpedidoEn.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", OperationInfo.Observaciones1, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", OperationInfo.Observaciones2, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", OperationInfo.Observaciones3, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", OperationInfo.Observaciones4, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", OperationInfo.Observaciones5, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", OperationInfo.Observaciones6, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", OperationInfo.Observaciones7, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", OperationInfo.Observaciones8, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", OperationInfo.Observaciones9, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", OperationInfo.Observaciones10, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", CStr(OperationInfo.ExtraNumerico1), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", CStr(OperationInfo.ExtraNumerico2), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", CStr(OperationInfo.ExtraNumerico3), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", CStr(OperationInfo.ExtraNumerico4), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", CStr(OperationInfo.ExtraNumerico5), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", CStr(OperationInfo.ExtraNumerico6), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", CStr(OperationInfo.ExtraNumerico7), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", CStr(OperationInfo.ExtraNumerico8), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", CStr(OperationInfo.ExtraNumerico9), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", CStr(OperationInfo.ExtraNumerico10), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Serie", OperationInfo.FolioSerie, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio", OperationInfo.FolioNumber, eBOOK.DataLayer.ModEnums.FieldType._Money))
                    ' CStr formats the date with the current culture, so the receiving side must
                    ' parse the same format.
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha", CStr(OperationInfo.InvoiceDate), eBOOK.DataLayer.ModEnums.FieldType._Date))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado0", CStr(OperationInfo.TotalGravado0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado10", CStr(OperationInfo.TotalGravado10), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado15", CStr(OperationInfo.TotalGravado15), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIva10", CStr(OperationInfo.TotalIva10), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIva15", CStr(OperationInfo.TotalIva15), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporte", CStr(OperationInfo.IepsImporte), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorciento", CStr(OperationInfo.IepsPorciento), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetenido", CStr(OperationInfo.IsrRetenido), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaRetenido", CStr(OperationInfo.IvaRetenido), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", CStr(OperationInfo.ISHPorciento), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", CStr(OperationInfo.ISHImporte), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ControlInterno", OperationInfo.Receptor.ClaveCliente, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarA_NombreComercial", OperationInfo.EntregarA.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarA_RazonSocial", OperationInfo.EntregarA.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarA_Domiciliolcolonia", OperationInfo.EntregarA.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarA_Domicilioloestado", OperationInfo.EntregarA.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType._String))
                    .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", CStr(IIf(OperationInfo.IsGenerated, 1, 0)), eBOOK.DataLayer.ModEnums.FieldType._Money))
                End With

                Dim ItemsValues As New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                Dim ItemValues As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                For Each item As CLS_OperacionDetalleInfo In OperationInfo.Detalle
                    ItemValues = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With ItemValues
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Identificacion", item.Identificacion, eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", item.Codigo, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", CStr(item.Cantidad), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Unidades", item.Unidades, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_Descripcion", item.Descripcion, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", CStr(item.ValorUnitario), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", CStr(item.Importe), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva", CStr(item.IvaPorciento), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", CStr(item.Observaciones), eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(item.ExcluirDelCFD, 1, 0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(item.ExcluirDeImpresion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporte", CStr(item.IepsImporte), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentaje", CStr(item.IepsPorcentaje), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_Observaciones2", item.Observaciones2, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_Observaciones3", item.Observaciones3, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_Observaciones4", item.Observaciones4, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_Observaciones5", item.Observaciones5, eBOOK.DataLayer.ModEnums.FieldType._String))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_ExtraNumerico1", CStr(item.ExtraNumerico1), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_ExtraNumerico2", CStr(item.ExtraNumerico2), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_ExtraNumerico3", CStr(item.ExtraNumerico3), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_ExtraNumerico4", CStr(item.ExtraNumerico4), eBOOK.DataLayer.ModEnums.FieldType._Money))
                        .Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("item_ExtraNumerico5", CStr(item.ExtraNumerico5), eBOOK.DataLayer.ModEnums.FieldType._Money))
                    End With
                    ItemsValues.Add(ItemValues)
                Next

                Dim prefacturaId As Integer = eBOOK.DataLayer.Functions.InsertinBook(bookId_SerieHub, DocumentValues, ItemsValues, remoteConnection)

                Return prefacturaId

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Creates a ledger account under 1-01-02 for the customer. It does nothing when the
        ''' customer already has an account key. cliente must not be Nothing, and CveCtaContable
        ''' must not be Nothing, because ToString is called on it.
        ''' </summary>
        Private Sub AltaCuentaContable_Clientes(cliente As CLS_ClienteInfo, con As String)

            Try

                Dim cli As Integer
                Dim cveCta As String
                Dim CtaInfo As eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo

                If cliente.CveCtaContable.ToString().Trim <> String.Empty Then
                    Return
                End If

                ' The customer's Id is used both as the key for the new account and as the record
                ' key of the book dataset.
                cli = cliente.Id
                cveCta = CStr("1-01-02-0000")

                Dim Bl_Ctas As eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL = New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL With {.ConnectionString = con}
                CtaInfo = Bl_Ctas.GetCuentaInfo(cveCta)
                Dim nombre As String = "Ctas. Cont."
                Dim nombre_Comercial As String = "ClienteNombreComercial"
                Dim razonSocial As String = "ClienteRazonSocial"
                Dim rfc As String = "Rfc"

                Bl_Ctas.HelperDataTable = Bl_Ctas.GetCuentasContablesExt(CStr("1-01-02-%"), String.Empty)
                Dim bookDataset As New eBook.BusinessLayer.CLS_BookDataset(nombre, String.Format("{0}", cli))
                Dim rsCta As Object = Bl_Ctas.AltaCuenta_Automatica(bookDataset, CtaInfo, cli, nombre_Comercial, razonSocial, rfc, "Clientes")
                ' A Nothing result is turned into an exception so that no payment is posted
                ' without an account.
                If rsCta Is Nothing Then
                    Throw New Exception("La cuenta no se creo ")
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Links the customer into the customers book only when no row with its Id exists yet. The
        ''' link takes the highest OperacionId found above zero. When the book has no such row,
        ''' nothing is inserted.
        ''' </summary>
        Private Sub Add_Comprobante_Cliente_En_Catalogo_Clientes(cliente As CLS_ClienteInfo, con As String)

            Try

                Dim Libro As String = Books.Business.BookClientes
                Dim cve_prov As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New eBook.BusinessLayer.CLS_Book With {.ConnectionString = con}).GetBook(Libro)

                Dim Table_ As DataTable = Nothing
                Table_ = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("SELECT pvdr_IdProveedor FROM " & cve_prov.HeaderTableName & " WHERE pvdr_IdProveedor = '" & CStr(cliente.Id) & "'", con)
                If Table_ IsNot Nothing Then
                    If Table_.Rows.Count = 0 Then
                        Table_ = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("SELECT OperacionId FROM " & cve_prov.HeaderTableName & " WHERE OperacionId > 0 ORDER BY OperacionId DESC", con)
                        If Table_ IsNot Nothing Then
                            If Table_.Rows.Count > 0 Then
                                Dim id As Int32 = 0
                                id = CType(Table_.Rows(0)("cfgc_IdConfiguracion"), Int32)
                                Dim sql As String = "INSERT INTO " & cve_prov.HeaderTableName & " (pvdr_IdProveedor, OperacionId) SELECT " & CStr(cliente.Id) & "," & CStr(id)
                                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sql, con)
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Posts the payment to the customer's receivable account. cliente must have CveCtaContable
        ''' set, and FolioNumber must be integer text for CInt.
        ''' </summary>
        Private Sub ContabilizaPago(cliente As CLS_ClienteInfo, operacion As CLS_OperacionInfo, con As String)

            Dim cveCta As String
            Dim cli As Integer
            Dim comment As String
            Try

                cveCta = cliente.CveCtaContable
                cli = CInt(operacion.FolioNumber)
                comment = "Contabiliza Pago de Comprobante: "
                ' The closing month and year are set to the invoice's period before posting. Each
                ' posted invoice overwrites them, so the last invoice processed determines their
                ' values.
                CIEAutAbono(operacion.InvoiceDate.Month, operacion.InvoiceDate.Year, con)
                Dim module_ As BusinessLayer.Procesos.CLS_ContabilizaBAL = New BusinessLayer.Procesos.CLS_ContabilizaBAL With {.ConnectionString = con}

                ' The amount posted is the operation Subtotal with 0.0 as the second amount. A
                ' result of zero or less is reported as a failed posting.
                If module_.ContabilizaPagoCxC(operacion.UUID, cveCta, cli, comment, operacion.Subtotal, 0.0, operacion.InvoiceDate) <= 0 Then
                    Throw New Exception("No se contabilizó el pago en cuenta de Clientes.")
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Both variables are read with the same name and status and differ only in the description
        ''' argument. Each is saved right after its value is set.
        ''' </summary>
        Private Sub CIEAutAbono(Mes As Int32, Año As Int32, con As String)

            Dim variable As String = "Mes_Cierre_Ctas_Aut"
            Dim Status As String = "Mes_Cierre_Ctas_Aut"

            Try
                Dim PVar_BL As eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL = New eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL With {.ConnectionString = con}
                Dim PVar_Info As eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = PVar_BL.GetProjectVariable(variable, Status, "Mes de Cierre de ProcesosAutomáticos")

                PVar_Info.NumeroValue = Mes
                PVar_BL.Save(PVar_Info)

                PVar_Info = PVar_BL.GetProjectVariable(variable, Status, "Año de Cierre de Procesos Automáticos")
                PVar_Info.NumeroValue = Año
                PVar_BL.Save(PVar_Info)

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

    End Class
End Namespace
