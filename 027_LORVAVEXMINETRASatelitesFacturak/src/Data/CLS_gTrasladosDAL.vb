' Reads, inserts, updates and deletes the tax-transfer rows of the "gTraslados" book, mapping each
' database row to a CLS_gTrasladosInfo entity and back. Every method first resolves the physical
' header table through CLS_MAESTRA or eBOOK.DataLayer.Functions and does nothing unless that name
' is non-empty. Reads run SQL through SqlHelper and pass each DataRow to the row-mapping overload.
' Writes build a typed CLS_FieldValues list and hand it to InsertinBook or UpdateinBook. The
' instance connection string, set by the constructor or by callers, is the state all of them
' share.
Imports LORVAVEX.MINETRA.Satelites.Facturak.[Entity]
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Namespace Data
	''' <summary>
	''' Failures in each method are caught and rethrown as a plain Exception that carries only the
	''' original message, so callers cannot catch by the original exception type.
	''' </summary>
	Public Class CLS_gTrasladosDAL
        ''' <summary>
        ''' Some Insert and Update overloads pass this constant instead of the overridable BookName,
        ''' so a derived class's BookName override does not reach them.
        ''' </summary>
        Public Const m_BookName As String = "gTraslados"
        ''' <summary>
        ''' Each method overwrites this field with its own table lookup, so afterwards it only
        ''' reflects the most recent call.
        ''' </summary>
        Private m_TableName As String = String.Empty
		''' <summary>
		''' The field is held as Object but the FieldName property returns it as
		''' CLS_gTrasladosInfo.FieldNames; its members serve as the column keys for reads and
		''' writes.
		''' </summary>
		Private m_FieldName As Object = New CLS_gTrasladosInfo.FieldNames()
        Private m_ConnectionString As String
        ''' <summary>
        ''' A blank system connection string leaves ConnectionString as Nothing, so callers must set
        ''' it before using any overload that relies on it.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub
        Public Property ConnectionString As String
            Get
                Return Me.m_ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_ConnectionString = value

            End Set
        End Property
        ''' <summary>
        ''' Returns the same text as m_BookName, but derived classes can override it and change
        ''' which book the table lookups resolve.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
			Get
				Return "gTraslados"
			End Get
		End Property
		''' <summary>
		''' Gives the default column-name mapping used by the overloads that take no FieldNames
		''' argument.
		''' </summary>
		Public Overridable ReadOnly Property FieldName() As CLS_gTrasladosInfo.FieldNames
			Get
				Return m_FieldName
			End Get
		End Property
		''' <summary>
		''' Loads the first row matching a caller-supplied SQL condition from the database named by
		''' conn, which may differ from the instance connection. Example: Filtro "IdComprobante = 5"
		''' runs "SELECT * FROM &lt;table&gt; WHERE IdComprobante = 5". It returns Nothing when the
		''' table name is empty or no row matches.
		''' </summary>
		Public Function GetEntityObjects(ByVal Filtro As String, ByVal conn As String) As CLS_gTrasladosInfo
			Try
				Dim Entity As New CLS_gTrasladosInfo()
                Dim TABLA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                TABLA.ConnectionString = Me.ConnectionString
                ' The table name here is resolved against conn rather than the instance
                ' connection, so the lookup and the query use the same database.
                m_TableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, conn)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
					' Filtro is placed verbatim after WHERE, so it must be a complete SQL boolean
					' expression that is valid for this table.
					Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", m_TableName, Filtro), conn, 0)
					If (dt IsNot Nothing) Then
						If (dt.Rows.Count > 0) Then
							' The row overload resolves the table name through
							' Me.ConnectionString, so the instance connection is switched to conn
							' for that call. Finally restores the previous value even when mapping
							' throws.
							Dim previo As String = Me.ConnectionString
							Me.ConnectionString = conn
							Try
								Return GetEntityObjects(dt.Rows(0))
							Finally
								Me.ConnectionString = previo
							End Try
						End If
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			' Reached when no table name was found, no table came back, or the result was empty.
			Return Nothing
		End Function
		''' <summary>
		''' Copies one DataRow into a new entity using the default FieldName columns. The row is
		''' only mapped if the header table name can still be resolved through the current
		''' ConnectionString; otherwise Nothing is returned even though a row was supplied.
		''' </summary>
		Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_gTrasladosInfo
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
				m_TableName = Tabla.GetHeaderTableName(BookName)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
					Dim entity As New CLS_gTrasladosInfo()
					With entity
						' A column is copied only when it is not DBNull, so null columns keep
						' whatever default CLS_gTrasladosInfo gives that property. A missing
						' column makes the indexer throw, and that error is rethrown.
						If (Not IsDBNull(Row(FieldName.Id))) Then
							.Id() = Row(FieldName.Id)
						End If
						If (Not IsDBNull(Row(FieldName.IdComprobante))) Then
							.IdComprobante() = Row(FieldName.IdComprobante)
						End If
						If (Not IsDBNull(Row(FieldName.Clave_Impuesto))) Then
							.Clave_Impuesto() = Row(FieldName.Clave_Impuesto)
						End If
						If (Not IsDBNull(Row(FieldName.impuesto))) Then
							.impuesto() = Row(FieldName.impuesto)
						End If
						If (Not IsDBNull(Row(FieldName.TipoFactor))) Then
							.TipoFactor() = Row(FieldName.TipoFactor)
						End If
						If (Not IsDBNull(Row(FieldName.tasa))) Then
							.tasa() = Row(FieldName.tasa)
						End If
						If (Not IsDBNull(Row(FieldName.importe))) Then
							.importe() = Row(FieldName.importe)
						End If
					End With
					Return entity
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Works like the row overload above, but reads the columns named by the caller's
		''' FieldNames. The parameter shadows the FieldName property, so the default mapping is not
		''' used here.
		''' </summary>
		Public Function GetEntityObjects(ByVal Row As DataRow, ByVal FIeldName As CLS_gTrasladosInfo.FieldNames) As CLS_gTrasladosInfo
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
					Dim Entity As New CLS_gTrasladosInfo()
					With Entity
						If (Not IsDBNull(Row(FIeldName.Id))) Then
							.Id() = Row(FIeldName.Id)
						End If
						If (Not IsDBNull(Row(FIeldName.IdComprobante))) Then
							.IdComprobante() = Row(FIeldName.IdComprobante)
						End If
						If (Not IsDBNull(Row(FIeldName.Clave_Impuesto))) Then
							.Clave_Impuesto() = Row(FIeldName.Clave_Impuesto)
						End If
						If (Not IsDBNull(Row(FIeldName.impuesto))) Then
							.impuesto() = Row(FIeldName.impuesto)
						End If
						If (Not IsDBNull(Row(FIeldName.TipoFactor))) Then
							.TipoFactor() = Row(FIeldName.TipoFactor)
						End If
						If (Not IsDBNull(Row(FIeldName.tasa))) Then
							.tasa() = Row(FIeldName.tasa)
						End If
						If (Not IsDBNull(Row(FIeldName.importe))) Then
							.importe() = Row(FIeldName.importe)
						End If
					End With
					Return Entity
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Loads every row of the table into a list. An empty table returns Nothing rather than an
		''' empty list, so callers must check for Nothing before iterating.
		''' </summary>
		Public Function GetEntityObjects() As List(Of CLS_gTrasladosInfo)
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", m_TableName), Me.ConnectionString)

					If (dt IsNot Nothing) Then
						If (dt.Rows.Count > 0) Then
							Dim lista As New List(Of CLS_gTrasladosInfo)()
							For Each row As DataRow In dt.Rows
								' Each row goes back through the row overload, which creates its
								' own CLS_MAESTRA and resolves the table name again for every row.
								lista.Add(GetEntityObjects(row))
							Next
							Return lista
						End If
					End If
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Fetches a single row by its Id on the instance connection. Example: Id 42 runs "...
		''' where Id = 42"; if nothing matches, the method returns Nothing.
		''' </summary>
		Public Function GetEntityObjects(ByVal Id As Integer) As CLS_gTrasladosInfo
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
					Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} where Id = {1}", m_TableName, Id), Me.ConnectionString)
					If (dt IsNot Nothing) Then
						If (dt.Rows.Count > 0) Then
							Return GetEntityObjects(dt.Rows(0))
						End If
					End If
				End If
			Catch ex As Exception
				' Unlike the other methods, this one rethrows the caught exception object itself
				' instead of wrapping its message in a new Exception.
				Throw ex
			End Try
			Return Nothing
		End Function
		''' <summary>
		''' Inserts the entity into the book on the instance connection and returns InsertinBook's
		''' result. It returns 0 when the entity is Nothing or the table name is blank. The table
		''' lookup runs before the null check.
		''' </summary>
		Public Function Insert(ByVal gTrasladosInfo As CLS_gTrasladosInfo) As Integer
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (gTrasladosInfo IsNot Nothing) Then

					With gTrasladosInfo
                        Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()
                        ' Id is not among the fields sent, so whatever the entity holds in Id is
                        ' ignored on insert. Each value is tagged INTEGER, STRING or NUMBER to
                        ' match its column.
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdComprobante, .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.iNTEGER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.impuesto, .impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoFactor, .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.tasa, .tasa, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.importe, .importe, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
						' The field list is built even when the table name is blank, but it is
						' only submitted when a name was found.
						If (Not String.IsNullOrWhiteSpace(m_TableName)) Then
							Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Campos, Nothing, ConnectionString)
						End If
					End With
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return 0
        End Function

        ''' <summary>
        ''' Uses ConexionDataBase for both the table lookup and the insert and leaves the instance
        ''' ConnectionString untouched, so one instance can write to another database.
        ''' </summary>
        Public Function Insert(ByVal gTrasladosInfo As CLS_gTrasladosInfo, ByVal ConexionDataBase As String) As Integer
            Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = ConexionDataBase
                m_TableName = Tabla.GetHeaderTableName(BookName)
                If (gTrasladosInfo IsNot Nothing) Then

                    With gTrasladosInfo
                        Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdComprobante, .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.iNTEGER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.impuesto, .impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoFactor, .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.tasa, .tasa, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.importe, .importe, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        If (Not String.IsNullOrWhiteSpace(m_TableName)) Then
                            Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Campos, Nothing, Tabla.ConnectionString)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Takes column names from the caller's FieldNames and uses the instance connection. It
        ''' passes the m_BookName constant rather than the overridable BookName.
        ''' </summary>
        Public Function Insert(ByVal gTrasladosInfo As CLS_gTrasladosInfo, ByVal FieldName As CLS_gTrasladosInfo.FieldNames) As Integer
            Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
                If (gTrasladosInfo IsNot Nothing) Then

                    With gTrasladosInfo
                        Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdComprobante, .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.iNTEGER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.impuesto, .impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoFactor, .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.tasa, .tasa, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.importe, .importe, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        If (Not String.IsNullOrWhiteSpace(m_TableName)) Then
                            Return eBOOK.DataLayer.Functions.InsertinBook(m_BookName, Campos, Nothing, ConnectionString)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Sends the same six fields as Insert and uses the entity's Id to select the row to
        ''' change. It returns UpdateinBook's result, or 0 when the entity is Nothing or no table
        ''' name was resolved.
        ''' </summary>
        Public Function Update(ByVal gTrasladosInfo As CLS_gTrasladosInfo) As Integer
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (gTrasladosInfo IsNot Nothing) Then
					With gTrasladosInfo
                        Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdComprobante, .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.iNTEGER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.impuesto, .impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoFactor, .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.tasa, .tasa, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.importe, .importe, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
						If (Not String.IsNullOrWhiteSpace(m_TableName)) Then

                            ' Id is passed separately as the row key rather than as a field, so it
                            ' is never overwritten.
                            Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Campos, Nothing, .Id, Me.ConnectionString)
						End If
					End With
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return 0
        End Function


        ''' <summary>
        ''' Same as Update above, but column names come from the caller's FieldNames and the book
        ''' name from the m_BookName constant.
        ''' </summary>
        Public Function Update(ByVal gTrasladosInfo As CLS_gTrasladosInfo, FieldName As CLS_gTrasladosInfo.FieldNames) As Integer
            Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
                If (gTrasladosInfo IsNot Nothing) Then
                    With gTrasladosInfo
                        Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.IdComprobante, .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.iNTEGER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.impuesto, .impuesto, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoFactor, .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.tasa, .tasa, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.importe, .importe, eBOOK.DataLayer.ModEnums.FieldType.NUMBER))
                        If (Not String.IsNullOrWhiteSpace(m_TableName)) Then

                            Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookName, Campos, Nothing, .Id, Me.ConnectionString)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return 0
        End Function
        ''' <summary>
        ''' Deletes by Id on the instance connection and returns the number of rows removed. It
        ''' returns 0 when the table name cannot be resolved.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
			Try
                Dim Tabla As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Tabla.ConnectionString = Me.ConnectionString
                m_TableName = Tabla.GetHeaderTableName(BookName)
				If (Not String.IsNullOrEmpty(m_TableName)) Then
                    ' The batch deletes and then selects @@ROWCOUNT, so the scalar is the count
                    ' just removed. Example: an existing Id gives 1 and an unknown Id gives 0.
                    ' CInt converts the scalar to an integer.
                    Return CInt(SqlHelper.ExecuteScalar(String.Format("DELETE {0} WHERE Id = {1}; SELECT @@ROWCOUNT", m_TableName, Id), ConnectionString, 0))
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
			Return 0
		End Function
    End Class
End Namespace
