' Fills addenda templates and produces signed CFD invoices for an operation.
' ParseAddendaToSetValues replaces bracketed placeholders with values from the CfdEntity's
' properties and from the client, header and detail rows in the database, then writes the result
' back into AddendaInfo.Addenda. MergeXmlAndAddenda reads that same Addenda text and splices it
' into the CFD XML just before the closing Comprobante tag, so the placeholders are only filled in
' the merged XML if parsing runs first. GenerarCFD2 validates the series, certificate and license,
' builds a Comprobante, signs it, saves the result and marks the operation as generated.
' GenerarCFD2 and ExisteOperacionBySerieFolio both replace the shared m_OperacionDAO field with a
' new DAO before using it.
Imports System.Text
Imports System.Xml
Imports CFDLib
Imports CFDLib.Entities

Imports iTextSharp
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Drawing
Imports System.Windows

Imports Scisa.eFact.Cryptography
Imports Scisa.eFact.BusinessObjects
Imports System.Xml.Serialization

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Partial Public Class CLS_OperacionBAL

#Region "Addenda"

	''' <summary>
	''' Placeholders take the form [Prefix.name], with the name lower-cased from the property or
	''' column. String.Replace is case-sensitive, so a template must write, for example, [Cfd.folio]
	''' for a property named Folio; a placeholder with no match is left in the text unchanged. The
	''' caller gets the untrimmed text back, while AddendaInfo.Addenda receives the trimmed copy.
	''' </summary>
	Private Function ParseAddendaToSetValues(ByVal CfdInfo As CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As String
		Try
			Dim tempAddenda As String = AddendaInfo.Addenda
			Dim sql As String
			Dim var, val As String

			'Parseo de XML para sustituir valores
			Dim arrCfd As Reflection.PropertyInfo() = CfdInfo.GetType.GetProperties
			For Each prop As Reflection.PropertyInfo In arrCfd
				If prop.CanRead Then
					' The prefixes "Cfd", "Cliente", "Header" and "Details" are matched exactly,
					' so their capitalization in a template matters as much as the lower-case
					' name.
					var = String.Format("[{0}.{1}]", "Cfd", prop.Name.ToLower)
					' A readable property whose value is Nothing is replaced by an empty string.
					val = Convert.ToString(prop.GetValue(CfdInfo, Nothing))
					tempAddenda = tempAddenda.Replace(var, val)
				End If
			Next

			' The header and detail table names come from the operation's BookId through maestra,
			' and the client table comes from "eClient". Every query keeps only rows with num_doc
			' greater than zero.
			Dim bse As New CLS_BaseDataObject
			Dim maestra As New CLS_MAESTRA
			Dim tblName As String

			'cliente
			tblName = maestra.GetHeaderTableName("eClient")
			' Single quotes in the receptor RFC are doubled so the value stays inside the SQL
			' string literal. Only the first matching client row is used below.
			sql = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", tblName, "RFC", CStr(OperacionInfo.Receptor.Rfc).Replace("'", "''"))
			Dim dtCliente As DataTable = bse.ExecuteDatatable(sql, Nothing, Nothing)

			'header
			tblName = maestra.GetHeaderTableName(OperacionInfo.BookId)
			sql = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", tblName, "NUM_DOC", OperacionInfo.Id)
			Dim dtHeader As DataTable = bse.ExecuteDatatable(sql, Nothing, Nothing)

			'detail
			tblName = maestra.GetDetailTableName(OperacionInfo.BookId)
			sql = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", tblName, "NUM_DOC", OperacionInfo.Id)
			Dim dtDetail As DataTable = bse.ExecuteDatatable(sql, Nothing, Nothing)

			Dim dcColumn As DataColumn

			' fcount lets a template show the number of detail lines through [Header.fcount]. For
			' example, with 3 detail rows every header row gets 3. The loop assigns the value to
			' each row that already exists.
			dcColumn = New DataColumn("fcount", GetType(Integer))
			dcColumn.DefaultValue = dtDetail.Rows.Count
			dtHeader.Columns.Add(dcColumn)

			For Each row As DataRow In dtHeader.Rows
				row(dcColumn.ColumnName) = dtDetail.Rows.Count
			Next

			' findex numbers the detail rows from 1 in table order, for [Details.findex]. The
			' third row gets 3.
			dcColumn = New DataColumn("findex", GetType(Integer))
			dcColumn.DefaultValue = 1
			dtDetail.Columns.Add(dcColumn)

			For i As Integer = 0 To dtDetail.Rows.Count - 1
				dtDetail.Rows(i)(dcColumn.ColumnName) = (i + 1)
			Next

			' When no client row matches the RFC, every [Cliente.*] placeholder stays in the
			' addenda as literal text.
			If Not (dtCliente Is Nothing) Then
				If Not (dtCliente.Rows.Count = 0) Then
					dtCliente.TableName = "Cliente"

					For Each dcColumn In dtCliente.Columns
						var = String.Format("[{0}.{1}]", "Cliente", dcColumn.ColumnName.ToLower)
						val = dtCliente.Rows(0)(dcColumn.ColumnName).ToString
						tempAddenda = tempAddenda.Replace(var, val)
					Next
				End If
			End If
			' Only the first header row supplies values, including the fcount column added above.
			If Not (dtHeader Is Nothing) Then
				If Not (dtHeader.Rows.Count = 0) Then
					dtHeader.TableName = "Header"

					For Each dcColumn In dtHeader.Columns
						var = String.Format("[{0}.{1}]", "Header", dcColumn.ColumnName.ToLower)
						val = dtHeader.Rows(0)(dcColumn.ColumnName).ToString
						tempAddenda = tempAddenda.Replace(var, val)
					Next
				End If
			End If

			Dim id0, ie0, is0, ie1 As Integer
			Dim detailRars, detailAux, detailTemp As String
			' InStr is 1-based and returns 0 when the tag is missing. Without both <DETAILS> and
			' </DETAILS> in order the detail block is skipped.
			id0 = InStr(tempAddenda, "<DETAILS>") - 1
			' This is one past the 0-based end of "</DETAILS>". With the tag at index 100, ie0 is
			' 110, so the Remove below ends right after the closing tag.
			ie0 = InStr(tempAddenda, "</DETAILS>") + 9
			' With "<DETAILS>" at index 0, is0 is 9, the first character after the
			' 9-character tag, so the repeated block starts right after it.
			is0 = InStr(tempAddenda, "<DETAILS>") + 8
			' This is the 0-based index of the first character of "</DETAILS>", so it marks where
			' the repeated block ends.
			ie1 = InStr(tempAddenda, "</DETAILS>") - 1
			' The block is processed only if the opening tag exists and the closing tag does not
			' begin before the opening tag ends. Tracing "<DETAILS>X</DETAILS>": id0=0, is0=9,
			' ie1=10, so the block is "X", and ie0=20 covers the whole string. Only the first pair
			' of tags is expanded.
			If id0 >= 0 AndAlso ie1 >= is0 Then
			detailRars = tempAddenda.Substring(is0, ie1 - is0)

			detailAux = detailRars
			detailTemp = ""
			' Each detail row starts from a fresh copy of the block template, and the copies are
			' concatenated in row order. With no detail rows, the whole DETAILS section collapses
			' to an empty string.
			For Each drDetail As DataRow In dtDetail.Rows
				detailAux = detailRars
				For Each dcColumn In dtDetail.Columns
					var = String.Format("[{0}.{1}]", "Details", dcColumn.ColumnName.ToLower)
					val = drDetail(dcColumn.ColumnName).ToString
					detailAux = detailAux.Replace(var, val)
				Next

				detailTemp += detailAux
			Next

			' The section from the opening tag through the closing tag is
			' replaced by the expanded rows, inserted at the same position.
			tempAddenda = tempAddenda.Remove(id0, ie0 - id0).Insert(id0, detailTemp)
			End If
			' This stores the trimmed text for MergeXmlAndAddenda to read. The returned value
			' keeps any surrounding whitespace.
			AddendaInfo.Addenda = tempAddenda.Trim
			Return tempAddenda
		Catch ex As Exception
			Throw ex
		End Try
	End Function

#End Region

	''' <summary>
	''' An addenda that is blank after trimming leaves the XML untouched. Otherwise every
	''' "&lt;/Comprobante&gt;" is removed, the addenda is appended, and the closing tag is put back
	''' after each "&lt;/Addenda&gt;". For example, "...&lt;/Comprobante&gt;" plus
	''' "&lt;Addenda&gt;A&lt;/Addenda&gt;" becomes "...&lt;Addenda&gt;A&lt;/Addenda&gt;", a line
	''' break, then "&lt;/Comprobante&gt;". The closing tag is restored only if the addenda contains
	''' "&lt;/Addenda&gt;".
	''' </summary>
	Private Function MergeXmlAndAddenda(ByVal Cfd As CfdEntity, ByVal Addenda As CLS_AddendaInfo) As Integer
		Const tag As String = "</Comprobante>"
		Try
			If Not Addenda.Addenda.Trim = String.Empty Then
				Dim original33 As New StringBuilder()
				original33.Append(Cfd.CFDXML.Trim)
				original33.Replace(tag, String.Empty)
				original33.Append(Addenda.Addenda)
				original33.Replace("</Addenda>", "</Addenda>" & vbCrLf & tag)

				Cfd.CFDXML = original33.ToString
			End If

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' The checks run in a fixed order, and the first failure throws with its own message:
	''' operation type present, series found, series active with positive approval number and year,
	''' folios remaining, an active certificate for the invoice date, then a valid license. Only
	''' after these pass is the Comprobante built, signed and saved.
	''' </summary>
	Public Function GenerarCFD2(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
		Try
			Dim serieBal As New BusinessLayer.CLS_SerieBAL
			Dim serieInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(OperacionInfo.FolioSerie)

			If OperacionInfo.TipoComprobante IsNot Nothing Then
				If (Not serieInfo Is Nothing) Then
					If ((Not serieInfo.Active) Or (serieInfo.ApprovalNumber <= 0) Or (serieInfo.ApprovalYear <= 0)) Then
						Throw New Exception(String.Format("La serie indicada [{0}] no es una serie valida", serieInfo.Serie))
					Else
						' For example, a series with NextFolio 101 and LastFolio 100 has no folios
						' left and is rejected here.
						If (serieInfo.NextFolio > serieInfo.LastFolio) Then
							Throw New Exception("No hay folios disponibles para la serie [" + serieInfo.Serie + "]. Favor de verificar su serie.")
						Else
							Dim certificadoBAL As New CLS_CertificadoBAL
							Dim certInfo As CLS_CertificadoInfo

							' The certificate is chosen by the operation's invoice date, not by
							' the current date.
							certInfo = certificadoBAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)
							If certInfo Is Nothing Then
								Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
							Else
								Dim cert As New Certificate
								With cert
									.Active = certInfo.Active
									.Data = certInfo.Data
									.SerialNumber = certInfo.SerialNumber
									.ValidFrom = certInfo.ValidFrom
									.ValidTo = certInfo.ValidTo
								End With

								Dim folio As New Folios
								With folio
									.ApprovalNumber = serieInfo.ApprovalNumber
									.ApprovalYear = serieInfo.ApprovalYear
									.FirstFolio = CInt(serieInfo.FirstFolio)
									.LastFolio = CInt(serieInfo.LastFolio)
									' The folio to be signed is the operation's own FolioNumber,
									' not the series' NextFolio, which was used only for the
									' availability check above.
									.NextFolio = CInt(OperacionInfo.FolioNumber)
									.RFC = serieInfo.Rfc
									.SerialKey = serieInfo.SerialKey
									.Series = serieInfo.Serie
								End With

								If Not LicenseValidator.IsValid(folio) Then
									Throw New Exception("La licencia de la serie no es valida.")
								Else
									'Objetos del CFD

									Dim comprobante As New Comprobante
									' The date part comes from the invoice date and the time of
									' day from the clock at generation time.
									comprobante.fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
									comprobante.condicionesDePago = OperacionInfo.CondicionesPago
									comprobante.descuento = OperacionInfo.DescuentoImporte
									comprobante.formaDePago = OperacionInfo.FormaPago
									comprobante.metodoDePago = OperacionInfo.MetodoPago
									comprobante.motivoDescuento = OperacionInfo.MotivoDescuento
									comprobante.subTotal = OperacionInfo.Subtotal
									comprobante.total = OperacionInfo.TotalImporte
									' Any TipoCfd other than Ingreso maps to egreso.
									comprobante.tipoDeComprobante = CType(IIf(OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso, ComprobanteTipoDeComprobante.ingreso, ComprobanteTipoDeComprobante.egreso), ComprobanteTipoDeComprobante)

									' An empty Detalle list throws an exception. Entries that are
									' Nothing or whose trimmed ClaveGrupo is "5FALTAN" are skipped
									' without an error, so Conceptos can still end up empty when
									' every entry is skipped.
									If (OperacionInfo.Detalle.Count > 0) Then
										'Detalle.
										For Each detailInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
											If detailInfo IsNot Nothing Then
												If Not (detailInfo.ClaveGrupo.Trim = "5FALTAN") Then
													Dim detalle As New ComprobanteConcepto
													detalle.cantidad = detailInfo.Cantidad
													detalle.descripcion = detailInfo.Descripcion
													detalle.importe = detailInfo.Importe
													detalle.noIdentificacion = detailInfo.Identificacion
													detalle.unidad = detailInfo.Unidades
													detalle.valorUnitario = detailInfo.ValorUnitario

													comprobante.Conceptos.Add(detalle)
												End If
											End If
										Next
									Else
										Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")
									End If

									'Se obtienen los valores del emisor : Compañia:
									Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
									' The issuer's name, RFC and fiscal address come from the
									' company configuration. The place of issue (ExpedidoEn) comes
									' from the operation itself.
									Dim compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = bookBAL.GetCompaniaInfo
									If compania Is Nothing Then
										Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
									Else
										'Valores del emisor:
										comprobante.Emisor.rfc = compania.Rfc
										comprobante.Emisor.nombre = compania.RazonSocial

										'Domicilio Fiscal del emisor
										comprobante.Emisor.DomicilioFiscal.calle = compania.DomicilioFical.Calle
										comprobante.Emisor.DomicilioFiscal.noExterior = compania.DomicilioFical.noExterior
										comprobante.Emisor.DomicilioFiscal.noInterior = compania.DomicilioFical.noInterior

										comprobante.Emisor.DomicilioFiscal.colonia = compania.DomicilioFical.Colonia
										comprobante.Emisor.DomicilioFiscal.localidad = compania.DomicilioFical.Localidad
										comprobante.Emisor.DomicilioFiscal.municipio = compania.DomicilioFical.Municipio
										comprobante.Emisor.DomicilioFiscal.estado = compania.DomicilioFical.Estado
										comprobante.Emisor.DomicilioFiscal.pais = compania.DomicilioFical.Pais
										comprobante.Emisor.DomicilioFiscal.codigoPostal = compania.DomicilioFical.CodigoPostal
										comprobante.Emisor.DomicilioFiscal.referencia = compania.DomicilioFical.Referencia

										'Lugar de expedicion del comprobante:
										comprobante.Emisor.ExpedidoEn.calle = OperacionInfo.ExpedidoEn.Calle
										comprobante.Emisor.ExpedidoEn.noExterior = OperacionInfo.ExpedidoEn.NoExterior
										comprobante.Emisor.ExpedidoEn.noInterior = OperacionInfo.ExpedidoEn.NoInterior

										comprobante.Emisor.ExpedidoEn.colonia = OperacionInfo.ExpedidoEn.Colonia
										comprobante.Emisor.ExpedidoEn.localidad = OperacionInfo.ExpedidoEn.Localidad
										comprobante.Emisor.ExpedidoEn.municipio = OperacionInfo.ExpedidoEn.Municipio
										comprobante.Emisor.ExpedidoEn.estado = OperacionInfo.ExpedidoEn.Estado
										comprobante.Emisor.ExpedidoEn.pais = OperacionInfo.ExpedidoEn.Pais
										comprobante.Emisor.ExpedidoEn.codigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal
										comprobante.Emisor.ExpedidoEn.referencia = OperacionInfo.ExpedidoEn.Referencia

										'Receptor
										comprobante.Receptor.rfc = OperacionInfo.Receptor.Rfc
										comprobante.Receptor.nombre = OperacionInfo.Receptor.RazonSocial

										comprobante.Receptor.Domicilio.calle = OperacionInfo.Receptor.DomicilioFical.Calle
										comprobante.Receptor.Domicilio.noExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
										comprobante.Receptor.Domicilio.noInterior = OperacionInfo.Receptor.DomicilioFical.noInterior

										comprobante.Receptor.Domicilio.colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
										comprobante.Receptor.Domicilio.localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
										comprobante.Receptor.Domicilio.municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
										comprobante.Receptor.Domicilio.estado = OperacionInfo.Receptor.DomicilioFical.Estado
										comprobante.Receptor.Domicilio.pais = OperacionInfo.Receptor.DomicilioFical.Pais
										comprobante.Receptor.Domicilio.codigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal
										comprobante.Receptor.Domicilio.referencia = OperacionInfo.Receptor.DomicilioFical.Referencia

										'Impuestos
										For Each impuestoInfo As CLS_ImpuestoInfo In OperacionInfo.Impuestos
											Dim imp As New ComprobanteImpuestosTraslado
											imp.tasa = impuestoInfo.Tasa
											imp.importe = impuestoInfo.Importe
											comprobante.Impuestos.Traslados.Add(imp)
										Next

										'Generacion del CFD con el SCF
										Try
											' A signer result of Nothing is turned into a
											' retry-later exception. Exceptions thrown inside this
											' block are rethrown to the outer handler.
											Dim original As Scisa.eFact.BusinessObjects.CFD = Signer.Sign(cert, folio, comprobante)

											If Not (original Is Nothing) Then
												'Se crea un nuevo objeto de tipo LORVAVEX
												Dim comprobanteInfo As New CLS_ComprobanteInfo
												comprobanteInfo.CreatedOn = comprobante.fecha
												comprobanteInfo.CertificateSerialNumber = original.CertificateSerialNumber
												comprobanteInfo.CFDXML = original.CFDXML
												comprobanteInfo.DigitalSeal = original.DigitalSeal
												comprobanteInfo.FolioApprovalNumber = original.FolioApprovalNumber
												comprobanteInfo.FolioApprovalYear = original.FolioApprovalYear
												comprobanteInfo.FolioSeries = original.FolioSeries
												comprobanteInfo.FolioNumber = CStr(original.FolioNumber)
												comprobanteInfo.OriginalString = original.OriginalString
												comprobanteInfo.Version = original.Version
												comprobanteInfo.InvoiceDate = comprobante.fecha
												comprobanteInfo.ReceptorRfc = comprobante.Receptor.rfc
												comprobanteInfo.ReceptorName = comprobante.Receptor.nombre
												comprobanteInfo.Email = OperacionInfo.Receptor.Email
												comprobanteInfo.SubTotal = comprobante.subTotal
												comprobanteInfo.Iva = OperacionInfo.TotalIva
												comprobanteInfo.Total = comprobante.total
												comprobanteInfo.IsCancelled = False
												comprobanteInfo.IsSent = False
												comprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
												comprobanteInfo.OperationId = OperacionInfo.Id
												comprobanteInfo.Impresiones = CInt(OperacionInfo.Impresiones)

												Dim result As Integer
												Dim cfdBAL As New CLS_ComprobanteBAL
												' A result greater than zero counts as a successful
												' save. Otherwise an exception is thrown and the
												' operation's status is left unchanged.
												result = cfdBAL.Save(comprobanteInfo, DateTime.MinValue)

												If result > 0 Then
													' The operation is marked as generated, and its
													' BookId is replaced by the series' BookId before
													' the status update is persisted.
													OperacionInfo.IsGenerated = True
													OperacionInfo.BookId = serieInfo.BookId
													m_OperacionDAO = New CLS_OperacionDAO
													m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")
												Else
													Throw New Exception("Problema al guardar [CFD] en Base de Datos. Contacte a su administrador de sistemas.")
												End If

												Return comprobanteInfo
											Else
												Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
											End If

										Catch ex As Exception
											Throw ex
										End Try
									End If
								End If
							End If
						End If
					End If
				Else
					Throw New Exception("No se ha especificado [SERIE] para la factura.")
				End If
			Else
				Throw New Exception("No se ha especificado TIPO de OPERACION.")
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' The lookup goes by series and folio. As a side effect, the caller's OperacionInfo.Id is
	''' overwritten with the found operation's Id, or with 0 when nothing matches.
	''' </summary>
	Private Function ExisteOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
		Try
			m_OperacionDAO = New CLS_OperacionDAO
			Dim oper As CLS_OperacionInfo = m_OperacionDAO.GetOperacionBySerieFolio(SerieInfo, OperacionInfo)

			If oper IsNot Nothing Then
				OperacionInfo.Id = oper.Id
				Return True
			Else
				OperacionInfo.Id = 0
				Return False
			End If

		Catch ex As Exception
			Throw ex
		End Try
	End Function


End Class
