' Converts one database row describing a payment into a CLS_Pago object, and sets the CFD version
' on the shared general configuration. FillFacturasServiciosCreditoPagos reads each column by
' name, trims text values and copies optional columns only when they are not DBNull. It also reads
' MOD_General.gGeneralConfig to decide whether the tip and grand total columns apply, so that
' configuration must already be loaded before it runs. validaVersion loads that same configuration
' when it is absent and then overwrites its CFD version, so its effect reaches every later reader
' of the configuration.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports System.IO.Compression
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Windows.Forms

Namespace DataLayer.Interfaces


    Partial Public Class CLS_GenericSQLInterfaseDAO


        ''' <summary>
        ''' Builds a new payment object from the row. Four columns (account, RFC, payment form,
        ''' currency) are read without a DBNull check; DBNull.ToString yields an empty string, so a
        ''' null there becomes "" rather than an error. A column missing from the table, or a failed
        ''' conversion anywhere, is caught below and surfaces as a plain Exception with a prefixed
        ''' message.
        ''' </summary>
        Private Function FillFacturasServiciosCreditoPagos(pDataRow As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago

            Try

                If pDataRow IsNot Nothing Then

                    Dim oPagoInfo As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago

                    With oPagoInfo

                        If IsDBNull(pDataRow("FacturaId")) = False Then
                            ' Val parses the leading numeric part of the text, so "42abc" gives 42
                            ' and text with no leading digits gives 0.
                            .Id = Val(pDataRow("FacturaId"))
                        End If

                        .CuentaPago = pDataRow("CFD_NoCuentaPagoDDP").ToString.Trim
                        .RFC = pDataRow("CFD_RFCDDP").ToString.Trim

                        ' The current moment is the default when the payment date column is null;
                        ' it is not reformatted like a stored date.
                        .FechaPago = Date.Now

                        If IsDBNull(pDataRow("CFD_FechaDDP")) = False Then
                            ' The stored value is parsed with Convert.ToDateTime under the current
                            ' culture and reformatted as "yyyy-MM-dd", so any time of day is
                            ' dropped. Text the culture cannot parse throws and is wrapped by the
                            ' handler below.
                            .FechaPago = pDataRow("CFD_FechaDDP").ToString.Trim
                            .FechaPago = Convert.ToDateTime(.FechaPago).ToString("yyyy-MM-dd")
                        End If


                        Dim oBookBL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
                        oBookBL.ConnectionString = Me.ConnectionString

                        .FormaDePagoP = pDataRow("CFD_FormaDDP").ToString.Trim

                        .MonedaP = pDataRow("CFD_MonedaDPP").ToString.Trim

                        ' The exchange rate is read only for currencies other than "MXN", and the
                        ' comparison is case-sensitive, so "mxn" also reads it. An empty or
                        ' unparsable rate throws a FormatException, which is wrapped below; for
                        ' MXN, TipoCambioP keeps whatever value the new object starts with.
                        If .MonedaP.ToString <> "MXN" Then
                            .TipoCambioP = Convert.ToDecimal(pDataRow("CFD_TipoCambioPP").ToString.Trim)
                        End If

                        If IsDBNull(pDataRow("CFD_MontoDDP")) = False Then
                            ' The raw column value is assigned, relying on Visual Basic's implicit
                            ' conversion to the property's type.
                            .Monto = pDataRow("CFD_MontoDDP")
                        End If

                        If IsDBNull(pDataRow("CFD_NoOperacionDDP")) = False Then
                            .NumOperacion = pDataRow("CFD_NoOperacionDDP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_RFCEmisorCtaOrdDDP")) = False Then
                            .RfcEmisorCtaOrd = pDataRow("CFD_RFCEmisorCtaOrdDDP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_NombreBancoOrdExtDDP")) = False Then
                            .NomBancoOrdExt = pDataRow("CFD_NombreBancoOrdExtDDP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_CuentaOrdenanteDDP")) = False Then
                            .CtaOrdenante = pDataRow("CFD_CuentaOrdenanteDDP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_RFCEmisorDTD")) = False Then
                            .RfcEmisorCtaBen = pDataRow("CFD_RFCEmisorDTD").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_CtaBeneficiarioDTD")) = False Then
                            .CtaBeneficiario = pDataRow("CFD_CtaBeneficiarioDTD").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_TipoCadenaPagoTCP")) = False Then
                            .TipoCadPago = pDataRow("CFD_TipoCadenaPagoTCP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_CertPagoPC")) = False Then
                            .CertPago = pDataRow("CFD_CertPagoPC").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_CadenaCPPCP")) = False Then
                            .CadPago = pDataRow("CFD_CadenaCPPCP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_SelloPSP")) = False Then
                            .SelloPago = pDataRow("CFD_SelloPSP").ToString.Trim
                        End If

                        If IsDBNull(pDataRow("CFD_NumControl")) = False Then
                            .NoDeControl = pDataRow("CFD_NumControl").ToString.Trim
                        End If


                        '' Agregue esta validación para validar que campos son los que se rellenan
                        If MOD_General.gGeneralConfig.TipoPagoClientes <> CLS_GeneralConfigInfo.eTipoClientePago.NoAplica Then

                            ' These two columns are read only when the client payment type setting
                            ' is anything other than NoAplica. When it is NoAplica, the row does
                            ' not need to contain them at all.
                            If IsDBNull(pDataRow("CFD_EXTRA3")) = False Then
                                .TotalPropina = pDataRow("CFD_EXTRA3")
                            End If
                            If IsDBNull(pDataRow("CFD_EXTRA14")) = False Then
                                .GranTotalPago = pDataRow("CFD_EXTRA14")
                            End If

                        End If

                        If IsDBNull(pDataRow("Observaciones")) = False Then
                            ' The remaining observation and numeric extra columns are copied as
                            ' raw values, each only when it is not DBNull, so null columns leave
                            ' the property at its default.
                            .Observaciones = pDataRow("Observaciones")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones2")) = False Then
                            .Observaciones2 = pDataRow("CFD_Observaciones2")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones3")) = False Then
                            .Observaciones3 = pDataRow("CFD_Observaciones3")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones4")) = False Then
                            .Observaciones4 = pDataRow("CFD_Observaciones4")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones5")) = False Then
                            .Observaciones5 = pDataRow("CFD_Observaciones5")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones6")) = False Then
                            .Observaciones6 = pDataRow("CFD_Observaciones6")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones7")) = False Then
                            .Observaciones7 = pDataRow("CFD_Observaciones7")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones8")) = False Then
                            .Observaciones8 = pDataRow("CFD_Observaciones8")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones9")) = False Then
                            .Observaciones9 = pDataRow("CFD_Observaciones9")
                        End If

                        If IsDBNull(pDataRow("CFD_Observaciones10")) = False Then
                            .Observaciones10 = pDataRow("CFD_Observaciones10")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico1")) = False Then
                            .Extranumerico = pDataRow("CFD_ExtraNumerico1")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico2")) = False Then
                            .Extranumerico2 = pDataRow("CFD_ExtraNumerico2")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico3")) = False Then
                            .Extranumerico3 = pDataRow("CFD_ExtraNumerico3")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico4")) = False Then
                            .Extranumerico4 = pDataRow("CFD_ExtraNumerico4")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico5")) = False Then
                            .Extranumerico5 = pDataRow("CFD_ExtraNumerico5")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico6")) = False Then
                            .Extranumerico6 = pDataRow("CFD_ExtraNumerico6")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico7")) = False Then
                            .Extranumerico7 = pDataRow("CFD_ExtraNumerico7")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico8")) = False Then
                            .Extranumerico8 = pDataRow("CFD_ExtraNumerico8")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico9")) = False Then
                            .Extranumerico9 = pDataRow("CFD_ExtraNumerico9")
                        End If

                        If IsDBNull(pDataRow("CFD_ExtraNumerico10")) = False Then
                            .Extranumerico10 = pDataRow("CFD_ExtraNumerico10")
                        End If

                        'pago por numero de documento
                        If IsDBNull(pDataRow("CFD_TipoRelacion")) = False Then
                            ' The relation type and the related document UUID are copied
                            ' independently; either may be set without the other.
                            .TipoRelacionCFDIRelacionado = pDataRow("CFD_TipoRelacion")
                        End If

                        If IsDBNull(pDataRow("CFD_IDDocto")) = False Then
                            .UUIDCFDIRelacionado = pDataRow("CFD_IDDocto")
                        End If

                        If IsDBNull(pDataRow("CFD_IDCliente")) = False Then
                            ' Val is used the same way as for the invoice id, so a non-numeric
                            ' client id becomes 0 instead of failing.
                            .IDCliente = Val(pDataRow("CFD_IDCliente"))
                        End If

                        ' This runs after all columns are copied and removes every "<" from the
                        ' RFC, so "AB<C<" becomes "ABC".
                        If .RFC.Contains("<") Then
                            .RFC = .RFC.Replace("<", String.Empty)
                        End If

                    End With

                    Return oPagoInfo

                Else
                    ' This exception is caught by the handler below and re-thrown with the
                    ' prefixed message, so callers see both texts joined.
                    Throw New Exception("La fila de pago se encuentra vacia, proceso cancelado.")
                End If

            Catch ex As Exception
                ' The handler writes the message to the console and then throws a new Exception
                ' carrying only that text. The original exception type and stack trace are not
                ' attached as an inner exception.
                Dim mensaje = String.Format("Error al rellenar informacion campos extras de pagos. - {0}", ex.Message)
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try

        End Function

        ''' <summary>
        ''' Returns False for a null or empty value. Otherwise it makes sure the general
        ''' configuration is loaded and sets its CFD version: only the exact, case-sensitive text
        ''' "V3.3" selects ver3_3, and any other non-empty text, such as "v3.3" or "V4.0", selects
        ''' ver3. It returns True once a version has been set.
        ''' </summary>
        Private Function validaVersion(paramvalor As String) As Boolean

            If Not String.IsNullOrEmpty(paramvalor) Then

                ' The configuration is loaded lazily through CLS_GeneralConfigDAO with this DAO's
                ' connection string and stored in the module-level field, so later calls and other
                ' readers reuse it.
                If gGeneralConfig Is Nothing Then
                    Dim oGeneralConfigDA As New CLS_GeneralConfigDAO
                    oGeneralConfigDA.ConnectionString = Me.ConnectionString
                    Dim oConfig = oGeneralConfigDA.GetEntityObject()
                    MOD_General.gGeneralConfig = oConfig
                End If

                ' This is checked again because GetEntityObject may return Nothing, in which case
                ' no version is set and the method falls through to return False.
                If gGeneralConfig IsNot Nothing Then
                    Select Case paramvalor
                        Case "V3.3"
                            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.ver3_3
                        Case Else
                            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.ver3
                    End Select
                    ' The shared configuration object is changed in place, so the new version
                    ' applies to every later reader, not only to this DAO.
                    Return True
                End If


            End If

            Return False

        End Function

    End Class

End Namespace
