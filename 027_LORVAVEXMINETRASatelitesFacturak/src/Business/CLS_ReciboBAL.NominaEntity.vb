' Turns payroll data held in a DataSet into payroll entity objects, and flattens those entities
' into rows of a book dataset. CreateNominaEntity reads the first row of a header table and, when
' present, the deduction, overtime, disability and perception tables into one NominaEntity. The
' Nomina12 helpers load an XML file with DataSet.ReadXml and pass it with the voucher to a list
' builder or a single-entity builder. GetNominaBookDataSet3_3 takes the entity from
' CreateNominaObject3_3 and writes one header-table row per detail item, each row prefilled by
' SetRowFromEntity. All methods except the GetNominaObject3_3 wrapper catch failures and rethrow
' them as a plain Exception.
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ReciboInfo

Imports LORVAVEX.MINETRA.CoreFoundation.Helper.Functions

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Builds a NominaEntity from a dataset whose tables are looked up through p.a keys. It
        ''' either returns a populated entity or throws. It never returns Nothing.
        ''' </summary>
        Private Function CreateNominaEntity(ByVal bookDataSet As DataSet) As CFDLib.Entities.NominaEntity
            Try
                Dim nomina As New CFDLib.Entities.NominaEntity

                ' A Nothing dataset skips all mapping and reaches the throw after the If blocks.
                If Not bookDataSet Is Nothing Then

                    ' The header table must exist and have at least one row. Only Rows(0) is read,
                    ' so any further header rows are ignored.
                    If (bookDataSet.Tables.Contains(p.a(917050190))) AndAlso (bookDataSet.Tables(p.a(917050190)).Rows.Count > 0) Then
                        With nomina
                            ' Each property is set only when its column exists, so a missing
                            ' column leaves that property at its default. The cell is an Object
                            ' converted to the property type on assignment. A value that cannot
                            ' convert throws and is rewrapped by the Catch.
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075692)) Then .Antiguedad = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075692))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917076450)) Then .Banco = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917076450))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917047060)) Then .Clabe = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917047060))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075762)) Then .Curp = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075762))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917074332)) Then .Departamento = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917074332))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917045701)) Then .FechaFinalPago = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917045701))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917045756)) Then .FechaInicialPago = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917045756))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075556)) Then .FechaInicioRelLaboral = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075556))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917062241)) Then .FechaPago = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917062241))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917045623)) Then .NumDiasPagados = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917045623))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075727)) Then .NumEmpleado = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075727))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075711)) Then .NumSeguridadSocial = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075711))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075520)) Then .PeriodicidadPago = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075520))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075729)) Then .Puesto = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075729))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917076354)) Then .RegistroPatronal = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917076354))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075654)) Then .RiesgoPuesto = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075654))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917047008)) Then .SalarioBaseCotApoor = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917047008))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075504)) Then .SalarioDiarioIntegrado = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075504))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075599)) Then .TipoContrato = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075599))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075645)) Then .TipoJornada = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075645))
                            If bookDataSet.Tables(p.a(917050190)).Columns.Contains(p.a(917075627)) Then .TipoRegimen = bookDataSet.Tables(p.a(917050190)).Rows(0)(p.a(917075627))
                        End With

                        ' The deduction summary table is optional. When it has rows, a
                        ' DeduccionesEntity is created and its two totals come from the summary's
                        ' first row.
                        If bookDataSet.Tables.Contains(p.a(917046986)) AndAlso bookDataSet.Tables(p.a(917046986)).Rows.Count > 0 Then
                            nomina.DeduccionesEntity = New CFDLib.Entities.DeduccionesEntity

                            If bookDataSet.Tables(p.a(917046986)).Columns.Contains(p.a(917047004)) Then
                                nomina.DeduccionesEntity.TotalExento = bookDataSet.Tables(p.a(917046986)).Rows(0)(p.a(917047004))
                            End If

                            If bookDataSet.Tables(p.a(917046986)).Columns.Contains(p.a(917046958)) Then
                                nomina.DeduccionesEntity.TotalGravado = bookDataSet.Tables(p.a(917046986)).Rows(0)(p.a(917046958))
                            End If

                            ' Once the summary table is present, the deduction detail table
                            ' becomes mandatory. An absent or empty detail table throws and aborts
                            ' the whole build. The overtime, disability and perception sections
                            ' below skip quietly in the same situation.
                            If bookDataSet.Tables.Contains(p.a(917046963)) AndAlso bookDataSet.Tables(p.a(917046963)).Rows.Count > 0 Then
                                nomina.DeduccionesEntity.DeduccionEntity = New List(Of CFDLib.Entities.DeduccionEntity)

                                ' Adds one DeduccionEntity per detail row, in table order. Columns
                                ' missing from the table leave the matching fields unset.
                                For Each row As DataRow In bookDataSet.Tables(p.a(917046963)).Rows
                                    Dim newDeduccion As New CFDLib.Entities.DeduccionEntity

                                    If bookDataSet.Tables(p.a(917046963)).Columns.Contains(p.a(917074941)) Then newDeduccion.Clave = row(p.a(917074941))
                                    If bookDataSet.Tables(p.a(917046963)).Columns.Contains(p.a(917051442)) Then newDeduccion.Concepto = row(p.a(917051442))
                                    If bookDataSet.Tables(p.a(917046963)).Columns.Contains(p.a(917045534)) Then newDeduccion.ImporteExento = row(p.a(917045534))
                                    If bookDataSet.Tables(p.a(917046963)).Columns.Contains(p.a(917045515)) Then newDeduccion.ImporteGravado = row(p.a(917045515))
                                    If bookDataSet.Tables(p.a(917046963)).Columns.Contains(p.a(917046915)) Then newDeduccion.TipoDeduccion = row(p.a(917046915))

                                    nomina.DeduccionesEntity.DeduccionEntity.Add(newDeduccion)
                                Next
                            Else
                                Throw New Exception(p.a(917046935))
                            End If

                        End If

                        ' Overtime requires both tables to exist, but items are read only from the
                        ' second table. When that table is empty, HorasExtraEntity is not assigned
                        ' here.
                        If bookDataSet.Tables.Contains(p.a(917046851)) AndAlso bookDataSet.Tables.Contains(p.a(917045474)) Then
                            If bookDataSet.Tables(p.a(917045474)).Rows.Count > 0 Then
                                nomina.HorasExtraEntity = New List(Of CFDLib.Entities.HoraExtraEntity)

                                For Each row As DataRow In bookDataSet.Tables(p.a(917045474)).Rows
                                    Dim newHoraExtra As New CFDLib.Entities.HoraExtraEntity

                                    If bookDataSet.Tables(p.a(917045474)).Columns.Contains(p.a(917046869)) Then newHoraExtra.Dias = row(p.a(917046869))
                                    If bookDataSet.Tables(p.a(917045474)).Columns.Contains(p.a(917045474)) Then newHoraExtra.HorasExtra = row(p.a(917045474))
                                    If bookDataSet.Tables(p.a(917045474)).Columns.Contains(p.a(917046830)) Then newHoraExtra.ImportePagado = row(p.a(917046830))
                                    If bookDataSet.Tables(p.a(917045474)).Columns.Contains(p.a(917046834)) Then newHoraExtra.TipoHoras = row(p.a(917046834))

                                    nomina.HorasExtraEntity.Add(newHoraExtra)
                                Next

                            End If

                        End If

                        ' Disabilities follow the overtime pattern: both tables must exist, and
                        ' items come from the second table, one IncapacidadEntity per row.
                        If bookDataSet.Tables.Contains(p.a(917046786)) AndAlso bookDataSet.Tables.Contains(p.a(917046806)) Then
                            If bookDataSet.Tables(p.a(917046806)).Rows.Count > 0 Then
                                nomina.IncapacidadEntity = New List(Of CFDLib.Entities.IncapacidadEntity)

                                For Each row As DataRow In bookDataSet.Tables(p.a(917046806)).Rows
                                    Dim newIncapacidad As New CFDLib.Entities.IncapacidadEntity

                                    If bookDataSet.Tables(p.a(917046806)).Columns.Contains(p.a(917067194)) Then newIncapacidad.Descuento = row(p.a(917067194))
                                    If bookDataSet.Tables(p.a(917046806)).Columns.Contains(p.a(917045493)) Then newIncapacidad.DiasIncapacidad = row(p.a(917045493))
                                    If bookDataSet.Tables(p.a(917046806)).Columns.Contains(p.a(917045660)) Then newIncapacidad.TipoIncapacidad = row(p.a(917045660))
                                    nomina.IncapacidadEntity.Add(newIncapacidad)
                                Next
                            End If
                        End If

                        ' Perceptions are built only when the detail table has rows. A summary
                        ' table with no detail rows therefore produces no PercepcionesEntity, and
                        ' its totals are ignored.
                        If bookDataSet.Tables.Contains(p.a(917047800)) AndAlso bookDataSet.Tables.Contains(p.a(917047757)) Then
                            If bookDataSet.Tables(p.a(917047757)).Rows.Count > 0 Then

                                nomina.PercepcionesEntity = New CFDLib.Entities.PercepcionesEntity

                                ' The summary totals use the same column keys as the deduction
                                ' totals, read from the first row of the perception summary table.
                                If bookDataSet.Tables(p.a(917047800)).Columns.Contains(p.a(917047004)) Then
                                    nomina.PercepcionesEntity.TotalExento = bookDataSet.Tables(p.a(917047800)).Rows(0)(p.a(917047004))
                                End If

                                If bookDataSet.Tables(p.a(917047800)).Columns.Contains(p.a(917046958)) Then
                                    nomina.PercepcionesEntity.TotalGravado = bookDataSet.Tables(p.a(917047800)).Rows(0)(p.a(917046958))
                                End If

                                For Each row As DataRow In bookDataSet.Tables(p.a(917047757)).Rows
                                    Dim newPercepcion As New CFDLib.Entities.PercepcionEntity

                                    If bookDataSet.Tables(p.a(917047757)).Columns.Contains(p.a(917074941)) Then newPercepcion.Clave = row(p.a(917074941))
                                    If bookDataSet.Tables(p.a(917047757)).Columns.Contains(p.a(917051442)) Then newPercepcion.Concepto = row(p.a(917051442))
                                    If bookDataSet.Tables(p.a(917047757)).Columns.Contains(p.a(917045534)) Then newPercepcion.ImporteExento = row(p.a(917045534))
                                    If bookDataSet.Tables(p.a(917047757)).Columns.Contains(p.a(917045515)) Then newPercepcion.ImporteGravado = row(p.a(917045515))
                                    If bookDataSet.Tables(p.a(917047757)).Columns.Contains(p.a(917047772)) Then newPercepcion.TipoPercepcion = row(p.a(917047772))
                                    ' Each row is appended to the PersepcionEntity list of the
                                    ' entity created above, in table order.
                                    nomina.PercepcionesEntity.PersepcionEntity.Add(newPercepcion)
                                Next
                            End If
                        End If

                        ' Reached only after the header row has been mapped. The optional sections
                        ' may or may not have added details.
                        Return nomina
                    End If
                End If

                ' Reached when the dataset is Nothing or the header table is missing or empty.
                ' This exception is itself caught below, so its message gets the stack trace
                ' appended.
                Throw New Exception(p.a(917047715))
            Catch ex As Exception
                ' Rebuilds the error as a new Exception whose message is the original message, a
                ' p.a separator and the stack trace. No inner exception is attached, so callers
                ' lose the original exception type.
                Throw New Exception(ex.Message & p.a(917062579) & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Loads a payroll XML file into an untyped DataSet and hands it, with the voucher, to
        ''' CreateNomina12Object3_3_List. The result of that call is returned as is.
        ''' </summary>
        Private Function GetNomina12List(ByVal fileName As String, ByVal comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            Try
                Dim nominas As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)

                If Not String.IsNullOrEmpty(fileName) Then
                    Dim bookDataset As New DataSet

                    ' ReadXml infers tables and columns from the XML structure. An unreadable file
                    ' or malformed XML throws here, and the Catch rewraps it.
                    bookDataset.ReadXml(fileName)

                    nominas = CreateNomina12Object3_3_List(bookDataset, comprobante)

                    Return nominas

                Else
                    ' A Nothing or empty file name is rejected before any file access.
                    Throw New Exception(p.a(917047678))
                End If

            Catch ex As Exception
                ' Same wrapping as in CreateNominaEntity: message, separator and stack trace, with
                ' the original type dropped.
                Throw New Exception(ex.Message & p.a(917062579) & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' Single-entity counterpart of GetNomina12List. It loads the XML file the same way and
        ''' returns the result of CreateNomina12Object3_3.
        ''' </summary>
        Private Function GetNomina12Entity(ByVal fileName As String, ByVal comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Try
                ' This instance is replaced by the builder's result before it is returned.
                Dim nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

                If Not String.IsNullOrEmpty(fileName) Then
                    Dim bookDataSet As New DataSet
                    bookDataSet.ReadXml(fileName)

                    nomina = CreateNomina12Object3_3(bookDataSet, comprobante)

                    Return nomina
                Else
                    ' Empty file names are rejected exactly as in GetNomina12List.
                    Throw New Exception(p.a(917047678))
                End If

            Catch ex As Exception

                Throw New Exception(ex.Message & p.a(917062579) & ex.StackTrace)

            End Try

        End Function

        ''' <summary>
        ''' Public entry point that delegates straight to CreateNominaObject3_3. There is no Try
        ''' here, so its exceptions reach the caller unchanged.
        ''' </summary>
        Public Function GetNominaObject3_3(ByVal FileName As String) As CFDLib.Entities.NominaEntity
            Return CreateNominaObject3_3(FileName)
        End Function

        ''' <summary>
        ''' Flattens one payroll file into the header table of a new book dataset. Each deduction,
        ''' perception, overtime item and disability becomes its own row, and every row repeats the
        ''' voucher-level and payroll-level fields. Returns Nothing when no rows were produced.
        ''' </summary>
        Public Function GetNominaBookDataSet3_3(ByVal FileName As String, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante, ByVal UUID As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
            Try
                ' The book dataset is bound to this class's BookName and bookConnectionString. All
                ' rows built below go into its HeaderTable.
                Dim bookDataset As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookName, p.a(917047189), Nothing, Me.bookConnectionString)
                ' The payroll entity is rebuilt from the file here rather than passed in, so the
                ' file is parsed on every call.
                Dim nomina As CFDLib.Entities.NominaEntity = CreateNominaObject3_3(FileName)
                Dim deduccionRow As System.Data.DataRow, percepcionRow As System.Data.DataRow

                If Not nomina.DeduccionesEntity Is Nothing Then
                    If nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                        For Each deduccion As CFDLib.Entities.DeduccionEntity In nomina.DeduccionesEntity.DeduccionEntity
                            deduccionRow = bookDataset.HeaderTable.NewRow
                            ' SetRowFromEntity fills the fields shared by all rows from
                            ' Comprobante, nomina and UUID. The assignments that follow add only
                            ' the fields that belong to this deduction.
                            deduccionRow = SetRowFromEntity(Comprobante, nomina, bookDataset.HeaderTable.NewRow, UUID)

                            ' Deductions and perceptions write to the same Concepto, Clave,
                            ' importe and TipoPercepcion_Deduccion columns. Only this
                            ' TipoMovimiento value tells the two kinds apart.
                            deduccionRow(FieldName.TipoMovimiento) = p.a(917075314)
                            deduccionRow(FieldName.TipoPercepcion_Deduccion) = deduccion.TipoDeduccion
                            deduccionRow(FieldName.Concepto) = deduccion.Concepto
                            deduccionRow(FieldName.Clave) = deduccion.Clave
                            deduccionRow(FieldName.ImporteExento) = deduccion.ImporteExento
                            deduccionRow(FieldName.ImporteGravado) = deduccion.ImporteGravado
                            ' Every row written by this method has Procesado set to 1.
                            deduccionRow(FieldName.Procesado) = 1

                            ' Rows are added in a fixed order: deductions, then perceptions, then
                            ' overtime, then disabilities. For example, 2 deductions, 3
                            ' perceptions, 1 overtime item and no disabilities give 6 rows, with
                            ' the deductions first.
                            bookDataset.HeaderTable.Rows.Add(deduccionRow)
                        Next
                    End If

                End If

                If Not nomina.PercepcionesEntity Is Nothing Then
                    If nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                        For Each percepcion As CFDLib.Entities.PercepcionEntity In nomina.PercepcionesEntity.PersepcionEntity
                            percepcionRow = bookDataset.HeaderTable.NewRow
                            ' Same shared prefill as for deductions. The per-perception fields
                            ' below then overwrite the shared movement columns.
                            percepcionRow = SetRowFromEntity(Comprobante, nomina, bookDataset.HeaderTable.NewRow, UUID)

                            ' This movement type marks the row as a perception, so it can be told
                            ' apart from deduction rows in the same columns.
                            percepcionRow(FieldName.TipoMovimiento) = p.a(917075309)
                            percepcionRow(FieldName.TipoPercepcion_Deduccion) = percepcion.TipoPercepcion
                            percepcionRow(FieldName.Concepto) = percepcion.Concepto
                            percepcionRow(FieldName.Clave) = percepcion.Clave
                            percepcionRow(FieldName.ImporteExento) = percepcion.ImporteExento
                            percepcionRow(FieldName.ImporteGravado) = percepcion.ImporteGravado
                            percepcionRow(FieldName.Procesado) = 1

                            bookDataset.HeaderTable.Rows.Add(percepcionRow)
                        Next

                    End If
                End If

                If Not nomina.HorasExtraEntity Is Nothing Then
                    If nomina.HorasExtraEntity.Count > 0 Then

                        For Each horaExtra As CFDLib.Entities.HoraExtraEntity In nomina.HorasExtraEntity
                            Dim horaExtraRow As System.Data.DataRow = bookDataset.HeaderTable.NewRow
                            ' Overtime rows use their own columns: days, hours, amount paid and
                            ' hours type. The concept and amount columns keep whatever
                            ' SetRowFromEntity set.
                            horaExtraRow = SetRowFromEntity(Comprobante, nomina, bookDataset.HeaderTable.NewRow, UUID)
                            ' This movement type marks the row as overtime.
                            horaExtraRow(FieldName.TipoMovimiento) = p.a(917075274)

                            horaExtraRow(FieldName.DiasHorasExtra) = horaExtra.Dias
                            horaExtraRow(FieldName.HorasExtra) = horaExtra.HorasExtra
                            horaExtraRow(FieldName.ImportePagadoHorasExtra) = horaExtra.ImportePagado
                            horaExtraRow(FieldName.TipoHorasExtra) = horaExtra.TipoHoras
                            horaExtraRow(FieldName.Procesado) = 1

                            bookDataset.HeaderTable.Rows.Add(horaExtraRow)
                        Next

                    End If
                End If

                'POR INCAPACIDAD
                If Not nomina.IncapacidadEntity Is Nothing Then
                    ' An empty disability list adds no rows, the same as a Nothing list.
                    If nomina.IncapacidadEntity.Count > 0 Then

                        For Each incapacidad As CFDLib.Entities.IncapacidadEntity In nomina.IncapacidadEntity

                            Dim occupancy As DataRow = bookDataset.HeaderTable.NewRow

                            ' Disability rows fill the discount, days and type columns on top of
                            ' the shared prefill.
                            occupancy = SetRowFromEntity(Comprobante, nomina, bookDataset.HeaderTable.NewRow, UUID)
                            ' This movement type marks the row as a disability.
                            occupancy(FieldName.TipoMovimiento) = p.a(917075266)
                            occupancy(FieldName.DescuentoIncapacidad) = incapacidad.Descuento
                            occupancy(FieldName.DiasIncapacidad) = incapacidad.DiasIncapacidad
                            occupancy(FieldName.TipoIncapacidad) = incapacidad.TipoIncapacidad
                            occupancy(FieldName.Procesado) = 1

                            bookDataset.HeaderTable.Rows.Add(occupancy)

                        Next
                    End If
                End If

                ' The dataset is returned only when at least one detail row was added. A payroll
                ' with no items falls through to Return Nothing.
                If Not bookDataset Is Nothing AndAlso bookDataset.HeaderTable.Rows.Count > 0 Then
                    Return bookDataset
                End If

            Catch ex As Exception
                ' Only the message survives here. Unlike the other wrappers, neither the stack
                ' trace nor the original type is kept.
                Throw New Exception(ex.Message)
            End Try
            ' Signals that the file produced no book rows, as opposed to a failure, which throws.
            Return Nothing
        End Function

    End Class

End Namespace
