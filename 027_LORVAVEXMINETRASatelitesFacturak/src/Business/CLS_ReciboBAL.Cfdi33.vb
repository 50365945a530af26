Imports CFDLib.Entities

Namespace Business

    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' The columns every row of a CFDI 3.3 receipt with a payroll 1.1 complement shares: the
        ''' invoice's (3.3 has no receiver address) and then the payroll's, as SetRowFromEntity fills
        ''' them for a 3.2 receipt. Returns the row it was given.
        ''' </summary>
        Private Function SetRowFromEntity(ByVal aComprobante As EntityObjects.cfdv3_3.Comprobante, ByVal aEntity As NominaEntity, ByVal aRow As DataRow, ByVal UUID As String) As DataRow
            aRow(FieldName.Series_Folios) = aComprobante.Serie & aComprobante.Folio
            aRow(FieldName.Folio) = aComprobante.Folio
            aRow(FieldName.Serie) = aComprobante.Serie
            aRow(FieldName.Sucursal) = 1
            aRow(FieldName.Moneda) = aComprobante.Moneda
            aRow(FieldName.TipodeCambio) = If(aComprobante.TipoCambioSpecified, CObj(aComprobante.TipoCambio), DBNull.Value)
            aRow(FieldName.NoControl) = DBNull.Value
            aRow(FieldName.MetodoPago) = aComprobante.MetodoPago
            aRow(FieldName.CondicionesDePago) = aComprobante.CondicionesDePago
            aRow(FieldName.FormaPago) = aComprobante.FormaPago
            aRow(FieldName.RFC) = aComprobante.Receptor.Rfc
            aRow(FieldName.RazonSocial) = aComprobante.Receptor.Nombre
            aRow(FieldName.Email) = DBNull.Value
            aRow(FieldName.IVAImporte) = DBNull.Value
            aRow(FieldName.ErrorMessage) = "READY"

            Dim Percepciones As Double = 0, Deducciones As Double = 0
            If aEntity.PercepcionesEntity IsNot Nothing Then Percepciones = Convert.ToDouble(aEntity.PercepcionesEntity.TotalExento) + Convert.ToDouble(aEntity.PercepcionesEntity.TotalGravado)
            If aEntity.DeduccionesEntity IsNot Nothing Then Deducciones = Convert.ToDouble(aEntity.DeduccionesEntity.TotalExento) + Convert.ToDouble(aEntity.DeduccionesEntity.TotalGravado)
            aRow(FieldName.Subtotal) = Percepciones
            aRow(FieldName.Total) = Percepciones - Deducciones

            aRow(FieldName.ConceptoPago) = aComprobante.Conceptos(0).Descripcion
            aRow(FieldName.RegistroPatronal) = aEntity.RegistroPatronal
            aRow(FieldName.NumEmpleado) = aEntity.NumEmpleado
            aRow(FieldName.CURP) = aEntity.Curp
            aRow(FieldName.TipoRegimen) = aEntity.TipoRegimen
            aRow(FieldName.NumSeguridadSocial) = aEntity.NumSeguridadSocial
            aRow(FieldName.FechaPago) = IIf(aEntity.FechaPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaPago)
            aRow(FieldName.FechaInicialPago) = IIf(aEntity.FechaInicialPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaInicialPago)
            aRow(FieldName.FechaFinalPago) = IIf(aEntity.FechaFinalPago.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaFinalPago)
            aRow(FieldName.NumDiasPagados) = aEntity.NumDiasPagados
            aRow(FieldName.Departamento) = aEntity.Departamento
            aRow(FieldName.CLABE) = aEntity.Clabe
            aRow(FieldName.Banco) = aEntity.Banco
            aRow(FieldName.FechaInicioRelLaboral) = IIf(aEntity.FechaInicioRelLaboral.Year < 1753, New DateTime(1754, 1, 1), aEntity.FechaInicioRelLaboral)
            aRow(FieldName.Antiguedad) = aEntity.Antiguedad
            aRow(FieldName.Puesto) = aEntity.Puesto
            aRow(FieldName.TipoContrato) = aEntity.TipoContrato
            aRow(FieldName.TipoJornada) = aEntity.TipoJornada
            aRow(FieldName.PeriodicidadPago) = aEntity.PeriodicidadPago
            aRow(FieldName.ClaveNomina) = CreateClavenominaWithUUID(CStr(aRow(FieldName.RFC)), CStr(aRow(FieldName.NumEmpleado)), aEntity.FechaInicialPago, aEntity.FechaFinalPago, CStr(aRow(FieldName.ConceptoPago)), UUID)
            aRow(FieldName.SalarioBaseCotApor) = aEntity.SalarioBaseCotApoor
            aRow(FieldName.RiesgoPuesto) = aEntity.RiesgoPuesto
            aRow(FieldName.SalarioDiarioIntegrado) = aEntity.SalarioDiarioIntegrado
            For Each Column As String In {FieldName.DiasHorasExtra, FieldName.HorasExtra, FieldName.ImportePagadoHorasExtra, FieldName.TipoHorasExtra,
                                          FieldName.DescuentoIncapacidad, FieldName.DiasIncapacidad, FieldName.TipoIncapacidad}
                aRow(Column) = strNoAplica
            Next
            Return aRow
        End Function

    End Class
End Namespace
