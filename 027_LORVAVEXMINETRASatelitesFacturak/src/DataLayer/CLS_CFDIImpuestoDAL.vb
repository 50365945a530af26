' Keeps the SAT_IMPUESTO catalog in step: VerifyData sends the caller's rows plus the lock and
' audit procedures as one SQL batch, and GetCatalogo reads the table back sorted by cb_clave. Both
' use ConnectionString, which is taken from the global configuration when present.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    Public Class CLS_CFDIImpuestoDAL

        'Declaraciones Locales
        Private _Bloq As String = "SAT_IMPUESTO"

        ''' <summary>
        ''' Leaves ConnectionString Nothing when no non-empty system connection string is
        ''' configured.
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
        ''' Doubles single quotes so values stay inside their '...' literals; Nothing and DBNull
        ''' become empty text.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Rows need at least five columns, because columns 0 to 4 follow the user's initials into
        ''' sp_blk_datos_insert; column 0 alone feeds the temporary table. The whole batch runs in
        ''' one call, and the method returns True once that call completes.
        ''' </summary>
        Public Function VerifyData(TablaImpuesto As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaImpuesto Is Nothing Then
                If TablaImpuesto.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaImpuesto.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}', '{3}', '{4}', '{5}' ", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1)), SqlText(ItemRow(2)), SqlText(ItemRow(3)), SqlText(ItemRow(4))))
                    Next

                    ' The delete and the three procedure calls are appended once, after the
                    ' per-row statements, and only when the table had rows.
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
        ''' Produces select * from SAT_IMPUESTO order by cb_clave.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim query As String = "select * from {0} order by {1}"
            'Comodin CodBloqueo, FieldOrder

            query = String.Format(query, _Bloq, "cb_clave")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

    End Class
End Namespace
