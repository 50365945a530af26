' Turns a version 3.3 CFDI payroll receipt into rows of a book dataset and saves them, returning
' the receipt's payroll key. Save3_3 reads the XML file into a DataSet and checks the Version
' column of the first row of its Nomina table. For version 1.2 it calls GetNomina12BookDataSet3_3,
' and for any other value it calls GetNominaBookDataSet3_3. Each builder returns one flat table in
' which every row carries the shared receipt columns from ChargeReciboRegColumns, plus the columns
' of one movement, labelled by TipoMovimiento. The rows are then written through the class's
' Transaction when one is set.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityLayer
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
Partial Public Class CLS_ReciboBAL


    ''' <summary>
    ''' Builds one header row per subcontracting, deduction, perception, overtime entry, retirement
    ''' block, severance block, other payment and disability. For example, 2 deductions, 1
    ''' perception with 2 overtime entries and 1 disability give 2 + 1 + 2 + 1 = 6 rows. It returns
    ''' Nothing when no row was produced, so callers must check for Nothing before using the result.
    ''' </summary>
    Public Function GetNomina12BookDataSet3_3(FileName As String, ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, UUID As String) As CLS_BookDataset

        Try


            ' The dataset is bound to this object's BookName and ConnectionString, so its later
            ' Update writes to that book.
            Dim ds As New CLS_BookDataset(Me.BookName, "001", Nothing, ConnectionString)


            ' FileName and Comprobante are handed on, and the nested payroll complement comes back
            ' as typed entities that every block below reads from.
            Dim NominaEntity As CFDLib.Entities.Complementos.Nomina12.NominaEntity = Me.GetNomina12ObjectV3_3(FileName, Comprobante)
            Dim rowHeader As DataRow
            ' Receptor is read without its own check, so a payroll with no Receptor fails here and
            ' is rethrown by the Catch. Subcontracting rows set neither TipoMovimiento nor
            ' Procesado.
            If Not NominaEntity.Receptor.SubContrataciones Is Nothing Then

                For Each SubContratacion As SubContratacionEntity In NominaEntity.Receptor.SubContrataciones
                    rowHeader = ds.HeaderTable.NewRow
                    ' Only the row returned by ChargeReciboRegColumns is kept and added, so every
                    ' row starts with the same receipt-level values.
                    rowHeader = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                    rowHeader(FieldName.SubRFCLabora) = SubContratacion.RfcLabora
                    rowHeader(FieldName.SubPorcentajeTiempo) = SubContratacion.PorcentajeTiempo

                    ds.HeaderTable.Rows.Add(rowHeader)
                Next
            End If

            Dim row As DataRow


            ' Deductions are emitted only when the Deducciones node exists and its list has at
            ' least one item. An empty list adds no rows.
            If Not NominaEntity.Deducciones Is Nothing Then

                If NominaEntity.Deducciones.Deducciones.Count > 0 Then
                    For Each Deduccion As DeduccionEntity In NominaEntity.Deducciones.Deducciones
                        row = ds.HeaderTable.NewRow
                        row = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)


                        ' Deduction rows store their amount in DeduccionImporte, while perception
                        ' rows use ImporteExento and ImporteGravado. Consumers must pick the
                        ' column by TipoMovimiento.
                        row(FieldName.TipoMovimiento) = "Deduccion"
                        row(FieldName.TipoPercepcion_Deduccion) = Deduccion.TipoDeduccion
                        row(FieldName.Clave) = Deduccion.Clave
                        row(FieldName.Concepto) = Deduccion.Concepto
                        row(FieldName.DeduccionImporte) = Deduccion.Importe
                        row(FieldName.Procesado) = 1
                        ds.HeaderTable.Rows.Add(row)
                    Next
                End If

            End If

            ' The retirement and severance rows further down sit inside the Count > 0 check. A
            ' Percepciones node with an empty list therefore adds neither of them, even if those
            ' blocks are present.
            If Not NominaEntity.Percepciones Is Nothing Then

                If NominaEntity.Percepciones.Percepciones.Count > 0 Then
                    For Each Percepcion As PercepcionEntity In NominaEntity.Percepciones.Percepciones
                        row = ds.HeaderTable.NewRow
                        row = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "Percepcion"
                        row(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                        row(FieldName.Clave) = Percepcion.Clave
                        row(FieldName.Concepto) = Percepcion.Concepto
                        row(FieldName.ImporteExento) = Percepcion.ImporteExento
                        row(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                        row(FieldName.Procesado) = 1
                        ' The share columns are filled only when the perception has an
                        ' AccionesOTitulos node. Otherwise they keep whatever
                        ' ChargeReciboRegColumns left in them.
                        If Not Percepcion.AccionesOTitulos Is Nothing Then
                            row(FieldName.AccionValorMercado) = Percepcion.AccionesOTitulos.ValorMercado
                            row(FieldName.AccionPrecioAlOtorgarse) = Percepcion.AccionesOTitulos.PrecioAlOtorgarse

                        End If
                        ds.HeaderTable.Rows.Add(row)

                        ' Overtime rows are added after their parent perception's row. The
                        ' perception fields are repeated on each one, so summing ImporteGravado
                        ' over all rows counts a perception once per overtime entry, plus once
                        ' more for its own row.
                        If Not Percepcion.HorasExtra Is Nothing Then
                            For Each HorasExtra As HorasExtraEntity In Percepcion.HorasExtra

                                row = ds.HeaderTable.NewRow
                                row = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                                ' Unlike the perception row, TipoMovimiento is set last here, to
                                ' Horas Extra. That value is what tells these rows apart from the
                                ' perception row they copy.
                                row(FieldName.TipoPercepcion_Deduccion) = Percepcion.TipoPercepcion
                                row(FieldName.Clave) = Percepcion.Clave
                                row(FieldName.Concepto) = Percepcion.Concepto
                                row(FieldName.ImporteExento) = Percepcion.ImporteExento
                                row(FieldName.ImporteGravado) = Percepcion.ImporteGravado
                                row(FieldName.Procesado) = 1
                                row(FieldName.TipoMovimiento) = "Horas Extra"
                                row(FieldName.DiasHorasExtra) = HorasExtra.Dias
                                row(FieldName.TipoHorasExtra) = HorasExtra.TipoHoras
                                row(FieldName.HorasExtra) = HorasExtra.HorasExtra
                                row(FieldName.ImportePagadoHorasExtra) = HorasExtra.ImportePagado
                                ds.HeaderTable.Rows.Add(row)
                            Next
                        End If
                    Next

                        ' At most one retirement row is added per receipt, because
                        ' JubilacionPensionRetiro is a single node on Percepciones. Like the
                        ' severance row, it does not set Procesado.
                        If Not NominaEntity.Percepciones.JubilacionPensionRetiro Is Nothing Then
                            Dim row2 = ds.HeaderTable.NewRow
                            row2 = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                            row2(FieldName.TipoMovimiento) = "Jubilacion/Pension/Retiro"
                            ' IIf maps a zero amount to DBNull and keeps any other value, so a
                            ' TotalUnaExhibicion of 0 is stored as null while 1500 is stored as
                            ' 1500. Both branches of IIf are evaluated, which is harmless here
                            ' because each is a plain property read.
                            row2(FieldName.JubilacionTotalPagado) = IIf(NominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, NominaEntity.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                            row2(FieldName.JubilacionTotalPacialidad) = IIf(NominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, NominaEntity.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                            row2(FieldName.JubilacionMontoDiario) = IIf(NominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, NominaEntity.Percepciones.JubilacionPensionRetiro.MontoDiario)
                            row2(FieldName.JubilacionIngresoAcumulable) = IIf(NominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, NominaEntity.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                            row2(FieldName.JubilacionIngresoNoAcumulable) = IIf(NominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, NominaEntity.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

                            ds.HeaderTable.Rows.Add(row2)
                        End If

                        ' The severance row applies the same zero-to-null rule to each of its five
                        ' amounts, including NumAñosServicio.
                        If Not NominaEntity.Percepciones.SeparacionIndemnizacion Is Nothing Then
                            Dim row3 = ds.HeaderTable.NewRow
                            row3 = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                            row3(FieldName.TipoMovimiento) = "Separacion/Indemnizacion"
                            row3(FieldName.SeparacionTotalPagado) = IIf(NominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, NominaEntity.Percepciones.SeparacionIndemnizacion.TotalPagado)
                            row3(FieldName.SeparacionNumAniosServicio) = IIf(NominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, NominaEntity.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                            row3(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(NominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, NominaEntity.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                            row3(FieldName.SeparacionIngresoAcumulable) = IIf(NominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, NominaEntity.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                            row3(FieldName.SeparacionIngresoNoAcumulable) = IIf(NominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, NominaEntity.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

                            ds.HeaderTable.Rows.Add(row3)
                        End If

                End If
            End If

            ' Other payments are handled like deductions: the node must exist and hold at least
            ' one item. Each payment becomes one row with its own Clave, Concepto and Importe
            ' columns.
            If Not NominaEntity.OtrosPagos Is Nothing Then
                If NominaEntity.OtrosPagos.Count > 0 Then
                    For Each OtroPago As OtroPagoEntity In NominaEntity.OtrosPagos
                        row = ds.HeaderTable.NewRow
                        row = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                        row(FieldName.TipoMovimiento) = "Otro Pago"
                        row(FieldName.TipoOtroPago) = OtroPago.TipoOtroPago
                        row(FieldName.OtroPagoClave) = OtroPago.Clave
                        row(FieldName.OtroPagoConcepto) = OtroPago.Concepto
                        row(FieldName.OtroPagoImporte) = OtroPago.Importe
                        row(FieldName.Procesado) = 1
                        ' The subsidy and balance-compensation columns are filled only when their
                        ' optional sub-nodes exist. A payment can fill both, one or neither.
                        If Not OtroPago.SubsidioAlEmpleo Is Nothing Then
                            row(FieldName.OtroPagoSubsidioCausado) = OtroPago.SubsidioAlEmpleo.SubsidioCausado
                        End If
                        If Not OtroPago.CompensacionSaldosAFavor Is Nothing Then
                            row(FieldName.CompensacionAnio) = OtroPago.CompensacionSaldosAFavor.Año
                            row(FieldName.CompensacionRemanenteSalFav) = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav
                            row(FieldName.CompensacionSaldoAFavor) = OtroPago.CompensacionSaldosAFavor.SaldoAFavor
                        End If

                        ds.HeaderTable.Rows.Add(row)

                    Next

                End If
            End If

            ' Each disability becomes its own row with its days, type and amount, and Procesado
            ' set to 1.
            If Not NominaEntity.Incapacidades Is Nothing Then
                If NominaEntity.Incapacidades.Count > 0 Then
                    For Each Incapasidad As IncapacidadEntity In NominaEntity.Incapacidades
                        Dim row3 = ds.HeaderTable.NewRow
                        row3 = Me.ChargeReciboRegColumns(Comprobante, NominaEntity, ds.HeaderTable.NewRow, UUID)
                        row3(FieldName.TipoMovimiento) = "Incapacidad"
                        row3(FieldName.DiasIncapacidad) = Incapasidad.DiasIncapacidad
                        row3(FieldName.TipoIncapacidad) = Incapasidad.TipoIncapacidad
                        row3(FieldName.ImporteMonetario) = Incapasidad.ImporteMonetario
                        row3(FieldName.Procesado) = 1
                        ds.HeaderTable.Rows.Add(row3)
                    Next
                End If
            End If
            ' ds is always constructed above, so the deciding test is the row count: a receipt
            ' with no movements returns Nothing rather than an empty dataset.
            If Not ds Is Nothing Then
                If ds.HeaderTable.Rows.Count > 0 Then
                    Return ds
                End If
            End If

            Return Nothing
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message, not the
            ' original exception type or its inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' versionNomina is ByRef and is set only once a Version column is found. The return value is
    ''' the ClaveNomina of the first saved row, or Nothing when nothing was saved.
    ''' </summary>
    Public Function Save3_3(FileName As String, ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, ByRef versionNomina As String, Optional ByVal UUID As String = "") As String
        If Not String.IsNullOrEmpty(FileName) Then
            Dim oDs As New DataSet
            ' ReadXml is used only to inspect the Nomina table, and it throws if the file is
            ' missing or is not well-formed XML. The entity parsing happens inside the builder,
            ' which receives the same FileName.
            oDs.ReadXml(FileName)

            If Not oDs Is Nothing Then
                If oDs.Tables.Contains("Nomina") Then

                    If oDs.Tables("Nomina").Rows.Count > 0 Then
                        If oDs.Tables("Nomina").Columns.Contains("Version") Then
                            ' Only the exact text 1.2 selects the 1.2 builder. Any other value,
                            ' including an empty cell, is treated as 1.1.
                            If oDs.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                versionNomina = "1.2"
                                Dim ds As CLS_BookDataset
                                ds = Me.GetNomina12BookDataSet3_3(FileName, Comprobante, UUID)
                                If Not ds Is Nothing AndAlso ds.HeaderTable.Rows.Count > 0 Then
                                    ' With no Transaction set, the dataset updates on its own.
                                    ' Otherwise the Transaction is passed in, so the caller
                                    ' controls the commit or rollback.
                                    If Transaction Is Nothing Then
                                        ds.Update()
                                    Else
                                        ds.Update(Transaction)
                                    End If
                                    ' Every row carries the same receipt columns, so the first
                                    ' row's ClaveNomina identifies the whole receipt.
                                    Return CStr(ds.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina))
                                End If
                            Else
                                ' This branch reports 1.1 before knowing whether the builder
                                ' produces any rows, so versionNomina can be set even when the
                                ' method returns Nothing.
                                versionNomina = "1.1"
                                Dim ds As CLS_BookDataset
                                ds = Me.GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                                If Not ds Is Nothing Then
                                    If ds.HeaderTable.Rows.Count > 0 Then
                                        If Transaction Is Nothing Then
                                            ds.Update()
                                        Else
                                            ds.Update(Transaction)
                                        End If
                                        Return CStr(ds.HeaderTable.Rows(0)(Me.FieldName.ClaveNomina))
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        End If

        ' This is reached for an empty FileName, a file without a Nomina table or rows, a missing
        ' Version column, or a builder result with no rows. Save errors are not caught here.
        Return Nothing
    End Function
End Class
End Namespace
