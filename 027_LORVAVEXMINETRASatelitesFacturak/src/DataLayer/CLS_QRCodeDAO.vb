' Reads and writes QR code rows tied to a comprobante, identified by book id, comprobante id and
' direction. Every method first resolves the physical table name from BookName through CLS_MAESTRA
' and then builds its SQL against that name. Insert and Update open their own SqlConnection and
' send parameterised commands. Deletes, lookups and the existence check format values into the SQL
' text and run it through SqlHelper. Both lookups map the first matching row through one shared
' row mapper. Two maintenance methods change the QRCode column and create or redefine a stored
' procedure that reads a QR code by Id and book id.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Namespace DataLayer


''' <summary>
''' Clase de acceso a datos de la tabla de QRCode.
''' </summary>
Partial Public Class CLS_QRCodeDAO
    Inherits CLS_BaseDataObject
    ' The book's columns, named as the insert's parameters name their source columns.
    Private Const NO_COMPROBANTEBOOKID As String = "ComprobanteBookId"
    Private Const NO_COMPROBANTEID As String = "ComprobanteId"
    Private Const NO_DIRECTION As String = "Direction"
    Private Const NO_ID As String = "Id"
    Private Const NO_QRCODE As String = "QRCode"

    ''' <summary>
    ''' Logical book name. It is passed to CLS_MAESTRA.GetHeaderTableName on every call, so the
    ''' physical table name is looked up again each time and never cached.
    ''' </summary>
    Public Const BookName As String = "eFact_QRCode"
    ''' <summary>
    ''' Name of the stored procedure that VerifyQRCodeProcedure creates or redefines.
    ''' </summary>
    Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"


    ''' <summary>
    ''' Elimina el QRCode de la tabla de QRCode.
    ''' </summary>
    Public Function DeleteQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            ' Deletes the row whose Id equals ComprobanteInfo.Id and whose ComprobanteBookId
            ' equals the info's book id. Both values are written straight into the SQL text.
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim sb As New StringBuilder()
            sb.AppendLine(String.Format("DELETE FROM [dbo].[{0}] WHERE [Id] = {1} AND [ComprobanteBookId] = {2}", _
                                        TableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
            sb.AppendLine("SELECT 1 ")
            SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString)
            ' The result is 1 whenever the batch runs, so a delete that matched no row still
            ' returns 1.
            Return 1
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Elimina un QRCode de la tabla de QRCode.
    ''' </summary>
    Public Function DeleteQRCode(ByVal BookId As Integer, ByVal Id As Integer) As Integer
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim sb As New StringBuilder()
            ' Same statement as the other overload. The arguments arrive as (BookId, Id), but the
            ' format places Id in {1} and BookId in {2}, matching the WHERE order.
            sb.AppendLine(String.Format("DELETE FROM [dbo].[{0}] WHERE [Id] = {1} AND [ComprobanteBookId] = {2}", _
                                        TableName, Id, BookId))
            sb.AppendLine("SELECT 1 ")
            SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString)
            Return 1
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Inserta un QRCode en la tabla de QRCode.
    ''' </summary>
    ''' <param name="QRCodeInfo">Datos del QRCode.</param>
    Public Function Insert(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
        Dim objQuery As New StringBuilder
        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim ID As Integer
        Dim TableName As String
        Dim CreatedBy As String
        Try

            ' Rejects a missing entity before the table lookup or any connection work takes place.
            If (QRCodeInfo Is Nothing) Then
                Throw New Exception("QRCodeInfo is null")
            End If

            TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' An empty table name stops the insert before a connection is opened. The exception
            ' raised here is rewrapped by the outer Catch.
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("Error: Table -> {0} does not exists", TableName))
            End If

            ' The audit value is "SYSTEM" unless a global user exists and has non-empty initials,
            ' in which case those initials are used.
            CreatedBy = "SYSTEM"
            If (LORVAVEX.EVRERA.GLOBAL.gUsuario IsNot Nothing) Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales) Then
                    CreatedBy = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales
                End If
            End If

            cn = New SqlConnection(ConnectionString)
            cn.Open()

            cm = New SqlCommand

            cm.Connection = cn
            cm.CommandType = CommandType.Text

            ' SET NOCOUNT ON keeps row-count messages out of the reply, so ExecuteScalar reads the
            ' final SELECT @Id. The "-- book" line is only a SQL comment naming the book.
            ' SCOPE_IDENTITY returns the identity generated by this INSERT in this scope, so
            ' identities created by triggers elsewhere do not affect it.
            With objQuery
                .AppendLine("SET NOCOUNT ON")
                .AppendLine("DECLARE @Id INT")
                .AppendLine("SET @Id = 0")
                .AppendLine(String.Format("-- {0}", BookName))
                .AppendLine("")
                .AppendLine(String.Format("INSERT INTO [dbo].[{0}] ([CreatedBy], [{1}], [{2}], [{3}], [{4}])", TableName, _
                                          NO_COMPROBANTEBOOKID, NO_COMPROBANTEID, NO_DIRECTION, NO_QRCODE))
                .AppendLine("")
                .AppendLine("VALUES (@CreatedBy, @ComprobanteBookId, @ComprobanteId, @Direction, @QRCode)")
                .AppendLine("")
                .AppendLine("SET @Id = SCOPE_IDENTITY()")
                .AppendLine("SELECT @Id")
            End With

            cm.CommandText = objQuery.ToString

            ' Each parameter is declared with its type and source column first; the values are
            ' assigned in the following block by parameter name.
            cm.Parameters.Add(New SqlParameter("@CreatedBy", SqlDbType.NVarChar, 50, "CreatedBy"))
            cm.Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
            cm.Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
            cm.Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
            cm.Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))

            cm.Parameters("@CreatedBy").Value = CreatedBy
            cm.Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
            cm.Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
            cm.Parameters("@Direction").Value = QRCodeInfo.Direction
            cm.Parameters("@QRCode").Value = QRCodeInfo.QRCode

            Try
                ' The @Id variable is INT, so the scalar arrives as an integer and is stored in
                ' ID. If the INSERT fails, nothing is assigned here.
                ID = cm.ExecuteScalar
            Catch ex2 As Exception
                ' The failing query text goes into the message. The outer Catch then wraps it
                ' again, so callers see both prefixes.
                Throw New Exception(String.Format("Mensaje:<<Query:{0}>>:<Error al ExecuteScalar:{1}>><<Message{2}>>", _
                                                 objQuery.ToString, "HHmmss", ex2.Message))
            End Try
        Catch ex As Exception
            Dim MessageError As String = String.Format("Error al insertar el QRCode:<{0}>", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        Finally
            ' Runs on success and failure alike: the connection is closed, then the command and
            ' the connection are disposed. Because every failure is rethrown, ID is returned only
            ' after a successful insert.
            If cn IsNot Nothing Then cn.Close()
            If cm IsNot Nothing Then cm.Dispose()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' Actualiza los datos del QRCode.
    ''' </summary>
    ''' <param name="QRCodeInfo">Datos del QRCode.</param>
    Public Function Update(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand = Nothing
        Dim ID As Integer
        Dim TableName As String
        Try

            ' The same table-name guard as Insert; an empty name aborts before the connection
            ' opens.
            TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("Error: Table -> {0} does not exists", TableName))
            End If

            cn = New SqlConnection(ConnectionString)
            cn.Open()

            cm = New SqlCommand

            cm.Connection = cn
            cm.CommandType = CommandType.Text
            ' LastUpdateDate is written as a literal built from the local clock in the form
            ' yyyyMMdd HH:mm:ss, while every other value is a parameter. The trailing SELECT 1
            ' makes ExecuteScalar return 1 whether or not any row had the given Id.
            cm.CommandText = String.Format("UPDATE [dbo].[{0}] SET [ComprobanteBookId] = @ComprobanteBookId, [ComprobanteId] = @ComprobanteId, [Direction] = @Direction, [QRCode] = @QRCode,[LastUpdateDate]='{1}' WHERE [Id] = @Id SELECT 1 ", _
                                           TableName, Format(Now, "yyyyMMdd HH:mm:ss"))

            With cm

                .Parameters.Add(New SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                .Parameters.Add(New SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                .Parameters.Add(New SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                .Parameters.Add(New SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))
                .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                .Parameters("@Direction").Value = QRCodeInfo.Direction
                .Parameters("@QRCode").Value = QRCodeInfo.QRCode
                ' @Id is added with a type inferred from the value, unlike the explicitly typed
                ' parameters above it.
                .Parameters.AddWithValue("@Id", QRCodeInfo.Id)

                ID = .ExecuteScalar
            End With
        Catch ex As Exception
            Dim MessageError As String = String.Format("Error al actualizar los datos del QRCode: {0}", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        Finally
            If cn IsNot Nothing Then cn.Close()
            If cm IsNot Nothing Then cm.Dispose()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' Carga los datos de la fila en el objeto.
    ''' </summary>
    ''' <param name="Row">Fila con los datos del QRCode.</param>
    Private Function LoadDataRowInEntityObject(ByVal row As DataRow) As CLS_QRCodeInfo
        Try
            Dim Cfg As New CLS_QRCodeInfo
            ' Each property is copied only when its column is not DBNull, so a null column leaves
            ' the property at its default. The row must contain all five named columns, because
            ' DataRow throws on an unknown column name.
            If Not IsDBNull(row(NO_ID)) Then
                Cfg.Id = row(NO_ID)
            End If

            If Not IsDBNull(row(NO_COMPROBANTEBOOKID)) Then
                Cfg.ComprobanteBookId = row(NO_COMPROBANTEBOOKID)
            End If
            If Not IsDBNull(row(NO_COMPROBANTEID)) Then
                Cfg.ComprobanteId = row(NO_COMPROBANTEID)
            End If
            If Not IsDBNull(row(NO_DIRECTION)) Then
                Cfg.Direction = row(NO_DIRECTION)
            End If
            If Not IsDBNull(row(NO_QRCODE)) Then
                Cfg.QRCode = row(NO_QRCODE)
            End If

            Return Cfg
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene los datos de un QRCode de la tabla de QRCode.
    ''' </summary>
    ''' <param name="Id">Id del QRCode.</param>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_QRCodeInfo
        Dim TableName As String
        Dim dt As DataTable
        Dim QRCodeInfo As CLS_QRCodeInfo
        Try
            TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' This query runs on the global system connection string, not the instance's
            ' ConnectionString. With no rows the method returns Nothing; with several rows only
            ' the first is mapped.
            dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [dbo].[{0}] WHERE [{1}] = {2}", _
                                                          TableName, NO_ID, Id), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            QRCodeInfo = Nothing
            If (dt IsNot Nothing) Then
                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    QRCodeInfo = LoadDataRowInEntityObject(row)
                End If
            End If
            Return QRCodeInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene los datos de un QRCode de la tabla de QRCode.
    ''' </summary>
    ''' <param name="ComprobanteId">Id del Comprobante.</param>
    ''' <param name="ComprobanteBookId">BookId del Comprobante.</param>
    ''' <param name="Direction">Dirección del Comprobante.</param>
    Public Function GetEntityObject(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, _
                                   ByVal Direction As CLS_ComprobanteInfo.eCFDDirection) As CLS_QRCodeInfo
        Dim TableName As String
        Dim dt As DataTable
        Dim QRCodeInfo As CLS_QRCodeInfo
        Try
            TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' The enum direction is converted to its integer value for the filter. Zero rows give
            ' Nothing and extra matches are ignored after the first.
            dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [dbo].[{0}] WHERE [{1}] = {2} AND [{3}] = {4} AND [{5}] = {6}", _
                                                          TableName, NO_COMPROBANTEID, ComprobanteId, NO_COMPROBANTEBOOKID, _
                                                          ComprobanteBookId, NO_DIRECTION, CInt(Direction)), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            QRCodeInfo = Nothing
            If (dt IsNot Nothing) Then
                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    QRCodeInfo = LoadDataRowInEntityObject(row)
                End If
            End If
            Return QRCodeInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function QRCodeExists(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, _
                                ByVal Direction As Integer) As Boolean
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            ' Counts rows that match comprobante id, book id and integer direction on the
            ' instance's ConnectionString.
            Dim valor As Integer = SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(*) FROM [dbo].[{0}] WHERE [{1}] = {2} AND [{3}] = {4} AND [{5}] = {6}", _
                                                                         TableName, NO_COMPROBANTEID, ComprobanteId, NO_COMPROBANTEBOOKID, _
                                                                         ComprobanteBookId, NO_DIRECTION, Direction), ConnectionString)

            ' Only a count of exactly 1 gives True. For example, a count of 0 gives False, and so
            ' does a count of 2.
            If valor = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Dim MessageError As String = String.Format("Error al verificar la existencia de el QRCode:<{0}>", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        End Try

    End Function
    Public Sub AlterTableFieldQRCode()
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            ' Redefines the QRCode column as nullable Varchar(Max) on the resolved table, leaving
            ' the other columns unchanged.
            SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE [dbo].[{0}] ALTER COLUMN [{1}] Varchar(Max) NULL", TableName, NO_QRCODE), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Public Function VerifyQRCodeProcedure() As Boolean
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Accion As String = String.Empty

            ' Choosing ALTER when the procedure already exists and CREATE otherwise lets this
            ' method run repeatedly without failing on an existing definition.
            If SqlHelper.StoreProcedureExists(SPComprobanteQRCode) Then
                Accion = "ALTER"
            Else
                Accion = "CREATE"
            End If

            Dim sb As New StringBuilder()


            ' The procedure body returns Id and QRCode for the row matching @Id and @BookId. The
            ' resolved table name is fixed into the text at definition time, so a later change of
            ' table name needs another call to this method.
            sb.AppendLine(String.Format("{0} Procedure {1}(@Id int , @BookId int)", Accion, SPComprobanteQRCode))
            sb.AppendLine("AS")
            sb.AppendLine("SET NOCOUNT ON")
            sb.AppendLine("")
            sb.AppendLine("SELECT [Id], [QRCode]")
            sb.AppendLine()
            sb.AppendLine(String.Format("FROM [dbo].[{0}]", TableName))
            sb.AppendLine("WHERE [Id] = @Id")
            sb.AppendLine("AND [ComprobanteBookId] = @BookId")
            ' The definition runs on the global system connection string. True is returned only
            ' after it executes; any failure is rethrown with a wrapped message.
            SqlHelper.ExecuteNonQuery(sb.ToString(), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Dim MessageError As String = String.Format("Error al verificar el procedimiento para obtener el QRCode a imprimir:<{0}>", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        End Try

    End Function

End Class
End Namespace
