' Makes sure two scalar SQL functions exist in the database by building CREATE or ALTER scripts
' and running them on ConnectionString. It also passes temporary UUID table work to the data layer
' inside the caller's transaction. VerifyDefaultFunctions asks VerifyIfFuncionExist once per
' function to pick the verb, so it can be called again without failing on objects that already
' exist.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Namespace BusinessLayer
Partial Public Class CLS_gMaestraBAL


    Public Overridable Sub VerifyDefaultFunctions()

        Dim Builder As New System.Text.StringBuilder, NombreFuncion As String, Actualiza As String

        NombreFuncion = "FN_GETMONTH_NUMNAME"
        ' Choosing ALTER for an existing function keeps the call repeatable, since CREATE on an
        ' existing name raises an error.
        Actualiza = If(VerifyIfFuncionExist(NombreFuncion), "ALTER", "CREATE")
        Builder.AppendLine(String.Format("{0} FUNCTION {1}(@MM NVARCHAR(20))", Actualiza, NombreFuncion))
        Builder.AppendLine("RETURNS NVARCHAR(20)")
        Builder.AppendLine("AS")
        Builder.AppendLine("BEGIN")
        ' UPPER makes month names case-insensitive: 'marzo' or '3' both give '03-Marzo'. A
        ' zero-padded '03' or any other text falls to '99-INDEFINIDO'.
        Builder.AppendLine("RETURN CASE UPPER(@MM) WHEN 'ENERO' Then '01-Enero' WHEN 'FEBRERO' THEN '02-Febrero' WHEN 'MARZO' THEN '03-Marzo' WHEN 'ABRIL' THEN '04-Abril' 
						    WHEN 'MAYO' THEN '05-Mayo' WHEN 'JUNIO' THEN '06-Junio' WHEN 'JULIO' THEN '07-Julio' WHEN 'AGOSTO' THEN '08-Agosto' 
						    WHEN 'SEPTIEMBRE' THEN '09-Septiembre' WHEN 'OCTUBRE' THEN '10-Octubre' WHEN 'NOVIEMBRE' THEN '11-Noviembre' WHEN 'DICIEMBRE' THEN '12-Diciembre'
						    WHEN '1' Then '01-Enero' WHEN '2' THEN '02-Febrero' WHEN '3' THEN '03-Marzo' WHEN '4' THEN '04-Abril' 
						    WHEN '5' THEN '05-Mayo' WHEN '6' THEN '06-Junio' WHEN '7' THEN '07-Julio' WHEN '8' THEN '08-Agosto' 
						    WHEN '9' THEN '09-Septiembre' WHEN '10' THEN '10-Octubre' WHEN '11' THEN '11-Noviembre' WHEN '12' THEN '12-Diciembre' 
						    ELSE '99-INDEFINIDO' END")
        Builder.AppendLine("END")
        SqlHelper.ExecuteNonQuery(Builder.ToString(), ConnectionString)

        ' A fresh builder keeps the first function's script out of the second batch.
        Builder = New System.Text.StringBuilder
        NombreFuncion = "FN_GETVALUECONVERTED"
        Actualiza = If(VerifyIfFuncionExist(NombreFuncion), "ALTER", "CREATE")
        Builder.AppendLine(String.Format("{0} FUNCTION {1}(@ORIGEN NVARCHAR(20), @TIPO NVARCHAR(20), @MONEDA NVARCHAR(10), @TIPOCAMBIO FLOAT, @VALOR FLOAT )", Actualiza, NombreFuncion))
        Builder.AppendLine("RETURNS FLOAT")
        Builder.AppendLine("AS")
        Builder.AppendLine("BEGIN")
        ' Worked example: origin 'Clientes', type 'Egreso', currency 'USD', rate 17.5, value 100
        ' gives 100 * -1 * 17.5 = -1750. A null value yields 0. A null or zero rate, or currency
        ' 'MXN' or 'PESOS', leaves the rate factor at 1.
        Builder.AppendLine("    RETURN ISNULL(@VALOR, 0) * CASE WHEN (@ORIGEN = 'Proveedores' AND @TIPO = 'Ingreso') OR 
                                                                     (@ORIGEN = 'Clientes' AND @TIPO = 'Egreso') OR 
                                                                     (@ORIGEN = 'Recibos de Nómina' AND @TIPO = 'Egreso') 
                                                                     THEN (-1) ELSE 1 END
                                                         * CASE WHEN ISNULL(@TIPOCAMBIO, 0) > 0 AND @MONEDA NOT IN ('MXN', 'PESOS') 
                                                                     THEN @TIPOCAMBIO ELSE 1 END ")
        Builder.AppendLine("END")
        SqlHelper.ExecuteNonQuery(Builder.ToString(), ConnectionString)

    End Sub
    Private Function VerifyIfFuncionExist(FunctionName As String) As Boolean
        Try
            Dim Builder As New System.Text.StringBuilder, Existe As Boolean

            With Builder
                ' Apostrophes are doubled so the name stays inside the SQL string literal.
                .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(FunctionName, "'", "''") & "') BEGIN")
                .AppendLine("SELECT 1")
                .AppendLine("END")
                .AppendLine("ELSE BEGIN")
                .AppendLine("SELECT 0")
                .AppendLine("END")
            End With

            ' The batch returns 1 or 0, and CBool turns that into True or False.
            Existe = CBool(SqlHelper.ExecuteScalar(Builder.ToString(), ConnectionString))

            Return Existe

        Catch ex As Exception
            ' Only the message carries into the new exception, so the original type and stack
            ' trace are lost.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each of the three transaction methods creates a new CLS_gMaestraDAL and hands it the
    ''' caller's transaction. The DAL call therefore commits or rolls back with the rest of the
    ''' caller's work, and errors come back prefixed with a label.
    ''' </summary>
    Public Sub CreateTableUUIDS_TMP(ByRef transacConnection As SqlTransaction)
        Try
            Dim dalMaestra As New CLS_gMaestraDAL
            dalMaestra.CreateTableUUIDS_TMP(transacConnection)
        Catch ex As Exception
            Throw New Exception(String.Format("CreateTableUUIDS_TMP: {0}", ex.Message))
        End Try
    End Sub
    Public Sub DROPTableUUIDS_TMP(ByRef transacConnection As SqlTransaction)
        Try
            Dim dalMaestra As New CLS_gMaestraDAL
            dalMaestra.DROPTableUUIDS_TMP(transacConnection)
        Catch ex As Exception
            Throw New Exception(String.Format("DROPTableUUIDS_TMP: {0}", ex.Message))
        End Try
    End Sub
    Public Sub ExecDeleteUUIDs(ByRef transacConnection As SqlTransaction)
        Try
            Dim dalMaestra As New CLS_gMaestraDAL
            dalMaestra.ExecDeleteUUIDs(transacConnection)
        Catch ex As Exception
            ' Errors from this method carry the prefix 'CreateScriptsDeleteUUIDs', so search logs
            ' for that label.
            Throw New Exception(String.Format("CreateScriptsDeleteUUIDs: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
