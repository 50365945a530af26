' Reads and updates payroll receipt records held in the table that CLS_MAESTRA.GetHeaderTableName
' resolves for the book name, and joins them with the gMaestra and gMaestraSAT tables for
' reporting. Each query is built as SQL text. Caller strings placed inside quotes have their
' single quotes doubled, integers are formatted directly, and table names come from the book
' lookup. FindBy builds a filter from the key fields of a sample entity, runs it, and maps each
' returned row through GetEntity. The other methods flag or relink receipts, rebuild indexes, or
' return raw DataTables filtered by year and month. Some methods read the connection through the
' ConnectionString property and some through the _connectionString field; both hold the same
' value, set by the constructor or by the caller.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Namespace Data
''' <summary>
''' Several methods store the table name they resolve in the shared _HeaderTableName field, so that
''' field holds whatever the most recent of those methods looked up. It is read only inside the call
''' that wrote it.
''' </summary>
Public Class CLS_ReciboDAL
    ''' <summary>
    ''' Book key passed to GetHeaderTableName. ChkIfIsInDB appends "Simple" to it, giving
    ''' "gRecibosSimple" with this value.
    ''' </summary>
    Public Const m_BookName As String = "gRecibos"
    Dim _HeaderTableName As String = String.Empty
    ''' <summary>
    ''' One source of column names for both the WHERE clauses in FindBy and the column reads in
    ''' GetEntity, so a filter and the mapping of its result use the same names.
    ''' </summary>
    Dim _fieldName As Facturak.Entity.CLS_ReciboInfo.FieldNames = New Facturak.Entity.CLS_ReciboInfo.FieldNames
    ''' <summary>
    ''' Stays Nothing unless the constructor or the ConnectionString setter assigns it.
    ''' </summary>
    Dim _connectionString As String

#Region "Propiedades"
    ''' <summary>
    ''' Copies the global system connection string only when it is non-empty. Otherwise the
    ''' connection stays Nothing, and the caller must set ConnectionString before calling any method
    ''' that queries through it.
    ''' </summary>
    Sub New()
        If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Every table lookup in this class goes through this property rather than the constant, so a
    ''' subclass that overrides it redirects all of them to another book.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property
    Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Overridable, so a subclass can supply other column names, and both query building and row
    ''' mapping follow them.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName As Facturak.Entity.CLS_ReciboInfo.FieldNames
        Get
            Return _fieldName
        End Get
    End Property

#End Region

#Region "Select De CLS_ReciboInfo"
    ''' <summary>
    ''' Returns Nothing, never an empty list, both when the argument is Nothing and when no row
    ''' matches, so callers must test for Nothing before iterating.
    ''' </summary>
    Public Overridable Function FindBy(ReciboInfo As Facturak.Entity.CLS_ReciboInfo) As List(Of Facturak.Entity.CLS_ReciboInfo)
        Dim recibos As List(Of Facturak.Entity.CLS_ReciboInfo) = Nothing
        If ReciboInfo IsNot Nothing Then
            Dim _strSql As String
            Dim _objCLS_bOOK As New CLS_MAESTRA
            _objCLS_bOOK.ConnectionString = ConnectionString
            ' Resolves the receipts table name with this instance's connection string, so it comes
            ' from the same database that the query then reads.
            Dim HeaderTableName As String = _objCLS_bOOK.GetHeaderTableName(BookName)
            ' A freshly constructed entity serves as the baseline. A key field becomes a filter
            ' only when the caller's value differs from what the constructor leaves in it, so
            ' filtering on that default value itself is not possible.
            Dim _entity As New Facturak.Entity.CLS_ReciboInfo
            ' The always-true start lets every condition be appended with a leading "and". For
            ' example, if only ComprobanteId is 5 and Id is 12, the clause becomes " 1=1  and
            ' <ComprobanteId column> = 5  and <Id column> = 12 ".
            _strSql = " 1=1 "
            If _entity.ComprobanteBookId <> ReciboInfo.ComprobanteBookId Then
                ' Numeric keys go into the text unquoted, as formatted by String.Format.
                _strSql &= String.Format(" and {0} = {1} ", FieldName.ComprobanteBookId, ReciboInfo.ComprobanteBookId)
            End If
            If _entity.ComprobanteId <> ReciboInfo.ComprobanteId Then
                _strSql &= String.Format(" and {0} = {1} ", FieldName.ComprobanteId, ReciboInfo.ComprobanteId)
            End If
            If _entity.Id <> ReciboInfo.Id Then
                _strSql &= String.Format(" and {0} = {1} ", FieldName.Id, ReciboInfo.Id)
            End If
            If _entity.Folio <> ReciboInfo.Folio Then
                ' Folio is the only text key. It is quoted with single quotes doubled, so O'Neil
                ' becomes 'O''Neil'.
                _strSql &= String.Format(" and {0} = '{1}' ", FieldName.Folio, Replace(ReciboInfo.Folio, "'", "''"))
            End If

            ' Selects all columns because GetEntity reads many of them by name. A column it names
            ' that is absent from the table makes the mapping throw.
            Dim _sqlDt = SqlHelper.ExecuteDatatable(String.Format("Select * FROM {0} WHERE {1}", HeaderTableName, _strSql), ConnectionString)
            If _sqlDt IsNot Nothing AndAlso _sqlDt.Rows.Count > 0 Then
                recibos = New List(Of Facturak.Entity.CLS_ReciboInfo)
                For Each _rw As DataRow In _sqlDt.Rows
                    recibos.Add(GetEntity(_rw))
                Next
            End If
        End If
        Return recibos
    End Function
    ''' <summary>
    ''' Maps one row to a receipt entity. Numeric, date and boolean columns are assigned only when
    ''' they are not DBNull, leaving the entity's own default otherwise. Text columns go through
    ''' ToString.Trim, so DBNull becomes an empty string and surrounding spaces are dropped. A value
    ''' that CType cannot convert raises an exception that propagates out of FindBy.
    ''' </summary>
    Private Function GetEntity(row As DataRow) As Facturak.Entity.CLS_ReciboInfo
        If row IsNot Nothing Then
            Dim _Recibo As New Facturak.Entity.CLS_ReciboInfo
            With _Recibo
                If Not IsDBNull(row(FieldName.AccionPrecioAlOtorgarse)) Then
                    .AccionPrecioAlOtorgarse = CType(row(FieldName.AccionPrecioAlOtorgarse), Decimal)
                End If
                If Not IsDBNull(row(FieldName.AccionValorMercado)) Then
                    .AccionValorMercado = CType(row(FieldName.AccionValorMercado), Decimal)
                End If
                If Not IsDBNull(row(FieldName.Antiguedad)) Then
                    .Antiguedad = CType(row(FieldName.Antiguedad), String)
                End If
                .Banco = row(FieldName.Banco).ToString.Trim
                .Calle = row(FieldName.Calle).ToString.Trim
                .CLABE = row(FieldName.CLABE).ToString.Trim
                .Clave = row(FieldName.Clave).ToString.Trim
                .ClaveEntFed = row(FieldName.ClaveEntFed).ToString.Trim
                .ClaveNomina = row(FieldName.ClaveNomina).ToString.Trim
                .CodigoPostal = row(FieldName.CodigoPostal).ToString.Trim
                .Colonia = row(FieldName.Colonia).ToString.Trim
                If Not IsDBNull(row(FieldName.CompensacionAnio)) Then
                    .CompensacionAnio = CType(row(FieldName.CompensacionAnio), Integer)
                End If
                If Not IsDBNull(row(FieldName.CompensacionRemanenteSalFav)) Then
                    .CompensacionRemanenteSalFav = CType(row(FieldName.CompensacionRemanenteSalFav), Decimal)
                End If
                If Not IsDBNull(row(FieldName.CompensacionSaldoAFavor)) Then
                    .CompensacionSaldoAFavor = CType(row(FieldName.CompensacionSaldoAFavor), Decimal)
                End If
                If Not IsDBNull(row(FieldName.ComprobanteBookId)) Then
                    .ComprobanteBookId = CType(row(FieldName.ComprobanteBookId), Integer)
                End If
                If Not IsDBNull(row(FieldName.ComprobanteId)) Then
                    .ComprobanteId = CType(row(FieldName.ComprobanteId), Integer)
                End If
                .Concepto = row(FieldName.Concepto).ToString.Trim
                .ConceptoPago = row(FieldName.ConceptoPago).ToString.Trim
                .CondicionesDePago = row(FieldName.CondicionesDePago).ToString.Trim
                .CuentaBancaria = row(FieldName.CuentaBancaria).ToString.Trim
                .CURP = row(FieldName.CURP).ToString.Trim
                If Not IsDBNull(row(FieldName.DeduccionImporte)) Then
                    .DeduccionImporte = CType(row(FieldName.DeduccionImporte), Decimal)
                End If
                .Departamento = row(FieldName.Departamento).ToString.Trim
                If Not IsDBNull(row(FieldName.DescuentoIncapacidad)) Then
                    .DescuentoIncapacidad = CType(row(FieldName.DescuentoIncapacidad), Decimal)
                End If
                If Not IsDBNull(row(FieldName.DiasHorasExtra)) Then
                    .DiasHorasExtra = CType(row(FieldName.DiasHorasExtra), Integer)
                End If
                If Not IsDBNull(row(FieldName.DiasIncapacidad)) Then
                    .DiasIncapacidad = CType(row(FieldName.DiasIncapacidad), Decimal)
                End If
                .Email = row(FieldName.Email).ToString.Trim
                .EmisorCurp = row(FieldName.EmisorCurp).ToString.Trim
                .ErrorMessage = row(FieldName.ErrorMessage).ToString.Trim
                .Estado = row(FieldName.Estado).ToString.Trim
                If Not IsDBNull(row(FieldName.FechaFinalPago)) Then
                    .FechaFinalPago = CType(row(FieldName.FechaFinalPago), Date)
                End If
                If Not IsDBNull(row(FieldName.FechaInicialPago)) Then
                    .FechaInicialPago = CType(row(FieldName.FechaInicialPago), Date)
                End If
                If Not IsDBNull(row(FieldName.FechaInicioRelLaboral)) Then
                    .FechaInicioRelLaboral = CType(row(FieldName.FechaInicioRelLaboral), Date)
                End If
                If Not IsDBNull(row(FieldName.FechaPago)) Then
                    .FechaPago = CType(row(FieldName.FechaPago), Date)
                End If
                .Folio = row(FieldName.Folio).ToString.Trim
                .FormaPago = row(FieldName.FormaPago).ToString.Trim
                If Not IsDBNull(row(FieldName.HorasExtra)) Then
                    .HorasExtra = CType(row(FieldName.HorasExtra), Integer)
                End If
                If Not IsDBNull(row(FieldName.Id)) Then
                    .Id = CType(row(FieldName.Id), Integer)
                End If
                If Not IsDBNull(row(FieldName.IdBitacora)) Then
                    .IdBitacora = CType(row(FieldName.IdBitacora), Integer)
                End If
                ' IdOperation is tested on its text rather than with IsDBNull. A DBNull and a
                ' blank or whitespace-only value both become 0, and any other text must convert to
                ' Integer or the cast throws.
                If row(FieldName.IdOperation).ToString.Trim = String.Empty Then
                    .IdOperation = 0
                Else
                    .IdOperation = CType(row(FieldName.IdOperation), Integer)
                End If

                If Not IsDBNull(row(FieldName.ImporteExento)) Then
                    .ImporteExento = CType(row(FieldName.ImporteExento), Decimal)
                End If
                If Not IsDBNull(row(FieldName.ImporteGravado)) Then
                    .ImporteGravado = CType(row(FieldName.ImporteGravado), Decimal)
                End If
                If Not IsDBNull(row(FieldName.ImporteMonetario)) Then
                    .ImporteMonetario = CType(row(FieldName.ImporteMonetario), Decimal)
                End If
                If Not IsDBNull(row(FieldName.ImportePagadoHorasExtra)) Then
                    .ImportePagadoHorasExtra = CType(row(FieldName.ImportePagadoHorasExtra), Decimal)
                End If
                If Not IsDBNull(row(FieldName.IsCanceled)) Then
                    .IsCanceled = CType(row(FieldName.IsCanceled), Boolean)
                End If
                If Not IsDBNull(row(FieldName.IsInGuardata)) Then
                    .IsInGuardata = CType(row(FieldName.IsInGuardata), Boolean)
                End If
                If Not IsDBNull(row(FieldName.IVAImporte)) Then
                    ' IVAImporte is converted to Integer. If the column holds a fractional value,
                    ' CType rounds it to the nearest even integer, so 16.5 becomes 16 and 17.5
                    ' becomes 18.
                    .IVAImporte = CType(row(FieldName.IVAImporte), Integer)
                End If
                If Not IsDBNull(row(FieldName.JubilacionIngresoAcumulable)) Then
                    .JubilacionIngresoAcumulable = CType(row(FieldName.JubilacionIngresoAcumulable), Decimal)
                End If
                If Not IsDBNull(row(FieldName.JubilacionIngresoNoAcumulable)) Then
                    .JubilacionIngresoNoAcumulable = CType(row(FieldName.JubilacionIngresoNoAcumulable), Decimal)
                End If
                If Not IsDBNull(row(FieldName.JubilacionMontoDiario)) Then
                    .JubilacionMontoDiario = CType(row(FieldName.JubilacionMontoDiario), Decimal)
                End If
                If Not IsDBNull(row(FieldName.JubilacionTotalPacialidad)) Then
                    .JubilacionTotalPacialidad = CType(row(FieldName.JubilacionTotalPacialidad), Decimal)
                End If
                If Not IsDBNull(row(FieldName.JubilacionTotalPagado)) Then
                    .JubilacionTotalPagado = CType(row(FieldName.JubilacionTotalPagado), Decimal)
                End If
                .Localidad = row(FieldName.Localidad).ToString.Trim
                .MetodoPago = row(FieldName.MetodoPago).ToString.Trim
                .Moneda = row(FieldName.Moneda).ToString.Trim
                If Not IsDBNull(row(FieldName.MontoRecursoPropio)) Then
                    .MontoRecursoPropio = CType(row(FieldName.MontoRecursoPropio), Decimal)
                End If
                .Municipio = row(FieldName.Municipio).ToString.Trim
                If Not IsDBNull(row(FieldName.NoControl).ToString.Trim) Then
                    .NoControl = row(FieldName.NoControl).ToString.Trim
                End If
                .NoExterior = row(FieldName.NoExterior).ToString.Trim
                .NoInterior = row(FieldName.NoInterior).ToString.Trim
                If Not IsDBNull(row(FieldName.NumDiasPagados)) Then
                    .NumDiasPagados = CType(row(FieldName.NumDiasPagados), Decimal)
                End If
                .NumEmpleado = row(FieldName.NumEmpleado).ToString.Trim
                .NumSeguridadSocial = row(FieldName.NumSeguridadSocial).ToString.Trim
                .OrigenRecurso = row(FieldName.OrigenRecurso).ToString.Trim
                .OtroPagoClave = row(FieldName.OtroPagoClave).ToString.Trim
                .OtroPagoConcepto = row(FieldName.OtroPagoConcepto).ToString.Trim
                If Not IsDBNull(row(FieldName.OtroPagoImporte)) Then
                    .OtroPagoImporte = CType(row(FieldName.OtroPagoImporte), Decimal)
                End If
                If Not IsDBNull(row(FieldName.OtroPagoSubsidioCausado)) Then
                    .OtroPagoSubsidioCausado = CType(row(FieldName.OtroPagoSubsidioCausado), Decimal)
                End If
                .Pais = row(FieldName.Pais).ToString.Trim
                .PeriodicidadPago = row(FieldName.PeriodicidadPago).ToString.Trim
                If Not IsDBNull(row(FieldName.Procesado)) Then
                    .Procesado = CType(row(FieldName.Procesado), Integer)
                End If
                .Puesto = row(FieldName.Puesto).ToString.Trim
                .RazonSocial = row(FieldName.RazonSocial).ToString.Trim
                .Referencia = row(FieldName.Referencia).ToString.Trim
                .RegistroPatronal = row(FieldName.RegistroPatronal).ToString.Trim
                .RFC = row(FieldName.RFC).ToString.Trim
                .RfcPatronOrigen = row(FieldName.RfcPatronOrigen).ToString.Trim
                .RiesgoPuesto = row(FieldName.RiesgoPuesto).ToString.Trim
                If Not IsDBNull(row(FieldName.SalarioBaseCotApor)) Then
                    .SalarioBaseCotApor = CType(row(FieldName.SalarioBaseCotApor), Decimal)
                End If
                If Not IsDBNull(row(FieldName.SalarioDiarioIntegrado)) Then
                    .SalarioDiarioIntegrado = CType(row(FieldName.SalarioDiarioIntegrado), Decimal)
                End If
                If Not IsDBNull(row(FieldName.SeparacionIngresoAcumulable)) Then
                    .SeparacionIngresoAcumulable = CType(row(FieldName.SeparacionIngresoAcumulable), Decimal)
                End If
                If Not IsDBNull(row(FieldName.SeparacionIngresoNoAcumulable)) Then
                    .SeparacionIngresoNoAcumulable = CType(row(FieldName.SeparacionIngresoNoAcumulable), Decimal)
                End If
                If Not IsDBNull(row(FieldName.SeparacionNumAniosServicio)) Then
                    .SeparacionNumAniosServicio = CType(row(FieldName.SeparacionNumAniosServicio), Integer)
                End If
                If Not IsDBNull(row(FieldName.SeparacionTotalPagado)) Then
                    .SeparacionTotalPagado = CType(row(FieldName.SeparacionTotalPagado), Decimal)
                End If
                If Not IsDBNull(row(FieldName.SeparacionUltimoSueldoMensOrd)) Then
                    .SeparacionUltimoSueldoMensOrd = CType(row(FieldName.SeparacionUltimoSueldoMensOrd), Decimal)
                End If
                .Serie = row(FieldName.Serie).ToString.Trim
                .Series_Folios = row(FieldName.Series_Folios).ToString.Trim
                .Sindicalizado = row(FieldName.Sindicalizado).ToString.Trim
                If Not IsDBNull(row(FieldName.SubPorcentajeTiempo)) Then
                    .SubPorcentajeTiempo = CType(row(FieldName.SubPorcentajeTiempo), Decimal)
                End If
                .SubRFCLabora = row(FieldName.SubRFCLabora).ToString.Trim
                If Not IsDBNull(row(FieldName.Subtotal)) Then
                    .Subtotal = CType(row(FieldName.Subtotal), Decimal)
                End If
                If Not IsDBNull(row(FieldName.Sucursal)) Then
                    .Sucursal = CType(row(FieldName.Sucursal), Integer)
                End If
                .TipoContrato = row(FieldName.TipoContrato).ToString.Trim
                If Not IsDBNull(row(FieldName.TipodeCambio)) Then
                    ' TipodeCambio is converted to Integer as well, with the same rounding of any
                    ' fractional part.
                    .TipodeCambio = CType(row(FieldName.TipodeCambio), Integer)
                End If
                .TipoHorasExtra = row(FieldName.TipoHorasExtra).ToString.Trim
                If Not IsDBNull(row(FieldName.TipoIncapacidad)) Then
                    .TipoIncapacidad = CType(row(FieldName.TipoIncapacidad), Integer)
                End If
                .TipoJornada = row(FieldName.TipoJornada).ToString.Trim
                .TipoMovimiento = row(FieldName.TipoMovimiento).ToString.Trim
                .TipoNomina = row(FieldName.TipoNomina).ToString.Trim
                .TipoOtroPago = row(FieldName.TipoOtroPago).ToString.Trim
                .TipoPercepcion_Deduccion = row(FieldName.TipoPercepcion_Deduccion).ToString.Trim
                .TipoRegimen = row(FieldName.TipoRegimen).ToString.Trim
                If Not IsDBNull(row(FieldName.Total)) Then
                    .Total = CType(row(FieldName.Total), Decimal)
                End If
                .Version = row(FieldName.Version).ToString.Trim
            End With
            Return _Recibo
        Else
            ' Reached only when a Nothing row is passed. FindBy itself passes only rows taken from
            ' a DataTable.
            Throw New Exception("El valor de la fila es incorrecto.")
        End If
    End Function
#End Region

#Region "Update gRecibosSimple"
    ''' <summary>
    ''' Does not just check: it sets IsInGuardata = 1 on every row of the "Simple" table with that
    ''' ClaveNomina, and returns True when at least one row changed. Any exception, from the table
    ''' lookup or from the update, is swallowed and gives False. A False result therefore means
    ''' either that no row matched or that an error occurred.
    ''' </summary>
    Function ChkIfIsInDB(ByVal claveNomina As String) As Boolean
        Try
            Dim _objCLS_bOOK As New CLS_MAESTRA
            _objCLS_bOOK.ConnectionString = _connectionString
            ' The lookup uses BookName plus "Simple", so with the default book it resolves the
            ' table for "gRecibosSimple", not the receipts table used elsewhere.
            _HeaderTableName = _objCLS_bOOK.GetHeaderTableName(BookName & "Simple")
            Return SqlHelper.ExecuteNonQuery(String.Format("Update {0} SET IsInGuardata = 1 WHERE ClaveNomina='{1}'", _HeaderTableName, Replace(claveNomina, "'", "''")), _connectionString) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Recibos de nomina"
    ''' <summary>
    ''' Links a receipt to the ComprobantesLite row with the given UUID and clears the processed
    ''' flag on both sides. The batch runs on the global system connection string, not on this
    ''' instance's ConnectionString.
    ''' </summary>
    Public Sub ActualizarComprobanteIdXUUID(ByVal ClaveNomina As String, ByVal uuid As String)
        Dim _objCLS_bOOK As New CLS_MAESTRA
        _HeaderTableName = _objCLS_bOOK.GetHeaderTableName(BookName)
        Dim _HeadergMaestra As String = _objCLS_bOOK.GetHeaderTableName("gMaestra")
        Dim headerTableNamel As String = _objCLS_bOOK.GetHeaderTableName("ComprobantesLite")
        ' The book id stored in ComprobanteBookId is the one for the ComprobantesLite table. This
        ' pair (book id, row Id) is what FindBy can later filter on.
        Dim bkId_ As Integer = _objCLS_bOOK.GetBookIdbyTableName(headerTableNamel)
        ' Two statements are sent in one call, separated by ";" and a line break. The first sets
        ' Procesado=0, the book id, and ComprobanteId from a subquery on the UUID; that subquery
        ' gives NULL when no row has the UUID. The second sets Procesado=0 on the gMaestra rows
        ' that have the same ClaveNomina and UUID.
        SqlHelper.ExecuteNonQuery(String.Format("Update {0} Set Procesado=0, ComprobanteBookId={2}, ComprobanteId=(select Id from {1} where uuid='{4}')  where ClaveNomina='{3}';", _HeaderTableName, headerTableNamel, bkId_, Replace(ClaveNomina, "'", "''"), Replace(uuid, "'", "''")) &
                        vbNewLine & String.Format("update {0} Set Procesado = 0 where ClaveNomina='{1}' and UUID='{2}'", _HeadergMaestra, Replace(ClaveNomina, "'", "''"), Replace(uuid, "'", "''")),
                        PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Sub

    ''' <summary>
    ''' Resolves the table name through Functions.GetHeaderTableName, not through the CLS_MAESTRA
    ''' instance. It throws when the name comes back empty. It returns True once the batch has run;
    ''' SQL errors from the batch propagate to the caller.
    ''' </summary>
    Public Function CreateIdComprobanteIndex() As Boolean
        Dim _entity As New Facturak.Entity.CLS_gComprobanteInfo

        Dim _objCLS_bOOK As New CLS_MAESTRA
        _objCLS_bOOK.ConnectionString = _connectionString
        _HeaderTableName = Functions.GetHeaderTableName(BookName)

        If Not String.IsNullOrEmpty(_HeaderTableName) Then
            Dim strSql As New StringBuilder
            ' In the same batch, deletes the sysIndexes rows whose TableName equals the receipts
            ' table, then creates a non-unique index named idx_<table>_ComprobanteId on the
            ' ComprobanteId column.
            strSql.AppendLine(String.Format("delete from sysIndexes where TableName='{0}'", _HeaderTableName))

            strSql.AppendLine(String.Format("Create Index [idx_{0}_ComprobanteId] ON {0} ({1})", _HeaderTableName, FieldName.ComprobanteId))
            SqlHelper.ExecuteNonQuery(strSql.ToString(), ConnectionString, 900)
            Return True
        Else
            Throw New Exception(String.Format("No se ha creado la tabla de '{0}'", BookName))
        End If
    End Function


    ''' <summary>
    ''' Same sequence as CreateIdComprobanteIndex, but builds a unique index on ClaveNomina.
    ''' Creation fails if the table already has duplicate ClaveNomina values, and that error
    ''' propagates.
    ''' </summary>
    Public Function CreateClaveNominaIndex() As Boolean
        Dim _objCLS_bOOK As New CLS_MAESTRA
        _objCLS_bOOK.ConnectionString = ConnectionString
        _HeaderTableName = Functions.GetHeaderTableName(BookName)

        If Not String.IsNullOrEmpty(_HeaderTableName) Then
            Dim strSql As New StringBuilder
            strSql.AppendLine(String.Format("delete from sysIndexes where TableName='{0}'", _HeaderTableName))
            strSql.AppendLine(String.Format("Create Unique Index [idx_{0}_ClaveNomina] ON {0} ({1})", _HeaderTableName, FieldName.ClaveNomina))
            SqlHelper.ExecuteNonQuery(strSql.ToString(), ConnectionString, 900)
            Return True
        Else
            Throw New Exception(String.Format("No se ha creado la tabla de '{0}'", BookName))
        End If

    End Function

    ''' <summary>
    ''' Returns the rows from the resolved gMaestra table that match receipts, filtered by the year
    ''' and month of the emission date in the literal gMaestra table. Mes is passed as text and
    ''' placed in quotes with its single quotes doubled.
    ''' </summary>
    Public Function GetRecibosNominas(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim _sqlDt As DataTable
            Dim _objCLS_bOOK As New CLS_MAESTRA

            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestra")
            Dim _headerRecibos = _objCLS_bOOK.GetHeaderTableName(BookName)
            Dim whereCancel As String = String.Empty

            ' The cancelled filter is added to the ON clause of the inner join with g. For an
            ' inner join this removes rows exactly as a WHERE condition would, keeping only rows
            ' whose g.UUID_Canc is NULL.
            If Not GetCancelled Then
                whereCancel = " and g.UUID_Canc is null "
            End If

            ' The derived table m joins the gMaestra header table to the receipts table on
            ' ClaveNomina and adds the receipts' UUID_Canc. m is then joined to gMaestra again on
            ' ClaveNomina and UUID, and DISTINCT drops the duplicates this double join can
            ' produce. String.Format ignores the extra "m.*" arguments that have no placeholder.
            Dim _strSql = String.Concat(String.Empty,
                                        String.Format("select distinct {0} ", "m.*"),
                                        String.Format("from ", "m.*"),
                                        String.Format("(select ", "m.*"),
                                        String.Format("{0}.*, {1}.UUID_Canc from {0} inner join {1} on {0}.CLaveNomina = {1}.ClaveNomina) as m ", _headerGmaestra, _headerRecibos, "m.*"),
                                        String.Format("inner join gMaestra as g on m.ClaveNomina=g.ClaveNomina and m.UUID=g.UUID {0} where year(g.fechaemision)={1} and month(g.fechaemision)= '{2}'",
                                                      whereCancel, Anio, Replace(Mes, "'", "''")))
            ' This method uses the _connectionString field, and the CLS_MAESTRA lookups above run
            ' without a connection string assigned.
            _sqlDt = SqlHelper.ExecuteDatatable(_strSql, _connectionString, 900)
            Return _sqlDt
        Catch ex As Exception
            ' Every failure is rethrown as a plain Exception whose text includes only the original
            ' message.
            Throw New Exception(String.Format("No se han podido obtener los recibos de nómina. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same query as GetRecibosNominas, but filtered on g.FechaFinalPago. Mes is an Integer here,
    ''' so it needs no quote escaping even though it sits inside quotes.
    ''' </summary>
    Public Function GetRecibosNominasByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim _objCLS_bOOK As New CLS_MAESTRA
            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestra")
            Dim _headerRecibos = _objCLS_bOOK.GetHeaderTableName(BookName)

            Dim whereCancel As String = String.Empty

            If Not GetCancelled Then
                whereCancel = " and g.UUID_Canc is null "
            End If

            Dim _strSql = String.Concat(String.Empty,
                                        String.Format("select distinct {0} ", "m.*"),
                                        String.Format("from ", "m.*"),
                                        String.Format("(select ", "m.*"),
                                        String.Format("{0}.*, {1}.UUID_Canc from {0} inner join {1} on {0}.CLaveNomina = {1}.ClaveNomina) as m ", _headerGmaestra, _headerRecibos, "m.*"),
                                        String.Format("inner join gMaestra as g on m.ClaveNomina=g.ClaveNomina and m.UUID=g.UUID {0} where year(g.FechaFinalPago)={1} and month(g.FechaFinalPago)= '{2}'",
                                                      whereCancel, Anio, Mes))
            Return SqlHelper.ExecuteDatatable(_strSql, _connectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los recibos de nómina. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The year, employee number and RFC are required filters on g.ReceptorNumEmpleado and
    ''' g.ReceptorRFC, matched exactly. The month filter is added only when Mes is non-empty, so Mes
    ''' = "" returns the whole year. Both text values have their single quotes doubled.
    ''' </summary>
    Public Function GetRecibosNominasByNumEmpleadoAndRFC(Anio As Integer, NumEmpleado As String, RFC As String, Optional GetCancelled As Boolean = True, Optional Mes As String = "") As DataTable
        Try
            Dim _objCLS_bOOK As New CLS_MAESTRA
            _objCLS_bOOK.ConnectionString = ConnectionString
            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestra")
            Dim _headerRecibos = _objCLS_bOOK.GetHeaderTableName(BookName)

            Dim whereCancel As String = String.Empty
            Dim whereMes As String = String.Empty

            If Not GetCancelled Then
                whereCancel = " and g.UUID_Canc is null "
            End If

            If Not String.IsNullOrEmpty(Mes) Then
                whereMes = String.Format(" and month(g.fechaemision)= '{0}' ", Replace(Mes, "'", "''"))
            End If

            Dim _strSql = String.Concat(String.Empty,
                                        String.Format("select distinct {0} ", "m.*"),
                                        String.Format("from ", "m.*"),
                                        String.Format("(select ", "m.*"),
                                        String.Format("{0}.*, {1}.UUID_Canc from {0} inner join {1} on {0}.CLaveNomina = {1}.ClaveNomina) as m ", _headerGmaestra, _headerRecibos, "m.*"),
                                        String.Format("inner join gMaestra as g on m.ClaveNomina=g.ClaveNomina and m.UUID=g.UUID {0} where year(g.fechaemision)={1} {2} and g.ReceptorNumEmpleado='{3}' and g.ReceptorRFC='{4}';",
                                                      whereCancel, Anio, whereMes, Replace(NumEmpleado, "'", "''"), Replace(RFC, "'", "''")))
            Return SqlHelper.ExecuteDatatable(_strSql, _connectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los recibos de nómina. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Works like GetRecibosNominas but against the gMaestraSAT tables. It adds UUID_Canc again,
    ''' plus two constant text columns, Total_TP and Total_TE, both '0'. A failure while writing the
    ''' query file is caught and reported the same way as a failed query.
    ''' </summary>
    Public Function GetRecibosNominasSAT(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim _objCLS_bOOK As New CLS_MAESTRA
            Dim _headerGmaestraSAT = _objCLS_bOOK.GetHeaderTableName("gMaestraSAT")
            Dim _headerRecibos = _objCLS_bOOK.GetHeaderTableName(BookName)
            Dim whereCancel As String = String.Empty

            If Not GetCancelled Then
                whereCancel = " and g.UUID_Canc is null "
            End If

            Dim _strSql As String = String.Empty
            _strSql &= String.Format("select distinct {0}, ", "m.*")
            _strSql &= String.Format("m.UUID_Canc, '0' as Total_TP, '0' as Total_TE ", "m.*")
            _strSql &= String.Format("from (", "m.*")
            _strSql &= String.Format("select {0}.*, {1}.UUID_Canc from {0} inner join {1} on {0}.CLaveNomina = {1}.ClaveNomina) as m ", _headerGmaestraSAT, _headerRecibos, "m.*")
            _strSql &= String.Format("inner join gMaestraSAT as g on m.ClaveNomina=g.ClaveNomina and m.UUID=g.UUID {0} where year(g.fechaemision)={1} and month(g.fechaemision)= '{2}'", whereCancel, Anio, Replace(Mes, "'", "''"))

            ' Writes the finished query text to RecibosNominasSAT.sql through CLS_FileAccess
            ' before running it, so the file holds the most recent query this method built.
            CLS_FileAccess.WriteTextFile("RecibosNominasSAT.sql", _strSql)
            Return SqlHelper.ExecuteDatatable(_strSql, ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los recibos de nómina. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' SAT version of GetRecibosNominasByFechaPago. It filters on g.FechaFinalPago with an Integer
    ''' month and does not write the query to a file.
    ''' </summary>
    Public Function GetRecibosNominasSATByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim _objCLS_bOOK As New CLS_MAESTRA
            Dim _headerGmaestraSAT = _objCLS_bOOK.GetHeaderTableName("gMaestraSAT")
            Dim _headerRecibos = _objCLS_bOOK.GetHeaderTableName(BookName)
            Dim whereCancel As String = String.Empty

            If Not GetCancelled Then
                whereCancel = " and g.UUID_Canc is null "
            End If

            Dim _strSql As String = String.Empty
            _strSql &= String.Format("select distinct {0}, ", "m.*")
            _strSql &= String.Format("m.UUID_Canc, '0' as Total_TP, '0' as Total_TE ", "m.*")
            _strSql &= String.Format("from (", "m.*")
            _strSql &= String.Format("select {0}.*, {1}.UUID_Canc from {0} inner join {1} on {0}.CLaveNomina = {1}.ClaveNomina) as m ", _headerGmaestraSAT, _headerRecibos, "m.*")
            _strSql &= String.Format("inner join gMaestraSAT as g on m.ClaveNomina=g.ClaveNomina and m.UUID=g.UUID {0} where year(g.FechaFinalPago)={1} and month(g.FechaFinalPago)= '{2}'", whereCancel, Anio, Mes)
            Return SqlHelper.ExecuteDatatable(_strSql, ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los recibos de nómina. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the UUID table is Nothing or empty. Otherwise it builds an IN list from
    ''' the first column of each row, whatever that column is named. For example, rows "A" and "B"
    ''' give 'A', 'B'. It then returns all gMaestra rows whose uuid is in the list.
    ''' </summary>
    Public Function GetXMLgMaestra(UUIDs As DataTable) As DataTable
        Try
            If UUIDs Is Nothing OrElse UUIDs.Rows.Count <= 0 Then
                Return Nothing
            End If

            Dim strLista As String = String.Empty

            ' Only column 0 is read, and each value has its single quotes doubled before quoting.
            ' The first item has no leading comma.
            For Each rwUUID As DataRow In UUIDs.Rows
                If String.IsNullOrEmpty(strLista) Then
                    strLista &= String.Format("'{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                Else
                    strLista &= String.Format(", '{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                End If
            Next

            If String.IsNullOrEmpty(strLista) Then
                Return Nothing
            End If

            Dim _objCLS_bOOK As New CLS_MAESTRA
            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestra")
            ' The gMaestra table name is resolved without assigning a connection string to
            ' CLS_MAESTRA, while the query itself runs on this instance's ConnectionString.
            Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where uuid in ({1})", _headerGmaestra, strLista), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los Datos del Maestro. Detalles: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as GetXMLgMaestra, except that CLS_MAESTRA is given this instance's connection string
    ''' before it resolves the gMaestra table name.
    ''' </summary>
    Public Function GetXMLgMaestraForKiosko(UUIDs As DataTable) As DataTable
        Try
            If UUIDs Is Nothing OrElse UUIDs.Rows.Count <= 0 Then
                Return Nothing
            End If

            Dim strLista As String = String.Empty

            For Each rwUUID As DataRow In UUIDs.Rows
                If String.IsNullOrEmpty(strLista) Then
                    strLista &= String.Format("'{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                Else
                    strLista &= String.Format(", '{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                End If
            Next

            If String.IsNullOrEmpty(strLista) Then
                Return Nothing
            End If

            Dim _objCLS_bOOK As New CLS_MAESTRA
            _objCLS_bOOK.ConnectionString = ConnectionString
            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestra")
            Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where uuid in ({1})", _headerGmaestra, strLista), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los Datos del Maestro. Detalles: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Same UUID list building as GetXMLgMaestra, but reads the table resolved for gMaestraSAT.
    ''' </summary>
    Public Function GetXMLgMaestraSAT(UUIDs As DataTable) As DataTable
        Try
            If UUIDs Is Nothing OrElse UUIDs.Rows.Count <= 0 Then
                Return Nothing
            End If

            Dim strLista As String = String.Empty

            For Each rwUUID As DataRow In UUIDs.Rows
                If String.IsNullOrEmpty(strLista) Then
                    strLista &= String.Format("'{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                Else
                    strLista &= String.Format(", '{0}'", Replace(rwUUID(0).ToString, "'", "''"))
                End If
            Next

            If String.IsNullOrEmpty(strLista) Then
                Return Nothing
            End If

            Dim _objCLS_bOOK As New CLS_MAESTRA
            Dim _headerGmaestra = _objCLS_bOOK.GetHeaderTableName("gMaestraSAT")
            Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where uuid in ({1})", _headerGmaestra, strLista), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No se han podido obtener los Datos del Maestro. Detalles: {0}", ex.Message))
        End Try
    End Function
#End Region

End Class
End Namespace
