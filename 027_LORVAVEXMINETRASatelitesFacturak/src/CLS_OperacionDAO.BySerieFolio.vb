Imports System.Text
Imports LORVAVEX.MINETRA.Contabilidad.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Seguridad.DataLayer.CLS_EMPRESA
Imports CLS_PDF_EMITIDO = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_PDF_EMITIDO
Imports CLS_XML_EMITIDO = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_XML_EMITIDO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Facturak
Imports LORVAVEX.MINETRA.CXP

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    Public Function GetOperacionBySerieFolio(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim DtOper As DataTable = Nothing

            Dim CLSLibro As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim DtLibro As String = CLSLibro.GetHeaderTableName(SerieInfo.BookId)
            Dim Libro As String = DtLibro

            Dim PARAM() As String = {Libro, Replace(OperacionInfo.Observaciones1, "'", "''")}
            Dim sqlSarch As String = String.Format(Sql.selectel07, PARAM)

            DtOper = ExecuteDatatable(sqlSarch, Nothing, Nothing)
            Dim Operacion As CLS_OperacionInfo = Nothing
            If DtOper IsNot Nothing Then
                If DtOper.Rows.Count > 0 Then
                    Dim reg As DataRow = DtOper.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    Operacion.Id = CInt(reg(SQL_SCHEMA.OPERACION.ID))
                    Operacion.FechaFactura = CDate(reg(SQL_SCHEMA.OPERACION.FECHA_FACTURA))
                    Operacion.FormaPago = reg(SQL_SCHEMA.OPERACION.FORMA_PAGO).ToString
                    Operacion.CondicionesPago = reg(SQL_SCHEMA.OPERACION.CONDICIONES_PAGO).ToString
                    Operacion.MotivoDescuento = reg(SQL_SCHEMA.OPERACION.MOTIVO_DESCUENTO).ToString
                    Operacion.MetodoPago = reg(SQL_SCHEMA.OPERACION.METODOPAGO).ToString
                    'Expedido
                    Operacion.ExpedidoEn.Nombre = reg(SQL_SCHEMA.OPERACION.NOMBRE_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Calle = reg(SQL_SCHEMA.OPERACION.CALLE_EXPEDICION).ToString
                    Operacion.ExpedidoEn.NoExterior = reg(SQL_SCHEMA.OPERACION.NO_EXTERIOR_EXPEDICION).ToString
                    Operacion.ExpedidoEn.NoInterior = reg(SQL_SCHEMA.OPERACION.NO_INTERIOR_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Referencia = reg(SQL_SCHEMA.OPERACION.REFERENCIA_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Colonia = reg(SQL_SCHEMA.OPERACION.COLONIA_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Localidad = reg(SQL_SCHEMA.OPERACION.LOCALIDAD_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Municipio = reg(SQL_SCHEMA.OPERACION.MUNICIPIO_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Estado = reg(SQL_SCHEMA.OPERACION.ESTADO_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Pais = reg(SQL_SCHEMA.OPERACION.PAIS_EXPEDICION).ToString
                    Operacion.ExpedidoEn.CodigoPostal = reg(SQL_SCHEMA.OPERACION.CODIGOPOSTAL_EXPEDICION).ToString

                    'Receptor
                    Operacion.Receptor.ClaveCliente = reg(SQL_SCHEMA.OPERACION.CLAVECLIENTE).ToString
                    Operacion.Receptor.Rfc = reg(SQL_SCHEMA.OPERACION.RFC_RECEPTOR).ToString
                    Operacion.Receptor.NombreComercial = reg(SQL_SCHEMA.OPERACION.NOMBRECOMERCIAL).ToString
                    Operacion.Receptor.RazonSocial = reg(SQL_SCHEMA.OPERACION.RAZONSOCIAL_RECEPTOR).ToString

                    Operacion.Receptor.DomicilioFical.Calle = reg(SQL_SCHEMA.OPERACION.CALLE_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.noExterior = reg(SQL_SCHEMA.OPERACION.NO_EXTERIOR_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.noInterior = reg(SQL_SCHEMA.OPERACION.NO_INTERIOR_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Referencia = reg(SQL_SCHEMA.OPERACION.REFERENCIA_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Colonia = reg(SQL_SCHEMA.OPERACION.COLONIA_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Localidad = reg(SQL_SCHEMA.OPERACION.LOCALIDAD_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Municipio = reg(SQL_SCHEMA.OPERACION.MUNICIPIO_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Estado = reg(SQL_SCHEMA.OPERACION.ESTADO_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Pais = reg(SQL_SCHEMA.OPERACION.PAIS_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.CodigoPostal = reg(SQL_SCHEMA.OPERACION.CODIGOPOSTAL_RECEPTOR).ToString
                    Operacion.Receptor.Email = reg(SQL_SCHEMA.OPERACION.EMAIL).ToString.Trim

                    'Montos
                    Operacion.Subtotal = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.SUBTOTAL)), reg(SQL_SCHEMA.OPERACION.SUBTOTAL), 0)
                    Operacion.DescuentoImporte = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.DESCUENTO_IMPORTE)), reg(SQL_SCHEMA.OPERACION.DESCUENTO_IMPORTE), 0)
                    Operacion.TasaIva = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TASA_IVA)), reg(SQL_SCHEMA.OPERACION.TASA_IVA), 0)
                    Operacion.TotalIva = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TOTAL_IVA)), reg(SQL_SCHEMA.OPERACION.TOTAL_IVA), 0)
                    Operacion.TotalImporte = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TOTAL_IMPORTE)), reg(SQL_SCHEMA.OPERACION.TOTAL_IMPORTE), 0)
                    'Datos Sistema
                    Operacion.IsGenerated = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.bGenerada)), reg(SQL_SCHEMA.OPERACION.bGenerada), False)
                    'Datos del CFD
                    Operacion.FolioSerie = SerieInfo.Serie

                End If
            End If

            Return Operacion
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function GetOperacionBySerieFolioOper(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Try
            Dim DtOper As DataTable = Nothing

            Dim CLSLibro As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim DtLibro As String = CLSLibro.GetHeaderTableName(SerieInfo.BookId)
            Dim Libro As String = DtLibro

            Dim PARAM() As String = {Libro, OperacionInfo.Observaciones1}
            Dim sqlSarch As String = String.Format(Sql.selectel23, Libro, Replace(OperacionInfo.FolioSerie.ToString, "'", "''"), OperacionInfo.FolioNumber)

            DtOper = ExecuteDatatable(sqlSarch, Nothing, Nothing)
            Dim Operacion As CLS_OperacionInfo = Nothing
            If DtOper IsNot Nothing Then
                If DtOper.Rows.Count > 0 Then
                    Dim reg As DataRow = DtOper.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    Operacion.Id = CInt(reg(SQL_SCHEMA.OPERACION.ID))
                    Operacion.FechaFactura = CDate(reg(SQL_SCHEMA.OPERACION.FECHA_FACTURA))
                    Operacion.FormaPago = reg(SQL_SCHEMA.OPERACION.FORMA_PAGO).ToString
                    Operacion.CondicionesPago = reg(SQL_SCHEMA.OPERACION.CONDICIONES_PAGO).ToString
                    Operacion.MotivoDescuento = reg(SQL_SCHEMA.OPERACION.MOTIVO_DESCUENTO).ToString
                    Operacion.MetodoPago = reg(SQL_SCHEMA.OPERACION.METODOPAGO).ToString
                    'Expedido
                    Operacion.ExpedidoEn.Nombre = reg(SQL_SCHEMA.OPERACION.NOMBRE_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Calle = reg(SQL_SCHEMA.OPERACION.CALLE_EXPEDICION).ToString
                    Operacion.ExpedidoEn.NoExterior = reg(SQL_SCHEMA.OPERACION.NO_EXTERIOR_EXPEDICION).ToString
                    Operacion.ExpedidoEn.NoInterior = reg(SQL_SCHEMA.OPERACION.NO_INTERIOR_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Referencia = reg(SQL_SCHEMA.OPERACION.REFERENCIA_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Colonia = reg(SQL_SCHEMA.OPERACION.COLONIA_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Localidad = reg(SQL_SCHEMA.OPERACION.LOCALIDAD_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Municipio = reg(SQL_SCHEMA.OPERACION.MUNICIPIO_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Estado = reg(SQL_SCHEMA.OPERACION.ESTADO_EXPEDICION).ToString
                    Operacion.ExpedidoEn.Pais = reg(SQL_SCHEMA.OPERACION.PAIS_EXPEDICION).ToString
                    Operacion.ExpedidoEn.CodigoPostal = reg(SQL_SCHEMA.OPERACION.CODIGOPOSTAL_EXPEDICION).ToString

                    'Receptor
                    Operacion.Receptor.ClaveCliente = reg(SQL_SCHEMA.OPERACION.CLAVECLIENTE).ToString
                    Operacion.Receptor.Rfc = reg(SQL_SCHEMA.OPERACION.RFC_RECEPTOR).ToString
                    Operacion.Receptor.NombreComercial = reg(SQL_SCHEMA.OPERACION.NOMBRECOMERCIAL).ToString
                    Operacion.Receptor.RazonSocial = reg(SQL_SCHEMA.OPERACION.RAZONSOCIAL_RECEPTOR).ToString

                    Operacion.Receptor.DomicilioFical.Calle = reg(SQL_SCHEMA.OPERACION.CALLE_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.noExterior = reg(SQL_SCHEMA.OPERACION.NO_EXTERIOR_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.noInterior = reg(SQL_SCHEMA.OPERACION.NO_INTERIOR_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Referencia = reg(SQL_SCHEMA.OPERACION.REFERENCIA_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Colonia = reg(SQL_SCHEMA.OPERACION.COLONIA_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Localidad = reg(SQL_SCHEMA.OPERACION.LOCALIDAD_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Municipio = reg(SQL_SCHEMA.OPERACION.MUNICIPIO_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Estado = reg(SQL_SCHEMA.OPERACION.ESTADO_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.Pais = reg(SQL_SCHEMA.OPERACION.PAIS_RECEPTOR).ToString
                    Operacion.Receptor.DomicilioFical.CodigoPostal = reg(SQL_SCHEMA.OPERACION.CODIGOPOSTAL_RECEPTOR).ToString
                    Operacion.Receptor.Email = reg(SQL_SCHEMA.OPERACION.EMAIL).ToString.Trim

                    'Montos
                    Operacion.Subtotal = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.SUBTOTAL)), reg(SQL_SCHEMA.OPERACION.SUBTOTAL), 0)
                    Operacion.DescuentoImporte = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.DESCUENTO_IMPORTE)), reg(SQL_SCHEMA.OPERACION.DESCUENTO_IMPORTE), 0)
                    Operacion.TasaIva = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TASA_IVA)), reg(SQL_SCHEMA.OPERACION.TASA_IVA), 0)
                    Operacion.TotalIva = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TOTAL_IVA)), reg(SQL_SCHEMA.OPERACION.TOTAL_IVA), 0)
                    Operacion.TotalImporte = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.TOTAL_IMPORTE)), reg(SQL_SCHEMA.OPERACION.TOTAL_IMPORTE), 0)
                    'Datos Sistema
                    Operacion.IsGenerated = IIf(Not IsDBNull(reg(SQL_SCHEMA.OPERACION.bGenerada)), reg(SQL_SCHEMA.OPERACION.bGenerada), False)
                    'Datos del CFD
                    Operacion.FolioSerie = SerieInfo.Serie

                End If
            End If

            Return Operacion
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function ValidarUUIDEnTMP(ByVal uuid As String, SerieBookId As Integer) As Boolean
        Dim response As Boolean = False

        Dim sbCommand As New StringBuilder
        Try

            Dim CLSLibro As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim DtLibro As String = CLSLibro.GetHeaderTableName(SerieBookId)
            Dim Libro As String = DtLibro


            sbCommand.AppendFormat(sql.validateLabel3, Libro, SQL_SCHEMA.OPERACION.LABEL3, Replace(uuid, "'", "''"))


            If ExecuteDatatable(sbCommand.ToString, Nothing, Nothing).Rows.Count() = 0 Then

                response = True
            End If

            Return response
        Catch ex As Exception
            Throw New Exception("Error al comprobar la validez del archivo xml.")
        End Try

    End Function

End Class
