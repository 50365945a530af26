' Reads and maintains received vouchers (CLS_ComprobanteInfo) stored in the header table of the
' "eFact_ReceivedCFD" book. Most lookups first resolve that table's name through
' CLS_MAESTRA.GetHeaderTableName, using the instance ConnectionString. They then build a SELECT
' whose text values pass through SqlText, run it with SqlHelper, and hand the first returned row
' to CLS_ComprobanteDAO.GetComprobante to build the entity. Inserts and reference updates are
' delegated to CLS_ComprobanteDAO. The constructor seeds ConnectionString from the global
' configuration, and callers may replace it before any call. The shared report method takes its
' own connection, and GetPendingCFD names its table directly.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_ReceivedComprobanteDAO

        Public Const BookName As String = "eFact_ReceivedCFD"

        Public Sub New()
            ' The property is copied only when the global configuration exists and holds a
            ' non-empty system connection string; otherwise ConnectionString stays Nothing until a
            ' caller sets it.
            If IsNothing(PROCNASA.GLOBAL.CONFIG) = False AndAlso String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) = False Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub
#Region " Nested Types "
        ''' <summary>
        ''' Report kinds for GetReceivedData; only Importados and Errores lead to a query there,
        ''' while Pagadas and Vencidas make it return Nothing.
        ''' </summary>
        Public Enum TipoReporteRecibidos
            Importados = 1
            Errores = 2
            Pagadas = 3
            Vencidas = 4
        End Enum
#End Region

#Region " Properties "
        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property
#End Region

#Region " Private methods "

        ''' <summary>
        ''' Doubles every apostrophe so the value can sit inside a quoted SQL literal, e.g. a'b
        ''' becomes a''b. Nothing passes through as Nothing.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As String) As String
            If Value Is Nothing Then Return Nothing
            Return Value.Replace("'", "''")
        End Function

#End Region

#Region " Public methods "

        ''' <summary>
        ''' Looks the book up through CLS_Book.GetBook and widens the folio column of its header
        ''' table to varchar(50). It runs on the global system connection string, not on this
        ''' instance's ConnectionString.
        ''' </summary>
        Public Sub AlterTableFieldFolioNumber()
            Try
                Dim BookInfo As CLS_BookInfo = (New CoreFoundation.eBook.BusinessLayer.CLS_Book()).GetBook(BookName)
                SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ALTER COLUMN [{1}] varchar(50)", BookInfo.HeaderTableName, CLS_ComprobanteInfo.const_Folio), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' A non-empty UUID takes precedence and is the only filter. Otherwise the row must match
        ''' emisor RFC, serie and folio together, e.g. UUID "" with RFC "X", serie "A" and folio
        ''' "10" gives three equality conditions joined by AND. Returns the first matching row as an
        ''' entity, or Nothing when no row matches.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String, ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As String) As CLS_ComprobanteInfo
            Dim oComprobanteInfo As CLS_ComprobanteInfo = Nothing
            Dim oDAOMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
            Select Case HeaderTableName
                ' In a VB string comparison Nothing equals "", so this branch catches both a
                ' missing and an empty table name and throws.
                Case Is = Nothing, ""
                    Throw New Exception(String.Format("No se encontro información del libro '{0}'", BookName))
                Case Else
                    Dim Filter As String = String.Empty
                    If String.IsNullOrEmpty(UUID) = False Then Filter = String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", HeaderTableName, CLS_ComprobanteInfo.const_UUID, SqlText(UUID)) Else Filter = String.Format("SELECT * FROM {0} WHERE {1} = '{2}' AND {3} = '{4}' AND {5} = '{6}'", HeaderTableName, CLS_ComprobanteInfo.const_EmisorRFC, SqlText(EmisorRFC), CLS_ComprobanteInfo.const_Serie, SqlText(Serie), CLS_ComprobanteInfo.const_Folio, SqlText(Folio))
                    Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(Filter, ConnectionString)
                    If dtComprobante Is Nothing = False AndAlso dtComprobante.Rows.Count > 0 Then
                        oComprobanteInfo = (New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).GetComprobante(dtComprobante.Rows(0))
                    End If
            End Select

            Return oComprobanteInfo
        End Function

        ''' <summary>
        ''' Returns whatever CLS_ComprobanteDAO.Insert returns for this book; the insert itself
        ''' happens there.
        ''' </summary>
        Public Function InsertCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Try
                Return (New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).Insert(ComprobanteInfo, BookName)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Finds the voucher by emisor RFC, folio series and folio number taken from the given
        ''' entity, ordered by those same columns, and returns the first row or Nothing. A blank
        ''' header table name throws.
        ''' </summary>
        Public Function GetComprobanteCBB(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Try
                Dim oReturn As CLS_ComprobanteInfo = Nothing
                Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
                Dim Filter As String = String.Empty
                If String.IsNullOrEmpty(HeaderTableName) = False Then
                    ' The first three entries fill the quoted values {0} to {2}. The fourth is the
                    ' comma-separated column list placed after ORDER BY as {3}.
                    Dim Args() As String = {SqlText(CStr(ComprobanteInfo.EmisorRFC)), SqlText(ComprobanteInfo.FolioSeries), SqlText(ComprobanteInfo.FolioNumber), CLS_ComprobanteInfo.const_EmisorRFC & ", " & CLS_ComprobanteInfo.const_Serie & ", " & CLS_ComprobanteInfo.const_Folio}
                    Dim WhereString As String = String.Format("WHERE " & CLS_ComprobanteInfo.const_EmisorRFC & " = '{0}' AND " & CLS_ComprobanteInfo.const_Serie & " = '{1}' AND " & CLS_ComprobanteInfo.const_Folio & " = '{2}' ORDER BY {3}", Args)
                    Filter = String.Format("SELECT * FROM {0} {1}", HeaderTableName, WhereString)
                    Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(Filter, ConnectionString)
                    If dtComprobante Is Nothing = False AndAlso dtComprobante.Rows.Count > 0 Then
                        oReturn = (New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).GetComprobante(dtComprobante.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format("No se encontro información del libro '{0}'", BookName))
                End If
                Return oReturn
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The integer Id is formatted straight into the SQL without quotes; a missing table name
        ''' throws and an unknown Id yields Nothing.
        ''' </summary>
        Public Function GetComprobante(ByVal ComprobanteId As Integer) As CLS_ComprobanteInfo
            Dim oComprobanteInfo As CLS_ComprobanteInfo = Nothing

            Dim oDAOMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)

            Select Case HeaderTableName
                Case Is = Nothing, ""
                    Throw New Exception(String.Format("No se encontro información del libro '{0}'", BookName))
                Case Else
                    Dim Filter As String = String.Format("SELECT * FROM {0} WHERE Id = {1}", HeaderTableName, ComprobanteId)
                    Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(Filter, ConnectionString)
                    If dtComprobante Is Nothing = False AndAlso dtComprobante.Rows.Count > 0 Then
                        oComprobanteInfo = (New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).GetComprobante(dtComprobante.Rows(0))
                    End If
            End Select

            Return oComprobanteInfo
        End Function

        ''' <summary>
        ''' Filters on a column literally named UUID, whereas the four-argument overload uses
        ''' CLS_ComprobanteInfo.const_UUID.
        ''' </summary>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Dim oComprobanteInfo As CLS_ComprobanteInfo = Nothing

            Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)

            Select Case HeaderTableName
                Case Is = Nothing, ""
                    Throw New Exception(String.Format("No se encontro información del libro '{0}'", BookName))
                Case Else
                    Dim Filter As String = String.Format("SELECT * FROM {0} WHERE UUID = '{1}'", HeaderTableName, SqlText(UUID))
                    Dim dtComprobante As DataTable = SqlHelper.ExecuteDatatable(Filter, ConnectionString)
                    If dtComprobante Is Nothing = False AndAlso dtComprobante.Rows.Count > 0 Then
                        oComprobanteInfo = (New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).GetComprobante(dtComprobante.Rows(0))
                    End If
            End Select

            Return oComprobanteInfo
        End Function

        ''' <summary>
        ''' Returns True only when CLS_ComprobanteDAO.UpdateReferencia reports a count greater than
        ''' zero; otherwise False.
        ''' </summary>
        Public Function UpdateReferencia(ByVal uuid As String, ByVal docsap As String, ByVal referencia As String) As Boolean
            Try
                If ((New CLS_ComprobanteDAO() With {.ConnectionString = ConnectionString}).UpdateReferencia(uuid, docsap, referencia) > 0) Then Return True
            Catch ex As Exception
                Throw ex
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Reads the RawData column for the UUID. A database NULL or a blank header table name
        ''' returns Nothing rather than throwing.
        ''' </summary>
        Public Function GetXml(ByVal UUID As String) As String
            Try
                Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
                Dim XML As Object = Nothing
                If String.IsNullOrWhiteSpace(HeaderTableName) = False Then
                    XML = SqlHelper.ExecuteScalar(String.Format("SELECT RawData FROM {0} WHERE [UUID] = '{1}'", HeaderTableName, SqlText(UUID)), ConnectionString)
                    If IsDBNull(XML) Then Return Nothing
                    Return CStr(XML)
                End If
                Return Nothing
            Catch ex As Exception
                ' The new exception carries only the original message text, prefixed with context.
                Throw New Exception(String.Format("Al obtener XML emitido, Mensaje: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as GetXml, but reads the AcuseCancelado column.
        ''' </summary>
        Public Function GetXmlAcuseCancelado(ByVal UUID As String) As String
            Try
                Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
                Dim XML As Object = Nothing
                If String.IsNullOrWhiteSpace(HeaderTableName) = False Then
                    XML = SqlHelper.ExecuteScalar(String.Format("SELECT AcuseCancelado FROM {0} WHERE [UUID] = '{1}'", HeaderTableName, SqlText(UUID)), ConnectionString)
                    If IsDBNull(XML) Then Return Nothing
                    Return CStr(XML)
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Al obtener XML de acuse del sat, Mensaje: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Takes the Id of the first matching row and converts it with CBool, so a non-zero Id
        ''' gives True. The header table name is not checked here before use.
        ''' </summary>
        Public Function ExisteComprobante(ByVal UUID As String) As Boolean
            Try
                Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
                Dim exists As Boolean = CBool(SqlHelper.ExecuteScalar(String.Format("SELECT Id FROM {0} WHERE [UUID] = '{1}'", HeaderTableName, SqlText(UUID)), ConnectionString))
                Return exists
            Catch ex As Exception
                Throw New Exception(String.Format("Al verificar existencia del comprobante, Mensaje: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds a quoted IN list from the non-blank UUIDs, counting them in uuidos, and returns
        ''' True when the matching row count equals that number. E.g. {"a", "", "b"} gives 'a','b'
        ''' with uuidos = 2, and two matching rows are needed. A UUID listed twice counts twice but
        ''' matches its rows only once.
        ''' </summary>
        Public Function ExisteListaComprobante(ByVal UUIDList As List(Of String)) As Boolean
            Try
                Dim filter As String = String.Empty
                Dim uuidos As Integer = 0
                For Each uuid As String In UUIDList
                    If String.IsNullOrWhiteSpace(uuid) = False Then
                        ' The comma goes in only once the filter already holds an entry, so the
                        ' list never starts with a separator.
                        If String.IsNullOrWhiteSpace(filter) = False Then filter &= ","
                        filter &= String.Format("'{0}'", SqlText(uuid))
                        uuidos += 1
                    End If
                Next
                Dim oDAOMaestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTableName As String = oDAOMaestra.GetHeaderTableName(BookName)
                Return CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT([UUID]) FROM {0} WHERE [UUID] IN({1})", HeaderTableName, filter), ConnectionString)) = uuidos
            Catch ex As Exception
                Throw New Exception(String.Format("Al verificar existencia del grupo de comprobantes, Mensaje: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns active header rows (Status 'A', NumErrores 0) that still need processing, using
        ''' the fixed table name eFact_ReceivedCFD_Header.
        ''' </summary>
        Public Function GetPendingCFD() As DataTable
            Try
                ' The first set has an XML entry in Archivo_CFD but no BIN entry, and ContienePDF
                ' counts BIN entries. The UNION ALL adds rows that have both entries but whose
                ' last modification date (creation date when null) is earlier than the earliest
                ' Bitacora entry for the UUID; these get ContienePDF 0. Archivo_CFD and Bitacora
                ' rows are matched by UUID containment through LIKE.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT *, (SELECT COUNT([Id]) FROM [Archivo_CFD] WHERE Tabla = '{0}' AND Proceso = 'BIN' AND UUID LIKE '%' + [{0}].[UUID] + '%') AS [ContienePDF] FROM [{0}] WHERE [Status] = 'A' AND [NumErrores] = 0 AND [UUID] IN(SELECT DISTINCT [UUID] FROM [Archivo_CFD] WHERE Tabla = '{0}' AND Proceso = 'XML' AND UUID LIKE '%' + [{0}].[UUID] + '%') AND [UUID] NOT IN(SELECT DISTINCT [UUID] FROM [Archivo_CFD] WHERE Tabla = '{0}' AND Proceso = 'BIN' AND UUID LIKE '%' + [{0}].[UUID] + '%')", "eFact_ReceivedCFD_Header") &
             String.Format(" -- COMPROBANTES QUE TIENEN XML Y PDF EN ARCHIVO_CFD PERO LA FECHA DE MODIFICACIÓN ES MENOR AL REGISTRO DE LA BITACORA" & vbCrLf & _
             "UNION ALL                                                                                                                                         " & _
             "SELECT *, 0 [ContienePDF] FROM [{0}] WHERE [Status] = 'A' AND [NumErrores] = 0 AND [UUID] IN(SELECT [UUID] FROM [Archivo_CFD] WHERE Tabla = '{0}'   " & _
             "AND Proceso = 'XML' AND UUID LIKE '%' + [{0}].[UUID] + '%') AND [UUID] IN(SELECT [UUID] FROM [Archivo_CFD] WHERE Tabla = '{0}' AND Proceso = 'BIN'        " & _
             "AND UUID LIKE '%' + [{0}].[UUID] + '%') AND ISNULL([{0}].[FechaUltimaModificacion], [{0}].fechaAlta) < (SELECT MIN(FechaAlta) FROM Bitacora WHERE Tabla = '{0}'     " & _
             "AND UUID LIKE '%' + [{0}].[UUID] + '%')", "eFact_ReceivedCFD_Header"), ConnectionString)
                Return dt
            Catch ex As Exception
                Throw New Exception(String.Format("Al obtener facturas con errores, Message: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Shared, so it runs on the given ProjectConnection rather than an instance connection
        ''' string. It resolves the header table name and executes a stored procedure with that name
        ''' and the date formatted as yyyy-MM-dd.
        ''' </summary>
        Public Shared Function GetReceivedData(ByVal Fecha As Date, ByVal tipoReporte As TipoReporteRecibidos, ByVal ProjectConnection As String) As DataTable
            Try
                ' Dates earlier than this bound, such as Date.MinValue, return Nothing without
                ' querying.
                If Fecha >= New Date(1900, 1, 1) Then
                    Dim dtReturn As DataTable = Nothing
                    Dim HeaderTableName As String = (New CLS_MAESTRA With {.ConnectionString = ProjectConnection}).GetHeaderTableName(CLS_ReceivedComprobanteDAO.BookName)
                    Dim SqlSelect As String = String.Empty
                    Select Case tipoReporte
                        Case TipoReporteRecibidos.Importados
                            SqlSelect = String.Format("EXEC Reporte_Facturas_Recibidas_SAT_Importados '{0}', '{1}'", HeaderTableName, Fecha.ToString("yyyy-MM-dd"))
                        Case TipoReporteRecibidos.Errores
                            SqlSelect = String.Format("EXEC Reporte_Facturas_Recibidas_SAT_Con_Errores '{0}', '{1}'", HeaderTableName, Fecha.ToString("yyyy-MM-dd"))
                    End Select
                    ' An empty SqlSelect means the report kind had no procedure above, so Nothing
                    ' is returned.
                    If String.IsNullOrWhiteSpace(SqlSelect) Then Return Nothing

                    dtReturn = SqlHelper.ExecuteDatatable(SqlSelect, ProjectConnection)
                    Return dtReturn
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Al obtener el reporte de Facturas recibidas, Message: {0}", ex.Message))
            End Try
        End Function
#End Region

    End Class
End Namespace
