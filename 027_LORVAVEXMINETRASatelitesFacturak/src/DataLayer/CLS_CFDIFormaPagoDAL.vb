' Serves the SAT_FORMAPAGO catalog, and the name in _Bloq doubles as its table name, lock key and
' audit key. The constructor copies the global system connection string when one is configured;
' otherwise the caller must set ConnectionString before querying. VerifyData sends the caller's
' rows and the lock and audit procedures that follow them as one batch. GetCatalogo returns the
' table ordered by cb_clave, and GetFormaPagoHelp finds or creates the help entry tied to the
' catalog's book id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer


    Public Class CLS_CFDIFormaPagoDAL

        'Declaraciones Locales
        Private _Bloq As String = "SAT_FORMAPAGO"

        ''' <summary>
        ''' Without a global configuration, or with an empty system connection string,
        ''' ConnectionString is left Nothing.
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
        ''' Escapes by doubling single quotes, so O'Neil is written as O''Neil inside the quoted
        ''' literal; Nothing or DBNull become an empty string.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Every argument passed to String.Format is read from the row, so each row needs columns 0
        ''' to 11 or the indexer throws. A null or empty table adds no statement, yet
        ''' ExecuteNonQuery still runs with the empty batch; the result is True whenever that call
        ''' returns.
        ''' </summary>
        Public Function VerifyData(TablaFormaPago As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaFormaPago Is Nothing Then
                If TablaFormaPago.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaFormaPago.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}', '{3}', '{4}', '{5}' ", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1)), SqlText(ItemRow(2)), SqlText(ItemRow(3)), SqlText(ItemRow(4)), SqlText(ItemRow(5)), SqlText(ItemRow(6)), SqlText(ItemRow(7)), SqlText(ItemRow(8)), SqlText(ItemRow(9)), SqlText(ItemRow(10)), SqlText(ItemRow(11))))
                    Next

                    ' Once all rows are queued, this catalog's rows are deleted from
                    ' Bloqueo_Datos, then the lock, lock-data and audit procedures run in that
                    ' order within the same batch.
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
        ''' No direction is given and ORDER BY defaults to ascending, e.g. select * from
        ''' SAT_FORMAPAGO order by cb_clave.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim query As String = "select * from {0} order by {1}"
            'Comodin CodBloqueo, FieldOrder

            query = String.Format(query, _Bloq, "cb_clave")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

        Public Function GetFormaPagoHelp() As Integer
            Dim book_id As Integer
            Try
                Dim CLs_CONfBLoq As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                book_id = CLs_CONfBLoq.GetBookId(_Bloq)

                Dim CLS_Hdr As CLS_HELP
                Dim var_help_tit As String
                var_help_tit = "COPSCFDI" & _Bloq

                ' Only a positive book id enters; otherwise the function ends and returns 0. The
                ' lookup by the description COPSCFDISAT_FORMAPAGO returns the first match's Id, so
                ' an existing entry is reused.
                If book_id > 0 Then
                    CLS_Hdr = New CLS_HELP
                    Dim CLS_des As New CLS_TabEstInfo
                    CLS_des.Description = var_help_tit
                    Dim lstInfo_tit As List(Of CLS_TabEstInfo) = CLS_Hdr.FindBy(CLS_des)

                    If lstInfo_tit IsNot Nothing Then
                        If lstInfo_tit.Count > 0 Then
                            Return lstInfo_tit(0).Id
                        End If
                    End If
                    ' Reached when no entry exists: the filter object is reused as a directory on
                    ' cb_clave and cb_descripcion. Code is opcion plus the book id (5 gives
                    ' opcion5), and TableName comes from CLS_MAESTRA.
                    Dim CLS_mae As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    'Datos para la tabla tipo Directorio
                    CLS_des.Field1 = "cb_clave"
                    CLS_des.Field2 = "cb_descripcion"
                    CLS_des.Code = "opcion" & book_id
                    CLS_des.Header1 = "cb_clave"
                    CLS_des.Header2 = "cb_descripcion"
                    CLS_des.TableName = CLS_mae.GetHeaderTableName(_Bloq)
                    Return CLS_Hdr.Insert(CLS_des)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

    End Class
End Namespace
