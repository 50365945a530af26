' Builds one CLS_gMaestraInfo from one DataRow by copying every column that is not DBNull into the
' property of the same name, converting each value to that property's type. Column names come from
' FieldName. Most columns are read directly, so the row's table must contain them. Only XML,
' EstatusSAT, FechaIniSAT, FechaUltSAT, LugarExpedicion and Observaciones1 to Observaciones5 are
' checked with Columns.Contains first, so a query may leave those out. Any failure is rethrown as
' a plain Exception that carries only the message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    Partial Public Class CLS_gMaestraDAL
        ''' <summary>
        ''' Row must not be Nothing and must have every unguarded column. A missing column makes the
        ''' DataRow indexer throw ArgumentException, and that surfaces through the Catch below. A
        ''' DBNull value is skipped, so that property keeps whatever value a new CLS_gMaestraInfo
        ''' starts with. No state is shared between calls.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_gMaestraInfo
            Try
                ' A new instance is made on each call, so rows mapped one after another never
                ' share an object.
                Dim infoVar As New CLS_gMaestraInfo
                With infoVar
                    ' CDate accepts a Date value as it is, but it parses a string under the
                    ' current culture. The same text could therefore give a different date on a
                    ' machine with other regional settings.
                    If Not IsDBNull(Row(FieldName.FechaTimbrado)) Then
                        .FechaTimbrado = CDate(Row(FieldName.FechaTimbrado))
                    End If
                    If Not IsDBNull(Row(FieldName.Folio)) Then
                        .Folio = CStr(Row(FieldName.Folio))
                    End If
                    If Not IsDBNull(Row(FieldName.ID)) Then
                        ' CInt rounds fractional values to the nearest even integer instead of
                        ' truncating them. For example, a stored 2.5 becomes 2 and 3.5 becomes 4.
                        ' This also applies to IdPDF, AgrupacionId and Año.
                        .ID = CInt(Row(FieldName.ID))
                    End If
                    If Not IsDBNull(Row(FieldName.Iva)) Then
                        ' Iva, Subtotal, Total, TipoDeCambio, Descuento and the ISH amounts are
                        ' read as Double. MontoPago further down uses CDec, so it alone keeps
                        ' exact decimal amounts.
                        .Iva = CDbl(Row(FieldName.Iva))
                    End If
                    If Not IsDBNull(Row(FieldName.Origen)) Then
                        .Origen = CStr(Row(FieldName.Origen))
                    End If
                    If Not IsDBNull(Row(FieldName.RazonSocialEmisor)) Then
                        .RazonSocialEmisor = CStr(Row(FieldName.RazonSocialEmisor))
                    End If
                    If Not IsDBNull(Row(FieldName.RazonSocialReceptor)) Then
                        .RazonSocialReceptor = CStr(Row(FieldName.RazonSocialReceptor))
                    End If
                    If Not IsDBNull(Row(FieldName.RFCEmisor)) Then
                        .RFCEmisor = CStr(Row(FieldName.RFCEmisor))
                    End If
                    If Not IsDBNull(Row(FieldName.RFCReceptor)) Then
                        .RFCReceptor = CStr(Row(FieldName.RFCReceptor))
                    End If
                    If Not IsDBNull(Row(FieldName.Serie)) Then
                        .Serie = CStr(Row(FieldName.Serie))
                    End If
                    If Not IsDBNull(Row(FieldName.Subtotal)) Then
                        .Subtotal = CDbl(Row(FieldName.Subtotal))
                    End If
                    If Not IsDBNull(Row(FieldName.Total)) Then
                        .Total = CDbl(Row(FieldName.Total))
                    End If
                    If Not IsDBNull(Row(FieldName.uuid)) Then
                        .uuid = CStr(Row(FieldName.uuid))
                    End If

                    ' Without this Contains check, a result set that leaves out the XML column
                    ' would throw here. With it, the row still maps and XML simply stays unset.
                    If Row.Table.Columns.Contains(FieldName.XML) Then
                        If Not IsDBNull(Row(FieldName.XML)) Then
                            .XML = CStr(Row(FieldName.XML))
                        End If
                    End If

                    If Not IsDBNull(Row(FieldName.IdPDF)) Then
                        .IdPDF = CInt(Row(FieldName.IdPDF))
                    End If
                    If Not IsDBNull(Row(FieldName.TipoComprobante)) Then
                        ' The value is lowercased, so a stored "I" arrives as "i". Any code that
                        ' compares TipoComprobante must use lowercase literals. ToLower follows
                        ' the current culture.
                        .TipoComprobante = Convert.ToString(Row(FieldName.TipoComprobante)).ToLower()
                    End If
                    If Not IsDBNull(Row(FieldName.AgrupacionId)) Then
                        .AgrupacionId = CInt(Row(FieldName.AgrupacionId))
                    End If

                    If Not IsDBNull(Row(FieldName.Año)) Then
                        .Año = CInt(Row(FieldName.Año))
                    End If
                    If Not IsDBNull(Row(FieldName.Mes)) Then
                        ' Mes is kept as text even though Año is numeric. A numeric column holding
                        ' 3 becomes "3", not "03".
                        .Mes = CStr(Row(FieldName.Mes))
                    End If
                    If Not IsDBNull(Row(FieldName.Cancelado)) Then
                        ' CBool maps any nonzero number to True and zero to False, so a bit column
                        ' holding 1 gives True. A string must read "True" or "False", or the
                        ' conversion throws. The same rule holds for IsValid, PolizaGenerada and
                        ' CanceladoContabilizado.
                        .Cancelado = CBool(Row(FieldName.Cancelado))
                    End If
                    If Not IsDBNull(Row(FieldName.Moneda)) Then
                        .Moneda = CStr(Row(FieldName.Moneda))
                    End If
                    If Not IsDBNull(Row(FieldName.TipoDeCambio)) Then
                        .TipoDeCambio = CDbl(Row(FieldName.TipoDeCambio))
                    End If
                    If Not IsDBNull(Row(FieldName.Informacion)) Then
                        .Informacion = CStr(Row(FieldName.Informacion))
                    End If
                    If Not IsDBNull(Row(FieldName.IsValid)) Then
                        .IsValid = CBool(Row(FieldName.IsValid))
                    End If

                    ' ClaveNomina, TipoNomina, PeriodicidadPago and FechaPago are read without a
                    ' Contains check. Every query fed to this method must select them, even for
                    ' rows that are not payroll documents.
                    If Not IsDBNull(Row(FieldName.ClaveNomina)) Then
                        .ClaveNomina = CStr(Row(FieldName.ClaveNomina))
                    End If
                    If Not IsDBNull(Row(FieldName.TipoNomina)) Then
                        .TipoNomina = CStr(Row(FieldName.TipoNomina))
                    End If

                    If Not IsDBNull(Row(FieldName.PeriodicidadPago)) Then
                        .PeriodicidadPago = CStr(Row(FieldName.PeriodicidadPago))
                    End If
                    If Not IsDBNull(Row(FieldName.FechaPago)) Then
                        .FechaPago = CDate(Row(FieldName.FechaPago))
                    End If

                    If Not IsDBNull(Row(FieldName.PolizaGenerada)) Then
                        .PolizaGenerada = CBool(Row(FieldName.PolizaGenerada))
                    End If
                    If Not IsDBNull(Row(FieldName.FechaGeneracionPoliza)) Then
                        .FechaGeneracionPoliza = CDate(Row(FieldName.FechaGeneracionPoliza))
                    End If

                    If Not IsDBNull(Row(FieldName.FechaFacturacion)) Then
                        .FechaFacturacion = CDate(Row(FieldName.FechaFacturacion))
                    End If

                    If Not IsDBNull(Row(FieldName.CanceladoContabilizado)) Then
                        .CanceladoContabilizado = CBool(Row(FieldName.CanceladoContabilizado))
                    End If

                    If Not IsDBNull(Row(FieldName.AcuseCancelado)) Then
                        .AcuseCancelado = CStr(Row(FieldName.AcuseCancelado))
                    End If

                    If Not IsDBNull(Row(FieldName.Descuento)) Then
                        .Descuento = CDbl(Row(FieldName.Descuento))
                    End If
                    If Not IsDBNull(Row(FieldName.ISHPorcentaje)) Then
                        .ISHPorcentaje = CDbl(Row(FieldName.ISHPorcentaje))
                    End If
                    If Not IsDBNull(Row(FieldName.ISHImporte)) Then
                        .ISHImporte = CDbl(Row(FieldName.ISHImporte))
                    End If
                    If Not IsDBNull(Row(FieldName.VersionCFDI)) Then
                        .VersionCFDI = CStr(Row(FieldName.VersionCFDI))
                    End If
                    If Not IsDBNull(Row(FieldName.FormaDePago)) Then
                        .FormaDePago = CStr(Row(FieldName.FormaDePago))
                    End If
                    If Not IsDBNull(Row(FieldName.MetodoDePago)) Then
                        .MetodoDePago = CStr(Row(FieldName.MetodoDePago))
                    End If
                    ' The three SAT columns are guarded one by one, so a result set may include
                    ' any subset of them.
                    If Row.Table.Columns.Contains(FieldName.EstatusSAT) Then
                        If Not IsDBNull(Row(FieldName.EstatusSAT)) Then
                            .EstatusSAT = CStr(Row(FieldName.EstatusSAT))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.FechaIniSAT) Then
                        If Not IsDBNull(Row(FieldName.FechaIniSAT)) Then
                            ' FechaIniSAT and FechaUltSAT are copied as raw strings and are not
                            ' parsed with CDate. Their format is whatever text the column returns.
                            .FechaIniSAT = CStr(Row(FieldName.FechaIniSAT))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.FechaUltSAT) Then
                        If Not IsDBNull(Row(FieldName.FechaUltSAT)) Then
                            .FechaUltSAT = CStr(Row(FieldName.FechaUltSAT))
                        End If
                    End If

                    If Not IsDBNull(Row(FieldName.MontoPago)) Then
                        ' CDec keeps MontoPago exact. For example, a stored 0.10 stays 0.10 rather
                        ' than the nearest binary double.
                        .MontoPago = CDec(Row(FieldName.MontoPago))
                    End If
                    If Row.Table.Columns.Contains(FieldName.LugarExpedicion) Then
                        If Not IsDBNull(Row(FieldName.LugarExpedicion)) Then
                            .LugarExpedicion = CStr(Row(FieldName.LugarExpedicion))
                        End If
                    End If
                    ' Each of the five Observaciones columns has its own check, so any one of them
                    ' can be missing without affecting the others.
                    If Row.Table.Columns.Contains(FieldName.Observaciones1) Then
                        If Not IsDBNull(Row(FieldName.Observaciones1)) Then
                            .Observaciones1 = CStr(Row(FieldName.Observaciones1))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.Observaciones2) Then
                        If Not IsDBNull(Row(FieldName.Observaciones2)) Then
                            .Observaciones2 = CStr(Row(FieldName.Observaciones2))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.Observaciones3) Then
                        If Not IsDBNull(Row(FieldName.Observaciones3)) Then
                            .Observaciones3 = CStr(Row(FieldName.Observaciones3))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.Observaciones4) Then
                        If Not IsDBNull(Row(FieldName.Observaciones4)) Then
                            .Observaciones4 = CStr(Row(FieldName.Observaciones4))
                        End If
                    End If
                    If Row.Table.Columns.Contains(FieldName.Observaciones5) Then
                        If Not IsDBNull(Row(FieldName.Observaciones5)) Then
                            .Observaciones5 = CStr(Row(FieldName.Observaciones5))
                        End If
                    End If
                End With
                Return infoVar
            Catch ex As Exception
                ' The new Exception holds only the original message. Callers cannot catch by the
                ' original exception type, and the original stack trace and inner exception are
                ' not attached.
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class
End Namespace
