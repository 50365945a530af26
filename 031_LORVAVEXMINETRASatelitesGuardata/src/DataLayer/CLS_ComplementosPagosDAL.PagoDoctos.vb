' Saves payment records and their related documents by turning entity properties into lists of
' named, typed field values and passing them to Functions.InsertinBook or Functions.UpdateinBook
' against a named book. Payment methods write to the book m_BookName2. Related-document methods
' write to m_BookName3, or to m_BookNameR3 when the caller flags the document as received. Each
' method uses either the ConnectionString member or a connection string passed in, and paired
' overloads build the same field list. Updates add NUM_DOC from the entity's Id and also pass that
' Id as the record key, while inserts leave NUM_DOC out.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.XML

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.Minetra.v5.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Validations
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Services
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer


	Partial Public Class CLS_ComplementosPagosDAL
		Inherits Facturak.CLS_BaseDataObject

		''' <summary>
		''' Book name used only by the first Insert3 overload when Is_eFact_ReceivedCFD is True, so
		''' received related documents land in a separate book from those written to m_BookName3.
		''' </summary>
		Private Const m_BookNameR3 As String = "RecepcionPagosDoctoRelacionado"

#Region "Pago"

		'-----------------------------------------------------------------------------
		' Insert2
		'-----------------------------------------------------------------------------
		Public Function Insert2(ByVal Pago As Facturak.Entity.CLS_Pago, ConexionDataBse As String) As Integer
			Try
				' Each entry pairs a column name with the entity value and a field type, and the
				' list keeps the order of the Add calls below; no NUM_DOC entry is added because
				' this is an insert.
				Dim FieldValues As New List(Of CLS_FieldValues)

				With Pago

					' FechaPago is the only field typed as a date here; every other payment field
					' except OperacionId is sent as a string.
					FieldValues.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.DateType))
					FieldValues.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaP", .MonedaP, ModEnums.FieldType.StringType))
					' TipoCambioP and Monto hold numeric amounts but are sent with StringType, so
					' their text form is whatever CLS_FieldValues produces from the entity values.
					FieldValues.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CertPago", .CertPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CadPago", .CadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("SelloPago", .SelloPago, ModEnums.FieldType.StringType))
					' OperacionId is sent as NumericType, and Insert3 writes a column with the
					' same name for each related document.
					FieldValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.NumericType))
					FieldValues.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.StringType))

					' ComprobanteBookId and ComprobanteId are written only at insert time; neither
					' Update2 overload includes them, so an update leaves their stored values as
					' inserted. OperacionId is likewise insert-only.
					FieldValues.Add(New CLS_FieldValues("ComprobanteBookId", .ComprobanteBookId, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, ModEnums.FieldType.StringType))

					FieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.StringType))
				End With

				' Llamar al Proc. Insert
				Return Functions.InsertinBook(m_BookName2, FieldValues, Nothing, ConexionDataBse)

			Catch ex As Exception
				' Rethrows the caught exception to the caller with no logging or cleanup, and the
				' reported stack trace then starts at this line.
				Throw ex
			End Try
		End Function

		'-----------------------------------------------------------------------------
		' Update2
		'-----------------------------------------------------------------------------
		Public Function Update2(ByVal Pago As Facturak.Entity.CLS_Pago) As Integer
			' Update2 uses the ConnectionString member; the overload below is identical except
			' that the caller supplies the connection string.
			Try
				Dim FieldValues As New List(Of CLS_FieldValues)
				With Pago
					' NUM_DOC carries the record Id inside the field list, and the same Id is also
					' passed separately to UpdateinBook as the key of the record to change.
					FieldValues.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.NumericType))
					FieldValues.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.DateType))
					FieldValues.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaP", .MonedaP, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CertPago", .CertPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CadPago", .CadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("SelloPago", .SelloPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.StringType))
					' The update list is the insert list plus NUM_DOC, minus OperacionId,
					' ComprobanteBookId and ComprobanteId.
					FieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.StringType))

				End With

				' Llamar al Proc. Update.
				' Este regresa el número de registros insertados.
				Dim iResult As Integer = Functions.UpdateinBook(m_BookName2, FieldValues, Nothing, Pago.Id, ConnectionString)

				' Maps the affected-row count to the record Id. For Pago.Id = 57, a result of 1
				' returns 57 and a result of 0 returns 0, so callers test for zero rather than for
				' a row count. IIf returns Object, which is converted to Integer here.
				Return IIf(iResult > 0, Pago.Id, 0)

			Catch ex As Exception
				' Same rethrow as in Insert2, so the stack trace restarts at this method.
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Same field list and return rule as the Update2 above, but the update runs against
		''' ConexionDataBase instead of the ConnectionString member.
		''' </summary>
		Public Function Update2(ByVal Pago As Facturak.Entity.CLS_Pago, ConexionDataBase As String) As Integer
			Try
				Dim FieldValues As New List(Of CLS_FieldValues)
				With Pago
					FieldValues.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.NumericType))
					FieldValues.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.DateType))
					FieldValues.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaP", .MonedaP, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CertPago", .CertPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("CadPago", .CadPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("SelloPago", .SelloPago, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.StringType))

				End With

				' Llamar al Proc. Update.
				' Este regresa el número de registros insertados.
				Dim iResult As Integer = Functions.UpdateinBook(m_BookName2, FieldValues, Nothing, Pago.Id, ConexionDataBase)

				' Returns Pago.Id when at least one row changed and 0 otherwise, matching the
				' other Update2 overload.
				Return IIf(iResult > 0, Pago.Id, 0)

			Catch ex As Exception
				Throw ex
			End Try
		End Function
#End Region

#Region "Doctos Relacionados"

		'-----------------------------------------------------------------------------
		' Insert3
		'-----------------------------------------------------------------------------
		Public Function Insert3(ByVal Doc As Facturak.Entity.CLS_DoctoRelacionado, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
			' Builds the field list for a related document, then picks the target book from
			' Is_eFact_ReceivedCFD. The optional flag defaults to False, so callers that omit it
			' write to m_BookName3.
			Try
				Dim FieldValues As New List(Of CLS_FieldValues)

				With Doc

					' Related-document fields are all sent as strings except OperacionId,
					' including the amounts ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto and the
					' instalment number NumParcialidad.
					FieldValues.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Folio", .Folio, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto,
						 ModEnums.FieldType.StringType))
					' OperacionId is sent as NumericType under the same column name Insert2 uses
					' for the payment.
					FieldValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.NumericType))
					FieldValues.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, ModEnums.FieldType.StringType))
				End With

				' True sends the row to the m_BookNameR3 book, and False sends it to m_BookName3.
				' Both branches use the ConnectionString member and return the insert function's
				' result unchanged.
				If Is_eFact_ReceivedCFD Then
					Return Functions.InsertinBook(m_BookNameR3, FieldValues, Nothing, ConnectionString)
				Else
					' Llamar al Proc. Insert
					Return Functions.InsertinBook(m_BookName3, FieldValues, Nothing, ConnectionString)
				End If

			Catch ex As Exception
				Throw ex
			End Try
		End Function


		''' <summary>
		''' This overload takes an explicit connection string and always inserts into m_BookName3;
		''' it has no received-document flag, so the m_BookNameR3 book is reachable only through the
		''' first Insert3.
		''' </summary>
		Public Function Insert3(ByVal Doc As Facturak.Entity.CLS_DoctoRelacionado, ConexionDataBase As String) As Integer
			Try
				Dim FieldValues As New List(Of CLS_FieldValues)

				With Doc

					FieldValues.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Folio", .Folio, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.NumericType))
					' The field list matches the first Insert3 exactly, so the two overloads
					' differ only in connection and target book choice.
					FieldValues.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, ModEnums.FieldType.StringType))
				End With

				' Llamar al Proc. Insert
				Return Functions.InsertinBook(m_BookName3, FieldValues, Nothing, ConexionDataBase)

			Catch ex As Exception
				' Rethrows to the caller unchanged, as the other methods in this class do.
				Throw ex
			End Try
		End Function

		'-----------------------------------------------------------------------------
		' Update3
		'-----------------------------------------------------------------------------
		Public Function Update3(ByVal Doc As Facturak.Entity.CLS_DoctoRelacionado) As Integer
			' Update3 always writes to m_BookName3 with the ConnectionString member. Unlike
			' Update2, it returns the value from UpdateinBook directly instead of mapping it to
			' the record Id.
			Try
				Dim FieldValues As New List(Of CLS_FieldValues)
				With Doc
					' NUM_DOC comes from Doc.Id and is also the key argument passed to
					' UpdateinBook.
					FieldValues.Add(New CLS_FieldValues("NUM_DOC", .Id, ModEnums.FieldType.NumericType))
					FieldValues.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Serie", .Serie, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("Folio", .Folio, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad,
						 ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, ModEnums.FieldType.StringType))
					FieldValues.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto,
						 ModEnums.FieldType.StringType))
					' OperacionId is not part of the update list, so the value written by Insert3
					' stays as inserted.
					FieldValues.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, ModEnums.FieldType.StringType))

				End With

				' Llamar al Proc. Update.
				' Este regresa el número de registros insertados.
				Return Functions.UpdateinBook(m_BookName3, FieldValues, Nothing, Doc.Id, ConnectionString)

			Catch ex As Exception
				' Rethrows the caught exception with no logging or rollback, so the stack trace
				' seen by the caller starts here.
				Throw ex
			End Try
		End Function

#End Region

	End Class

End Namespace
