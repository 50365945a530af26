' Loads and saves CLS_gRetencionesInfo records kept in the table behind the "gRetenciones" book.
' Every method first resolves the book's header table name, through CLS_MAESTRA or Functions. If
' that name is empty, the method returns Nothing or 0 instead of touching the database. Reads run
' SELECT statements through SqlHelper and send each DataRow to the row-mapping overload. Writes
' build a CLS_FieldValues list of four columns and hand it to Functions.InsertinBook or
' UpdateinBook. The connection string comes from the global system configuration unless a caller
' replaces it, and mTableName is instance state that every call overwrites.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Public Class CLS_gRetencionesDAL
    ''' <summary>
    ''' Same text as the BookName property returns. The FieldName-taking Insert and Update overloads
    ''' pass this constant instead of the overridable property.
    ''' </summary>
    Public Const m_BookName As String = "gRetenciones"
    ''' <summary>
    ''' Holds the most recent table-name lookup. Each public method assigns it before use, so a
    ''' value left by an earlier call is never relied on.
    ''' </summary>
    Dim mTableName As String = String.Empty
    ''' <summary>
    ''' One FieldNames instance supplies the column names for every mapping and write. It is
    ''' declared As Object, but the FieldName property returns it as FieldNames.
    ''' </summary>
    Dim mFieldNames As Object = New CLS_gRetencionesInfo.FieldNames
    Public Sub New()
        ' A blank configured value leaves the connection string Nothing until a caller sets
        ' ConnectionString.
        If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Private m_Connectionstring As String
    Public Property ConnectionString() As String
        Get
            Return m_Connectionstring
        End Get
        Set(value As String)
            m_Connectionstring = value
        End Set
    End Property

    ''' <summary>
    ''' Overridable: a subclass returning another name changes which book most methods resolve. The
    ''' FieldName overloads of Insert and Update still use m_BookName for the actual write.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return "gRetenciones"
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName() As CLS_gRetencionesInfo.FieldNames
        Get
            Return mFieldNames
        End Get
    End Property
    ''' <summary>
    ''' Reads the first row matching a caller-supplied WHERE clause, using the connection string
    ''' conn. Filtro is placed verbatim after WHERE, so it must be valid SQL for the resolved table.
    ''' The table name is resolved against conn through Functions, not through the instance
    ''' connection.
    ''' </summary>
    Public Function GetEntityObjects(Filtro As String, conn As String) As CLS_gRetencionesInfo
        Try
            Dim RetVal As New CLS_gRetencionesInfo
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = Functions.GetHeaderTableName(BookName, conn)
            ' Exit Function in a Function returns Nothing, the same result as finding no rows.
            If String.IsNullOrEmpty(mTableName) Then Exit Function
            Dim tblEntidad As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", mTableName, Filtro), conn, 0)
            If tblEntidad Is Nothing Then Exit Function
            If tblEntidad.Rows.Count > 0 Then
                Dim row = tblEntidad.Rows(0)
                ' The row overload resolves the table name with m_Connectionstring. The instance
                ' connection is therefore switched to conn for that call, and the Finally block
                ' restores it even if mapping throws. For example, with instance connection A and
                ' conn B, the mapping runs against B and ConnectionString is A again afterwards.
                Dim previo As String = Me.ConnectionString
                Me.ConnectionString = conn
                Try
                    Return GetEntityObjects(row)
                Finally
                    Me.ConnectionString = previo
                End Try
            End If
            Return Nothing
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Copies one DataRow into a new CLS_gRetencionesInfo, using the column names from the shared
    ''' FieldName instance. A column holding DBNull leaves the property at its default value. Even
    ''' though the row is already in hand, this returns Nothing when the book's table name cannot be
    ''' resolved.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_gRetencionesInfo
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName())
            If String.IsNullOrEmpty(mTableName) Then Return Nothing
            Dim RetVal As New CLS_gRetencionesInfo
            With RetVal
                ' Id is read from the row but never written by Insert or Update. In Update it
                ' serves only as the key of the record to change.
                If Not IsDBNull(Row(FieldName.Id)) Then .Id = Row(FieldName.Id)

                If Not IsDBNull(Row(FieldName.IdComprobante)) Then .IdComprobante = Row(FieldName.IdComprobante)
                If Not IsDBNull(Row(FieldName.Clave_Impuesto)) Then .Clave_Impuesto = Row(FieldName.Clave_Impuesto)
                If Not IsDBNull(Row(FieldName.impuesto)) Then .impuesto = Row(FieldName.impuesto)
                If Not IsDBNull(Row(FieldName.importe)) Then .importe = Row(FieldName.importe)

            End With
            Return RetVal
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same mapping as the overload above, but reads columns through a FieldNames supplied by the
    ''' caller. The parameter hides the FieldName property, so the caller's names are used for every
    ''' column.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow, ByVal FIeldName As CLS_gRetencionesInfo.FieldNames) As CLS_gRetencionesInfo
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName())
            If String.IsNullOrEmpty(mTableName) Then Return Nothing
            Dim RetVal As New CLS_gRetencionesInfo
            With RetVal
                If Not IsDBNull(Row(FIeldName.Id)) Then .Id = Row(FIeldName.Id)

                If Not IsDBNull(Row(FIeldName.IdComprobante)) Then .IdComprobante = Row(FIeldName.IdComprobante)
                If Not IsDBNull(Row(FIeldName.Clave_Impuesto)) Then .Clave_Impuesto = Row(FIeldName.Clave_Impuesto)
                If Not IsDBNull(Row(FIeldName.impuesto)) Then .impuesto = Row(FIeldName.impuesto)
                If Not IsDBNull(Row(FIeldName.importe)) Then .importe = Row(FIeldName.importe)

            End With
            Return RetVal
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Loads every row of the book's table, using the instance connection. A table with no rows
    ''' yields Nothing, not an empty list. Each row goes through the single-row overload, which
    ''' repeats the table-name lookup and can add Nothing to the list if that lookup comes back
    ''' empty.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_gRetencionesInfo)
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(mTableName) Then Return Nothing
            Dim tblEntidad As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0}", mTableName), ConnectionString)
            If tblEntidad Is Nothing Then Return Nothing
            If tblEntidad.Rows.Count > 0 Then
                Dim mList As New List(Of CLS_gRetencionesInfo)
                For Each row As DataRow In tblEntidad.Rows
                    mList.Add(GetEntityObjects(row))
                Next
                Return mList
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Loads the record whose Id column equals the given integer, or Nothing when none matches. The
    ''' integer is formatted straight into the query text. Only the first returned row is mapped.
    ''' </summary>
    Public Function GetEntityObjects(Id As Integer) As CLS_gRetencionesInfo
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(mTableName) Then Return Nothing
            Dim tblEntidad As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} Where   Id={1}", mTableName, Id), ConnectionString)
            If tblEntidad Is Nothing Then Return Nothing
            If tblEntidad.Rows.Count > 0 Then Return GetEntityObjects(tblEntidad.Rows(0))
            Return Nothing
        Catch ex As Exception
            ' Rethrows the same exception object, whereas the other methods wrap the message in a
            ' new Exception.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes a new record with IdComprobante, Clave_Impuesto, impuesto and importe, using the
    ''' instance connection. Id is not sent; any key for the new row comes from whatever
    ''' InsertinBook does. A Nothing entity returns Nothing, which becomes 0 for an Integer result.
    ''' The result of InsertinBook is returned unchanged.
    ''' </summary>
    Public Function Insert(ByVal gRetencionesInfo As CLS_gRetencionesInfo) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return Nothing
            With gRetencionesInfo

                Dim FieldValues As New List(Of CLS_FieldValues)
                ' The numeric properties are converted with CStr and tagged Numeric, while the two
                ' text properties are passed as they are and tagged String.
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' The table-name check comes after the value list is built. An unresolved book
                ' therefore still returns 0 without calling InsertinBook.
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.InsertinBook(BookName, FieldValues, Nothing, ConnectionString)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same insert as above, but ConnectionStringDB serves for both the table-name lookup and the
    ''' write. The instance ConnectionString is not changed.
    ''' </summary>
    Public Function Insert(ByVal gRetencionesInfo As CLS_gRetencionesInfo, ConnectionStringDB As String) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = ConnectionStringDB
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return Nothing
            With gRetencionesInfo

                Dim FieldValues As New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.InsertinBook(BookName, FieldValues, Nothing, dbook.ConnectionString())
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same insert on the instance connection, but column names come from the caller's FieldNames,
    ''' which hides the FieldName property. The book passed to InsertinBook is the m_BookName
    ''' constant, not the overridable BookName.
    ''' </summary>
    Public Function Insert(ByVal gRetencionesInfo As CLS_gRetencionesInfo, ByVal FieldName As CLS_gRetencionesInfo.FieldNames) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return Nothing
            With gRetencionesInfo

                Dim FieldValues As New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.InsertinBook(CLS_gRetencionesDAL.m_BookName, FieldValues, Nothing, ConnectionString)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the four data columns of the record keyed by the entity's Id, using the instance
    ''' connection. A Nothing entity hits Return False, which converts to 0 for the Integer result.
    ''' An unresolved table name also yields 0. Otherwise the value from UpdateinBook is returned.
    ''' </summary>
    Public Function Update(ByVal gRetencionesInfo As CLS_gRetencionesInfo) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return False
            With gRetencionesInfo
                Dim FieldValues As New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.UpdateinBook(BookName, FieldValues, Nothing, .Id, Me.m_Connectionstring)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same update as above, but ConnectionStringDB serves for both the lookup and UpdateinBook.
    ''' The instance connection is left as it was.
    ''' </summary>
    Public Function Update(ByVal gRetencionesInfo As CLS_gRetencionesInfo, ConnectionStringDB As String) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = ConnectionStringDB
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return False
            With gRetencionesInfo
                Dim FieldValues As New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.UpdateinBook(BookName, FieldValues, Nothing, .Id, dbook.ConnectionString())
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same update on the instance connection, with column names from the caller's FieldNames and
    ''' the book name taken from m_BookName.
    ''' </summary>
    Public Function Update(ByVal gRetencionesInfo As CLS_gRetencionesInfo, ByVal FieldName As CLS_gRetencionesInfo.FieldNames) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If gRetencionesInfo Is Nothing Then Return False
            With gRetencionesInfo
                Dim FieldValues As New List(Of CLS_FieldValues)
                FieldValues.Add(New CLS_FieldValues(FieldName.IdComprobante, CStr(.IdComprobante), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                FieldValues.Add(New CLS_FieldValues(FieldName.Clave_Impuesto, .Clave_Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.impuesto, .impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                FieldValues.Add(New CLS_FieldValues(FieldName.importe, CStr(.importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                If String.IsNullOrWhiteSpace(mTableName) Then Return Nothing
                Return Functions.UpdateinBook(CLS_gRetencionesDAL.m_BookName, FieldValues, Nothing, .Id, Me.m_Connectionstring)
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim dbook As New CLS_MAESTRA
            dbook.ConnectionString = Me.m_Connectionstring
            mTableName = dbook.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(mTableName) Then Return 0
            Return DataAccess.SqlHelper.ExecuteScalar(String.Format("DELETE FROM {0} Where id = {1}; SELECT @@ROWCOUNT", mTableName, Id), ConnectionString, 0)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
