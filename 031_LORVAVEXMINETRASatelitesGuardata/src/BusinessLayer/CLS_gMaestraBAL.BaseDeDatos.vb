' Creates or refreshes report and dashboard definitions in the eBook layer, and forwards
' master-table comprobante queries and updates to the data layer. The get-or-create methods share
' one pattern. They look up a definition by name and use a fresh entity object when none exists or
' its Id is not positive. They then overwrite its name, description and SQL or XML content and
' build its filter questions. They save only when the object's update flag is set, and they return
' the stored Id when it is positive. Most other methods pass their arguments straight to
' m_gMaestraDAL or gMaestraDAL and return the result. ImportFromDataBase runs a stored procedure
' and reports its progress as callback events. SavePreFacturas stores a pre-invoice and attaches
' any PDF that sits beside its XML file.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_gMaestraInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.EVRERA.BackgroundTask

Namespace BusinessLayer
Partial Public Class CLS_gMaestraBAL

#Region "Atributos"

#End Region

#Region "Propiedades"

#Region "ENTITY OBJECTS EXTERNAL TO CROSS-CUTTING"

#End Region
#End Region

#Region "Metodos"

	''' <summary>
	''' Returns the dashboard Id, or 0 when nothing was saved and no stored Id exists. The dashboard
	''' is looked up in two steps: GetId maps the name to an Id, and GetEntityObject loads that Id.
	''' </summary>
	Public Function GetOrCreateReportDashBoardEmpresasVsSATAnual() As Integer

		Dim oDashboardId As Integer = 0
		Dim oMaestraDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
		gMaestraDAL.GetReporteEmpresaVsSATAnualGenericScript()
		'Busca si existe 
		Dim oDashboardBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL
		Dim rptName = EmpresaVsSATAnual
		Dim oDashboardInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo = oDashboardBAL.GetEntityObject(oDashboardBAL.GetId(rptName))

		' A missing dashboard or one with a non-positive Id is replaced by a new object. Whether
		' that object is then saved depends only on its own UpdateByChk value.
		If oDashboardInfo Is Nothing OrElse oDashboardInfo.Id <= 0 Then oDashboardInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo

		oDashboardInfo.Name = rptName
		oDashboardInfo.Description = "Dashboard Empresa vs SAT Anual"
		oDashboardInfo.XMLName = "Dash_EmpresaVsSATAnual.xml"
		oDashboardInfo.XMLContent = My.Resources.Resources.Dash_EmpresaVsSATAnual
		oDashboardInfo.DashboardType = 1

        ' Three mandatory "=" filters are saved with the dashboard, in this order: year as a
        ' number, origin as text, and initials with field type CLAVE. Their FilterName values must
        ' match the parameter names the dashboard content uses.
        Dim oDashboardQuestionInfoColl As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo)
		Dim oDashboardQuestionAnioInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
		oDashboardQuestionAnioInfo.FilterName = "@ANIO"
		oDashboardQuestionAnioInfo.FilterPrompt = "Año"
		oDashboardQuestionAnioInfo.FieldType = "NUMERO"
		oDashboardQuestionAnioInfo.CompareOperator = "="
        oDashboardQuestionAnioInfo.Obligatorio = True
        oDashboardQuestionInfoColl.Add(oDashboardQuestionAnioInfo)

        Dim oDashboardQuestionOrigenInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
		oDashboardQuestionOrigenInfo.FilterName = "@ORIGEN"
		oDashboardQuestionOrigenInfo.FilterPrompt = "Origen"
		oDashboardQuestionOrigenInfo.FieldType = "TEXTO"
		oDashboardQuestionOrigenInfo.CompareOperator = "="
        oDashboardQuestionOrigenInfo.Obligatorio = True
        oDashboardQuestionInfoColl.Add(oDashboardQuestionOrigenInfo)

        Dim oDashboardQuestionIniInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
        oDashboardQuestionIniInfo.FilterName = "@INICIALES"
        oDashboardQuestionIniInfo.FilterPrompt = "Iniciales"
        oDashboardQuestionIniInfo.FieldType = "CLAVE"
        oDashboardQuestionIniInfo.CompareOperator = "="
        oDashboardQuestionIniInfo.Obligatorio = True
        oDashboardQuestionInfoColl.Add(oDashboardQuestionIniInfo)

		' When UpdateByChk is false, nothing is written, so the name, XML and filters set above
		' are not persisted.
		If oDashboardInfo.UpdateByChk Then
			oDashboardId = oDashboardBAL.Save(oDashboardInfo, oDashboardQuestionInfoColl)

		End If

		' A positive Id on the info object takes priority over the value Save returned. An
		' existing dashboard therefore reports its own Id even when it was not saved.
		If oDashboardInfo.Id > 0 Then
			oDashboardId = oDashboardInfo.Id
		End If

		Return oDashboardId
	End Function

	''' <summary>
	''' Finds or creates a help lookup described as "AYUDA-OrigenComprobante" over the header table
	''' of book "gOrigen", and returns its Id. It returns 0 when that book has no header table name.
	''' </summary>
	Private Function GetOrCreateReportHelp() As Integer

		Dim oBookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
		Dim nBook As Integer

		nBook = oBookBal.GetBookId("gOrigen")

		Dim ocrm_book_tab As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

		Dim nTabEstId As Integer = 0
		Dim sTableName As String = ocrm_book_tab.GetHeaderTableName("gOrigen")
		If Not String.IsNullOrEmpty(sTableName) Then
			Dim oTAB_EST As New CoreFoundation.eBook.DataLayer.CLS_HELP
			Dim oTabEst As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {
				.Description = "AYUDA-OrigenComprobante"
			}
			Dim oTabEstInfoColl As New List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
			' The description alone serves as the search key. When several entries match, the
			' first one's Id is used and nothing is inserted.
			oTabEstInfoColl = oTAB_EST.FindBy(oTabEst)
			If oTabEstInfoColl IsNot Nothing AndAlso oTabEstInfoColl.Count > 0 Then
				nTabEstId = oTabEstInfoColl(0).Id
			Else
				oTabEst.Field1 = "Nombre"
				oTabEst.Field2 = "Descripcion"
				' The code embeds the book Id found for the table. For example, if
				' GetBookIdbyTableName returns 12, the code becomes "AF4-12".
				oTabEst.Code = String.Format("AF4-{0}", ocrm_book_tab.GetBookIdbyTableName(sTableName))
				oTabEst.Header1 = "Nombre"
				oTabEst.Header2 = "Descripcion"
				oTabEst.TableName = sTableName
				' Insert returns the new Id, which is written back to the entity object and
				' becomes the method's result.
				oTabEst.Id = oTAB_EST.Insert(oTabEst)
				nTabEstId = oTabEst.Id
			End If

		End If

		Return nTabEstId
	End Function

	''' <summary>
	''' Builds a payment-complement invoice report for one satellite and one origin, and returns its
	''' Id. The function has no declared return type, so callers receive an Object that holds an
	''' Integer.
	''' </summary>
	Public Function GetOrCreateGenericFacturasPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)

		Dim nId As Integer = 0
		Dim oMaestraDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

		Dim ReportScript As String = gMaestraDAL.GetFacturasPagosProveedoresClientesScript(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

		Dim oReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
		Dim sRptName As String = String.Empty
		' Satellite 0 selects the _GDT names and 1 selects the _AUD names. Any other value leaves
		' sRptName empty. Origen must equal "Proveedores" exactly, with matching case, to pick the
		' supplier report; every other value picks the client report.
		If Satellite = 0 Then
			If Origen = "Proveedores" Then
				sRptName = GetGenericFacturasPagosProveedores_GDT
			Else
				sRptName = GetGenericFacturasPagosClientes_GDT
			End If
		End If
		If Satellite = 1 Then
			If Origen = "Proveedores" Then
				sRptName = GetGenericFacturasPagosProveedores_AUD
			Else
				sRptName = GetGenericFacturasPagosClientes_AUD
			End If
		End If
		Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oReportBal.GetReport(sRptName)

		If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then
			oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
		End If

		oReportInfo.Name = sRptName
		' Example: Satellite 1 with Origen "Clientes" gives "Facturas de Complementos de Pagos
		' Emitidos SAT AuditaNET". With Satellite 0, the middle part is empty, which leaves two
		' spaces before "Guardata".
		oReportInfo.Description = String.Format("{0} {1} {2}",
												If(Origen = "Proveedores", "Facturas de Complementos de Pagos Recibidos", "Facturas de Complementos de Pagos Emitidos"),
												If(Satellite = 1, "SAT", ""),
												If(Satellite = 0, "Guardata", "AuditaNET"))
		oReportInfo.ReportType = 1
		oReportInfo.SQLStatement = ReportScript
		' Because the flag is set to True here, the check below always passes. The report is
		' therefore rewritten on every call, and it is saved with the flag cleared.
		oReportInfo.ActualizarPorChk = True

		'Creando Preguntas
		Dim oCLS_ReportQuestionInfoColl As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)


		' Four mandatory questions are added. Year and month use the shared year and month help
		' lookups. The two S/N text flags default to "N" for filtering by payment date and to "S"
		' for including cancelled comprobantes.
		Dim oCLS_ReportQuestionInfoAnio As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@AN_ACT",
			.FilterPrompt = "Año",
			.FieldType = "NUMERO",
			.CompareOperator = "=",
			.HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios(),
			.Obligatorio = True
			}
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoAnio)

		Dim oCLS_ReportQuestionInfoMes As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@MES",
			.FilterPrompt = "Mes",
			.FieldType = "NUMERO",
			.CompareOperator = "=",
			.HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses(),
			.Obligatorio = True
		}
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoMes)

		Dim oCLS_ReportQuestionInfoVerFechaPAGo As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@PORFECHAPAGO",
			.FilterPrompt = "Por fecha de pago (S,N)",
			.FieldType = "TEXTO",
			.CompareOperator = "=",
			.Obligatorio = True,
			.DefaultValue = "N"
		}
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoVerFechaPAGo)

		Dim oCLS_ReportQuestionInfoCancelados As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@VERCANCELADOS",
			.FilterPrompt = "Incluir cancelados (S,N)",
			.FieldType = "TEXTO",
			.CompareOperator = "=",
			.Obligatorio = True,
			.DefaultValue = "S"
		}
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoCancelados)

		If oReportInfo.ActualizarPorChk Then
			oReportInfo.ActualizarPorChk = False
			nId = oReportBal.Save(oReportInfo, oCLS_ReportQuestionInfoColl)
		End If

		' A positive Id on the info object replaces Save's return value, so the method returns the
		' stored report's Id.
		If oReportInfo.Id > 0 Then
			nId = oReportInfo.Id
		End If


		Return nId


	End Function

#Region "BASE DE DATOS"

	''' <summary>
	''' Forwards to gMaestraDAL unchanged. The FieldName argument chooses which column of the
	''' satellite's master book is matched against the UUID.
	''' </summary>
	Public Function GetEntityObjectsByUUID(ByVal Satellite As Integer, ByVal gBookName As String, ByVal UUID As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
		Return gMaestraDAL.GetEntityObjectsByUUID(Satellite, gBookName, UUID, FieldName)
	End Function
	''' <summary>
	''' Each connection setting for the Oracle source is passed as a separate string. The data layer
	''' receives them, together with the date range and package names, without any validation here.
	''' </summary>
	Function GetComprobantesOracle(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal TipoComprobante As String) As DataTable
		Return m_gMaestraDAL.GetComprobantesOracle(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, PaqueteOracle, FuncionProveedores, TipoComprobante)
	End Function

	Function GetResultados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As DataTable
		Return m_gMaestraDAL.GetResultados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
	End Function

	Function LoadTableConcentrado() As DataTable
		Return m_gMaestraDAL.LoadTableResult()
	End Function

	Function LoadTableResult() As DataTable
		Return m_gMaestraDAL.LoadTableResult()
	End Function

	Function GetResultadosDuplicados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As Integer
		Return m_gMaestraDAL.GetResultadosDuplicados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
	End Function

	''' <summary>
	''' Runs the database import for one year and month as a background step. It reports progress
	''' only through CallBack events: SHOWLOADING first, then FINISHED or ERROR, and HIDELOADING
	''' last. Exceptions never leave this method.
	''' </summary>
	Public Sub ImportFromDataBase(ByVal CallBack As CLS_BackgroundCallBack, ByVal Anio As Integer, ByVal Mes As Integer, ByVal BorrarOrigen As Boolean, ByVal Sobrescribir As Boolean)

		Try
			Dim oWatcher As New Stopwatch
			oWatcher.Start()
			CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
			' The boolean options reach the procedure as the integers 1 or 0, under the parameter
			' names the procedures expect.
			Dim oHt As New Hashtable
			oHt.Add("@ANIO", Anio)
			oHt.Add("@MES", Mes)
			oHt.Add("@BORRARORIGEN", If(BorrarOrigen, 1, 0))
			oHt.Add("@SOBRESCRIBIR", If(Sobrescribir, 1, 0))
			Dim spName As String = "Guardata_DefaultImportFromDataBase"
			Dim spCustomName As String = "usp_Rpt_Guardata_CustomImportFromDataBase"
			Dim oTable As DataTable = Nothing
			' A custom procedure, when it exists, replaces the default one entirely. When neither
			' exists, the error names only the default procedure. The 36000 timeout is passed to
			' SqlHelper for both procedures.
			If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(spCustomName) Then
				oTable = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(spCustomName, oHt, ConnectionString, 36000)
			Else
				If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(spName) Then
					oTable = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(spName, oHt, ConnectionString, 36000)
				Else
					Throw New Exception(String.Format("No existe el procedimiento almacenado {0}", spName))
				End If
			End If

			' A procedure can report a failure by returning an SP_ERROR column. The first row's
			' value becomes the exception message, and the catch block below turns it into an
			' ERROR event.
			If oTable IsNot Nothing AndAlso oTable.Columns.Contains("SP_ERROR") AndAlso oTable.Rows.Count > 0 Then
				Throw New Exception(oTable.Rows(0).Item("SP_ERROR").ToString())
			End If

			oWatcher.Stop()
			' The elapsed time is sent as TimeSpan text, for example "00:01:05.1234567".
			' Duration() makes the value non-negative.
			CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = oWatcher.Elapsed.Duration().ToString})
		Catch ex As Exception
			' The message is prefixed with "ImportFromDataBase: " and carried in StrValue, while
			' the FINISHED event uses MssgGral instead.
			CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = String.Format("ImportFromDataBase: {0}", ex.Message)})
		Finally
			' This runs after either FINISHED or ERROR, so a caller can always hide its loading
			' indicator.
			CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
		End Try

	End Sub

	Function ImportarFenreVikGuardataTest(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, ByVal Id_proyecto As Integer, ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As DataTable
		Return m_gMaestraDAL.ImportarFenreVikGuardataTest(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
	End Function

	''' <summary>
	''' Callers receive a plain Exception that carries only the original message; the original
	''' exception type and inner details are not kept.
	''' </summary>
	Public Function GetEntityObjectsByUUIDFenreVik(ByVal UUID As String, ByVal COnexionFenreVik As String) As CLS_gMaestraInfo
		Try
			Return m_gMaestraDAL.GetEntityObjectsByUUIDFenreVik(UUID, COnexionFenreVik)
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	''' <summary>
	''' Returns the Id of the existing "Guardata_ComprobantesConPagoLineal" report. When GetReport
	''' returns Nothing, the report is built through CreateReportComprobantes_de_Pago and that
	''' result is converted with CInt.
	''' </summary>
	Public Function GetOrCreateReporteComprobantesConPagoLineal() As Integer

		Dim oReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
		Dim oReportInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

		oReportInfo = oReportBal.GetReport("Guardata_ComprobantesConPagoLineal")

		If Equals(oReportInfo, Nothing) Then
			CreateReportComprobantes_de_Pago()
			Return CInt(CreateReportComprobantes_de_Pago())
		Else
			Return oReportInfo.Id
		End If
	End Function

	''' <summary>
	''' Builds the linear payment-comprobante report from a script resource and returns its Id as an
	''' untyped Object. It needs the three books named by the DAL classes. A missing BookName3 book
	''' raises an error that asks the user to check for AuditaNet.
	''' </summary>
	Public Function CreateReportComprobantes_de_Pago()
		Dim nId As Integer = 0
		Dim oReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

		Dim rptName As String = "Guardata_ComprobantesConPagoLineal"

		Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oReportBal.GetReport(rptName)

		If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then
			oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
		End If

		oReportInfo.Name = "Guardata_ComprobantesConPagoLineal"
		oReportInfo.Description = "Reporte que obtiene los comprobantes de pago por año y mes determinado"
		oReportInfo.ReportType = 1


		Dim oBookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

		Dim oBookInfoComprobante As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBookBal.GetBook(New DataLayer.CLS_ComplementosPagosDAL().BookName3)

		If Equals(oBookInfoComprobante, Nothing) Then
			Throw New Exception(String.Format("No fue posible encontrar el book [{0}]. Verifique si tiene instalado AuditaNet en este proyecto.", New DataLayer.CLS_ComplementosPagosDAL().BookName3))
		End If

		Dim TableDoctoRel As String = oBookInfoComprobante.HeaderTableName
		Dim TablePago As String = oBookBal.GetBook(New DataLayer.CLS_ComplementosPagosDAL().BookName2).HeaderTableName
		Dim tableMaestra As String = oBookBal.GetBook(New Facturak.Data.CLS_gMaestraDAL().BookName).HeaderTableName

		Dim ReportScript As String = My.Resources.Resources.Guardata_ComprobanteConPagoLineal
		' Each placeholder token in the script is replaced literally with a real header table
		' name. For example, "@TABLEPAGO" becomes the header table of the BookName2 book.
		oReportInfo.SQLStatement = ReportScript.Replace("@TABLEDOCTORELACIONADO", TableDoctoRel).Replace("@TABLEPAGO", TablePago).Replace("@TABLEMAESTRA", tableMaestra)

		'Creando Preguntas
		Dim oCLS_ReportQuestionInfoColl As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)


		Dim oCLS_ReportQuestionInfoAnio As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@ANIO",
			.FilterPrompt = "Año",
			.FieldType = "NUMERO",
			.CompareOperator = "=",
			.HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AniosBAL.GetHelp_Anios(),
			.Obligatorio = True
			}

		Dim oCLS_ReportQuestionInfoMes As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
			.FilterName = "@MES",
			.FilterPrompt = "Mes",
			.FieldType = "NUMERO",
			.CompareOperator = "=",
			.HelpId = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_MesesBAL.GetHelp_Meses(),
			.Obligatorio = True
		}
		' Year is added before month, so the questions appear in that order.
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoAnio)
		oCLS_ReportQuestionInfoColl.Add(oCLS_ReportQuestionInfoMes)

		' Saving depends on the ActualizarPorChk value of the found or newly created object; this
		' method does not set it.
		If oReportInfo.ActualizarPorChk Then nId = oReportBal.Save(oReportInfo, oCLS_ReportQuestionInfoColl)

		If oReportInfo.Id > 0 Then
			nId = oReportInfo.Id
		End If

		Return nId
	End Function
	Function InsertarNominaWsFenreVik(ByVal gMaestra As CLS_gMaestraInfo, ByVal ConexionFenreVik As String) As String
		Return m_gMaestraDAL.InsertarNominaWsFenreVik(gMaestra, ConexionFenreVik)
	End Function

	Function resetAgrupacionByIdAgrupacion(ByVal IdAgrupacion As Integer) As String
		Return m_gMaestraDAL.resetAgrupacionByIdAgrupacion(IdAgrupacion)
	End Function
	''' <summary>
	''' Declared as a Function with no return type and no Return statement, so callers receive
	''' Nothing. The same holds for the two UpdateStatus variants below.
	''' </summary>
	Public Function UpdateStatus(ByVal gMaestraId As Integer, ByVal estatus As Boolean)
		m_gMaestraDAL.UpdateStatus(gMaestraId, estatus)
	End Function
	Public Function UpdateStatus_UUIDs(ByVal UUIDs As String)
		m_gMaestraDAL.UpdateStatus_UUIDs(UUIDs)
	End Function
	Public Function UpdateStatusAndFhaCancel(ByVal gMaestraId As Integer, ByVal estatus As Boolean, ByVal FechaCancelacion As DateTime)
		m_gMaestraDAL.UpdateStatusAndFhaCancel(gMaestraId, estatus, FechaCancelacion)
	End Function
#Region "PreFacturas"

	Public Function GetEntityObjectsByUUIDPreFacturas(ByVal UUID As String) As CLS_gMaestraInfo
		Try
			Return m_gMaestraDAL.GetEntityObjectsByUUIDPreFactura(UUID)
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	''' <summary>
	''' Returns 0 when gMaestraInfo is Nothing, because an Integer function that reaches its end
	''' returns 0. An existing record (ID &gt; 0) is updated only when no transaction is given, and
	''' its ID is returned without looking for a PDF.
	''' </summary>
	Public Overridable Function SavePreFacturas(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal FullFileNAme As String, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer

		If gMaestraInfo IsNot Nothing Then
			If gMaestraInfo.ID > 0 Then
				If Transaction Is Nothing Then m_gMaestraDAL.UpdatePreFacturas(gMaestraInfo)
				Return gMaestraInfo.ID
			Else
				Dim nId As Integer = 0
				' When a transaction is passed, nothing is inserted here. nId stays 0, and that 0
				' is written to gMaestraInfo.ID below.
				If Transaction Is Nothing Then
					nId = m_gMaestraDAL.InsertPreFacturas(gMaestraInfo)
				End If

				gMaestraInfo.ID = nId

				'Guarda pdf si lo trae
				If Not String.IsNullOrEmpty(FullFileNAme) Then
					' A PDF is looked for only when the insert returned an ID or a transaction was
					' passed. Its name comes from the XML name with ".xml" swapped for ".pdf",
					' e.g. "C:\in\A1.xml" gives path "C:\in\A1.pdf" and stored name "A1.pdf". The
					' swap ignores case.
					If nId > 0 Or Transaction IsNot Nothing Then
						Dim PdfFileName As String = System.Text.RegularExpressions.Regex.Replace(FullFileNAme, "\.xml", ".pdf", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
						If System.IO.File.Exists(PdfFileName) Then
							Dim oFileAttachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
							' The attachment uses the system configuration's connection string,
							' not this class's ConnectionString.
							oFileAttachBal.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
							Dim oFileAttachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
							oFileAttachInfo.AttachDate = Now.Date
							' The attachment is linked to the new record through IdSec together
							' with ProgramSec "GuardataPDF". On the transaction path, IdSec is 0.
							oFileAttachInfo.IdSec = nId
							oFileAttachInfo.ProgramSec = "GuardataPDF"
							' The stored name is the text after the last backslash, so a path
							' written with forward slashes is kept whole.
							oFileAttachInfo.FileName = PdfFileName.Split("\"c).Last
							' The whole PDF is read into memory before it is saved.
							oFileAttachInfo.FileData = IO.File.ReadAllBytes(PdfFileName)
							oFileAttachInfo.ContentType = "PDF"
							Dim nFileId As Integer = oFileAttachBal.Save(oFileAttachInfo)
							' IdPDF is set only when the attachment save returns a positive Id;
							' otherwise it keeps its previous value.
							If nFileId > 0 Then gMaestraInfo.IdPDF = nFileId
						End If
					End If
				End If

				Return nId
			End If
		End If
	End Function

	''' <summary>
	''' Creates or refreshes the Pre-Facturas operations report and returns its Id. Unlike the other
	''' reports, its year and month questions are not marked mandatory and have no help lookup.
	''' </summary>
	Public Function GetOrCreateResumenOperacion() As Integer

		Try
			Dim nId As Integer = 0
			Dim oMaestraDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
			Dim sTableConfig As String = oMaestraDal.GetHeaderTableName("gGeneralConfig")
			Dim ReportScript As String = CStr(gMaestraDAL.GetOperaciones())

			Dim oReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
			Dim rptName = ReportedeOperacionesPrefac

			Dim oReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = oReportBal.GetReport(rptName)

			If oReportInfo Is Nothing OrElse oReportInfo.Id <= 0 Then
				oReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
			End If

			With oReportInfo
				.Name = rptName
				.Description = "Reporte Operacion (Pre-Facturas)."
				.ReportType = 1
				.SQLStatement = ReportScript


				Dim oReportQuestionInfoColl As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

				Dim oReportQuestionInfo1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
				With oReportQuestionInfo1
					.FilterName = "@ANIO"
					.FilterPrompt = "Año"
					.FieldType = "NUMERO"
					.CompareOperator = "="
				End With
				oReportQuestionInfoColl.Add(oReportQuestionInfo1)

				Dim oReportQuestionInfo2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
				With oReportQuestionInfo2
					.FilterName = "@MES"
					.FilterPrompt = "Mes"
					.FieldType = "NUMERO"
					.CompareOperator = "="
				End With
				oReportQuestionInfoColl.Add(oReportQuestionInfo2)

				' Save runs only when the found or new object has ActualizarPorChk set. Otherwise
				' the assignments made inside this With block are not persisted.
				If .ActualizarPorChk Then
					nId = oReportBal.Save(oReportInfo, oReportQuestionInfoColl)
				End If

				If .Id > 0 Then
					nId = .Id
				End If

			End With

			Return nId
		Catch ex As Exception
			' Any failure is rethrown as a new Exception whose text is the fixed prefix followed
			' directly by the original message, with no separator between them. A location tag is
			' written to the console first.
			Dim msg As String
			msg = "Error al crear el reporte de Operaciones (Pre-Facturas)" & ex.Message
			Console.Write("CLS_gMaestraBAL.GetOrCreateResumenOperacion.(LN_1035)")
			Throw New Exception(msg)
		End Try


	End Function

#End Region

#End Region

	''' <summary>
	''' Origen defaults to a single string holding the three origins, each quoted and separated by
	''' commas. It is passed to the DAL unchanged together with the month, year and tax type.
	''' </summary>
	Function GetComprobantesByMesAñoAndImpuestos(ByVal Mes As String, ByVal Anio As Integer, ByVal FieldName As CLS_gMaestraInfo.FieldNames, ByVal TipoImpuesto As Integer, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
		Return gMaestraDAL.GetComprobantesByMesAñoAndImpuestos(Mes, Anio, FieldName, TipoImpuesto, Origen)
	End Function

#End Region

End Class
End Namespace
