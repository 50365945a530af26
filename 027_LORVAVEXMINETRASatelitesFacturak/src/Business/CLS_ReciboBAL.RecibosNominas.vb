' Wraps the data layer for receipt queries and UUID-based XML lookups, and maintains a database
' function. Each public Get method forwards its arguments unchanged to db and rethrows any failure
' as a new Exception prefixed "Error Recuperando Datos:". VerifyDefaultFunctions first calls
' ProcedureExists to decide whether to emit a DROP. It then appends the CREATE script and sends
' the whole text in one call.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Mes is a String here, while the ByFechaPago variant takes an Integer month. GetCancelled is
    ''' passed as True unless the caller sets it.
    ''' </summary>
    Public Function GetRecibosNominas(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return db.GetRecibosNominas(Anio, Mes, GetCancelled)
        Catch ex As Exception
            ' Only the message text survives, with no InnerException, so callers cannot catch the
            ' original exception type or see its stack.
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Follows the same forward-and-wrap pattern as GetRecibosNominas, but the month is numeric.
    ''' </summary>
    Public Function GetRecibosNominasByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return db.GetRecibosNominasByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Mes defaults to an empty string and is forwarded as given, after GetCancelled in the
    ''' argument order.
    ''' </summary>
    Public Function GetRecibosNominasByNumEmpleadoAndRFC(Anio As Integer, NumEmpleado As String, RFC As String, Optional GetCancelled As Boolean = True, Optional Mes As String = "") As DataTable
        Try
            Return db.GetRecibosNominasByNumEmpleadoAndRFC(Anio, NumEmpleado, RFC, GetCancelled, Mes)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    Public Function GetRecibosNominasSAT(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return db.GetRecibosNominasSAT(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    Public Function GetRecibosNominasSATByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return db.GetRecibosNominasSATByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The UUIDs table is forwarded as is; its expected columns are defined by db, not checked
    ''' here.
    ''' </summary>
    Public Function GetXMLgMaestra(UUIDs As DataTable) As DataTable
        Try
            Return db.GetXMLgMaestra(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXMLgMaestraForKiosko(UUIDs As DataTable) As DataTable
        Try
            Return db.GetXMLgMaestraForKiosko(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXMLgMaestraSAT(UUIDs As DataTable) As DataTable
        Try
            Return db.GetXMLgMaestraSAT(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("Error Recuperando Datos: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns True when user_procedures has at least one object whose name equals procedureName in upper case.
    ''' Any error is rethrown with only its message.
    ''' </summary>
    Private Function ProcedureExists(procedureName As String) As Boolean
        Try
            ' The query is built line by line, and procedureName is placed as a literal inside
            ' UPPER('…'), so a name in any case matches the upper-cased object_name.
            Dim sql As New System.Text.StringBuilder
            sql.AppendLine("SELECT ")
            sql.AppendLine("    COUNT(*)>0 ")
            sql.AppendLine("FROM ")
            sql.AppendLine("    user_procedures ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("    object_name = UPPER('" & procedureName & "') ")

            ' COUNT(*)>0 comes back as a scalar that CBool converts. The query runs on
            ' bookConnectionString.
            Return CBool(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, bookConnectionString))

        Catch ex As Exception
            ' As in the Get methods, only the message is carried forward.
            Throw New Exception(ex.Message)
        End Try
    End Function


    Public Sub VerifyDefaultFunctions()


        ' The DROP and CREATE statements are collected into one text so they reach the database in
        ' a single ExecuteNonQuery.
        Dim sqlFinal As New System.Text.StringBuilder

        ' ProcedureExists compares against the upper-cased name, so this mixed-case name still finds the
        ' GETXMLGMAESTRA created below.
        If ProcedureExists("getXMLgMaestra") Then
            sqlFinal.AppendLine("DROP FUNCTION getXMLgMaestra;")
        Else
            ' When no function exists, only a blank line is added, so the script starts directly
            ' with CREATE OR REPLACE.
            sqlFinal.AppendLine("")
        End If

        ' The function takes a table of NUMBER(4) ids and declares a table of ids as its result.
        sqlFinal.AppendLine("CREATE OR REPLACE FUNCTION GETXMLGMAESTRA(")
        sqlFinal.AppendLine("    IN UUIDs TABLE ( ")
        sqlFinal.AppendLine("                  id NUMBER (4) ) ) ")
        sqlFinal.AppendLine("RETURN TABLE( ")
        sqlFinal.AppendLine("    id NUMBER(4) ")
        sqlFinal.AppendLine(") LANGUAGE SQLSCRIPT READS SQL DATA AS ")
        sqlFinal.AppendLine("BEGIN AUTOMATIC COMMIT ")
        ' Local variables for the function body are declared here, one per line, each ending with
        ' a semicolon.
        sqlFinal.AppendLine("   rfc_emisor NVARCHAR(30);  ")
        sqlFinal.AppendLine("   uuid_master NVARCHAR(100);  ")
        sqlFinal.AppendLine("   uuid_sat NVARCHAR(100);  ")
        sqlFinal.AppendLine("   uuid_original NVARCHAR(100);  ")
        sqlFinal.AppendLine("   uuid_padre NVARCHAR(100);  ")
        sqlFinal.AppendLine("   uuid_sustituido NVARCHAR (100);  ")
        sqlFinal.AppendLine("   uuid_nomina NVARCHAR(100);  ")
        sqlFinal.AppendLine("   id_subsidiaria NUMBER(38);  ")
        sqlFinal.AppendLine("   eTipoMaestro NVARCHAR(100);  ")
        sqlFinal.AppendLine("   eTipoOriginal NVARCHAR(100);  ")
        sqlFinal.AppendLine("   eExpDate NVARCHAR(100);  ")
        sqlFinal.AppendLine("   eFecha NVARCHAR(100);  ")
        sqlFinal.AppendLine("   codResp NVARCHAR(5);  ")
        sqlFinal.AppendLine("   folioError NVARCHAR(100);  ")

        ' This runs on ConnectionString. The method has no Try, so a database error reaches the
        ' caller with its original type.
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlFinal.ToString, ConnectionString)


    End Sub

End Class
End Namespace
