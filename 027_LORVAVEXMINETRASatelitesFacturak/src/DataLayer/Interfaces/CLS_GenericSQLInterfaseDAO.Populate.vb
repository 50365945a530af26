' Builds one CLS_InterfaseGenericOperationInfo invoice object from one row of the interface table.
' It fills folio, series, dates, payment data, branch address, receiver and delivery data,
' amounts, shipment notes and related-CFDI fields. A CLS_Book instance checks which catalog books
' exist: the series book can supply a default series, the branch book supplies the issuing
' address, and the document-type book sets the number of copies and the relation type. Amounts in
' a currency other than pesos are multiplied by the row's parity. Any failure is written to the
' console and rethrown as a new exception that carries only the original message.
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Imports LORVAVEX.package.lowLevelWriter
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.OCR
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Windows.Forms
Imports DevExpress
Imports SpreadsheetGear
Imports Procnasa.Database
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.DAO.InterfaceConfig
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.EDICFD
Imports CFDEntities = LORVAVEX.MINETRA.Satelites.Facturak.CFD.Entities
Imports CFDBAL_Helper = LORVAVEX.MINETRA.Satelites.Facturak.CFD.BusinessLayer.HelperBAL
Imports CFDBAL = LORVAVEX.MINETRA.Satelites.Facturak.CFD.BusinessLayer
Imports Facturak_VB_Bridge
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.EDICFD
Imports Ionic.Zip
Imports BSatelitesIngresos.EntityObjects
Imports System.ServiceModel
Imports BSatelitesIngresos.ServiceLogic
Imports BSatelitesIngresos.BusinessLayer


Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Methods"

        ''' <summary>
        ''' Obtiene un objeto a partir de una fila de datos
        ''' </summary>
        ''' <param name="datarow">Una fila de datos</param>
        ''' <returns>Un objeto de tipo CLS_InterfaseGenericOperationInfo</returns>
        Private Function PopulateGenericOperationInfo(ByVal datarow As System.Data.DataRow) As CLS_InterfaseGenericOperationInfo
            ' Everything runs inside this Try, so every failure is rethrown by the catch block at
            ' the end with the same message format. That includes a column name missing from the
            ' table, a bad conversion, or a branch that is not found.
            Try
                ' A Nothing row reaches the Else branch, and its exception is caught and rewrapped
                ' too, so the caller sees "populate() failed. Reason: Data row cannot be null.."
                ' rather than the bare message.
                If datarow Is Nothing = False Then
                    Dim genericinterfaseinfo As New CLS_InterfaseGenericOperationInfo
                    Dim fecha As System.DateTime
                    ' Nothing assigned to an Integer is 0, and the value is always replaced by one
                    ' of the two branches of the dFechaEmision test below.
                    Dim idSucursal As Integer = Nothing
                    With datarow
                        If Not IsDBNull(.Item("nId")) Then
                            ' Val reads only the leading numeric part of the text, so "12abc"
                            ' gives 12 and "abc" gives 0. CInt then rounds the Double it returns.
                            genericinterfaseinfo.Id = CInt(Val(.Item("nId")))
                        End If

                        If Not IsDBNull(.Item("sFolioFiscal")) Then
                            ' Val gives 0 for text that starts with a non-numeric character, and
                            ' that zero triggers the cFolio fallback just below.
                            genericinterfaseinfo.FolioNumber = Val(.Item("sFolioFiscal"))
                        End If

                        ' Fallback order: a fiscal folio of 0 (null, zero or non-numeric) is
                        ' replaced by cFolio. If both give 0, FolioNumber stays 0.
                        If genericinterfaseinfo.FolioNumber = 0 Then
                            If Not IsDBNull(.Item("cFolio")) Then
                                genericinterfaseinfo.FolioNumber = Val(.Item("cFolio"))
                            End If
                        End If


                        ' One CLS_Book instance serves all three book-existence checks in this
                        ' method: series, branch and document type.
                        Dim bookcfd As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                        bookcfd.ConnectionString = FacturakConnectionString
                        ' A null or blank series is filled from the series catalog. A non-blank
                        ' value is taken as given, trimmed.
                        If IsDBNull(.Item("sSerie")) OrElse .Item("sSerie").ToString.Trim = String.Empty Then

                            ' Checking that the series book exists first keeps GetSeriesTable from
                            ' being called when that catalog is absent.
                            If bookcfd.ChkifBookExists(CLS_SerieDAO.BookName) = True Then
                                Dim serieBAL As New BusinessLayer.CLS_SerieBAL
                                Dim tbSerie As DataTable = serieBAL.GetSeriesTable

                                If tbSerie IsNot Nothing Then

                                    If tbSerie.Rows.Count > 0 Then
                                        ' The default applies only when the catalog holds exactly
                                        ' one series. With one row "A", FolioSerie becomes "A".
                                        ' With zero rows or with "A" and "B", FolioSerie keeps its
                                        ' default value.
                                        If tbSerie.Rows.Count = 1 Then
                                            genericinterfaseinfo.FolioSerie = tbSerie.Rows(0).Item("sSerie").ToString().Trim()
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            ' Surrounding spaces are removed, so " A " is stored as "A".
                            genericinterfaseinfo.FolioSerie = .Item("sSerie").ToString().Trim()
                        End If

                        If Not IsDBNull(.Item("sVersionCFDI")) Then
                            ' validaVersion is called as a statement with the trimmed version. Any
                            ' exception it raises ends population through the catch block.
                            validaVersion(.Item("sVersionCFDI").ToString().Trim())
                        End If

                        ' A DBNull value, the literal text "NULL", blank text or any other
                        ' non-numeric text falls back to branch 1. The last part of the test also
                        ' covers the blank case, because blank text is never numeric.
                        If IsDBNull(.Item("dFechaEmision")) OrElse (.Item("dFechaEmision").ToString.Trim = "NULL") OrElse (IsNumeric(.Item("dFechaEmision").ToString.Trim) = False OrElse (.Item("dFechaEmision").ToString.Trim = String.Empty)) Then
                            ' Fallback branch id is 1. For example "NULL", "" or "abc" all give 1,
                            ' while "3" gives 3.
                            idSucursal = 1
                        Else
                            ' The implicit conversion to Integer throws on values out of range, and
                            ' the catch block below wraps that error.
                            idSucursal = .Item("dFechaEmision")
                        End If

                        ' The current time is the default when the row has no expedition date.
                        genericinterfaseinfo.FechaFactura = DateTime.Now

                        If Not IsDBNull(.Item("dFechaExpedicion")) Then
                            ' CDate throws on text it cannot read as a date, and the catch block
                            ' then rewraps that error.
                            genericinterfaseinfo.FechaFactura = CDate(.Item("dFechaExpedicion"))
                            fecha = genericinterfaseinfo.FechaFactura
                            ' A time of exactly 00:00:00 counts as a date-only value. If the
                            ' program runs at 14:05:09, the invoice keeps its stored day and gets
                            ' 14:05:09 as its time.
                            If fecha.Hour = 0 AndAlso fecha.Minute = 0 AndAlso fecha.Second = 0 Then
                                'Si es la misma fecha, se toma la hora de la computadora para que no sea modificada la posición del CFDI en el CSV 
                                'para efectos de carga de información de los pagos
                                genericinterfaseinfo.FechaFactura = New System.DateTime(fecha.Year, fecha.Month, fecha.Day, Now.Hour, Now.Minute, Now.Second)
                            End If
                        End If

                        ' These text columns have no DBNull check. A null value turns into an
                        ' empty string through ToString, and a column missing from the table
                        ' throws.
                        genericinterfaseinfo.FormaPago = .Item("sFormaPago").ToString.Trim
                        genericinterfaseinfo.CondicionesPago = .Item("sCondicionesPago").ToString.Trim
                        genericinterfaseinfo.MetodoPago = .Item("sMetodoPago").ToString.Trim
                        genericinterfaseinfo.MotivoDescuento = .Item("sMotivoDescuento").ToString.Trim
                        genericinterfaseinfo.Moneda = .Item("sMoneda").ToString.Trim
                        ' The parity is converted from trimmed text with the current culture. A
                        ' null dePar becomes empty text, which Convert.ToDecimal rejects, so every
                        ' row must carry a parity. "17.5" gives 17.5 where the culture uses a dot
                        ' as decimal separator.
                        genericinterfaseinfo.Paridad = Convert.ToDecimal(.Item("dePar").ToString.Trim)
                        genericinterfaseinfo.NumeroControl = .Item("nControl").ToString.Trim
                        genericinterfaseinfo.NumeroOrden = .Item("nOrden").ToString.Trim
                        genericinterfaseinfo.NumeroRemision = .Item("nNumRemision").ToString.Trim

                        ' The branch id is set even when the branch book does not exist. Only the
                        ' address fields below depend on that book.
                        genericinterfaseinfo.Sucursal.Id = idSucursal

                        If bookcfd.ChkifBookExists(CLS_SucursalDAO.BookName) = True Then
                            Dim sucursalbal As New BusinessLayer.CLS_SucursalBAL
                            sucursalbal.ConnectionString = FacturakConnectionString
                            ' When FacturakConnectionString is Nothing, the branch lookup falls
                            ' back to the class's ConnectionString.
                            If sucursalbal.ConnectionString Is Nothing Then
                                sucursalbal.ConnectionString = ConnectionString
                            End If
                            Dim sucursalinfo As CLS_SurcursalInfo = sucursalbal.GetSucursal(idSucursal)
                            If sucursalinfo Is Nothing = True Then
                                ' A branch id with no catalog entry is fatal. For example,
                                ' dFechaEmision "7" with no branch 7 stops population with this
                                ' message, which the catch block wraps.
                                Throw New System.Exception(String.Format("No se ha definido la sucursal ""{0}"" para este CFD.", idSucursal))
                            End If
                            ' The address is copied field by field into the invoice's own Sucursal
                            ' object rather than replacing that object with sucursalinfo.
                            genericinterfaseinfo.Sucursal.Nombre = sucursalinfo.Nombre
                            genericinterfaseinfo.Sucursal.Calle = sucursalinfo.Calle
                            genericinterfaseinfo.Sucursal.CodigoPostal = sucursalinfo.CodigoPostal
                            genericinterfaseinfo.Sucursal.Colonia = sucursalinfo.Colonia
                            genericinterfaseinfo.Sucursal.Estado = sucursalinfo.Estado
                            genericinterfaseinfo.Sucursal.Localidad = sucursalinfo.Localidad
                            genericinterfaseinfo.Sucursal.Municipio = sucursalinfo.Municipio
                            genericinterfaseinfo.Sucursal.NoExterior = sucursalinfo.NoExterior
                            genericinterfaseinfo.Sucursal.NoInterior = sucursalinfo.NoInterior
                            genericinterfaseinfo.Sucursal.Pais = sucursalinfo.Pais
                            genericinterfaseinfo.Sucursal.Referencia = sucursalinfo.Referencia
                            genericinterfaseinfo.Sucursal.LugarExpedicion = sucursalinfo.LugarExpedicion
                        End If

                        ' Receiver data is plain trimmed text, and null columns become empty
                        ' strings, the same as the payment fields above.
                        genericinterfaseinfo.Receptor.ClaveCliente = .Item("sClaveCliente").ToString.Trim
                        genericinterfaseinfo.Receptor.Rfc = .Item("sRFC").ToString.Trim
                        genericinterfaseinfo.Receptor.NombreComercial = .Item("sNombreComercial").ToString.Trim
                        genericinterfaseinfo.Receptor.RazonSocial = .Item("sRazonSocial").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Calle = .Item("sCalleReceptor").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.noExterior = .Item("sNumeroExterior").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.noInterior = .Item("sNumeroInterior").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Referencia = .Item("sReferencia").ToString.Trim

                        genericinterfaseinfo.Receptor.DomicilioFical.Colonia = .Item("sColoniaReceptor").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Localidad = .Item("sLocalidad").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Municipio = .Item("sDelegacionMunicipio").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Estado = .Item("sEstado").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.Pais = .Item("sPais").ToString.Trim
                        genericinterfaseinfo.Receptor.DomicilioFical.CodigoPostal = .Item("sCodigoPostal").ToString.Trim

                        genericinterfaseinfo.Receptor.Email = .Item("sCorreoElectronico").ToString.Trim

                        '-v2.2
                        genericinterfaseinfo.EntregarA.NombreComercial = .Item("sEntregaNombreComercial").ToString.Trim
                        ' Delivery data covers only these four fields. Any other part of the
                        ' delivery address keeps its default.
                        genericinterfaseinfo.EntregarA.RazonSocial = .Item("sEntregaRazonSocial").ToString.Trim
                        genericinterfaseinfo.EntregarA.DomicilioFical.Colonia = .Item("sEntregaColonia").ToString.Trim
                        genericinterfaseinfo.EntregarA.DomicilioFical.Estado = .Item("sEntregaEstado").ToString.Trim
                        '-v2.2

                        If Not IsDBNull(.Item("nImporte")) Then
                            ' Each amount is assigned only when its column is not null, so a null
                            ' keeps the property's default. The values read here are still in
                            ' pesos until the conversion below.
                            genericinterfaseinfo.Subtotal = Convert.ToDecimal(.Item("nImporte"))
                        End If

                        If Not IsDBNull(.Item("nPorcentajeDescuento")) Then
                            ' The percentage fields read in this block are never multiplied by the
                            ' parity in the conversion below.
                            genericinterfaseinfo.DescuentoPorciento = Convert.ToDecimal(.Item("nPorcentajeDescuento"))

                        End If
                        If Not IsDBNull(.Item("nImporteDescuento")) Then
                            genericinterfaseinfo.DescuentoImporte = Convert.ToDecimal(.Item("nImporteDescuento"))
                        End If

                        If Not IsDBNull(.Item("nIVARetenido")) Then
                            genericinterfaseinfo.IvaRetenido = Convert.ToDecimal(.Item("nIVARetenido"))
                        End If

                        If Not IsDBNull(.Item("nISRRetenido")) Then
                            genericinterfaseinfo.IsrRetenido = Convert.ToDecimal(.Item("nISRRetenido"))
                        End If

                        ' The IEPS columns are optional. Contains is tested first, and AndAlso
                        ' then skips reading Item for a table without the column, which would
                        ' otherwise throw.
                        If datarow.Table.Columns.Contains("nIEPS") = True AndAlso Not IsDBNull(datarow.Item("nIEPS")) Then
                            genericinterfaseinfo.IepsImporte = Convert.ToDecimal(datarow.Item("nIEPS"))

                        End If

                        If datarow.Table.Columns.Contains("nIEPSPorciento") = True AndAlso Not IsDBNull(datarow.Item("nIEPSPorciento")) Then
                            genericinterfaseinfo.IepsPorciento = Convert.ToDecimal(datarow.Item("nIEPSPorciento"))
                        End If

                        If Not IsDBNull(.Item("nIVATasa")) Then
                            genericinterfaseinfo.TasaIva = Convert.ToDecimal(.Item("nIVATasa"))
                        End If
                        If Not IsDBNull(.Item("nIVAImporte")) Then
                            genericinterfaseinfo.TotalIva = Convert.ToDecimal(.Item("nIVAImporte"))
                        End If

                        ' The nIImp columns feed the ISH amount and percentage. Only the amount is
                        ' converted by the parity below.
                        If Not IsDBNull(.Item("nIImpImporte")) Then
                            genericinterfaseinfo.ISHImporte = Convert.ToDecimal(.Item("nIImpImporte"))
                        End If

                        If Not IsDBNull(.Item("nIImpPorcentaje")) Then
                            genericinterfaseinfo.ISHPorciento = Convert.ToDecimal(.Item("nIImpPorcentaje"))
                        End If

                        If Not IsDBNull(.Item("nImporteTotal")) Then
                            genericinterfaseinfo.TotalImporte = Convert.ToDecimal(.Item("nImporteTotal"))
                        End If

                        'NOTA: El archivo de interfase nativo, viene completamente en pesos mexicanos independientemente de la moneda indicada
                        'entonces es necesario convertir todos los importes a 2 decimales en la moneda en la que se está facturando,
                        'basado en la paridad indicada en el archivo.
                        If String.Compare(genericinterfaseinfo.Moneda.Trim, CURRENCY_MXN, True) <> 0 AndAlso String.Compare(genericinterfaseinfo.Moneda.Trim, MONEDA_CLV_MXN, True) <> 0 Then
                            ' The comparison ignores case and checks both peso codes. With Moneda
                            ' "USD", Paridad 20 and nImporte 1000, Subtotal becomes 20000.
                            ' DescuentoPorciento, IepsPorciento, TasaIva and ISHPorciento are left
                            ' as read.
                            genericinterfaseinfo.Subtotal = genericinterfaseinfo.Subtotal * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.DescuentoImporte = genericinterfaseinfo.DescuentoImporte * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.IvaRetenido = genericinterfaseinfo.IvaRetenido * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.IsrRetenido = genericinterfaseinfo.IsrRetenido * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.IepsImporte = genericinterfaseinfo.IepsImporte * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.TotalIva = genericinterfaseinfo.TotalIva * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.TotalImporte = genericinterfaseinfo.TotalImporte * genericinterfaseinfo.Paridad
                            genericinterfaseinfo.ISHImporte = genericinterfaseinfo.ISHImporte * genericinterfaseinfo.Paridad
                        End If

                        ' Status and the Facturak folio fields are read as stored, without the
                        ' series-catalog fallback used for FolioSerie.
                        genericinterfaseinfo.Estatus = .Item("cEstatus").ToString.Trim

                        If Not IsDBNull(.Item("cFolio")) Then
                            ' The same cFolio column is read at the fallback above with Val, which
                            ' turns non-numeric text into 0. CLng here throws on such text
                            ' instead, so a non-numeric cFolio fails the whole row.
                            genericinterfaseinfo.FacturakFolio = CLng(.Item("cFolio"))
                        End If

                        genericinterfaseinfo.FacturakSerie = .Item("cSerie").ToString.Trim
                        genericinterfaseinfo.FacturakSerieFolio = .Item("cSerieFolio").ToString.Trim

                        ' The five free-text notes map one to one onto Observaciones1 to
                        ' Observaciones5, and null becomes an empty string.
                        genericinterfaseinfo.Observaciones1 = .Item("sNota1").ToString.Trim
                        genericinterfaseinfo.Observaciones2 = .Item("sNota2").ToString.Trim
                        genericinterfaseinfo.Observaciones3 = .Item("sNota3").ToString.Trim
                        genericinterfaseinfo.Observaciones4 = .Item("sNota4").ToString.Trim
                        genericinterfaseinfo.Observaciones5 = .Item("sNota5").ToString.Trim

                        ''MODIFICACIONES (Embarque)
                        genericinterfaseinfo.Observaciones6 = .Item("sTransportador").ToString.Trim 'Tansportador desgrosado
                        ' The shipment fields fill Observaciones6 to Observaciones10, so code that
                        ' reads these slots must expect shipment data in them.
                        genericinterfaseinfo.Observaciones7 = .Item("sPlacaVehiculo").ToString.Trim 'Placas desgrosado
                        genericinterfaseinfo.Observaciones8 = .Item("sNumeroGuia").ToString.Trim    'Número Guía desgrosado
                        genericinterfaseinfo.Observaciones9 = .Item("snNumeroContenedor").ToString.Trim        'Numero del contenedor  (ANTES snPedimento)
                        genericinterfaseinfo.Observaciones10 = .Item("sNumSello").ToString.Trim     'Número del sello
                        ''MODIFICACIONES (Embarque)

                        'v2.3
                        If Not IsDBNull(.Item("nExtraNum1")) Then
                            ' For the extra numbers, Val yields 0 for non-numeric text instead of
                            ' throwing. A null column keeps the property's default.
                            genericinterfaseinfo.ExtraNumerico1 = Val(.Item("nExtraNum1"))

                        End If
                        If Not IsDBNull(.Item("nExtraNum2")) Then
                            genericinterfaseinfo.ExtraNumerico2 = Val(.Item("nExtraNum2"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum3")) Then
                            genericinterfaseinfo.ExtraNumerico3 = Val(.Item("nExtraNum3"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum4")) Then
                            genericinterfaseinfo.ExtraNumerico4 = Val(.Item("nExtraNum4"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum5")) Then
                            genericinterfaseinfo.ExtraNumerico5 = Val(.Item("nExtraNum5"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum6")) Then
                            genericinterfaseinfo.ExtraNumerico6 = Val(.Item("nExtraNum6"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum7")) Then
                            genericinterfaseinfo.ExtraNumerico7 = Val(.Item("nExtraNum7"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum8")) Then
                            genericinterfaseinfo.ExtraNumerico8 = Val(.Item("nExtraNum8"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum9")) Then
                            genericinterfaseinfo.ExtraNumerico9 = Val(.Item("nExtraNum9"))
                        End If
                        If Not IsDBNull(.Item("nExtraNum10")) Then
                            genericinterfaseinfo.ExtraNumerico10 = Val(.Item("nExtraNum10"))
                        End If


                        ' The PDF file column is optional. Both the column and a non-null value
                        ' are required before PDFFile is set.
                        If datarow.Table.Columns.Contains("sPDFFile") = True Then
                            If Not IsDBNull(datarow.Item("sPDFFile")) Then
                                genericinterfaseinfo.PDFFile = datarow.Item("sPDFFile").ToString.Trim
                            End If
                        End If


                        genericinterfaseinfo.NumCtaPago = .Item("sNumCtaPago").ToString.Trim
                        'v2.3

                        If Not IsDBNull(.Item("nMontoFoliofiscalOrig")) Then
                            ' Val keeps a non-numeric original amount from failing the row, while
                            ' the original date below uses CDate and does throw on bad text.
                            genericinterfaseinfo.MontoFolioFiscalOriginal = Val(.Item("nMontoFoliofiscalOrig"))
                        End If

                        genericinterfaseinfo.SerieFolioFiscalOriginal = .Item("sSerieFolioFiscalOrig").ToString.Trim
                        genericinterfaseinfo.FolioFiscalOriginal = .Item("sFoliofiscalOrig").ToString.Trim
                        If Not IsDBNull(.Item("sFechaFoliofiscalOrig")) Then
                            ' CDate throws on unreadable text, which aborts the row through the
                            ' catch block.
                            genericinterfaseinfo.FechaFolioFiscalOriginal = CDate(.Item("sFechaFoliofiscalOrig"))
                        End If

                        If bookcfd.ChkifBookExists(CLS_TipoComprobanteDAO.BookName) = True Then
                            Dim tipobal As New CLS_TipoComprobanteBAL
                            tipobal.ConnectionString = FacturakConnectionString
                            ' The document type is looked up by the trimmed nIdTipoCFD key. The
                            ' Select below reads TipoCfd directly, so a Nothing result ends in an
                            ' exception through the catch block.
                            Dim tipocomprobanteinfo As CLS_TipoComprobanteInfo = tipobal.GetTipoComprobanteByClave(.Item("nIdTipoCFD").ToString.Trim)
                            genericinterfaseinfo.TipoComprobante = tipocomprobanteinfo

                            ' Ingreso takes the invoice copy count, and Egreso takes the notes
                            ' copy count with relation type "01". Any other type leaves
                            ' Impresiones and the relation type unchanged.
                            Select Case genericinterfaseinfo.TipoComprobante.TipoCfd
                                Case TypeCFD.Ingreso
                                    genericinterfaseinfo.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                Case TypeCFD.Egreso
                                    genericinterfaseinfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    ' This "01" is only a default. A non-empty sTipoRelacion read
                                    ' further down overwrites it, so that assignment must stay
                                    ' after this one.
                                    genericinterfaseinfo.TipoRelacionCFDIRelacionado = "01"
                            End Select
                        End If

                        If Not IsDBNull(.Item("nEditable")) Then
                            ' The value is assigned without an explicit conversion, relying on
                            ' late conversion from Object to the property's type.
                            genericinterfaseinfo.esEditable = .Item("nEditable")
                        End If

                        ' Only the column's presence is checked here, and a null value becomes an
                        ' empty string through ToString.
                        If datarow.Table.Columns.Contains("sNameFiletxt") Then
                            genericinterfaseinfo.FacturakFileNameTXT = .Item("sNameFiletxt").ToString.Trim
                        End If

                        If datarow.Table.Columns.Contains("sRFCEmisor") AndAlso Not IsDBNull(datarow.Item("sRFCEmisor")) Then
                            ' The raw Object is assigned and converted implicitly. This happens
                            ' only when the column exists and is not null.
                            genericinterfaseinfo.RfcEmisor = datarow.Item("sRFCEmisor")
                        End If

                        ' The version was already passed to validaVersion above. A null value is
                        ' stored here as an empty string.
                        genericinterfaseinfo.Version = .Item("sVersionCFDI").ToString.Trim

                        genericinterfaseinfo.UsoCFDI = .Item("snUsoCFDI").ToString.Trim
                        ' AndAlso excludes DBNull before the comparison with String.Empty runs.
                        ' The comparison uses the untrimmed value, so " " passes and is stored as
                        ' "" after Trim.
                        If datarow.Table.Columns.Contains("sTipoRelacion") AndAlso Not IsDBNull(datarow.Item("sTipoRelacion")) AndAlso Not (datarow.Item("sTipoRelacion") = String.Empty) Then
                            genericinterfaseinfo.TipoRelacionCFDIRelacionado = .Item("sTipoRelacion").ToString.Trim
                        End If

                        If datarow.Table.Columns.Contains("snFoliofiscalOrigRel") AndAlso Not IsDBNull(datarow.Item("snFoliofiscalOrigRel")) AndAlso Not (datarow.Item("snFoliofiscalOrigRel") = String.Empty) Then
                            ' The related UUID follows the same optional-column, non-null and
                            ' non-empty pattern as the relation type.
                            genericinterfaseinfo.UUIDCFDIRelacionado = .Item("snFoliofiscalOrigRel").ToString.Trim
                        End If

                        If datarow.Table.Columns.Contains("snMontoFoliofiscalOrigRel") AndAlso Not IsDBNull(datarow.Item("snMontoFoliofiscalOrigRel")) AndAlso Not (datarow.Item("snMontoFoliofiscalOrigRel") = String.Empty) Then
                            ' The related amount is stored as trimmed text taken from the column,
                            ' not parsed by Val like the original amount above.
                            genericinterfaseinfo.MontoCFDisRelacionados = .Item("snMontoFoliofiscalOrigRel").ToString.Trim
                        End If

                        If datarow.Table.Columns.Contains("sResidenciaFiscal") AndAlso Not IsDBNull(datarow.Item("sResidenciaFiscal")) AndAlso Not (datarow.Item("sResidenciaFiscal") = String.Empty) Then
                            ' The fiscal residence and foreign tax id below are set only when
                            ' present and non-empty, and otherwise keep their defaults.
                            genericinterfaseinfo.ResidenciaFiscal = .Item("sResidenciaFiscal").ToString.Trim
                        End If

                        If datarow.Table.Columns.Contains("snNumregidtrib") AndAlso Not IsDBNull(datarow.Item("snNumregidtrib")) AndAlso Not (datarow.Item("snNumregidtrib") = String.Empty) Then
                            genericinterfaseinfo.NumRegIdTrib = .Item("snNumregidtrib").ToString.Trim
                        End If

                        ' The packing and consignee fields fill Observaciones11 to
                        ' Observaciones25, continuing the shipment slots started at
                        ' Observaciones6.
                        genericinterfaseinfo.Observaciones11 = .Item("sEmbMarcasBultos").ToString.Trim
                        genericinterfaseinfo.Observaciones12 = .Item("sEmbDescrip").ToString.Trim
                        genericinterfaseinfo.Observaciones13 = .Item("sEmbTipoEmbalaje").ToString.Trim
                        genericinterfaseinfo.Observaciones14 = .Item("sEmbNumBultos").ToString.Trim
                        genericinterfaseinfo.Observaciones15 = .Item("sEmbNumeroManifestacion").ToString.Trim 'Número de manifestacion desgrosado
                        genericinterfaseinfo.Observaciones16 = .Item("sEmbDestinatario").ToString.Trim 'Destinatario desgrosado
                        genericinterfaseinfo.Observaciones17 = .Item("sEmbCalleDestinatario").ToString.Trim  'Calle del destinatario desgrosado
                        genericinterfaseinfo.Observaciones18 = .Item("sEmbNoExteriorDestinatario").ToString.Trim 'Número exterior del destinatario desgrosado
                        genericinterfaseinfo.Observaciones19 = .Item("sEmbNoInteriorDestinatario").ToString.Trim 'Número interior del destinatario desgrosado
                        genericinterfaseinfo.Observaciones20 = .Item("sEmbColoniaDestinatario").ToString.Trim 'Colonia del destinatario desgrosado
                        genericinterfaseinfo.Observaciones21 = .Item("sEmbLocalidadDestinatario").ToString.Trim 'Localidad del destinatario desgrosado
                        genericinterfaseinfo.Observaciones22 = .Item("sEmbMunicipioDestinatario").ToString.Trim 'Municipio del destinatario desgrosado
                        genericinterfaseinfo.Observaciones23 = .Item("sEmbEstadoDestinatario").ToString.Trim    'Estado del destinatario desgrosado
                        genericinterfaseinfo.Observaciones24 = .Item("sEmbPaisDestinatario").ToString.Trim 'Pais del destinatario desgrosado
                        genericinterfaseinfo.Observaciones25 = .Item("sEmbCodigoPostalDestinatario").ToString.Trim 'Código postal del destinatario desgrosado

                        ''Tipo de cliente de pago código
                        If gGeneralConfig.TipoPagoClientes = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.Precodificados Then
                            genericinterfaseinfo.ExtraNumerico1 = CDec(IIf(Not IsDBNull(.Item("nExtraNum11")), .Item("nExtraNum11"), 0)) 'No. Documento mercantil
                            genericinterfaseinfo.TotalGravado0 = CDec(IIf(Not IsDBNull(.Item("nTotalGrav0")), .Item("nTotalGrav0"), 0)) 'Total de gravados a 0%
                            ' The parity is read again, this time directly as a number, and a null
                            ' column gives 0. The amounts converted above used the value from the
                            ' earlier text conversion.
                            genericinterfaseinfo.Paridad = CDec(IIf(Not IsDBNull(.Item("dePar")), .Item("dePar"), 0))

                            If String.Compare(genericinterfaseinfo.Moneda.Trim, CURRENCY_MXN, True) <> 0 AndAlso String.Compare(genericinterfaseinfo.Moneda.Trim, MONEDA_CLV_MXN, True) <> 0 Then
                                ' Only these two values are converted here, because the other
                                ' amounts were already multiplied above. With nExtraNum11 50 and
                                ' Paridad 20, ExtraNumerico1 becomes 1000.
                                genericinterfaseinfo.ExtraNumerico1 = genericinterfaseinfo.ExtraNumerico1 * genericinterfaseinfo.Paridad
                                genericinterfaseinfo.TotalGravado0 = genericinterfaseinfo.TotalGravado0 * genericinterfaseinfo.Paridad
                            End If
                        End If

                        ''ID Cliente
                        genericinterfaseinfo.IDCliente = CInt(If(Not IsDBNull(.Item("IdCliente")), .Item("IdCliente"), 0)) 'ID del cliente

                        'Impuestos locales
                        genericinterfaseinfo.ImpuestosLocales = CStr(If(Not IsDBNull(.Item("nImpuestosLocales")), .Item("nImpuestosLocales"), String.Empty))

                    End With
                    ' The object is returned only when every column read without a presence check
                    ' exists in the row's table.
                    Return genericinterfaseinfo
                Else
                    Throw New Exception("Data row cannot be null.")
                End If
            Catch ex As System.Exception
                ' The original message is embedded, so a failure with message X appears as
                ' "Critercia DAO - populate() failed. Reason: X.".
                Dim message As String = String.Format("Critercia DAO - populate() failed. Reason: {0}.", ex.Message)
                Console.WriteLine(message)
                ' The new exception carries only the text and has no inner exception, so the
                ' original exception type and stack trace are not passed to the caller.
                Throw New System.Exception(message)
            End Try
        End Function


#End Region

    End Class
End Namespace
