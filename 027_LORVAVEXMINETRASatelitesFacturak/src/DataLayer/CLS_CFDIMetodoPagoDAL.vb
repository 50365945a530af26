' Handles the SAT_METODOPAGO catalog, using that name in _Bloq as lock key, audit key and, in
' GetCatalogo, table name. VerifyData queues temp-table, lock and audit statements for each row,
' follows them with the procedures for the whole catalog, and sends everything in one call.
' GetMetodoPagoHelp finds or creates the help entry for the catalog's book id. GetSimpleHelpTable
' reads the header table that CLS_MAESTRA names for the catalog and exposes it as Clave and
' Descripcion columns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIMetodoPagoDAL

        'Declaraciones Locales
        Private _Bloq As String = "SAT_METODOPAGO"

        ''' <summary>
        ''' ConnectionString is filled only when the global configuration exists and its system
        ''' connection string is non-empty.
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
        ''' A quote becomes two quotes, e.g. O'Neil becomes O''Neil, so the value cannot end its
        ''' literal early; Nothing and DBNull turn into empty text.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Rows need at least two columns, since columns 0 and 1 follow the user's initials into
        ''' sp_blk_datos_insert. A null or empty table still leads to an ExecuteNonQuery call with
        ''' an empty string, and True is returned whenever execution returns.
        ''' </summary>
        Public Function VerifyData(TablaMetodoPago As DataTable) As Boolean
            Dim querySB As New Text.StringBuilder

            If Not TablaMetodoPago Is Nothing Then
                If TablaMetodoPago.Rows.Count > 0 Then
                    For Each ItemRow As DataRow In TablaMetodoPago.Rows
                        'Query para GRABAR REGISTROS EN LA TABLA TEMPORAL
                        querySB.AppendLine(String.Format("INSERT INTO #DatosBloqueo(blk_dato, Bloqueo) VALUES('{0}', '{1}')",
                                                         SqlText(ItemRow(0)), _Bloq))
                        'Query para Actualizar el Bloqueo
                        querySB.AppendLine(String.Format("EXEC sp_aud_bloqueo_update '{0}'", _Bloq))
                        'Query para insertar en la Bitacora de Auditoria
                        querySB.AppendLine(String.Format("EXEC sp_blk_datos_insert '{0}', '{1}', '{2}'", SqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), SqlText(ItemRow(0)), SqlText(ItemRow(1))))
                    Next

                    ' Runs once per call, after the loop: it clears this catalog from
                    ' Bloqueo_Datos, then calls the lock and audit procedures.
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
            Dim query As String = "select * from {0} order by {1}"
            'Comodin CodBloqueo, FieldOrder

            query = String.Format(query, _Bloq, "cb_clave")
            Return SqlHelper.ExecuteDatatable(query, ConnectionString)
        End Function

        Public Function GetMetodoPagoHelp() As Integer
            Dim book_id As Integer
            Try
                Dim CLs_CONfBLoq As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                book_id = CLs_CONfBLoq.GetBookId(_Bloq)

                Dim CLS_Hdr As CLS_HELP
                Dim var_help_tit As String
                var_help_tit = "COPSCFDI" & _Bloq

                ' A book id of zero or less skips the block, so the function returns 0. A help
                ' entry whose description is COPSCFDISAT_METODOPAGO is looked up first, and its Id
                ' is returned when found.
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
                    ' Otherwise the filter object is completed as a directory on cb_clave and
                    ' cb_descripcion, with Code set to opcion plus the book id (3 gives opcion3),
                    ' and the Insert result is returned.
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

        ''' <summary>
        ''' Unlike GetCatalogo, this takes the table name from CLS_MAESTRA; for a name T the query
        ''' is SELECT cb_clave as [Clave], cb_descripcion as [Descripcion] from T order by cb_clave.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim CLS_MaestraDAL = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = CLS_MaestraDAL.GetHeaderTableName(_Bloq)

            If String.IsNullOrEmpty(TableName) = False Then
                Dim query As String = String.Format("SELECT {1} as [{0}], {2} as [Descripcion] from {3} order by {1}",
                                                    "Clave", "cb_clave",
                                                    "cb_descripcion",
                                                    TableName)
                Return SqlHelper.ExecuteDatatable(query, ConnectionString)
            Else
                ' A null or empty header table name ends here with an exception that names the
                ' catalog.
                Throw New Exception(String.Format("La tabla para el catalogo {0} no existe. Contacte al administrador", _Bloq))
            End If
        End Function

    End Class
End Namespace
