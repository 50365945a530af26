' Reads one operation header row from the header table of the operation's book and turns it into a
' new CLS_OperacionInfo, then attaches its detail lines. GetOperacion first asks CLS_MAESTRA for
' the header table name of OperacionInfo.Serie.BookId. It then selects the row whose num_doc
' equals OperacionInfo.Id and copies the issuer, receiver, totals, tax and fiscal-reference
' columns into the new object. Serie, FolioSerie, BookId and TipoComprobante come from the
' caller's object, not from the row. GetOperacionDetail runs last, on the filled result, and the
' method returns Nothing when no row matches.
Option Strict Off

Imports System.Data.SqlClient
Imports LORVAVEX.CFDLIB
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports Oracle.ManagedDataAccess.Client

Namespace DataLayer

    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject

#Region " Documento Interfaz "
#End Region

#Region "Documento Implementación"

#Region "Capa Datos"
        ''' <summary>
        ''' OperacionInfo must carry a Serie and an Id. Only the header table name and the Id are
        ''' used to find the row. TipoInfo is not read here and is only passed on to
        ''' GetOperacionDetail.
        ''' </summary>
        Public Function GetOperacion( _
                                ByVal TipoInfo As CLS_TipoComprobanteInfo, _
                                ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo

            Try
                Dim oResult As CLS_OperacionInfo = Nothing
                Dim oMaestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                ' The table depends on the book, so operations of different books are read from
                ' different header tables. If OperacionInfo.Serie is Nothing, this line throws
                ' before any query runs.
                Dim HeaderTableName As String = oMaestra.GetHeaderTableName(OperacionInfo.Serie.BookId)
                Dim sSql As String

                ' The table name and Id are formatted straight into the SQL text. Because of the
                ' num_doc>0 condition, an Id of 0 or below never matches, so oResult stays
                ' Nothing. For example, Id 57 on table T gives "select * from T where
                ' (num_doc>0)and(num_doc=57)".
                sSql = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", HeaderTableName, OperacionInfo.Id)

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionString)
                ' An empty or missing table skips all mapping, and the detail lines are not
                ' loaded. If several rows share the num_doc, only the first one is used.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim dr = dt.Rows(0)
                    oResult = New CLS_OperacionInfo
                    oResult.Id = CInt(dr("num_doc"))
                    oResult.FechaFactura = CDate(dr("fha_alta"))

                    ' ToString on a DBNull value gives an empty string. These text properties
                    ' therefore get "" rather than Nothing when the column is null.
                    oResult.FormaPago = dr("FormaDePago").ToString()
                    oResult.CondicionesPago = dr("CondicionesPago").ToString()
                    oResult.MotivoDescuento = dr("MotivoDescuento").ToString()
                    oResult.MetodoPago = dr("MetodoDePago").ToString()

                    ' Moneda is trimmed, but the ExpedidoEn fields below are copied untrimmed. The
                    ' Receptor fields further down are all trimmed.
                    oResult.Moneda = dr("Moneda").ToString().Trim()
                    ' A null Paridad becomes 0. IIf evaluates both arms, so the column is read
                    ' twice, and the Object result is then converted by CDec.
                    oResult.Paridad = CDec(IIf(Not IsDBNull(dr("Paridad")), dr("Paridad"), 0))
                    oResult.ExpedidoEn.Nombre = dr("ExpedidoEn").ToString()
                    oResult.ExpedidoEn.Calle = dr("ExpCalle").ToString()
                    oResult.ExpedidoEn.NoExterior = dr("ExpNoExterior").ToString()
                    oResult.ExpedidoEn.NoInterior = dr("ExpNoInterior").ToString()
                    oResult.ExpedidoEn.Referencia = dr("ExpReferencia").ToString()
                    oResult.ExpedidoEn.Colonia = dr("ExpColonia").ToString()
                    oResult.ExpedidoEn.Localidad = dr("ExpLocalidad").ToString()
                    oResult.ExpedidoEn.Municipio = dr("ExpMunicipio").ToString()
                    oResult.ExpedidoEn.Estado = dr("ExpEstado").ToString()
                    oResult.ExpedidoEn.Pais = dr("ExpPais").ToString()
                    oResult.ExpedidoEn.CodigoPostal = dr("ExpCodigoPostal").ToString()
                    oResult.ExpedidoEn.LugarExpedicion = dr("ExpLugarExpedicion").ToString()

                    oResult.Receptor.ClaveCliente = dr("ClaveCliente").ToString().Trim()
                    oResult.Receptor.RFC = dr("RFC").ToString().Trim()
                    oResult.Receptor.NombreComercial = dr("NombreComercial").ToString().Trim()
                    oResult.Receptor.RazonSocial = dr("RazonSocial").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Calle = dr("Calle").ToString().Trim()
                    oResult.Receptor.DomicilioFical.NoExterior = dr("noExterior").ToString().Trim()
                    oResult.Receptor.DomicilioFical.NoInterior = dr("noInterior").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Referencia = dr("Referencia").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Colonia = dr("Colonia").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Localidad = dr("Localidad").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Municipio = dr("Municipio").ToString().Trim()
                    oResult.Receptor.DomicilioFical.Estado = dr("Estado").ToString().Trim()
                    ' The country is stored on Receptor itself, while the other address parts go
                    ' on Receptor.DomicilioFical.
                    oResult.Receptor.Pais = dr("Pais").ToString().Trim()
                    oResult.Receptor.DomicilioFical.CodigoPostal = dr("CodigoPostal").ToString().Trim()
                    oResult.Receptor.Email = dr("Email").ToString().Trim()

                    ' All seven amounts fall back to 0 when null. The column names differ from the
                    ' property names: TOT_importe feeds Subtotal, numIVA feeds TasaIva,
                    ' IvaCalculado feeds TotalIva and TotalAPagar feeds TotalImporte.
                    oResult.Subtotal = CDec(IIf(Not IsDBNull(dr("TOT_importe")), dr("TOT_importe"), 0))
                    oResult.DescuentoImporte = CDec(IIf(Not IsDBNull(dr("Descuento")), dr("Descuento"), 0))
                    oResult.TasaIva = CDec(IIf(Not IsDBNull(dr("numIVA")), dr("numIVA"), 0))
                    oResult.TotalIva = CDec(IIf(Not IsDBNull(dr("IvaCalculado")), dr("IvaCalculado"), 0))
                    oResult.TotalImporte = CDec(IIf(Not IsDBNull(dr("TotalAPagar")), dr("TotalAPagar"), 0))
                    oResult.IvaRetenido = CDec(IIf(Not IsDBNull(dr("RetencionIVA")), dr("RetencionIVA"), 0))
                    oResult.IsrRetenido = CDec(IIf(Not IsDBNull(dr("RetencionISR")), dr("RetencionISR"), 0))
                    ' From here on, a null column leaves the property unassigned instead of
                    ' forcing 0 or an empty string. The property then keeps whatever value the new
                    ' object already holds.
                    If Not IsDBNull(dr("ISHPorciento")) Then
                        oResult.ISHPorciento = CDec(dr("ISHPorciento"))
                    End If
                    If Not IsDBNull(dr("ImpLocRetenidoDesc")) Then
                        oResult.ImpLocRetenidoDescripcion = CStr(dr("ImpLocRetenidoDesc"))
                    End If
                    If Not IsDBNull(dr("ImpLocRetenidoTasa")) Then
                        oResult.ImpLocRetenidoTasa = CDec(dr("ImpLocRetenidoTasa"))
                    End If
                    If Not IsDBNull(dr("ImpLocRetenidoImporte")) Then
                        oResult.ImpLocRetenidoImporte = CDec(dr("ImpLocRetenidoImporte"))
                    End If
                    If Not IsDBNull(dr("ImpLocTrasladoDesc")) Then
                        oResult.ImpLocTrasladoDescripcion = CStr(dr("ImpLocTrasladoDesc"))
                    End If
                    If Not IsDBNull(dr("ImpLocTrasladoTasa")) Then
                        oResult.ImpLocTrasladoTasa = CDec(dr("ImpLocTrasladoTasa"))
                    End If
                    If Not IsDBNull(dr("ImpLocTrasladoImporte")) Then
                        oResult.ImpLocTrasladoImporte = CDec(dr("ImpLocTrasladoImporte"))
                    End If
                    ' A null IsGenerated is read as False.
                    oResult.IsGenerated = CBool(IIf(Not IsDBNull(dr("IsGenerated")), dr("IsGenerated"), False))
                    ' These four values are taken from the input, so the result keeps the caller's
                    ' Serie object and folio. BookId is taken from the Serie rather than from the
                    ' row.
                    oResult.Serie = OperacionInfo.Serie
                    oResult.FolioSerie = OperacionInfo.FolioSerie
                    oResult.BookId = OperacionInfo.Serie.BookId
                    oResult.TipoComprobante = OperacionInfo.TipoComprobante
                    oResult.NumCtaPago = dr("NumCtaPago").ToString().Trim()
                    oResult.FolioFiscalOriginal = dr("FolioFiscalOrig").ToString().Trim()
                    oResult.SerieFolioFiscalOriginal = dr("SerieFolioFiscalOrig").ToString().Trim()
                    If Not IsDBNull(dr("FechaFolioFiscalOrig")) Then
                        oResult.FechaFolioFiscalOriginal = CDate(dr("FechaFolioFiscalOrig"))
                    End If
                    If Not IsDBNull(dr("MontoFolioFiscalOrig")) Then
                        oResult.MontoFolioFiscalOriginal = CDec(dr("MontoFolioFiscalOrig"))
                    End If
                    If Not IsDBNull(dr("Departamento")) Then
                        oResult.Departamento = CStr(dr("Departamento"))
                    End If
                    If Not IsDBNull(dr("CveCtaContable")) Then
                        oResult.CveCtaContable = CStr(dr("CveCtaContable"))
                    End If
                    If Not IsDBNull(dr("TipoRelacionCFDIRelacionado")) Then
                        oResult.TipoRelacionCFDIRelacionado = CStr(dr("TipoRelacionCFDIRelacionado"))
                    End If
                    If Not IsDBNull(dr("UUIDCFDIRelacionado")) Then
                        oResult.UUIDCFDIRelacionado = CStr(dr("UUIDCFDIRelacionado"))
                    End If
                    If Not IsDBNull(dr("ResidenciaFiscal")) Then
                        oResult.ResidenciaFiscal = CStr(dr("ResidenciaFiscal"))
                    End If
                    If Not IsDBNull(dr("NumRegIdTrib")) Then
                        oResult.NumRegIdTrib = CStr(dr("NumRegIdTrib"))
                    End If
                    If Not IsDBNull(dr("UsoCFDI")) Then
                        oResult.UsoCFDI = CStr(dr("UsoCFDI"))
                    End If
                    oResult.UUID = dr("UUID").ToString().Trim()

                    oResult.cxcFolioPoliza = dr("cxcFolioPoliza").ToString().Trim()
                    oResult.cxcFolioPolizaCanc = dr("cxcFolioPolizaCanc").ToString().Trim()
                    oResult.CveCtaContablePago = dr("CveCtaContablePago").ToString().Trim()
                    If Not IsDBNull(dr.Item("Propina")) Then
                        oResult.Propina = CDec(dr("Propina"))
                    End If
                    ' A null here turns into an empty string and is skipped. Otherwise the trimmed
                    ' text is converted with CBool, so "True" gives True and "False" gives False.
                    If dr.Item("IsCancelled").ToString().Trim() <> String.Empty Then
                        oResult.IsCancelled = CBool(dr("IsCancelled").ToString().Trim())
                    End If
                    If Not IsDBNull(dr.Item("IDCliente")) Then
                        oResult.IDCliente = CInt(dr("IDCliente"))
                    End If

                    ' The two environmental-tax values, like the ImpuestosLocales text below, are
                    ' assigned only when present.
                    If Not IsDBNull(dr.Item("ImpSanAmbientalPorciento")) Then
                        oResult.ImpSanAmbientalPorciento = CDec(dr.Item("ImpSanAmbientalPorciento"))
                    End If
                    If Not IsDBNull(dr.Item("ImpSanAmbientalImporte")) Then
                        oResult.ImpSanAmbientalImporte = CDec(dr.Item("ImpSanAmbientalImporte"))
                    End If

                    If Not IsDBNull(dr.Item("ImpuestosLocales")) Then
                        oResult.ImpuestosLocales = CStr(dr.Item("ImpuestosLocales"))
                    End If

                    ' The detail query runs only after Id, BookId, Serie and TipoComprobante have
                    ' been set on oResult. GetOperacionDetail therefore receives the fully filled
                    ' header rather than the caller's input object.
                    oResult.Detalle = GetOperacionDetail(TipoInfo, oResult)

                End If
                ' The result is Nothing when no row was found.
                Return oResult
            Catch ex As Exception
                ' Any failure, from the table name lookup, the query or a cast, is thrown again to
                ' the caller, and no partial result is returned.
                Throw ex
            End Try
        End Function

#End Region

#End Region

    End Class

End Namespace
