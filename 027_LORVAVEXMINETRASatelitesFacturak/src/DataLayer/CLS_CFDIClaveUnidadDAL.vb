' Reads, refreshes and registers help for the CLAVEUNIDAD catalog, and the one string in _Bloq
' serves as its table name, lock key and audit key. VerifyData and GetCatalogo run on
' ConnectionString, which the constructor fills from the global configuration or the caller sets.
' VerifyData turns the caller's rows into one SQL batch, and GetCatalogo reads the whole table
' sorted by cb_clave. GetClaveUnidadHelp returns the id of this catalog's help entry, inserting
' one when none is found.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    Public Class CLS_CFDIClaveUnidadDAL

        'Declaraciones Locales
        Private _Bloq As String = "CLAVEUNIDAD"

        ''' <summary>
        ''' ConnectionString stays Nothing unless the global configuration exists and carries a
        ''' non-empty system connection string.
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
        ''' Doubles every single quote so the text fits inside a '...' SQL literal, e.g. O'Neil
        ''' becomes O''Neil; Nothing and DBNull come out as an empty string.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Each row must have at least four columns, since columns 0 to 3 follow the user's
        ''' initials into sp_blk_datos_insert. All statements go out in one ExecuteNonQuery call,
        ''' and True comes back whenever that call returns.
        ''' </summary>
        Public Function VerifyData(TablaClaveUnidad As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaClaveUnidad Is Nothing Then
                If TablaClaveUnidad.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaClaveUnidad.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}', '{3}', '{4}' ", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1)), SqlText(ItemRow(2)), SqlText(ItemRow(3))))
                    Next

                    ' Added once after the loop: this catalog's rows are removed from
                    ' Bloqueo_Datos before the lock and audit procedures run.
                    querySB.AppendLine(String.Format("DELETE FROM Bloqueo_Datos WHERE Bloqueo = '{0}'", _Bloq))
                    querySB.AppendLine("EXEC sp_bloqueo_insert 0, 'BLOQUEOS'")
                    querySB.AppendLine(String.Format("EXEC sp_bloqueo_datos_insert '{0}'", _Bloq))
                    querySB.AppendLine(String.Format("EXEC sp_aud_auditoria '{0}' ", _Bloq))
                End If
            End If
            SqlHelper.ExecuteNonQuery(querySB.ToString, ConnectionString)
            Return True
        End Function

        Public Function GetCatalogo() As DataTable
            Dim query As String = "select * from {0} order by {1} {2}"
            'Comodin CodBloqueo, FieldOrder, Orden

            query = String.Format(query, _Bloq, "cb_clave", "Asc")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

        Public Function GetClaveUnidadHelp() As Integer
            Dim book_id As Integer
            Try
                Dim CLs_CONfBLoq As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                book_id = CLs_CONfBLoq.GetBookId(_Bloq)

                Dim CLS_Hdr As CLS_HELP
                Dim var_help_tit As String
                var_help_tit = "COPSCFDI" & _Bloq

                ' A book id of zero or less skips this block, and the function returns 0, its
                ' default. An existing entry found by the description COPSCFDICLAVEUNIDAD is
                ' returned, so repeated calls do not insert again.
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
                    ' When there is no match, the same filter object becomes a two-column
                    ' directory on cb_clave and cb_descripcion. Code follows the book id (12 gives
                    ' opcion12), and the Insert result is returned.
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
