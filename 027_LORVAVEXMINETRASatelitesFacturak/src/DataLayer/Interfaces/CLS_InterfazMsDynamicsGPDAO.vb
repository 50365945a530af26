' Copies a received voucher into the POPSTAGETRX staging table on a server whose address and
' credentials come from the "Conexion Servidor" configuration book. Both insert methods take that
' row from GetRegistroConfiguracion and verify the connection with it. They then overwrite the
' process-wide PROCNASA.GLOBAL.CONFIG server, user, password and database, run the insert against
' SystemConnectionString, and put the saved values back in a Finally. The order matters: values
' are saved before they are replaced and restored after the insert. GetDocumentId resolves the
' same book and returns the scalar of a batch that reads the highest id and logs a TRX_BITACORA
' row.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient
Namespace DataLayer.Interfaces
Public Class CLS_InterfazMsDynamicsGPDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book whose table holds the SRV_* and CLT_* connection columns read by
    ''' GetRegistroConfiguracion and the insert methods.
    ''' </summary>
    Public Const BookName As String = "Conexion Servidor"

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string. Each single quote is then doubled so
    ''' the text can sit inside a quoted SQL literal, so a'b becomes a''b.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the value of ExecuteNonQuery for the insert. MetodoPago and FormaPago come from the
    ''' operation, and every other column comes from the voucher.
    ''' </summary>
    Public Function Guardar_MsDynamicsGP_CLT(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        ' Read outside any Try, so a configuration failure reaches the caller with
        ' GetRegistroConfiguracion's own message, and the global settings are still untouched.
        Dim oConfigDt As DataTable = GetRegistroConfiguracion()

        ' Saved before anything changes, so the Finally can return the global settings to these
        ' exact values.
        Dim ServerBackup As String = PROCNASA.GLOBAL.CONFIG.Server
        Dim UserBackup As String = PROCNASA.GLOBAL.CONFIG.Username
        Dim PassBackup As String = PROCNASA.GLOBAL.CONFIG.PassConnectionString
        Dim DbSystemBACKUP As String = PROCNASA.GLOBAL.CONFIG.DbSystem
        ' Only row 0 is used. If the table is empty, Rows(0) throws before the global settings
        ' change.
        Dim MyServer As String = oConfigDt.Rows(0).Item("SRV_SERVER").ToString.Trim
        Dim MyDbSystem As String = oConfigDt.Rows(0).Item("SRV_DBSYSTEM").ToString.Trim
        Dim MyUser As String = oConfigDt.Rows(0).Item("SRV_USER").ToString.Trim
        Dim MyPassword As String = oConfigDt.Rows(0).Item("SRV_PASSWORD").ToString.Trim
        ' Checked with the configured values before any SQL is built and before the global
        ' settings are touched; a failed check throws outside the Try.
        If PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(MyServer, MyUser, MyPassword, MyDbSystem) Then
            ' Overwrites the global connection settings with the configured server for the insert.
            PROCNASA.GLOBAL.CONFIG.Server = MyServer.Trim
            PROCNASA.GLOBAL.CONFIG.Username = MyUser.Trim
            PROCNASA.GLOBAL.CONFIG.PassConnectionString = MyPassword.Trim
            PROCNASA.GLOBAL.CONFIG.DbSystem = MyDbSystem.Trim

            Try

                'Assign Params Values
                Dim GenericSQLOperationParams As String =
                    "INSERT INTO POPSTAGETRX " &
                    "(GP_FISCALREF,GP_VENDORNAME,GP_VENDORTIPO,GP_FECHA,GP_AMOUNT,GP_VATAMNT,GP_UUID,GP_RFCPROVEEDOR,GP_NOMBRE,GP_CLIENTID,GP_CUSTNMBR,GP_ORIGLNAME," &
                    "GP_STTSFCTN,GP_VEATAMNT, GP_CURNCYID, GP_METHODOPAGO, GP_NOCUENTA,TRYINGAGAIN,PROCESSEDDATE) VALUES ('" &
                    SqlText(ComprobanteInfo.FolioNumber) & "','" &
                    SqlText(ComprobanteInfo.FolioSeries) & "','" &
                    SqlText(ComprobanteInfo.FolioSeries.Trim + ComprobanteInfo.FolioNumber.Trim) & "','" &
                    Format(ComprobanteInfo.FechaTimbrado.Date, "MM/dd/yyyy") & "','" &
                    SqlText(ComprobanteInfo.UUID) & "','" &
                    SqlText(ComprobanteInfo.EmisorRFC) & "','" & SqlText(ComprobanteInfo.EmisorName) & "','" & SqlText(ComprobanteInfo.ReceptorRfc) & "','" & SqlText(ComprobanteInfo.ReceptorName) & "','" &
                    ComprobanteInfo.Total.ToString & "','" &
                    SqlText(ComprobanteInfo.Moneda) & "','" & SqlText(GenericSQLOperation.MetodoPago) & "','" & SqlText(GenericSQLOperation.FormaPago) & "','" & Format(Now.Date, "MM/dd/yyyy") & "')"

                'Execute Operation
                Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(GenericSQLOperationParams.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Insert failures are written to the console and rethrown with a prefix. The
                ' Finally still restores the global settings first.
                Dim errorMsg As String = String.Format("Error al Importar el Comprobante = {0}", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            Finally
                ' Restores the values exactly as they were captured, on both the success path and
                ' the error path.
                PROCNASA.GLOBAL.CONFIG.Server = ServerBackup
                PROCNASA.GLOBAL.CONFIG.Username = UserBackup
                PROCNASA.GLOBAL.CONFIG.PassConnectionString = PassBackup
                PROCNASA.GLOBAL.CONFIG.DbSystem = DbSystemBACKUP
            End Try
        Else
            ' A failed verification throws before any global setting has been changed.
            Throw New Exception("La Conexion Actual No Existe")
        End If
    End Function
    ''' <summary>
    ''' Same insert as Guardar_MsDynamicsGP_CLT, except that it adds the fixed values '1' and '0'
    ''' before the processed date.
    ''' </summary>
    Public Function Guardar_MsDynamicsGP_PRO(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        'Saving ConnectionString Backup
        Dim oConfigDt As DataTable = GetRegistroConfiguracion()

        ' Follows the same save, verify, replace and restore sequence as Guardar_MsDynamicsGP_CLT.
        Dim ServerBackup As String = PROCNASA.GLOBAL.CONFIG.Server
        Dim UserBackup As String = PROCNASA.GLOBAL.CONFIG.Username
        Dim PassBackup As String = PROCNASA.GLOBAL.CONFIG.PassConnectionString
        Dim DbSystemBACKUP As String = PROCNASA.GLOBAL.CONFIG.DbSystem
        Dim MyServer As String = oConfigDt.Rows(0).Item("SRV_SERVER").ToString.Trim
        Dim MyDbSystem As String = oConfigDt.Rows(0).Item("SRV_DBSYSTEM").ToString.Trim
        Dim MyUser As String = oConfigDt.Rows(0).Item("SRV_USER").ToString.Trim
        Dim MyPassword As String = oConfigDt.Rows(0).Item("SRV_PASSWORD").ToString.Trim


        ' The global settings are assigned only once this check has passed, and the Finally
        ' below restores them.
        If PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(MyServer, MyUser, MyPassword, MyDbSystem) Then
            'Assinging new Parameters
            PROCNASA.GLOBAL.CONFIG.Server = MyServer.Trim
            PROCNASA.GLOBAL.CONFIG.Username = MyUser.Trim
            PROCNASA.GLOBAL.CONFIG.PassConnectionString = MyPassword.Trim
            PROCNASA.GLOBAL.CONFIG.DbSystem = MyDbSystem.Trim

            Try
                'Assign Params Values
                Dim GenericSQLOperationParams As String =
    "INSERT INTO POPSTAGETRX " &
    "(GP_FISCALREF,GP_VENDORNAME,GP_VENDORTIPO,GP_FECHA,GP_AMOUNT,GP_VATAMNT,GP_UUID,GP_RFCPROVEEDOR,GP_NOMBRE,GP_CLIENTID,GP_CUSTNMBR,GP_ORIGLNAME," &
    "GP_STTSFCTN,GP_VEATAMNT, GP_CURNCYID, GP_METHODOPAGO, GP_NOCUENTA,TRYINGAGAIN,PROCESSEDDATE) VALUES ('" &
    SqlText(ComprobanteInfo.FolioNumber) & "','" &
    SqlText(ComprobanteInfo.FolioSeries) & "','" &
    SqlText(ComprobanteInfo.FolioSeries.Trim + ComprobanteInfo.FolioNumber.Trim) & "','" &
    Format(ComprobanteInfo.FechaTimbrado.Date, "MM/dd/yyyy") & "','" &
    SqlText(ComprobanteInfo.UUID) & "','" &
    SqlText(ComprobanteInfo.EmisorRFC) & "','" & SqlText(ComprobanteInfo.EmisorName) & "','" & SqlText(ComprobanteInfo.ReceptorRfc) & "','" & SqlText(ComprobanteInfo.ReceptorName) & "','" &
    ComprobanteInfo.Total.ToString & "','" &
    SqlText(ComprobanteInfo.Moneda) & "','" & SqlText(GenericSQLOperation.MetodoPago) & "','" & SqlText(GenericSQLOperation.FormaPago) & "','" &
    "1" & "','" & "0" & "','" & Format(Now.Date, "MM/dd/yyyy") & "')"

                'Execute Operation
                Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(GenericSQLOperationParams.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Same error handling as the CLT insert: console output, then a new exception with
                ' the prefixed message.
                Dim errorMsg As String = String.Format("Error al Importar el Comprobante = {0}", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            Finally
                'Restoring ConnectionString Backup
                PROCNASA.GLOBAL.CONFIG.Server = ServerBackup.Trim
                ' Unlike the CLT method, the restored values are trimmed, so leading or trailing
                ' spaces in the original settings are not put back.
                PROCNASA.GLOBAL.CONFIG.Username = UserBackup.Trim
                PROCNASA.GLOBAL.CONFIG.PassConnectionString = PassBackup.Trim
                PROCNASA.GLOBAL.CONFIG.DbSystem = DbSystemBACKUP.Trim
            End Try
        Else
            ' The global settings are untouched when this is thrown.
            Throw New Exception("La Conexion Actual No Existe")
        End If
    End Function

    ''' <summary>
    ''' Resolves the book on Me.ConnectionString and returns CInt of the batch's scalar, which is
    ''' the MAX_ID selected first.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim Result As Integer

        Try
            Dim tableName As String
            Dim ConfigBookAdapter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            tableName = ConfigBookAdapter.GetHeaderTableName(BookName)

            ' A Nothing or empty table name throws, and the Catch below wraps it with the
            ' document-id prefix.
            If Not String.IsNullOrEmpty(tableName) Then
                'Getting Sql Document
                Dim sql_OS As New Text.StringBuilder

                sql_OS.AppendLine(String.Format("SELECT  MAX({0}_ID) AS MAX_ID FROM {0}", tableName))
                sql_OS.AppendLine("GO")
                sql_OS.AppendLine("INSERT INTO TRX_BITACORA (BTC_CATALOGO_ID,BTC_CREATEBY,BTC_CREATEON,BTC_DESCRIPCION,BTC_TIPO,BTC_REFTYPE,BTC_DOCUMENT_ID) VALUES ")
                ' The log row looks up its catalog id by BOOKNAME equal to the table name and
                ' stores BTC_TIPO -1 and BTC_REFTYPE 'TRXN'. BTC_DOCUMENT_ID is taken from
                ' MAX(<table>_ID) of the same table.
                sql_OS.AppendLine("((SELECT ID FROM CONFIGBOOK WHERE BOOKNAME='" & tableName & "'),'USR',GETDATE(),'',-1,'TRXN',(SELECT MAX(" & tableName & "_ID) AS MAX_ID FROM  " & tableName & "))")

                Result = CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql_OS.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("El objeto {0} no Existe", BookName))
            End If
        Catch ex As Exception
            ' The message is printed to the console and rethrown as a new exception.
            Dim errorMsg As String = String.Format("Error al Obtener el Id del Ultimo Documento = {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try

        'Return Value
        Return Result
    End Function

    ''' <summary>
    ''' Returns the whole configuration table. The insert methods read row 0 of it. &lt;table&gt;_ID
    ''' is part of the GROUP BY, so each group holds one row and the unnamed first column equals
    ''' that row's own id.
    ''' </summary>
    Public Function GetRegistroConfiguracion() As DataTable
        Dim Result As DataTable
        Try
            Dim tableName As String
            Dim ConfigBookAdapter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            tableName = ConfigBookAdapter.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(tableName) Then
                'Getting Sql Document
                Dim sql_OS As New Text.StringBuilder

                sql_OS.AppendLine(String.Format("SELECT  MIN({0}_ID), * FROM {0} GROUP BY SRV_SERVER, SRV_USER, SRV_PASSWORD, SRV_DBSYSTEM, CLT_SERVER, CLT_USER, CLT_PASSWORD, CLT_DBSYSTEM, {0}_ID; ", tableName))
                ' Runs on SystemConnectionString, even though the table name was resolved on
                ' Me.ConnectionString.
                Result = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql_OS.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                Throw New Exception(String.Format("El objeto {0} no Existe", BookName))
            End If
        Catch ex As Exception
            ' Uses the same error text as GetDocumentId, so a logged message does not show which
            ' of the two methods failed.
            Dim errorMsg As String = String.Format("Error al Obtener el Id del Ultimo Documento = {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try

        'Return Value
        Return Result
    End Function

End Class
End Namespace
