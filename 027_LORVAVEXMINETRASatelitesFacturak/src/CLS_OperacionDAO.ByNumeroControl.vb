Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports Oracle.ManagedDataAccess.Client
Imports System
Imports System.Collections.Generic
Imports System.Data

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Operacion"

#Region "Facturar"

    ''' <summary>
    ''' Se hace la consulta a la operacion convertida en factura y son capturados los datos
    ''' </summary>
    Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim eOperacionInfo As CLS_OperacionInfo = Nothing
        Try
            Dim query As String

            Dim eBookContpaqDAO As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            Dim HeaderTableName As String = eBookContpaqDAO.GetHeaderTableName(SerieInfo.BookId)

            If String.IsNullOrEmpty(HeaderTableName) Then
                Throw New Exception(String.Format("No existe ningún tipo de documento asociado a la compañía {0}", SerieInfo.BookId))
            End If

            If String.IsNullOrEmpty(OperacionInfo.NumeroControl.Trim()) Then
                query = String.Format(Constantes.SELECT_OPERACION_BY_ORDEN_DE_VENTA, HeaderTableName, OperacionInfo.Id)
            Else
                query = String.Format(Constantes.SELECT_OPERACION_BY_NUMERO_CONTROL, HeaderTableName, OperacionInfo.NumeroControl.Replace("'", "''"))
            End If

            Dim dt As System.Data.DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query, ConnectionString)

            If [GLOBAL].CONFIG.LicenseSerial = Constantes.LICENCIA_DE_PRUEBAS Then
                If OperacionInfo.FolioSerie.Contains(Constantes.BOOK_SAT) AndAlso ValidarUUIDEnTMP(OperacionInfo.UUID, OperacionInfo.BookId) = True Then
                    dt = Nothing
                End If
            End If

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    eOperacionInfo = New CLS_OperacionInfo()
                    eOperacionInfo.Id = CInt(dr("ASOC11"))
                    eOperacionInfo.FechaFactura = CDate(dr("CTRL_ENTR_COML"))

                    eOperacionInfo.FormaPago = CType(IIf(Not IsDBNull(dr("CTRL_CVTA")), dr("CTRL_CVTA").ToString(), "PPD"), String)
                    eOperacionInfo.CondicionesPago = CType(IIf(Not IsDBNull(dr("CTRL_DIAS")), dr("CTRL_DIAS").ToString(), "PPD"), String)
                    eOperacionInfo.MotivoDescuento = CType(IIf(Not IsDBNull(dr("COND_PG")), dr("COND_PG").ToString(), "PPD"), String)
                    eOperacionInfo.MetodoPago = CType(IIf(Not IsDBNull(dr("OBSERVACIONES")), dr("OBSERVACIONES").ToString(), "PPD"), String)
                    eOperacionInfo.NumeroOrden = CType(IIf(Not IsDBNull(dr("INDICAR_LA_FORMA_DE_PAGO")), dr("INDICAR_LA_FORMA_DE_PAGO").ToString(), ""), String)
                    eOperacionInfo.Moneda = dr("LISTA").ToString().Trim()
                    eOperacionInfo.Paridad = CDec(IIf(Not IsDBNull(dr("CODIGO_NACIONAL_DEL_MINORISTA")), dr("CODIGO_NACIONAL_DEL_MINORISTA"), 0))
                    eOperacionInfo.ExpedidoEn.Nombre = CStr(IIf(Not IsDBNull(dr("NOMBRE_LARGO")), dr("NOMBRE_LARGO").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Calle = CStr(IIf(Not IsDBNull(dr("calleA")), dr("calleA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.NoExterior = CStr(IIf(Not IsDBNull(dr("NOEXTA")), dr("NOEXTA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.NoInterior = CStr(IIf(Not IsDBNull(dr("NOINTA")), dr("NOINTA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Referencia = CStr(IIf(Not IsDBNull(dr("REFERENCIAA")), dr("REFERENCIAA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Colonia = CStr(IIf(Not IsDBNull(dr("COLONIAA")), dr("COLONIAA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Localidad = CStr(IIf(Not IsDBNull(dr("LOCALIDADA")), dr("LOCALIDADA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Municipio = CStr(IIf(Not IsDBNull(dr("municipioA")), dr("municipioA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Estado = CStr(IIf(Not IsDBNull(dr("ESTADOA")), dr("ESTADOA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.Pais = CStr(IIf(Not IsDBNull(dr("PAISA")), dr("PAISA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.CodigoPostal = CStr(IIf(Not IsDBNull(dr("CODPOSTA")), dr("CODPOSTA").ToString(), "N/A"))
                    eOperacionInfo.ExpedidoEn.LugarExpedicion = CStr(IIf(Not IsDBNull(dr("DOM_ENTR_MERC")), dr("DOM_ENTR_MERC").ToString(), "N/A"))
                    eOperacionInfo.Receptor.ClaveCliente = dr("COD_PROV").ToString().Trim()
                    eOperacionInfo.Receptor.Rfc = CStr(IIf(Not IsDBNull(dr("RFC")), dr("RFC").ToString(), "N/A"))
                    eOperacionInfo.Receptor.NombreComercial = CStr(IIf(Not IsDBNull(dr("DIRIGIR_A")), dr("DIRIGIR_A").ToString(), "N/A"))
                    eOperacionInfo.Receptor.RazonSocial = CStr(IIf(Not IsDBNull(dr("NOMBRE_CORTO")), dr("NOMBRE_CORTO").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Calle = CStr(IIf(Not IsDBNull(dr("COD_COND_COMP")), dr("COD_COND_COMP").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.noExterior = CStr(IIf(Not IsDBNull(dr("V1")), dr("V1").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.noInterior = CStr(IIf(Not IsDBNull(dr("V2")), dr("V2").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Referencia = CStr(IIf(Not IsDBNull(dr("PROVEDOR_O_CLIENTE_EVENTUAL_CAPTURADO_EN_OC")), dr("PROVEDOR_O_CLIENTE_EVENTUAL_CAPTURADO_EN_OC").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Colonia = CStr(IIf(Not IsDBNull(dr("COLONIA")), dr("COLONIA").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Localidad = CStr(IIf(Not IsDBNull(dr("V")), dr("V").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Municipio = CStr(IIf(Not IsDBNull(dr("LOCALIDAD")), dr("LOCALIDAD").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Estado = CStr(IIf(Not IsDBNull(dr("ESTADO")), dr("ESTADO").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.Pais = CStr(IIf(Not IsDBNull(dr("DESCRIPCION")), dr("DESCRIPCION").ToString(), "N/A"))
                    eOperacionInfo.Receptor.DomicilioFical.CodigoPostal = CStr(IIf(Not IsDBNull(dr("COD_POSTAL")), dr("COD_POSTAL").ToString(), "N/A"))
                    eOperacionInfo.Receptor.Email = CStr(IIf(Not IsDBNull(dr("EMAIL_CONTACTO")), dr("EMAIL_CONTACTO").ToString(), String.Empty))
                    eOperacionInfo.Subtotal = CDec(IIf(Not IsDBNull(dr(Constantes.DECORATOR_SUBTOTAL)), dr(Constantes.DECORATOR_SUBTOTAL), 0))
                    eOperacionInfo.DescuentoImporte = CDec(IIf(Not IsDBNull(dr("DESCTO")), dr("DESCTO"), 0))
                    eOperacionInfo.TasaIva = CDec(IIf(Not IsDBNull(dr("CAUSA")), dr("CAUSA"), 0))
                    eOperacionInfo.TotalIva = CDec(IIf(Not IsDBNull(dr("IMPUESTOS")), dr("IMPUESTOS"), 0))
                    eOperacionInfo.TotalImporte = CDec(IIf(Not IsDBNull(dr("TOTAL")), dr("TOTAL"), 0))
                    eOperacionInfo.IsrRetenido = CDec(IIf(Not IsDBNull(dr("COSTO_NORMAL")), dr("COSTO_NORMAL"), 0))
                    eOperacionInfo.IvaRetenido = CDec(IIf(Not IsDBNull(dr("DISPONIBLE")), dr("DISPONIBLE"), 0))

                    If Not IsDBNull(dr("TM_ISH_PORCIENTO")) Then
                        eOperacionInfo.ISHPorciento = CType(dr("TM_ISH_PORCIENTO"), Decimal)
                    End If

                    If Not IsDBNull(dr("TM_IMPORTE_ISH")) Then
                        eOperacionInfo.ISHImporte = CType(dr("TM_IMPORTE_ISH"), Decimal)
                    End If

                    If Not IsDBNull(dr("TM_ILR_DESCRIP")) Then
                        eOperacionInfo.ImpLocRetenidoDescripcion = CType(dr("TM_ILR_DESCRIP"), String)
                    End If

                    If Not IsDBNull(dr("TM_ILR_TASA")) Then
                        eOperacionInfo.ImpLocRetenidoTasa = CType(dr("TM_ILR_TASA"), Decimal)
                    End If

                    If Not IsDBNull(dr("TM_ILR_IMPORTE")) Then
                        eOperacionInfo.ImpLocRetenidoImporte = CType(dr("TM_ILR_IMPORTE"), Decimal)
                    End If

                    If Not IsDBNull(dr("TM_ILT_DESCRIP")) Then
                        eOperacionInfo.ImpLocTrasladoDescripcion = CType(dr("TM_ILT_DESCRIP"), String)
                    End If

                    If Not IsDBNull(dr("TM_ILT_TASA")) Then
                        eOperacionInfo.ImpLocTrasladoTasa = CType(dr("TM_ILT_TASA"), Decimal)
                    End If

                    If Not IsDBNull(dr("XX")) Then
                        eOperacionInfo.ImpLocTrasladoImporte = CType(dr("XX"), Decimal)
                    End If

                    eOperacionInfo.NumeroControl = CStr(IIf(Not IsDBNull(dr("CTRL_CFDI")), dr("CTRL_CFDI"), String.Empty))
                    eOperacionInfo.NumCtaPago = dr("CONSIGNATARIO").ToString().Trim()
                    eOperacionInfo.FolioFiscalOriginal = dr("PEDIMENTO_NUMERO").ToString().Trim()
                    eOperacionInfo.SerieFolioFiscalOriginal = dr("PEDIMENTO_ADUANA").ToString().Trim()

                    If Not IsDBNull(dr("PEDIMENTO_FECHA")) Then
                        eOperacionInfo.FechaFolioFiscalOriginal = CDate(dr("PEDIMENTO_FECHA"))
                    End If

                    If Not IsDBNull(dr("PEDIMENTO_CANTIDAD")) Then
                        eOperacionInfo.MontoFolioFiscalOriginal = CDec(dr("PEDIMENTO_CANTIDAD"))
                    End If

                    eOperacionInfo.IsGenerated = CBool(IIf(Not IsDBNull(dr(Constantes.DECORATOR_CTRL_CANC)), dr(Constantes.DECORATOR_CTRL_CANC), False))
                    eOperacionInfo.IsCancelled = CBool(IIf(Not IsDBNull(dr("CLAVE_PARA_IMPRESION")), dr("CLAVE_PARA_IMPRESION"), False))

                    If eOperacionInfo.IsGenerated Then
                        eOperacionInfo.FolioSerie = CType(IIf(Not IsDBNull(dr("serie")), dr("serie"), SerieInfo.Serie), String)
                        eOperacionInfo.FolioNumber = CType(IIf(Not IsDBNull(dr("folio")), dr("folio"), 0), String)
                    Else
                        eOperacionInfo.FolioSerie = SerieInfo.Serie()
                    End If

                    eOperacionInfo.BookId = SerieInfo.BookId
                    eOperacionInfo.BookName = HeaderTableName

                    If Not IsDBNull(dr("DESC_SIGLAS_DEPTO")) Then
                        eOperacionInfo.Departamento = CType(dr("DESC_SIGLAS_DEPTO"), String)
                    End If

                    If Not IsDBNull(dr("COD_CTA_CONT")) Then
                        eOperacionInfo.CveCtaContable = CType(dr("COD_CTA_CONT"), String)
                    End If

                    If Not IsDBNull(dr("SERIE")) Then
                        eOperacionInfo.CfdBookId = CInt(dr("SERIE"))
                    End If

                    If Not IsDBNull(dr("ALMACEN_SINONIMO")) Then
                        eOperacionInfo.CfdId = CType(dr("ALMACEN_SINONIMO"), Integer)
                    End If

                    If Not IsDBNull(dr("CONTROL_ALMACENES")) Then
                        eOperacionInfo.UUID = CType(dr("CONTROL_ALMACENES"), String)
                    End If

                    eOperacionInfo.cxcFolioPoliza = dr("CVE_FACTURA").ToString().Trim()
                    eOperacionInfo.CveCtaContablePago = dr("REV01").ToString().Trim()

                    If Not IsDBNull(dr("PROVE_UNICO")) Then
                        eOperacionInfo.IDCliente = CInt(dr("PROVE_UNICO"))
                    End If

                    If Not IsDBNull(dr("CXPA")) Then
                        eOperacionInfo.ImpSanAmbientalPorciento = CType(dr("CXPA"), Decimal)
                    End If

                    If Not IsDBNull(dr("CVEA")) Then
                        eOperacionInfo.ImpSanAmbientalImporte = CType(dr("CVEA"), Decimal)
                    End If

                    If Not IsDBNull(dr("TM_IMPUESTOS_LOCALES")) Then
                        eOperacionInfo.ImpuestosLocales = CType(dr("TM_IMPUESTOS_LOCALES"), String)
                    End If

                    eOperacionInfo.Detalle = GetOperacionDetalle(SerieInfo, eOperacionInfo)

                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return eOperacionInfo
    End Function

#End Region

#End Region

#Region "Detalle"

    Private Function GetDetalle(ByVal NumeroControl As String, ByVal ConnectionString As String) As List(Of CLS_OperacionDetalleInfo)
        Dim eOperacionDetalleEnumerator As List(Of CLS_OperacionDetalleInfo) = Nothing

        Dim query As String = "MODELO"
        Try

            Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(query, query, NumeroControl), ConnectionString)

            eOperacionDetalleEnumerator = New List(Of CLS_OperacionDetalleInfo)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        Dim eOperacionDetalleInfo As New CLS_OperacionDetalleInfo
                        eOperacionDetalleInfo.Id = CInt(dr("ASOC14"))
                        eOperacionDetalleEnumerator.Add(eOperacionDetalleInfo)
                    Next
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try


        Return eOperacionDetalleEnumerator
    End Function

#End Region

End Class
