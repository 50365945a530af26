' Two near-identical classes serve postal code catalogs: CLS_CFDICodigoPostal2DAL works on
' SAT_CODIGOPOSTAL2 and CLS_CFDICodigoPostalDAL on SAT_CODIGOPOSTAL. Each holds its own name in
' _Bloq as table, lock and audit key. In both, the constructor takes the global system connection
' string when one is configured. VerifyData sends the caller's rows and the lock and audit
' procedures for the whole catalog as one batch, and GetCatalogo reads the table ordered by
' cb_clave. The classes share no state, so each one's ConnectionString must be set separately.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    Public Class CLS_CFDICodigoPostal2DAL

        'Declaraciones Locales
        Private _Bloq As String = "SAT_CODIGOPOSTAL2"

        ''' <summary>
        ''' ConnectionString remains Nothing unless a global configuration with a non-empty system
        ''' connection string exists.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        'Propiedades
        Private _ConnStr As String
        Public Property ConnectionString() As String
            Get
                Return _ConnStr
            End Get

            Set(value As String)
                _ConnStr = value
            End Set
        End Property

        ''' <summary>
        ''' Single quotes are doubled for use inside '...' literals; Nothing and DBNull yield an
        ''' empty string.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Each row needs columns 0 to 3, which follow the user's initials into
        ''' sp_blk_datos_insert, while column 0 alone is written to the temporary table. One
        ''' ExecuteNonQuery call sends everything, and True is returned whenever it returns, even
        ''' for a null or empty table whose batch is empty.
        ''' </summary>
        Public Function VerifyData(TablaCodigoPostal2 As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaCodigoPostal2 Is Nothing Then
                If TablaCodigoPostal2.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaCodigoPostal2.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}', '{3}', '{4}' ", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1)), SqlText(ItemRow(2)), SqlText(ItemRow(3))))
                    Next

                    ' Appended once after the loop: the SAT_CODIGOPOSTAL2 rows are removed from
                    ' Bloqueo_Datos, then the lock, lock-data and audit procedures run.
                    querySB.AppendLine(String.Format("DELETE FROM Bloqueo_Datos WHERE Bloqueo = '{0}'", _Bloq))
                    querySB.AppendLine("EXEC sp_bloqueo_insert 0, 'BLOQUEOS'")
                    querySB.AppendLine(String.Format("EXEC sp_bloqueo_datos_insert '{0}'", _Bloq))
                    querySB.AppendLine(String.Format("EXEC sp_aud_auditoria '{0}' ", _Bloq))
                End If
            End If
            SqlHelper.ExecuteNonQuery(querySB.ToString, ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Yields select * from SAT_CODIGOPOSTAL2 order by cb_clave.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim query As String = "select * from {0} order by {1}"
            'Comodin CodBloqueo, FieldOrder

            query = String.Format(query, _Bloq, "cb_clave")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

    End Class

    'Codigo Postal Antiguo
    Public Class CLS_CFDICodigoPostalDAL

        'Declaraciones Locales
        Private _Bloq As String = "SAT_CODIGOPOSTAL"

        ''' <summary>
        ''' Same rule as the class above: without a non-empty configured connection string, the
        ''' caller must set ConnectionString.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        'Propiedades
        Private _ConnStr As String
        Public Property ConnectionString() As String
            Get
                Return _ConnStr
            End Get

            Set(value As String)
                _ConnStr = value
            End Set
        End Property

        ''' <summary>
        ''' Applies the same quote doubling as the class above; it is a separate copy, so a change
        ''' here does not reach CLS_CFDICodigoPostal2DAL.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Uses the same row shape as above, at least four columns, but its temporary-table rows
        ''' and procedure arguments carry SAT_CODIGOPOSTAL rather than SAT_CODIGOPOSTAL2.
        ''' </summary>
        Public Function VerifyData(TablaCodigoPostal As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaCodigoPostal Is Nothing Then
                If TablaCodigoPostal.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaCodigoPostal.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}', '{3}', '{4}' ", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1)), SqlText(ItemRow(2)), SqlText(ItemRow(3))))
                    Next

                    ' The delete here only matches rows whose Bloqueo is SAT_CODIGOPOSTAL.
                    querySB.AppendLine(String.Format("DELETE FROM Bloqueo_Datos WHERE Bloqueo = '{0}'", _Bloq))
                    querySB.AppendLine("EXEC sp_bloqueo_insert 0, 'BLOQUEOS'")
                    querySB.AppendLine(String.Format("EXEC sp_bloqueo_datos_insert '{0}'", _Bloq))
                    querySB.AppendLine(String.Format("EXEC sp_aud_auditoria '{0}' ", _Bloq))
                End If
            End If
            ' Sends the batch in one call and reports True whenever that call returns.
            SqlHelper.ExecuteNonQuery(querySB.ToString, ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Yields select * from SAT_CODIGOPOSTAL order by cb_clave.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim query As String = "select * from {0} order by {1}"
            'Comodin CodBloqueo, FieldOrder

            query = String.Format(query, _Bloq, "cb_clave")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

    End Class
End Namespace
