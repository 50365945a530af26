Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO
        ' Constants this class reads whose declarations the first commit lacks: the ALTER TABLE of the interface's header and
        ' detail tables (aFactura, aFacturaDetalle, whose schemas the class loads); the others hold their own names.
        Private Const COL_FACTURAKCONDIFONESPAGO As String = "COL_FACTURAKCONDIFONESPAGO"
        Private Const COL_FACTURAKEMAIL As String = "COL_FACTURAKEMAIL"
        Private Const COL_FACTURAKESTATUS As String = "COL_FACTURAKESTATUS"
        Private Const COL_FACTURAKFECHA As String = "COL_FACTURAKFECHA"
        Private Const COL_FACTURAKFOLIO_FISCAL As String = "COL_FACTURAKFOLIO_FISCAL"
        Private Const COL_FACTURAKFORMAPAGO As String = "COL_FACTURAKFORMAPAGO"
        Private Const COL_FACTURAKMETODOPAGO As String = "COL_FACTURAKMETODOPAGO"
        Private Const COL_FACTURAKNUM_CONTROL As String = "COL_FACTURAKNUM_CONTROL"
        Private Const COL_FACTURAKNUM_CTA_PAGO As String = "COL_FACTURAKNUM_CTA_PAGO"
        Private Const COL_FACTURAKOBSERVACIONES_1 As String = "COL_FACTURAKOBSERVACIONES_1"
        Private Const COL_FACTURAKOBSERVACIONES_2 As String = "COL_FACTURAKOBSERVACIONES_2"
        Private Const COL_FACTURAKOBSERVACIONES_3 As String = "COL_FACTURAKOBSERVACIONES_3"
        Private Const COL_FACTURAKSERIE As String = "COL_FACTURAKSERIE"
        Private Const COL_FACTURAKSUCURSAL_ID As String = "COL_FACTURAKSUCURSAL_ID"
        Private Const COL_ID As String = "COL_ID"
        Private Const CURRENCY_MXN As String = "CURRENCY_MXN"
        Private Const DATA_TRUE_CASE As String = "DATA_TRUE_CASE"
        Private Const INT_FLD_FECHA As String = "INT_FLD_FECHA"
        Private Const INT_FLD_INTERNO As String = "INT_FLD_INTERNO"
        Private Const INT_FLD_RFC As String = "INT_FLD_RFC"
        Private Const INT_FLD_SERIE As String = "INT_FLD_SERIE"
        Private Const MONEDA_CLV_MXN As String = "MONEDA_CLV_MXN"
        Private Const _FORMAT_DATE_SQL As String = "FORMAT_DATE_SQL"
        Private Const cSQL_Add_Column_Update_Detalle As String = "ALTER TABLE aFacturaDetalle{0}"
        Private Const cSQL_Add_Column_Update_Encabezado As String = "ALTER TABLE aFactura{0}"
        Private Const cSQL_CREATE_TABLE_CATALOGOS As String = "cSQL_CREATE_TABLE_CATALOGOS"
        Private Const cSQL_Create_FacturaRelacionados_SQLCommand As String = "cSQL_Create_FacturaRelacionados_SQLCommand"
        Private Const cSQL_Update_CommaFields As String = "cSQL_Update_CommaFields"
        Private Const cSQL_Update_CommaFieldsPagos As String = "cSQL_Update_CommaFieldsPagos"
        Private Const cSQL_Update_Edicion1 As String = "cSQL_Update_Edicion1"
        Private Const cSQL_Update_Edicion2 As String = "cSQL_Update_Edicion2"
        Private Const cSQL_Update_Edicion3 As String = "cSQL_Update_Edicion3"
        Private Const errLorvavexException As String = "errLorvavexException"
        Private Const errSolicitudDescargaSQLNoEspecificada As String = "errSolicitudDescargaSQLNoEspecificada"
        Private Const strErrSQLDataSourceNotValid As String = "strErrSQLDataSourceNotValid"

        Public Sub SimpleUpdate(ByVal idFacturaEncabezado As Integer)
            Try
                If (idFacturaEncabezado > 0) Then
                    SqlHelper.ExecuteNonQuery(String.Format(cSQL_Update_CommaFields, "Facturas_Encabezado", idFacturaEncabezado).ToString,
                                                                ConnectionString)
                End If
            Catch ex As Exception
                Dim LogMessage As String = String.Format("Error al realizar el update de datos del encabezado. Detalle del Error: {0}", ex.Message)
                Console.WriteLine(LogMessage)
                Throw New Exception(LogMessage)
            End Try
        End Sub
        Public Function GetFolioNumberFactRel(ByVal FactUUIDRel As String) As Boolean
            If Not String.IsNullOrEmpty(FactUUIDRel) Then
                Using Connection As New SqlConnection(ConnectionString)
                    Using Command As New SqlCommand("Update top (1) facturas_encabezado set FolioNumber=FolioNumberPresumed where FolioOriginalUUID=@FolioOriginalUUID", Connection)
                        Command.Parameters.Add("@FolioOriginalUUID", SqlDbType.VarChar).Value = FactUUIDRel
                        Connection.Open()
                        Return Command.ExecuteNonQuery() > 0
                    End Using
                End Using
            End If
        End Function
        Public Sub SimpleUpdatePago(ByVal idPagoEncabezado As Integer)
            Try
                If (idPagoEncabezado > 0) Then
                    SqlHelper.ExecuteNonQuery(String.Format(cSQL_Update_CommaFieldsPagos, idPagoEncabezado).ToString,
                                                                ConnectionString)
                End If
            Catch ex As Exception
                Dim LogMessage As String = String.Format("Error al realizar el update de datos del encabezado. Detalle del Error: {0}", ex.Message)
                Console.WriteLine(LogMessage)
                Throw New Exception(LogMessage)
            End Try
        End Sub


        ''' <summary>
        ''' Temporal flat file reader
        ''' </summary>
        Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String
            Dim Response As String
            Try
                If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                    If DataArray.Length > Position Then
                        Response = DataArray(Position).ToString.Trim
                    Else
                        Throw New Exception("La posición de la columna es mayor que el largo del arreglo.")
                    End If
                Else
                    Throw New Exception("El arreglo de datos es nulo o es vacío.")
                End If
            Catch ex As Exception
                Dim LogMessage As String = String.Format("Error al seleccionar valor del elemento del arreglo. Detalle del Error: {0}", ex.Message)
                Console.WriteLine(LogMessage)
                Throw New Exception(LogMessage)
            End Try

            Return Response
        End Function


        Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal
            Dim Response As Decimal
            Dim ValString As String
            Try
                If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                    If DataArray.Length > Position Then
                        ValString = DataArray(Position)

                        If Not String.IsNullOrEmpty(ValString) Then
                            ' Limpiar valor a formato numerico
                            Dim ValCleanString As String = ValString.Replace(",", String.Empty)
                            ValString = ValCleanString
                        End If

                        If String.IsNullOrWhiteSpace(ValString) OrElse IsNumeric(ValString) Then
                            Response = CDec(Val(ValString.ToString.Trim))
                        Else
                            ' En el caso que no sea numerico tira error
                            Throw New Exception(String.Format("La posición de la columna {0} no es un valor numerico", Position))
                        End If
                    Else
                        Throw New Exception("La posición de la columna es mayor que el largo del arreglo.")
                    End If
                Else
                    Throw New Exception("El arreglo de datos es nulo o es vacío.")
                End If
            Catch ex As Exception
                Dim LogMessage As String = String.Format("Error al seleccionar valor del elemento del arreglo. Detalle del Error: {0}", ex.Message)
                Console.WriteLine(LogMessage)
                Throw New Exception(LogMessage)
            End Try

            Return Response
        End Function
        Public Function VerifyInterfaseFields() As Boolean
            Try
                Dim EBDCI As CLS_DatabaseConnectionInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection().GetEntityObject("MINETRA3_DB", CLS_Files.cEstuderPath)
                If Not EBDCI Is Nothing AndAlso EBDCI.Id > 0 AndAlso EBDCI.DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQLServer Then
                    Dim ConnectionString As String = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection().GetConnectionString(EBDCI)
                    If Not SqlHelper.VerifyDatabaseConnection(ConnectionString) Then
                        Exit Try
                    End If
                    Dim ProdInfo As CLS_ProductInfo = (New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo).GetEntityObject
                    If Not ProdInfo Is Nothing AndAlso ProdInfo.Id > 0 AndAlso Not String.IsNullOrEmpty(ProdInfo.EstuderVersion) Then
                        Dim UpdateQuery As String = String.Empty
                        ' ********* update table when is needed *********
                        ' ******************** FACTURAS ******************
                        If ProdInfo.EstuderVersion <= "3.6.0.6" Then
                            If m_EncabezadoSchema IsNot Nothing Then
                                If Not m_EncabezadoSchema.Columns.Contains("PaymethodCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymethodCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("PaymentMethodCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentMethodCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("ForeignPayment") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(38) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "ForeignPayment")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FolioOriginalUUID") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(38) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FolioOriginalUUID")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FolioOriginalSerie") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(25) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FolioOriginalSerie")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FolioOriginalFolioNumber") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(50) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FolioOriginalFolioNumber")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FolioOriginalTotal") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} numeric(15,2) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FolioOriginalTotal")
                                End If
                            End If
                        End If

                        If ProdInfo.EstuderVersion <= "3.6.0.2" Then
                            If m_EncabezadoSchema IsNot Nothing Then
                                If Not m_EncabezadoSchema.Columns.Contains("ConfirmCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "ConfirmCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("UseCFDiCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "UseCFDiCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("MXNMultiPaymentCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "MXNMultiPaymentCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("AddendasCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AddendasCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("AddendasValue") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(5000) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AddendasValue")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FiscalRegimeCodeIssued") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FiscalRegimeCodeIssued")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("FiscalRegimeDescriptionIssued") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FiscalRegimeDescriptionIssued")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("LugarExpedicionCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "LugarExpedicionCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("LugarExpedicionDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "LugarExpedicionDescription")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("PaymentMethodDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentMethodDescription")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("PaymentWayCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentWayCode")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("PaymentWayDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentWayDescription")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("CustomerNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "CustomerNo")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("SupplierNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "SupplierNo")
                                End If
                                If Not m_EncabezadoSchema.Columns.Contains("RegistrationNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "RegistrationNo")
                                End If
                            End If
                        End If

                        If Not String.IsNullOrEmpty(UpdateQuery) Then
                            SqlHelper.ExecuteNonQuery(String.Format(cSQL_Add_Column_Update_Encabezado, UpdateQuery.Replace(", ADD ", ", ")), ConnectionString)
                        End If
                        ' ********* update table when is needed *********
                        ' ******************* DETALLE ********************
                        UpdateQuery = String.Empty
                        If ProdInfo.EstuderVersion <= "3.6.0.6" Then
                            If m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("PaymentMethodCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentMethodCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("PaymethodCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymethodCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoAmount") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} numeric(9,6) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoAmount")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoBase") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} numeric(9,6) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoBase")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoRate") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} numeric(9,6) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoRate")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoTaxCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoTaxCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoTaxCodeDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoTaxCodeDescription")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoTypeFactorCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoTypeFactorCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("TrasladoTypeFactorDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "TrasladoTypeFactorDescription")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("AditionalConcept") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AditionalConcept")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("ProductNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "ProductNo")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("AccountNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AccountNo")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("AccountCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AccountCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("AccountName") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "AccountName")
                                End If
                            End If
                        End If
                        If ProdInfo.EstuderVersion <= "3.6.0.2" Then
                            If m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("FiscalRegimeCodeIssued") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FiscalRegimeCodeIssued")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("FiscalRegimeDescriptionIssued") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "FiscalRegimeDescriptionIssued")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("LugarExpedicionCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "LugarExpedicionCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("LugarExpedicionDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "LugarExpedicionDescription")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("PaymentMethodDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentMethodDescription")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("PaymentWayCode") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentWayCode")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("PaymentWayDescription") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "PaymentWayDescription")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("CustomerNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "CustomerNo")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("SupplierNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "SupplierNo")
                                End If
                                If Not m_DetalleSchema.Columns.Contains("RegistrationNo") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(4) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "RegistrationNo")
                                End If
                            End If
                        End If
                        If ProdInfo.EstuderVersion <= "3.5.2.3" Then
                            If m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("Account") Then
                                    UpdateQuery &= String.Format("{0} ADD {1} varchar(20) DEFAULT NULL", IIf(Not String.IsNullOrEmpty(UpdateQuery), ",", String.Empty), "Account")
                                End If
                            End If
                        End If
                        If Not String.IsNullOrEmpty(UpdateQuery) Then
                            SqlHelper.ExecuteNonQuery(String.Format(cSQL_Add_Column_Update_Detalle, UpdateQuery.Replace(", ADD ", ", ")), ConnectionString)
                        End If
                        ' create needed true tables
                        Dim SQLText As New StringBuilder(cSQL_Create_FacturaRelacionados_SQLCommand)
                        SQLText.AppendLine()
                        SQLText.AppendLine(cSQL_CREATE_TABLE_CATALOGOS)
                        SqlHelper.ExecuteNonQuery(SQLText.ToString, ConnectionString)
                        Return True
                        ' *************************************
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al validar e insertar las columnas nuevas pagos. Detalle del Error: {0}", ex.Message))
            End Try
            Return False
        End Function
        Public Function UpdateEdiciones(ByVal NoDeControl As Object, ByVal Serie As Object) As Integer
            Try
                Return SqlHelper.ExecuteNonQuery(CStr(cSQL_Update_Edicion1 & NoDeControl & cSQL_Update_Edicion2 & Convert.ToString(Serie).Replace("'", "''") & cSQL_Update_Edicion3).ToString(), ConnectionString)

            Catch ex As Exception
                Console.WriteLine(String.Format("Error al aplicar el despliegue de serie y numero de facturas. Detalle del Error: {0}", ex.Message))
                Throw New Exception(String.Format("Error al aplicar el despliegue de serie y numero de facturas. Detalle del Error: {0}", ex.Message))

            End Try
        End Function
    End Class

End Namespace
