Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CartaPorte
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Scan
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModCFDPorts
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModGeneric.ModRelaciones
Imports LORVAVEX.MINETRA.CoreFoundation.Common.ModEnumerations
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Boveda40.Core.BusinessLayer


Namespace DataLayer
    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject

        Public Function GetDBTable(ByVal BookName As String, ByVal Fields As String, Optional ByVal Filters As String = "") As DataTable
            Try
                Dim MyBusiness As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableOp As String = MyBusiness.GetHeaderTableName(BookName.ToString.Trim)
                Dim ExtraFilters As String = String.Empty

                If Not String.IsNullOrEmpty(Filters.ToString.Trim) Then
                    ExtraFilters = String.Format(" and {0}", Filters)
                End If
                Dim Query As String = String.Format("select {0} from {1} where num_doc>0 {2} ", Fields.ToString.Trim, TableOp.ToString.Trim, ExtraFilters)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function ReconstruirPrefactura(ByVal BookID As Integer, ByVal ValorUnitario As Decimal, ByVal NoIdentificacion As String, ByVal NUMDOC As Integer) As Integer
            Dim query As New System.Text.StringBuilder
            Try
                query.AppendFormat("UPDATE dbDET{0} SET ValorUnitario= {1} where ValorUnitario<>{1}  and (Codigo='{2}' or ClaveProducto='{2}') and NUM_DOC='{3}'", _
                             BookID, ValorUnitario, Replace(NoIdentificacion, "'", "''"), NUMDOC)
                Return SqlHelper.ExecuteNonQuery(query.ToString, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetEmployeedAll() As DataTable
            Try
                Dim Query As String
                Query = "select * from eEmployee where (num_doc > 0) and ((EstatusMigracionZalbeno is null) or (EstatusMigracionZalbeno = 0))"
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function GetCountEmployees() As DataTable
            Try
                Dim Query As String
                Query = "select COUNT(NumEmpleado) as NumEmpleado from eEmployee where (num_doc > 0) and ((EstatusMigracionZalbeno is null) or (EstatusMigracionZalbeno = 0))"
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function GetCatalogos() As DataTable
            Try
                Dim Query As String
                Query = "select UPPER(RazonSocial) as RazonSocial, UPPER(RFCEmpresa) as RFCEmpresa, UPPER(RegistroPatronal) as RegistroPatronal, UPPER(Departamento) as Departamento, UPPER(Puesto) as Puesto, UPPER(Sindicalizado) as Sindicalizado from eEmployee where ((EstatusMigracionZalbeno = 0) or (EstatusMigracionZalbeno is null)) group by RazonSocial, RFCEmpresa, RegistroPatronal, Departamento, Puesto, Sindicalizado ;"
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable
            Try
                Dim Query As String
                Query = String.Format("select Top {0} RazonSocial, RFCEmpresa, NumEmpleado, RegistroPatronal, Departamento, Puesto, Sindicalizado, TipoContrato, FechaInicioRelLaboral, PeriodicidadPago, Nombre, SalarioBaseCotApor, SalarioDiarioIntegrado, CuentaBancaria, NumSeguridadSocial, Rfc, Curp, CLAVE_EMPRESA, CLAVE_SUCURSAL, CLAVE_DEPARTAMENTO, CLAVE_PUESTO, CLAVE_CENTROC from eEmployee where (num_doc > 0) and ((EstatusMigracionZalbeno is null) or (EstatusMigracionZalbeno = 0)) ;", Registros)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function MarcaEmployeeZalbeno(ByVal CveTrabajador As String) As Integer
            Try
                Dim Query As String
                Query = String.Format("update eEmployee set EstatusMigracionZalbeno = 1 where (num_doc > 0) and (NumEmpleado = '{0}') ;", Replace(CveTrabajador.Trim, "'", "''"))
                Call SqlHelper.ExecuteNonQuery(Query, ConnectionString)
                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Function GetCFDTypeByOperType(OperType As Integer) As Integer
            Dim cfdType As Integer = 0
            Try
                Dim MyBusiness As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim operType_Book As String = MyBusiness.GetHeaderTableName("eFact_OperType")
                Dim querySql As String
                If Not String.IsNullOrEmpty(operType_Book) Then
                    querySql = String.Format("select CFDType from {0} where num_doc = {1}", operType_Book, OperType)
                    Dim dtType = ExecuteDatatable(querySql, Nothing, Nothing)
                    If dtType IsNot Nothing AndAlso dtType.Rows.Count > 0 Then
                        cfdType = Convert.ToInt32(dtType.Rows(0)("CFDType").ToString.Trim)
                    End If
                End If
                Return cfdType
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetCresfact06(ByVal NumControl As String, ByVal BookId As Integer, ByVal SeriesFolios As String) As String
            Dim cresfact06 As String = ""

            Try
                Dim MyBusiness As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = MyBusiness.GetHeaderTableName(BookId)
                Dim query = String.Format("select * from {0} where (num_doc>0) and (IsGenerated = 1) and (NoControl ='{1}') and (FolioSerie='{2}')", HeaderTableName, Replace(NumControl.Trim, "'", "''"), Replace(SeriesFolios, "'", "''"))
                Dim temp = ExecuteDatatable(query, Nothing, Nothing)
                If temp IsNot Nothing AndAlso temp.Rows.Count > 0 Then
                    cresfact06 = Convert.ToString(temp.Rows(0)("ComprobanteId")) + "|" + Convert.ToString(temp.Rows(0)("ComprobanteBookId")) + "|" + temp.Rows(0)("FolioSerie") + temp.Rows(0)("FolioNumber") + "|" + Convert.ToString(temp.Rows(0)("IsCancelled"))
                End If
                Return cresfact06
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Function UpdateStatusPagado2(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                'procesamos la edicion del book
                Dim ListOfFV As New List(Of CLS_FieldValues)
                With ComprobanteInfo
                    ListOfFV.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, ModEnums.FieldType.Char))
                End With
                'actualizamos los datos del book
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId, ListOfFV, Nothing, ComprobanteInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
            Try
                Dim dt As DataTable
                Dim qrySql As New System.Text.StringBuilder
                Dim MyBusiness As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim IdTable As String = MyBusiness.GetHeaderTableName("COM_DocumentoGeneral")
                qrySql.AppendFormat("Select * from {0} where OrdendeCompra={1}", IdTable, OrdenCompra)
                dt = SqlHelper.ExecuteDatatable(qrySql.ToString, Me.ConnectionString)
                If dt.Rows.Count > 0 Then
                    Return 1
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Private Function GetSpecialQueryForDigitalizer1(ByVal params As String()) As String
            Dim Query As New StringBuilder
            Try
                Query.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
                Query.AppendLine("into #con1")
                Query.AppendLine("		   				      from {1} b")
                Query.AppendLine("		   				      where(b.num_doc > 0)")
                Query.AppendLine("		   				      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")
                Query.AppendLine("select a.CVE_BLOQ")
                Query.AppendLine(", a.NUM_DOC")
                Query.AppendLine(", a.FHA_ALTA")
                Query.AppendLine(", a.USUARIO")
                Query.AppendLine(", a.ULTIMOUSR")
                Query.AppendLine(", a.Email")
                Query.AppendLine(", a.FolioSeries")
                Query.AppendLine(", a.FolioNumber")
                Query.AppendLine(", (case when isnull(a.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(a.FolioNumber) else dbo.fGetNumericValueString(a.UUID) end) as FolioNumberAux")
                Query.AppendLine(", a.UUID")
                Query.AppendLine(", a.InvoiceDate")
                Query.AppendLine(", a.FechaTimbrado")
                Query.AppendLine(", a.EmisorClave")
                Query.AppendLine(", a.EmisorRFC")
                Query.AppendLine(", a.EmisorName")
                Query.AppendLine(", a.ReceptorRFC")
                Query.AppendLine(", a.ReceptorName")
                Query.AppendLine(", a.SubTotal")
                Query.AppendLine(", a.Descuento")
                Query.AppendLine(", a.IVA")
                Query.AppendLine(", a.Total")
                Query.AppendLine(", a.isSent")
                Query.AppendLine(", a.isCancelled")
                Query.AppendLine(", a.NoControl")
                Query.AppendLine(", a.CVE_BLOQ as BookId")
                Query.AppendLine(", a.Moneda")
                Query.AppendLine(", a.Paridad ")
                Query.AppendLine(", a.Departamento ")
                Query.AppendLine(",EP.Nombre ")
                Query.AppendLine(",a.IsProgramado")
                Query.AppendLine(",a.IsPaid")
                Query.AppendLine(",a.PaidOn")
                Query.AppendLine(",a.IsInGuardata")
                Query.AppendLine(" into #con2")
                Query.AppendLine("from {0} a left outer join {4} EP on a.EstadoPagado= EP.NUM_DOC")
                Query.AppendLine("where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3})")
                Query.AppendLine("select a.CVE_BLOQ")
                Query.AppendLine(", a.NUM_DOC")
                Query.AppendLine(", a.FHA_ALTA")
                Query.AppendLine(", a.USUARIO")
                Query.AppendLine(", a.ULTIMOUSR")
                Query.AppendLine(", a.Email")
                Query.AppendLine(", a.FolioSeries")
                Query.AppendLine(", a.FolioNumber")
                Query.AppendLine(", a.UUID")
                Query.AppendLine(", a.InvoiceDate")
                Query.AppendLine(", a.FechaTimbrado")
                Query.AppendLine(", a.EmisorClave")
                Query.AppendLine(", a.EmisorRFC")
                Query.AppendLine(", a.EmisorName")
                Query.AppendLine(", a.ReceptorRFC")
                Query.AppendLine(", a.ReceptorName")
                Query.AppendLine(", a.SubTotal")
                Query.AppendLine(", a.Descuento")
                Query.AppendLine(", a.IVA")
                Query.AppendLine(", a.Total")
                Query.AppendLine(", a.isSent")
                Query.AppendLine(", a.isCancelled")
                Query.AppendLine(", a.NoControl")
                Query.AppendLine(", a.CVE_BLOQ as BookId")
                Query.AppendLine(", a.Moneda")
                Query.AppendLine(", a.Paridad ")
                Query.AppendLine(", a.Departamento ")
                Query.AppendLine(", bb.NoControl")
                Query.AppendLine(", a.Nombre ")
                Query.AppendLine(",a.IsProgramado")
                Query.AppendLine(",a.IsPaid")
                Query.AppendLine(",a.PaidOn")
                Query.AppendLine(",a.IsInGuardata")
                Query.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
                Query.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")
                Query.AppendLine("drop table #con1 ")
                Query.AppendLine("drop table #con2 ")


                Dim myQuery = String.Format(Query.ToString, params)
                Return myQuery
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Obtiene Xml del comprobante de acuerdo con el id del book
        ''' </summary>
        ''' <param name="ComprobanteInfo">ID del comprobante</param>
        ''' <returns></returns>
        Public Function GetXml(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Dim Query As String
            Dim TAB_ENC As String = Nothing
            Dim MyBusiness As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = Nothing
            Try
                MyBusiness = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                TAB_ENC = MyBusiness.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
                If Not String.IsNullOrWhiteSpace(TAB_ENC) Then
                    Query = String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", TAB_ENC, ComprobanteInfo.Id)
                    Return SqlHelper.ExecuteScalar(Query, ConnectionString)
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene Xml del comprobante de acuerdo con el UUID y BookId
        ''' </summary>
        ''' <param name="UUID">UUID del comprobante</param>
        ''' <param name="BookId">ID del Book del comprobante</param>
        ''' <returns></returns>
        Public Function GetXml(ByVal UUID As String, ByVal BookId As Integer) As String
            Dim Query As String
            Dim TAB_ENC As String = Nothing
            Dim MyBusiness As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = Nothing
            Try
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
                End If

                If BookId <= 0 Then Return GetXml(UUID)

                MyBusiness = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                TAB_ENC = MyBusiness.GetHeaderTableName(BookId)
                If String.IsNullOrWhiteSpace(TAB_ENC) Then
                    Throw New Exception(String.Format("No se puede obtener el comprobante, No existe el book {0}... con la clave {1}.", BookName, BookId))
                End If

                Query = String.Format("select top 1 isnull(CFDXML,'') from {0} where NUM_DOC>0 and UUID='{1}'", TAB_ENC, Replace(UUID, "'", "''"))
                Return SqlHelper.ExecuteScalar(Query, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene Xml del comprobante de acuerdo con el UUID
        ''' </summary>
        ''' <param name="UUID">UUID del comprobante</param>
        ''' <returns></returns>
        Public Function GetXml(ByVal UUID As String) As String
            Dim Query As String
            Try
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
                End If

                Query = String.Empty
                Query += String.Format("declare @Query as nvarchar(max) {0}", vbCrLf)
                Query += String.Format("set @Query = 'declare @CFDXML as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf)
                Query += String.Format("select @Query = @Query + 'if @CFDXML is NULL select top 1 @CFDXML=CFDXML from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", Replace(UUID, "'", "''''"), vbCrLf)
                Query += String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf)
                Query += String.Format("set @Query = @Query + 'select isnull(@CFDXML,'''') as [CFDXML]' {0}", vbCrLf)
                Query += "exec (@Query)"

                Return SqlHelper.ExecuteScalar(Query, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el xml del Acuse del comprobante de acuerdo con el id del book
        ''' </summary>
        ''' <param name="ComprobanteInfo">ID del comprobante</param>
        ''' <returns></returns>
        Public Function GetXmlAcuseCancelado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Dim Query As String
            Dim TAB_ENC As String = Nothing
            Dim MyBusiness As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = Nothing
            Try
                MyBusiness = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                TAB_ENC = MyBusiness.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
                If Not String.IsNullOrWhiteSpace(TAB_ENC) Then
                    Query = String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and NUM_DOC={1} and isnull(SerieID,0)<>0;", TAB_ENC, ComprobanteInfo.Id)
                    Return SqlHelper.ExecuteScalar(Query, ConnectionString)
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el xml del Acuse del comprobante de acuerdo con el UUID y BookId
        ''' </summary>
        ''' <param name="UUID">UUID del comprobante</param>
        ''' <param name="BookId">ID del Book del comprobante</param>
        ''' <returns></returns>
        Public Function GetXmlAcuseCancelado(ByVal UUID As String, ByVal BookId As Integer) As String
            Dim Query As String
            Dim TAB_ENC As String = Nothing
            Dim MyBusiness As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = Nothing
            Try
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
                End If

                If BookId <= 0 Then Return GetXmlAcuseCancelado(UUID)

                MyBusiness = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                TAB_ENC = MyBusiness.GetHeaderTableName(BookId)
                If String.IsNullOrWhiteSpace(TAB_ENC) Then
                    Throw New Exception(String.Format("No se puede obtener el comprobante, No existe el book {0}... con la clave {1}.", BookName, BookId))
                End If

                Query = String.Format("select top 1 isnull(AcuseCancelado,'') from {0} where NUM_DOC>0 and UUID='{1}'", TAB_ENC, Replace(UUID, "'", "''"))
                Return SqlHelper.ExecuteScalar(Query, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el xml del Acuse del comprobante de acuerdo con el UUID
        ''' </summary>
        ''' <param name="UUID">UUID del comprobante</param>
        ''' <returns></returns>
        Public Function GetXmlAcuseCancelado(ByVal UUID As String) As String
            Dim Query As String
            Try
                If String.IsNullOrWhiteSpace(UUID) Then
                    Throw New Exception("No se puede obtener el comprobante, no se recibió el UUID.")
                End If

                Query = String.Empty
                Query += String.Format("declare @Query as nvarchar(max) {0}", vbCrLf)
                Query += String.Format("set @Query = 'declare @ACUSE as nvarchar(max)' + CHAR(13) + CHAR(10) {0}", vbCrLf)
                Query += String.Format("select @Query = @Query + 'if @ACUSE is NULL select top 1 @ACUSE=AcuseCancelado from ' + TAB_ENC + ' where NUM_DOC>0 and UUID = ''{0}''' + CHAR(13) + CHAR(10) {1}", Replace(UUID, "'", "''''"), vbCrLf)
                Query += String.Format("from dbMAESTRA where CVE_BLOQ in (select CVE_BLOQ from dbCONF_BLOQ where DES_BLOQ like 'eFact_Cfds%') {0}", vbCrLf)
                Query += String.Format("set @Query = @Query + 'select isnull(@ACUSE,'''') as [AcuseCancelado]' {0}", vbCrLf)
                Query += "exec (@Query)"

                Return SqlHelper.ExecuteScalar(Query, ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        Public Function GetAyudaPagosCancelados(ByVal RFCCliente As String) As DataTable
            Try
                Dim MyBusiness As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim IdTable1 As String = MyBusiness.GetHeaderTableName("eFact_SPAG09")
                Dim BookSeriesFolios As String = MyBusiness.GetHeaderTableName("efact_Folios")
                Dim HeaderSeries_PAGO2 As String = MyBusiness.GetHeaderTableName(CLS_RecepcionPagosDAO.BookName2)
                If Not String.IsNullOrEmpty(IdTable1) Then
                    Dim qrySql As New System.Text.StringBuilder
                    qrySql.AppendLine("Declare @BookIdPago INT")
                    qrySql.AppendLine("Declare @BOOKOPERTYPE NVARCHAR(50)")
                    qrySql.AppendLine("Declare @OPERTYPE NVARCHAR(50)")
                    qrySql.AppendLine("Declare @queryOT NVARCHAR(1000)")
                    qrySql.AppendLine("Declare @BOOKID AS INTEGER")
                    qrySql.AppendLine("Declare @QUERY AS NVARCHAR(MAX)")
                    qrySql.AppendLine("Declare @NUM_DOC AS INT ")
                    qrySql.AppendLine("Declare @COMP_ID AS INT")
                    qrySql.AppendLine("Declare @COMP_BOOKID AS INT")

                    qrySql.AppendLine("CREATE TABLE #PAGO1 (UUID NVARCHAR(100),FechaPago DATETIME, FOLIOSERIES NVARCHAR(50), FOLIONUMBER NVARCHAR(50),Monto float)")

                    qrySql.AppendLine("CREATE TABLE #TEMP1 (NUM_DOC INT, COMPROBANTEID INT,COMPROBANTEBOOKID INT)")

                    qrySql.AppendLine(String.Format("Insert INTO  #TEMP1 Select NUM_DOC,COMPROBANTEID,COMPROBANTEBOOKID FROM {0} WHERE  COMPROBANTEID Is Not NULL And COMPROBANTEBOOKID Is Not NULL", HeaderSeries_PAGO2))

                    qrySql.AppendLine("SELECT @BOOKOPERTYPE = CVE_BLOQ FROM DBCONF_BLOQ WHERE DES_BLOQ = 'eFact_OperType'")
                    qrySql.AppendLine(String.Format("Set @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from dbENC' + @BOOKOPERTYPE + ' WHERE TypeDescription = ''PAGOS'')' ", BookSeriesFolios))
                    qrySql.AppendLine("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output")

                    qrySql.AppendLine("Set @BookIdPago=0	")
                    qrySql.AppendLine("Set @QUERY=''")
                    qrySql.AppendLine("Declare #SeriesPagos CURSOR LOCAL  ")
                    qrySql.AppendLine(String.Format("For SELECT  F.BookId FROM  {0} F   where F.active= 1 And F.num_doc > 0 And F.operationType =@OPERTYPE", BookSeriesFolios))
                    qrySql.AppendLine("OPEN #SeriesPagos  ")
                    qrySql.AppendLine("FETCH #SeriesPagos INTO @BookIdPago")
                    qrySql.AppendLine("While @@FETCH_STATUS=0  ")
                    qrySql.AppendLine("BEGIN  ")
                    qrySql.AppendLine("   Declare #PagosV CURSOR LOCAL  ")
                    qrySql.AppendLine("   For SELECT  * FROM #TEMP1 ")
                    qrySql.AppendLine("   OPEN #PagosV  ")
                    qrySql.AppendLine("   FETCH #PagosV INTO @NUM_DOC,@COMP_ID,@COMP_BOOKID")
                    qrySql.AppendLine("   While @@FETCH_STATUS=0  ")
                    qrySql.AppendLine("   BEGIN  ")
                    qrySql.AppendLine("       Set @QUERY =  N'INSERT INTO #PAGO1 SELECT SP.UUID,PP.FECHAPAGO, SP.FOLIOSERIE, SP.FOLIONUMBER ,PP.Monto")
                    qrySql.AppendLine("       FROM  #TEMP1 T")
                    qrySql.AppendLine(String.Format("       Left OUTER JOIN {0} PP On T.NUM_DOC=PP.NUM_DOC", HeaderSeries_PAGO2))
                    qrySql.AppendLine("       Left OUTER JOIN DBENC'+CAST(@COMP_BOOKID AS NVARCHAR(10))+' C ON PP.COMPROBANTEID=C.NUM_DOC AND PP.COMPROBANTEBOOKID=C.CVE_BLOQ")
                    qrySql.AppendLine("       Left OUTER JOIN DBENC'+CAST(@BookIdPago AS NVARCHAR(10))+' SP ON C.FOLIOSERIES=SP.FOLIOSERIE AND C.FOLIONUMBER=SP.FOLIONUMBER")
                    qrySql.AppendLine(String.Format("       WHERE PP.NUM_DOC = '+CAST(@NUM_DOC AS NVARCHAR(10))+' AND C.OperationBookId='+CAST(@BookIdPago AS NVARCHAR(10))+' and SP.IsCancelled=1 AND SP.RFC=''{0}''", Replace(RFCCliente, "'", "''''")))
                    qrySql.AppendLine("       GROUP BY SP.UUID,PP.FECHAPAGO,SP.FOLIOSERIE, SP.FOLIONUMBER ,PP.Monto'")
                    qrySql.AppendLine("       EXECUTE SP_EXECUTESQL @QUERY")
                    qrySql.AppendLine("   FETCH #PagosV INTO @NUM_DOC,@COMP_ID,@COMP_BOOKID")
                    qrySql.AppendLine("END")
                    qrySql.AppendLine("CLOSE #PagosV  ")
                    qrySql.AppendLine("DEALLOCATE #PagosV  ")
                    qrySql.AppendLine("FETCH #SeriesPagos INTO @BookIdPago  ")
                    qrySql.AppendLine("End")
                    qrySql.AppendLine("CLOSE #SeriesPagos  ")
                    qrySql.AppendLine("DEALLOCATE #SeriesPagos  ")
                    qrySql.AppendLine("Select * FROM #PAGO1")
                    qrySql.AppendLine("DROP TABLE #TEMP1")
                    qrySql.AppendLine("DROP TABLE #PAGO1")
                    Dim dt As DataTable
                    dt = SqlHelper.ExecuteDatatable(qrySql.ToString, Me.ConnectionString)
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            Return dt
                        End If
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
