#Region " Imports "

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Core.CoreEntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.Funciones.FX

#End Region

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

        Public Function GetUpdateHeaderScript(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As String
            Try

                If SQLOperationInfo IsNot Nothing Then
                    Dim SQLStatement As New Text.StringBuilder
                    With SQLOperationInfo

                        SQLStatement.Append("UPDATE aFactura SET ")
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo", IIf(.TipoComprobante.TipoCfd = TypeCFD.Ingreso, "f", "i")))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "noFol", .FolioNumber))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "serefi", EVRERA.Funciones.sqlEscape(.FolioSerie)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "clisuc", .Sucursal.Id))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "fhafac", Format(.InvoiceDate, "yyyyMMdd HH:mm:ss")))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ffp", EVRERA.Funciones.sqlEscape(.FormaPago)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "facon", EVRERA.Funciones.sqlEscape(.CondicionesPago)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "met", EVRERA.Funciones.sqlEscape(.MetodoPago)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "motdes", EVRERA.Funciones.sqlEscape(.MotivoDescuento)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "cmon", EVRERA.Funciones.sqlEscape(.Moneda)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "nopar", .Paridad))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "cve_docume", EVRERA.Funciones.sqlEscape(.NumeroControl)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "v_ord_comp", EVRERA.Funciones.sqlEscape(.NumeroOrden)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "nofol2", EVRERA.Funciones.sqlEscape(.NumeroRemision)))

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ccliente", EVRERA.Funciones.sqlEscape(.Receptor.ClaveProveedor)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "rfc", EVRERA.Funciones.sqlEscape(.Receptor.Rfc)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "nnomb", EVRERA.Funciones.sqlEscape(.Receptor.NombreComercial)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "rsocial", EVRERA.Funciones.sqlEscape(.Receptor.RazonSocial)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_calle", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Calle)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_no_ext", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.noExterior)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_no_int", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.noInterior)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_refer", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Referencia)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_colon", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Colonia)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_localid", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Localidad)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_municipio", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Municipio)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_estado", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Estado)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_pais", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.Pais)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "df_cp", EVRERA.Funciones.sqlEscape(.Receptor.DomicilioFical.CodigoPostal)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "e_mail1", EVRERA.Funciones.sqlEscape(.Receptor.Email)))

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ds_cliname", EVRERA.Funciones.sqlEscape(.EntregarA.NombreComercial)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ds_razsoc1", EVRERA.Funciones.sqlEscape(.EntregarA.RazonSocial)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ds_direcc", EVRERA.Funciones.sqlEscape(.EntregarA.DomicilioFical.Calle)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ds_estado", EVRERA.Funciones.sqlEscape(.EntregarA.DomicilioFical.Estado)))

                        'Se agrega Subtotal porque SAE lo solicita al llegar la información
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "subtotal", .Subtotal))

                        'Se agrega Descuento en porciento porque SAE lo solicita al llegar la información
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "desc_porc", .DescuentoPorciento))

                        'Se agrega Descuento en pesos porque SAE lo solicita al llegar la información
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "descuento", .DescuentoImporte))

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("impriep") Then
                            SQLStatement.Append( _
                                String.Format("{0} = '{1}', ", "impriep", .IepsImporte))
                        End If

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("ieps") Then
                            SQLStatement.Append( _
                                String.Format("{0} = '{1}', ", "ieps", .IepsPorciento))
                        End If

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "imp_ret", .IvaRetenido))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "otrret1", .IsrRetenido))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tasaiva", .TasaIva))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "totalIva", .TotalIva))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ish", .ISHImporte))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "ishporc", .ISHPorciento))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "totale", .TotalImporte))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "estatus", .Estatus))

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("esEditable") Then
                            SQLStatement.Append( _
                                String.Format("{0} = '{1}', ", "esEditable", .esEditable))
                        End If

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad1", EVRERA.Funciones.sqlEscape(.Observaciones1)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad2", EVRERA.Funciones.sqlEscape(.Observaciones2)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad3", EVRERA.Funciones.sqlEscape(.Observaciones3)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad4", EVRERA.Funciones.sqlEscape(.Observaciones4)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad5", EVRERA.Funciones.sqlEscape(.Observaciones5)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad6", EVRERA.Funciones.sqlEscape(.Observaciones6)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad7", EVRERA.Funciones.sqlEscape(.Observaciones7)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad8", EVRERA.Funciones.sqlEscape(.Observaciones8)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad9", EVRERA.Funciones.sqlEscape(.Observaciones9)))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "dat_ad10", EVRERA.Funciones.sqlEscape(.Observaciones10)))

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor1", .ExtraNumerico1))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor2", .ExtraNumerico2))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor3", .ExtraNumerico3))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor4", .ExtraNumerico4))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor5", .ExtraNumerico5))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor6", .ExtraNumerico6))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor7", .ExtraNumerico7))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor8", .ExtraNumerico8))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor9", .ExtraNumerico9))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "tipo_valor10", .ExtraNumerico10))

                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "cta_cheques", EVRERA.Funciones.sqlEscape(Convert.ToString(.NumCtaPago))))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "cFolFisOrig", EVRERA.Funciones.sqlEscape(Convert.ToString(.SerieFolioFiscalOriginal))))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "vTotCFDI", EVRERA.Funciones.sqlEscape(Convert.ToString(.FolioFiscalOriginal))))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}', ", "vTotMercanc", .MontoFolioFiscalOriginal))
                        SQLStatement.Append( _
                            String.Format("{0} = '{1}'", "fechaEsUTC", .FechaFolioFiscalOriginal))

                        SQLStatement.Append( _
                            String.Format(" WHERE {0} = '{1}'", "cve_doc", EVRERA.Funciones.sqlEscape(Convert.ToString(SQLOperationInfo.Id))))
                    End With

                    Return SQLStatement.ToString
                Else
                    Throw New Exception("Objeto de operacion nulo.")
                End If


            Catch ex As Exception
                Dim errorMessage As String = String.Format("Error al generar SQL de actualizacion necesario para iniciar el proceso : {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function

        Public Function Insert(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
            Try
                If SQLOperationInfo IsNot Nothing Then
                    If SQLOperationInfo.Detalle Is Nothing OrElse SQLOperationInfo.Detalle.Count <= 0 Then
                        Throw New Exception("La operacion no contiene detalles.")
                    End If


                    Dim SQLStatement As New Text.StringBuilder("BEGIN TRY" & vbNewLine)

                    SQLStatement.AppendLine()
                    SQLStatement.AppendLine(Me.GetInsertHeaderScript(SQLOperationInfo))
                    SQLStatement.AppendLine("END TRY")
                    SQLStatement.AppendLine("BEGIN CATCH")
                    SQLStatement.AppendLine("  if @@trancount > 0 rollback")
                    SQLStatement.AppendLine("  select -1" & vbNewLine & "  return" & vbNewLine & "END CATCH" & vbNewLine & "BEGIN TRY")

                    For d As Integer = 0 To SQLOperationInfo.Detalle.Count - 1
                        If SQLOperationInfo.Detalle(d) Is Nothing Then Continue For
                        SQLStatement.AppendLine( _
                            Me.GetInsertDetailScript(SQLOperationInfo.Detalle(d), d + 1))
                    Next

                    If SQLOperationInfo.CCE IsNot Nothing AndAlso SQLOperationInfo.CCE.Count > 0 AndAlso SQLOperationInfo.CCE(0) IsNot Nothing Then
                        SQLStatement.AppendLine(Me.GetInsertCCEScript(SQLOperationInfo.CCE(0)))
                    End If

                    SQLStatement.AppendLine("END TRY")
                    SQLStatement.AppendLine("BEGIN CATCH")
                    SQLStatement.AppendLine("  if @@trancount > 0 rollback" & vbNewLine & "  select -1" & vbNewLine & "  return")
                    SQLStatement.AppendLine("END CATCH" & vbNewLine & "if @@trancount > 0 commit" & vbNewLine & "select 1")

                    Return SqlHelper.ExecuteScalar(SQLStatement.ToString, ConnectionString)


                Else
                    Throw New Exception("Objeto de operacion nulo.")
                End If


            Catch ex As Exception
                Dim errorMessage As String = String.Format("Ocurrio un error al insertar informacion de interface : {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function

#Region " Complemento de pago "
        Public Function GetTotalFactura(UUID As String, serie As String) As Double
            Dim tiposegun As String
            Dim Maestra As New CLS_MAESTRA
            Maestra.ConnectionString = Me.ConnectionString
            tiposegun = String.Format("fcp{0}", serie)
            Dim HeaderTable As String = Maestra.GetHeaderTableName(tiposegun)
            Dim dtAverigua As DataTable = SqlHelper.ExecuteDatatable(String.Format("select totale from {0} where cfd_uuid='{1}'", HeaderTable, EVRERA.Funciones.sqlEscape(UUID)), Me.ConnectionString)

            If dtAverigua IsNot Nothing AndAlso dtAverigua.Rows.Count > 0 Then
                Return dtAverigua.Rows(0)!totale
            End If

        End Function
        Public Function InsertPago(SQLOperationInfo As List(Of EntityObjects.Complementos.CLS_InterphasePago)) As Integer
            Try
                If SQLOperationInfo IsNot Nothing Then
                    For Each elemento In SQLOperationInfo
                        If elemento.Documentos Is Nothing OrElse elemento.Documentos.Count <= 0 Then
                            Throw New Exception("La operacion no contiene detalles.")
                        End If
                    Next
                    Dim SQLStatement As New Text.StringBuilder("BEGIN TRY" & vbNewLine)

                    SQLStatement.AppendLine()
                    SQLStatement.AppendLine("SET DATEFORMAT dmy")
                    For Each elemento In SQLOperationInfo
                        SQLStatement.AppendLine(Me.GetInsertHeaderScriptPago(elemento))
                        SQLStatement.AppendLine("END TRY")
                        SQLStatement.AppendLine("BEGIN CATCH")
                        SQLStatement.AppendLine("  if @@trancount > 0 rollback" & vbNewLine & "  select -1" & vbNewLine & "  return" & vbNewLine & "END CATCH" & vbNewLine & "BEGIN TRY")

                        For d As Integer = 0 To elemento.Documentos.Count - 1
                            If elemento.Documentos(d) Is Nothing Then Continue For
                            SQLStatement.AppendLine(Me.GetInsertDetailScriptPago(elemento.Documentos(d)))

                        Next

                    Next

                    SQLStatement.AppendLine("END TRY")
                    SQLStatement.AppendLine("BEGIN CATCH")

                    SQLStatement.AppendLine("  if @@trancount > 0 rollback" & vbNewLine & "  select -1" & vbNewLine & "  return")
                    SQLStatement.AppendLine("END CATCH" & vbNewLine & "  if @@trancount > 0 commit" & vbNewLine & "  select 1")


                    Return SqlHelper.ExecuteScalar(SQLStatement.ToString, ConnectionString)


                Else
                    Throw New Exception("Objeto de operacion nulo.")
                End If


            Catch ex As Exception
                Dim errorMessage As String = String.Format("Ocurrio un error al insertar informacion de interface : {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function
#End Region

#Region " Feedback Methods "

        ''' <summary>
        ''' Update the feedback to the GenericRespopnse info passed
        ''' </summary>
        ''' <param name="SQLOperationInfo">GenericOperationInfo info to be updated.</param>
        ''' <returns>An integer value that represent the number of rows afected.</returns>
        ''' <remarks></remarks>
        Public Function UpdateFeedBackInfo(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
            Dim SQLStatement As New System.Text.StringBuilder
            Try
                If SQLOperationInfo IsNot Nothing Then
                    With SQLOperationInfo

                        SQLStatement.AppendLine( _
                            String.Format("UPDATE aFactura SET {0} = '{1}'", "facturak_folio", EVRERA.Funciones.sqlEscape(Convert.ToString(.FacturakFolio))))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = {1}", "facturak_procesado", IIf(.FacturakProcesado, 1, 0)))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = '{1}'", "facturak_serie", EVRERA.Funciones.sqlEscape(.FacturakSerie)))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = '{1}'", "facturak_serieFolio", EVRERA.Funciones.sqlEscape(.FacturakSerieFolio)))

                        If .FacturakFhaHoraCFD <> Nothing Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_fhaHoraCFD", Format(.FacturakFhaHoraCFD, "yyyyMMdd HH:mm:ss")))
                        End If

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_isError") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_isError", IIf(.IsError, 1, 0)))
                        End If

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_errorMessage") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_errorMessage", EVRERA.Funciones.sqlEscape(.FacturakErrorMessage)))
                        End If

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = N'{1}'", "facturak_xml", EVRERA.Funciones.sqlEscape(.FacturakXml)))

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_UUID") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = '{1}'", "facturak_UUID", EVRERA.Funciones.sqlEscape(.FacturakUUID)))
                        End If

                        SQLStatement.AppendLine( _
                            String.Format(" WHERE {0} = '{1}'", "Id", EVRERA.Funciones.sqlEscape(Convert.ToString(.Id))))


                    End With

                    Return SqlHelper.ExecuteNonQuery(SQLStatement.ToString, ConnectionString)
                Else
                    Throw New Exception("Objeto de operacion nulo.")
                End If


            Catch ex As Exception
                Dim errorMessage As String = String.Format( _
                    "Ocurrio un error al actualizar la información de la interface.{0}{1}{2}", _
                    SQLStatement.ToString, vbNewLine, ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function

#End Region

        Public Function UpdateFeedBackPagoInfo(SQLOperationInfo As CLS_InterfaseGenericOperationInfo) As Integer
            Dim SQLStatement As New System.Text.StringBuilder
            Try
                If SQLOperationInfo IsNot Nothing Then
                    With SQLOperationInfo

                        SQLStatement.AppendLine( _
                            String.Format("UPDATE aFactura SET {0} = '{1}' ", "facturak_folio", EVRERA.Funciones.sqlEscape(Convert.ToString(.FacturakFolio))))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = {1}", "esEditable", If(.esEditable, 1, 0)))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = {1}", "facturak_procesado", IIf(.FacturakProcesado, 1, 0)))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = '{1}'", "facturak_serie", EVRERA.Funciones.sqlEscape(.FacturakSerie)))

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = '{1}'", "facturak_serieFolio", EVRERA.Funciones.sqlEscape(.FacturakSerieFolio)))

                        If .FacturakFhaHoraCFD <> Nothing Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_fhaHoraCFD", Format(.FacturakFhaHoraCFD, "yyyyMMdd HH:mm:ss")))
                        End If

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_isError") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_isError", IIf(.IsError, 1, 0)))
                        End If

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_errorMessage") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = N'{1}'", "facturak_errorMessage", EVRERA.Funciones.sqlEscape(.FacturakErrorMessage)))
                        End If

                        SQLStatement.AppendLine( _
                            String.Format(", {0} = N'{1}'", "facturak_xml", EVRERA.Funciones.sqlEscape(.FacturakXml)))

                        If Me.m_EncabezadoSchema IsNot Nothing AndAlso Me.m_EncabezadoSchema.Columns.Contains("facturak_UUID") Then
                            SQLStatement.AppendLine( _
                                String.Format(", {0} = '{1}'", "facturak_UUID", EVRERA.Funciones.sqlEscape(.FacturakUUID)))
                        End If

                        SQLStatement.AppendLine( _
                            String.Format(" WHERE Id = '{0}'", EVRERA.Funciones.sqlEscape(Convert.ToString(.Id))))


                    End With

                    Return SqlHelper.ExecuteNonQuery(SQLStatement.ToString, ConnectionString)
                Else
                    Throw New Exception("Objeto de operacion nulo.")
                End If


            Catch ex As Exception
                Dim errorMessage As String = String.Format( _
                    "Ocurrio un error al actualizar la información de la interface.{0}{1}{2}", _
                    SQLStatement.ToString, vbNewLine, ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            End Try
        End Function

        Private Sub LoadEncabezadoSchema()
            Try
                If Me.m_EncabezadoSchema Is Nothing Then
                    Me.m_EncabezadoSchema = SqlHelper.ExecuteDatatable("select top 1 * FROM aFactura where 1 = 2", Me.ConnectionString)
                End If
            Catch ex As Exception
                Return

            End Try
        End Sub

        Private Sub LoadDetalleSchema()
            Try
                If Me.m_DetalleSchema Is Nothing Then
                    Me.m_DetalleSchema = SqlHelper.ExecuteDatatable("select top 1 * FROM aFacturaDetalle where 1 = 2", Me.ConnectionString)
                End If
            Catch ex As Exception
                Return
            End Try
        End Sub
    End Class
End Namespace
