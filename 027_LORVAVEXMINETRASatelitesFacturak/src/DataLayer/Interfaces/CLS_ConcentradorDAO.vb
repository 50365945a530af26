' Loads and saves the settings of the concentrator book. Before each query, the header or detail
' table name is looked up from the book name through CLS_MAESTRA, then queried with plain SELECT
' statements. GetGeneralConfiguracion fills a CLS_ConcentradorInfo from the first header row and
' then calls ConcentradorDetails, so one call loads both header and item lists. Writes go the
' other way: Update flattens the header and each detail item into field/value lists and passes
' them to UpdateinBook, keyed by the header Id. UpdateSendToHub marks a single folio as sent on a
' separate local connection.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer.Interfaces
    Partial Public Class CLS_ConcentradorDAO
        Inherits CLS_BaseDataObject

#Region " Fields "
        Public Const BookName As String = "ConcentradorCfg"
#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads into a fresh object; the overload below does the reading and mapping.
        ''' </summary>
        Public Function GetGeneralConfiguracion() As EntityObjects.Interfaces.CLS_ConcentradorInfo
            Return GetGeneralConfiguracion(New EntityObjects.Interfaces.CLS_ConcentradorInfo())
        End Function

        ''' <summary>
        ''' Returns IdTabla_Serie for configuration record 1 while its StatusRegistro is 1, joining
        ''' the header's Serie column to CTLG_Serie. The table name is resolved through the instance
        ''' ConnectionString, but the query itself runs on the system connection string.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim strNombreTabla As String = (New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }).GetHeaderTableName(MOD_Funciones.BookConcentrador)

                ' An empty name means the book is not registered, so the method stops before
                ' building SQL around a blank table name.
                If String.IsNullOrEmpty(strNombreTabla) Then
                    Throw New Exception(String.Format("No existe el libro {0} en la PYME.", MOD_Funciones.BookConcentrador))
                End If

                Dim sqlbuilder As New System.Text.StringBuilder
                sqlbuilder.AppendLine(String.Format("SELECT IdTabla_Serie From {0} ", strNombreTabla))
                sqlbuilder.AppendLine(String.Format("INNER JOIN CTLG_Serie ON CTLG_Serie.tab_IdSerie = {0}.Serie", strNombreTabla))
                sqlbuilder.AppendLine("WHERE cfgc_IdConfiguracion = 1")
                sqlbuilder.AppendLine("and cfgc_StatusRegistro  = 1")

                Return CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sqlbuilder.ToString(), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString))
            Catch ex As Exception
                ' Every failure, including the missing-book one above, is written to the console
                ' and rethrown as a plain Exception carrying only this prefixed message.
                Dim strMensaje As String = String.Format("Error al obtener serie generadora de pagos: {0}", ex.Message)
                Console.WriteLine(strMensaje)
                Throw New Exception(strMensaje)
            End Try
        End Function

        ''' <summary>
        ''' Fills and returns the same instance it was given. Properties whose columns are DBNull,
        ''' or all of them when the table has no rows, keep the values the caller set.
        ''' </summary>
        Public Function GetGeneralConfiguracion(GeneralConfiguracionInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo) As EntityObjects.Interfaces.CLS_ConcentradorInfo
            Dim strSQL As String = String.Empty

            Try
                Dim strNombreTabla As String = (New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }).GetHeaderTableName(MOD_Funciones.BookConcentrador)

                If String.IsNullOrEmpty(strNombreTabla) Then
                    Throw New Exception("No existe el libro " & MOD_Funciones.BookConcentrador & " en la PYME.")
                End If

                ' All header rows are fetched, but only the first one is mapped.
                strSQL = String.Format("SELECT * FROM {0} ", strNombreTabla)
                Dim dt As DataTable = ExecuteDatatable(strSQL, Nothing, Nothing)

                If dt IsNot Nothing And dt.Rows.Count > 0 Then

                    Dim row As DataRow = dt.Rows(0)
                    With GeneralConfiguracionInfo
                        If Not IsDBNull(row("cfgc_IdConfiguracion")) Then
                            .Id = row("cfgc_IdConfiguracion")
                        End If
                        ' The column name contains a dot and must match the book column exactly;
                        ' Update writes back under the same name.
                        If Not IsDBNull(row("Concentrador.idProyectoRaiz")) Then
                            .idProyectoRaiz = row("Concentrador.idProyectoRaiz")
                        End If
                        ' No DBNull check here; DBNull.ToString gives an empty string, so a null
                        ' code becomes "".
                        .claveSucursal = row("codeProject").ToString.Trim

                        If Not IsDBNull(row("cfgc_fechaProceso")) Then
                            .fechaProceso = CType(row("cfgc_fechaProceso"), Date)
                        End If

                    End With

                End If

                ' Details are loaded by a second query against the detail table, and Detalle is
                ' replaced even when the header had no rows.
                GeneralConfiguracionInfo.Detalle = ConcentradorDetails()
                Return GeneralConfiguracionInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the same detail rows ConcentradorDetails reads, but as an unmapped DataTable.
        ''' </summary>
        Public Function ConcentradorConfigurationDetailsTable() As DataTable
            Dim strSQL As String = String.Empty
            Try

                Dim strNombreTabla As String = (New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }).GetDetailTableName(MOD_Funciones.BookConcentrador)

                If String.IsNullOrEmpty(strNombreTabla) Then
                    Throw New Exception("No existe el libro " & MOD_Funciones.BookConcentrador & " en la PYME.")
                End If
                strSQL = String.Format("SELECT * FROM {0} ", strNombreTabla)

                Return ExecuteDatatable(strSQL, Nothing, Nothing)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps each detail row to an item holding serieSucursal and bookDestino. It returns an
        ''' empty list rather than Nothing when there are no rows.
        ''' </summary>
        Public Function ConcentradorDetails() As List(Of EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo)
            Dim strSQL As String = String.Empty

            Try

                Dim strNombreTabla As String = (New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }).GetDetailTableName(MOD_Funciones.BookConcentrador)

                If String.IsNullOrEmpty(strNombreTabla) Then
                    Throw New Exception("No existe el libro " & MOD_Funciones.BookConcentrador & " en la PYME.")
                End If
                strSQL = String.Format("SELECT * FROM {0} ", strNombreTabla)
                Dim dt = ExecuteDatatable(strSQL, Nothing, Nothing)

                Dim listConcentrador As New List(Of EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo)

                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    For Each row As DataRow In dt.Rows

                        Dim ConcentradorDetailInfo As New EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo
                        With ConcentradorDetailInfo
                            .serieSucursal = row("serieSucursal")
                            .bookDestino = row("bookDestino")

                        End With

                        listConcentrador.Add(ConcentradorDetailInfo)
                    Next

                End If

                Return listConcentrador
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Both the table lookup and the UPDATE use connectionStringLocal, not the instance
        ''' connection. For example, num_doc 42 gives "UPDATE &lt;header table&gt; SET IsSendToHub =
        ''' 1 WHERE Folio = 42", and the method returns what ExecuteNonQuery reports.
        ''' </summary>
        Public Function UpdateSendToHub(bookName As String, num_doc As Integer, connectionStringLocal As String) As Integer
            Try
                Dim headerTableName As String = MOD_Funciones.GetHeaderTableNameConcentrador(bookName, connectionStringLocal)

                Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET IsSendToHub = {1} WHERE Folio = {2}",
                                           headerTableName, "1".ToString(), num_doc), connectionStringLocal)
            Catch ex As Exception
                ' Only the message of the original error is kept in the new exception.
                Throw New Exception(String.Format("Error al actualizar el comprobante como enviado al concentrador: {0}", ex.Message))
            End Try
        End Function

        Public Function UpdatefechaProceso(ConcentradorInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo) As Integer
            Try

                ' The book name is built by placing MOD_Funciones.BookConcentrador into the {0}
                ' slot of Books.Business.BookConcentrador.
                Dim strNombreTabla As String = String.Format(Books.Business.BookConcentrador, MOD_Funciones.BookConcentrador)
                ' Delegates to Update, which rewrites every header field and all detail items, not
                ' just fechaProceso.
                Return Update(ConcentradorInfo, strNombreTabla)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The BookName parameter hides the class constant of the same name inside this method, so
        ''' the caller's value is the one used.
        ''' </summary>
        Public Function Update(ConcentradorInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo, BookName As String) As Integer

            Try

                ' Header column names here mirror those read in GetGeneralConfiguracion, so a
                ' loaded object can be saved back unchanged.
                Dim DocumentValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With ConcentradorInfo
                    DocumentValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("codeProject", .claveSucursal, eBOOK.DataLayer.ModEnums.FieldType._String))
                    ' Values are passed as text through CStr; the FieldType tag tells UpdateinBook
                    ' how to treat each one.
                    DocumentValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cfgc_fechaProceso", CStr(.fechaProceso), eBOOK.DataLayer.ModEnums.FieldType._Date))
                    DocumentValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Concentrador.idProyectoRaiz", CStr(.idProyectoRaiz), eBOOK.DataLayer.ModEnums.FieldType._Money))
                End With

                ' Builds one inner list per detail item, in Detalle order; an empty Detalle gives
                ' no item lists.
                Dim ItemsValues = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                ' Detalle must be set before this loop. GetGeneralConfiguracion always fills it.
                For Each item In ConcentradorInfo.Detalle
                    Dim itemValues = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With item
                        itemValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("bookDestino", .bookDestino, eBOOK.DataLayer.ModEnums.FieldType._Money))
                        itemValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("serieSucursal", .serieSucursal, eBOOK.DataLayer.ModEnums.FieldType._String))
                    End With
                    ItemsValues.Add(itemValues)
                Next

                ' ConcentradorInfo.Id, taken from cfgc_IdConfiguracion on load, selects which book
                ' record is updated.
                Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, DocumentValues, ItemsValues, ConcentradorInfo.Id)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region

    End Class
End Namespace
