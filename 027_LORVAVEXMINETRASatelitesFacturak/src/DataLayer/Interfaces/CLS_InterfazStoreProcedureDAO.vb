' Reads a stored-procedure name from the first row of the table behind the InterfazStoreProcCfg
' book and runs it on the instance connection with a six-minute timeout. Start, end or failure is
' reported through MOD_Interfase.SetNewMensaje. GetDocumentId resolves the same book and returns
' the scalar of one batch that selects the highest <table>_ID and logs a TRX_BITACORA row. The
' book and configuration lookups use SystemConnectionString, and only the procedure runs on
' Me.ConnectionString.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces


Public Class CLS_InterfazStoreProcedureDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ''' <summary>
    ''' Book name resolved by GetHeaderTableName into the configuration table read by both methods.
    ''' </summary>
    Public Const BookName As String = "InterfazStoreProcCfg"
    Public Sub ImportDocuments()
        Try
            ' With gSystemConfig set to Nothing, the method returns without running anything or
            ' reporting anything.
            If Not gSystemConfig Is Nothing Then
                Dim ConfigBookName As String
                Dim InterfazConfigDt As DataTable
                Dim StoreProcToExecute As String

                ConfigBookName = (New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(ConfigBookName) Then
                    ' Only the first returned row is used, and its STORE_PROC_PATH column supplies
                    ' the procedure name.
                    InterfazConfigDt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 * FROM {0}", ConfigBookName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If Not InterfazConfigDt Is Nothing AndAlso InterfazConfigDt.Rows.Count > 0 Then
                        ' Errors inside this block are only passed to SetNewMensaje and not
                        ' rethrown, so a failed procedure run does not raise an exception to the
                        ' caller.
                        Try
                            StoreProcToExecute = InterfazConfigDt.Rows(0)("STORE_PROC_PATH").ToString.Trim

                            MOD_Interfase.SetNewMensaje("Iniciando Proceso..." & Now.ToShortTimeString & vbCrLf)
                            Using sqlc As New System.Data.SqlClient.SqlConnection(Me.ConnectionString)
                                ' Executed as a stored procedure with no parameters, so
                                ' STORE_PROC_PATH must hold just the procedure name.
                                Using sqlCMD As New System.Data.SqlClient.SqlCommand(StoreProcToExecute, sqlc)
                                    sqlc.Open()
                                    sqlCMD.CommandType = CommandType.StoredProcedure
                                    ' 360 seconds, which is six minutes. Longer runs raise a
                                    ' timeout that is handled by the inner Catch.
                                    sqlCMD.CommandTimeout = 360
                                    sqlCMD.ExecuteNonQuery()
                                    sqlc.Close()
                                End Using
                            End Using
                            MOD_Interfase.SetNewMensaje("Fin del Proceso..." & Now.ToShortTimeString & vbCrLf)
                        Catch ex As Exception
                            MOD_Interfase.SetNewMensaje("No se Puede Ejecutar el Proceso" & ex.Message)
                        End Try
                    Else
                        ' A Nothing or empty configuration table throws here, and the outer Catch
                        ' wraps it.
                        Throw New Exception("No Existe Una Configuracion de la Interfase por lo cual no se puede cargar los Archivos")
                    End If
                Else
                    Throw New Exception("El Libro de la Configuracion de la Interfase No Existe")
                End If
            End If
        Catch ex As Exception
            ' Every exception is replaced by a new one that carries only the prefixed message
            ' text.
            Throw New Exception(String.Format("Error al Intentar Importar Documentos = {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same as the other GetDocumentId methods but for the "InterfazStoreProcCfg" header table. The
    ''' book name is resolved on SystemConnectionString.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        ' Left unassigned only on paths that throw, so the caller gets the converted scalar or an
        ' exception.
        Dim Result As Integer

        Try
            Dim tableName As String
            Dim ConfigBookAdapter As New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            tableName = ConfigBookAdapter.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(tableName) Then
                'Getting Sql Document
                Dim sql_OS As New Text.StringBuilder

                sql_OS.AppendLine(String.Format("SELECT  MAX({0}_ID) AS MAX_ID FROM {0}", tableName))
                sql_OS.AppendLine("GO")
                sql_OS.AppendLine("INSERT INTO TRX_BITACORA (BTC_CATALOGO_ID,BTC_CREATEBY,BTC_CREATEON,BTC_DESCRIPCION,BTC_TIPO,BTC_REFTYPE,BTC_DOCUMENT_ID) VALUES ")
                ' The catalog id is looked up where BOOKNAME equals the resolved table name, not
                ' the InterfazStoreProcCfg constant.
                sql_OS.AppendLine("((SELECT ID FROM CONFIGBOOK WHERE BOOKNAME='" & tableName & "'),'USR',GETDATE(),'',-1,'TRXN',(SELECT MAX(" & tableName & "_ID) AS MAX_ID FROM  " & tableName & "))")
                Result = CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql_OS.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("El objeto {0} no Existe", BookName))
            End If
        Catch ex As Exception
            ' Written to the console and rethrown with the document-id prefix.
            Dim errorMsg As String = String.Format("Error al Obtener el Id del Ultimo Documento = {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try

        'Return Value
        Return Result
    End Function

End Class

End Namespace
