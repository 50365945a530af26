' Loads a payroll XML file into a DataSet and copies it onto a NominaEntity, including its
' deduction, overtime, disability and perception collections. ObtenerNominaDeXml calls
' DataSet.ReadXml, which infers one table per repeated element, and maps the rows by name through
' the TABLA_* and column constants. Scalar payroll fields and the deduction and perception totals
' come only from the first row of their tables, while item tables become lists. Each column is
' copied only if the inferred table has it, so a missing attribute leaves that entity property at
' its default. Any failure, including the method's own validation errors, reaches the caller as a
' plain Exception whose message holds the original message and stack trace.
Option Explicit On
Option Strict On
Imports CFDLib.Entities

Namespace Business

Partial Public Class CLS_ReciboBAL

#Region "Lectura de XMLS"

#Region "Lectura de XMLS hacia entidades"
    ''' <summary>
    ''' Returns a filled NominaEntity for the file at nombreArchivo and never returns Nothing; every
    ''' failure path throws. The main table must be present with at least one row. The deduction,
    ''' overtime, disability and perception sections are optional, so their properties stay unset
    ''' when their tables are absent.
    ''' </summary>
    Private Function ObtenerNominaDeXml(ByVal nombreArchivo As String) As NominaEntity
        Dim ds As DataSet
        Dim nominaEntity As NominaEntity
        Dim deduccionEntity As DeduccionEntity
        Dim rowDeduccion As DataRow
        Dim horaExtraEntity As HoraExtraEntity
        Dim rowHoraExtra As DataRow
        Dim rowIncapacidad As DataRow
        Dim incapacidadEntity As IncapacidadEntity
        Dim rowPercepcion As DataRow
        Dim percepcionEntity As PercepcionEntity
        Try
            nominaEntity = New NominaEntity
            ' A null or empty path skips all reading and ends at the "no es una ruta válida"
            ' exception, which is then wrapped by the Catch below.
            If Not String.IsNullOrEmpty(nombreArchivo) Then
                ds = New DataSet
                ' With an inferred schema, every column is typed as String, so each CInt, CDec and
                ' CDate below parses text using the current culture. For example, NumDiasPagados
                ' "15.000" becomes 15D only where "." is the decimal separator. A malformed file
                ' makes ReadXml throw, and the Catch wraps that exception.
                ds.ReadXml(nombreArchivo)
                If Not ds Is Nothing Then
                    ' Only Rows(0) of the main table is used. Any extra rows, for example from a
                    ' file with several payroll elements, are ignored for the scalar fields.
                    If ds.Tables.Contains(TABLA_PRINCIPAL) AndAlso ds.Tables(TABLA_PRINCIPAL).Rows.Count > 0 Then
                        With nominaEntity
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(ANTIGUEDAD) Then
                                ' A column that exists but holds DBNull in row 0 makes these
                                ' conversions throw InvalidCastException. Contains only proves
                                ' that the column exists somewhere in the table, not that this row
                                ' has a value.
                                .Antiguedad = CInt(ds.Tables(TABLA_PRINCIPAL).Rows(0)(ANTIGUEDAD))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(BANCO) Then
                                .Banco = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(BANCO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(CUENTA_BANCARIA) Then
                                .Clabe = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(CUENTA_BANCARIA))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(CURP) Then
                                .Curp = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(CURP))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(DEPARTAMENTO) Then
                                .Departamento = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(DEPARTAMENTO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(COL_FECHA_FINAL_PAGO) Then
                                .FechaFinalPago = CDate(ds.Tables(TABLA_PRINCIPAL).Rows(0)(COL_FECHA_FINAL_PAGO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(COL_FECHA_INICIAL_PAGO) Then
                                .FechaInicialPago = CDate(ds.Tables(TABLA_PRINCIPAL).Rows(0)(COL_FECHA_INICIAL_PAGO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(FECHA_INICIO_LABORAL) Then
                                .FechaInicioRelLaboral = CDate(ds.Tables(TABLA_PRINCIPAL).Rows(0)(FECHA_INICIO_LABORAL))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(COL_FECHA_PAGO) Then
                                .FechaPago = CDate(ds.Tables(TABLA_PRINCIPAL).Rows(0)(COL_FECHA_PAGO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(NUM_DIAS_PAGADOS) Then
                                .NumDiasPagados = CDec(ds.Tables(TABLA_PRINCIPAL).Rows(0)(NUM_DIAS_PAGADOS))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(NUMERO_EMPLEADO) Then
                                .NumEmpleado = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(NUMERO_EMPLEADO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(NUMERO_SEGURIDAD_SOCIAL) Then
                                .NumSeguridadSocial = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(NUMERO_SEGURIDAD_SOCIAL))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(PERIODICIDAD_PAGO) Then
                                .PeriodicidadPago = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(PERIODICIDAD_PAGO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(PUESTO_EMPLEADO) Then
                                .Puesto = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(PUESTO_EMPLEADO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(REGISTRO_PATRONAL) Then
                                .RegistroPatronal = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(REGISTRO_PATRONAL))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(RIESGO_PUESTO) Then
                                .RiesgoPuesto = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(RIESGO_PUESTO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(SALARIO_BASE_COT_APOOR) Then
                                .SalarioBaseCotApoor = CDec(ds.Tables(TABLA_PRINCIPAL).Rows(0)(SALARIO_BASE_COT_APOOR))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(SALARIO_DIARIO_INTEGRADO) Then
                                .SalarioDiarioIntegrado = CDec(ds.Tables(TABLA_PRINCIPAL).Rows(0)(SALARIO_DIARIO_INTEGRADO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(TIPO_CONTRATO) Then
                                .TipoContrato = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(TIPO_CONTRATO))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(TIPO_JORNADA) Then
                                .TipoJornada = CStr(ds.Tables(TABLA_PRINCIPAL).Rows(0)(TIPO_JORNADA))
                            End If
                            If ds.Tables(TABLA_PRINCIPAL).Columns.Contains(TIPO_REGIMEN) Then
                                .TipoRegimen = CInt(ds.Tables(TABLA_PRINCIPAL).Rows(0)(TIPO_REGIMEN))
                            End If
                            'Deducciones
                            If ds.Tables.Contains(TABLA_DEDUCCIONES) AndAlso ds.Tables(TABLA_DEDUCCIONES).Rows.Count > 0 Then
                                ' The deduction totals are read from the first Deducciones row.
                                ' Its item list is then built from the separate Deduccion table.
                                .DeduccionesEntity = New DeduccionesEntity
                                If ds.Tables(TABLA_DEDUCCIONES).Columns.Contains(TOTAL_EXENTO) Then
                                    .DeduccionesEntity.TotalExento = CDec(ds.Tables(TABLA_DEDUCCIONES).Rows(0)(TOTAL_EXENTO))
                                End If
                                If ds.Tables(TABLA_DEDUCCIONES).Columns.Contains(TOTAL_GRAVADO) Then
                                    .DeduccionesEntity.TotalGravado = CDec(ds.Tables(TABLA_DEDUCCIONES).Rows(0)(TOTAL_GRAVADO))
                                End If
                                ' This is the only section where a present parent table without
                                ' child rows is an error. Deducciones rows with no Deduccion
                                ' table, or with an empty one, throw instead of leaving an empty
                                ' list.
                                If ds.Tables.Contains(TABLA_DEDUCCION) AndAlso ds.Tables(TABLA_DEDUCCION).Rows.Count > 0 Then
                                    .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                    ' Every row of the Deduccion table becomes one
                                    ' DeduccionEntity, in document order. Rows are not filtered by
                                    ' their parent element, so all Deduccion items in the file
                                    ' land in one list.
                                    For Each rowDeduccion In ds.Tables(TABLA_DEDUCCION).Rows
                                        deduccionEntity = New DeduccionEntity
                                        If ds.Tables(TABLA_DEDUCCION).Columns.Contains(CLAVE) Then
                                            deduccionEntity.Clave = CStr(rowDeduccion(CLAVE))
                                        End If
                                        If ds.Tables(TABLA_DEDUCCION).Columns.Contains(CONCEPTO) Then
                                            deduccionEntity.Concepto = CStr(rowDeduccion(CONCEPTO))
                                        End If
                                        If ds.Tables(TABLA_DEDUCCION).Columns.Contains(IMPORTE_EXENTO) Then
                                            deduccionEntity.ImporteExento = CDec(rowDeduccion(IMPORTE_EXENTO))
                                        End If
                                        If ds.Tables(TABLA_DEDUCCION).Columns.Contains(IMPORTE_GRAVADO) Then
                                            deduccionEntity.ImporteGravado = CDec(rowDeduccion(IMPORTE_GRAVADO))
                                        End If
                                        If ds.Tables(TABLA_DEDUCCION).Columns.Contains(TIPO_DEDUCCION) Then
                                            deduccionEntity.TipoDeduccion = CStr(rowDeduccion(TIPO_DEDUCCION))
                                        End If
                                        .DeduccionesEntity.DeduccionEntity.Add(deduccionEntity)
                                    Next
                                Else
                                    Throw New Exception("No se encontró información de Deducciones")
                                End If
                            End If
                            'Horas Extra
                            If ds.Tables.Contains(TABLA_HORA_EXTRAS) AndAlso ds.Tables.Contains(TABLA_HORAS_EXTRA) AndAlso ds.Tables(TABLA_HORAS_EXTRA).Rows.Count > 0 Then
                                .HorasExtraEntity = New List(Of HoraExtraEntity)
                                For Each rowHoraExtra In ds.Tables(TABLA_HORAS_EXTRA).Rows
                                    horaExtraEntity = New HoraExtraEntity
                                    If ds.Tables(TABLA_HORAS_EXTRA).Columns.Contains(DIAS) Then
                                        horaExtraEntity.Dias = CInt(rowHoraExtra(DIAS))
                                    End If
                                    ' The hours value is looked up in a column whose name is the
                                    ' table constant TABLA_HORAS_EXTRA. It is therefore filled
                                    ' only when the attribute carries that same name.
                                    If ds.Tables(TABLA_HORAS_EXTRA).Columns.Contains(TABLA_HORAS_EXTRA) Then
                                        ' A value such as "3" becomes 3. A fractional text such as
                                        ' "1.5" goes through CInt's banker's rounding rather than
                                        ' failing.
                                        horaExtraEntity.HorasExtra = CInt(rowHoraExtra(TABLA_HORAS_EXTRA))
                                    End If
                                    If ds.Tables(TABLA_HORAS_EXTRA).Columns.Contains(IMPORTE_PAGADO) Then
                                        horaExtraEntity.ImportePagado = CDec(rowHoraExtra(IMPORTE_PAGADO))
                                    End If
                                    If ds.Tables(TABLA_HORAS_EXTRA).Columns.Contains(TIPO_HORAS) Then
                                        horaExtraEntity.TipoHoras = CStr(rowHoraExtra(TIPO_HORAS))
                                    End If
                                    .HorasExtraEntity.Add(horaExtraEntity)
                                Next
                            End If
                            'Incapacidades
                            If ds.Tables.Contains(TABLA_INCAPACIDADES) AndAlso ds.Tables.Contains(TABLA_INCAPACIDAD) AndAlso ds.Tables(TABLA_INCAPACIDAD).Rows.Count > 0 Then
                                .IncapacidadEntity = New List(Of IncapacidadEntity)
                                For Each rowIncapacidad In ds.Tables(TABLA_INCAPACIDAD).Rows
                                    incapacidadEntity = New IncapacidadEntity
                                    If ds.Tables(TABLA_INCAPACIDAD).Columns.Contains(COL_DESCUENTO) Then
                                        incapacidadEntity.Descuento = CDec(rowIncapacidad(COL_DESCUENTO))
                                    End If
                                    If ds.Tables(TABLA_INCAPACIDAD).Columns.Contains(DIAS_INCAPACIDAD) Then
                                        ' DiasIncapacidad is parsed as Decimal while
                                        ' TipoIncapacidad is parsed as Integer. A text such as
                                        ' "2.5" is therefore accepted for days, but a non-numeric
                                        ' type code throws.
                                        incapacidadEntity.DiasIncapacidad = CDec(rowIncapacidad(DIAS_INCAPACIDAD))
                                    End If
                                    If ds.Tables(TABLA_INCAPACIDAD).Columns.Contains(TIPO_INCAPACIDAD) Then
                                        incapacidadEntity.TipoIncapacidad = CInt(rowIncapacidad(TIPO_INCAPACIDAD))
                                    End If
                                    .IncapacidadEntity.Add(incapacidadEntity)
                                Next
                            End If
                            'Percepciones
                            If ds.Tables.Contains(TABLA_PERCEPCIONES) AndAlso ds.Tables.Contains(TABLA_PERCEPCION) AndAlso ds.Tables(TABLA_PERCEPCION).Rows.Count > 0 Then
                                .PercepcionesEntity = New PercepcionesEntity
                                If ds.Tables(TABLA_PERCEPCIONES).Columns.Contains(TOTAL_EXENTO) Then
                                    .PercepcionesEntity.TotalExento = CDec(ds.Tables(TABLA_PERCEPCIONES).Rows(0)(TOTAL_EXENTO))
                                End If
                                If ds.Tables(TABLA_PERCEPCIONES).Columns.Contains(TOTAL_GRAVADO) Then
                                    .PercepcionesEntity.TotalGravado = CDec(ds.Tables(TABLA_PERCEPCIONES).Rows(0)(TOTAL_GRAVADO))
                                End If
                                ' Unlike the deduction list, the PersepcionEntity list is not
                                ' assigned in this method before Add is called on it.
                                For Each rowPercepcion In ds.Tables(TABLA_PERCEPCION).Rows
                                    percepcionEntity = New PercepcionEntity
                                    If ds.Tables(TABLA_PERCEPCION).Columns.Contains(CLAVE) Then
                                        percepcionEntity.Clave = CStr(rowPercepcion(CLAVE))
                                    End If
                                    If ds.Tables(TABLA_PERCEPCION).Columns.Contains(CONCEPTO) Then
                                        percepcionEntity.Concepto = CStr(rowPercepcion(CONCEPTO))
                                    End If
                                    If ds.Tables(TABLA_PERCEPCION).Columns.Contains(IMPORTE_EXENTO) Then
                                        percepcionEntity.ImporteExento = CDec(rowPercepcion(IMPORTE_EXENTO))
                                    End If
                                    If ds.Tables(TABLA_PERCEPCION).Columns.Contains(IMPORTE_GRAVADO) Then
                                        percepcionEntity.ImporteGravado = CDec(rowPercepcion(IMPORTE_GRAVADO))
                                    End If
                                    If ds.Tables(TABLA_PERCEPCION).Columns.Contains(TIPO_PERCEPCION) Then
                                        percepcionEntity.TipoPercepcion = CStr(rowPercepcion(TIPO_PERCEPCION))
                                    End If
                                    .PercepcionesEntity.PersepcionEntity.Add(percepcionEntity)
                                Next
                            End If
                        End With
                        ' The return sits inside the checks, so the only way to leave normally is
                        ' with a populated main section. All other branches throw.
                        Return nominaEntity
                    Else
                        ' Reached when the file parses but yields no main table, or a main table
                        ' with no rows, for example XML whose root carries none of the expected
                        ' payroll data.
                        Throw New Exception("No se pudieron obtener los datos de Nómina del archivo")
                    End If
                Else
                    Throw New Exception("No se pudieron obtener los datos de Nómina del archivo")
                End If
            Else
                Throw New Exception("Error al obtener el archivo, no es una ruta válida")
            End If
        Catch ex As Exception
            ' Each exception is replaced by a new plain Exception without InnerException. Callers
            ' lose the original type, such as InvalidCastException or XmlException, and get only
            ' the text with the stack trace appended after a CR/LF.
            Throw New Exception(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Function
#End Region

#End Region

End Class

End Namespace
