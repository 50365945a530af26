' Maps records of the "ValesDeDespensa" book, a header row with its detail rows, between the
' database and CLS_ValesDeDespensa_Info objects. The constructor resolves the book's header and
' detail table names from the shared configuration. Reads query those tables through SqlHelper and
' build entities via GetEntityObject(Row), GetDetalle and GetDetailEntityObject. Insert and Update
' flatten an entity into name/value/type lists for the eBOOK InsertinBook and UpdateinBook
' functions. Delete negates NUM_DOC instead of removing the row, and both header queries filter on
' NUM_DOC > 0, so deleted headers drop out of reads.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer.Complementos
Public Class CLS_ValesDeDespensa_DAL

    ''' <summary>
    ''' Book key passed to CLS_MAESTRA to look up both table names, and to InsertinBook and
    ''' UpdateinBook to choose the target book.
    ''' </summary>
    Public Const BookName As String = "ValesDeDespensa"
    ''' <summary>
    ''' Stays empty unless the constructor resolves it; it is formatted straight into the SQL text
    ''' of both header queries and Delete, so it must be set before any of them runs.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Read only by GetDetalle, which builds no SQL when this is empty.
    ''' </summary>
    Public DetailTableName As String = String.Empty

    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Both checks must pass before anything is set; with CONFIG missing or its connection string
    ''' empty, the instance keeps ConnectionString as Nothing and both table names empty, and the
    ''' constructor itself raises no error.
    ''' </summary>
    Public Sub New()
        If CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString

                ' Table names are looked up once per instance here, so a change to the book's
                ' tables is seen only by instances created afterwards.
                Dim MaestraDAL As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
                DetailTableName = MaestraDAL.GetDetailTableName(BookName)

            End If
        End If
    End Sub

#Region "GET"

    ''' <summary>
    ''' Returns the raw header rows of every record not deleted, since Delete makes NUM_DOC
    ''' negative; returns Nothing rather than an empty table when none qualify. Detail rows are not
    ''' loaded here.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Try
            Dim SQLString As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
            Dim ResultDT = SqlHelper.ExecuteDatatable(SQLString, ConnectionString)
            If ResultDT IsNot Nothing AndAlso ResultDT.Rows.Count > 0 Then
                Return ResultDT

            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' The rewrap keeps only the message, prefixed with the method name; the original
            ' exception is not attached as an inner exception, so its type and stack trace do not
            ' reach the caller.
            Dim Message As String = String.Format("CLS_ValesDeDespensa_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds one entity from a header row; the row must contain every column read below, or the
    ''' column lookup throws and the error is rewrapped.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ValesDeDespensa_Info
        Try
            ' This throw is caught below and rethrown with the method prefix, so callers see the
            ' prefixed message.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")
            Dim EntityObject As New CLS_ValesDeDespensa_Info
            If Row IsNot Nothing Then
                With EntityObject
                    ' Each non-null column value is converted implicitly from Object to the
                    ' property's type; a null column leaves the property at its initial value.
                    If IsDBNull(Row("Num_Doc")) = False Then .Id = Row("Num_Doc")
                    If IsDBNull(Row("version")) = False Then .version = Row("version")
                    If IsDBNull(Row("tipoOperacion")) = False Then .tipoOperacion = Row("tipoOperacion")
                    If IsDBNull(Row("registroPatronal")) = False Then .registroPatronal = Row("registroPatronal")
                    If IsDBNull(Row("numeroDeCuenta")) = False Then .numeroDeCuenta = Row("numeroDeCuenta")
                    If IsDBNull(Row("total")) = False Then .total = Row("total")
                    If IsDBNull(Row("UUID")) = False Then .UUID = Row("UUID")

                    ' Details are loaded only for a positive Id. When the detail table has no rows,
                    ' Detalle is set to Nothing, not to an empty list.
                    If .Id > 0 Then .Detalle = GetDetalle(.Id)
                End With
            End If
            Return EntityObject
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ValesDeDespensa_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the parameterless overload, this returns a new blank entity, not Nothing, when no row
    ''' matches. Example: after Delete(5) the row's NUM_DOC is -5, so GetEntityObject(5) finds
    ''' nothing and returns a blank entity, and GetEntityObject(-5) is blank too because of the
    ''' NUM_DOC &gt; 0 condition.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_ValesDeDespensa_Info
        Try
            Dim SQLString As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)
            Dim EntityTable = SqlHelper.ExecuteDatatable(SQLString, ConnectionString)
            Dim EntityObject As New CLS_ValesDeDespensa_Info
            If EntityTable IsNot Nothing AndAlso EntityTable.Rows.Count > 0 Then
                ' Only the first row is used if several rows share the Id.
                EntityObject = GetEntityObject(EntityTable.Rows(0))
            End If
            Return EntityObject

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ValesDeDespensa_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

#Region "INSERT"

    ''' <summary>
    ''' Header fields and one list per detail item are passed with BookName to InsertinBook, whose
    ''' result is returned unchanged; the entity's Id is not sent.
    ''' </summary>
    Public Function Insert(ByVal ValesDeDespensaInfo As CLS_ValesDeDespensa_Info) As Integer
        Try
            If ValesDeDespensaInfo IsNot Nothing Then
                With ValesDeDespensaInfo

                    Dim Header As New List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With ValesDeDespensaInfo
                        Header.Add(New Common.DataLayer.CLS_FieldValues("version", .version, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("tipoOperacion", .tipoOperacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("registroPatronal", .registroPatronal, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("numeroDeCuenta", .numeroDeCuenta, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("total", .total, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("UUID", .UUID, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    End With


                    Dim Detail As New List(Of List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues))
                    Dim Row As List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    ' Detalle is iterated directly, so an entity whose Detalle is Nothing makes
                    ' this loop throw and the call ends in the wrapped exception; Update treats
                    ' Nothing as an empty list instead.
                    For Each item As CLS_ValesDeDespensaDET_Info In ValesDeDespensaInfo.Detalle
                        Row = New List(Of Common.DataLayer.CLS_FieldValues)
                        With item
                            ' The same seven detail columns are written in Update and read back in
                            ' GetDetailEntityObject; a column added to the detail table needs all
                            ' three places changed.
                            Row.Add(New Common.DataLayer.CLS_FieldValues("identificador", .identificador, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("fecha", .fecha, eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("rfc", .rfc, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("curp", .curp, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("nombre", .nombre, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("numSeguridadSocial", .numSeguridadSocial, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("importe", .importe, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        End With
                        Detail.Add(Row)
                    Next

                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Header, Detail, ConnectionString)

                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ValesDeDespensa_DAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

#Region "UPDATE"

    ''' <summary>
    ''' Builds the same header and detail lists as Insert, and also passes the entity's Id to
    ''' UpdateinBook, whose result is returned unchanged.
    ''' </summary>
    Public Function Update(ByVal ValesDeDespensaInfo As CLS_ValesDeDespensa_Info) As Integer
        Try
            If ValesDeDespensaInfo IsNot Nothing Then
                With ValesDeDespensaInfo

                    Dim Header As New List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With ValesDeDespensaInfo
                        Header.Add(New Common.DataLayer.CLS_FieldValues("version", .version, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("tipoOperacion", .tipoOperacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("registroPatronal", .registroPatronal, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("numeroDeCuenta", .numeroDeCuenta, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("total", .total, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        Header.Add(New Common.DataLayer.CLS_FieldValues("UUID", .UUID, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    End With


                    Dim Detail As New List(Of List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues))
                    Dim Row As List(Of MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    ' If supplies an empty list when Detalle is Nothing, so an entity without
                    ' details sends an empty detail list instead of throwing.
                    For Each item As CLS_ValesDeDespensaDET_Info In If(ValesDeDespensaInfo.Detalle, New List(Of CLS_ValesDeDespensaDET_Info))
                        Row = New List(Of Common.DataLayer.CLS_FieldValues)
                        With item
                            Row.Add(New Common.DataLayer.CLS_FieldValues("identificador", .identificador, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("fecha", .fecha, eBOOK.DataLayer.ModEnums.FieldType.Fecha))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("rfc", .rfc, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("curp", .curp, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("nombre", .nombre, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("numSeguridadSocial", .numSeguridadSocial, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                            Row.Add(New Common.DataLayer.CLS_FieldValues("importe", .importe, eBOOK.DataLayer.ModEnums.FieldType.Number))
                        End With
                        Detail.Add(Row)
                    Next

                    Return MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Header, Detail, ValesDeDespensaInfo.Id, ConnectionString)

                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_ValesDeDespensa_DAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

#Region "DELETE"

    Public Function Delete(ByVal Id As Integer) As Integer
        Dim SQLString As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
        Return CInt(SqlHelper.ExecuteScalar(SQLString, ConnectionString))
    End Function


#End Region

    ''' <summary>
    ''' Returns Nothing, not an empty list, when there are no rows or no detail table. Any other
    ''' error is thrown again.
    ''' </summary>
    Public Function GetDetalle(ByVal Id As Integer) As List(Of CLS_ValesDeDespensaDET_Info)
        Dim SQLString As String = String.Empty
        Try
            ' When no detail table was resolved, SQLString stays empty; the catch below uses that
            ' emptiness to tell this case apart from a failing query.
            If Not String.IsNullOrEmpty(DetailTableName) Then
                SQLString = String.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id)
            End If
            Dim ResultTable = SqlHelper.ExecuteDatatable(SQLString, ConnectionString)

            If ResultTable IsNot Nothing AndAlso ResultTable.Rows.Count > 0 Then
                Dim ResultList As New List(Of CLS_ValesDeDespensaDET_Info)
                For Each Row As DataRow In ResultTable.Rows
                    ' GetDetailEntityObject returns Nothing for a row it cannot map, so the list
                    ' may hold Nothing entries.
                    ResultList.Add(GetDetailEntityObject(Row))
                Next
                Return ResultList
            End If

        Catch ex As Exception
            If String.IsNullOrEmpty(SQLString) Then Return Nothing
            ' A bare Throw rethrows the original exception with its stack trace, unlike the
            ' wrapping done by the other methods.
            Throw
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Num_Doc becomes the detail's Id, so each detail carries its header's document number.
    ''' </summary>
    Public Function GetDetailEntityObject(ByVal Row As DataRow) As CLS_ValesDeDespensaDET_Info
        Try
            Dim Obj As New CLS_ValesDeDespensaDET_Info
            With Obj
                If IsDBNull(Row("Num_Doc")) = False Then .Id = Row("Num_Doc")
                If IsDBNull(Row("identificador")) = False Then .identificador = Row("identificador")
                If IsDBNull(Row("fecha")) = False Then .fecha = Row("fecha")
                If IsDBNull(Row("rfc")) = False Then .rfc = Row("rfc")
                If IsDBNull(Row("curp")) = False Then .curp = Row("curp")
                If IsDBNull(Row("nombre")) = False Then .nombre = Row("nombre")
                If IsDBNull(Row("numSeguridadSocial")) = False Then .numSeguridadSocial = Row("numSeguridadSocial")
                If IsDBNull(Row("importe")) = False Then .importe = Row("importe")
            End With
            Return Obj
        Catch
            ' Any failure, such as a missing column or a value that cannot be converted, is
            ' swallowed here and yields Nothing instead of an exception.
            Return Nothing
        End Try
    End Function

End Class
End Namespace
