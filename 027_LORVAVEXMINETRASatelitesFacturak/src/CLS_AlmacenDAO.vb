' Reads and writes warehouse connection records stored in the eFact_Almacen book. Reads of this
' book first ask CLS_MAESTRA, using this object's ConnectionString, for the physical header table
' behind the book name. They then run SQL text built with String.Format through SqlHelper. The
' GetAlmacenInfo overloads and GetAlmacenesInfo turn the resulting rows into CLS_AlmacenInfo
' objects. Filter arguments are pasted into the statements as raw SQL, so callers must supply
' complete conditions. Writes go through the inherited InsertinBook and UpdateinBook, with a field
' list that uses the same column names that GetAlmacenInfoAsTable selects.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Public Class CLS_AlmacenDAO : Inherits CLS_BaseDataObject
    ''' <summary>
    ''' This book name is used both to resolve the table and for inserts and updates. SubSetName is
    ''' derived from it as "SubSet-eFact_Almacen".
    ''' </summary>
    Public Const m_BookNamePrefix = "eFact_Almacen"
    Public Const SubSetName = "SubSet-" & m_BookNamePrefix
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Returns only the first row of the unfiltered table. It returns Nothing when the query gives
    ''' no table or no rows. There is no ORDER BY, so the database decides which row comes first.
    ''' ToString turns DBNull text columns into empty strings. A null num_doc, however, fails the
    ''' Integer cast and reaches the caller as the wrapped exception, which keeps only the inner
    ''' message.
    ''' </summary>
    Public Function GetAlmacenInfo() As CLS_AlmacenInfo
        Try
            Dim oDataTable As DataTable = Me.GetAlmacenInfoAsTable
            Dim oDataRow As DataRow
            Dim oAlmacenInfo As CLS_AlmacenInfo = Nothing
            If oDataTable IsNot Nothing Then
                If oDataTable.Rows.Count > 0 Then
                    oDataRow = oDataTable.Rows(0)
                    oAlmacenInfo = New CLS_AlmacenInfo
                    With oAlmacenInfo
                        .Id = CType(oDataRow.Item("num_doc"), Integer)
                        .Servidor = oDataRow.Item("Servidor").ToString
                        .UsuarioConexion = oDataRow.Item("UsrConexion").ToString
                        .Pass = oDataRow.Item("Pass").ToString
                        .BaseDatos = oDataRow.Item("BaseDatos").ToString
                        .Departamento = oDataRow.Item("Departamento").ToString
                        .Documento = oDataRow.Item("Documento").ToString
                        .IDAlmacen = oDataRow.Item("IDAlmacen").ToString
                        .NombreAlmacen = oDataRow.Item("NombreAlmacen").ToString
                        .SerieFactura = oDataRow.Item("SerieFactura").ToString
                    End With
                End If
            End If
            Return oAlmacenInfo
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener informaciòn del almacen. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps rows the same way as the overload above, but filtro is appended verbatim after WHERE.
    ''' For example, IDAlmacen = '01' produces "... where IDAlmacen = '01'". An empty filtro leaves
    ''' a bare WHERE that the database rejects. That error is wrapped first by GetAlmacenInfoAsTable
    ''' and again here, so its message is nested twice.
    ''' </summary>
    Public Function GetAlmacenInfo(ByVal filtro As String) As CLS_AlmacenInfo
        Try
            Dim oDataTable As DataTable = Me.GetAlmacenInfoAsTable(filtro)
            Dim oDataRow As DataRow
            Dim oAlmacenInfo As CLS_AlmacenInfo = Nothing
            If oDataTable IsNot Nothing Then
                If oDataTable.Rows.Count > 0 Then
                    oDataRow = oDataTable.Rows(0)
                    oAlmacenInfo = New CLS_AlmacenInfo
                    With oAlmacenInfo
                        .Id = CType(oDataRow.Item("num_doc"), Integer)
                        .Servidor = oDataRow.Item("Servidor").ToString
                        .UsuarioConexion = oDataRow.Item("UsrConexion").ToString
                        .Pass = oDataRow.Item("Pass").ToString
                        .BaseDatos = oDataRow.Item("BaseDatos").ToString
                        .Departamento = oDataRow.Item("Departamento").ToString
                        .Documento = oDataRow.Item("Documento").ToString
                        .IDAlmacen = oDataRow.Item("IDAlmacen").ToString
                        .NombreAlmacen = oDataRow.Item("NombreAlmacen").ToString
                        .SerieFactura = oDataRow.Item("SerieFactura").ToString
                    End With
                End If
            End If
            Return oAlmacenInfo
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener informaciòn del almacen. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps every row instead of only the first, replacing DBNull in each text column with
    ''' String.Empty. IIf evaluates both arms, which does no harm here because both arms are plain
    ''' reads. Returns an empty list, not Nothing, when there are no rows.
    ''' </summary>
    Public Function GetAlmacenesInfo() As List(Of CLS_AlmacenInfo)
        Try
            Dim oAlmacenInfo As CLS_AlmacenInfo
            Dim oAlmacenesInfo As New List(Of CLS_AlmacenInfo)
            Dim oDataTable As DataTable = Me.GetAlmacenInfoAsTable
            Dim oDataRow As DataRow
            If oDataTable IsNot Nothing Then
                If oDataTable.Rows.Count > 0 Then
                    For Each oDataRow In oDataTable.Rows
                        oAlmacenInfo = New CLS_AlmacenInfo
                        With oAlmacenInfo
                            .Id = CType(oDataRow.Item("num_doc"), Integer)
                            .Servidor = CType(IIf(Not IsDBNull(oDataRow.Item("Servidor")), oDataRow.Item("Servidor"), String.Empty), String)
                            .UsuarioConexion = CType(IIf(Not IsDBNull(oDataRow.Item("UsrConexion")), oDataRow.Item("UsrConexion"), String.Empty), String)
                            .Pass = CType(IIf(Not IsDBNull(oDataRow.Item("Pass")), oDataRow.Item("Pass"), String.Empty), String)
                            .BaseDatos = CType(IIf(Not IsDBNull(oDataRow.Item("BaseDatos")), oDataRow.Item("BaseDatos"), String.Empty), String)
                            .Departamento = CType(IIf(Not IsDBNull(oDataRow.Item("Departamento")), oDataRow.Item("Departamento"), String.Empty), String)
                            .Documento = CType(IIf(Not IsDBNull(oDataRow.Item("Documento")), oDataRow.Item("Documento"), String.Empty), String)
                            .IDAlmacen = CType(IIf(Not IsDBNull(oDataRow.Item("IDAlmacen")), oDataRow.Item("IDAlmacen"), String.Empty), String)
                            .NombreAlmacen = CType(IIf(Not IsDBNull(oDataRow.Item("NombreAlmacen")), oDataRow.Item("NombreAlmacen"), String.Empty), String)
                            .SerieFactura = CType(IIf(Not IsDBNull(oDataRow.Item("SerieFactura")), oDataRow.Item("SerieFactura"), String.Empty), String)
                        End With
                        oAlmacenesInfo.Add(oAlmacenInfo)
                    Next
                End If
            End If
            Return oAlmacenesInfo

        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener informaciòn de los almacenes. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Reads from the CLIENTS book rather than eFact_Almacen, and resolves its header table with
    ''' the caller's ConnString instead of this object's. Each row carries book_id, AlmacenesBookId
    ''' and the connection columns. filtro becomes the WHERE condition verbatim, so it must not be
    ''' empty.
    ''' </summary>
    Public Function GetExistenciaArticulo(ByVal filtro As String, ByVal ConnString As String) As DataTable
        Dim paramHeaderTableName As String = String.Empty
        Dim clsTables As New DataTable
        Try
            paramHeaderTableName = GetHeaderTableName(MOD_BOOK.CLIENTS, ConnString)
            clsTables = SqlHelper.ExecuteDatatable(String.Format("select book_id, AlmacenesBookId, BaseDatos , Servidor, UsrConexion, Pass from {0} where {1}", paramHeaderTableName, filtro), ConnString)
            Return clsTables
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener los datos del almacen. Error: {0}", ex.Message))
        End Try
    End Function

    Public Function GetAlmacenInfoAsTable() As DataTable
        Try
            Dim oMaestra As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }
            Dim paramHeaderTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' GetAlmacenInfo and GetAlmacenesInfo read exactly these column names. Renaming or
            ' dropping a column here breaks those mappings at run time.
            Return SqlHelper.ExecuteDatatable(String.Format("select num_doc, BaseDatos , Servidor, UsrConexion, Pass,IDAlmacen,NombreAlmacen,Departamento,Documento,SerieFactura from {0}", paramHeaderTableName), Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener los datos del almacen. Error: {0}", ex.Message))
        End Try
    End Function

    Public Function GetAlmacenInfoAsTable(filtro As String) As DataTable
        Try
            Dim oMaestra As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }
            Dim paramHeaderTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Return SqlHelper.ExecuteDatatable(String.Format("select num_doc, BaseDatos , Servidor, UsrConexion, Pass,IDAlmacen,NombreAlmacen,Departamento,Documento,SerieFactura from {0} where {1}", paramHeaderTableName, filtro), Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener los datos del almacen. Error: {0}", ex.Message))
        End Try
    End Function

    Public Function GetAlmacenTableSchema() As DataTable
        Return GetHeaderTableSchema(m_BookNamePrefix)
    End Function

    ''' <summary>
    ''' Unlike the other methods, filtro goes directly after FROM. It must therefore carry the table
    ''' name and any WHERE clause, such as "someTable where num_doc = 5". The scalar Object is
    ''' converted to Integer on return.
    ''' </summary>
    Public Function IsFacturaProcesada(filtro As String, ConnString As String) As Integer
        Dim query As String = "Select isFacturaProcesada from {0}"
        Return SqlHelper.ExecuteScalar(String.Format(query, filtro), ConnString)
    End Function

    Public Function GetDocumentNumber() As Integer
        Dim paramHeaderTableName As String = New CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
        }.GetHeaderTableName(m_BookNamePrefix)

        ' Over an empty table, max(num_doc) comes back as DBNull, which fails IsNumeric. In that
        ' case, or when the maximum is 0 or less, no Return runs and the function yields Integer's
        ' default of 0. A table whose highest num_doc is 42 returns 42.
        Dim documentNumber As Object = SqlHelper.ExecuteScalar(String.Format("select max(num_doc) from {0}", paramHeaderTableName), Me.ConnectionString)
        If documentNumber IsNot Nothing Then
            If IsNumeric(documentNumber) Then
                If CType(documentNumber, Integer) > 0 Then
                    Return CType(documentNumber, Integer)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' num_doc is not among the fields sent. The row is created by the inherited InsertinBook for
    ''' this book, and its Integer result is passed back unchanged.
    ''' </summary>
    Public Function Insert(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim oCriteria As New List(Of CLS_FieldValues)
            With AlmacenInfo
                oCriteria.Add(New CLS_FieldValues("Servidor", .Servidor, False))
                oCriteria.Add(New CLS_FieldValues("UsrConexion", .UsuarioConexion, False))
                oCriteria.Add(New CLS_FieldValues("Pass", .Pass, False))
                oCriteria.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, False))
                oCriteria.Add(New CLS_FieldValues("Departamento", .Departamento, False))
                oCriteria.Add(New CLS_FieldValues("Documento", .Documento, False))
                oCriteria.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, False))
                oCriteria.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, False))
                oCriteria.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, False))
            End With

            Return InsertinBook(m_BookNamePrefix, oCriteria, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sends the same nine fields as Insert and identifies the row by AlmacenInfo.Id, which the
    ''' read methods fill from num_doc. Keep this list, Insert's list and the selected columns in
    ''' step.
    ''' </summary>
    Public Function Update(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim oCriteria As New List(Of CLS_FieldValues)
            With AlmacenInfo
                oCriteria.Add(New CLS_FieldValues("Servidor", .Servidor, False))
                oCriteria.Add(New CLS_FieldValues("UsrConexion", .UsuarioConexion, False))
                oCriteria.Add(New CLS_FieldValues("Pass", .Pass, False))
                oCriteria.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, False))
                oCriteria.Add(New CLS_FieldValues("Departamento", .Departamento, False))
                oCriteria.Add(New CLS_FieldValues("Documento", .Documento, False))
                oCriteria.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, False))
                oCriteria.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, False))
                oCriteria.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, False))
            End With

            Return UpdateinBook(m_BookNamePrefix, oCriteria, Nothing, AlmacenInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
