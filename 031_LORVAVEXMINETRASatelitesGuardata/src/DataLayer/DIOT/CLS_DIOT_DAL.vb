' Reads DIOT data sets for a given year and month and maintains related book rows. Five report
' methods look up a stored SQL statement by name through CLS_ReportBAL. They substitute the @ANIO
' and @MES placeholders as plain text, plus @TIPO in one case, and run the result with SqlHelper.
' Two other methods call stored procedures with named parameters instead. The rest delete rows by
' key lists, read a stored XML by UUID, and build an account-catalogue query whose table names
' come from CLS_MAESTRA. Every method uses ConnectionString, which the constructor fills from
' CONFIG and callers may overwrite before use.
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.DIOT
	Public Class CLS_DIOT_DAL

#Region "Constantes"

		''' <summary>
		''' Report names resolved through CLS_ReportBAL.GetReport. The matching Get method rewrites
		''' the placeholders in that report's SQLStatement text.
		''' </summary>
		Public Const ReportDIOT As String = "Guardata_DIOT"
		Public Const ReportFacturas As String = "Facturas_DIOT"
		Public Const ReportPagos As String = "Pagos_DIOT"
		Public Const ReporteDIOT As String = "Reporte_DIOT"
		Public Const ReportePedimentosPartidas As String = "Reporte_PedimentosYPartidas_DIOT"
		Public Const storeProcedurePagosAuditaNet As String = "usp_PAGOS_DIOT_AUDITANET"
		Public Const storeProcedureFacturasAuditaNet As String = "usp_FACTURAS_DIOT_AUDITANET"
#End Region

#Region "Declaraciones"

		''' <summary>
		''' Used only by getCatalogoCuentas to turn logical book names into physical header and
		''' detail table names.
		''' </summary>
		Dim MaestraDAL As CLS_MAESTRA
		Public Property ConnectionString() As String

#End Region

#Region "New"

		''' <summary>
		''' ConnectionString is always empty at this point, so it takes
		''' CONFIG.SystemConnectionString whenever that is non-empty. Otherwise it stays unset until
		''' a caller assigns it.
		''' </summary>
		Public Sub New()
			If String.IsNullOrEmpty(ConnectionString) AndAlso Not CONFIG.SystemConnectionString Is Nothing AndAlso _
				Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
				ConnectionString = CONFIG.SystemConnectionString
			End If

			MaestraDAL = New CLS_MAESTRA
		End Sub
#End Region

#Region "Métodos"


		Public Function GetDIOT(ByVal Year As Integer, ByVal Month As Integer) As DataTable

			Try
				Dim bal As CLS_ReportBAL = New CLS_ReportBAL() With {.ConnectionString = Me.ConnectionString}
				Dim report As CLS_ReportInfo = bal.GetReport(CLS_DIOT_DAL.ReportDIOT)
				' The integers are converted to text without padding. For example, Year 2023 and
				' Month 4 turn "@ANIO" into "2023" and "@MES" into "4". Any placeholder missing
				' from the stored statement is simply left unreplaced.
				Dim sql = report.SQLStatement.Replace("@ANIO", Year).Replace("@MES", Month)
				Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
			Catch ex As Exception
				' Callers get a plain Exception whose message is prefixed with the method name.
				' Only the message text is carried over, not the original exception object.
				Throw New Exception(String.Format("GetDIOT: {0}", ex.Message))
			End Try
		End Function

		Public Function GetFacturas(ByVal Year As Integer, ByVal Month As Integer) As DataTable

			Try
				Dim bal As CLS_ReportBAL = New CLS_ReportBAL() With {.ConnectionString = Me.ConnectionString}
				Dim report As CLS_ReportInfo = bal.GetReport(CLS_DIOT_DAL.ReportFacturas)
				Dim sql = report.SQLStatement.Replace("@ANIO", Year).Replace("@MES", Month)
				Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetFacturas: {0}", ex.Message))
			End Try
		End Function

		Public Function GetPagos(ByVal Year As Integer, ByVal Month As Integer) As DataTable

			Try
				Dim bal As CLS_ReportBAL = New CLS_ReportBAL() With {.ConnectionString = Me.ConnectionString}
				Dim report As CLS_ReportInfo = bal.GetReport(CLS_DIOT_DAL.ReportPagos)
				Dim sql = report.SQLStatement.Replace("@ANIO", Year).Replace("@MES", Month)
				Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetPagos: {0}", ex.Message))
			End Try
		End Function

		Public Function GetReporteDIOT(ByVal Year As Integer, ByVal Month As Integer) As DataTable

			Try
				Dim bal As CLS_ReportBAL = New CLS_ReportBAL() With {.ConnectionString = Me.ConnectionString}
				Dim report As CLS_ReportInfo = bal.GetReport(CLS_DIOT_DAL.ReporteDIOT)
				Dim sql = report.SQLStatement.Replace("@ANIO", Year).Replace("@MES", Month)
				Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetReporteDIOT: {0}", ex.Message))
			End Try
		End Function

		Public Function GetReportePartidasPedimentos(ByVal Year As Integer, ByVal Month As Integer, ByVal Type As String) As DataTable

			Try
				Dim bal As CLS_ReportBAL = New CLS_ReportBAL() With {.ConnectionString = Me.ConnectionString}
				Dim report As CLS_ReportInfo = bal.GetReport(CLS_DIOT_DAL.ReportePedimentosPartidas)
				' @TIPO becomes a quoted SQL literal with embedded single quotes doubled, so "A'B"
				' becomes 'A''B'. A Nothing Type becomes the empty literal ''.
				Dim sql = report.SQLStatement.Replace("@ANIO", Year).Replace("@MES", Month).Replace("@TIPO", String.Format("'{0}'", If(Type, String.Empty).Replace("'", "''")))
				Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetReportePartidasPedimentos: {0}", ex.Message))
			End Try
		End Function
		Public Function GetPagosAuditaNet(ByVal Year As Integer, ByVal Month As Integer) As DataTable
			Try
				Dim params As Hashtable = New Hashtable
				params.Add("@ANIO", Year)
				params.Add("@MES", Month)
				' The Hashtable keys are the procedure parameter names, and Year and Month are
				' passed as integers.
				Return SqlHelper.GetTableFromStoredProcedure(storeProcedurePagosAuditaNet, params, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetReportePartidasPedimentos: {0}", ex.Message))
			End Try
		End Function
		Public Function GetFacturasAuditaNet(ByVal Year As Integer, ByVal Month As Integer) As DataTable
			Try
				Dim params As Hashtable = New Hashtable
				params.Add("@ANIO", Year)
				params.Add("@MES", Month)
				Return SqlHelper.GetTableFromStoredProcedure(storeProcedureFacturasAuditaNet, params, Me.ConnectionString, 0)
			Catch ex As Exception
				Throw New Exception(String.Format("GetReportePartidasPedimentos: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' BookName is used verbatim as the table name, and Row is placed verbatim inside IN (...).
		''' Row must therefore already be a comma-separated SQL list, e.g. "1,2,3" gives DELETE FROM
		''' X WHERE Clave in (1,2,3); text keys must carry their own quotes. Returns Nothing when
		''' either argument is Nothing.
		''' </summary>
		Public Function DeleteByClave(ByVal BookName As String, ByVal Row As String)
			Try
				If Not BookName Is Nothing AndAlso Not Row Is Nothing Then
					Dim sql As String = String.Format("DELETE FROM {0} WHERE Clave in ({1})", BookName, Row)
					Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString, 0)
				End If
			Catch ex As Exception
				Throw New Exception(String.Format("DeleteByClave: {0}", ex.Message))
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Same contract as DeleteByClave but matches on NumFolio. For example, row "'A1','B2'"
		''' deletes both folios.
		''' </summary>
		Public Function DeleteByNumFolio(ByVal bookName As String, ByVal row As String)
			Try
				If Not bookName Is Nothing AndAlso Not row Is Nothing Then
					Dim sql As String = String.Format("DELETE FROM {0} WHERE NumFolio in ({1})", bookName, row)
					Return SqlHelper.ExecuteDatatable(sql, ConnectionString, 0)
				End If
			Catch ex As Exception
				Throw New Exception(String.Format("DeleteByNumFolion: {0}", ex.Message))
			End Try
			Return Nothing
		End Function

		Public Function getXMLAuditaNet(ByVal UUID As String) As String
			Try
				' The UUID is quoted with single quotes doubled, and Nothing is treated as an
				' empty string.
				Dim sql As String = String.Format("SELECT XMLSAT FROM GMAESTRASAT WHERE UUIDSAT = '{0}'", If(UUID, String.Empty).Replace("'", "''"))
				Dim result As Object = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
				' Convert.ToString maps both a missing row (Nothing) and a DBNull column to an
				' empty string.
				Return Convert.ToString(result)
			Catch ex As Exception
				Throw New Exception(String.Format("getXMLAuditaNet: {0}", ex.Message))
			End Try
		End Function

		''' <summary>
		''' Returns accounts from the chosen accounting source that are not yet in the
		''' gCuentasTerceros header table, using a LEFT JOIN plus IS NULL anti-join. Both branches
		''' yield the same three columns: CodigoAgrupador cast to FLOAT, Descripcion and
		''' NumeroCuenta. The origen comparison is case-insensitive, and a Nothing origen fails in
		''' ToUpper and is rethrown wrapped.
		''' </summary>
		Public Function getCatalogoCuentas(ByVal origen As String) As DataTable
			Try
				Dim sql As New StringBuilder
				Select Case origen.ToUpper
					Case "AUDITANET"
						sql.AppendLine("SELECT CAST(DET.CodAgrup AS FLOAT) AS CodigoAgrupador, DET.[Desc] AS Descripcion, DET.NUMCTA As NumeroCuenta ")
						sql.AppendLine(String.Format("FROM {0} DET ", MaestraDAL.GetDetailTableName("Aud_CatalogoCuenta")))
						' Only detail rows of the single most recent header are used, ordered by
						' ANIOSAT and then MESSAT descending. For example, 2024/1 wins over
						' 2023/12.
						sql.AppendLine(String.Format("INNER JOIN (SELECT TOP 1 NUM_DOC FROM {0} ORDER BY ANIOSAT DESC, MESSAT DESC) ENC ON ENC.NUM_DOC = DET.NUM_DOC", MaestraDAL.GetHeaderTableName("Aud_CatalogoCuenta")))
						sql.AppendLine(String.Format("LEFT OUTER JOIN {0} CUENTA ON CUENTA.NUMEROCUENTA = DET.NUMCTA", MaestraDAL.GetHeaderTableName("gCuentasTerceros")))
						sql.AppendLine("WHERE CUENTA.NUMEROCUENTA Is NULL")
					Case "CONTANET"
						' ContaNET reads account numbers from the header table and descriptions
						' from the grouping-code table, joined on the SAT grouping code.
						sql.AppendLine(String.Format("SELECT CAST(ENC.CodigoAgrupSAT AS FLOAT) AS CodigoAgrupador, DET.NombreCuentaSAT AS Descripcion, ENC.NumCuenta AS NumeroCuenta FROM {0} ENC ", MaestraDAL.GetHeaderTableName("ContaNET_CatalogoSAT")))
						sql.AppendLine(String.Format("INNER JOIN {0} DET ON DET.CodigoAgrupadorSAT = ENC.CodigoAgrupSAT", MaestraDAL.GetHeaderTableName("ContaNET_CodAgrupCuentasSAT")))
						sql.AppendLine(String.Format("LEFT OUTER JOIN {0} CUENTA ON CUENTA.NUMEROCUENTA = ENC.NUMCUENTA", MaestraDAL.GetHeaderTableName("gCuentasTerceros")))
						sql.AppendLine("WHERE CUENTA.NUMEROCUENTA Is NULL")
					Case Else
						'Funcionalidad para otros proveedores de contabilidad electrónica
				End Select
				Console.WriteLine(sql.ToString)
				Return SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString)
			Catch ex As Exception
				Throw New Exception(String.Format("getCatalogoCuentas: {0}", ex.Message))
			End Try
		End Function

#End Region

	End Class


End Namespace
