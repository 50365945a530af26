' Flattens the payroll complements of a CFDI 3.3 into rows of a book dataset and saves them.
' Save3_3_List reads the XML file into a DataSet and walks the NominaEntity list, pairing each
' entry with a Nomina table row by index. The row's Version decides the path. For "1.2" it sets
' the Comprobante totals, builds rows with GetNomina12BookDataSet3_3_List, and updates through the
' class's Transaction when one is set. Otherwise it saves through GetNominaBookDataSet3_3 and
' returns at once. Every row starts from ChargeReciboRegColumns, and the class members BookName,
' ConnectionString and Transaction are shared with the rest of CLS_ReciboBAL.
Imports CFDLib.Entities.Complementos.Nomina12
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Core.DataModel
Imports LORVAVEX.MINETRA.SATLib.SAT
Imports LORVAVEX.MINETRA.CoreFoundation.XML
Imports EntityObjects = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.DAL
Namespace Business
Partial Public Class CLS_ReciboBAL
    ''' <summary>
    ''' Builds one header row per payroll detail, not one row per receipt: each subcontracting,
    ''' deduction, perception, overtime entry, other payment and incapacity gets a row, plus at most
    ''' one retirement row and one separation row. TipoMovimiento tells the row kinds apart.
    ''' FileName is not read here. Any exception is rethrown as a new Exception carrying only the
    ''' original message.
    ''' </summary>
    Public Function GetNomina12BookDataSet3_3_List(ByVal FileName As String, ByVal Nomina As NominaEntity, ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, ByVal UUID As String) As CLS_BookDataset
        Try
            ' Rows are only accumulated in memory here; nothing reaches the database until the
            ' caller runs Update.
            Dim BookDataset As New CLS_BookDataset(BookName, "2", Nothing, Me.ConnectionString)

            Dim filaBook, filaDeducciones, filaPercepciones, filaP1, filaP2, filaP3, filaOtrosPagos, filaIncapacidades As DataRow
            'Nomina12 Subcontraciones
            If Nomina.Receptor.SubContrataciones IsNot Nothing Then
                ' Subcontracting rows carry only the shared columns plus RfcLabora and
                ' PorcentajeTiempo; TipoMovimiento and Procesado are left unset on them.
                For Each Subcontratacion As SubContratacionEntity In Nomina.Receptor.SubContrataciones
                    filaBook = BookDataset.HeaderTable.NewRow
                    ' The row actually added is the one ChargeReciboRegColumns returns, filled
                    ' with the receipt-wide columns shared by every row kind.
                    filaBook = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                    filaBook(FieldName.SubRFCLabora) = Subcontratacion.RfcLabora
                    filaBook(FieldName.SubPorcentajeTiempo) = Subcontratacion.PorcentajeTiempo

                    BookDataset.HeaderTable.Rows.Add(filaBook)
                Next
            End If
            'Nomina12 Deducciones
            If Nomina.Deducciones IsNot Nothing AndAlso Nomina.Deducciones.Deducciones.Count > 0 Then
                For Each deduccion As DeduccionEntity In Nomina.Deducciones.Deducciones
                    filaDeducciones = BookDataset.HeaderTable.NewRow
                    filaDeducciones = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                    filaDeducciones(FieldName.TipoMovimiento) = "DEDUCCION" 'Deduccion de Nomina
                    filaDeducciones(FieldName.TipoPercepcion_Deduccion) = deduccion.TipoDeduccion
                    filaDeducciones(FieldName.Clave) = deduccion.Clave
                    filaDeducciones(FieldName.Concepto) = deduccion.Concepto
                    ' Deductions store their amount in DeduccionImporte, while perceptions split
                    ' theirs into ImporteExento and ImporteGravado.
                    filaDeducciones(FieldName.DeduccionImporte) = deduccion.Importe
                    filaDeducciones(FieldName.Procesado) = 1
                    BookDataset.HeaderTable.Rows.Add(filaDeducciones)
                Next
            End If

            'Nomina12 percepciones
            If Nomina.Percepciones IsNot Nothing AndAlso Nomina.Percepciones.Percepciones.Count > 0 Then
                For Each perc As PercepcionEntity In Nomina.Percepciones.Percepciones
                    filaPercepciones = BookDataset.HeaderTable.NewRow
                    filaPercepciones = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                    filaPercepciones(FieldName.TipoMovimiento) = "PERCEPCION" 'Percepcion de Nomina
                    filaPercepciones(FieldName.TipoPercepcion_Deduccion) = perc.TipoPercepcion
                    filaPercepciones(FieldName.Clave) = perc.Clave
                    filaPercepciones(FieldName.Concepto) = perc.Concepto
                    filaPercepciones(FieldName.ImporteExento) = perc.ImporteExento
                    filaPercepciones(FieldName.ImporteGravado) = perc.ImporteGravado
                    filaPercepciones(FieldName.Procesado) = 1

                    ' The share-grant columns stay unset unless the perception carries
                    ' AccionesOTitulos.
                    If perc.AccionesOTitulos IsNot Nothing Then
                        filaPercepciones(FieldName.AccionValorMercado) = perc.AccionesOTitulos.ValorMercado
                        filaPercepciones(FieldName.AccionPrecioAlOtorgarse) = perc.AccionesOTitulos.PrecioAlOtorgarse
                    End If

                    ' The parent perception row is added before its overtime rows, so each
                    ' perception is followed directly by its overtime entries in HeaderTable.
                    BookDataset.HeaderTable.Rows.Add(filaPercepciones)

                    If perc.HorasExtra IsNot Nothing Then

                        ' Each overtime row repeats the parent perception's type, key, concept and
                        ' amounts, and adds its own days, hours type, hours and amount paid.
                        ' TipoMovimiento is stored exactly as "HORAPECEPCION".
                        For Each horaE As HorasExtraEntity In perc.HorasExtra
                            filaP1 = BookDataset.HeaderTable.NewRow
                            filaP1 = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                            filaP1(FieldName.TipoPercepcion_Deduccion) = perc.TipoPercepcion
                            filaP1(FieldName.Clave) = perc.Clave
                            filaP1(FieldName.Concepto) = perc.Concepto
                            filaP1(FieldName.ImporteExento) = perc.ImporteExento
                            filaP1(FieldName.ImporteGravado) = perc.ImporteGravado
                            filaP1(FieldName.Procesado) = 1
                            filaP1(FieldName.TipoMovimiento) = "HORAPECEPCION" 'Percepcion de Nomina
                            filaP1(FieldName.DiasHorasExtra) = horaE.Dias
                            filaP1(FieldName.TipoHorasExtra) = horaE.TipoHoras
                            filaP1(FieldName.HorasExtra) = horaE.HorasExtra
                            filaP1(FieldName.ImportePagadoHorasExtra) = horaE.ImportePagado

                            BookDataset.HeaderTable.Rows.Add(filaP1)
                        Next
                    End If
                Next

                    ' This block sits inside the Percepciones check, so retirement and separation
                    ' rows are written only when at least one perception exists.
                    If Nomina.Percepciones.JubilacionPensionRetiro IsNot Nothing Then

                        filaP2 = BookDataset.HeaderTable.NewRow
                        filaP2 = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                        filaP2(FieldName.TipoMovimiento) = "JUBILACION" 'Percepcion de Nomina
                        ' A zero amount is stored as DBNull rather than 0. For example,
                        ' MontoDiario 0 becomes DBNull, while 150.50 is stored as 150.50. IIf
                        ' evaluates both branches and returns Object, so the non-zero value goes
                        ' into the column unconverted.
                        filaP2(FieldName.JubilacionTotalPagado) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, System.DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                        filaP2(FieldName.JubilacionTotalPacialidad) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, System.DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                        filaP2(FieldName.JubilacionMontoDiario) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, System.DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                        filaP2(FieldName.JubilacionIngresoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, System.DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                        filaP2(FieldName.JubilacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, System.DBNull.Value, Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)

                        BookDataset.HeaderTable.Rows.Add(filaP2)
                    End If

                    If Nomina.Percepciones.SeparacionIndemnizacion IsNot Nothing Then
                        filaP3 = BookDataset.HeaderTable.NewRow
                        filaP3 = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                        filaP3(FieldName.TipoMovimiento) = "SEPARACION" 'Percepcion de Nomina
                        filaP3(FieldName.SeparacionTotalPagado) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, System.DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                        ' Years of service of 0 are stored as DBNull, the same as the amounts.
                        filaP3(FieldName.SeparacionNumAniosServicio) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, System.DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                        filaP3(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, System.DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                        filaP3(FieldName.SeparacionIngresoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, System.DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                        filaP3(FieldName.SeparacionIngresoNoAcumulable) = IIf(Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, System.DBNull.Value, Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)

                        BookDataset.HeaderTable.Rows.Add(filaP3)

                    End If

            End If

            'Nomina12 OtrosPagos
            If Nomina.OtrosPagos IsNot Nothing AndAlso Nomina.OtrosPagos.Count > 0 Then
                For Each otroPago As OtroPagoEntity In Nomina.OtrosPagos
                    filaOtrosPagos = BookDataset.HeaderTable.NewRow
                    filaOtrosPagos = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                    filaOtrosPagos(FieldName.TipoMovimiento) = "OTROPAGO" 'Otro Pago de Nomina
                    filaOtrosPagos(FieldName.TipoOtroPago) = otroPago.TipoOtroPago
                    filaOtrosPagos(FieldName.OtroPagoClave) = otroPago.Clave
                    filaOtrosPagos(FieldName.OtroPagoConcepto) = otroPago.Concepto
                    filaOtrosPagos(FieldName.OtroPagoImporte) = otroPago.Importe
                    filaOtrosPagos(FieldName.Procesado) = 1
                    ' The subsidy and balance-compensation columns are filled only when the
                    ' matching nested object exists, so a row may carry both, either or neither.
                    If otroPago.SubsidioAlEmpleo IsNot Nothing Then
                        filaOtrosPagos(FieldName.OtroPagoSubsidioCausado) = otroPago.SubsidioAlEmpleo.SubsidioCausado
                    End If
                    If otroPago.CompensacionSaldosAFavor IsNot Nothing Then
                        filaOtrosPagos(FieldName.CompensacionAnio) = otroPago.CompensacionSaldosAFavor.Año
                        filaOtrosPagos(FieldName.CompensacionRemanenteSalFav) = otroPago.CompensacionSaldosAFavor.RemanenteSalFav
                        filaOtrosPagos(FieldName.CompensacionSaldoAFavor) = otroPago.CompensacionSaldosAFavor.SaldoAFavor
                    End If
                    BookDataset.HeaderTable.Rows.Add(filaOtrosPagos)
                Next
            End If
            'Nomina12 Incapacidades
            If Nomina.Incapacidades IsNot Nothing AndAlso Nomina.Incapacidades.Count > 0 Then
                For Each Incapacidades As IncapacidadEntity In Nomina.Incapacidades
                    filaIncapacidades = BookDataset.HeaderTable.NewRow
                    filaIncapacidades = ChargeReciboRegColumns(Comprobante, Nomina, BookDataset.HeaderTable.NewRow, UUID)
                    filaIncapacidades(FieldName.TipoMovimiento) = "INCAPACIDAD" 'Incapacidades de Nomina
                    filaIncapacidades(FieldName.DiasIncapacidad) = Incapacidades.DiasIncapacidad
                    filaIncapacidades(FieldName.TipoIncapacidad) = Incapacidades.TipoIncapacidad
                    filaIncapacidades(FieldName.ImporteMonetario) = Incapacidades.ImporteMonetario
                    filaIncapacidades(FieldName.Procesado) = 1
                    BookDataset.HeaderTable.Rows.Add(filaIncapacidades)
                Next
            End If

            ' With zero rows the method returns Nothing instead of an empty dataset; callers test
            ' for Nothing before calling Update.
            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                Return BookDataset
            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try

    End Function
    ''' <summary>
    ''' An empty or null FileName skips all work and returns Nothing. Results come back through
    ''' ListCveNomina, which must already exist, and versionNomina, which ends as the version of the
    ''' last entry handled. The return value is non-Nothing only on the non-1.2 path.
    ''' </summary>
    Public Function Save3_3_List(ByVal FileName As String, ByVal Nominas As List(Of NominaEntity), ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, ByRef ListCveNomina As List(Of String), ByRef versionNomina As String, ByVal UUID As String) As String
        If String.IsNullOrEmpty(FileName) = False Then
            Dim rowIndex As Integer = 0
            Dim uuidTemp As String = UUID
            Dim cfdiXml As New DataSet
            ' ReadXml infers tables from element names, so every Nomina element in the file
            ' becomes a row of the "Nomina" table in document order.
            cfdiXml.ReadXml(FileName)


            For Each nomina As NominaEntity In Nominas
                If cfdiXml IsNot Nothing Then
                    ' Entries are silently skipped when the XML has no Nomina rows or no Version
                    ' column.
                    If cfdiXml.Tables.Contains("Nomina") AndAlso cfdiXml.Tables("Nomina").Rows.Count > 0 AndAlso cfdiXml.Tables("Nomina").Columns.Contains("Version") Then
                        ' rowIndex pairs the n-th Nomina entity with the n-th Nomina row read from
                        ' the XML, so the list must be in document order. rowIndex advances
                        ' once per 1.2 complement, whether or not rows are saved.
                        If (cfdiXml.Tables("Nomina").Rows(rowIndex)("Version").ToString() = "1.2") Then
                            versionNomina = "1.2"
                            If rowIndex > 0 Then
                                ' The first complement keeps the caller's UUID, and later ones get
                                ' a suffix from the base value: with base "X", rowIndex 0, 1 and 2
                                ' give "X", "X-1" and "X-2".
                                UUID = String.Format("{0}-{1}", uuidTemp, rowIndex)
                            End If
                            ' Totals are recomputed per nomina before its rows are built. For
                            ' example, perceptions 1000, other payments 50 and deductions 200 give
                            ' Total 850 and SubTotal 1050.
                            Comprobante.Total = nomina.TotalPercepciones + nomina.TotalOtrosPagos - nomina.TotalDeducciones
                            Comprobante.SubTotal = nomina.TotalPercepciones + nomina.TotalOtrosPagos

                            Dim Nomina12BookDataset3_3 As CLS_BookDataset = GetNomina12BookDataSet3_3_List(FileName, nomina, Comprobante, UUID)
                            If Nomina12BookDataset3_3 IsNot Nothing AndAlso Nomina12BookDataset3_3.HeaderTable.Rows.Count > 0 Then
                                ' Without a class-level Transaction, each dataset is written on
                                ' its own. With one, all the nominas in the list share it, so
                                ' commit or rollback is left to the owner of Transaction.
                                If Transaction Is Nothing Then
                                    Nomina12BookDataset3_3.Update()
                                Else
                                    Nomina12BookDataset3_3.Update(Transaction)
                                End If
                                ' Only the ClaveNomina of the dataset's first row is collected,
                                ' one key per saved 1.2 complement. A nomina that produced no rows
                                ' adds nothing.
                                ListCveNomina.Add(CStr(Nomina12BookDataset3_3.HeaderTable.Rows(0)(FieldName.ClaveNomina)))
                            End If
                            rowIndex += 1
                        Else
                            ' Any Version other than "1.2" is recorded as "1.1".
                            ' GetNominaBookDataSet3_3 is given the file and the Comprobante but
                            ' not the current entity.
                            versionNomina = "1.1"
                            Dim NominaTmpBookDataset As CLS_BookDataset = GetNominaBookDataSet3_3(FileName, Comprobante, UUID)
                            If NominaTmpBookDataset IsNot Nothing AndAlso NominaTmpBookDataset.HeaderTable.Rows.Count > 0 Then
                                If Transaction Is Nothing Then
                                    NominaTmpBookDataset.Update()
                                Else
                                    NominaTmpBookDataset.Update(Transaction)
                                End If
                                ' This return ends the loop, so entries after the first non-1.2
                                ' complement that produced rows are not processed. If that path
                                ' produces no rows, rowIndex stays put, and the next entity is
                                ' checked against the same XML row.
                                Return CStr(NominaTmpBookDataset.HeaderTable.Rows(0)(FieldName.ClaveNomina))
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Reached when FileName is empty, when every handled complement was 1.2, or when the
        ' non-1.2 path saved nothing.
        Return Nothing
    End Function
End Class
End Namespace
