' Stores and reads relation records that link a comprobante to an operation and carry folio,
' receptor, amount and currency data, kept in the book "eFact_DocumentoRelacion". Writes go
' through the eBOOK InsertinBook and UpdateinBook helpers. Reads and deletes run SQL against the
' header table name that CLS_MAESTRA resolves for the book. GetDocumentoRelacion maps one DataRow
' to an info object, and every list reader sends its rows through it. SetEstatusRelacion chains
' these calls: for each relation of an operation it marks the relation generated, sums Monto over
' the relations of that comprobante, and writes a paid flag onto the comprobante's header row.
' Every method relies on the ConnectionString property being set before it is called.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

Partial Public Class CLS_DocumentoRelacionDAO
    Inherits CLS_BaseDataObject

    Public Const m_BookNamePrefix As String = "eFact_DocumentoRelacion"
    ''' <summary>
    ''' The eBOOK insert and update helpers take this name, and GetHeaderTableName uses it to find
    ''' the physical table that the SQL statements below read, update and delete from.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return "eFact_DocumentoRelacion"
        End Get
    End Property

    ''' <summary>
    ''' Returns the value that InsertinBook gives back. IsGenerated is not sent here, while Update
    ''' sends it; SetEstatusRelacion later sets it to 1 through UpdateIsGenerated.
    ''' </summary>
    Public Function Insert(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
        Try
            Dim BookId As Integer
            Dim FieldsValues As List(Of CLS_FieldValues)

            FieldsValues = New List(Of CLS_FieldValues)

            ' These field names must match the column names that GetDocumentoRelacion reads back,
            ' or a stored value will not round-trip into the info object.
            With FieldsValues
                .Add(New CLS_FieldValues("ComprobanteBookId", TipoInfo.ComprobanteBookId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("ComprobanteId", TipoInfo.ComprobanteId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("InvoiceDate", TipoInfo.InvoiceDate, ModEnums.FieldType.Date))
                .Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("SubTotal", TipoInfo.SubTotal, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("IVA", TipoInfo.IVA, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("Total", TipoInfo.Total, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("UUID", TipoInfo.UUID, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("FechaTimbrado", TipoInfo.FechaTimbrado, ModEnums.FieldType.Date))
                .Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("Paridad", TipoInfo.Paridad, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("OperationBookId", TipoInfo.OperationBookId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("OperationId", TipoInfo.OperationId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("Monto", TipoInfo.Monto, ModEnums.FieldType.Number))
            End With

            Dim TableName As String = ""

            ' This inner Try has an empty Catch, so any failure in the table lookup or the header
            ' UPDATE is ignored and the book insert below still runs.
            Try
                ' The operation header is stamped only when an operation is linked. An OperationId
                ' of 0 skips it; an OperationId of 57 updates row Id = 57 in the header table of
                ' OperationBookId with this record's series and folio.
                If TipoInfo.OperationId > 0 Then
                    TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(Convert.ToInt32(TipoInfo.OperationBookId))
                    ' Single quotes are doubled so a series such as O'A becomes O''A inside the
                    ' SQL string literal.
                    SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET DocumentoRelacion_Series = '{1}', DocumentoRelacion_Folio = '{2}' WHERE Id = {3}", TableName, Replace(TipoInfo.FolioSeries, "'", "''"), Replace(TipoInfo.FolioNumber, "'", "''"), TipoInfo.OperationId), ConnectionString)
                End If
            Catch
            End Try

            ' This runs after the header stamp, so that row already carries the series and folio
            ' when the relation record is created.
            BookId = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldsValues, Nothing, ConnectionString)

            Return BookId

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends the same fields as Insert plus IsGenerated, targets the record TipoInfo.Id, and does
    ''' not touch the operation header row. Any property left at its default overwrites the stored
    ''' value.
    ''' </summary>
    Public Function Update(ByVal TipoInfo As CLS_DocumentoRelacionInfo) As Integer
        Try
            Dim BookId As Integer
            Dim FieldsValues As List(Of CLS_FieldValues)

            FieldsValues = New List(Of CLS_FieldValues)

            With FieldsValues
                .Add(New CLS_FieldValues("ComprobanteBookId", TipoInfo.ComprobanteBookId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("ComprobanteId", TipoInfo.ComprobanteId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("FolioSeries", TipoInfo.FolioSeries, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("FolioNumber", TipoInfo.FolioNumber, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("InvoiceDate", TipoInfo.InvoiceDate, ModEnums.FieldType.Date))
                .Add(New CLS_FieldValues("ReceptorRFC", TipoInfo.ReceptorRFC, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("ReceptorName", TipoInfo.ReceptorName, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("SubTotal", TipoInfo.SubTotal, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("IVA", TipoInfo.IVA, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("Total", TipoInfo.Total, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("UUID", TipoInfo.UUID, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("FechaTimbrado", TipoInfo.FechaTimbrado, ModEnums.FieldType.Date))
                .Add(New CLS_FieldValues("Moneda", TipoInfo.Moneda, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("Paridad", TipoInfo.Paridad, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("OperationBookId", TipoInfo.OperationBookId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("OperationId", TipoInfo.OperationId, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("TipoRelacion", TipoInfo.TipoRelacion, ModEnums.FieldType.Char))
                .Add(New CLS_FieldValues("Monto", TipoInfo.Monto, ModEnums.FieldType.Number))
                .Add(New CLS_FieldValues("IsGenerated", TipoInfo.IsGenerated, ModEnums.FieldType.Number))
            End With

            BookId = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldsValues, Nothing, TipoInfo.Id, ConnectionString)

            Return BookId

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The parameter named Folio is compared with the record's Id column, not with FolioNumber. The
    ''' result is whatever count ExecuteNonQuery reports for the DELETE.
    ''' </summary>
    Public Function Delete(ByVal Folio As Integer) As Integer

        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Lineas As Integer

            Lineas = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE Id = {1}", TableName, Folio.ToString), ConnectionString)

            Return Lineas

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes every relation whose OperationBookId and OperationId both match, which clears all
    ''' links of one operation in a single statement.
    ''' </summary>
    Public Function Delete(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As Integer

        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Lineas As Integer

            Lineas = SqlHelper.ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE OperationBookId = {1} AND OperationId = {2}", TableName, OperationBookId.ToString, OperationId.ToString), ConnectionString)

            Return Lineas

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns raw rows ordered by Id, with column names as stored in the book table.
    ''' GetDocumentosRelacion turns this result into typed objects.
    ''' </summary>
    Public Function GetDocumentosRelacionTable() As DataTable
        Try
            Dim TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} ORDER BY Id", TableName), ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Each column is guarded by IsDBNull, so a NULL leaves the property at its default. A column
    ''' missing from Row makes the indexer throw; that error, like a failed conversion, is written
    ''' to the console and rethrown as a new Exception whose message starts with
    ''' "GetDocumentosRelacion : ". Id is read with CInt and the numeric columns with CDbl, so a
    ''' stored IsGenerated of 1 becomes 1.0.
    ''' </summary>
    Public Function GetDocumentoRelacion(ByVal Row As DataRow) As CLS_DocumentoRelacionInfo

        Dim TipoInfo As CLS_DocumentoRelacionInfo = Nothing

        Try
            TipoInfo = New CLS_DocumentoRelacionInfo

            With TipoInfo
                If Not IsDBNull(Row("Id")) Then .Id = CInt(Row("Id"))
                If Not IsDBNull(Row("ComprobanteBookId")) Then .ComprobanteBookId = CDbl(Row("ComprobanteBookId"))
                If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = CDbl(Row("ComprobanteId"))
                If Not IsDBNull(Row("FolioSeries")) Then .FolioSeries = CStr(Row("FolioSeries"))
                If Not IsDBNull(Row("FolioNumber")) Then .FolioNumber = CStr(Row("FolioNumber"))
                If Not IsDBNull(Row("InvoiceDate")) Then .InvoiceDate = CDate(Row("InvoiceDate"))
                If Not IsDBNull(Row("ReceptorRFC")) Then .ReceptorRFC = CStr(Row("ReceptorRFC"))
                If Not IsDBNull(Row("ReceptorName")) Then .ReceptorName = CStr(Row("ReceptorName"))
                If Not IsDBNull(Row("SubTotal")) Then .SubTotal = CDbl(Row("SubTotal"))
                If Not IsDBNull(Row("IVA")) Then .IVA = CDbl(Row("IVA"))
                If Not IsDBNull(Row("Total")) Then .Total = CDbl(Row("Total"))
                If Not IsDBNull(Row("UUID")) Then .UUID = CStr(Row("UUID"))
                If Not IsDBNull(Row("FechaTimbrado")) Then .FechaTimbrado = CDate(Row("FechaTimbrado"))
                If Not IsDBNull(Row("Moneda")) Then .Moneda = CStr(Row("Moneda"))
                If Not IsDBNull(Row("Paridad")) Then .Paridad = CDbl(Row("Paridad"))
                If Not IsDBNull(Row("OperationBookId")) Then .OperationBookId = CDbl(Row("OperationBookId"))
                If Not IsDBNull(Row("OperationId")) Then .OperationId = CDbl(Row("OperationId"))
                If Not IsDBNull(Row("TipoRelacion")) Then .TipoRelacion = CStr(Row("TipoRelacion"))
                If Not IsDBNull(Row("Monto")) Then .Monto = CDbl(Row("Monto"))
                If Not IsDBNull(Row("IsGenerated")) Then .IsGenerated = CDbl(Row("IsGenerated"))
            End With

        Catch ex As Exception
            Dim Mensaje As String = String.Format("GetDocumentosRelacion : {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try

        Return TipoInfo
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when the table is Nothing or has no rows. Each row is
    ''' mapped in Id order.
    ''' </summary>
    Public Function GetDocumentosRelacion() As List(Of CLS_DocumentoRelacionInfo)

        Dim Lista As List(Of CLS_DocumentoRelacionInfo)
        Dim Tabla As DataTable

        Try
            Lista = New List(Of CLS_DocumentoRelacionInfo)

            Tabla = GetDocumentosRelacionTable()

            If Tabla IsNot Nothing Then
                If Tabla.Rows.Count > 0 Then
                    For Each Row As DataRow In Tabla.Rows
                        Dim TipoInfo As CLS_DocumentoRelacionInfo = GetDocumentoRelacion(Row)
                        Lista.Add(TipoInfo)
                    Next
                End If
            End If

            Return Lista

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Despite the name, this overload returns typed objects, not a DataTable. It selects only the
    ''' relations of one operation, ordered by Id, and SetEstatusRelacion uses it to find the
    ''' relations to process.
    ''' </summary>
    Public Function GetDocumentosRelacionTable(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
        Dim Lista As New List(Of CLS_DocumentoRelacionInfo)

        Try
            Dim TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Resultado As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE OperationBookId = {1} AND OperationId = {2} ORDER BY Id", TableName, OperationBookId.ToString, OperationId.ToString), ConnectionString)
            Dim Datos As DataTable = Resultado

            For Each Row As DataRow In Datos.Rows
                Lista.Add(GetDocumentoRelacion(Row))
            Next

            Return Lista

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Filtro is appended word for word after the folio conditions, so it must be a complete
    ''' fragment with its own connector. For example, "AND IsGenerated = 0" yields "... FolioNumber
    ''' = 'A1' AND IsGenerated = 0 ORDER BY Id", and the empty default adds nothing. A Nothing Serie
    ''' or Folio throws on ToString before any query runs.
    ''' </summary>
    Public Function GetDocumentosRelacionTableBySerieAndFolio(ByVal Serie As String, ByVal Folio As String, Optional ByVal Filtro As String = "") As List(Of CLS_DocumentoRelacionInfo)
        Dim Lista As New List(Of CLS_DocumentoRelacionInfo)

        Try
            Dim TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Resultado As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE FolioSeries = '{1}' AND FolioNumber = '{2}' {3} ORDER BY Id", TableName, Replace(Serie.ToString, "'", "''"), Replace(Folio.ToString, "'", "''"), Filtro), ConnectionString)
            Dim Datos As DataTable = Resultado

            For Each Row As DataRow In Datos.Rows
                Lista.Add(GetDocumentoRelacion(Row))
            Next

            Return Lista

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Selects every relation pointing at one comprobante, whatever operation it belongs to. Filtro
    ''' is spliced in the same way as in the folio search. SetEstatusRelacion sums the Monto column
    ''' of this result.
    ''' </summary>
    Public Function GetDocumentosRelacionTableAnticipos(ByVal ComprobanteBookId As Integer, ByVal ComprobanteId As Integer, Optional ByVal Filtro As String = "") As DataTable
        Try
            Dim TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ComprobanteBookId = {1} AND ComprobanteId = {2} {3} ORDER BY Id", TableName, ComprobanteBookId, ComprobanteId, Filtro), ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For each relation of the comprobante's operation, the method compares the relation's Total
    ''' with the sum of Monto over all relations of the same comprobante, including the relation
    ''' itself. With Total 1000 and Monto values of 400 and 600, Pagado is 1000 and noPagos becomes
    ''' '1'. With only the 400, or with a Total of 999.99 against 1000, the values differ and
    ''' noPagos becomes '0'.
    ''' </summary>
    Public Sub SetEstatusRelacion(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Estatus As Boolean)

        Try
            Dim Documentos As List(Of CLS_DocumentoRelacionInfo)
            Dim Anticipos As DataTable
            Dim Maestra As New CLS_MAESTRA
            Dim TableName As String
            Dim Filtro As String
            Dim Relacion As CLS_DocumentoRelacionInfo
            Dim Pagado As Decimal

            Maestra.ConnectionString = ConnectionString

            ' With an empty filter, no relation is left out of the sum, including those already
            ' flagged by UpdateIsGenerated.
            Filtro = ""

            Documentos = GetDocumentosRelacionTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

            For Each Relacion In Documentos
                ' The relation is flagged IsGenerated = 1 before its comprobante's sums are
                ' computed. The flag is set even if a later step in the loop throws.
                UpdateIsGenerated(Relacion)

                ' ComprobanteBookId and ComprobanteId are held as Double and narrowed with CInt,
                ' which rounds any fractional value to the nearest integer.
                Anticipos = GetDocumentosRelacionTableAnticipos(CInt(Relacion.ComprobanteBookId), CInt(Relacion.ComprobanteId), Filtro)

                Pagado = 0

                ' A NULL Monto in any row makes CDec throw, which stops the whole loop with
                ' earlier comprobantes already updated.
                For Each Row As DataRow In Anticipos.Rows
                    Pagado += CDec(Row.Item("Monto"))
                Next

                ' The comprobante's own book decides which header table receives the paid flag, so
                ' relations of one operation can update headers in different tables.
                TableName = Maestra.GetHeaderTableName(CInt(Relacion.ComprobanteBookId))

                ' tipoPago_id is always written as 4115. noPagos is written as the quoted text 1
                ' or 0 from an exact Decimal comparison of the Double Total converted with CDec.
                ' The Id value is also compared as a quoted string.
                SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET tipoPago_id = {1}, noPagos = '{2}' WHERE Id = '{3}'", TableName, "4115", If(CDec(Relacion.Total) = Pagado, 1, 0), Relacion.ComprobanteId.ToString), ConnectionString, 99)
            Next

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Changes only the IsGenerated column of the row whose Id matches, setting it to 1. None of
    ''' the code here sets it back to 0.
    ''' </summary>
    Public Sub UpdateIsGenerated(ByVal Documento As CLS_DocumentoRelacionInfo)
        Try
            Dim TableName As String

            TableName = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET IsGenerated = 1 WHERE Id = {1}", TableName, Documento.Id), ConnectionString, 99)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class

End Namespace
