' Stores, updates, reads and deletes QR code images for comprobantes in the header table of the
' eFact_QRCode book, and keeps that book's folio counter in dbconf_bloq in step with the rows.
' Every method first resolves the physical header table name through CLS_MAESTRA using BookName,
' then builds SQL against it. Insert takes the next folio from dbconf_bloq inside one transaction
' and stores it as num_doc, while the DeleteQRCode overloads roll the counter back when the newest
' folio disappears. The GetEntityObject overloads read one row and share the private row mapper.
' AlterTableFieldQRCode and VerifyQRCodeProcedure prepare the schema, adding the QRCode column and
' the report procedure that selects it.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Public Class CLS_QRCodeDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Name of the book used both to look up the header table and as the des_bloq key of its
        ''' folio counter row in dbconf_bloq; the DeleteQRCode statements repeat the same value as a
        ''' literal, so a change here must be made there too.
        ''' </summary>
        Public Const BookName As String = "eFact_QRCode"
        ''' <summary>
        ''' Stored procedure that VerifyQRCodeProcedure creates or alters so that it reads QR codes
        ''' from the current header table.
        ''' </summary>
        Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"

        ''' <summary>
        ''' Deletes the QR row that matches the comprobante's Id and ComprobanteBookId, for every
        ''' Direction, and returns 1 once the batch has run.
        ''' </summary>
        Public Function DeleteQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer


            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim strSQL As New System.Text.StringBuilder
                With strSQL
                    ' Both statements go to the server as one batch, so the counter step below
                    ' sees the table after the delete.
                    .AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, ComprobanteInfo.Id, ComprobanteInfo.ComprobanteBookId))
                    ' Decrements the folio counter only when the last issued folio (Fol_Act - 1)
                    ' no longer exists. For example, with Fol_Act = 11, deleting num_doc 10 leaves
                    ' no row 10, so Fol_Act becomes 10 and the next Insert reuses 10. Deleting
                    ' num_doc 7 leaves row 10 in place, so the counter stays at 11.
                    .AppendLine(String.Format("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = 'eFact_QRCode' and not exists(select num_doc from {0} where num_doc = dbconf_bloq.Fol_Act - 1) ", HeaderTableName))
                End With
                SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
                Return 1
            Catch ex As Exception

            End Try
        End Function


        ''' <summary>
        ''' Same as the comprobante overload, but takes the book id and comprobante id directly.
        ''' </summary>
        Public Function DeleteQRCode(ByVal BookId As Integer, ByVal Id As Integer) As Integer
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim strSQL As New System.Text.StringBuilder
                With strSQL
                    .AppendLine(String.Format("Delete from {0} where ComprobanteId = {1} and comprobanteBookId = {2} ;", HeaderTableName, Id, BookId))
                    .AppendLine(String.Format("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = 'eFact_QRCode' and not exists(select num_doc from {0} where num_doc = dbconf_bloq.Fol_Act - 1) ", HeaderTableName))
                End With
                SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
                Return 1
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Deletes several comprobantes of one book, given a comma separated id list, in a single
        ''' batch.
        ''' </summary>
        Public Function DeleteQRCode(ByVal BookId As Integer, ByVal Ids As String) As Integer
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim IdList As New List(Of String)
                ' A Nothing list is treated as empty. Entries that do not parse as integers are
                ' dropped, and the rest are rewritten from their parsed value, so " 07, x,5"
                ' becomes "7,5".
                For Each IdText As String In If(Ids, "").Split(","c)
                    Dim ParsedId As Integer
                    If Integer.TryParse(IdText.Trim, ParsedId) Then IdList.Add(ParsedId.ToString)
                Next
                ' With no usable id the database is not touched and the result is still 1.
                If IdList.Count = 0 Then Return 1
                Dim strSQL As New System.Text.StringBuilder
                With strSQL
                    .AppendLine(String.Format("Delete from {0} where ComprobanteId in ({1}) and comprobanteBookId = {2} ;", HeaderTableName, String.Join(",", IdList), BookId))
                    ' The counter moves back by at most one per call, even when several rows are
                    ' removed, and only if folio Fol_Act - 1 is among the rows gone.
                    .AppendLine(String.Format("Update dbconf_bloq set Fol_Act = (Fol_Act - 1) where des_bloq = 'eFact_QRCode' and not exists(select num_doc from {0} where num_doc = dbconf_bloq.Fol_Act - 1) ", HeaderTableName))
                End With
                SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
                Return 1
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Inserts a new QR row, assigning it the next folio of the book, and returns that folio
        ''' (the row's num_doc).
        ''' </summary>
        Public Function Insert(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
            Dim QRCodeSQL As System.Text.StringBuilder = New System.Text.StringBuilder
            Dim cnn As SqlClient.SqlConnection = Nothing
            Dim cmd As SqlClient.SqlCommand = Nothing
            ' Assigning Nothing to an Integer gives 0, which is the value returned only if no
            ' exception escapes and no folio was read.
            Dim folio As Integer = Nothing
            Try
                ' A missing object or an unresolved header table is raised as an exception before
                ' any connection is opened.
                If QRCodeInfo Is Nothing Then Throw New Exception("No recibí el objeto QRCodeInfo")
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(HeaderTableName) Then Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                ' Falls back to the fixed initials "LORVAVEX" when there is no global user or the
                ' user's initials are empty.
                Dim Usuario As String = "LORVAVEX"
                If LORVAVEX.EVRERA.[GLOBAL].gUsuario IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales) Then Usuario = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales

                cnn = New SqlClient.SqlConnection(Me.ConnectionString)
                cnn.Open()
                cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text
                    With QRCodeSQL
                        ' The whole folio read, insert and counter advance runs as one server
                        ' batch, so no client round trip happens while the lock is held.
                        .AppendLine("declare @NextFolio int;")
                        .AppendLine("declare @Cve_bloq int;")
                        ' With xact_abort on, a runtime error in any statement aborts and rolls
                        ' back the whole transaction instead of continuing with the next
                        ' statement.
                        .AppendLine("set xact_abort on;")
                        .AppendLine("begin tran")
                        ' updlock with holdlock keeps the counter row locked until commit, so two
                        ' concurrent inserts cannot read the same fol_act. The row must have
                        ' estatus 'A', otherwise @NextFolio and @Cve_bloq stay null.
                        .AppendLine(String.Format("select @NextFolio = fol_act, @Cve_bloq = cve_bloq from dbconf_bloq with (updlock, holdlock) where des_bloq = '{0}' and estatus = 'A';", BookName))
                        .AppendLine("if @@error > 0 rollback tran;")
                        ' num_doc takes the folio just read; the counter row key is copied into
                        ' Cve_bloq and Fha_alta is set to the server's current time.
                        .AppendLine(String.Format("insert into {0} (Cve_bloq, Num_doc, Fha_alta, Usuario, {1}, {2}, {3}, {4}) values (@Cve_bloq, @NextFolio, getdate(), @Usuario, @ComprobanteBookId, @ComprobanteId, @Direction, @QRCode)", HeaderTableName, "ComprobanteBookId", "ComprobanteId", "Direction", "QRCode"))
                        .AppendLine("if @@error > 0 rollback tran;")
                        ' Advances the counter past the folio used, e.g. fol_act 10 is stored as
                        ' num_doc 10 and the counter becomes 11.
                        .AppendLine("update dbconf_bloq set fol_act = @NextFolio + 1 where cve_bloq = @Cve_bloq;")
                        .AppendLine("if @@error > 0 rollback tran;")
                        .AppendLine("commit tran")
                        ' The final select is the result set that ExecuteScalar reads, so the
                        ' method returns the folio that was inserted.
                        .AppendLine("select @NextFolio;")
                    End With
                    .CommandText = QRCodeSQL.ToString

                    ' Only the user and the entity fields are sent as parameters; the table and
                    ' book names are placed into the text by String.Format.
                    .Parameters.Add(New SqlClient.SqlParameter("@Usuario", SqlDbType.NVarChar, 50, "Usuario"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                    .Parameters.Add(New SqlClient.SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))

                    .Parameters("@Usuario").Value = Usuario
                    .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                    .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                    .Parameters("@Direction").Value = QRCodeInfo.Direction
                    .Parameters("@QRCode").Value = QRCodeInfo.QRCode

                    Try
                        ' The inner catch adds the full SQL text to the message, and the outer
                        ' catch then prefixes the method name.
                        folio = CInt(.ExecuteScalar)
                    Catch ex As Exception
                        Throw New Exception(String.Format("{2}{1}Al intentar ejecutar: {0}", QRCodeSQL.ToString, vbNewLine, ex.Message))
                    End Try

                End With
            Catch ex As Exception
                Dim GeneralException As String = String.Format("CLS_QRCodeDAO.Insert: {0}", ex.Message)
                Console.WriteLine(GeneralException)
                Throw New Exception(GeneralException)
            Finally
                ' The connection and command are released whether the insert succeeded or threw.
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()
            End Try

            Return folio
        End Function

        ''' <summary>
        ''' Replaces the QR image of the row that matches ComprobanteId, ComprobanteBookId and
        ''' Direction, stamps its change date, and returns that row's num_doc.
        ''' </summary>
        Public Function Update(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
            Dim cnn As SqlClient.SqlConnection = Nothing
            Dim cmd As SqlClient.SqlCommand = Nothing
            Dim ResponseCode As Integer = 0
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(HeaderTableName) Then Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                cnn = New SqlClient.SqlConnection(Me.ConnectionString)
                cnn.Open()
                cmd = New SqlClient.SqlCommand

                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text
                    ' FHA_CAMBIO is written as client local time in MM/dd/yyyy HH:mm:ss text. The
                    ' key columns are set to the same values the WHERE clause matches, so they do
                    ' not change. The trailing select supplies the scalar result.
                    .CommandText = String.Format("UPDATE {0} SET FHA_CAMBIO = '{1}', ComprobanteBookId = @ComprobanteBookId, ComprobanteId = @ComprobanteId, Direction = @Direction, QRCode = @QRCode WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction; select num_doc from {0} WHERE ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction", HeaderTableName, Format(Now, "MM/dd/yyyy HH:mm:ss"))

                    .Parameters.Add(New SqlClient.SqlParameter("@ComprobanteBookId", SqlDbType.Float, 50, "ComprobanteBookId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ComprobanteId", SqlDbType.Float, 50, "ComprobanteId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@Direction", SqlDbType.Float, 50, "Direction"))
                    .Parameters.Add(New SqlClient.SqlParameter("@QRCode", SqlDbType.VarBinary, Integer.MaxValue, "QRCode"))

                    .Parameters("@ComprobanteBookId").Value = QRCodeInfo.ComprobanteBookId
                    .Parameters("@ComprobanteId").Value = QRCodeInfo.ComprobanteId
                    .Parameters("@Direction").Value = QRCodeInfo.Direction
                    .Parameters("@QRCode").Value = QRCodeInfo.QRCode

                    ' When no row matches, the select returns no row, ExecuteScalar gives Nothing,
                    ' and CInt turns that into 0, so 0 means nothing was updated.
                    ResponseCode = CInt(.ExecuteScalar)
                End With

            Catch ex As Exception
                Dim GeneralException As String = String.Format("CLS_QRCodeDAO.Update: {0}", ex.Message)
                Console.WriteLine(GeneralException)
                Throw New Exception(GeneralException)
            Finally
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()
            End Try

            Return ResponseCode
        End Function

        ''' <summary>
        ''' Maps one header table row to a CLS_QRCodeInfo. A DBNull column leaves the matching
        ''' property at its default, and the stored Direction integer is cast to the eCFDDirection
        ''' enum.
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_QRCodeInfo
            Try
                Dim QRCodeInfo As New CLS_QRCodeInfo
                If Not IsDBNull(Row("num_doc")) Then QRCodeInfo.Id = CInt(Row("num_doc"))
                If Not IsDBNull(Row("ComprobanteBookId")) Then QRCodeInfo.ComprobanteBookId = CInt(Row("ComprobanteBookId"))
                If Not IsDBNull(Row("ComprobanteId")) Then QRCodeInfo.ComprobanteId = CInt(Row("ComprobanteId"))
                If Not IsDBNull(Row("Direction")) Then QRCodeInfo.Direction = CType(CInt(Row("Direction")), CLS_ComprobanteInfo.eCFDDirection)
                ' The QRCode column is read as a raw byte array; this is the column that
                ' AlterTableFieldQRCode adds with type image.
                If Not IsDBNull(Row("QRCode")) Then QRCodeInfo.QRCode = DirectCast(Row("QRCode"), Byte())

                Return QRCodeInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads the QR row with the given folio (num_doc), or returns Nothing when no row has it.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_QRCodeInfo
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim strSQL As String = String.Format("select * from {0} where {1}={2};", HeaderTableName, "num_doc", Id)
                ' The table name comes from Me.ConnectionString through CLS_MAESTRA, but the query
                ' itself runs on the global system connection string.
                Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(strSQL, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Dim Response As CLS_QRCodeInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim QRCodeRow As DataRow = dt.Rows(0)
                    ' num_doc is matched by value, and only the first returned row is mapped.
                    Response = GetEntityObject(QRCodeRow)
                End If

                Return Response
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads the QR row for one comprobante, book and direction, or returns Nothing when none
        ''' exists; if several match, the first returned row wins.
        ''' </summary>
        Public Function GetEntityObject(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Direction As CLS_ComprobanteInfo.eCFDDirection) As CLS_QRCodeInfo
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim strSQL As String = String.Format("select * from {0} where {1}={2} and {3}={4} and {5}={6};", HeaderTableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", Direction)
                Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(strSQL, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Dim Response As CLS_QRCodeInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim QRCodeRow As DataRow = dt.Rows(0)
                    Response = GetEntityObject(QRCodeRow)
                End If

                Return Response
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Reports whether a QR row exists for the comprobante, book and direction, with Direction
        ''' passed as its integer value.
        ''' </summary>
        Public Function QRCodeExists(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Direction As Integer) As Boolean
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim SQLCMDQRCodeExists As String = String.Format("if exists(select num_doc from {0} where {1}={2} and {3}={4} and {5}={6}) select 1; else select 0;", HeaderTableName, "ComprobanteId", ComprobanteId, "ComprobanteBookId", ComprobanteBookId, "Direction", Direction)
                Dim ResponseCode As Integer
                ResponseCode = CInt(SqlHelper.ExecuteScalar(SQLCMDQRCodeExists, Me.ConnectionString))

                ' Only a scalar of exactly 1 counts as existing; the batch returns 0 otherwise.
                If ResponseCode = 1 Then Return True
                Return False

            Catch ex As Exception
                Dim GeneralException As String = String.Format("CLS_QRCodeDAO.QRCodeExists: {0}", ex.Message)
                Console.WriteLine(GeneralException)
                Throw New Exception(GeneralException)

            End Try

        End Function

        ''' <summary>
        ''' Adds a QRCode column of type image to the header table when INFORMATION_SCHEMA shows
        ''' none, so repeat calls change nothing once the column is there.
        ''' </summary>
        Public Sub AlterTableFieldQRCode()
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                ' table_name is compared with the bare name from CLS_MAESTRA, without a schema, so
                ' a table of the same name in another schema also counts as having the column.
                Dim alterSQL As String = String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) begin      ALTER TABLE {0} ADD {1} image end", HeaderTableName, "QRCode")

                SqlHelper.ExecuteNonQuery(alterSQL, Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Creates the report procedure, or redefines it when it already exists, so its body always
        ''' selects from the header table resolved now. Returns True on success and throws
        ''' otherwise.
        ''' </summary>
        Public Function VerifyQRCodeProcedure() As Boolean
            Try
                Dim maestraDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = maestraDAO.GetHeaderTableName(BookName)
                Dim FunctionExists As String = ""
                ' The existence check picks the verb, which lets the same generated script run
                ' both the first time and on every later call.
                If SqlHelper.StoreProcedureExists(SPComprobanteQRCode) Then
                    FunctionExists = "ALTER"
                Else
                    FunctionExists = "CREATE"
                End If
                Dim sbSQL As New System.Text.StringBuilder
                With sbSQL
                    .AppendLine(String.Format("{0} PROCEDURE [dbo].[{1}]", FunctionExists, SPComprobanteQRCode))
                    ' The procedure's three int parameters are the same key that QRCodeExists and
                    ' GetEntityObject use to find a comprobante's QR row.
                    .AppendLine("@ComprobanteId int, @ComprobanteBookId int, @Direction int" & vbTab)
                    .AppendLine("AS")
                    .AppendLine("BEGIN")
                    .AppendLine("SET NOCOUNT ON;")
                    .AppendLine("")
                    .AppendLine(String.Format("select ComprobanteId, ComprobanteBookId, Direction, QRCode from {0}", HeaderTableName))
                    .AppendLine("where ComprobanteId = @ComprobanteId and ComprobanteBookId = @ComprobanteBookId and Direction = @Direction;")
                    .AppendLine("End")
                End With

                ' The procedure is created on the global system connection string, not on
                ' Me.ConnectionString.
                SQLDisconectedSchema.ExecuteNonQuery(sbSQL.ToString, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Return True

            Catch ex As Exception
                Dim GeneralException As String = String.Format("CLS_QRCodeDAO.VerifyQRCodeProcedure: {0}", ex.Message)
                Console.WriteLine(GeneralException)
                Throw New Exception(GeneralException)

            End Try

        End Function

    End Class

End Namespace
