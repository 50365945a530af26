' Gathers data-access helpers for the electronic-invoice book tables, which hold payments,
' document headers and schemas. GetPagosProveedoresClientes only builds and returns a SQL script
' that fills the work table SAT_PagosTJAux; the caller must run it. GetTableSchemaG and
' GetCFDIsInsertedG resolve physical table names through CLS_MAESTRA and then query them.
' AddDTToProcessG packages an emptied table with a book name. The class's ConnectionString
' property is the shared state that the schema and header lookups rely on.
Imports System.Text
Imports LORVAVEX.CFD.FacturacionElectronica.CFDI
Imports LORVAVEX.MINETRA.Clases.Entity
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.Core.Miscellaneous
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.SECURITY
Imports System.Drawing.Printing

Namespace Data
Partial Public Class CLS_gMaestraDAL

    Private _contador As Integer

#Region "CUENTAS X COBRAR Y X PAGAR"


#Region "PAGOS"

    Function GetPagosProveedoresClientes(Satellite As Int32, Origen As String,
                                         FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                         FieldsPagosPago As CLS_Pago.FieldNames,
                                         FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames) As String
        Try
            Dim ch As New CLS_MAESTRA
            Dim HeaderTable As Object, BookTable As Object, BookTotalesTable As String, CFDIRelacionado As String
            HeaderTable = String.Empty
            BookTable = String.Empty
            BookTotalesTable = String.Empty
            CFDIRelacionado = String.Empty
            ' A Satellite value of 1 selects the "_AC" variants of the document and payment books,
            ' and every other value uses the plain books. The totals table and the related-CFDI
            ' constant are the same in both branches.
            If Satellite = 1 Then
                HeaderTable = ch.GetHeaderTableName(String.Format("{0}_AC", BOOK_DOCTOS))
                BookTable = ch.GetHeaderTableName(String.Format("{0}_AC", BOOK_PAGOS))
                BookTotalesTable = ch.GetHeaderTableName(BOOK_PAGOS_TOTALES)
                CFDIRelacionado = CONS_CFDI_RELACCIONADO
            Else
                HeaderTable = ch.GetHeaderTableName(BOOK_DOCTOS)
                BookTable = ch.GetHeaderTableName(BOOK_PAGOS)
                BookTotalesTable = ch.GetHeaderTableName(BOOK_PAGOS_TOTALES)
                CFDIRelacionado = CONS_CFDI_RELACCIONADO
            End If
            Dim _sql As New StringBuilder
            ' SELECT ... INTO creates the table and fails if it already exists, so the script
            ' drops it first. This lets the same script run again.
            _sql.AppendLine(String.Format("DROP TABLE IF EXISTS SAT_PagosTJAux"))
            _sql.AppendLine(String.Format("/*=================================================================*/"))
            _sql.AppendLine(String.Format(String.Empty, CFDIRelacionado, BookTotalesTable))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty, If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty)))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            ' This statement fixes the work table's 12 columns by position, and the later INSERT
            ' ... SELECT statements must list the same number in the same order. Placeholder {7}
            ' is unused, so ROUND takes {8} (Monto) and the next column takes {9} (FechaPago).
            ' When Origen is "E", the issuer's RFC and name are used, otherwise the receiver's.
            ' Each payment row is flagged with 1 for Registros, Documentos and Pagos.
            _sql.AppendLine(String.Format("SELECT SAT.{0}, SAT.{1}, SAT.{2}, SAT.{3} As 'Serie', SAT.{4} As 'Folio', SAT.{5}, SAT.{6}, ROUND({8},2) As 'ImportePagado', SAT.{9},1 As 'Registros' ,1 As 'Documentos' ,1 As 'Pagos' INTO SAT_PagosTJAux " _
                                , FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, If(Origen = "E", FieldsMaestra.RFCEmisor, FieldsMaestra.RFCReceptor), If(Origen = "E", FieldsMaestra.RazonSocialEmisor, FieldsMaestra.RazonSocialReceptor), FieldsMaestra.Serie, FieldsMaestra.Folio,
                                FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.Monto, FieldsPagosPago.FechaPago))
            ' Here the argument list has one field fewer, so {8} is FechaPago and {7} is again
            ' skipped. These rows add a document with 0.0 paid and 0 in Registros and Pagos, so
            ' sums over the flag columns count it only as a document.
            _sql.AppendLine(String.Format("INSERT INTO SAT_PagosTJAux SELECT SAT.{0}, SAT.{1}, SAT.{2}, SAT.{3} As 'Serie', SAT.{4} As 'Folio', SAT.{5}, SAT.{6}, 0.0, SAT.{8},0 As 'Registros',1 As 'Documentos',0 As 'Pagos'", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, If(Origen = "E", FieldsMaestra.RFCEmisor, FieldsMaestra.RFCReceptor), If(Origen = "E", FieldsMaestra.RazonSocialEmisor, FieldsMaestra.RazonSocialReceptor), FieldsMaestra.Serie, FieldsMaestra.Folio,
                                           FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.FechaPago))
            _sql.AppendLine(String.Format(String.Empty, FieldsPagosPago.Monto, FieldsMaestra.uuid))
            _sql.AppendLine(String.Format(String.Empty, HeaderTable, BookTable, FieldsPagosPago.OperacionId))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty, FieldsPagosPago.FechaPago))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty, FieldsMaestra.Origen, Origen, FieldsMaestra.TipoComprobante, FieldsMaestra.uuid))
            _sql.AppendLine(String.Format(String.Empty, FieldsMaestra.Origen, Origen, FieldsMaestra.TipoComprobante))
            _sql.AppendLine(String.Format(String.Empty, FieldsMaestra.Cancelado))
            ' This follows the same column layout as the insert above, but the amount column is ''
            ' and Pagos is '0'. The work table's column types therefore come from the first SELECT
            ' INTO, and these values are converted to them.
            _sql.AppendLine(String.Format("INSERT INTO SAT_PagosTJAux SELECT SAT.{0}, SAT.{1}, SAT.{2}, SAT.{3} As 'Serie', SAT.{4} As 'Folio', SAT.{5}, SAT.{6}, '', SAT.{8},0 As 'Registros',1 As 'Documentos','0' As 'Pagos'", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado, If(Origen = "E", FieldsMaestra.RFCEmisor, FieldsMaestra.RFCReceptor), If(Origen = "E", FieldsMaestra.RazonSocialEmisor, FieldsMaestra.RazonSocialReceptor), FieldsMaestra.Serie, FieldsMaestra.Folio,
                                          FieldsMaestra.uuid, FieldsMaestra.Cancelado, FieldsPagosPago.FechaPago))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty, If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty)))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty, If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty), If(Origen = "E", String.Empty, String.Empty)))
            _sql.AppendLine(String.Format(String.Empty))
            _sql.AppendLine(String.Format(String.Empty))
            ' The script is returned as text, with one statement or fragment per line from
            ' AppendLine.
            Return _sql.ToString
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region


#End Region

    ''' <summary>
    ''' Returns an empty table that carries only the column schema, because WHERE 1=0 matches no
    ''' rows. For example, tipo "2" with a book name queries that book's detail table. A tipo other
    ''' than "1", "2" or "3", an empty resolved name, or any exception all end in Nothing, so
    ''' callers must check for it.
    ''' </summary>
    Public Function GetTableSchemaG(Book As String, tipo As String) As DataTable
        Try
            Dim ch As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = String.Empty
            ' The type's values and the query as 032's copy of this member gives them.
            Select Case tipo
                Case "1"
                    TableName = ch.GetHeaderTableName(Book)
                Case "2"
                    TableName = ch.GetDetailTableName(Book)
                Case "3"
                    TableName = Book
            End Select
            If Not String.IsNullOrEmpty(TableName) Then
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE 1=0 ", TableName), ConnectionString, 0)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The header table name is resolved with this class's ConnectionString, but the query itself
    ''' runs on the global book connection string.
    ''' </summary>
    Public Function GetCFDIsInsertedG(fhaini As DateTime, fhafin As DateTime) As DataTable
        Dim dt As DataTable
        Dim HeaderTable As String
        Try
            HeaderTable = (New CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BOOK_DOCTOS)
            dt = SqlHelper.ExecuteDatatable(String.Format(String.Empty, HeaderTable, fhaini.ToString(String.Empty), fhafin.ToString(String.Empty)), [GLOBAL].CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            ' Any failure reaches the caller as a plain Exception built from the message, with the
            ' original exception type not attached.
            Throw New Exception(String.Format(String.Empty, ex.Message))
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' DataTable is a reference type, so DataContent is the caller's own table, and clearing its
    ''' rows empties the table that was passed in. A table with 50 rows comes back with 0 rows and
    ''' the same columns, ready to receive new data under BookName.
    ''' </summary>
    Public Function AddDTToProcessG(dt As DataTable, BookName As String) As GuardataBooks
        Dim gb As GuardataBooks
        gb.DataContent = dt
        gb.DataContent.Rows.Clear()
        gb.BookName = BookName
        Return gb
    End Function

End Class

End Namespace
