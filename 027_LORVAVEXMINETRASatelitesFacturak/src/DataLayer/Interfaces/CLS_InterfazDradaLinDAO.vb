' Reads the name of a stored procedure from the first row of the table behind the
' InterfazDradaLinCfg book and runs that procedure on the instance connection. Start, end or
' failure of the run is reported through MOD_Interfase.SetNewMensaje. GetDocumentId resolves the
' same book and returns the scalar of one batch that selects the highest <table>_ID and adds a
' TRX_BITACORA log row. Both methods throw when the book resolves to an empty table name.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces


''' <summary>
''' Runs the stored procedure named in the first row of the "InterfazDradaLinCfg" configuration
''' book.
''' </summary>
Public Class CLS_InterfazDradaLinDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ''' <summary>
    ''' Book name handed to GetHeaderTableName, which turns it into the real configuration table
    ''' name used in the queries below.
    ''' </summary>
    Public Const BookName As String = "InterfazDradaLinCfg"
    Public Sub ImportDocuments()
        Try
            ' When gSystemConfig is Nothing the method returns without doing anything, without a
            ' message and without an error.
            If Not gSystemConfig Is Nothing Then
                Dim ConfigBookName As String
                Dim InterfazConfigDt As DataTable
                Dim StoreProcToExecute As String

                ' The book name is resolved and the configuration table is read on
                ' SystemConnectionString. The procedure itself runs on Me.ConnectionString.
                ConfigBookName = (New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(ConfigBookName) Then
                    ' Only the first returned row is used, and its STORE_PROC_PATH column names
                    ' the procedure to run.
                    InterfazConfigDt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 * FROM {0}", ConfigBookName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If Not InterfazConfigDt Is Nothing AndAlso InterfazConfigDt.Rows.Count > 0 Then
                        ' Failures from here on are only reported through SetNewMensaje and are
                        ' not rethrown, so the caller cannot tell them from success. These include
                        ' a missing STORE_PROC_PATH column, a connection failure, a procedure
                        ' error or a timeout.
                        Try
                            StoreProcToExecute = InterfazConfigDt.Rows(0)("STORE_PROC_PATH").ToString.Trim

                            MOD_Interfase.SetNewMensaje("Iniciando Proceso..." & Now.ToShortTimeString & vbCrLf)
                            Using sqlc As New System.Data.SqlClient.SqlConnection(Me.ConnectionString)
                                ' Because CommandType is StoredProcedure, STORE_PROC_PATH must be
                                ' a procedure name (it may be schema-qualified). No parameters are
                                ' added.
                                Using sqlCMD As New System.Data.SqlClient.SqlCommand(StoreProcToExecute, sqlc)
                                    sqlc.Open()
                                    sqlCMD.CommandType = CommandType.StoredProcedure
                                    ' 360 seconds, which is six minutes. A longer run raises a
                                    ' SqlClient timeout that lands in the inner Catch.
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
                        ' wraps it with the import prefix.
                        Throw New Exception("No Existe Una Configuracion de la Interfase por lo cual no se puede cargar los Archivos")
                    End If
                Else
                    Throw New Exception("El Libro de la Configuracion de la Interfase No Existe")
                End If
            End If
        Catch ex As Exception
            ' Every exception, including the two thrown above, is replaced by a new one that
            ' carries only the prefixed message.
            Throw New Exception(String.Format("Error al Intentar Importar Documentos = {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup and log insert as the MsDynamicsGP class, but against the "InterfazDradaLinCfg"
    ''' header table.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        ' Result is only left unassigned on paths that throw, so the function either returns the
        ' converted scalar or fails.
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
                sql_OS.AppendLine("((SELECT ID FROM CONFIGBOOK WHERE BOOKNAME='" & tableName & "'),'USR',GETDATE(),'',-1,'TRXN',(SELECT MAX(" & tableName & "_ID) AS MAX_ID FROM  " & tableName & "))")

                ' ExecuteScalar's result is converted with CInt, so a value that is not numeric
                ' raises an error that ends in the Catch below.
                Result = CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql_OS.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("El objeto {0} no Existe", BookName))
            End If
        Catch ex As Exception
            ' The message is written to the console, then rethrown as a new exception with the
            ' same text.
            Dim errorMsg As String = String.Format("Error al Obtener el Id del Ultimo Documento = {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try

        'Return Value
        Return Result
    End Function

End Class

End Namespace
