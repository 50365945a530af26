' Builds one accounting entry line (CLS_PolizaInfo) for a captured invoice and returns it. It
' reads the account key and department for the capture number from the PaBalaGetFacturasCuentaCont
' dataset, then gets the account description from CLS_CuentaContableBAL. It fills the remaining
' fields from the arguments, and the IVA flag switches the search keys, reference text, date and
' charge/credit side.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.Utilities

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessObjects.Sinf
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObjects.Procesos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Bitacora
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.SatelitesBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Periodicos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObjects.Facturas
Imports System.Net.Mail
Imports LORVAVEX.MINETRA.CoreFoundation.General.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Facturas
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Facturas
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Empresas
Imports LORVAVEX.MINETRA.queryNet.Parser

Namespace BusinessLayer.Procesos

    Partial Public Class CLS_ContabilizaBAL



        Private Function cargaPoliza(uuid As String, numCaptura As String, folio As String, importe As Double, numPoliza As String, serie As String, moneda As String, paridad As Double, fechaPoliza As Date, folioPoliza As Long, idCaptura As Integer, esIva As Boolean, opcion As Integer, conceptoServicio As String, cveDepartamento As String, numMovimiento As Integer) As CLS_PolizaInfo
            Dim polizaCopia As CLS_PolizaInfo
            Try
                Dim oPoliza As New CLS_PolizaInfo
                Dim l_poliza As CLS_PolizaInfo = oPoliza

                ' The capture number is put into the parameter text by String.Format, wrapped in
                ' doubled single quotes.
                Dim oContaBAL As New CLS_BookDataset("PaBalaGetFacturasCuentaCont",
                                                     String.Format("@iNumCapturaContab = ''{0}''", numCaptura))

                Dim l_CveCtaContable As String
                ' A missing or empty header table ends the build with an exception that names the
                ' capture number, so no entry is returned.
                If oContaBAL.HeaderTable Is Nothing OrElse oContaBAL.HeaderTable.Rows.Count <= 0 Then
                    Throw New Exception(String.Format("El ID: {0} no contiene informacion valida registrada", numCaptura))
                End If
                l_CveCtaContable = oContaBAL.HeaderTable.Rows(0)("CveCtaContable").ToString().Trim()
                ' A non-blank trimmed department from the first row replaces the cveDepartamento
                ' argument. A DBNull value reads as empty here, so the argument is kept.
                If Not String.IsNullOrEmpty(oContaBAL.HeaderTable.Rows(0)("CveDepartamento").ToString().Trim()) Then
                    cveDepartamento = oContaBAL.HeaderTable.Rows(0)("CveDepartamento").ToString().Trim()
                End If
                If Not String.IsNullOrWhiteSpace(l_CveCtaContable) Then
                    ' The first character of the account key becomes "@". For example, "1105"
                    ' becomes "@105", because Substring(1, Length - 1) keeps everything after the
                    ' first character.
                    l_CveCtaContable = String.Format("@{0}", l_CveCtaContable.Substring(1, l_CveCtaContable.Length - 1))
                End If

                l_poliza.CveBusqueda1 = "ORIGEN_VERDE"
                l_poliza.CveBusqueda2 = "ORIGEN_VERDE"
                ' IVA lines use IVA_TRASLAD_CLI as both search keys. All other lines keep
                ' ORIGEN_VERDE.
                If (esIva) Then
                    l_poliza.CveBusqueda1 = "IVA_TRASLAD_CLI"
                    l_poliza.CveBusqueda2 = "IVA_TRASLAD_CLI"
                End If
                l_poliza.Estatus = "1"
                l_poliza.CveCtaContable = l_CveCtaContable
                ' Falls back to the row's department, and then to "900", only when the possibly
                ' overridden argument is blank. The IsDBNull test is needed so that CStr never
                ' runs on a DBNull value.
                l_poliza.CveDepartamento = If(Not String.IsNullOrWhiteSpace(cveDepartamento), cveDepartamento, If(IsDBNull(oContaBAL.HeaderTable.Rows(0)("CveDepartamento")) = False AndAlso Not String.IsNullOrWhiteSpace(CStr(oContaBAL.HeaderTable.Rows(0)("CveDepartamento"))), oContaBAL.HeaderTable.Rows(0)("CveDepartamento").ToString().Trim(), "900"))
                l_poliza.EstatusDet = CStr(0)
                ' The lookup receives the "@"-prefixed key, the same value that is stored in
                ' CveCtaContable.
                Dim cuenta As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(l_CveCtaContable)
                l_poliza.DescripCuenta = cuenta.Descripcion


                ' For example, serie "A", folio "123" and key "@105" give "Regimen:612A123
                ' Cta:@105".
                l_poliza.ReferenciaMovto = "Regimen:612" + serie + folio + " Cta:" + l_CveCtaContable

                If (esIva) Then
                    l_poliza.ReferenciaMovto = "ICC:51110" + serie + folio + " Cta:" + l_CveCtaContable
                End If
                l_poliza.FechaPoliza = fechaPoliza

                ' IVA lines take today's date instead of fechaPoliza. MesProceso and AnioProceso
                ' below still come from fechaPoliza.
                If esIva Then
                    l_poliza.FechaPoliza = Now.Date
                End If
                l_poliza.FechaMovto = Now
                ' CInt narrows the Long folio, and a value outside the Integer range raises an
                ' OverflowException.
                l_poliza.FolioPoliza = CInt(folioPoliza)
                l_poliza.NumPoliza = numPoliza
                l_poliza.IdCapturaContable = idCaptura
                ' Zero or negative movement numbers become 1.
                l_poliza.NumMovimiento = If(numMovimiento > 0, numMovimiento, 1)
                If Not String.IsNullOrWhiteSpace(conceptoServicio) Then l_poliza.CopaConceptoServicio = conceptoServicio
                ' An IVA amount goes to Cargo unchanged, even if it is negative. Otherwise the
                ' sign picks the side: -250 gives Cargo 250 and Credito 0, while 0 or more goes to
                ' Credito.
                If esIva Then
                    l_poliza.Cargo = importe
                    l_poliza.Credito = 0
                Else
                    If importe < 0 Then
                        l_poliza.Cargo = importe * (-1)
                        l_poliza.Credito = 0
                    Else
                        l_poliza.Cargo = 0
                        l_poliza.Credito = importe

                    End If
                End If
                l_poliza.Moneda = moneda
                ' CStr formats the rate using the current culture.
                l_poliza.Paridad = CStr(paridad)
                l_poliza.NumReferencia = folio
                l_poliza.SerieReferencia = serie
                l_poliza.TipoMovimiento = "1"
                l_poliza.ReferPoliza = String.Empty
                l_poliza.MesProceso = Month(fechaPoliza)
                l_poliza.AnioProceso = Year(fechaPoliza)
                l_poliza.UUIDxml = uuid.ToString()

                ' Clearing this alias leaves oPoliza still referencing the same filled object,
                ' which is the one returned.
                l_poliza = Nothing
                polizaCopia = oPoliza


            Catch ex As Exception
                ' Any failure, including the missing-data exception above, goes back to the caller
                ' and no entry is returned.
                Throw ex
            End Try

            Return polizaCopia
        End Function

    End Class
End Namespace
