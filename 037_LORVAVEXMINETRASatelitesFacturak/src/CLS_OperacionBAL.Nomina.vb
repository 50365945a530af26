' Builds electronic invoice (CFDI) payroll comprobantes in two layouts, 3.2 and 3.3, from an
' operation, the issuing company and a list of Nomina12 payroll entries, plus helpers that build
' customs-information lists and retail (detallista) complements for invoice concepts. Each
' converter sets the date, sums discounts, subtotal and concept amount from the payroll list, and
' rejects the list when its own Total does not equal subtotal minus discount. It then attaches the
' same list as the payroll complement. The detallista builders take their data from an addenda
' table read through CLS_AddendaBAL with this class's ConnectionString, from fixed values for
' certain receiver RFCs, or from operation fields and GetGeneralGLNbyRFC. Most methods catch any
' error and rethrow a new exception whose text is prefixed with the class and method name.
Imports CFDLib.Enumerations
Imports Minetra.Fx.Data

Partial Public Class CLS_OperacionBAL

#Region "Propierdades"

#End Region

#Region " Conversiones "

    ''' <summary>
    ''' Conversión a estructura base de comprobante electrónico Cfdi 3.2 para complemento Nomina12
    ''' </summary>
    Public Function Convert2ComprobanteNomina12(OperacionInfo As CLS_OperacionInfo, EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, ListaNomina As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)) As CFDLib.Entities.ComprobanteEntity

        Dim oComprobanteEntity As CFDLib.Entities.ComprobanteEntity = Nothing

        Try


            oComprobanteEntity = New CFDLib.Entities.ComprobanteEntity
            With oComprobanteEntity
                .Version = "3.2"

                ' Start from the invoice day of InvoiceDate with the current clock time, so the
                ' comprobante never carries a bare midnight taken from a date-only value.
                .Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second) ' Se asigna la fecha del sistema
                ' FechaFactura is used as-is only if it is not in the future and no older than 72
                ' hours; for example, a FechaFactura four days back is ignored and the InvoiceDate
                ' day with the current time is kept.
                If OperacionInfo.FechaFactura <= Now AndAlso OperacionInfo.FechaFactura >= Now.AddHours(-72) Then
                    .Fecha = OperacionInfo.FechaFactura
                End If

                ' A chosen date at exactly 00:00:00 (for example, a FechaFactura of today with no
                ' time part) keeps its day but takes the current hour, minute and second.
                If .Fecha.Hour = 0 AndAlso
                   .Fecha.Minute = 0 AndAlso
                   .Fecha.Second = 0 Then
                    .Fecha = New DateTime(.Fecha.Year, .Fecha.Month, .Fecha.Day, Now.Hour, Now.Minute, Now.Second)  ' Se asigna la hora del sistema
                End If

                ' Descuento is the sum of TotalDeducciones over every payroll entry, added onto
                ' the new entity's value.
                For Each oNomina In ListaNomina
                    .Descuento += oNomina.TotalDeducciones
                Next

                .FormaDePago = "En una sola exhibición"
                .MetodoDePago = "NA"

                ' SubTotal adds TotalPercepciones and TotalOtrosPagos of every entry; for example,
                ' 1000 in perceptions and 50 in other payments give 1050.
                For Each oNomina In ListaNomina
                    .SubTotal += (oNomina.TotalPercepciones + oNomina.TotalOtrosPagos)
                Next

                ' The summed Total of all payroll entries is compared against the net of all
                ' entries.
                Dim Total As Decimal = Math.Round(ListaNomina.Sum(Function(n) n.Total), 2)
                ' Both sides are rounded to two decimals before comparing, so tiny rounding
                ' differences in the entries do not cause a rejection; with SubTotal 1050 and
                ' Descuento 150, the entries' Totals must round to 900.
                Dim SubTotal As Decimal = Math.Round(.SubTotal - .Descuento, 2)
                ' Any mismatch throws; the Catch below rewraps it, so callers see the text with
                ' the method prefix.
                If Total <> SubTotal Then
                    Throw New Exception("El atributo Total no coincide")
                Else
                    ' The stored Total is the unrounded difference, not the rounded value used for
                    ' the check.
                    .Total = .SubTotal - .Descuento
                End If

                .TipoDeComprobante = enumTipoDeComprobante.Nomina

                .Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)

                ' All payroll entries are collapsed into one concept with quantity 1, whose unit
                ' value and amount equal the summed perceptions plus other payments, the same
                ' figure as SubTotal.
                Dim oConcepto As New CFDLib.Entities.ConceptoEntity

                With oConcepto
                    .Cantidad = 1.0
                    .Descripcion = "Pago de nómina"
                    For Each oNomina In ListaNomina
                        .ValorUnitario += (oNomina.TotalPercepciones + oNomina.TotalOtrosPagos)
                    Next
                    .Importe = .ValorUnitario
                    .Unidad = ("ACT")
                End With
                .Conceptos.Add(oConcepto)

                .Emisor = New CFDLib.Entities.EmisorEntity
                With .Emisor
                    .RFC = EmisorInfo.Rfc
                    ' The fiscal regime comes from the global configuration, not from EmisorInfo,
                    ' and is trimmed.
                    .RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
                    .Nombre = EmisorInfo.RazonSocial
                End With

                .Receptor = New CFDLib.Entities.ReceptorEntity
                With .Receptor
                    .RFC = OperacionInfo.Receptor.Rfc
                    .Nombre = OperacionInfo.Receptor.RazonSocial
                    .Email = OperacionInfo.Receptor.Email
                End With

                ' The place of issue is the postal code of the operation's ExpedidoEn.
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal
                .Moneda = "MXN"

                .TipoCambio = 1.0

                ' The caller's list object is attached directly as the payroll complement.
                .Complemento = New CFDLib.Entities.ComplementoEntity
                .Complemento.NominaEntity12 = ListaNomina

            End With

            Return oComprobanteEntity

        Catch ex As Exception
            ' The new exception carries only the prefixed message text; the original exception is
            ' not attached as an inner exception.
            Dim Message As String = String.Format("CLS_OperacionBAL.Convert2Comprobante: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return oComprobanteEntity
    End Function

    ''' <summary>
    ''' Conversión a estructura base de comprobante electrónico Cfdi 3.3 para complemento Nomina12
    ''' </summary>
    Public Function Convert2ComprobanteNomina12V33(OperacionInfo As CLS_OperacionInfo, EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo, ListaNomina As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)) As CFDLib.Entities.Cfd33.Comprobante

        Dim oComprobanteEntity As CFDLib.Entities.Cfd33.Comprobante = Nothing
        ' Holds the running discount total so it can also be set on the single concept after the
        ' list loop.
        Dim Descuento As Decimal

        Try


            oComprobanteEntity = New CFDLib.Entities.Cfd33.Comprobante
            With oComprobanteEntity
                .Version = "3.3"

                ' Same date rule as the 3.2 converter: current time on the InvoiceDate day,
                ' replaced by a FechaFactura from the last 72 hours, with any exact-midnight
                ' result given the current time.
                .Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second) ' Se asigna la fecha del sistema
                If OperacionInfo.FechaFactura <= Now AndAlso OperacionInfo.FechaFactura >= Now.AddHours(-72) Then
                    .Fecha = OperacionInfo.FechaFactura
                End If

                If .Fecha.Hour = 0 AndAlso
                   .Fecha.Minute = 0 AndAlso
                   .Fecha.Second = 0 Then
                    .Fecha = New DateTime(.Fecha.Year, .Fecha.Month, .Fecha.Day, Now.Hour, Now.Minute, Now.Second)  ' Se asigna la hora del sistema
                End If

                For Each oNomina In ListaNomina
                    .Descuento += oNomina.TotalDeducciones
                    ' The local copy follows .Descuento on each pass; with an empty list the loop
                    ' never runs and it stays at its default of zero.
                    Descuento = .Descuento
                Next

                ' Fixed payment form and payment method codes for payroll comprobantes in this
                ' layout.
                .FormaPago = "99"
                .MetodoPago = "PUE"

                For Each oNomina In ListaNomina
                    .SubTotal += (oNomina.TotalPercepciones + oNomina.TotalOtrosPagos)
                Next
                ' The payroll entries' Totals are summed without rounding here, unlike the 3.2
                ' converter.
                Dim Total = ListaNomina.Sum(Function(n) n.Total)
                Dim SubTotal = .SubTotal - .Descuento
                ' The comparison is exact on decimals, so entries whose Totals differ from
                ' perceptions plus other payments minus deductions by even one cent are rejected;
                ' the message includes the computed subtotal and discount.
                If Total <> (.SubTotal - .Descuento) Then
                    Throw New Exception("El atributo Total no coincide (Percepciones : " & .SubTotal & "   Deducciones : " & .Descuento & ")")
                Else
                    .Total = .SubTotal - .Descuento
                End If

                .TipoDeComprobante = "N"

                .Conceptos = New CFDLib.Entities.Cfd33.Conceptos
                .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)

                ' One concept represents the whole payroll; in this layout it also carries the
                ' total deductions as its own discount, and it uses fixed unit and product/service
                ' keys.
                Dim oConcepto As New CFDLib.Entities.Cfd33.Concepto

                With oConcepto
                    .Cantidad = 1.0
                    .Descripcion = "Pago de nómina"
                    For Each oNomina In ListaNomina
                        .ValorUnitario += (oNomina.TotalPercepciones + oNomina.TotalOtrosPagos)
                    Next
                    .Importe = .ValorUnitario
                    .ClaveUnidad = ("ACT")
                    .ClaveProdServ = ("84111505")
                    .Descuento = Descuento
                End With
                .Conceptos.Concepto.Add(oConcepto)

                .Emisor = New CFDLib.Entities.Cfd33.Emisor
                With .Emisor
                    .Rfc = EmisorInfo.Rfc
                    .RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim
                    .Nombre = EmisorInfo.RazonSocial
                End With

                .Receptor = New CFDLib.Entities.Cfd33.Receptor
                With .Receptor
                    .Rfc = OperacionInfo.Receptor.Rfc
                    .Nombre = OperacionInfo.Receptor.RazonSocial
                End With
                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal
                ' The receiver's CFDI use is set to a fixed code after the receiver object is
                ' built.
                .Receptor.UsoCFDI = "P01"

                .Moneda = "MXN"

                .Complemento = New CFDLib.Entities.Cfd33.Complemento
                .Complemento.NominaEntity12 = ListaNomina

                ' The related-documents node is always created, but it is filled only when the
                ' operation has both a relation type and at least one UUID.
                .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados
                If Not String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(OperacionInfo.UUIDCFDIRelacionado) Then
                    .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim
                    If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        Dim lstCfdiRelacionado = New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                        ' UUIDCFDIRelacionado may hold several UUIDs separated by commas; each
                        ' piece is trimmed, so "u1, u2" yields two related entries "u1" and "u2".
                        ' Empty pieces are kept rather than skipped.
                        Dim arrUUID = OperacionInfo.UUIDCFDIRelacionado.Split(","c).ToList()
                        For Each elemento In arrUUID
                            lstCfdiRelacionado.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado With {
                                .UUID = elemento.Trim
                            })
                        Next
                        .CfdiRelacionados.CfdiRelacionado = lstCfdiRelacionado
                    End If
                End If
            End With

            Return oComprobanteEntity

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_OperacionBAL.Convert2Comprobante: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return oComprobanteEntity
    End Function

    ' Version 20210716
    ' Si se rompe la separación ya sea por el comando Split, por el delimitador, o por un dato inexacto
    ' es muy posible que el error esté en esta función.
    Private Function GetConceptoInformacionAduanera(ByVal Pedimento As String,
                                                    ByVal FhaPedimento As String,
                                                    ByVal AduanaPedimento As String) As List(Of CFDLib.Entities.InformacionAduaneraEntity)

        ' Stays Nothing until the whole list has been built, so the return value is either a
        ' complete list or an exception.
        Dim oBookCollection As List(Of CFDLib.Entities.InformacionAduaneraEntity) = Nothing

        Try

            ' A pipe is accepted as an alternative separator by turning it into a comma before
            ' splitting, so "A|B" and "A,B" split the same way.
            Pedimento = Pedimento.Replace("|", ",")
            FhaPedimento = FhaPedimento.Replace("|", ",")
            AduanaPedimento = AduanaPedimento.Replace("|", ",")

            Dim arrPedimentos As Array = Pedimento.Split(","c)
            Dim arrFhaPedimentos As Array = FhaPedimento.Split(","c)
            Dim arrAduanaPedimentos As Array = AduanaPedimento.Split(","c)

            ' The three inputs are parallel lists: the i-th number, date and customs office form
            ' one entry, so differing piece counts are rejected instead of mismatched.
            If arrPedimentos.Length <> arrFhaPedimentos.Length OrElse
               arrPedimentos.Length <> arrAduanaPedimentos.Length OrElse
               arrFhaPedimentos.Length <> arrAduanaPedimentos.Length Then
                Throw New Exception("Error en los arreglos de [Pedimentos].")
            End If

            Dim oInformacionAduaneraCollection = New List(Of CFDLib.Entities.InformacionAduaneraEntity)
            ' Builds one customs entity per piece; for "P1,P2", "F1,F2", "A1,A2" the result is
            ' (P1, F1, A1) and (P2, F2, A2).
            For i = 0 To arrPedimentos.Length - 1
                Dim oInformacionAduanera = New CFDLib.Entities.InformacionAduaneraEntity
                With oInformacionAduanera
                    .Numero = arrPedimentos(i)
                    .Fecha = arrFhaPedimentos(i)
                    .Aduana = arrAduanaPedimentos(i)
                End With
                oInformacionAduaneraCollection.Add(oInformacionAduanera)
            Next
            oBookCollection = oInformacionAduaneraCollection

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_OperacionBAL.GetConceptoInformacionAduanera: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return oBookCollection

    End Function

    ' Version 20210716
    ' Si se rompe la separación ya sea por el comando Split, por el delimitador, o por un dato inexacto
    ' es muy posible que el error esté en esta función.
    Private Function GetConceptoInformacionAduanera33(ByVal Pedimento As String,
                                                      ByVal FhaPedimento As String,
                                                      ByVal AduanaPedimento As String) As List(Of CFDLib.Entities.Cfd33.InformacionAduanera)

        Dim oBookCollection As List(Of CFDLib.Entities.Cfd33.InformacionAduanera) = Nothing

        Try

            ' Pipes become commas here too, but in this variant the three lists are not required
            ' to have the same number of pieces.
            Pedimento = Pedimento.Replace("|", ",")
            FhaPedimento = FhaPedimento.Replace("|", ",")
            AduanaPedimento = AduanaPedimento.Replace("|", ",")

            Dim arrPedimentos As Array = Pedimento.Split(","c)
            Dim arrFhaPedimentos As Array = FhaPedimento.Split(","c)
            Dim arrAduanaPedimentos As Array = AduanaPedimento.Split(","c)

            ' Each pedimento piece gives one entry, and the date and customs lists are read only
            ' as far as they reach.
            Dim oInformacionAduaneraCollection = New List(Of CFDLib.Entities.Cfd33.InformacionAduanera)
            For i = 0 To arrPedimentos.Length - 1
                Dim oInformacionAduanera = New CFDLib.Entities.Cfd33.InformacionAduanera
                With oInformacionAduanera
                    '*******************************************************************
                    'En una linea y solo si se encuentra informacion en el array
                    '*******************************************************************
                    If arrFhaPedimentos IsNot Nothing AndAlso arrFhaPedimentos.Length > 0 AndAlso arrFhaPedimentos.Length > i Then If Not String.IsNullOrEmpty(arrFhaPedimentos(i)) Then .NumeroPedimento = .NumeroPedimento & Trim(arrFhaPedimentos(i)) & "  "
                    If arrAduanaPedimentos IsNot Nothing AndAlso arrAduanaPedimentos.Length > 0 AndAlso arrAduanaPedimentos.Length > i Then If Not String.IsNullOrEmpty(arrAduanaPedimentos(i)) Then .NumeroPedimento = .NumeroPedimento & Trim(arrAduanaPedimentos(i)) & "  "
                    ' The pedimento number itself is appended last with no trailing separator.
                    If arrPedimentos IsNot Nothing AndAlso arrPedimentos.Length > 0 AndAlso arrPedimentos.Length > i Then If Not String.IsNullOrEmpty(arrPedimentos(i)) Then .NumeroPedimento = .NumeroPedimento & Trim(arrPedimentos(i))
                    '** Aqui podemos modificar el formato de impresión del pedimento

                End With
                oInformacionAduaneraCollection.Add(oInformacionAduanera)
            Next
            oBookCollection = oInformacionAduaneraCollection

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_OperacionBAL.GetConceptoInformacionAduanera: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return oBookCollection

    End Function

    ''' <summary>
    ''' Returns Nothing unless an addenda is given, AddendaComplemento is 1, and the addenda's
    ''' TipoComprobante is 0 (any type) or equals the operation's TipoOperacion.
    ''' </summary>
    Private Function GetComplementoDetallista(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CFDLib.Entities.ComplementoDetallistaEntity

        Dim oComplementoDetallista As CFDLib.Entities.ComplementoDetallistaEntity = Nothing

        Try

            If AddendaInfo IsNot Nothing Then

                If AddendaInfo.AddendaComplemento = (1) AndAlso
                   (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then

                    Dim oComplementoDetallistaEntity As New CFDLib.Entities.ComplementoDetallistaEntity

                    'OJO: Se utiliza información del cliente para el Addenda, hay que almacenar el ID del Cliente y el ID de la Operacion para
                    '     hacer posible la impresión de la Factura.
                    If AddendaInfo.AddendaBookId > 0 Then
                        ' When the addenda points to an addenda book, every header value is read
                        ' from the first row of the table returned for that book, operation and
                        ' book id; an empty table fails on Rows(0) and is rewrapped by the Catch.
                        Dim bal As New BusinessLayer.CLS_AddendaBAL With {.ConnectionString = ConnectionString}
                        Dim tbl As DataTable = bal.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
                        With oComplementoDetallistaEntity
                            .documentStructureVersion = tbl.Rows(0)("DSVersion").ToString
                            .referenceIdentification = tbl.Rows(0)("OIRIdentification").ToString
                            ' The reference date is parsed from the column's text with CDate; text
                            ' that cannot be read as a date throws.
                            .referenceDate = CDate(tbl.Rows(0)("OIRDate").ToString)
                            .glnBuyer = tbl.Rows(0)("BGLN").ToString
                            .glnOfSeller = tbl.Rows(0)("SGLN").ToString
                            .alternatePartyIdentification = tbl.Rows(0)("SAlternatePartyIdentification").ToString
                            ' The total amount always comes from the operation, not from the
                            ' table.
                            .amountTotalAmount = OperacionInfo.TotalImporte
                            .specialServicesTypeOfTotalAllowanceCharge = tbl.Rows(0)("SSType").ToString

                            .amountOfTotalAllowanceCharge = OperacionInfo.DescuentoImporte
                        End With
                    Else

                        ' Two specific receiver RFCs, compared after trimming, use fixed GLN and
                        ' party values, take the reference date from Observaciones5 and the
                        ' allowance amount from ExtraNumerico10.
                        If OperacionInfo.Receptor.Rfc.Trim = "DLI931201MI9" OrElse OperacionInfo.Receptor.Rfc.Trim = "SUB910603SB3" Then

                            With oComplementoDetallistaEntity
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = CStr(OperacionInfo.NumeroRemision)
                                .referenceDate = CDate(OperacionInfo.Observaciones5)
                                .glnBuyer = "7504000107903"
                                .glnOfSeller = "0000000133008"
                                .alternatePartyIdentification = "133008"
                                .amountTotalAmount = OperacionInfo.TotalImporte
                                .specialServicesTypeOfTotalAllowanceCharge = "AJ"
                                .amountOfTotalAllowanceCharge = OperacionInfo.ExtraNumerico10
                            End With
                        Else
                            'Default
                            With oComplementoDetallistaEntity
                                ' Any other receiver takes the date from Observaciones4 and its
                                ' buyer GLN from GetGeneralGLNbyRFC.
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = CStr(OperacionInfo.NumeroRemision)
                                .referenceDate = CDate(OperacionInfo.Observaciones4)
                                .glnBuyer = GetGeneralGLNbyRFC(OperacionInfo.Receptor.Rfc)
                                ' The supplier key is left-padded with zeros to 13 characters to
                                ' form the seller GLN, for example "4521" becomes "0000000004521";
                                ' a longer key is not cut.
                                .glnOfSeller = OperacionInfo.Receptor.ClaveProveedor.PadLeft(13, "0"c)
                                .alternatePartyIdentification = OperacionInfo.Receptor.ClaveProveedor
                                .amountTotalAmount = OperacionInfo.TotalImporte
                                .specialServicesTypeOfTotalAllowanceCharge = "AJ"
                                .amountOfTotalAllowanceCharge = OperacionInfo.DescuentoImporte
                            End With
                        End If
                    End If

                    oComplementoDetallista = oComplementoDetallistaEntity

                End If
            End If
        Catch ex As Exception
            ' This Catch rewraps the error without writing it to the console, unlike the
            ' converters.
            Dim Message As String = String.Format("CLS_OperacionBAL.GetComplementoDetallista: {0}", ex.Message)
            Throw New Exception(Message)
        End Try

        Return oComplementoDetallista
    End Function

    ''' <summary>
    ''' Same selection rules and data sources as GetComplementoDetallista, but builds the 3.3 entity
    ''' and adds one more receiver-specific branch.
    ''' </summary>
    Private Function GetComplementoDetallista33(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CFDLib.Entities.Cfd33.ComplementoDetallista

        Dim oComplementoDetallista As CFDLib.Entities.Cfd33.ComplementoDetallista = Nothing

        Try

            If AddendaInfo IsNot Nothing Then

                If AddendaInfo.AddendaComplemento = (1) AndAlso
                   (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then

                    Dim oComplementoDetallistaEntity As New CFDLib.Entities.Cfd33.ComplementoDetallista

                    'OJO: Se utiliza información del cliente para el Addenda, hay que almacenar el ID del Cliente y el ID de la Operacion para
                    '     hacer posible la impresión de la Factura.
                    If AddendaInfo.AddendaBookId > 0 Then
                        Dim bal As New BusinessLayer.CLS_AddendaBAL With {.ConnectionString = ConnectionString}
                        Dim tbl As DataTable = bal.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
                        With oComplementoDetallistaEntity
                            .documentStructureVersion = tbl.Rows(0)("DSVersion").ToString
                            .referenceIdentification = tbl.Rows(0)("OIRIdentification").ToString
                            .referenceDate = CDate(tbl.Rows(0)("OIRDate").ToString)
                            .glnBuyer = tbl.Rows(0)("BGLN").ToString
                            .glnOfSeller = tbl.Rows(0)("SGLN").ToString
                            .alternatePartyIdentification = tbl.Rows(0)("SAlternatePartyIdentification").ToString
                            .amountTotalAmount = OperacionInfo.TotalImporte
                            .specialServicesTypeOfTotalAllowanceCharge = tbl.Rows(0)("SSType").ToString

                            .amountOfTotalAllowanceCharge = OperacionInfo.DescuentoImporte
                        End With
                    Else

                        ' The same two receiver RFCs as in the 3.2 builder, also trimmed before
                        ' comparing, keep their fixed values.
                        If OperacionInfo.Receptor.Rfc.Trim = "DLI931201MI9" OrElse OperacionInfo.Receptor.Rfc.Trim = "SUB910603SB3" Then

                            With oComplementoDetallistaEntity
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = CStr(OperacionInfo.NumeroRemision)
                                .referenceDate = CDate(OperacionInfo.Observaciones5)

                                .glnBuyer = "7504000107903"
                                .glnOfSeller = "0000000133008"
                                .alternatePartyIdentification = "133008"

                                .amountTotalAmount = OperacionInfo.TotalImporte
                                .specialServicesTypeOfTotalAllowanceCharge = "AJ"

                                .amountOfTotalAllowanceCharge = OperacionInfo.ExtraNumerico10
                            End With

                        ElseIf OperacionInfo.Receptor.Rfc = "SIH9511279T7" Then
                            ' This receiver is matched on the RFC exactly as stored, with no
                            ' trimming; its reference, date and GLNs all come from Observaciones
                            ' fields, and the seller GLN and the alternate party identification
                            ' share Observaciones8.
                            With oComplementoDetallistaEntity
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = OperacionInfo.Observaciones5
                                .referenceDate = CDate(OperacionInfo.Observaciones2)

                                .glnBuyer = OperacionInfo.Observaciones7
                                .glnOfSeller = OperacionInfo.Observaciones8
                                .alternatePartyIdentification = OperacionInfo.Observaciones8

                                .amountTotalAmount = OperacionInfo.TotalImporte
                                .specialServicesTypeOfTotalAllowanceCharge = "AJ"

                                .amountOfTotalAllowanceCharge = OperacionInfo.DescuentoImporte
                            End With
                        Else
                            'Default
                            With oComplementoDetallistaEntity
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = CStr(OperacionInfo.NumeroRemision)
                                ' The default branch for all other receivers is the same as in the
                                ' 3.2 builder.
                                .referenceDate = CDate(OperacionInfo.Observaciones4)

                                .glnBuyer = GetGeneralGLNbyRFC(OperacionInfo.Receptor.Rfc)
                                .glnOfSeller = OperacionInfo.Receptor.ClaveProveedor.PadLeft(13, "0"c)
                                .alternatePartyIdentification = OperacionInfo.Receptor.ClaveProveedor

                                .amountTotalAmount = OperacionInfo.TotalImporte
                                .specialServicesTypeOfTotalAllowanceCharge = "AJ"
                                .amountOfTotalAllowanceCharge = OperacionInfo.DescuentoImporte
                            End With
                        End If
                    End If

                    oComplementoDetallista = oComplementoDetallistaEntity

                End If
            End If
        Catch ex As Exception
            ' The message keeps the 3.2 method name, so errors from both builders read alike.
            Dim Message As String = String.Format("CLS_OperacionBAL.GetComplementoDetallista: {0}", ex.Message)
            Throw New Exception(Message)
        End Try

        Return oComplementoDetallista
    End Function

    ''' <summary>
    ''' Looks up a buyer GLN for a receiver RFC; the RFC is trimmed and upper-cased before matching,
    ''' so case and surrounding spaces do not matter.
    ''' </summary>
    Private Function GetGeneralGLNbyRFC(Rfc As String) As String

        ' Any non-blank RFC not listed below returns an empty string.
        GetGeneralGLNbyRFC = ""

        ' A Nothing RFC throws here on Trim; this method has no Catch, so the caller's handler
        ' rewraps it.
        If Not String.IsNullOrEmpty(Rfc.Trim) Then
            Select Case Rfc.ToUpper.Trim
                Case "SIH9511279T7"
                    'GLN / PUNTO DE ENTREGA de producción
                    GetGeneralGLNbyRFC = "7504000225003"

                Case "DLI931201MI9"
                    GetGeneralGLNbyRFC = "7504000107903"

            End Select
        Else
            ' A blank or whitespace-only RFC returns thirteen zeros instead of an empty string.
            GetGeneralGLNbyRFC = "0000000000000"
        End If

    End Function

#End Region

End Class
