' Reads and inserts rows of a master book whose physical table name is looked up on every call
' through CLS_MAESTRA before any SQL runs. Each reader first stores the resolved name in the
' shared _bookTable field, then queries with SqlHelper on ConnectionString and maps each DataRow
' through GetEntityObjects. An empty result comes back as Nothing, never as an empty list. Insert
' builds typed field/value pairs and hands them to Functions.InsertinBook. Every method catches
' errors and rethrows a plain Exception that carries only the original message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess
Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region " Métodos Modificados "
	''' <summary>
	''' Gets all rows for one year via GetDTbyAño and maps each row with GetEntityObjects. Callers
	''' must check for Nothing, which is returned both when the table name is not found and when the
	''' year has no rows.
	''' </summary>
	Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
		Try
			Dim dt As DataTable = GetDTbyAño(Anio)
			Dim Entity As List(Of CLS_gMaestraInfo)
			If dt IsNot Nothing Then
				If dt.Rows.Count > 0 Then
					Entity = New List(Of CLS_gMaestraInfo)
					For Each dr As DataRow In dt.Rows
						Entity.Add(GetEntityObjects(dr))
					Next
					Return Entity
				End If
			End If
			' Reached for a missing table or zero rows; GetDTbyAño already returns Nothing for
			' both cases, so the Rows.Count check above only repeats that filter.
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function
	''' <summary>
	''' Same flow as the one-argument overload, but passes FieldName to both the query and the row
	''' mapper, so the mapped objects come from GetEntityObjects(dr, FieldName).
	''' </summary>
	Public Function GetEntityObjectsbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
		Try
			Dim dt As DataTable = GetDTbyAño(Anio, FieldName)
			Dim Entity As List(Of CLS_gMaestraInfo)
			If dt IsNot Nothing Then
				If dt.Rows.Count > 0 Then
					Entity = New List(Of CLS_gMaestraInfo)
					For Each dr As DataRow In dt.Rows
						Entity.Add(GetEntityObjects(dr, FieldName))
					Next
					Return Entity
				End If
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	Public Function GetDTbyAño(Anio As Integer) As DataTable
		Try
			Dim _CLS_MAESTRA As New CLS_MAESTRA()
			' The table name is resolved through _lookupConnectionString, while the query itself runs on
			' ConnectionString.
			_CLS_MAESTRA.ConnectionString = _lookupConnectionString
			' _bookTable is a class field, so each call overwrites it and the last resolved name
			' stays there after this method returns.
			_bookTable = _CLS_MAESTRA.GetHeaderTableName(BookName)
			If Not String.IsNullOrEmpty(_bookTable) Then
				' Anio is an Integer, so it is formatted straight into the text. For example, Anio
				' = 2023 gives WHERE Año=2023, and the rows are ordered by the column named by
				' FieldName.Año.
				Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Año={1} ORDER BY {2}", _bookTable, Anio, FieldName.Año), ConnectionString)
				If dt IsNot Nothing Then
					If dt.Rows.Count > 0 Then Return dt
				End If
			End If
			' Nothing covers a blank table name, a Nothing DataTable and an empty one alike.
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function
	''' <summary>
	''' Resolves the table the same way as the one-argument overload, through the lookup connection.
	''' </summary>
	Public Function GetDTbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
		Try
			Dim _CLS_MAESTRA As New CLS_MAESTRA()
			_CLS_MAESTRA.ConnectionString = _lookupConnectionString
			_bookTable = _CLS_MAESTRA.GetHeaderTableName(BookName)
			If Not String.IsNullOrEmpty(_bookTable) Then
				' Unlike the other overload, this query has no ORDER BY, so rows come back in
				' whatever order the database returns.
				Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Año={1}", _bookTable, Anio), ConnectionString)
				If dt IsNot Nothing Then
					If dt.Rows.Count > 0 Then Return dt
				End If
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function
#End Region

#Region " Métodos Nuevos "
	''' <summary>
	''' Lists rows of the fixed "Importadas" book, not BookName, that are not yet marked
	''' CanceladoContabilizado, whose PolizaFecha equals 01-01-1900, and whose Tipo_Comprobante is
	''' not 'P'. Returns Nothing when there are none.
	''' </summary>
	Public Overridable Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
		Try
			Dim _CLS_MAESTRA As New CLS_MAESTRA()
			_CLS_MAESTRA.ConnectionString = _lookupConnectionString
			_bookTable = _CLS_MAESTRA.GetHeaderTableName("Importadas")
			If Not String.IsNullOrEmpty(_bookTable) Then
				Dim sql As New StringBuilder
				sql.AppendLine(String.Format("SELECT * FROM {0}", _bookTable))
				sql.AppendLine("WHERE CanceladoContabilizado = 0 AND PolizaFecha = '01-01-1900'")
				sql.AppendLine(" AND Tipo_Comprobante <> 'P'")
				' Ordering by FechaTimbrado, then Serie and Folio, keeps rows with the same stamp
				' date in a stable series/folio order.
				sql.AppendLine(" ORDER BY FechaTimbrado, Serie, Folio")
				Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString)
				If dt IsNot Nothing Then
					If dt.Rows.Count > 0 Then
						Dim Entity As New List(Of CLS_gMaestraInfo)
						For Each dr As DataRow In dt.Rows
							Entity.Add(GetEntityObjects(dr))
						Next
						Return Entity
					End If
				End If
			End If
			Return Nothing
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	''' <summary>
	''' True only when the UUID lookup returns an object with ID &gt; 0. Both Nothing and an object
	''' with ID 0 give False.
	''' </summary>
	Public Overridable Function ExistComprobante(UUID As String) As Boolean
		Try
			Dim gMaestraInfo = GetEntityObjectsByUUID(UUID)
			If gMaestraInfo IsNot Nothing Then
				If gMaestraInfo.ID > 0 Then Return True
			End If
			Return False
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

#End Region

#Region " Funciones de Insercion en la Base "
	''' <summary>
	''' Returns the result of InsertinBook, or 0 when gMaestraInfo is Nothing or the "Importadas"
	''' table name is blank or whitespace. Each value is passed as a string together with its
	''' FieldType.
	''' </summary>
	Public Function Insert(gMaestraInfo As CLS_gMaestraInfo, conn As String) As Integer
		Try
			If gMaestraInfo IsNot Nothing Then
				With gMaestraInfo
					Dim FieldValues As New List(Of CLS_FieldValues)
					' FechaTimbrado is sent only when it is after 1901-01-01. The other dates
					' below use Year > 1900, so 1901-01-01 itself is skipped here but would be
					' sent as FechaPago.
					If .FechaTimbrado > New Date(1901, 1, 1) Then FieldValues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, CStr(.FechaTimbrado), ModEnums.FieldType.DateTime))
					FieldValues.Add(New CLS_FieldValues(FieldName.Folio, .Folio, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.IVA, CStr(.Iva), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.Origen, .Origen, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.idpdf, CStr(.IdPDF), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.razonSocialEmisor, .RazonSocialEmisor, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.razonSocialReceptor, .RazonSocialReceptor, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.RFCEmisor, .RFCEmisor, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.RFCReceptor, .RFCReceptor, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Serie, .Serie, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Subtotal, CStr(.Subtotal), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.Total, CStr(.Total), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.uuid, .uuid, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.xml, .XML, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.tipoComprobante, .TipoComprobante, ModEnums.FieldType.Varchar))

					FieldValues.Add(New CLS_FieldValues(FieldName.AgrupacionId, CStr(.AgrupacionId), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.Año, CStr(.Año), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.Mes, .Mes, ModEnums.FieldType.Varchar))
					' IIf returns Object, so CStr turns the boolean into "1" or "0", which is then
					' sent as a Decimal field. IsValid and CanceladoContabilizado follow the same
					' pattern.
					FieldValues.Add(New CLS_FieldValues(FieldName.Cancelado, CStr(IIf(.Cancelado, 1, 0)), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.moneda, .Moneda, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.TipoDeCambio, CStr(.TipoDeCambio), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.Informacion, .Informacion, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.IsValid, CStr(IIf(.IsValid, 1, 0)), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.claveNomina, .ClaveNomina, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.tipoNomina, .TipoNomina, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.periodicidadPago, .PeriodicidadPago, ModEnums.FieldType.Varchar))
					' Dates in year 1900 or earlier, including the Date default, are left out, so
					' the column keeps whatever the table supplies for an omitted field.
					If .FechaPago.Year > 1900 Then
						FieldValues.Add(New CLS_FieldValues(FieldName.fechaPago, CStr(.FechaPago), ModEnums.FieldType.DateTime))
					End If
					' A MontoPago of zero or below is omitted rather than written as 0.
					If .MontoPago > 0 Then
						FieldValues.Add(New CLS_FieldValues(FieldName.montoPago, CStr(.MontoPago), ModEnums.FieldType.Decimal))
					End If
					If .FechaFacturacion.Year > 1900 Then
						FieldValues.Add(New CLS_FieldValues(FieldName.FechaFacturacion, CStr(.FechaFacturacion), ModEnums.FieldType.DateTime))
					End If
					FieldValues.Add(New CLS_FieldValues(FieldName.CanceladoContabilizado, CStr(IIf(.CanceladoContabilizado, 1, 0)), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.AcuseCancelado, .AcuseCancelado, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.ISHPorcentaje, CStr(.ISHPorcentaje), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.ISHImporte, CStr(.ISHImporte), ModEnums.FieldType.Decimal))
					FieldValues.Add(New CLS_FieldValues(FieldName.VersionCFDI, .VersionCFDI, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.MetodoDePago, .MetodoDePago, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.LugarExpedicion, .LugarExpedicion, ModEnums.FieldType.Varchar))

					' The five observation fields are always sent, even when they are empty.
					FieldValues.Add(New CLS_FieldValues(FieldName.Observaciones1, .Observaciones1, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Observaciones2, .Observaciones2, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Observaciones3, .Observaciones3, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Observaciones4, .Observaciones4, ModEnums.FieldType.Varchar))
					FieldValues.Add(New CLS_FieldValues(FieldName.Observaciones5, .Observaciones5, ModEnums.FieldType.Varchar))

					Dim _CLS_MAESTRA As New CLS_MAESTRA()
					' Uses the conn argument, not _lookupConnectionString, for the lookup.
					_CLS_MAESTRA.ConnectionString = conn
					_bookTable = _CLS_MAESTRA.GetHeaderTableName("Importadas")
					' This check is stricter than the readers, which use IsNullOrEmpty: here a
					' name made only of whitespace also blocks the insert.
					If Not String.IsNullOrWhiteSpace(_bookTable) Then
						Return Functions.InsertinBook("Importadas", FieldValues, Nothing, conn)
					End If
				End With
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
		' Reached when nothing was inserted, for either of the two cases that return 0.
		Return 0
	End Function

#End Region

End Class
End Namespace
