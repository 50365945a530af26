Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Obtiene los datos para llenar archivos individuales de Nómina 1.2
        ''' Incluye las deducciones/percepciones que traiga la factura
        ''' </summary>
        ''' <param name="FileName"></param>
        ''' <param name="Comprobante"></param>
        ''' <returns></returns>
        Public Function GetNomina12BookDataSet(ByVal FileName As String,
                                               ByVal Comprobante As Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante,
                                               ByVal UUID As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
            ' Rows go into HeaderTable in a fixed order: subcontracting entries, deductions, each
            ' perception followed by its overtime, then the JPR and SI rows, other payments and
            ' disabilities.
            Dim ds As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
            ' Every later branch reads the receiver, the pay period and the line-item lists from
            ' this entity, and reads oNomina.Receptor without a null check, so the entity must
            ' carry a receiver.
            Dim oNomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Dim oNuevoRenglon As DataRow
            ' Stays False when BookName is not the payroll book label, because the lookup that
            ' sets it is skipped then.
            Dim bitExisteComprobante As Boolean
            Dim dal As LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_ReciboDAL

            Try
                ' The dataset is created before any row is built, so every branch below appends to
                ' the same HeaderTable; the third constructor argument is passed as Nothing.
                ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.eBookTypes.Nomina, Nothing, ConnectionString)
                oNomina = GetNomina12Entity(FileName, Comprobante)

                ' The data-layer lookup runs only when this class's BookName equals
                ' NOMINA_BOOK_LABEL; any other book name never touches CLS_ReciboDAL.
                If BookName = CoreFoundation.eBook.BusinessLayer.CLS_BookDataset.NOMINA_BOOK_LABEL Then
                    'Se buscar si ya existe el comprobante fiscal
                    dal = New LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_ReciboDAL()
                    ' The key is built from the receipt's receiver RFC, the employee number, the
                    ' payment period start and end, the first concept's description and the UUID;
                    ' indexing Conceptos(0) means the receipt must hold at least one concept
                    ' whenever this branch runs.
                    bitExisteComprobante = dal.ChkIfIsInDB(CreateClavenomina12(Comprobante.Receptor.rfc, oNomina.Receptor.NumEmpleado, oNomina.FechaInicialPago, oNomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID))
                End If

                'Primero se agregan las personas que estan en la misma factura (outsorcing)
                If oNomina.Receptor.SubContrataciones IsNot Nothing Then
                    Dim oNominaSubEntity As CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity

                    ' One row per subcontracting entry; these rows set only the RFC and
                    ' time-percentage columns and leave TipoMovimiento and Procesado as Write_RowS
                    ' returned them.
                    For Each oNominaSubEntity In oNomina.Receptor.SubContrataciones
                        With ds
                            'Poner datos globales del reporte...
                            oNuevoRenglon = .HeaderTable.NewRow
                            'Se procede a llenar la información básica
                            oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)
                            'Se Llena la parte personalizable de cada asiento del libro
                            oNuevoRenglon.Item(FieldName.SubRFCLabora) = oNominaSubEntity.RfcLabora
                            oNuevoRenglon.Item(FieldName.SubPorcentajeTiempo) = oNominaSubEntity.PorcentajeTiempo
                            ' Rows are appended in loop order, so their position in HeaderTable
                            ' follows the order of the source collection.
                            .HeaderTable.Rows.Add(oNuevoRenglon)
                        End With
                    Next
                End If

                'Se llenan las deducciones que traen los CFDS
                If oNomina.Deducciones IsNot Nothing AndAlso
                    oNomina.Deducciones.Deducciones.Count > 0 Then

                    Dim oDeduccionCFD As CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                    ' Both the Deducciones container and its inner list are tested, so a
                    ' deductions node with an empty list adds no row.
                    For Each oDeduccionCFD In oNomina.Deducciones.Deducciones
                        With ds
                            'Poner datos globales del reporte...
                            oNuevoRenglon = .HeaderTable.NewRow
                            'Se procede a llenar la información básica
                            oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)
                            'Se Llena la parte personalizable de cada asiento del libro
                            oNuevoRenglon.Item(FieldName.TipoMovimiento) = "D"
                            ' TipoPercepcion_Deduccion is shared by deduction and perception rows;
                            ' only TipoMovimiento ("D" or "P") tells them apart when the table is
                            ' read back.
                            oNuevoRenglon.Item(FieldName.TipoPercepcion_Deduccion) = oDeduccionCFD.TipoDeduccion
                            oNuevoRenglon.Item(FieldName.Clave) = oDeduccionCFD.Clave
                            oNuevoRenglon.Item(FieldName.Concepto) = oDeduccionCFD.Concepto
                            ' A deduction's single amount lands in DeduccionImporte, whereas
                            ' perceptions split theirs into ImporteExento and ImporteGravado, so D
                            ' rows leave those two columns as Write_RowS left them.
                            oNuevoRenglon.Item(FieldName.DeduccionImporte) = oDeduccionCFD.Importe
                            ' Procesado is set to 1 on D, P, HE, OP and Inca. rows;
                            ' subcontracting, JPR and SI rows do not set it.
                            oNuevoRenglon.Item(FieldName.Procesado) = 1
                            .HeaderTable.Rows.Add(oNuevoRenglon)
                        End With
                    Next
                End If

                'Se llenan los conceptos de pago que traiga el CFDI
                If oNomina.Percepciones IsNot Nothing AndAlso oNomina.Percepciones.Percepciones.Count > 0 Then
                    Dim oPercepcionCFD As CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                    ' Each perception yields its P row followed directly by its HE rows, so
                    ' perception A with two overtime entries and perception B with none give P(A),
                    ' HE, HE, P(B).
                    For Each oPercepcionCFD In oNomina.Percepciones.Percepciones
                        With ds


                            'Se procede a llenar la información básica
                            oNuevoRenglon = .HeaderTable.NewRow
                            oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)

                            'Se Llena la parte personalizable de cada asiento del libro
                            oNuevoRenglon.Item(FieldName.TipoMovimiento) = "P"
                            oNuevoRenglon.Item(FieldName.TipoPercepcion_Deduccion) = oPercepcionCFD.TipoPercepcion
                            oNuevoRenglon.Item(FieldName.Clave) = oPercepcionCFD.Clave
                            oNuevoRenglon.Item(FieldName.Concepto) = oPercepcionCFD.Concepto
                            oNuevoRenglon.Item(FieldName.ImporteExento) = oPercepcionCFD.ImporteExento
                            oNuevoRenglon.Item(FieldName.ImporteGravado) = oPercepcionCFD.ImporteGravado
                            oNuevoRenglon.Item(FieldName.Procesado) = 1

                            ' The stock columns are written only when the perception carries
                            ' AccionesOTitulos; otherwise they keep whatever Write_RowS put there.
                            If oPercepcionCFD.AccionesOTitulos IsNot Nothing Then
                                oNuevoRenglon.Item(FieldName.AccionValorMercado) = oPercepcionCFD.AccionesOTitulos.ValorMercado
                                oNuevoRenglon.Item(FieldName.AccionPrecioAlOtorgarse) = oPercepcionCFD.AccionesOTitulos.PrecioAlOtorgarse
                            End If

                            ' The P row is added before its overtime loop runs, which keeps each
                            ' perception ahead of its own HE rows.
                            .HeaderTable.Rows.Add(oNuevoRenglon)

                            'Se incluyen las horas extra que traiga la percepción 
                            If oPercepcionCFD.HorasExtra IsNot Nothing Then
                                Dim oNuevoRenglon2 As DataRow
                                Dim oHorasExtraEnty As CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity

                                ' One HE row per overtime entry of this perception, built from a
                                ' fresh Write_RowS row rather than a copy of the P row.
                                For Each oHorasExtraEnty In oPercepcionCFD.HorasExtra
                                    oNuevoRenglon2 = .HeaderTable.NewRow
                                    'Se procede a llenar la información básica
                                    oNuevoRenglon2 = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)

                                    'Se Llena la parte personalizable de cada asiento del libro
                                    oNuevoRenglon2.Item(FieldName.TipoPercepcion_Deduccion) = oPercepcionCFD.TipoPercepcion
                                    ' HE rows repeat the parent's type, key, concept and both
                                    ' amounts, so summing ImporteExento over every row counts a
                                    ' perception with two overtime entries three times (once on P,
                                    ' twice on HE).
                                    oNuevoRenglon2.Item(FieldName.Clave) = oPercepcionCFD.Clave
                                    oNuevoRenglon2.Item(FieldName.Concepto) = oPercepcionCFD.Concepto
                                    oNuevoRenglon2.Item(FieldName.ImporteExento) = oPercepcionCFD.ImporteExento
                                    oNuevoRenglon2.Item(FieldName.ImporteGravado) = oPercepcionCFD.ImporteGravado
                                    oNuevoRenglon2.Item(FieldName.Procesado) = 1

                                    'HorasExtra
                                    oNuevoRenglon2.Item(FieldName.TipoMovimiento) = "HE"
                                    ' Only these four columns differ between the HE rows of one
                                    ' perception: days, hour type, hours and amount paid for that
                                    ' entry.
                                    oNuevoRenglon2.Item(FieldName.DiasHorasExtra) = oHorasExtraEnty.Dias
                                    oNuevoRenglon2.Item(FieldName.TipoHorasExtra) = oHorasExtraEnty.TipoHoras
                                    oNuevoRenglon2.Item(FieldName.HorasExtra) = oHorasExtraEnty.HorasExtra
                                    oNuevoRenglon2.Item(FieldName.ImportePagadoHorasExtra) = oHorasExtraEnty.ImportePagado

                                    .HeaderTable.Rows.Add(oNuevoRenglon2)
                                Next
                            End If
                        End With
                    Next

                        ' This block sits inside the perceptions check, so JPR and SI rows appear
                        ' only when the complement has at least one perception in its list.
                        With ds
                            ' The receipt-level JubilacionPensionRetiro row is added once, after
                            ' the perceptions.
                            If oNomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then
                                oNuevoRenglon = .HeaderTable.NewRow
                                oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)
                                'JubilacionPensionRetiro
                                oNuevoRenglon.Item(FieldName.TipoMovimiento) = "JPR"
                                ' A zero amount is stored as DBNull: TotalUnaExhibicion of 0
                                ' becomes a null cell, 1500 is stored as 1500. IIf returns Object
                                ' and evaluates both branches, which here are plain property
                                ' reads; the next four columns follow the same rule.
                                oNuevoRenglon.Item(FieldName.JubilacionTotalPagado) = IIf(oNomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, oNomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                                oNuevoRenglon.Item(FieldName.JubilacionTotalPacialidad) = IIf(oNomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, oNomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                                oNuevoRenglon.Item(FieldName.JubilacionMontoDiario) = IIf(oNomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, oNomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                                oNuevoRenglon.Item(FieldName.JubilacionIngresoAcumulable) = IIf(oNomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, oNomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                                oNuevoRenglon.Item(FieldName.JubilacionIngresoNoAcumulable) = IIf(oNomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, oNomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                                .HeaderTable.Rows.Add(oNuevoRenglon)
                            End If


                            ' Like JPR, the SeparacionIndemnizacion row is added once per
                            ' receipt.
                            If oNomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                                ' Built like the JPR row: one fresh Write_RowS row carrying only
                                ' the separation columns.
                                oNuevoRenglon = .HeaderTable.NewRow
                                oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)
                                'SeparacionIndemnizacion
                                oNuevoRenglon.Item(FieldName.TipoMovimiento) = "SI"

                                ' The same zero-to-DBNull rule applies, so a NumAñosServicio of 0
                                ' is stored as null just like a zero amount.
                                oNuevoRenglon.Item(FieldName.SeparacionTotalPagado) = IIf(oNomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, oNomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                                oNuevoRenglon.Item(FieldName.SeparacionNumAniosServicio) = IIf(oNomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, oNomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                                oNuevoRenglon.Item(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(oNomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, oNomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                                oNuevoRenglon.Item(FieldName.SeparacionIngresoAcumulable) = IIf(oNomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, oNomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                                oNuevoRenglon.Item(FieldName.SeparacionIngresoNoAcumulable) = IIf(oNomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, oNomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                                .HeaderTable.Rows.Add(oNuevoRenglon)
                            End If


                        End With
                End If

                'Se llenan los conceptos de Otros Pagos de esta Deducción
                If (oNomina.OtrosPagos IsNot Nothing) AndAlso (oNomina.OtrosPagos.Count > 0) Then
                    Dim oOtrosPagosEntity As CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity

                    ' OtrosPagos is iterated as a plain collection, while Deducciones and
                    ' Percepciones are reached through a wrapper holding the list.
                    For Each oOtrosPagosEntity In oNomina.OtrosPagos
                        With ds
                            oNuevoRenglon = .HeaderTable.NewRow

                            'Se procede a llenar la información básica
                            oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)

                            'Se Llena la parte personalizable de cada asiento del libro
                            oNuevoRenglon.Item(FieldName.TipoMovimiento) = "OP"
                            ' OP rows use their own columns (TipoOtroPago, OtroPagoClave,
                            ' OtroPagoConcepto, OtroPagoImporte) instead of the Clave, Concepto
                            ' and amount columns that D and P rows fill.
                            oNuevoRenglon.Item(FieldName.TipoOtroPago) = oOtrosPagosEntity.TipoOtroPago
                            oNuevoRenglon.Item(FieldName.OtroPagoClave) = oOtrosPagosEntity.Clave
                            oNuevoRenglon.Item(FieldName.OtroPagoConcepto) = oOtrosPagosEntity.Concepto
                            oNuevoRenglon.Item(FieldName.OtroPagoImporte) = oOtrosPagosEntity.Importe
                            oNuevoRenglon.Item(FieldName.Procesado) = 1

                            ' Subsidy and balance-compensation data are optional and checked
                            ' independently, so one payment can fill both column groups, either
                            ' one, or neither.
                            If oOtrosPagosEntity.SubsidioAlEmpleo IsNot Nothing Then
                                oNuevoRenglon.Item(FieldName.OtroPagoSubsidioCausado) = oOtrosPagosEntity.SubsidioAlEmpleo.SubsidioCausado
                            End If

                            If oOtrosPagosEntity.CompensacionSaldosAFavor IsNot Nothing Then
                                oNuevoRenglon.Item(FieldName.CompensacionAnio) = oOtrosPagosEntity.CompensacionSaldosAFavor.Año
                                oNuevoRenglon.Item(FieldName.CompensacionRemanenteSalFav) = oOtrosPagosEntity.CompensacionSaldosAFavor.RemanenteSalFav
                                oNuevoRenglon.Item(FieldName.CompensacionSaldoAFavor) = oOtrosPagosEntity.CompensacionSaldosAFavor.SaldoAFavor
                            End If
                            .HeaderTable.Rows.Add(oNuevoRenglon)

                        End With
                    Next
                End If

                'Se llenan los conceptos de las incapacidades
                If (oNomina.Incapacidades IsNot Nothing) AndAlso (oNomina.Incapacidades.Count > 0) Then
                    Dim oIncapacidadEntity As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity

                    ' Disability rows are tagged "Inca." with the trailing period, so any reader
                    ' comparing TipoMovimiento has to match that exact text.
                    For Each oIncapacidadEntity In oNomina.Incapacidades
                        With ds
                            oNuevoRenglon = .HeaderTable.NewRow

                            'Se procede a llenar la información básica
                            oNuevoRenglon = Write_RowS(Comprobante, oNomina, .HeaderTable.NewRow(), UUID)

                            'Se Llena la parte personalizable de cada asiento del libro
                            oNuevoRenglon.Item(FieldName.TipoMovimiento) = "Inca."
                            oNuevoRenglon.Item(FieldName.DiasIncapacidad) = oIncapacidadEntity.DiasIncapacidad
                            oNuevoRenglon.Item(FieldName.TipoIncapacidad) = oIncapacidadEntity.TipoIncapacidad
                            oNuevoRenglon.Item(FieldName.ImporteMonetario) = oIncapacidadEntity.ImporteMonetario
                            oNuevoRenglon.Item(FieldName.Procesado) = 1
                            .HeaderTable.Rows.Add(oNuevoRenglon)
                        End With
                    Next
                End If

                ' ds is always constructed above, so only the row count decides the result: a
                ' complement that yields no row in any branch returns Nothing rather than an empty
                ' dataset.
                If ds IsNot Nothing AndAlso ds.HeaderTable.Rows.Count > 0 Then
                    Return ds
                End If

            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception holding only the original message;
                ' the original exception's type and stack trace are not passed on.
                Throw New Exception(ex.Message)
            End Try

            ' Reached only when HeaderTable ended up with no rows.
            Return Nothing
        End Function

    End Class
End Namespace
