' Turns the payroll data in a receipt XML file and its parsed Comprobante into CLS_BookDataset
' header rows, then writes them to the database. The two Save overloads load the file into a
' DataSet only to inspect the Nomina table's Version column. Each then picks a version 1.2 or 1.1
' builder, pushes the resulting dataset with Update (inside the shared Transaction when one is
' set) and returns the first row's ClaveNomina. GetNomina12BookDataSet_List builds one dataset per
' version 1.2 payroll entry, with one row per movement; each row is prefilled by Write_RowS and
' tagged with a TipoMovimiento letter. SetRowFromEntity fills a row from a 3.2 Comprobante plus a
' CFDLib NominaEntity, computing the subtotal, the net total and the ClaveNomina key. All of these
' rely on class state such as BookName, ConnectionString, Transaction and db.
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2

Namespace Business

    Partial Public Class CLS_ReciboBAL
        Private d As CLS_SqlCommandWithTransaction

        ''' <summary>
        ''' Returns one CLS_BookDataset per payroll entry that GetNomina12List extracts from the
        ''' file, each holding only that entry's rows. An entry with no subcontracting, deductions,
        ''' perceptions, other payments or disabilities adds no rows, so its dataset is left out of
        ''' the list. Every row is first seeded by Write_RowS with the shared Comprobante, entry and
        ''' UUID data, then given its movement-specific columns.
        ''' </summary>
        Public Function GetNomina12BookDataSet_List(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, ByVal UUID As String) As List(Of CLS_BookDataset)
            Try
                Dim list_ds As New List(Of CLS_BookDataset)

                Dim objlist_nomina As List(Of Nomina12.NominaEntity) = GetNomina12List(FileName, Comprobante)

                For Each objnomina As Nomina12.NominaEntity In objlist_nomina

                    'Creamos DataSet
                    Dim ds = New CLS_BookDataset(BookName, "", Nothing, ConnectionString)

                    'Instanciamos la clase de UUID para verificar si ya existe esta CURP, en el periodo 

                    'Numero interno
                    If BookName = "Nomina" Then

                        ' Only for the Nomina book, the key is built from the receiver RFC,
                        ' employee number, pay period, first concept description and UUID, the
                        ' same inputs SetRowFromEntity uses. Conceptos(0) requires at least one
                        ' concept. The outcome of ChkIfIsInDB is not consulted here, so row
                        ' building continues unless that call throws.
                        Dim claveNomina = CreateClavenominaWithUUID(Comprobante.Receptor.rfc, objnomina.Receptor.NumEmpleado, objnomina.FechaInicialPago, objnomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)
                        Dim BD As New CLS_ReciboDAL
                        BD.ChkIfIsInDB(claveNomina)
                    End If

                    Dim drow As DataRow

                    'Subcontratación
                    If Not objnomina.Receptor.SubContrataciones Is Nothing Then
                        ' Subcontracting rows add only the working RFC and time percentage to the
                        ' seeded fields; no TipoMovimiento or Procesado value is set here, so
                        ' these rows keep whatever Write_RowS put there.
                        For Each objSubContratacion As Nomina12.SubContratacionEntity In objnomina.Receptor.SubContrataciones

                            drow = ds.HeaderTable.NewRow

                            ' Write_RowS receives a fresh HeaderTable row, and the row it returns
                            ' is the one that gets the specific columns and is added to the table.
                            drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)

                            drow(FieldName.SubRFCLabora) = objSubContratacion.RfcLabora
                            drow(FieldName.SubPorcentajeTiempo) = objSubContratacion.PorcentajeTiempo
                            ds.HeaderTable.Rows.Add(drow)
                        Next
                    End If


                    ' One row per deduction, with its amount in DeduccionImporte and Procesado set
                    ' to 1; the block is skipped when the Deducciones node is absent or holds no
                    ' items.
                    If Not objnomina.Deducciones Is Nothing AndAlso objnomina.Deducciones.Deducciones.Count > 0 Then

                        'Deducciones
                        For Each objDeduccion As Nomina12.DeduccionEntity In objnomina.Deducciones.Deducciones
                            drow = ds.HeaderTable.NewRow
                            drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                            drow(FieldName.TipoMovimiento) = "D"

                            drow(FieldName.TipoPercepcion_Deduccion) = objDeduccion.TipoDeduccion
                            drow(FieldName.Clave) = objDeduccion.Clave
                            drow(FieldName.Concepto) = objDeduccion.Concepto
                            drow(FieldName.DeduccionImporte) = objDeduccion.Importe

                            drow(FieldName.Procesado) = 1

                            ds.HeaderTable.Rows.Add(drow)
                        Next
                    End If

                    ' Each perception gives one P row with its exempt and taxed amounts, plus
                    ' share values only when AccionesOTitulos is present. The retirement and
                    ' severance rows below are built inside this block, so they appear only when
                    ' the entry has at least one perception.
                    If Not objnomina.Percepciones Is Nothing AndAlso objnomina.Percepciones.Percepciones.Count > 0 Then


                        'Percepciones
                        For Each objPercepcion As Nomina12.PercepcionEntity In objnomina.Percepciones.Percepciones
                            drow = ds.HeaderTable.NewRow
                            drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                            drow(FieldName.TipoMovimiento) = "P"

                            drow(FieldName.TipoPercepcion_Deduccion) = objPercepcion.TipoPercepcion
                            drow(FieldName.Clave) = objPercepcion.Clave
                            drow(FieldName.Concepto) = objPercepcion.Concepto
                            drow(FieldName.ImporteExento) = objPercepcion.ImporteExento
                            drow(FieldName.ImporteGravado) = objPercepcion.ImporteGravado
                            drow(FieldName.Procesado) = 1

                            If Not objPercepcion.AccionesOTitulos Is Nothing Then
                                drow(FieldName.AccionValorMercado) = objPercepcion.AccionesOTitulos.ValorMercado
                                drow(FieldName.AccionPrecioAlOtorgarse) = objPercepcion.AccionesOTitulos.PrecioAlOtorgarse
                            End If

                            ds.HeaderTable.Rows.Add(drow)


                            'Horas extra
                            If Not objPercepcion.HorasExtra Is Nothing Then
                                ' Each overtime entry repeats its parent perception's type, key,
                                ' concept and amounts, then adds days, hour type, hours and paid
                                ' amount; a perception with two overtime entries yields one P row
                                ' followed by two H rows.
                                For Each objHorasExtra As Nomina12.HorasExtraEntity In objPercepcion.HorasExtra
                                    drow = ds.HeaderTable.NewRow
                                    drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)

                                    drow(FieldName.TipoPercepcion_Deduccion) = objPercepcion.TipoPercepcion
                                    drow(FieldName.Clave) = objPercepcion.Clave
                                    drow(FieldName.Concepto) = objPercepcion.Concepto
                                    drow(FieldName.ImporteExento) = objPercepcion.ImporteExento
                                    drow(FieldName.ImporteGravado) = objPercepcion.ImporteGravado
                                    drow(FieldName.Procesado) = 1
                                    drow(FieldName.TipoMovimiento) = "H"

                                    drow(FieldName.DiasHorasExtra) = objHorasExtra.Dias
                                    drow(FieldName.TipoHorasExtra) = objHorasExtra.TipoHoras
                                    drow(FieldName.HorasExtra) = objHorasExtra.HorasExtra
                                    drow(FieldName.ImportePagadoHorasExtra) = objHorasExtra.ImportePagado

                                    ds.HeaderTable.Rows.Add(drow)
                                Next
                            End If
                        Next

                            'Jubilacion
                            If Not objnomina.Percepciones.JubilacionPensionRetiro Is Nothing Then
                                ' At most one J row per entry. Each amount equal to zero is stored
                                ' as DBNull, so a zero in the source looks the same as an absent
                                ' value; TotalUnaExhibicion 0 and TotalParcialidad 1500 give
                                ' DBNull and 1500.
                                drow = ds.HeaderTable.NewRow
                                drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                                drow(FieldName.TipoMovimiento) = "J"
                                drow(FieldName.JubilacionTotalPagado) = IIf(objnomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = 0, DBNull.Value, objnomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion)
                                drow(FieldName.JubilacionTotalPacialidad) = IIf(objnomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = 0, DBNull.Value, objnomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad)
                                drow(FieldName.JubilacionMontoDiario) = IIf(objnomina.Percepciones.JubilacionPensionRetiro.MontoDiario = 0, DBNull.Value, objnomina.Percepciones.JubilacionPensionRetiro.MontoDiario)
                                drow(FieldName.JubilacionIngresoAcumulable) = IIf(objnomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = 0, DBNull.Value, objnomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable)
                                drow(FieldName.JubilacionIngresoNoAcumulable) = IIf(objnomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = 0, DBNull.Value, objnomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable)
                                ds.HeaderTable.Rows.Add(drow)
                            End If

                            'SeparacionIndemnizacion
                            If Not objnomina.Percepciones.SeparacionIndemnizacion Is Nothing Then
                                ' Same zero-to-DBNull mapping as the J row, applied to the
                                ' severance total, years of service, last monthly salary and the
                                ' two income amounts; one S row at most.
                                drow = ds.HeaderTable.NewRow
                                drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                                drow(FieldName.TipoMovimiento) = "S"
                                drow(FieldName.SeparacionTotalPagado) = IIf(objnomina.Percepciones.SeparacionIndemnizacion.TotalPagado = 0, DBNull.Value, objnomina.Percepciones.SeparacionIndemnizacion.TotalPagado)
                                drow(FieldName.SeparacionNumAniosServicio) = IIf(objnomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = 0, DBNull.Value, objnomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio)
                                drow(FieldName.SeparacionUltimoSueldoMensOrd) = IIf(objnomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = 0, DBNull.Value, objnomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd)
                                drow(FieldName.SeparacionIngresoAcumulable) = IIf(objnomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = 0, DBNull.Value, objnomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable)
                                drow(FieldName.SeparacionIngresoNoAcumulable) = IIf(objnomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = 0, DBNull.Value, objnomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable)
                                ds.HeaderTable.Rows.Add(drow)
                            End If

                    End If

                    'Otros pagos
                    If Not objnomina.OtrosPagos Is Nothing AndAlso objnomina.OtrosPagos.Count > 0 Then
                        ' One O row per other payment. The subsidy and balance-compensation
                        ' columns are filled only when those nested nodes exist; otherwise they
                        ' keep what Write_RowS left.
                        For Each otropago As Nomina12.OtroPagoEntity In objnomina.OtrosPagos
                            drow = ds.HeaderTable.NewRow
                            drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                            drow(FieldName.TipoMovimiento) = "O"

                            drow(FieldName.TipoOtroPago) = otropago.TipoOtroPago
                            drow(FieldName.OtroPagoClave) = otropago.Clave
                            drow(FieldName.OtroPagoConcepto) = otropago.Concepto
                            drow(FieldName.OtroPagoImporte) = otropago.Importe
                            drow(FieldName.Procesado) = 1

                            If Not otropago.SubsidioAlEmpleo Is Nothing Then
                                drow(FieldName.OtroPagoSubsidioCausado) = otropago.SubsidioAlEmpleo.SubsidioCausado
                            End If

                            If Not otropago.CompensacionSaldosAFavor Is Nothing Then
                                drow(FieldName.CompensacionAnio) = otropago.CompensacionSaldosAFavor.Año
                                drow(FieldName.CompensacionRemanenteSalFav) = otropago.CompensacionSaldosAFavor.RemanenteSalFav
                                drow(FieldName.CompensacionSaldoAFavor) = otropago.CompensacionSaldosAFavor.SaldoAFavor
                            End If

                            ds.HeaderTable.Rows.Add(drow)
                        Next
                    End If

                    'Incapacidades
                    If Not objnomina.Incapacidades Is Nothing AndAlso objnomina.Incapacidades.Count > 0 Then
                        For Each incapacidad As Nomina12.IncapacidadEntity In objnomina.Incapacidades
                            drow = ds.HeaderTable.NewRow
                            drow = Write_RowS(Comprobante, objnomina, ds.HeaderTable.NewRow(), UUID)
                            drow(FieldName.TipoMovimiento) = "I"
                            drow(FieldName.DiasIncapacidad) = incapacidad.DiasIncapacidad
                            drow(FieldName.TipoIncapacidad) = incapacidad.TipoIncapacidad
                            drow(FieldName.ImporteMonetario) = incapacidad.ImporteMonetario
                            drow(FieldName.Procesado) = 1

                            ds.HeaderTable.Rows.Add(drow)
                        Next
                    End If

                    'No esta lleno el Master insertar
                    If Not ds Is Nothing Then
                        ' A dataset is kept only when at least one row was added to it.
                        If ds.HeaderTable.Rows.Count > 0 Then
                            list_ds.Add(ds)
                        End If
                    End If
                Next

                Return list_ds
            Catch ex As Exception
                ' Any failure, including one from GetNomina12List, Write_RowS or ChkIfIsInDB, is
                ' rethrown as a plain Exception carrying only the message. The original exception
                ' type and stack trace are not attached, and datasets already built for earlier
                ' entries are dropped.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Persists the payroll of a 3.2 receipt and returns its ClaveNomina. It returns Nothing
        ''' when FileName is empty, when the XML has no rows in a Nomina table, when that table
        ''' lacks a Version column, or when the builder yields no rows. versionNomina is written
        ''' only once a Version column is found: 1.2 when the first Nomina row says exactly "1.2",
        ''' otherwise 1.1, so "1.1", "1.0" and an empty value all take the 1.1 builder.
        ''' </summary>
        Public Function Save(ByVal FileName As String,
                             ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante,
                             ByRef versionNomina As String, ByVal UUID As String) As String


            If Not String.IsNullOrEmpty(FileName) Then
                Dim dataSet As New DataSet()
                ' The DataSet serves only to inspect the Nomina table; the builders get FileName,
                ' not this DataSet. ReadXml throws on a missing or malformed file, and nothing
                ' here catches it.
                dataSet.ReadXml(FileName)

                If Not dataSet Is Nothing Then
                    If dataSet.Tables.Contains("Nomina") AndAlso
                         dataSet.Tables("Nomina").Rows.Count > 0 Then
                        If Not dataSet.Tables("Nomina").Columns.Contains("Version") Then
                            'facturav3_2

                        Else
                            ' Only the first Nomina row's Version decides the path, even when the
                            ' file holds several Nomina rows.
                            If dataSet.Tables("Nomina").Rows(0)("Version").ToString() = "1.2" Then
                                versionNomina = "1.2"

                                'Versión para el timbrado de nómina 1.2
                                Dim ds_nomina As CLS_BookDataset = GetNomina12BookDataSet(FileName, Comprobante, UUID)

                                If Not ds_nomina Is Nothing AndAlso ds_nomina.HeaderTable.Rows.Count > 0 Then
                                    ' Update runs inside the class's Transaction when one is set,
                                    ' leaving commit or rollback to whoever owns it; otherwise the
                                    ' parameterless Update is used. The returned key comes from
                                    ' the first header row only.
                                    If Transaction Is Nothing Then
                                        ds_nomina.Update()
                                    Else
                                        ds_nomina.Update(Transaction)
                                    End If
                                    Return CStr(ds_nomina.HeaderTable.Rows(0)(FieldName.ClaveNomina))
                                End If
                            Else
                                ' Any Version other than "1.2" lands here.
                                versionNomina = "1.1"
                                'Versión para el timbrado de nómina 1.1
                                Dim ds_nomina As CLS_BookDataset = GetNominaBookDataSet(FileName, Comprobante, UUID)

                                If Not ds_nomina Is Nothing Then
                                    If ds_nomina.HeaderTable.Rows.Count > 0 Then
                                        If Transaction Is Nothing Then
                                            ds_nomina.Update()
                                        Else
                                            ds_nomina.Update(Transaction)
                                        End If
                                        Return CStr(ds_nomina.HeaderTable.Rows(0)(FieldName.ClaveNomina))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' The 2.2 overload has a single path: whenever the Nomina table has a Version column,
        ''' whatever its value, versionNomina becomes 1.1 and GetNominaBookDataSet2_2 builds the
        ''' rows. The return value and the cases that give Nothing match the 3.2 overload.
        ''' </summary>
        Public Function Save(ByVal FileName As String,
                             ByVal Comprobante As EntityObjects.cfdv2_2.Comprobante,
                             ByRef versionNomina As String, ByVal UUID As String) As String

            If Not String.IsNullOrEmpty(FileName) Then
                Dim dataSet As New DataSet()
                dataSet.ReadXml(FileName)

                If Not dataSet Is Nothing Then

                    If dataSet.Tables.Contains("Nomina") AndAlso
                         dataSet.Tables("Nomina").Rows.Count > 0 Then

                        If Not dataSet.Tables("Nomina").Columns.Contains("Version") Then
                            'facturav2_2

                        Else
                            versionNomina = "1.1"
                            'Versión para el timbrado de nómina 1.1
                            Dim ds_nomina As CLS_BookDataset = GetNominaBookDataSet2_2(FileName, Comprobante, UUID)

                            If Not ds_nomina Is Nothing Then
                                If ds_nomina.HeaderTable.Rows.Count > 0 Then
                                    If Transaction Is Nothing Then
                                        ds_nomina.Update()
                                    Else
                                        ds_nomina.Update(Transaction)
                                    End If
                                    Return CStr(ds_nomina.HeaderTable.Rows(0)(FieldName.ClaveNomina))
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' No checks are made here; the key and UUID reach db exactly as given.
        ''' </summary>
        Public Sub ActualizarComprobanteIdXUUID(ByVal ClaveNomina As String, ByVal uuid As String)
            Me.db.ActualizarComprobanteIdXUUID(ClaveNomina, uuid)
        End Sub

        ''' <summary>
        ''' Fills a header row from a 3.2 Comprobante and a CFDLib NominaEntity and returns the same
        ''' row object it was given. Invoice fields come from the Comprobante and its Receptor, and
        ''' payroll fields come from the entity.
        ''' </summary>
        Private Function SetRowFromEntity(ByVal aComprobante As EntityObjects.cfdv3_2.Comprobante, ByVal aEntity As CFDLib.Entities.NominaEntity, ByVal aRow As System.Data.DataRow, ByVal UUID As String) As DataRow
            Dim drow = aRow

            'De factura
            drow(FieldName.Series_Folios) = aComprobante.serie & aComprobante.folio
            drow(FieldName.Folio) = aComprobante.folio
            drow(FieldName.Serie) = aComprobante.serie
            ' Sucursal is fixed at 1, and NoControl, Email and IVAImporte are stored as DBNull in
            ' every row this method fills.
            drow(FieldName.Sucursal) = 1
            drow(FieldName.Moneda) = aComprobante.Moneda
            ' A TipoCambio equal to Nothing, the default value of its type, is stored as DBNull.
            drow(FieldName.TipodeCambio) = IIf(aComprobante.TipoCambio = Nothing, DBNull.Value, aComprobante.TipoCambio)
            drow(FieldName.NoControl) = DBNull.Value

            drow(FieldName.MetodoPago) = aComprobante.metodoDePago
            drow(FieldName.CondicionesDePago) = aComprobante.condicionesDePago
            drow(FieldName.FormaPago) = aComprobante.formaDePago

            drow(FieldName.RFC) = aComprobante.Receptor.rfc
            drow(FieldName.RazonSocial) = aComprobante.Receptor.nombre
            ' Receptor.Domicilio is read without a null check, so the receiver must carry an
            ' address node.
            drow(FieldName.Calle) = aComprobante.Receptor.Domicilio.calle
            drow(FieldName.NoExterior) = aComprobante.Receptor.Domicilio.noExterior
            drow(FieldName.NoInterior) = aComprobante.Receptor.Domicilio.noInterior
            drow(FieldName.Referencia) = aComprobante.Receptor.Domicilio.referencia
            drow(FieldName.Colonia) = aComprobante.Receptor.Domicilio.colonia
            drow(FieldName.Localidad) = aComprobante.Receptor.Domicilio.localidad
            drow(FieldName.Municipio) = aComprobante.Receptor.Domicilio.municipio
            drow(FieldName.Estado) = aComprobante.Receptor.Domicilio.estado
            drow(FieldName.Pais) = aComprobante.Receptor.Domicilio.pais
            drow(FieldName.CodigoPostal) = aComprobante.Receptor.Domicilio.codigoPostal
            drow(FieldName.Email) = DBNull.Value

            ' Subtotal is the perceptions' exempt plus taxed totals, before any deductions.
            drow(FieldName.Subtotal) = aEntity.PercepcionesEntity.TotalExento + aEntity.PercepcionesEntity.TotalGravado
            drow(FieldName.IVAImporte) = DBNull.Value
            drow(FieldName.ErrorMessage) = "READY"

            ' A missing deduction or perception group counts as zero in the net total below.
            Dim totalP1 As Double = 0
            Dim totalP2 As Double = 0
            Dim totalD1 As Double = 0
            Dim totalD2 As Double = 0

            If Not aEntity.DeduccionesEntity Is Nothing Then
                totalD1 = Convert.ToDouble(aEntity.DeduccionesEntity.TotalExento)
                totalD2 = Convert.ToDouble(aEntity.DeduccionesEntity.TotalGravado)
            End If

            If Not aEntity.PercepcionesEntity Is Nothing Then
                totalP1 = Convert.ToDouble(aEntity.PercepcionesEntity.TotalExento)
                totalP2 = Convert.ToDouble(aEntity.PercepcionesEntity.TotalGravado)
            End If

            ' Total is perceptions minus deductions: exempt 1000 and taxed 4000 perceptions with a
            ' taxed 800 deduction give 1000 + 4000 - (0 + 800) = 4200.
            drow(FieldName.Total) = totalP1 + totalP2 - (totalD1 + totalD2)

            'De nomina
            drow(FieldName.ConceptoPago) = aComprobante.Conceptos(0).descripcion

            drow(FieldName.RegistroPatronal) = aEntity.RegistroPatronal
            drow(FieldName.NumEmpleado) = aEntity.NumEmpleado
            drow(FieldName.CURP) = aEntity.Curp
            drow(FieldName.TipoRegimen) = aEntity.TipoRegimen
            drow(FieldName.NumSeguridadSocial) = aEntity.NumSeguridadSocial
            ' Dates before year 1753, such as an unset DateTime whose year is 1, are replaced with
            ' 1 January 1754, so every stored date is from that year on; the same rule applies to
            ' the two period dates and the employment start date.
            drow(FieldName.FechaPago) = IIf(aEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaPago)
            drow(FieldName.FechaInicialPago) = IIf(aEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaInicialPago)
            drow(FieldName.FechaFinalPago) = IIf(aEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaFinalPago)
            drow(FieldName.NumDiasPagados) = aEntity.NumDiasPagados
            drow(FieldName.Departamento) = aEntity.Departamento
            drow(FieldName.CLABE) = aEntity.Clabe
            drow(FieldName.Banco) = aEntity.Banco
            drow(FieldName.FechaInicioRelLaboral) = IIf(aEntity.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaInicioRelLaboral)
            drow(FieldName.Antiguedad) = aEntity.Antiguedad
            drow(FieldName.Puesto) = aEntity.Puesto
            drow(FieldName.TipoContrato) = aEntity.TipoContrato
            drow(FieldName.TipoJornada) = aEntity.TipoJornada
            drow(FieldName.PeriodicidadPago) = aEntity.PeriodicidadPago
            ' The key reads RFC, NumEmpleado and ConceptoPago back from the row, so those must be
            ' written first. The period dates are taken from the entity unclamped, so an unset
            ' date reaches the key unchanged even though the row stores 1754.
            drow(FieldName.ClaveNomina) = CreateClavenominaWithUUID(CStr(drow(FieldName.RFC)), CStr(drow(FieldName.NumEmpleado)), aEntity.FechaInicialPago, aEntity.FechaFinalPago, CStr(drow(FieldName.ConceptoPago)), UUID)
            drow(FieldName.SalarioBaseCotApor) = aEntity.SalarioBaseCotApoor
            drow(FieldName.RiesgoPuesto) = aEntity.RiesgoPuesto
            drow(FieldName.SalarioDiarioIntegrado) = aEntity.SalarioDiarioIntegrado

            ' Overtime and disability columns are set to strNoAplica in every row this method
            ' fills.
            drow(FieldName.DiasHorasExtra) = strNoAplica
            drow(FieldName.HorasExtra) = strNoAplica
            drow(FieldName.ImportePagadoHorasExtra) = strNoAplica

            drow(FieldName.HorasExtra) = strNoAplica
            drow(FieldName.TipoHorasExtra) = strNoAplica
            drow(FieldName.DescuentoIncapacidad) = strNoAplica
            drow(FieldName.DiasIncapacidad) = strNoAplica
            drow(FieldName.TipoIncapacidad) = strNoAplica

            Return drow
        End Function

    End Class
End Namespace
