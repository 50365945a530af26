' Fills one payroll receipt DataRow from a parsed payroll complement (NominaEntity) and the
' invoice (Comprobante) that carries it, and builds that complement from an XML file.
' GetNomina12ObjectV3_3 loads the file into a DataSet and hands it to CreateNomina12Object3_3.
' ChargeReciboRegColumns maps an entity of that type, field by field, onto the row's columns.
' Missing parent objects turn their columns into DBNull. Several address, overtime and incapacity
' columns get a fixed message text instead of data.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports MinetraCore.Base
Imports CFDLib.Entities.Complementos.Nomina12.Enums
Imports CFDLib.Entities.Complementos.Nomina12
Imports CFDLib.Entities.Complementos
Imports CFDLib

Namespace Business
Partial Public Class CLS_ReciboBAL

    Dim sNombreRegla As String

    Dim sqlcmd As CLS_SqlCommandWithTransaction
    ''' <summary>
    ''' Writes into the row it is given and returns that same row, so the caller's DataRow is
    ''' changed in place. Throughout, "x = Nothing" in VB is true for a Nothing or empty string and
    ''' for a zero number, so empty text and zero amounts are stored as DBNull rather than as "" or
    ''' 0.
    ''' </summary>
    Private Function ChargeReciboRegColumns(ByVal f As EntityObjects.cfdv3_3.Comprobante, ByVal NominaEntity As NominaEntity,
                                ByVal dataRow As DataRow, ByVal CveNomina As String) As DataRow

        dataRow(FieldName.Version) = NominaEntity.Version
        dataRow(FieldName.TipoNomina) = NominaEntity.TipoNomina
        ' Years before 1753 fall outside the SQL Server datetime range, and an unset DateTime
        ' (year 1) would be among them, so such dates are replaced with 1 January 1754 here.
        dataRow(FieldName.FechaPago) = IIf(NominaEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), NominaEntity.FechaPago)
        dataRow(FieldName.FechaInicialPago) = IIf(NominaEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), NominaEntity.FechaInicialPago)
        dataRow(FieldName.FechaFinalPago) = IIf(NominaEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), NominaEntity.FechaFinalPago)
        dataRow(FieldName.NumDiasPagados) = NominaEntity.NumDiasPagados

        ' Without an Emisor, all five issuer columns become DBNull. With an Emisor but no
        ' EntidadSNCF, only the two resource columns are nulled and the other three keep their
        ' mapped values.
        If Not NominaEntity.Emisor Is Nothing Then
            dataRow(FieldName.EmisorCurp) = IIf(NominaEntity.Emisor.Curp = Nothing, DBNull.Value, NominaEntity.Emisor.Curp)
            dataRow(FieldName.RegistroPatronal) = IIf(NominaEntity.Emisor.RegistroPatronal = Nothing, DBNull.Value, NominaEntity.Emisor.RegistroPatronal)
            dataRow(FieldName.RfcPatronOrigen) = IIf(NominaEntity.Emisor.RfcPatronOrigen = Nothing, DBNull.Value, NominaEntity.Emisor.RfcPatronOrigen)
            If Not NominaEntity.Emisor.EntidadSNCF Is Nothing Then
                dataRow(FieldName.OrigenRecurso) = IIf(NominaEntity.Emisor.EntidadSNCF.OrigenRecurso = Nothing, DBNull.Value, NominaEntity.Emisor.EntidadSNCF.OrigenRecurso)
                dataRow(FieldName.MontoRecursoPropio) = IIf(NominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio = Nothing, DBNull.Value, NominaEntity.Emisor.EntidadSNCF.MontoRecursoPropio)
            Else
                dataRow(FieldName.OrigenRecurso) = DBNull.Value
                dataRow(FieldName.MontoRecursoPropio) = DBNull.Value
            End If
        Else
            dataRow(FieldName.EmisorCurp) = DBNull.Value
            dataRow(FieldName.RegistroPatronal) = DBNull.Value
            dataRow(FieldName.RfcPatronOrigen) = DBNull.Value
            dataRow(FieldName.OrigenRecurso) = DBNull.Value
            dataRow(FieldName.MontoRecursoPropio) = DBNull.Value
        End If

        ' When a Receptor is present, the branch writes no SubRFCLabora or SubPorcentajeTiempo, so
        ' those two keep whatever the row already held. Only the absent-Receptor branch clears
        ' them. FechaInicioRelLaboral also differs by branch: a 1754 date when the Receptor is
        ' present, DBNull when it is absent.
        If Not NominaEntity.Receptor Is Nothing Then
            dataRow(FieldName.CURP) = IIf(NominaEntity.Receptor.Curp = Nothing, DBNull.Value, NominaEntity.Receptor.Curp)
            dataRow(FieldName.NumSeguridadSocial) = IIf(NominaEntity.Receptor.NumSeguridadSocial = Nothing, DBNull.Value, NominaEntity.Receptor.NumSeguridadSocial)
            ' Like the payment dates, this one is replaced with 1 January 1754 as a DateTime.
            dataRow(FieldName.FechaInicioRelLaboral) = IIf(NominaEntity.Receptor.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), NominaEntity.Receptor.FechaInicioRelLaboral)
            dataRow(FieldName.Antiguedad) = IIf(NominaEntity.Receptor.Antigüedad = Nothing, DBNull.Value, NominaEntity.Receptor.Antigüedad)
            dataRow(FieldName.TipoContrato) = IIf(NominaEntity.Receptor.TipoContrato = Nothing, DBNull.Value, NominaEntity.Receptor.TipoContrato)
            dataRow(FieldName.Sindicalizado) = IIf(NominaEntity.Receptor.Sindicalizado = Nothing, DBNull.Value, NominaEntity.Receptor.Sindicalizado)
            dataRow(FieldName.TipoJornada) = IIf(NominaEntity.Receptor.TipoJornada = Nothing, DBNull.Value, NominaEntity.Receptor.TipoJornada)
            dataRow(FieldName.TipoRegimen) = IIf(NominaEntity.Receptor.TipoRegimen = Nothing, DBNull.Value, NominaEntity.Receptor.TipoRegimen)
            dataRow(FieldName.NumEmpleado) = IIf(NominaEntity.Receptor.NumEmpleado = Nothing, DBNull.Value, NominaEntity.Receptor.NumEmpleado)
            dataRow(FieldName.Departamento) = IIf(NominaEntity.Receptor.Departamento = Nothing, DBNull.Value, NominaEntity.Receptor.Departamento)
            dataRow(FieldName.Puesto) = IIf(NominaEntity.Receptor.Puesto = Nothing, DBNull.Value, NominaEntity.Receptor.Puesto)
            dataRow(FieldName.RiesgoPuesto) = IIf(NominaEntity.Receptor.RiesgoPuesto = Nothing, DBNull.Value, NominaEntity.Receptor.RiesgoPuesto)
            dataRow(FieldName.PeriodicidadPago) = IIf(NominaEntity.Receptor.PeriodicidadPago = Nothing, DBNull.Value, NominaEntity.Receptor.PeriodicidadPago)
            dataRow(FieldName.Banco) = IIf(NominaEntity.Receptor.Banco = Nothing, DBNull.Value, NominaEntity.Receptor.Banco)
            dataRow(FieldName.CuentaBancaria) = IIf(NominaEntity.Receptor.CuentaBancaria = Nothing, DBNull.Value, NominaEntity.Receptor.CuentaBancaria)
            dataRow(FieldName.SalarioBaseCotApor) = IIf(NominaEntity.Receptor.SalarioBaseCotApor = Nothing, DBNull.Value, NominaEntity.Receptor.SalarioBaseCotApor)
            dataRow(FieldName.SalarioDiarioIntegrado) = IIf(NominaEntity.Receptor.SalarioDiarioIntegrado = Nothing, DBNull.Value, NominaEntity.Receptor.SalarioDiarioIntegrado)
            dataRow(FieldName.ClaveEntFed) = IIf(NominaEntity.Receptor.ClaveEntFed = Nothing, DBNull.Value, NominaEntity.Receptor.ClaveEntFed)
        Else
            dataRow(FieldName.CURP) = DBNull.Value
            dataRow(FieldName.NumSeguridadSocial) = DBNull.Value
            dataRow(FieldName.FechaInicioRelLaboral) = DBNull.Value
            dataRow(FieldName.Antiguedad) = DBNull.Value
            dataRow(FieldName.TipoContrato) = DBNull.Value
            dataRow(FieldName.Sindicalizado) = DBNull.Value
            dataRow(FieldName.TipoJornada) = DBNull.Value
            dataRow(FieldName.TipoRegimen) = DBNull.Value
            dataRow(FieldName.NumEmpleado) = DBNull.Value
            dataRow(FieldName.Departamento) = DBNull.Value
            dataRow(FieldName.Puesto) = DBNull.Value
            dataRow(FieldName.RiesgoPuesto) = DBNull.Value
            dataRow(FieldName.PeriodicidadPago) = DBNull.Value
            dataRow(FieldName.Banco) = DBNull.Value
            dataRow(FieldName.CuentaBancaria) = DBNull.Value
            dataRow(FieldName.SalarioBaseCotApor) = DBNull.Value
            dataRow(FieldName.SalarioDiarioIntegrado) = DBNull.Value
            dataRow(FieldName.ClaveEntFed) = DBNull.Value
            dataRow(FieldName.SubRFCLabora) = DBNull.Value
            dataRow(FieldName.SubPorcentajeTiempo) = DBNull.Value
        End If

        ' Plain string concatenation of series and folio, e.g. Serie "A" and Folio "123" give
        ' "A123".
        dataRow(FieldName.Series_Folios) = f.Serie + f.Folio
        dataRow(FieldName.Folio) = f.Folio
        dataRow(FieldName.Serie) = f.Serie
        ' The branch number is always written as 1, whatever the invoice says.
        dataRow(FieldName.Sucursal) = 1
        dataRow(FieldName.Moneda) = f.Moneda
        dataRow(FieldName.TipodeCambio) = IIf(f.TipoCambio = Nothing, DBNull.Value, f.TipoCambio)
        dataRow(FieldName.NoControl) = DBNull.Value
        dataRow(FieldName.MetodoPago) = f.MetodoPago
        dataRow(FieldName.CondicionesDePago) = f.CondicionesDePago
        dataRow(FieldName.FormaPago) = f.FormaPago
        ' f.Receptor is read without a Nothing check, so an invoice without a Receptor throws
        ' here.
        dataRow(FieldName.RFC) = f.Receptor.Rfc
        dataRow(FieldName.RazonSocial) = f.Receptor.Nombre

        ' All ten address columns receive the same formatted text for message key msg_00112, not
        ' data from the invoice.
        dataRow(FieldName.Calle) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.NoExterior) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.NoInterior) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Referencia) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Colonia) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Localidad) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Municipio) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Estado) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Pais) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.CodigoPostal) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.Email) = DBNull.Value
        ' Val reads only the leading numeric part of the value's text. "1500.50" gives 1500.5, but
        ' "1,500.50" gives 1 because the comma stops parsing, and non-numeric text gives 0.
        dataRow(FieldName.Subtotal) = Val(f.SubTotal)
        dataRow(FieldName.IVAImporte) = DBNull.Value
        ' ErrorMessage starts out as the text for msg_00447 on every row filled here.
        dataRow(FieldName.ErrorMessage) = MinetraLogic.Strings.MinetraFormatMessage("msg_00447")
        dataRow(FieldName.Total) = Val(f.Total)
        ' Only the first concept's description is used, and an invoice with no concepts throws
        ' here.
        dataRow(FieldName.ConceptoPago) = f.Conceptos(0).Descripcion
        ' The key is built from values already written into the row, so the RFC, NumEmpleado and
        ' ConceptoPago assignments must come before this line. If the Receptor was missing,
        ' NumEmpleado holds DBNull, whose ToString() is an empty string, so the key is built with
        ' an empty employee number.
        dataRow(FieldName.ClaveNomina) = CreateClavenomina12(dataRow(FieldName.RFC).ToString().Trim(), dataRow(FieldName.NumEmpleado).ToString().Trim(), NominaEntity.FechaInicialPago, NominaEntity.FechaFinalPago, dataRow(FieldName.ConceptoPago).ToString().Trim(), CveNomina)

        ' The overtime columns and the incapacity columns below are filled with the same msg_00112
        ' text, not with amounts from the complement.
        dataRow(FieldName.DiasHorasExtra) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.HorasExtra) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.ImportePagadoHorasExtra) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.HorasExtra) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.TipoHorasExtra) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")

        dataRow(FieldName.DescuentoIncapacidad) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.DiasIncapacidad) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")
        dataRow(FieldName.TipoIncapacidad) = MinetraLogic.Strings.MinetraFormatMessage("msg_00112")

        ' Returned only for convenience; the row passed in has already been changed.
        Return dataRow
    End Function

    ''' <summary>
    ''' Reads the complement XML at path and converts it, together with doc, into a NominaEntity
    ''' through CreateNomina12Object3_3. A null or empty path is rejected by throwing. Any failure,
    ''' including that rejection, is rethrown as a plain Exception whose message is the original
    ''' message followed directly by its stack trace. The rethrown exception carries no
    ''' InnerException, and the original exception type is lost.
    ''' </summary>
    Private Function GetNomina12ObjectV3_3(ByVal path As String, ByVal doc As Object) As NominaEntity
        Dim myNomina12 As NominaEntity
        Try
            ' This empty entity is replaced by the converted one whenever the path is usable, and
            ' is never returned otherwise because that case throws.
            myNomina12 = New NominaEntity
            If Not String.IsNullOrEmpty(path) Then

                Dim ds As DataSet = New DataSet
                ' ReadXml infers tables and columns from the file's element structure, so the
                ' DataSet's shape follows whatever the XML contains.
                ds.ReadXml(path)
                myNomina12 = CreateNomina12Object3_3(ds, doc)

            Else
                Throw New Exception("NO SE PUDO OBTENER LA INFORMACION PARA LEER EL COMPLEMENTO")
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message + "" + ex.StackTrace)
        End Try
        Return myNomina12
    End Function
End Class
End Namespace
