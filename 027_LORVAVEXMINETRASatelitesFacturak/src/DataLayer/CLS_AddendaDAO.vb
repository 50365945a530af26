' Stores and reads addenda template records in the header table of the addenda book, using the
' connection string inherited from the base data object. Insert and Update pack the record's
' properties into field, value and type entries and hand them to the book layer's InsertinBook and
' UpdateinBook. The read methods look up the physical header table name through CLS_MAESTRA on
' each call, run SQL text against it, and map each row through GetCommercialAddendaInfo. FindBy
' builds its filter from whichever properties of the argument differ from a freshly constructed
' CLS_AddendaInfo. The document id methods work on the header table of any book id passed in, not
' only the addenda book.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
	''' <summary>
	''' Proporciona métodos para la manipulación de libros de factura electrónica
	''' </summary>
	Public Class CLS_AddendaDAO
		Inherits CLS_BaseDataObject
	    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).

#Region " Propiedades "

		''' <summary>
		''' Used as the name of the view created by the last statement of GetAddendaDocumentIdTable,
		''' so changing it changes which database object that batch creates.
		''' </summary>
		Public Const BookName As String = "eFact_Addendas"

#End Region

#Region " Funciones y Metodos Publicos "

		''' <summary>
		''' Inserta una addenda dentro de la base de datos
		''' </summary>
		''' <param name="AddendaInfo">InfoObject de la addenda</param>
		''' <returns>Lex ID de la plantilla de addenda insertada</returns>
		Public Function Insert(AddendaInfo As CLS_AddendaInfo) As Integer
			Try
				' Each entry pairs a column constant with the property value and the field type
				' the book layer uses to format it. The same nine fields appear in Update, in the
				' same order.
				Dim InfoList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_RFC, AddendaInfo.Rfc, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_LOCALIDAD_NOMBRECOMERCIAL, AddendaInfo.NombreComercial, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.TIPO_COMPROBANTE_ADDENDA, AddendaInfo.TipoComprobante, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAARCHIVOXML, AddendaInfo.AddendaXmlFile, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDATIPO, AddendaInfo.AddendaType, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDALIBROID, AddendaInfo.AddendaBookId, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAVISTAID, AddendaInfo.AdddendaViewId, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDATIPOCOMPLEMENTO, AddendaInfo.AddendaComplemento, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAGENERAL, AddendaInfo.IsAddendaGeneral, ModEnums.FieldType.Boolean))

				' The third argument is Nothing here and in Update. The result is whatever
				' InsertinBook returns for the addenda header book.
				Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO, InfoList, Nothing, ConnectionString)

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Actualiza la información de una addenda
		''' </summary>
		''' <param name="AddendaInfo">Infoobject de la plantilla de addenda</param>
		''' <returns>ID de la plantilla de addenda</returns>
		Public Function Update(AddendaInfo As CLS_AddendaInfo) As Integer
			Try
				Dim InfoList As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

				' Update puts the Id in the field list and also passes it separately to
				' UpdateinBook, which receives it as the record to change.
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.ID_ADDENDA, AddendaInfo.Id, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_RFC, AddendaInfo.Rfc, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_LOCALIDAD_NOMBRECOMERCIAL, AddendaInfo.NombreComercial, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.TIPO_COMPROBANTE_ADDENDA, AddendaInfo.TipoComprobante, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAARCHIVOXML, AddendaInfo.AddendaXmlFile, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDATIPO, AddendaInfo.AddendaType, ModEnums.FieldType.Text))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDALIBROID, AddendaInfo.AddendaBookId, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAVISTAID, AddendaInfo.AdddendaViewId, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDATIPOCOMPLEMENTO, AddendaInfo.AddendaComplemento, ModEnums.FieldType.Numeric))
				InfoList.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(BookDomainsIn.CAMPO_ADDENDAGENERAL, AddendaInfo.IsAddendaGeneral, ModEnums.FieldType.Boolean))

				Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO, InfoList, Nothing, AddendaInfo.Id, ConnectionString)
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		'''     Obtiene la información de una addenda
		''' </summary>
		''' <param name="AddendaInfo">InfoObject que contiene un Rfc con su tipo de comprobante</param>
		''' <returns>InfoObject de la addenda a obtener</returns>
		Public Function GetAddenda(AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
			Try
				Dim AddendasTable As DataTable
				Dim Rows() As DataRow
				Dim DataRow As DataRow
				Dim HeaderTable As String
				Dim CommercialAddendaInfo As CLS_AddendaInfo = Nothing
				Dim SQLQuery As String

				' The physical table name is resolved from the book id on every call rather than
				' kept in a field, so each read pays one extra lookup.
				HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO)

				' Both values go through EscapeSqlText before being placed between quotes. For
				' example, an Rfc of D'A becomes 'D''A' in the statement, and TipoComprobante is
				' converted to its string form first.
				SQLQuery = String.Format("SELECT * FROM {0} WHERE {1}= '{2}' AND {3}= '{4}'", HeaderTable, BookDomainsIn.CAMPO_RFC, EscapeSqlText(AddendaInfo.Rfc), BookDomainsIn.TIPO_COMPROBANTE_ADDENDA, EscapeSqlText(AddendaInfo.TipoComprobante.ToString()))
				AddendasTable = SqlHelper.ExecuteDatatable(SQLQuery, ConnectionString)

				' A null table or a table with no rows leaves the result as Nothing, so callers
				' get Nothing rather than an empty object.
				If Not AddendasTable Is Nothing AndAlso AddendasTable.Rows.Count > 0 Then

					If AddendasTable.Rows.Count = 1 Then
						DataRow = AddendasTable.Rows(0)

					Else
						' With several rows, the table is filtered again in memory on
						' TipoComprobante and the first match is used. If nothing matches, the
						' first row the query returned is used instead. For example, with three
						' rows where only the second matches, the second row is mapped.
						Rows = AddendasTable.Select($"{BookDomainsIn.TIPO_COMPROBANTE_ADDENDA}='{AddendaInfo.TipoComprobante}'", String.Empty, DataViewRowState.CurrentRows)
						If Rows.Length > 0 Then DataRow = Rows(0) Else DataRow = AddendasTable.Rows(0)
					End If

					CommercialAddendaInfo = GetCommercialAddendaInfo(DataRow)
				End If

				Return CommercialAddendaInfo

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Obtiene la información en datatable de las addendas
		''' </summary>
		''' <returns>Datatable con la información de la avista de plantillas de addenda</returns>
		Public Function GetAddendasTable() As DataTable
			Try
				Dim SQLQuery As String
				Dim Addendas As DataTable
				Dim HeaderTable As String

				HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO)
				SQLQuery = $"SELECT * FROM {HeaderTable}"
				' Goes through the inherited ExecuteDatatable with Nothing for both extra
				' arguments, while GetAddenda calls SqlHelper directly with the connection string.
				Addendas = ExecuteDatatable(SQLQuery, Nothing, Nothing)

				Return Addendas

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Obtiene las plantillas de addenda
		''' </summary>
		''' <returns>Lista con la información de las plantillas de addenda</returns>
		Public Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
			Try
				Dim SQLQuery As String
				Dim HeaderTable As String
				Dim DataRow As DataRow
				Dim AddendaInformationList As List(Of CLS_AddendaInfo)
				Dim AddendaTable As DataTable
				Dim AddendaInfo As CLS_AddendaInfo

				HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO)
				SQLQuery = $"SELECT * FROM {HeaderTable}"
				AddendaTable = ExecuteDatatable(SQLQuery, Nothing, Nothing)
				' The list is created before the null and row checks, so an empty or null table
				' yields an empty list. FindBy returns Nothing in the same situation.
				AddendaInformationList = New List(Of CLS_AddendaInfo)

				If Not AddendaTable Is Nothing Then
					If (AddendaTable.Rows.Count > 0) Then

						For Each DataRow In AddendaTable.Rows
							AddendaInfo = GetCommercialAddendaInfo(DataRow)
							AddendaInformationList.Add(AddendaInfo)
						Next
					End If
				End If

				Return AddendaInformationList

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Works as a query by example: every property of the argument that differs from a
		''' default-constructed CLS_AddendaInfo adds one equality condition, and the conditions are
		''' joined with AND. A property whose value equals the constructor's value cannot be
		''' searched for, because it is indistinguishable from an unset one.
		''' </summary>
		Public Function FindBy(AddendaInfo As CLS_AddendaInfo) As List(Of CLS_AddendaInfo)
			Dim Dt_Addendas As DataTable
			' Stays Nothing when the argument is Nothing or no row matches, so callers must check
			' for Nothing rather than for an empty list.
			Dim AddendaInformationList As List(Of CLS_AddendaInfo) = Nothing
			Dim DataRow As DataRow
			Dim AddendaInfoAux As CLS_AddendaInfo
			Dim SQLWhere As String
			Try
				If Not AddendaInfo Is Nothing Then

					AddendaInfoAux = New CLS_AddendaInfo

					SQLWhere = ""

					' The IIf prefix inserts " AND " only once SQLWhere already holds a condition.
					' With Rfc and TipoComprobante set, for example, the clause becomes the Rfc
					' condition, then AND, then the TipoComprobante condition. The Id is written
					' without quotes.
					If AddendaInfoAux.Id <> AddendaInfo.Id Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format(Facturak.BookDomainsIn.ID_ADDENDA & "={0}", AddendaInfo.Id)

					If AddendaInfoAux.Rfc <> AddendaInfo.Rfc Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format(Facturak.BookDomainsIn.CAMPO_RFC & "='{0}'", EscapeSqlText(AddendaInfo.Rfc))

					If AddendaInfoAux.NombreComercial <> AddendaInfo.NombreComercial Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format(Facturak.BookDomainsIn.CAMPO_LOCALIDAD_NOMBRECOMERCIAL & "='{0}'", EscapeSqlText(AddendaInfo.NombreComercial))

					If AddendaInfoAux.TipoComprobante <> AddendaInfo.TipoComprobante Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.TIPO_COMPROBANTE_ADDENDA, EscapeSqlText(AddendaInfo.TipoComprobante))

					If AddendaInfoAux.AddendaXmlFile <> AddendaInfo.AddendaXmlFile Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format(Facturak.BookDomainsIn.CAMPO_ADDENDAARCHIVOXML & "='{0}'", EscapeSqlText(AddendaInfo.AddendaXmlFile))

					If AddendaInfoAux.AddendaType <> AddendaInfo.AddendaType Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.CAMPO_ADDENDATIPO, EscapeSqlText(AddendaInfo.AddendaType))

					' The book and view ids are written as quoted literals, unlike the Id
					' condition above.
					If AddendaInfoAux.AddendaBookId <> AddendaInfo.AddendaBookId Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.CAMPO_ADDENDALIBROID, AddendaInfo.AddendaBookId)

					If AddendaInfoAux.AdddendaViewId <> AddendaInfo.AdddendaViewId Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.CAMPO_ADDENDAVISTAID, AddendaInfo.AdddendaViewId)

					If AddendaInfoAux.AddendaComplemento <> AddendaInfo.AddendaComplemento Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.CAMPO_ADDENDATIPOCOMPLEMENTO, EscapeSqlText(AddendaInfo.AddendaComplemento))

					' The boolean is written as a quoted 1 or 0 rather than as True or False text.
					If AddendaInfoAux.IsAddendaGeneral <> AddendaInfo.IsAddendaGeneral Then _
						SQLWhere &= IIf(SQLWhere.Trim = String.Empty, String.Empty, " AND ") & String.Format("{0}='{1}'", Facturak.BookDomainsIn.CAMPO_ADDENDAGENERAL, If(AddendaInfo.IsAddendaGeneral = True, 1, 0))


					Dim HeaderTable As String
					HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(Facturak.BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO)
					' Uses the same header table lookup as the other reads. The clause is appended
					' unchanged after WHERE.
					Dt_Addendas = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", HeaderTable, SQLWhere), ConnectionString)

					If Not Dt_Addendas Is Nothing AndAlso Dt_Addendas.Rows.Count > 0 Then

						AddendaInformationList = New List(Of CLS_AddendaInfo)

						For Each DataRow In Dt_Addendas.Rows
							AddendaInfoAux = GetCommercialAddendaInfo(DataRow)
							AddendaInformationList.Add(AddendaInfoAux)
						Next

					End If

				End If

				Return AddendaInformationList

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Maps one header row to a new info object. Every column named here must exist in the row,
		''' or indexing it throws. DBNull becomes 0 or an empty string for most fields.
		''' TipoComprobante, AdddendaViewId and IsAddendaGeneral are assigned only when not null, so
		''' otherwise they keep the constructor's values.
		''' </summary>
		Private Function GetCommercialAddendaInfo(DataRow As DataRow) As CLS_AddendaInfo
			Dim AddendaInfo As CLS_AddendaInfo
			Try
				Dim CliInfo As New CLS_AddendaInfo

				AddendaInfo = CliInfo

				' IIf evaluates both branches, which is harmless here because reading a DBNull
				' column does not throw. The Object result is converted to the property's type on
				' assignment.
				AddendaInfo.Id = IIf(Not IsDBNull(DataRow(BookDomainsIn.ID_ADDENDA)), DataRow(BookDomainsIn.ID_ADDENDA), 0)
				AddendaInfo.Rfc = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_RFC)), DataRow(BookDomainsIn.CAMPO_RFC), String.Empty)
				AddendaInfo.NombreComercial = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_LOCALIDAD_NOMBRECOMERCIAL)), DataRow(BookDomainsIn.CAMPO_LOCALIDAD_NOMBRECOMERCIAL), String.Empty)
				If Not IsDBNull(DataRow(BookDomainsIn.TIPO_COMPROBANTE_ADDENDA)) Then _
						AddendaInfo.TipoComprobante = DataRow(BookDomainsIn.TIPO_COMPROBANTE_ADDENDA)
				AddendaInfo.AddendaXmlFile = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDAARCHIVOXML)), DataRow(BookDomainsIn.CAMPO_ADDENDAARCHIVOXML), String.Empty)
				AddendaInfo.AddendaType = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDATIPO)), DataRow(BookDomainsIn.CAMPO_ADDENDATIPO), 0)
				AddendaInfo.AddendaBookId = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDALIBROID)), DataRow(BookDomainsIn.CAMPO_ADDENDALIBROID), 0)
				If Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDAVISTAID)) Then AddendaInfo.AdddendaViewId = DataRow(BookDomainsIn.CAMPO_ADDENDAVISTAID)
				AddendaInfo.AddendaComplemento = IIf(Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDATIPOCOMPLEMENTO)), DataRow(BookDomainsIn.CAMPO_ADDENDATIPOCOMPLEMENTO), 0)
				If Not IsDBNull(DataRow(BookDomainsIn.CAMPO_ADDENDAGENERAL)) Then AddendaInfo.IsAddendaGeneral = DataRow(BookDomainsIn.CAMPO_ADDENDAGENERAL)

				Return AddendaInfo

			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Returns the ADDENDA_ID stored for a document in the header table of the given book. The
		''' table name is resolved with the instance connection string, while both queries run on
		''' the global system connection string.
		''' </summary>
		Public Function GetAddendaDocumentId(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As Integer
			Dim CommandText As String = Nothing
			Dim TableName As String = Nothing
			Try
				' An empty or missing table name throws below, and that exception is rewrapped by
				' the catch like any other failure.
				TableName = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookId)

				If Not String.IsNullOrEmpty(TableName) Then
					CommandText = String.Format("SELECT max(" & Facturak.BookDomainsIn.ID_DOCUMENTO & ") FROM {0} WHERE {1}=0", TableName, Facturak.BookDomainsIn.LIBRO_ID)
				Else
					Throw New Exception($"No fué posible establecer el nombre de la tabla por el Libro {BookId}")
				End If

				' The maximum ID_DOCUMENTO among rows with LIBRO_ID = 0 chooses the query. A
				' non-zero value, for example 15, converts to True and adds LIBRO_ID =
				' OperationBookId to the document filter. A zero result converts to False and
				' filters by DOCUMENTO_ID alone.
				If CBool(SqlHelper.ExecuteScalar(CommandText, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)) Then
					CommandText = String.Format("SELECT " & Facturak.BookDomainsIn.ADDENDA_ID & " FROM {0} WHERE {1}={2} AND {3}={4}", TableName, Facturak.BookDomainsIn.DOCUMENTO_ID, OperationId, Facturak.BookDomainsIn.LIBRO_ID, OperationBookId)
				Else
					CommandText = String.Format("SELECT " & Facturak.BookDomainsIn.ADDENDA_ID & " FROM {0} WHERE {1}={2}", TableName, Facturak.BookDomainsIn.DOCUMENTO_ID, OperationId)
				End If
				' ExecuteScalar returns Object, which is converted implicitly to the Integer
				' return type.
				Return SqlHelper.ExecuteScalar(CommandText.ToString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
			Catch ex As Exception
				' Every failure is rethrown as a new exception carrying only a Spanish prefix and
				' the original message. The message is also written to the console.
				Dim msgException As String
				msgException = $"Error al obtener el documento Id: {ex.Message}"
				Console.WriteLine(msgException)
				Throw New Exception(msgException)
			End Try
		End Function

		''' <summary>
		''' Obtiene la vista de las addendas asociadas al cliente
		''' </summary>
		''' <param name="BookId">Libro de factura asignada al cliente</param>
		''' <param name="OperationId">Documento Id asociado al cliente</param>
		Public Function GetAddendaDocumentIdTable(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As DataTable
			Dim QueryTable As DataTable
			Dim TableName As String = Nothing
			Try
				TableName = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookId)

				If Not String.IsNullOrEmpty(TableName) Then
					' The statements are sent as one batch in a single call, so their order is the
					' order in which the database runs them.
					Dim AQuery As New Text.StringBuilder
					' This first statement computes the same maximum that GetAddendaDocumentId
					' uses to choose its filter.
					AQuery.AppendLine(String.Format("Select max(" & Facturak.BookDomainsIn.ID_DOCUMENTO & ") from {0} where {1}=0;", TableName, Facturak.BookDomainsIn.LIBRO_ID))
					' Dropping the view first lets the following CREATE VIEW succeed when a view
					' of that name remains from an earlier call.
					AQuery.AppendLine("DROP VIEW IF EXISTS EPF_ADDENDAS;")
					AQuery.AppendLine(String.Format("CREATE VIEW EPF_ADDENDAS AS SELECT " & Facturak.BookDomainsIn.ADDENDA_ID & " FROM {0} WHERE {1}={2} AND {3}={4};", TableName, Facturak.BookDomainsIn.DOCUMENTO_ID, OperationId, Facturak.BookDomainsIn.LIBRO_ID, OperationBookId))
					' The view is read before the second drop removes it again. It filters by both
					' document and book.
					AQuery.AppendLine("SELECT * FROM EPF_ADDENDAS;")
					AQuery.AppendLine("DROP VIEW IF EXISTS EPF_ADDENDAS;")
					' The final statement creates a view named by BookName, filtered by document
					' id only.
					AQuery.AppendLine(String.Format("Create View " & BookName & " as SELECT " & Facturak.BookDomainsIn.ADDENDA_ID & " FROM {0} WHERE {1}={2};", TableName, Facturak.BookDomainsIn.DOCUMENTO_ID, OperationId))

					' Runs on the instance connection string, whereas GetAddendaDocumentId uses
					' the global system connection string.
					QueryTable = SqlHelper.ExecuteDatatable(AQuery.ToString, ConnectionString)
				Else
					Throw New Exception($"No fué posible establecer el nombre de la tabla por el Libro {BookId}")
				End If

				Return QueryTable

			Catch ex As Exception
				' Failures are wrapped the same way as in GetAddendaDocumentId, with a different
				' prefix.
				Dim msgException As String
				msgException = $"Error al obtener la tabla del documento Id: {ex.Message}"
				Console.WriteLine(msgException)
				Throw New Exception(msgException)
			End Try
		End Function

		''' <summary>
		''' Cambia el campo de la tabla en la base de datos
		''' </summary>
		Public Sub AlterTableFieldAddenda()
			Dim sqlCommand As String
			Dim HeaderTable As String

			Try
				HeaderTable = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(Facturak.BookDomainsIn.FACTURA_ADDENDAS_ENCABEZADO)

				' Redefines the XML column of the addenda header table as nullable TEXT. The table
				' name comes from the same lookup the read methods use.
				sqlCommand = $"ALTER TABLE {HeaderTable} ALTER COLUMN {Facturak.BookDomainsIn.CAMPO_ADDENDAARCHIVOXML} TEXT NULL"
				SqlHelper.ExecuteNonQuery(sqlCommand, ConnectionString)

			Catch ex As Exception
				Throw ex
			End Try
		End Sub

#End Region


#Region " Funciones y Metodos Privados "

		''' <summary>
		''' Treats Nothing as an empty string and doubles each single quote, for example D'A becomes
		''' D''A, so the value can sit inside a quoted literal. Callers add the surrounding quotes
		''' themselves. Only GetAddenda and FindBy use it.
		''' </summary>
		Private Shared Function EscapeSqlText(Value As String) As String
			Return If(Value, String.Empty).Replace("'", "''")
		End Function

#End Region

	End Class
End Namespace
