' Imports CFD records from the rows of ImportCFDXMLTable and returns how many were imported. Each
' matching row's XML is written to disk if its file is missing, loaded and validated, then
' imported and marked with verification status 7, success or failure. Guardata project details are
' read once, before the loop, so every imported row can be sent on automatically when the general
' configuration asks for it. ImportCFDs also runs several follow-up checks on each validated row.
' ImportCFDs_MultiRFC uses the MultiRFC validation and import calls and has no follow-up steps.
Imports System.Text
Imports System.Security.Cryptography
Imports CFDLib.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports System.Data.SqlClient

Namespace BusinessLayer.Interfaces
	Partial Public Class CLS_ImportCFDBAL

#Region "Methods"

#Region "Importación de Comprobantes"
		''' <summary>
		''' Importa los Comprobantes
		''' </summary>
		''' <returns></returns>
		''' <remarks>
		''' CLS_ImportCFDBAL.ImportCFDs
		''' </remarks>
		Public Function ImportCFDs() As Integer
			' Any exception escaping this block is written to the console and rethrown to
			' the caller.
			Try
				' Counts only rows whose ImportCFD call returned True; rows that fail validation
				' or import do not add to it.
				Dim CFD_Imported As Integer = 0
				If ImportCFDXMLTable Is Nothing Then
					Return 0
				End If
				If ImportCFDXMLTable.Rows.Count > 0 Then
					' Supplier info is loaded once here, before any row is validated or imported.
					LoadSupplierInfo()
					Dim oGeneralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
					Dim oProject As CLS_ProjectInfo = Nothing
					' A failure in the license service or project lookup is swallowed here, so
					' oProject stays Nothing and the import continues without a Guardata
					' connection.
					Try
						Dim oLicenseService As New CLS_LicenseServiceProxy
						oLicenseService.LicenseServiceActive()
						If oGeneralConfig.IdGuardataProject > 0 Then
							oProject = oLicenseService.GetProject(oGeneralConfig.IdGuardataProject)
						End If
					Catch ex As Exception

					End Try
					' When no project was found this stays empty, and that empty string is what
					' StartImportation receives for every row.
					Dim strGuardataConnectionString As String = String.Empty
					If Not oProject Is Nothing Then
						strGuardataConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(oProject.EbookServer, oProject.EbookUser, oProject.EbookPassword, oProject.EbookDatabase)
					End If
					' DataViewRowState.CurrentRows leaves deleted rows out; the second argument is
					' an empty string, so no sort order is requested.
					Dim rows As DataRow() = ImportCFDXMLTable.Select("FILTER_EXPRESSION", String.Empty, DataViewRowState.CurrentRows)
					If rows Is Nothing OrElse rows.Length <= 0 Then
						Return 0
					End If
					For Each drCFDXML As DataRow In rows
						Try
							' The XML is taken from the row and written as UTF-8 to the ToteServer
							' path only when no file exists there, so LoadComprobante always has a
							' file to read.
							If Not IO.File.Exists(drCFDXML("ToteServer").ToString().Trim()) Then
								LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(drCFDXML("ToteServer").ToString().Trim(), New System.Text.UTF8Encoding().GetBytes(drCFDXML("XML_CONTENT_COLUMN").ToString().Trim()))
							End If
							Dim _errorNumberToAddCFDTable As Integer = 0
							' The comprobante is loaded from the same path and importfaproteo
							' value that ImportCFD receives next.
							If IsValidForImport(LoadComprobante(drCFDXML("ToteServer").ToString().Trim(), drCFDXML("importfaproteo").ToString().Trim()), drCFDXML, _errorNumberToAddCFDTable, False, False, Nothing) Then
								If ImportCFD(drCFDXML("ToteServer").ToString().Trim(), drCFDXML("importfaproteo").ToString().Trim(), drCFDXML, "S", False, Nothing) Then
									' Status 7 is recorded as successful only after ImportCFD
									' returns True.
									SetVerificationStatus(drCFDXML, 7, True, String.Empty)
									' Automatic sending needs a loaded configuration, a positive
									' project id and the automatic-sending flag all at once.
									If Not oGeneralConfig Is Nothing AndAlso oGeneralConfig.IdGuardataProject > 0 AndAlso oGeneralConfig.IsAutomaticSending2Guardata Then
										Dim oInterface2Guardata As New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore()
										oInterface2Guardata.StartImportation(drCFDXML("importrfcpac").ToString().Trim(), strGuardataConnectionString, "")
									End If
									CFD_Imported = CFD_Imported + 1
								End If
								' The follow-up steps below run for every row that passed
								' validation, even when ImportCFD returned False. Each step has
								' its own Try, so a failure in one does not stop the rest or reach
								' the row's error handler.
								Try
									' This check reads the shared gGeneralConfig, not the
									' oGeneralConfig loaded above. ValInterna is used as a 1-based
									' index into the procedure list, so a value of "2" runs the
									' procedure at lstProceduresDb(1).
									If Not gGeneralConfig.ValInterna Is Nothing AndAlso gGeneralConfig.ValInterna <> "Sin Validación Externa" AndAlso gGeneralConfig.ValInterna <> "ONESOURCE" AndAlso gGeneralConfig.ValInterna <> String.Empty Then
										Dim lstProceduresDb As List(Of CLS_ProceduresDbInfo) = New List(Of CLS_ProceduresDbInfo)
										lstProceduresDb = New CLS_ProceduresDbBAL().GetEntityLists("ValInterna")

										Dim oHash As New Hashtable
										Dim PHash As New Hashtable

										oHash.Add("@ID", drCFDXML("strcodigo"))
										' @RESULT is the output parameter the procedure fills in;
										' it starts at 0.
										PHash.Add("@RESULT", 0)
										LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteStoredProcedure("EXEC " + lstProceduresDb(Convert.ToInt32(gGeneralConfig.ValInterna) - 1).Name, oHash, PHash, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 0)
										' A DBNull result is replaced by the "Sin Validación
										' Externa" text before it is handed to ValInterna.
										ValInterna(If(IsDBNull(PHash("@RESULT")), "Sin Validación Externa", PHash("@RESULT")), drCFDXML("strcodigo"))
									End If
								Catch
								End Try

								Try
									ValInternaNH(drCFDXML)
								Catch
								End Try

								Try
									Dim ListaRFC = ListasRFC(drCFDXML("importrfcrec"))
									If ListaRFC IsNot Nothing AndAlso ListaRFC.Count > 0 Then
										Dim nl As String = String.Empty
										' The integers are joined with ", ", so a list of 3 and 7
										' becomes "3, 7".
										For Each i As Integer In ListaRFC
											nl += IIf(nl.Length = 0, String.Empty, ", ") + i.ToString()
										Next

										Try
											UpdInLista(nl, drCFDXML("strcodigo"))
										Catch
										End Try
									End If
								Catch
								End Try
								Try
									ValidarContraElSATSinMsj(drCFDXML("strcodigo"))
								Catch
								End Try

								Try
									Dim objComprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
									' strcodigo must convert to Int32 here; if it doesn't, the
									' empty Catch below ignores the error.
									objComprobanteBAL.SetEstatusIni(Convert.ToInt32(drCFDXML("strcodigo")))
								Catch
								End Try
							End If
						Catch ex As Exception
							' A blank exception message is passed on as Nothing rather than as
							' "Error: ".
							SetVerificationStatus(drCFDXML, 7, False, If(String.IsNullOrWhiteSpace(ex.Message), Nothing, String.Format("Error: {0}", ex.Message)))
						End Try
					Next
				End If
				Return CFD_Imported
			Catch ex As Exception
				Console.WriteLine(String.Format("Error: {0}", ex.Message))
				Throw
			End Try
		End Function


		''' <summary>
		''' Follows the same flow as ImportCFDs but has no follow-up checks. The license and project
		''' calls are not guarded, so their exceptions go to the outer Catch.
		''' </summary>
		Public Function ImportCFDs_MultiRFC() As Integer
			Try
				Dim CFD_Imported As Integer = 0
				If ImportCFDXMLTable Is Nothing Then
					Return 0
				End If
				If ImportCFDXMLTable.Rows.Count > 0 Then
					LoadSupplierInfo()
					Dim oGeneralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
					Dim oLicenseService As New CLS_LicenseServiceProxy
					oLicenseService.LicenseServiceActive()
					Dim oProject As CLS_ProjectInfo = Nothing
					If oGeneralConfig.IdGuardataProject > 0 Then
						oProject = oLicenseService.GetProject(oGeneralConfig.IdGuardataProject)
					End If
					Dim strGuardataConnectionString As String = String.Empty
					If Not oProject Is Nothing Then
						strGuardataConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(oProject.EbookServer, oProject.EbookUser, oProject.EbookPassword, oProject.EbookDatabase)
					End If
					Dim rows As DataRow() = ImportCFDXMLTable.Select("FILTER_EXPRESSION", String.Empty, DataViewRowState.CurrentRows)
					' If no row matches the filter, the loop is skipped and the count stays 0.
					If rows IsNot Nothing AndAlso rows.Length > 0 Then
						For Each drCFDXML As DataRow In rows
							Try
								If Not IO.File.Exists(drCFDXML("ToteServer").ToString().Trim()) Then
									LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(drCFDXML("ToteServer").ToString().Trim(), New System.Text.UTF8Encoding().GetBytes(drCFDXML("XML_CONTENT_COLUMN").ToString().Trim()))
								End If
								Dim _errorNumberToAddCFDTable As Integer = 0
								If IsValidForImport_MultiRFC(LoadComprobante(drCFDXML("ToteServer").ToString().Trim(), drCFDXML("importfaproteo").ToString().Trim()), drCFDXML, _errorNumberToAddCFDTable) Then
									If ImportCFD_MultiRFC(drCFDXML("ToteServer").ToString().Trim(), drCFDXML("importfaproteo").ToString().Trim(), drCFDXML) Then
										SetVerificationStatus(drCFDXML, 7, True, String.Empty)
										If Not oGeneralConfig Is Nothing AndAlso oGeneralConfig.IdGuardataProject > 0 AndAlso oGeneralConfig.IsAutomaticSending2Guardata Then
											Dim oInterface2Guardata As New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore()
											oInterface2Guardata.StartImportation(drCFDXML("importrfcpac").ToString().Trim(), strGuardataConnectionString, "")
										End If
										CFD_Imported = CFD_Imported + 1
									End If
								End If
							Catch ex As Exception
								' Unlike ImportCFDs, the message is always formatted, even when
								' ex.Message is blank.
								SetVerificationStatus(drCFDXML, 7, False, String.Format("Error: {0}", ex.Message))
							End Try
						Next
					End If
				End If
				Return CFD_Imported
			Catch ex As Exception
				Dim strErrorMessage As String = String.Format("Error: {0}", ex.Message)
				Console.WriteLine(strErrorMessage)
				' The caller receives a new Exception that carries only the formatted message, not
				' the original exception type.
				Throw New Exception(strErrorMessage)
			End Try
		End Function
#End Region

#End Region

	End Class
End Namespace
