' Turns a payroll DataSet made of named tables into a CFDLib NominaEntity. Header values come from
' row 0 of single-row tables, and each detail table becomes a list of deduction, overtime,
' disability or perception entities attached to the result. The whole mapping is gated on the
' antigüedad table having rows. Any other path ends in an exception, which the Catch rewraps. The
' function is Private, so only other members of CLS_ReciboBAL can call it, and the caller gets
' either a filled entity or an Exception, never Nothing.
Imports System.Data.SqlClient
Imports CFDLib
Imports CFDLib.Comun
Imports CFDLib.Entities
Imports MinetraData.DAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LorvavexOCR
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.NomCls
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.NomDs

Namespace Business
Partial Public Class CLS_ReciboBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const ANTIGUEDAD As String = "ANTIGUEDAD"
    ''' <summary>
    ''' Each constant's value is the same text as its name, so the DataSet passed to the mapper must
    ''' use exactly these strings as table and column names; lookups by DataTableCollection.Contains
    ''' and DataColumnCollection.Contains use the dataset's and table's case rules, so a misspelled
    ''' name just makes a section or field silently skipped.
    ''' </summary>
    Private Const ANTIGUEDAD_ANO As String = "ANTIGUEDAD_ANO"
    Private Const BANCO As String = "BANCO"
    Private Const CLAVE As String = "CLAVE"
    Private Const COL_DESCUENTO As String = "COL_DESCUENTO"
    Private Const COL_FECHA_FINAL_PAGO As String = "COL_FECHA_FINAL_PAGO"
    Private Const COL_FECHA_INICIAL_PAGO As String = "COL_FECHA_INICIAL_PAGO"
    Private Const COL_FECHA_PAGO As String = "COL_FECHA_PAGO"
    Private Const CONCEPTO As String = "CONCEPTO"
    Private Const CUENTA_BANCARIA As String = "CUENTA_BANCARIA"
    Private Const CURP As String = "CURP"
    ''' <summary>
    ''' The DATOSNOMINA_ group names the header table and its columns; every header field is read
    ''' from row 0 of DATOSNOMINA_TABLA, so any further rows in that table are ignored.
    ''' </summary>
    Private Const DATOSNOMINA_BANCO As String = "DATOSNOMINA_BANCO"
    Private Const DATOSNOMINA_BASESEGSOC As String = "DATOSNOMINA_BASESEGSOC"
    Private Const DATOSNOMINA_CLABE As String = "DATOSNOMINA_CLABE"
    Private Const DATOSNOMINA_CONTRATO As String = "DATOSNOMINA_CONTRATO"
    Private Const DATOSNOMINA_CURP As String = "DATOSNOMINA_CURP"
    Private Const DATOSNOMINA_DEPARTAMENTO As String = "DATOSNOMINA_DEPARTAMENTO"
    Private Const DATOSNOMINA_FECFINAL As String = "DATOSNOMINA_FECFINAL"
    Private Const DATOSNOMINA_FECINI As String = "DATOSNOMINA_FECINI"
    Private Const DATOSNOMINA_FECPAGO As String = "DATOSNOMINA_FECPAGO"
    Private Const DATOSNOMINA_FECREL As String = "DATOSNOMINA_FECREL"
    Private Const DATOSNOMINA_JORNADA As String = "DATOSNOMINA_JORNADA"
    Private Const DATOSNOMINA_NUMDIASPAG As String = "DATOSNOMINA_NUMDIASPAG"
    Private Const DATOSNOMINA_NUMEMPLEADO As String = "DATOSNOMINA_NUMEMPLEADO"
    Private Const DATOSNOMINA_NUMSEGSOC As String = "DATOSNOMINA_NUMSEGSOC"
    Private Const DATOSNOMINA_PERIODOPAGO As String = "DATOSNOMINA_PERIODOPAGO"
    Private Const DATOSNOMINA_PUESTO As String = "DATOSNOMINA_PUESTO"
    Private Const DATOSNOMINA_REGPAT As String = "DATOSNOMINA_REGPAT"
    Private Const DATOSNOMINA_RIES As String = "DATOSNOMINA_RIES"
    Private Const DATOSNOMINA_SDI As String = "DATOSNOMINA_SDI"
    Private Const DATOSNOMINA_TABLA As String = "DATOSNOMINA_TABLA"
    Private Const DATOSNOMINA_TIPOREGIMEN As String = "DATOSNOMINA_TIPOREGIMEN"
    ''' <summary>
    ''' The DEDUCCIONES_ group pairs a totals table, read from row 0, with a detail table whose
    ''' every row becomes one DeduccionEntity.
    ''' </summary>
    Private Const DEDUCCIONES_DET_CLAVE As String = "DEDUCCIONES_DET_CLAVE"
    Private Const DEDUCCIONES_DET_DESCRIPCION As String = "DEDUCCIONES_DET_DESCRIPCION"
    Private Const DEDUCCIONES_DET_IMPEXENTO As String = "DEDUCCIONES_DET_IMPEXENTO"
    Private Const DEDUCCIONES_DET_IMPGRAVADO As String = "DEDUCCIONES_DET_IMPGRAVADO"
    Private Const DEDUCCIONES_DET_TABLA As String = "DEDUCCIONES_DET_TABLA"
    Private Const DEDUCCIONES_DET_TIPODEDUCCION As String = "DEDUCCIONES_DET_TIPODEDUCCION"
    Private Const DEDUCCIONES_TABLA As String = "DEDUCCIONES_TABLA"
    Private Const DEDUCCIONES_TOTEXENTO As String = "DEDUCCIONES_TOTEXENTO"
    Private Const DEDUCCIONES_TOTGRAVADO As String = "DEDUCCIONES_TOTGRAVADO"
    Private Const DEPARTAMENTO As String = "DEPARTAMENTO"
    Private Const DIAS As String = "DIAS"
    Private Const DIAS_INCAPACIDAD As String = "DIAS_INCAPACIDAD"
    Private Const FECHA_INICIO_LABORAL As String = "FECHA_INICIO_LABORAL"
    Private Const HORAS_EXTRA As String = "HORAS_EXTRA"
    ''' <summary>
    ''' HORAS_EXTRA_DET_ columns are read from each row of the overtime detail table; the
    ''' HORAS_EXTRA table itself is only tested for presence.
    ''' </summary>
    Private Const HORAS_EXTRA_DET_DIAS As String = "HORAS_EXTRA_DET_DIAS"
    Private Const HORAS_EXTRA_DET_HORASEXTRA As String = "HORAS_EXTRA_DET_HORASEXTRA"
    Private Const HORAS_EXTRA_DET_IMPPAGADO As String = "HORAS_EXTRA_DET_IMPPAGADO"
    Private Const HORAS_EXTRA_DET_TABLA As String = "HORAS_EXTRA_DET_TABLA"
    Private Const HORAS_EXTRA_DET_TIPOHORAS As String = "HORAS_EXTRA_DET_TIPOHORAS"
    Private Const IMPORTE_EXENTO As String = "IMPORTE_EXENTO"
    Private Const IMPORTE_GRAVADO As String = "IMPORTE_GRAVADO"
    Private Const IMPORTE_PAGADO As String = "IMPORTE_PAGADO"
    ''' <summary>
    ''' INCAPACIDADES_DET_ columns describe one disability per row; INCAPACIDADES_TABLA is only
    ''' tested for presence and no value is read from it.
    ''' </summary>
    Private Const INCAPACIDADES_DET_DESCUENTO As String = "INCAPACIDADES_DET_DESCUENTO"
    Private Const INCAPACIDADES_DET_DIASINCAPACIDAD As String = "INCAPACIDADES_DET_DIASINCAPACIDAD"
    Private Const INCAPACIDADES_DET_TABLA As String = "INCAPACIDADES_DET_TABLA"
    Private Const INCAPACIDADES_DET_TIPOINCAPACIDAD As String = "INCAPACIDADES_DET_TIPOINCAPACIDAD"
    Private Const INCAPACIDADES_TABLA As String = "INCAPACIDADES_TABLA"
    Private Const NUMERO_EMPLEADO As String = "NUMERO_EMPLEADO"
    Private Const NUMERO_SEGURIDAD_SOCIAL As String = "NUMERO_SEGURIDAD_SOCIAL"
    Private Const NUM_DIAS_PAGADOS As String = "NUM_DIAS_PAGADOS"
    ''' <summary>
    ''' The PERCEPCIONES_ group mirrors the deductions layout: totals in row 0 of PERCEPCIONES_TABLA
    ''' and one PercepcionEntity per row of the detail table.
    ''' </summary>
    Private Const PERCEPCIONES_DET_CLAVE As String = "PERCEPCIONES_DET_CLAVE"
    Private Const PERCEPCIONES_DET_CONCEPTO As String = "PERCEPCIONES_DET_CONCEPTO"
    Private Const PERCEPCIONES_DET_IMPEXENTO As String = "PERCEPCIONES_DET_IMPEXENTO"
    Private Const PERCEPCIONES_DET_IMPGRAVADO As String = "PERCEPCIONES_DET_IMPGRAVADO"
    Private Const PERCEPCIONES_DET_TABLA As String = "PERCEPCIONES_DET_TABLA"
    Private Const PERCEPCIONES_DET_TIPOPERCEPCION As String = "PERCEPCIONES_DET_TIPOPERCEPCION"
    Private Const PERCEPCIONES_TABLA As String = "PERCEPCIONES_TABLA"
    Private Const PERCEPCIONES_TOTEXENTO As String = "PERCEPCIONES_TOTEXENTO"
    Private Const PERCEPCIONES_TOTGRAVADO As String = "PERCEPCIONES_TOTGRAVADO"
    Private Const PERIODICIDAD_PAGO As String = "PERIODICIDAD_PAGO"
    Private Const PUESTO_EMPLEADO As String = "PUESTO_EMPLEADO"
    Private Const REGISTRO_PATRONAL As String = "REGISTRO_PATRONAL"
    Private Const RIESGO_PUESTO As String = "RIESGO_PUESTO"
    Private Const SALARIO_BASE_COT_APOOR As String = "SALARIO_BASE_COT_APOOR"
    Private Const SALARIO_DIARIO_INTEGRADO As String = "SALARIO_DIARIO_INTEGRADO"
    Private Const TABLA_ANTIGUEDAD As String = "TABLA_ANTIGUEDAD"
    Private Const TABLA_DEDUCCION As String = "TABLA_DEDUCCION"
    Private Const TABLA_DEDUCCIONES As String = "TABLA_DEDUCCIONES"
    Private Const TABLA_HORAS_EXTRA As String = "TABLA_HORAS_EXTRA"
    Private Const TABLA_HORA_EXTRAS As String = "TABLA_HORA_EXTRAS"
    Private Const TABLA_INCAPACIDAD As String = "TABLA_INCAPACIDAD"
    Private Const TABLA_INCAPACIDADES As String = "TABLA_INCAPACIDADES"
    Private Const TABLA_PERCEPCION As String = "TABLA_PERCEPCION"
    Private Const TABLA_PERCEPCIONES As String = "TABLA_PERCEPCIONES"
    Private Const TABLA_PRINCIPAL As String = "TABLA_PRINCIPAL"
    Private Const TIPO_CONTRATO As String = "TIPO_CONTRATO"
    Private Const TIPO_DEDUCCION As String = "TIPO_DEDUCCION"
    Private Const TIPO_HORAS As String = "TIPO_HORAS"
    Private Const TIPO_INCAPACIDAD As String = "TIPO_INCAPACIDAD"
    Private Const TIPO_JORNADA As String = "TIPO_JORNADA"
    Private Const TIPO_PERCEPCION As String = "TIPO_PERCEPCION"
    Private Const TIPO_REGIMEN As String = "TIPO_REGIMEN"
    Private Const TOTAL_EXENTO As String = "TOTAL_EXENTO"
    Private Const TOTAL_GRAVADO As String = "TOTAL_GRAVADO"
    Private Const strNoAplica As String = "strNoAplica"

#Region "Mapeo de propiedades de Datos"

    ''mapeado de la información de los datos de la nómina
    ''creada en la clase de Facturak BusinessLogic
    Private Function MapearNómina_CrearNánima(ByVal ds As DataSet) As CFDLib.Entities.NominaEntity
        ' Every failure inside, including the two explicit throws below, lands in the Catch and is
        ' rethrown as a plain Exception.
        Try
            ' The entity is created up front but returned only from inside the antigüedad branch;
            ' on every other path it is discarded.
            Dim ln As New CFDLib.Entities.NominaEntity

            ' A Nothing dataset skips all mapping and falls through to the generic "no data"
            ' exception.
            If (ds IsNot Nothing) Then
#Region "Nomina"

                'Tag Antiguedad
                If (ds.Tables.Contains(TABLA_ANTIGUEDAD) AndAlso ds.Tables(TABLA_ANTIGUEDAD).Rows.Count > 0) Then
                    ' Everything in this With block, including the list sections, runs only when
                    ' the antigüedad table exists and has at least one row; a dataset with payroll
                    ' tables but an empty or missing antigüedad table still ends in the exception
                    ' at the bottom.
                    With ln
                        If ds.Tables(TABLA_ANTIGUEDAD).Columns.Contains(ANTIGUEDAD_ANO) Then
                            ' CInt uses banker's rounding on fractional values, so 7.5 gives 8 and
                            ' 6.5 gives 6, and a string "7" converts to 7; a DBNull cell throws
                            ' InvalidCastException.
                            .Antiguedad = CInt(ds.Tables(TABLA_ANTIGUEDAD).Rows(0).Item(ANTIGUEDAD_ANO))
                        End If

                        'Tag Banco
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_BANCO)) Then
                            ' Only the column is checked, not the table or its row count, so
                            ' DATOSNOMINA_TABLA must be present with at least one row whenever
                            ' antigüedad rows exist, or this lookup fails and the Catch rewraps
                            ' the error.
                            .Banco = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_BANCO)
                        End If

                        'Tag CLABE
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_CLABE)) Then
                            ' The cell is assigned as Object and converted to the property's type
                            ' at run time, so a DBNull value here can fail the conversion rather
                            ' than leaving the field empty.
                            .Clabe = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_CLABE)
                        End If

                        'Tag CURP
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_CURP)) Then
                            ' A missing column leaves the property at whatever value a new
                            ' NominaEntity gives it; the same holds for each guarded header field
                            ' that follows.
                            .Curp = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_CURP)
                        End If

                        'Tag Departamento
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_DEPARTAMENTO)) Then
                            ' The header assignments are independent of each other, so their order
                            ' does not matter and a new field can be added anywhere in this run.
                            .Departamento = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_DEPARTAMENTO)
                        End If

                        'Tag FechaFinalPago
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_FECFINAL)) Then .FechaFinalPago = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_FECFINAL)

                        'Tag FechaInicialPagoRec
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_FECINI)) Then .FechaInicialPago = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_FECINI)

                        'Tag FechaInicioRelLaboral
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_FECREL)) Then .FechaInicioRelLaboral = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_FECREL)

                        'Tag FechaPagoRec
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_FECPAGO)) Then .FechaPago = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_FECPAGO)

                        'Tag NominaDiasPagados 'De los dias pagados correspondientes 
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_NUMDIASPAG)) Then .NumDiasPagados = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_NUMDIASPAG)

                        'Tag NumEmpleado
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_NUMEMPLEADO)) Then .NumEmpleado = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_NUMEMPLEADO)

                        'Tag NumSeguridadSocial
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_NUMSEGSOC)) Then .NumSeguridadSocial = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_NUMSEGSOC)

                        'Tag PeriodicidadPago
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_PERIODOPAGO)) Then .PeriodicidadPago = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_PERIODOPAGO)



                        'Tag Puesto
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_PUESTO)) Then .Puesto = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_PUESTO)

                        'Tag RegistroPatronal
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_REGPAT)) Then .RegistroPatronal = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_REGPAT)

                        'Tag RiesgoPuesto
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_RIES)) Then .RiesgoPuesto = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_RIES)

                        'Tag SalarioBaseCotApor
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_BASESEGSOC)) Then .SalarioBaseCotApoor = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_BASESEGSOC)

                        'Tag SalarioDiarioIntegrado
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_SDI)) Then .SalarioDiarioIntegrado = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_SDI)

                        'Tag TipoContrato
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_CONTRATO)) Then .TipoContrato = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_CONTRATO)

                        'Tag TipoJornada
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_JORNADA)) Then .TipoJornada = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_JORNADA)

                        'Tag TipoRegimen
                        If (ds.Tables(DATOSNOMINA_TABLA).Columns.Contains(DATOSNOMINA_TIPOREGIMEN)) Then .TipoRegimen = ds.Tables(DATOSNOMINA_TABLA).Rows(0).Item(DATOSNOMINA_TIPOREGIMEN)


#End Region

#Region "Tag Deducciones"

                        'Tag Deducciones
                        If (ds.Tables.Contains(DEDUCCIONES_TABLA)) AndAlso ds.Tables(DEDUCCIONES_TABLA).Rows.Count > 0 Then
                            ' A new DeduccionesEntity is attached only when the totals table has
                            ' rows; otherwise the property keeps the default a new NominaEntity
                            ' gives it.
                            .DeduccionesEntity = New CFDLib.Entities.DeduccionesEntity

                            ' Totals come from row 0 of the totals table; further rows are
                            ' ignored.
                            If (ds.Tables(DEDUCCIONES_TABLA).Columns.Contains(DEDUCCIONES_TOTEXENTO)) Then .DeduccionesEntity.TotalExento = ds.Tables(DEDUCCIONES_TABLA).Rows(0).Item(DEDUCCIONES_TOTEXENTO)

                            ' Exento and gravado totals are copied as given and are not checked
                            ' against the sum of the detail rows.
                            If (ds.Tables(DEDUCCIONES_TABLA).Columns.Contains(DEDUCCIONES_TOTGRAVADO)) Then .DeduccionesEntity.TotalGravado = ds.Tables(DEDUCCIONES_TABLA).Rows(0).Item(DEDUCCIONES_TOTGRAVADO)

                            'Tipo 002 (ISR)
                            If (ds.Tables.Contains(DEDUCCIONES_DET_TABLA)) AndAlso ds.Tables(DEDUCCIONES_DET_TABLA).Rows.Count > 0 Then
                                ' The detail list is allocated here, so it exists only when there
                                ' is at least one detail row to add.
                                .DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)

                                ' The row and entity variables are reused across iterations; a
                                ' fresh DeduccionEntity is created on each pass, so list items
                                ' never share an instance.
                                Dim de As CFDLib.Entities.DeduccionEntity = Nothing
                                Dim dr As DataRow = Nothing
                                ' Entities are added in the table's row order; for example, three
                                ' detail rows yield a list of three DeduccionEntity objects in
                                ' that same order.
                                For Each dr In ds.Tables(DEDUCCIONES_DET_TABLA).Rows
                                    de = New CFDLib.Entities.DeduccionEntity
                                    ' The column test is per table, so it gives the same answer
                                    ' for every row; when a column is absent, every entity keeps
                                    ' that property's default.
                                    If (ds.Tables(DEDUCCIONES_DET_TABLA).Columns.Contains(DEDUCCIONES_DET_CLAVE)) Then de.Clave = dr.Item(DEDUCCIONES_DET_CLAVE)

                                    ' The description column feeds the entity's Concepto property.
                                    If (ds.Tables(DEDUCCIONES_DET_TABLA).Columns.Contains(DEDUCCIONES_DET_DESCRIPCION)) Then de.Concepto = dr.Item(DEDUCCIONES_DET_DESCRIPCION)

                                    ' Amounts are copied per row without summing or validation.
                                    If (ds.Tables(DEDUCCIONES_DET_TABLA).Columns.Contains(DEDUCCIONES_DET_IMPEXENTO)) Then de.ImporteExento = dr.Item(DEDUCCIONES_DET_IMPEXENTO)

                                    ' As with the header fields, a DBNull cell can make the
                                    ' runtime conversion fail.
                                    If (ds.Tables(DEDUCCIONES_DET_TABLA).Columns.Contains(DEDUCCIONES_DET_IMPGRAVADO)) Then de.ImporteGravado = dr.Item(DEDUCCIONES_DET_IMPGRAVADO)

                                    ' TipoDeduccion is taken verbatim from the row, so codes must
                                    ' already be in the form CFDLib expects.
                                    If (ds.Tables(DEDUCCIONES_DET_TABLA).Columns.Contains(DEDUCCIONES_DET_TIPODEDUCCION)) Then de.TipoDeduccion = dr.Item(DEDUCCIONES_DET_TIPODEDUCCION)

                                    ' Each entity is added after all its guarded columns are
                                    ' copied, so a conversion failure stops the whole mapping with
                                    ' no partial item added.
                                    .DeduccionesEntity.DeduccionEntity.Add(de)
                                Next
                            Else
                                ' Once the deductions totals table has rows, at least one detail
                                ' row is required; this message then reaches the caller with the
                                ' stack trace appended by the Catch.
                                Throw New Exception("No hay deducciones registradas en la nómina")
                            End If
                        End If

#End Region

#Region "Tag HorasExtra"


                        'Tag HorasExtra
                        If (ds.Tables.Contains(HORAS_EXTRA)) AndAlso (ds.Tables.Contains(HORAS_EXTRA_DET_TABLA)) AndAlso ds.Tables(HORAS_EXTRA_DET_TABLA).Rows.Count > 0 Then
                            ' Overtime needs the HORAS_EXTRA table to exist and the detail table
                            ' to have rows; with no detail rows, no list is created and no error
                            ' is raised.
                            .HorasExtraEntity = New List(Of CFDLib.Entities.HoraExtraEntity)

                            ' Fresh HoraExtraEntity instances are made per row, so the list holds
                            ' one independent item per detail row.
                            Dim he As CFDLib.Entities.HoraExtraEntity = Nothing
                            Dim dr As DataRow = Nothing
                            ' Rows are processed in table order, and each becomes exactly one list
                            ' entry.
                            For Each dr In ds.Tables(HORAS_EXTRA_DET_TABLA).Rows
                                he = New CFDLib.Entities.HoraExtraEntity
                                ' Dias and HorasExtra are copied without range checks, so zero or
                                ' negative values pass through unchanged.
                                If (ds.Tables(HORAS_EXTRA_DET_TABLA).Columns.Contains(HORAS_EXTRA_DET_DIAS)) Then he.Dias = dr.Item(HORAS_EXTRA_DET_DIAS)

                                If (ds.Tables(HORAS_EXTRA_DET_TABLA).Columns.Contains(HORAS_EXTRA_DET_HORASEXTRA)) Then he.HorasExtra = dr.Item(HORAS_EXTRA_DET_HORASEXTRA)

                                ' ImportePagado is per row; no total is computed for overtime in
                                ' this method.
                                If (ds.Tables(HORAS_EXTRA_DET_TABLA).Columns.Contains(HORAS_EXTRA_DET_IMPPAGADO)) Then he.ImportePagado = dr.Item(HORAS_EXTRA_DET_IMPPAGADO)

                                ' TipoHoras is taken verbatim from the row.
                                If (ds.Tables(HORAS_EXTRA_DET_TABLA).Columns.Contains(HORAS_EXTRA_DET_TIPOHORAS)) Then he.TipoHoras = dr.Item(HORAS_EXTRA_DET_TIPOHORAS)

                                ' Appending to the list created above; nothing here removes
                                ' duplicates, so repeated rows give repeated entries.
                                .HorasExtraEntity.Add(he)
                            Next
                        End If

#End Region

#Region "Tag Incapacidades"


                        'Tag Incapacidades
                        If (ds.Tables.Contains(INCAPACIDADES_TABLA)) AndAlso (ds.Tables.Contains(INCAPACIDADES_DET_TABLA)) AndAlso ds.Tables(INCAPACIDADES_DET_TABLA).Rows.Count > 0 Then
                            ' As with overtime, the header table need only exist while the detail
                            ' table must have rows, and an absent section is simply skipped.
                            .IncapacidadEntity = New List(Of CFDLib.Entities.IncapacidadEntity)

                            'Tipo 004
                            Dim i As CFDLib.Entities.IncapacidadEntity = Nothing
                            ' The variable named i is the disability entity, not a loop counter.
                            Dim dr As DataRow = Nothing
                            ' Each detail row yields one IncapacidadEntity in row order.
                            For Each dr In ds.Tables(INCAPACIDADES_DET_TABLA).Rows
                                i = New CFDLib.Entities.IncapacidadEntity
                                ' Descuento is copied per row and not totaled anywhere in this
                                ' method.
                                If (ds.Tables(INCAPACIDADES_DET_TABLA).Columns.Contains(INCAPACIDADES_DET_DESCUENTO)) Then i.Descuento = dr.Item(INCAPACIDADES_DET_DESCUENTO)

                                ' DiasIncapacidad is copied without range checks.
                                If (ds.Tables(INCAPACIDADES_DET_TABLA).Columns.Contains(INCAPACIDADES_DET_DIASINCAPACIDAD)) Then i.DiasIncapacidad = dr.Item(INCAPACIDADES_DET_DIASINCAPACIDAD)

                                ' TipoIncapacidad is taken verbatim from the row.
                                If (ds.Tables(INCAPACIDADES_DET_TABLA).Columns.Contains(INCAPACIDADES_DET_TIPOINCAPACIDAD)) Then i.TipoIncapacidad = dr.Item(INCAPACIDADES_DET_TIPOINCAPACIDAD)

                                ' Each row's entity is added to the list allocated just before the
                                ' loop.
                                .IncapacidadEntity.Add(i)
                            Next
                        End If

#End Region

#Region "Tag Percepcion"
                        'Tag Percepcion
                        If (ds.Tables.Contains(PERCEPCIONES_TABLA)) AndAlso (ds.Tables.Contains(PERCEPCIONES_DET_TABLA)) AndAlso ds.Tables(PERCEPCIONES_DET_TABLA).Rows.Count > 0 Then
                            ' Perceptions are attached only when both tables exist and the detail
                            ' table has rows.
                            .PercepcionesEntity = New CFDLib.Entities.PercepcionesEntity

                            ' Row 0 of PERCEPCIONES_TABLA is read whenever the column exists, so
                            ' that table must have at least one row whenever the detail table
                            ' does, or indexing row 0 fails.
                            If (ds.Tables(PERCEPCIONES_TABLA).Columns.Contains(PERCEPCIONES_TOTEXENTO)) Then .PercepcionesEntity.TotalExento = ds.Tables(PERCEPCIONES_TABLA).Rows(0).Item(PERCEPCIONES_TOTEXENTO)

                            ' The totals are copied as given and not reconciled with the detail
                            ' amounts.
                            If (ds.Tables(PERCEPCIONES_TABLA).Columns.Contains(PERCEPCIONES_TOTGRAVADO)) Then .PercepcionesEntity.TotalGravado = ds.Tables(PERCEPCIONES_TABLA).Rows(0).Item(PERCEPCIONES_TOTGRAVADO)


                            'Tipo 001
                            Dim pe As CFDLib.Entities.PercepcionEntity = Nothing
                            ' The row variable is declared per section, so each region has its own
                            ' dr.
                            Dim dr As DataRow = Nothing
                            ' Each detail row becomes one PercepcionEntity, in row order.
                            For Each dr In ds.Tables(PERCEPCIONES_DET_TABLA).Rows
                                ' A fresh instance per row keeps list items independent.
                                pe = New CFDLib.Entities.PercepcionEntity
                                ' A missing column leaves that property at its default for every
                                ' row.
                                If (ds.Tables(PERCEPCIONES_DET_TABLA).Columns.Contains(PERCEPCIONES_DET_CLAVE)) Then pe.Clave = dr.Item(PERCEPCIONES_DET_CLAVE)

                                If (ds.Tables(PERCEPCIONES_DET_TABLA).Columns.Contains(PERCEPCIONES_DET_CONCEPTO)) Then pe.Concepto = dr.Item(PERCEPCIONES_DET_CONCEPTO)

                                ' Exento and gravado amounts per row are copied without
                                ' validation.
                                If (ds.Tables(PERCEPCIONES_DET_TABLA).Columns.Contains(PERCEPCIONES_DET_IMPEXENTO)) Then pe.ImporteExento = dr.Item(PERCEPCIONES_DET_IMPEXENTO)

                                If (ds.Tables(PERCEPCIONES_DET_TABLA).Columns.Contains(PERCEPCIONES_DET_IMPGRAVADO)) Then pe.ImporteGravado = dr.Item(PERCEPCIONES_DET_IMPGRAVADO)

                                ' TipoPercepcion is taken verbatim from the row.
                                If (ds.Tables(PERCEPCIONES_DET_TABLA).Columns.Contains(PERCEPCIONES_DET_TIPOPERCEPCION)) Then pe.TipoPercepcion = dr.Item(PERCEPCIONES_DET_TIPOPERCEPCION)

                                ' Unlike the deductions list, this method never allocates
                                ' PersepcionEntity, so Add requires a new PercepcionesEntity to
                                ' already hold a list in that property.
                                .PercepcionesEntity.PersepcionEntity.Add(pe)
                            Next
                        End If

#End Region
                    End With
                    ' This is the only successful exit, reached after all present sections have
                    ' been mapped.
                    Return ln
                End If
            End If
            ' Reached when ds is Nothing or the antigüedad table is missing or empty; the Catch
            ' then rewraps this message as well.
            Throw New Exception("No se encuentra información de datos de nómina para el comprobante")

        Catch ex As Exception
            ' The new exception's message is the original message followed directly by the
            ' original stack trace text; no InnerException is set, and callers always receive a
            ' plain Exception whatever the original type was.
            Throw New Exception(ex.Message + "" + ex.StackTrace)
        End Try
    End Function

#End Region

End Class
End Namespace
