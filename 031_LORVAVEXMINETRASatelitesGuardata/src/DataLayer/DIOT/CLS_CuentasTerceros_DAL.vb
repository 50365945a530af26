' Reads and writes a table of third-party account numbers kept in the book named by BookName. The
' constructor takes the connection string from the global configuration and looks up the physical
' header table for that book. Every query runs against that table. Reads build SQL strings and
' turn rows into CLS_CuentasTerceros_Info through GetEntityObject(Row). Inserts and updates hand
' column lists to the book functions, while deletes only negate NUM_DOC, so every read that
' filters on NUM_DOC > 0 skips those rows. getCuentasTerceros joins the table with catalog books
' chosen by the origin text.
Option Strict Off
Option Explicit On


Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports System.Text

Namespace DataLayer.DIOT

    ''' <summary>
    ''' Every method depends on ConnectionString and HeaderTableName, so an instance built while the
    ''' configuration is missing has both unset and produces SQL with no table name.
    ''' </summary>
    Public Class CLS_CuentasTerceros_DAL

        Private m_ConnectionString As String
        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
            End Set
        End Property

        Public Const BookName As String = "gCuentasTerceros"
        ''' <summary>
        ''' This is a public field, so a caller can point the instance at another table after
        ''' construction. It stays an empty string when the constructor skips the lookup.
        ''' </summary>
        Public HeaderTableName As String = String.Empty

        Public Sub New()
            ' Both checks must pass before the master book is consulted. Otherwise nothing is
            ' assigned and the properties keep their defaults.
            If Not PROCNASA.GLOBAL.CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    Dim MaestraDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' These account codes use the "NNN.NN" form. The property getter hands out this same array
        ''' instance, so a caller that edits an element changes this object's list.
        ''' </summary>
        Private _CuentasTerceros As String() = {
            "118.00",
            "118.01",
            "118.02",
            "118.03",
            "118.04",
            "119.00",
            "119.01",
            "119.02",
            "119.03",
            "119.04",
            "207.00",
            "207.01",
            "207.02",
            "208.00",
            "208.01",
            "208.02",
            "209.00",
            "209.01",
            "209.02",
            "213.00",
            "213.01",
            "213.02",
            "213.03",
            "213.04",
            "213.05",
            "213.06",
            "213.07"
        }

        Public Property CuentasTerceros As String()
            Get
                Return _CuentasTerceros
            End Get
            Set(value As String())
                _CuentasTerceros = value
            End Set
        End Property

        ''' <summary>
        ''' This returns Nothing, not an empty table, when no live rows exist, so callers must test
        ''' for Nothing. The four columns match what GetEntityObject(Row) reads.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Try
                Dim sql As String = String.Format("SELECT {1}, {2}, {3}, {4} FROM {0} WHERE NUM_DOC > 0", HeaderTableName, "Num_Doc", "NumeroCuenta", "Descripcion", "Origen")

                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                Return If(dt IsNot Nothing AndAlso dt.Rows.Count > 0, dt, Nothing)
            Catch ex As Exception
                Dim msgExec As String = String.Format("CLS_CuentasTerceros_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msgExec)
                Throw New Exception(msgExec)
            End Try
        End Function

        ''' <summary>
        ''' It runs the same query as GetEntityObject() with the same Nothing-on-empty result. It
        ''' differs only in the prefix of the wrapped error message and in not writing to the
        ''' console.
        ''' </summary>
        Public Function SelectAll() As DataTable
            Try
                Dim sql As String = String.Format("SELECT {1}, {2}, {3}, {4} FROM {0} WHERE NUM_DOC > 0", HeaderTableName, "Num_Doc", "NumeroCuenta", "Descripcion", "Origen")

                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                Return If(dt IsNot Nothing AndAlso dt.Rows.Count > 0, dt, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("SelectAll: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' A Nothing row throws inside the Try, so the caller receives
        ''' "CLS_CuentasTerceros_DAL.GetEntityObject: No recibí los datos…". A DBNull column leaves
        ''' that property at its default. Option Strict Off lets each Object value convert
        ''' implicitly at run time, and a failed conversion is wrapped the same way.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As CLS_CuentasTerceros_Info
            Try

                If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

                Dim oInfo As New CLS_CuentasTerceros_Info
                If Not Row Is Nothing Then
                    With oInfo
                        If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
                        If Not IsDBNull(Row("NumeroCuenta")) Then .NumeroCuenta = Row("NumeroCuenta")
                        If Not IsDBNull(Row("Descripcion")) Then .Descripcion = Row("Descripcion")
                        If Not IsDBNull(Row("Origen")) Then .Origen = Row("Origen")
                    End With
                End If
                Return oInfo
            Catch ex As Exception
                Dim msgExec As String = String.Format("CLS_CuentasTerceros_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msgExec)
                Throw New Exception(msgExec)
            End Try
        End Function

        ''' <summary>
        ''' The extra NUM_DOC &gt; 0 condition means a soft-deleted or negative Id finds nothing. In
        ''' that case an empty new Info is returned, not Nothing, which differs from the
        ''' parameterless overload. SELECT * must include the four columns the row mapper reads.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_CuentasTerceros_Info
            Try
                Dim sql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)

                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                Dim oInfo As New CLS_CuentasTerceros_Info
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    oInfo = GetEntityObject(dt.Rows(0))
                End If
                Return oInfo
            Catch ex As Exception
                Dim msgExec As String = String.Format("CLS_CuentasTerceros_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msgExec)
                Throw New Exception(msgExec)
            End Try
        End Function

        ''' <summary>
        ''' Id is not sent, and the integer returned by InsertinBook is passed straight back to the
        ''' caller. A Nothing argument throws and is rewrapped with the Insert prefix.
        ''' </summary>
        Public Function Insert(CuentasTercerosInfo As CLS_CuentasTerceros_Info) As Integer
            Try
                If Not CuentasTercerosInfo Is Nothing Then
                    'Insertar los datos del encabezado
                    With CuentasTercerosInfo
                        Dim lstColumns As New List(Of CLS_FieldValues)
                        With CuentasTercerosInfo
                            lstColumns.Add(New CLS_FieldValues("NumeroCuenta", .NumeroCuenta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                            lstColumns.Add(New CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                            lstColumns.Add(New CLS_FieldValues("Origen", .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                        End With
                        Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lstColumns, Nothing, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If

            Catch ex As Exception
                Dim msgExec As String = String.Format("CLS_CuentasTerceros_DAL.Insert: {0}", ex.Message)
                Console.WriteLine(msgExec)
                Throw New Exception(msgExec)
            End Try
        End Function

        ''' <summary>
        ''' The record is chosen by CuentasTercerosInfo.Id, and the same three string columns are
        ''' written. Num_Doc itself is never changed here, so a soft-deleted row keeps its negative
        ''' number.
        ''' </summary>
        Public Function Update(CuentasTercerosInfo As CLS_CuentasTerceros_Info) As Integer
            Try
                If Not CuentasTercerosInfo Is Nothing Then
                    'Actualizar los datos del encabezado
                    With CuentasTercerosInfo
                        Dim lstColumns As New List(Of CLS_FieldValues)
                        With CuentasTercerosInfo
                            lstColumns.Add(New CLS_FieldValues("NumeroCuenta", .NumeroCuenta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                            lstColumns.Add(New CLS_FieldValues("Descripcion", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                            lstColumns.Add(New CLS_FieldValues("Origen", .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringType))
                        End With
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstColumns, Nothing, CuentasTercerosInfo.Id, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If

            Catch ex As Exception
                Dim msgExec As String = String.Format("CLS_CuentasTerceros_DAL.Update: {0}", ex.Message)
                Console.WriteLine(msgExec)
                Throw New Exception(msgExec)
            End Try
        End Function

        Public Function Delete(Id As Integer) As Integer
            Dim sql As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
            Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql, ConnectionString)
        End Function

        Public Function Delete(origen As String) As Integer
            ' Nothing becomes an empty string, and single quotes are doubled before the value goes
            ' into the literal. This negates NUM_DOC for every live row of that origin; rows
            ' already negative are left as they are.
            Dim sql As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE ORIGEN = '{1}' AND NUM_DOC > 0; SELECT @@RowCount ", HeaderTableName, If(origen, String.Empty).Replace("'", "''"))
            Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql, ConnectionString)
        End Function

        ''' <summary>
        ''' No return type is declared, so under Option Strict Off it returns Object, here the
        ''' DataTable from ExecuteDatatable. The origin is matched case-insensitively through
        ''' ToUpper, yet it is written into the WHERE clause exactly as passed. Any other origin
        ''' appends nothing, so an empty command text is executed.
        ''' </summary>
        Public Function getCuentasTerceros(origen As String)
            Try
                Dim MaestraDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim strSQL As New StringBuilder()

                '''''Evaluar si el origen es Contanet
                Select Case origen.ToUpper
                    Case "CONTANET"
                        ' Each account number is joined to the SAT catalog header by account
                        ' number, then to the grouping-code detail. In the result, Descripcion is
                        ' the SAT account name rather than this table's own Descripcion. The
                        ' grouping code is cast to FLOAT so the column is numeric.
                        strSQL.AppendLine(String.Format("SELECT CAST(ENC.CodigoAgrupSAT AS FLOAT) AS CodigoAgrupador, " +
                                                        "DET.NombreCuentaSAT AS Descripcion, " +
                                                        "ENC.NumCuenta AS NumeroCuenta FROM {0} CUENTA ", HeaderTableName))
                        strSQL.AppendLine(String.Format("INNER JOIN {0} ENC ON ENC.NUMCUENTA = CUENTA.NUMEROCUENTA", MaestraDAL.GetHeaderTableName("ContaNET_CatalogoSAT")))
                        strSQL.AppendLine(String.Format("INNER JOIN {0} DET ON DET.CodigoAgrupadorSAT = ENC.CodigoAgrupSAT", MaestraDAL.GetHeaderTableName("ContaNET_CodAgrupCuentasSAT")))
                        strSQL.AppendLine(String.Format("WHERE CUENTA.NUM_DOC > 0 AND CUENTA.ORIGEN = '{0}' ", origen))
                    Case "AUDITANET"
                        '''''Si Origen es Auditanet
                        strSQL.AppendLine("SELECT CAST(DET.CodAgrup AS FLOAT) AS CodigoAgrupador, DET.[Desc] AS Descripcion, DET.NUMCTA As NumeroCuenta ")

                        strSQL.AppendLine(String.Format("FROM {0} DET ", MaestraDAL.GetDetailTableName("Aud_CatalogoCuenta")))
                        ' Only the detail rows of one catalog document are joined. That document
                        ' is the first when sorted by ANIOSAT descending, then MESSAT descending.
                        strSQL.AppendLine(String.Format("INNER JOIN (SELECT TOP 1 NUM_DOC FROM {0} ORDER BY ANIOSAT DESC, MESSAT DESC) ENC ON ENC.NUM_DOC = DET.NUM_DOC", MaestraDAL.GetHeaderTableName("Aud_CatalogoCuenta")))

                        ' Catalog rows survive only if their NUMCTA is a live account of the
                        ' requested origin in this table.
                        strSQL.AppendLine(String.Format("INNER JOIN {0} CUENTA ON CUENTA.NUMEROCUENTA = DET.NUMCTA ", HeaderTableName))
                        strSQL.AppendLine(String.Format("WHERE CUENTA.NUM_DOC > 0 AND CUENTA.ORIGEN = '{0}' ", origen))

                End Select
                ' The complete SQL is written to the console before it runs, which shows the
                ' resolved table names.
                Console.WriteLine(strSQL.ToString())
                Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString)

            Catch ex As Exception

                ' Only the message text is kept in the new exception, prefixed with the method
                ' name. The original exception type is lost.
                Throw New Exception(String.Format("getCuentasTerceros : {0}", ex.Message))
            End Try
        End Function


    End Class

End Namespace
