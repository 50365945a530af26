' Builds CFDI payroll vouchers in both the 3.2 entity model and the 3.3 model from an operation,
' the issuing company and a list of Nomina 1.2 entries, and also builds customs-information lists
' and a retail detail complement from operation data. Both voucher builders follow the same path:
' pick the issue date, sum deductions and perceptions over the list, and check those sums against
' the entries' own Total. They then fill one summary concept, the issuer, the receiver and a
' complement that holds the list itself. The issuer's fiscal regime comes from the shared
' gGeneralConfig, and the addenda method reads through CLS_AddendaBAL using this class's
' ConnectionString. Every method catches any exception and throws a new Exception whose message is
' a Spanish prefix followed by the original message.
Imports System.Xml.Serialization
Imports systemIO = System.IO

Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos.Nomina12
Imports CFDLib.Enumerations

Imports MinetraData

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLogicLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionBAL

#Region " Métodos Públicos "

    ''' <summary>
    ''' Produces a version 3.2 voucher of type Egreso whose totals are derived only from
    ''' ListaNomina, with OperacionInfo supplying the dates, receiver and place of issue.
    ''' </summary>
    Public Function Convert2ComprobanteNomina12(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As CLS_CompaniaInfo, ByVal ListaNomina As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)) As ComprobanteEntity
        Try
            Dim __ComprobanteEntity As New ComprobanteEntity()
            With __ComprobanteEntity
                .Version = "3.2"
                Dim t As Date = OperacionInfo.InvoiceDate
                ' The default Fecha keeps InvoiceDate's calendar day but takes the current clock
                ' time, so any time part stored in InvoiceDate is discarded.
                .Fecha = New Date(t.Year, t.Month, t.Day, Now.Hour, Now.Minute, Now.Second)
                ' FechaFactura replaces the default only when it lies between 72 hours ago and
                ' now. At day 5 10:00, a FechaFactura of day 3 12:00 is used, while day 1 or any
                ' future time leaves the default in place.
                If (OperacionInfo.FechaFactura <= Now) Then
                    If (OperacionInfo.FechaFactura >= Now.AddHours(-72)) Then
                        .Fecha = OperacionInfo.FechaFactura
                    End If
                End If
                ' An accepted FechaFactura of exactly midnight keeps its day but gets the current
                ' time, so the voucher never carries 00:00:00.
                If ((.Fecha.Hour = 0) AndAlso (.Fecha.Minute = 0) AndAlso (.Fecha.Second = 0)) Then .Fecha = New Date(.Fecha.Year, .Fecha.Month, .Fecha.Day, Now.Hour, Now.Minute, Now.Second)

                ' Descuento starts from the entity's initial value and adds each entry's
                ' TotalDeducciones converted to Double. An empty list leaves it unchanged.
                For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                    .Descuento += Convert.ToDouble(Nomina.TotalDeducciones)
                Next
                .FormaDePago = "PAGO EN UNA SOLA EXHIBICION"
                .MetodoDePago = "NOMINA"
                For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                    ' SubTotal counts TotalOtrosPagos together with TotalPercepciones, so other
                    ' payments raise the amount before deductions.
                    .SubTotal += Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
                Next
                ' The summed Total of all entries is compared against sums over the whole list, with
                ' both sides rounded to two decimals. For example, 1500.004 and 1500.00 match.
                Dim __Monto As Decimal = Math.Round(CDec(ListaNomina.Sum(Function(n) n.Total)), 2)
                Dim __TotalCalculado As Decimal = Math.Round(.SubTotal - .Descuento, 2)
                If __Monto <> __TotalCalculado Then
                    ' This exception is caught by the method's own handler below, so callers
                    ' receive it wrapped in the conversion error message.
                    Throw New Exception("El Monto Neto a Pagar no puede ser distinto a la suma de todas las percepciones y deducciones.")
                End If

                ' Total is stored unrounded, even though the check above compared rounded values.
                .Total = .SubTotal - .Descuento
                .TipoDeComprobante = enumTipoDeComprobante.Egreso
                .Conceptos = New List(Of ConceptoEntity)()
                Dim __ConceptoEntity As New ConceptoEntity()
                With __ConceptoEntity
                    .Cantidad = 1
                    .Descripcion = "PAGO DE SALARIOS"
                    ' The single concept repeats the SubTotal sum, so Importe equals the voucher's
                    ' SubTotal whenever both start from zero. Each payroll entry is summarised
                    ' here instead of becoming its own concept.
                    For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                        .ValorUnitario += Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
                    Next
                    .Importe = .ValorUnitario
                    .Unidad = "ZZ"
                End With
                .Conceptos.Add(__ConceptoEntity)

                .Emisor = New CFDLib.Entities.EmisorEntity()
                .Emisor.RFC = EmisorInfo.Rfc
                .Emisor.RegimenFiscal = (gGeneralConfig.RegimenFiscal).Trim
                .Emisor.Nombre = EmisorInfo.RazonSocial

                .Receptor = New CFDLib.Entities.ReceptorEntity()
                .Receptor.RFC = OperacionInfo.Receptor.Rfc
                .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
                .Receptor.Email = OperacionInfo.Receptor.Email

                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal

                .Moneda = "MXN"
                .TipoCambio = 1.0

                .Complemento = New ComplementoEntity()
                ' The complement holds the caller's list object itself, so later changes to that
                ' list show up in the voucher.
                .Complemento.NominaEntity12 = ListaNomina
            End With

            Return __ComprobanteEntity
        Catch __Ex As Exception
            ' Whatever failed, including the amount check, the original exception is replaced by a
            ' new one carrying only its message, and the text is also written to the console.
            Dim __Mensaje As String = String.Format("Error al Convertir a Comprobante. La Operación no pudo ser Convertida a Comprobante. Exception: [{0}]", __Ex.Message)
            Console.WriteLine(__Mensaje)
            Throw New Exception(__Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Produces a version 3.3 voucher of type "N" by the same steps as the 3.2 builder, with
    ''' Decimal arithmetic and without the Double conversions. It adds a concept-level discount and
    ''' related CFDI references.
    ''' </summary>
    Public Function Convert2ComprobanteNomina12V33(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As CLS_CompaniaInfo, ByVal ListaNomina As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)) As CFDLib.Entities.Cfd33.Comprobante
        Try
            Dim descuento As Decimal
            Dim __ComprobanteEntity As New CFDLib.Entities.Cfd33.Comprobante()
            With __ComprobanteEntity
                .Version = "3.3"
                Dim t As Date = (OperacionInfo.InvoiceDate)
                .Fecha = New Date(t.Year, t.Month, t.Day, Now.Hour, Now.Minute, (Now.Second))
                If (OperacionInfo.FechaFactura <= Now) Then
                    If (OperacionInfo.FechaFactura >= Now.AddHours(-72)) Then
                        .Fecha = (OperacionInfo.FechaFactura)
                    End If
                End If
                If ((.Fecha.Hour = 0) AndAlso (.Fecha.Minute = 0) AndAlso (.Fecha.Second = 0)) Then .Fecha = New Date(.Fecha.Year, .Fecha.Month, .Fecha.Day, Now.Hour, Now.Minute, (Now.Second))

                For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                    .Descuento += (Nomina.TotalDeducciones)
                    ' The local descuento tracks the running voucher discount so the concept below
                    ' can carry the same amount. With an empty list it stays at zero.
                    descuento = .Descuento
                Next
                ' The payment form and method are fixed codes and are never taken from
                ' OperacionInfo.
                .FormaPago = "99"
                .MetodoPago = "PUE"
                For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                    .SubTotal += (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
                Next
                Dim __Monto As Decimal = CDec(ListaNomina.Sum(Function(n) n.Total))
                Dim __TotalCalculado As Decimal = ((.SubTotal - .Descuento))
                ' This comparison has no rounding, unlike the 3.2 builder. A difference of 0.001
                ' between the summed Total of all entries and SubTotal minus Descuento throws.
                If (__Monto <> ((.SubTotal - .Descuento))) Then
                    Throw New Exception("El total " + (.SubTotal).ToString + " con descuento " + (.Descuento).ToString + " no es igual al Monto Neto que se detalla abajo: ")
                End If

                .Total = .SubTotal - .Descuento
                .TipoDeComprobante = "N"
                .Conceptos = New CFDLib.Entities.Cfd33.Conceptos
                .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)
                Dim __ConceptoEntity As New CFDLib.Entities.Cfd33.Concepto
                With __ConceptoEntity
                    .Cantidad = 1
                    .Descripcion = "PAGO DE SALARIOS"
                    For Each Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In ListaNomina
                        .ValorUnitario += (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
                    Next
                    .Importe = .ValorUnitario
                    .ClaveUnidad = "ZZ"
                    .ClaveProdServ = "84111505"
                    ' The concept's Descuento equals the voucher's Descuento, so the concept's
                    ' Importe minus its discount equals the voucher's Total.
                    .Descuento = descuento
                End With
                .Conceptos.Concepto.Add(__ConceptoEntity)

                .Emisor = New CFDLib.Entities.Cfd33.Emisor
                .Emisor.Rfc = EmisorInfo.Rfc
                .Emisor.RegimenFiscal = (gGeneralConfig.RegimenFiscal).Trim()
                .Emisor.Nombre = EmisorInfo.RazonSocial

                .Receptor = New CFDLib.Entities.Cfd33.Receptor
                .Receptor.Rfc = OperacionInfo.Receptor.Rfc
                ' Unlike the 3.2 builder, no email is set on the receiver. UsoCFDI is assigned
                ' below as a fixed code instead.
                .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial

                .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal

                .Receptor.UsoCFDI = "P01"

                .Moneda = "MXN"

                .Complemento = New CFDLib.Entities.Cfd33.Complemento
                .Complemento.NominaEntity12 = ListaNomina

                ' CfdiRelacionados is always created, so it exists on the voucher even when it
                ' stays empty because no relation was supplied.
                .CfdiRelacionados = New Cfd33.CfdiRelacionados()

                ' A relation is recorded only when both the relation type and the UUID text are
                ' non-empty. If either is missing, both are ignored.
                If (Not String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado)) AndAlso
                       (Not String.IsNullOrEmpty(OperacionInfo.UUIDCFDIRelacionado)) Then

                    .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim()

                    If (OperacionInfo.UUIDCFDIRelacionado IsNot Nothing) Then

                        Dim listado As New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)()

                        ' The UUID text is a comma-separated list with each piece trimmed. For
                        ' example, "A, B" yields two related entries, "A" and "B", and a trailing
                        ' comma yields an entry with an empty UUID.
                        For Each tmp In OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                            listado.Add(New Cfd33.CfdiRelacionado() With {.UUID = tmp.Trim})
                        Next

                        .CfdiRelacionados.CfdiRelacionado = listado

                    End If

                End If

            End With

            Return __ComprobanteEntity
        Catch __Ex As Exception
            Dim __Mensaje As String = String.Format("Error al Convertir a Comprobante. La Operación no pudo ser Convertida a Comprobante. Exception: [{0}]", __Ex.Message)
            Console.WriteLine(__Mensaje)
            Throw New Exception(__Mensaje)
        End Try
    End Function

#End Region

#Region "METODOS PRIVADOS"

    ''' <summary>
    ''' Turns three delimited strings into a list of customs-information entities, one per position.
    ''' </summary>
    Private Function InformacionAduanera(ByVal aduanas As String, ByVal fechas As String, ByVal pedimentos As String) As List(Of InformacionAduaneraEntity)
        Try
            ' Both "|" and "," act as separators, so "X|Y,Z" becomes three pieces. An empty string
            ' yields one empty piece, and a Nothing argument throws, which the handler below
            ' wraps.
            aduanas = aduanas.Replace("|", ",")
            fechas = fechas.Replace("|", ",")
            pedimentos = pedimentos.Replace("|", ",")
            Dim _pedimentos() As String = aduanas.Split(",")
            Dim _fechas() As String = fechas.Split(",")
            Dim _aduanas() As String = pedimentos.Split(",")
            Dim index As Integer
            ' All three piece counts must be equal. For example, two values with three dates
            ' throws before any entity is built.
            If _pedimentos.Length <> _fechas.Length Then
                Throw New Exception("El numero de pedimentos debe tener asociado un numero de aduana y numero de fecha")
            End If
            If _pedimentos.Length <> _aduanas.Length OrElse _fechas.Length <> _aduanas.Length Then
                Throw New Exception("El numero de pedimentos debe tener asociado un numero de aduana y numero de fecha")
            End If
            Dim oInfAduanera As New List(Of InformacionAduaneraEntity)
            ' Entity i takes piece i of each array, so the output length always equals the shared
            ' piece count.
            For index = 0 To _pedimentos.Length - 1
                Dim oItem As New InformacionAduaneraEntity
                With oItem
                    .Numero = _pedimentos(index)
                    .Fecha = _fechas(index)
                    .Aduana = _aduanas(index)
                End With
                oInfAduanera.Add(oItem)
            Next

            Return oInfAduanera
        Catch ex As Exception
            Dim __Mensaje As String = String.Format("Error al Convertir a Comprobante. La Informacion Aduanera no pudo ser generada. Exception: [{0}]", ex.Message)
            Console.WriteLine(__Mensaje)
            Throw New Exception(__Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Builds 3.3 customs entries with no length check between the three inputs; the count of
    ''' entries follows the NumerosPedimento pieces only.
    ''' </summary>
    Private Function InformacionAduanera33(ByVal NumerosPedimento As String, ByVal FechasPedimento As String, ByVal Aduanas As String) As List(Of CFDLib.Entities.Cfd33.InformacionAduanera)

        Try

            NumerosPedimento = NumerosPedimento.Replace("|", ",")
            FechasPedimento = FechasPedimento.Replace("|", ",")
            Aduanas = Aduanas.Replace("|", ",")

            Dim np() As String = NumerosPedimento.Split(",")
            Dim fp() As String = FechasPedimento.Split(",")
            Dim ad() As String = Aduanas.Split(",")

            Dim elem As Integer
            Dim _Informacion As New List(Of CFDLib.Entities.Cfd33.InformacionAduanera)

            ' For each position, the available pieces are appended into NumeroPedimento in the
            ' order date, customs office, number, separated by commas. With "a", "b" and "c" the
            ' result is "a,b,c". A missing or empty piece is skipped, so only "c" gives "c".
            For elem = 0 To np.Length - 1

                Dim _Item As New CFDLib.Entities.Cfd33.InformacionAduanera()
                With _Item

                    ' The length guard lets the date and customs arrays be shorter than the number
                    ' array without an index error.
                    If Not fp Is Nothing AndAlso fp.Length > 0 AndAlso fp.Length > elem AndAlso
                        Not String.IsNullOrEmpty(fp(elem)) Then
                        .NumeroPedimento &= Trim(fp(elem)) & ","
                    End If

                    If Not ad Is Nothing AndAlso ad.Length > 0 AndAlso ad.Length > elem AndAlso
                        Not String.IsNullOrEmpty(ad(elem)) Then
                        .NumeroPedimento &= Trim(ad(elem)) & ","
                    End If

                    If Not np Is Nothing AndAlso np.Length > 0 AndAlso np.Length > elem AndAlso
                         Not String.IsNullOrEmpty(np(elem)) Then
                        .NumeroPedimento &= Trim(np(elem))
                    End If

                End With

                _Informacion.Add(_Item)

            Next

            Return _Informacion

        Catch ex As Exception

            Dim __Mensaje As String = String.Format("Error al Convertir a Comprobante. La Informacion Aduanera no pudo ser generada. Exception: [{0}]", ex.Message)
            Console.WriteLine(__Mensaje)
            Throw New Exception(__Mensaje)

        End Try

    End Function

    ''' <summary>
    ''' Returns a retail detail complement for the operation, or Nothing when the addenda does not
    ''' apply to it.
    ''' </summary>
    Private Function InformeComplementoDetallistaAddenda(ByVal OperIx As CLS_OperacionInfo, ByVal AddenWiv As CLS_AddendaInfo) As ComplementoDetallistaEntity
        Try

            ' The complement applies only when the addenda exists, has AddendaComplemento equal to
            ' 1, and has a TipoComprobante of 0 (any type) or one equal to the operation's
            ' TipoOperacion.
            If Not AddenWiv Is Nothing AndAlso AddenWiv.AddendaComplemento = 1 AndAlso
        ((AddenWiv.TipoComprobante = 0) Or (AddenWiv.TipoComprobante = OperIx.TipoComprobante.TipoOperacion)) Then


                Dim cdet As New ComplementoDetallistaEntity()

                If AddenWiv.AddendaBookId > 0 Then
                    ' With an addenda book, every text field comes from the first row of the table
                    ' fetched for that book, operation and book id. An empty table throws, and the
                    ' handler below wraps it. The amounts still come from the operation.
                    Dim dtAB As System.Data.DataTable = (New CLS_AddendaBAL() With {.ConnectionString = ConnectionString}).GetAddendaDocumentIdTable(AddenWiv.AddendaBookId, OperIx.Id, OperIx.BookId)

                    cdet.documentStructureVersion = dtAB.Rows(0)("structureVersionCode").ToString
                    cdet.referenceIdentification = dtAB.Rows(0)("OrdenCompraReference").ToString
                    cdet.referenceDate = dtAB.Rows(0)("OrdenCompraDate").ToString
                    cdet.glnBuyer = dtAB.Rows(0)("glnBuyer").ToString
                    cdet.glnOfSeller = dtAB.Rows(0)("glnOfSeller").ToString
                    cdet.alternatePartyIdentification = dtAB.Rows(0)("alternatePartyIdentification").ToString
                    cdet.amountTotalAmount = OperIx.TotalImporte
                    cdet.specialServicesTypeOfTotalAllowanceCharge = dtAB.Rows(0)("descuentoTipoPromocion").ToString
                    cdet.amountOfTotalAllowanceCharge = OperIx.DescuentoImporte
                Else
                    ' Two receiver RFCs take fixed identifiers, use Observaciones5 as the
                    ' reference date and use ExtraNumerico10 as the allowance amount instead of
                    ' DescuentoImporte.
                    If OperIx.Receptor.Rfc.Trim() = "MAN931206T23" OrElse OperIx.Receptor.Rfc.Trim() = "GMA860904KK2" Then
                        cdet.documentStructureVersion = "AMC7.1"
                        cdet.referenceIdentification = OperIx.NumeroRemision
                        cdet.referenceDate = OperIx.Observaciones5
                        cdet.glnBuyer = "0006273000012"
                        cdet.glnOfSeller = "7808469668901"
                        cdet.alternatePartyIdentification = "4053388"
                        cdet.amountTotalAmount = OperIx.TotalImporte
                        cdet.specialServicesTypeOfTotalAllowanceCharge = "EAA"
                        cdet.amountOfTotalAllowanceCharge = OperIx.ExtraNumerico10
                    Else
                        cdet.documentStructureVersion = "AMC7.1"
                        cdet.referenceIdentification = OperIx.NumeroRemision
                        cdet.referenceDate = OperIx.Observaciones4
                        cdet.glnBuyer = BuyBascheInvoceAdenda(OperIx.Receptor.Rfc)
                        ' The seller identifier is the receiver's supplier key left-padded with
                        ' zeros to 13 characters, so "4053" becomes "0000000004053". A supplier
                        ' key of Nothing throws here.
                        cdet.glnOfSeller = OperIx.Receptor.ClaveProveedor.PadLeft(13, "0"c)
                        cdet.alternatePartyIdentification = OperIx.Receptor.ClaveProveedor
                        cdet.amountTotalAmount = OperIx.TotalImporte
                        cdet.specialServicesTypeOfTotalAllowanceCharge = "EAA"
                        cdet.amountOfTotalAllowanceCharge = OperIx.DescuentoImporte
                    End If
                End If
                Return cdet
            End If
            Return Nothing
        Catch exxx As Exception
            ' Any failure is rethrown with only the original message, prefixed by a message about
            ' saving the operation.
            Throw New Exception($"Error al guardar Operacion. {exxx.Message}")
        End Try
    End Function

#End Region

End Class
