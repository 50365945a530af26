' Fills one payroll receipt DataRow from a parsed CFDI comprobante and its payroll entity, with
' one overload for cfdv2_2 with the older NominaEntity and one for cfdv3_2 with the Nomina12
' entity. Each overload writes header, receptor address and payroll columns keyed by FieldName
' into the row it receives, and returns that same row. Dates before year 1753 are replaced with 1
' January 1754. After those columns are written, a ClaveNomina key is built by reading RFC,
' employee number and concept back out of the row and passing them to one of the key builders at
' the end. All three key builders produce the same dash-separated format.
Imports LORVAVEX.MINETRA.Data
Imports LORVAVEX.MINETRA.Logic
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business
    Partial Public Class CLS_ReciboBAL

#Region "Variables y Constantes"
        Private _DatabaseName As String

        Private _SqlCommand As CLS_SqlCommandWithTransaction
        Private _facturakDAL As Satelites.Facturak.Data.CLS_ReciboDAL
#End Region

#Region "Properties"

#End Region

#Region "Metodos Generados"

        ''' <summary>
        ''' Handles the cfdv2_2 comprobante. It reads xmlData.Receptor, its Domicilio and
        ''' Conceptos(0) without checks, so a missing receptor, address or concept list raises an
        ''' exception instead of producing DBNull columns.
        ''' </summary>
        Private Function Write_RowS(ByVal xmlData As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante, _
                                    ByVal nominaEntity As CFDLib.Entities.NominaEntity, _
                                    ByVal dtrow As System.Data.DataRow, _
                                    clavenom As String) As DataRow

            ' VB's + on two strings concatenates, so serie "A" and folio "123" give "A123".
            dtrow(FieldName.Series_Folios) = xmlData.serie + xmlData.folio
            dtrow(FieldName.Folio) = xmlData.folio
            dtrow(FieldName.Serie) = xmlData.serie
            ' Sucursal is fixed at 1 in both overloads, whatever the comprobante holds.
            dtrow(FieldName.Sucursal) = 1
            dtrow(FieldName.Moneda) = xmlData.Moneda
            ' Comparing with Nothing tests against the type's default value, an empty string or
            ' zero. IIf evaluates both branches and returns Object, so a default exchange rate is
            ' stored as DBNull.
            dtrow(FieldName.TipodeCambio) = IIf(xmlData.TipoCambio = Nothing, DBNull.Value, xmlData.TipoCambio)
            dtrow(FieldName.NoControl) = DBNull.Value
            dtrow(FieldName.MetodoPago) = xmlData.metodoDePago
            dtrow(FieldName.CondicionesDePago) = xmlData.condicionesDePago
            dtrow(FieldName.FormaPago) = xmlData.formaDePago
            dtrow(FieldName.RFC) = xmlData.Receptor.rfc
            dtrow(FieldName.RazonSocial) = xmlData.Receptor.nombre
            dtrow(FieldName.Calle) = xmlData.Receptor.Domicilio.calle
            dtrow(FieldName.NoExterior) = xmlData.Receptor.Domicilio.noExterior
            dtrow(FieldName.NoInterior) = xmlData.Receptor.Domicilio.noInterior
            dtrow(FieldName.Referencia) = xmlData.Receptor.Domicilio.referencia
            dtrow(FieldName.Colonia) = xmlData.Receptor.Domicilio.colonia
            dtrow(FieldName.Localidad) = xmlData.Receptor.Domicilio.localidad
            dtrow(FieldName.Municipio) = xmlData.Receptor.Domicilio.municipio
            dtrow(FieldName.Estado) = xmlData.Receptor.Domicilio.estado
            dtrow(FieldName.Pais) = xmlData.Receptor.Domicilio.pais
            dtrow(FieldName.CodigoPostal) = xmlData.Receptor.Domicilio.codigoPostal
            dtrow(FieldName.Email) = DBNull.Value
            ' Val parses the leading numeric text with '.' as the decimal separator, so "1500.50"
            ' becomes 1500.5. Text that does not start with a number becomes 0 without throwing.
            dtrow(FieldName.Subtotal) = Val(xmlData.subTotal)
            dtrow(FieldName.IVAImporte) = DBNull.Value
            dtrow(FieldName.ErrorMessage) = DBNull.Value
            dtrow(FieldName.Total) = Val(xmlData.total)

            ' Only the first concept's description is kept. It also becomes the last segment of
            ' ClaveNomina below, so the row must have this column set before the key is built.
            dtrow(FieldName.ConceptoPago) = xmlData.Conceptos(0).descripcion

            dtrow(FieldName.RegistroPatronal) = nominaEntity.RegistroPatronal
            dtrow(FieldName.NumEmpleado) = nominaEntity.NumEmpleado
            dtrow(FieldName.CURP) = nominaEntity.Curp

            dtrow(FieldName.TipoRegimen) = nominaEntity.TipoRegimen
            dtrow(FieldName.NumSeguridadSocial) = nominaEntity.NumSeguridadSocial
            ' A default DateTime has year 1, and SQL Server's datetime type cannot store years
            ' before 1753. Such dates are therefore written as 1754-01-01, and real dates pass
            ' through unchanged. The same rule is used for every date column in both overloads.
            dtrow(FieldName.FechaPago) = IIf(nominaEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaPago)
            dtrow(FieldName.FechaInicialPago) = IIf(nominaEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaInicialPago)
            dtrow(FieldName.FechaFinalPago) = IIf(nominaEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaFinalPago)
            dtrow(FieldName.NumDiasPagados) = nominaEntity.NumDiasPagados
            dtrow(FieldName.Departamento) = nominaEntity.Departamento

            dtrow(FieldName.CLABE) = nominaEntity.Clabe
            dtrow(FieldName.Banco) = nominaEntity.Banco
            dtrow(FieldName.FechaInicioRelLaboral) = IIf(nominaEntity.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaInicioRelLaboral)
            dtrow(FieldName.Antiguedad) = nominaEntity.Antiguedad
            dtrow(FieldName.Puesto) = nominaEntity.Puesto
            dtrow(FieldName.TipoContrato) = nominaEntity.TipoContrato
            dtrow(FieldName.TipoJornada) = nominaEntity.TipoJornada
            dtrow(FieldName.PeriodicidadPago) = nominaEntity.PeriodicidadPago

            ' The key uses the raw entity dates, not the clamped values stored above, so a default
            ' date still formats as "010101". The clavenom argument lands in the UUID slot and the
            ' concept description lands in the TipoNomina slot of the builder.
            dtrow(FieldName.ClaveNomina) = CreateClavenomina(dtrow(FieldName.RFC), _
                                                             dtrow(FieldName.NumEmpleado), _
                                                             nominaEntity.FechaInicialPago, _
                                                             nominaEntity.FechaFinalPago, _
                                                             dtrow(FieldName.ConceptoPago), _
                                                             clavenom)

            ' The entity property name SalarioBaseCotApoor is used as it stands.
            dtrow(FieldName.SalarioBaseCotApor) = nominaEntity.SalarioBaseCotApoor
            dtrow(FieldName.RiesgoPuesto) = nominaEntity.RiesgoPuesto
            dtrow(FieldName.SalarioDiarioIntegrado) = nominaEntity.SalarioDiarioIntegrado

            ' The overtime and disability columns are never filled from the entity. This overload
            ' always leaves them DBNull.
            dtrow(FieldName.DiasHorasExtra) = DBNull.Value
            dtrow(FieldName.HorasExtra) = DBNull.Value
            dtrow(FieldName.ImportePagadoHorasExtra) = DBNull.Value

            dtrow(FieldName.HorasExtra) = DBNull.Value
            dtrow(FieldName.TipoHorasExtra) = DBNull.Value
            dtrow(FieldName.DescuentoIncapacidad) = DBNull.Value
            dtrow(FieldName.DiasIncapacidad) = DBNull.Value
            dtrow(FieldName.TipoIncapacidad) = DBNull.Value

            Return dtrow
        End Function

        ''' <summary>
        ''' Handles cfdv3_2 with Nomina 1.2. Payroll columns are written first, then the emisor and
        ''' receptor blocks, then the comprobante header. ClaveNomina comes last because it reads
        ''' RFC, NumEmpleado and ConceptoPago back from the row. Subtotal and Total come from the
        ''' payroll totals, not from the comprobante.
        ''' </summary>
        Private Function Write_RowS(ByVal xmlData As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante, _
                                                                                    ByVal nominaEntity As CFDLib.Entities.Complementos.Nomina12.NominaEntity, _
                                                                                    ByVal dtrow As System.Data.DataRow, _
                                                                                    clavenom As String) As DataRow
            dtrow(FieldName.Version) = nominaEntity.Version
            dtrow(FieldName.TipoNomina) = nominaEntity.TipoNomina
            ' This uses the same clamp as the 2.2 overload, so a payroll date of year 1 is stored
            ' as 1754-01-01.
            dtrow(FieldName.FechaPago) = IIf(nominaEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaPago)
            dtrow(FieldName.FechaInicialPago) = IIf(nominaEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaInicialPago)
            dtrow(FieldName.FechaFinalPago) = IIf(nominaEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.FechaFinalPago)
            dtrow(FieldName.NumDiasPagados) = nominaEntity.NumDiasPagados

            ' Emisor Nomina
            If nominaEntity.Emisor Is Nothing Then
                ' Without an Emisor node, all five emisor columns are set explicitly to DBNull, so
                ' no value from an earlier use of the row survives.
                dtrow(FieldName.EmisorCurp) = DBNull.Value
                dtrow(FieldName.RegistroPatronal) = DBNull.Value
                dtrow(FieldName.RfcPatronOrigen) = DBNull.Value
                dtrow(FieldName.OrigenRecurso) = DBNull.Value
                dtrow(FieldName.MontoRecursoPropio) = DBNull.Value
            Else
                ' An empty or Nothing string becomes DBNull, so the column never holds an empty
                ' string.
                dtrow(FieldName.EmisorCurp) = IIf(nominaEntity.Emisor.Curp = Nothing, DBNull.Value, nominaEntity.Emisor.Curp)

                dtrow(FieldName.RegistroPatronal) = IIf(nominaEntity.Emisor.RegistroPatronal = Nothing, DBNull.Value, nominaEntity.Emisor.RegistroPatronal)
                dtrow(FieldName.RfcPatronOrigen) = IIf(nominaEntity.Emisor.RfcPatronOrigen = Nothing, DBNull.Value, nominaEntity.Emisor.RfcPatronOrigen)
                ' EntidadSNCF is optional inside the emisor. Its two columns are DBNull when it is
                ' absent.
                If nominaEntity.Emisor.EntidadSNCF IsNot Nothing Then
                    dtrow(FieldName.OrigenRecurso) = IIf(nominaEntity.Emisor.EntidadSNCF.OrigenRecurso = Nothing, DBNull.Value, nominaEntity.Emisor.EntidadSNCF.OrigenRecurso)
                    ' A zero amount is stored as DBNull, so an explicit 0 cannot be told apart
                    ' from a missing amount.
                    dtrow(FieldName.MontoRecursoPropio) = IIf(nominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio = 0, DBNull.Value, nominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio)
                Else
                    dtrow(FieldName.OrigenRecurso) = DBNull.Value
                    dtrow(FieldName.MontoRecursoPropio) = DBNull.Value
                End If
            End If
            ' Receptor Nomina
            If nominaEntity.Receptor IsNot Nothing Then
                ' Each receptor value that equals its type's default is stored as DBNull. For
                ' numeric fields, a value of zero is also stored as DBNull.
                dtrow(FieldName.CURP) = IIf(nominaEntity.Receptor.Curp = Nothing, DBNull.Value, nominaEntity.Receptor.Curp)
                dtrow(FieldName.NumSeguridadSocial) = IIf(nominaEntity.Receptor.NumSeguridadSocial = Nothing, DBNull.Value, nominaEntity.Receptor.NumSeguridadSocial)
                ' The start date of employment is clamped to 1754-01-01 here, but it becomes
                ' DBNull in the branch without a receptor.
                dtrow(FieldName.FechaInicioRelLaboral) = IIf(nominaEntity.Receptor.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), nominaEntity.Receptor.FechaInicioRelLaboral)
                ' The entity property Antigüedad, spelled with the diaeresis, feeds the Antiguedad
                ' column.
                dtrow(FieldName.Antiguedad) = IIf(nominaEntity.Receptor.Antigüedad = Nothing, DBNull.Value, nominaEntity.Receptor.Antigüedad)
                dtrow(FieldName.TipoContrato) = IIf(nominaEntity.Receptor.TipoContrato = Nothing, DBNull.Value, nominaEntity.Receptor.TipoContrato)
                dtrow(FieldName.Sindicalizado) = IIf(nominaEntity.Receptor.Sindicalizado = Nothing, DBNull.Value, nominaEntity.Receptor.Sindicalizado)
                dtrow(FieldName.TipoJornada) = IIf(nominaEntity.Receptor.TipoJornada = Nothing, DBNull.Value, nominaEntity.Receptor.TipoJornada)
                dtrow(FieldName.TipoRegimen) = IIf(nominaEntity.Receptor.TipoRegimen = Nothing, DBNull.Value, nominaEntity.Receptor.TipoRegimen)
                dtrow(FieldName.NumEmpleado) = IIf(nominaEntity.Receptor.NumEmpleado = Nothing, DBNull.Value, nominaEntity.Receptor.NumEmpleado)
                dtrow(FieldName.Departamento) = IIf(nominaEntity.Receptor.Departamento = Nothing, DBNull.Value, nominaEntity.Receptor.Departamento)
                ' Puesto is the only receptor value passed through
                ' LORVAVEX.EVRERA.Funciones.sqlEscape before it is stored. The escaped text is
                ' what ends up in the row.
                dtrow(FieldName.Puesto) = IIf(nominaEntity.Receptor.Puesto = Nothing, DBNull.Value, LORVAVEX.EVRERA.Funciones.sqlEscape(nominaEntity.Receptor.Puesto))
                dtrow(FieldName.RiesgoPuesto) = IIf(nominaEntity.Receptor.RiesgoPuesto = Nothing, DBNull.Value, nominaEntity.Receptor.RiesgoPuesto)
                dtrow(FieldName.PeriodicidadPago) = IIf(nominaEntity.Receptor.PeriodicidadPago = Nothing, DBNull.Value, nominaEntity.Receptor.PeriodicidadPago)
                dtrow(FieldName.Banco) = IIf(nominaEntity.Receptor.Banco = Nothing, DBNull.Value, nominaEntity.Receptor.Banco)
                dtrow(FieldName.CuentaBancaria) = IIf(nominaEntity.Receptor.CuentaBancaria = Nothing, DBNull.Value, nominaEntity.Receptor.CuentaBancaria)
                dtrow(FieldName.SalarioBaseCotApor) = IIf(nominaEntity.Receptor.SalarioBaseCotApor = Nothing, DBNull.Value, nominaEntity.Receptor.SalarioBaseCotApor)
                dtrow(FieldName.SalarioDiarioIntegrado) = IIf(nominaEntity.Receptor.SalarioDiarioIntegrado = Nothing, DBNull.Value, nominaEntity.Receptor.SalarioDiarioIntegrado)
                dtrow(FieldName.ClaveEntFed) = IIf(nominaEntity.Receptor.ClaveEntFed = Nothing, DBNull.Value, nominaEntity.Receptor.ClaveEntFed)
            Else
                ' This branch also clears SubRFCLabora and SubPorcentajeTiempo. The receptor
                ' branch above never writes those two columns, so with a receptor present they
                ' keep whatever the row already held.
                dtrow(FieldName.CURP) = DBNull.Value
                dtrow(FieldName.NumSeguridadSocial) = DBNull.Value
                dtrow(FieldName.FechaInicioRelLaboral) = DBNull.Value
                dtrow(FieldName.Antiguedad) = DBNull.Value
                dtrow(FieldName.TipoContrato) = DBNull.Value
                dtrow(FieldName.Sindicalizado) = DBNull.Value
                dtrow(FieldName.TipoJornada) = DBNull.Value
                dtrow(FieldName.TipoRegimen) = DBNull.Value
                dtrow(FieldName.NumEmpleado) = DBNull.Value
                dtrow(FieldName.Departamento) = DBNull.Value
                dtrow(FieldName.Puesto) = DBNull.Value
                dtrow(FieldName.RiesgoPuesto) = DBNull.Value
                dtrow(FieldName.PeriodicidadPago) = DBNull.Value
                dtrow(FieldName.Banco) = DBNull.Value
                dtrow(FieldName.CuentaBancaria) = DBNull.Value
                dtrow(FieldName.SalarioBaseCotApor) = DBNull.Value
                dtrow(FieldName.SalarioDiarioIntegrado) = DBNull.Value
                dtrow(FieldName.ClaveEntFed) = DBNull.Value
                dtrow(FieldName.SubRFCLabora) = DBNull.Value
                dtrow(FieldName.SubPorcentajeTiempo) = DBNull.Value
            End If

            ' The & operator treats Nothing as an empty string, so a missing serie gives just the
            ' folio.
            dtrow(FieldName.Series_Folios) = xmlData.serie & xmlData.folio
            dtrow(FieldName.Folio) = xmlData.folio
            dtrow(FieldName.Serie) = xmlData.serie
            dtrow(FieldName.Sucursal) = 1
            dtrow(FieldName.Moneda) = xmlData.Moneda
            dtrow(FieldName.TipodeCambio) = IIf(xmlData.TipoCambio = Nothing, DBNull.Value, xmlData.TipoCambio)
            dtrow(FieldName.NoControl) = DBNull.Value
            dtrow(FieldName.MetodoPago) = xmlData.metodoDePago
            dtrow(FieldName.CondicionesDePago) = xmlData.condicionesDePago
            dtrow(FieldName.FormaPago) = xmlData.formaDePago
            ' The comprobante's Receptor and Domicilio are read without null checks, unlike the
            ' payroll emisor and receptor above.
            dtrow(FieldName.RFC) = xmlData.Receptor.rfc
            dtrow(FieldName.RazonSocial) = xmlData.Receptor.nombre
            dtrow(FieldName.Calle) = xmlData.Receptor.Domicilio.calle
            dtrow(FieldName.NoExterior) = xmlData.Receptor.Domicilio.noExterior
            dtrow(FieldName.NoInterior) = xmlData.Receptor.Domicilio.noInterior
            dtrow(FieldName.Referencia) = xmlData.Receptor.Domicilio.referencia
            dtrow(FieldName.Colonia) = xmlData.Receptor.Domicilio.colonia
            dtrow(FieldName.Localidad) = xmlData.Receptor.Domicilio.localidad
            dtrow(FieldName.Municipio) = xmlData.Receptor.Domicilio.municipio
            dtrow(FieldName.Estado) = xmlData.Receptor.Domicilio.estado
            dtrow(FieldName.Pais) = xmlData.Receptor.Domicilio.pais
            dtrow(FieldName.CodigoPostal) = xmlData.Receptor.Domicilio.codigoPostal
            dtrow(FieldName.Email) = DBNull.Value
            ' Example: perceptions of 10000 plus other payments of 500 give a subtotal of 10500.
            ' With deductions of 1200, the Total below is 10500 - 1200 = 9300.
            dtrow(FieldName.Subtotal) = nominaEntity.TotalPercepciones + nominaEntity.TotalOtrosPagos
            dtrow(FieldName.IVAImporte) = DBNull.Value
            dtrow(FieldName.ErrorMessage) = DBNull.Value
            dtrow(FieldName.Total) = (nominaEntity.TotalPercepciones + nominaEntity.TotalOtrosPagos) - nominaEntity.TotalDeducciones

            ' Conceptos(0) must exist, and its description becomes the last key segment.
            dtrow(FieldName.ConceptoPago) = xmlData.Conceptos(0).descripcion

            ' Values are read back from the row and trimmed. When there is no receptor,
            ' NumEmpleado is DBNull, whose ToString gives "", so the key gets an empty segment
            ' such as "ABC123--010317-150317-...". The dates passed are the unclamped entity
            ' values.
            dtrow(FieldName.ClaveNomina) = CreateClavenominaWithUUID(
                                                             dtrow(FieldName.RFC).ToString().Trim(), _
                                                             dtrow(FieldName.NumEmpleado).ToString().Trim(), _
                                                             nominaEntity.FechaInicialPago, _
                                                             nominaEntity.FechaFinalPago, _
                                                             dtrow(FieldName.ConceptoPago).ToString().Trim(), _
                                                             clavenom)

            ' As in the 2.2 overload, the overtime and disability columns always end up DBNull.
            dtrow(FieldName.DiasHorasExtra) = DBNull.Value
            dtrow(FieldName.HorasExtra) = DBNull.Value
            dtrow(FieldName.ImportePagadoHorasExtra) = DBNull.Value

            dtrow(FieldName.HorasExtra) = DBNull.Value
            dtrow(FieldName.TipoHorasExtra) = DBNull.Value
            dtrow(FieldName.DescuentoIncapacidad) = DBNull.Value
            dtrow(FieldName.DiasIncapacidad) = DBNull.Value
            dtrow(FieldName.TipoIncapacidad) = DBNull.Value

            Return dtrow
        End Function

        ''' <summary>
        ''' Builds RFC-NumEmpleado-start-end-UUID-TipoNomina. Dates are formatted ddMMyy, dashes are
        ''' removed from UUID, and dots are removed from TipoNomina. UUID must not be Nothing,
        ''' because Replace is called on it directly.
        ''' </summary>
        Private Function CreateClavenomina(ByVal RFC As String, _
                                               ByVal NumEmpleado As String, _
                                               ByVal FechaInicial As DateTime, _
                                               ByVal FechaFin As DateTime, _
                                               ByVal TipoNomina As String, _
                                               ByVal UUID As String) As String

            ' A Nothing TipoNomina becomes an empty string, which leaves the key with a trailing
            ' dash.
            If Not String.IsNullOrEmpty(TipoNomina) Then
                TipoNomina = TipoNomina.ToString.Replace(".", String.Empty)
            Else
                TipoNomina = String.Empty
            End If

            ' Example: RFC "ABC123", employee "15", 1 Mar 2017 to 15 Mar 2017, UUID "ab-cd" and
            ' TipoNomina "Pago." give "ABC123-15-010317-150317-abcd-Pago". A Nothing RFC or
            ' NumEmpleado formats as an empty segment.
            Return String.Format("{0}-{1}-{2}-{3}-{4}-{5}", RFC, NumEmpleado, FechaInicial.ToString("ddMMyy"), FechaFin.ToString("ddMMyy"), UUID.Replace("-", String.Empty), TipoNomina)

        End Function


        ''' <summary>
        ''' This public builder has the same body as CreateClavenomina, so both return identical
        ''' keys for identical arguments.
        ''' </summary>
        Public Function CreateClavenomina12(ByVal RFC As String, _
                                                ByVal NumEmpleado As String, _
                                                ByVal FechaInicial As DateTime, _
                                                ByVal FechaFin As DateTime, _
                                                ByVal TipoNomina As String, _
                                                ByVal UUID As String) As String

            ' Only dots are stripped. Spaces and dashes inside TipoNomina stay, so the dash count
            ' alone cannot split the key back into its parts.
            If Not String.IsNullOrEmpty(TipoNomina) Then
                TipoNomina = TipoNomina.ToString.Replace(".", String.Empty)
            Else
                TipoNomina = String.Empty
            End If


            Return String.Format("{0}-{1}-{2}-{3}-{4}-{5}", RFC, NumEmpleado, FechaInicial.ToString("ddMMyy"), FechaFin.ToString("ddMMyy"), UUID.Replace("-", String.Empty), TipoNomina)

        End Function

        ''' <summary>
        ''' The cfdv3_2 overload calls this builder. Its output format matches the other two
        ''' builders exactly.
        ''' </summary>
        Public Function CreateClavenominaWithUUID(ByVal RFC As String, _
                                                ByVal NumEmpleado As String, _
                                                ByVal FechaInicial As DateTime, _
                                                ByVal FechaFin As DateTime, _
                                                ByVal TipoNomina As String, _
                                                ByVal UUID As String) As String

            ' The empty and Nothing cases are handled the same way as in the other two builders,
            ' so the six-segment shape is kept.
            If Not String.IsNullOrEmpty(TipoNomina) Then
                TipoNomina = TipoNomina.ToString.Replace(".", String.Empty)
            Else
                TipoNomina = String.Empty
            End If

            ' The years are formatted with two digits, so periods a century apart produce the same
            ' date segments.
            Return String.Format("{0}-{1}-{2}-{3}-{4}-{5}", RFC, NumEmpleado, FechaInicial.ToString("ddMMyy"), FechaFin.ToString("ddMMyy"), UUID.Replace("-", String.Empty), TipoNomina)

        End Function

#End Region

#Region "Funciones Personalizadas"

#End Region

    End Class
End Namespace
