Imports System.Data.SqlClient
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CLS_Pago = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace DataLayer
    ''' <summary>
    ''' Guardata's bulk import of CFDIs (the XML imports of CLS_IoXMLBAL): BuildDataBooksG puts a
    ''' document's rows into BooksList, one table per book (gMaestra, gComprobanteENC and its lines,
    ''' the taxes, the payment complements...), numbered locally from 0 with the links between them;
    ''' InsertBooksG then gives the rows the books' next document numbers and writes them in one
    ''' transaction. The first commit holds neither for Guardata's books (eFacturasCore's piece of the
    ''' class builds another product's books); both are written from the import's calls.
    ''' </summary>
    Partial Public Class CLS_gMaestraDAL

        ''' <summary>Names of the master book's columns that its entity spells another way.</summary>
        Private Shared ReadOnly MaestraAliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"Anio", "Año"}, {"TipoCambio", "TipoDeCambio"}, {"Version", "VersionCFDI"}, {"FechaActualizacionSAT", "FechaUltSAT"}}

        ''' <summary>The links between the books: the child's column holds the parent's local number.</summary>
        Private Shared ReadOnly Links As (Child As String, Column As String, Parent As String)() = {
            ("gComprobanteENC", "IdgMaestra", "gMaestra"),
            ("gTraslados", "IdComprobante", "gMaestra"),
            ("gRetenciones", "IdComprobante", "gMaestra"),
            ("ComplementosPagosPago", "OperacionId", "gMaestra"),
            ("ComplementosPagosDoctoRelacionado", "OperacionId", "ComplementosPagosPago"),
            ("ComplementosPagosImpuestos", "OperacionId", "ComplementosPagosPago"),
            ("ComplementosPagosTraslado", "OperacionId", "ComplementosPagosImpuestos"),
            ("ComplementosPagosRetencion", "OperacionId", "ComplementosPagosImpuestos"),
            ("gComercioExterior", "OperacionId", "gMaestra"),
            ("gRecibos", "ComprobanteId", "gComprobanteENC")}

        ''' <summary>Detail books: their rows carry their header's local number in Num_Doc.</summary>
        Private Shared ReadOnly DetailBooks As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"gComprobanteDET", "gComprobanteENC"}, {"ValesDeDespensaDET", "ValesDeDespensa"}}

        ''' <summary>Columns the book tables compute or the engine fills.</summary>
        Private Shared ReadOnly ComputedColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"Id", "Doc_Cve_Doc", "Bok_Cve_Bol", "Cabecero_id"}

#Region "BuildDataBooksG"

        ''' <summary>
        ''' Adds one document's rows to BooksList: its master record, its invoice with the lines, its
        ''' transferred and withheld taxes, its payments with the documents they pay, its foreign-trade
        ''' data and (with the PACC licence's books) the order number of its addenda and its food
        ''' vouchers. The local numbers advance (IdMaestra, IdComprobante...). Returns an empty string,
        ''' or the error's message. FullFileName, the file the callers read the document from, goes to no book.
        ''' </summary>
        Public Function BuildDataBooksG(MaestraInfo As CLS_gMaestraInfo, ComprobanteInfo As CLS_gComprobanteInfo,
                                        ImpuestosTrasladados As List(Of CLS_gTrasladosInfo), ImpuestosRetenidos As List(Of CLS_gRetencionesInfo),
                                        Pagos As List(Of CLS_Pago), ComercioExterior As List(Of CLS_ComercioExteriorInfo),
                                        FullFileName As String, AddendaNumOrden As EntityObjects.CLS_AddendaNumOrden_Info,
                                        ValesDeDespensa As CLS_ValesDeDespensa_Info) As String
            Try
                If MaestraInfo Is Nothing Then Throw New ArgumentNullException(NameOf(MaestraInfo))
                Dim maestraId As Integer = IdMaestra
                If Pagos IsNot Nothing AndAlso Pagos.Count > 0 Then
                    ' The master record carries its first payment's date and amount.
                    Dim fecha As Date
                    If Date.TryParse(Pagos(0).FechaPago, fecha) Then MaestraInfo.FechaPago = fecha
                    Dim monto As Decimal
                    If Decimal.TryParse(Pagos(0).Monto, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, monto) Then MaestraInfo.MontoPago = monto
                End If
                AddBookRow(BookName, maestraId, MaestraInfo, MaestraAliases, Nothing)
                IdMaestra += 1

                If ComprobanteInfo IsNot Nothing Then
                    Dim comprobanteId As Integer = IdComprobante
                    AddBookRow("gComprobanteENC", comprobanteId, ComprobanteInfo, Nothing, New Dictionary(Of String, Object) From {{"IdgMaestra", maestraId}})
                    If ComprobanteInfo.Detalle IsNot Nothing Then
                        Dim line As Integer = 0
                        For Each detalle As CLS_gComprobanteDetalleInfo In ComprobanteInfo.Detalle
                            line += 1
                            AddBookRow("gComprobanteDET", comprobanteId, detalle, Nothing, New Dictionary(Of String, Object) From {{Functions.LineNumberField, line}})
                        Next
                    End If
                    IdComprobante += 1
                End If

                For Each tax As CLS_gTrasladosInfo In If(ImpuestosTrasladados, New List(Of CLS_gTrasladosInfo))
                    AddBookRow("gTraslados", IdImpuestoTras, tax, Nothing, New Dictionary(Of String, Object) From {{"IdComprobante", maestraId}})
                    IdImpuestoTras += 1
                Next
                For Each tax As CLS_gRetencionesInfo In If(ImpuestosRetenidos, New List(Of CLS_gRetencionesInfo))
                    AddBookRow("gRetenciones", IdImpuestoRet, tax, Nothing, New Dictionary(Of String, Object) From {{"IdComprobante", maestraId}})
                    IdImpuestoRet += 1
                Next

                For Each pago As CLS_Pago In If(Pagos, New List(Of CLS_Pago))
                    Dim pagoId As Integer = IdPago
                    AddBookRow("ComplementosPagosPago", pagoId, pago, Nothing, New Dictionary(Of String, Object) From {{"OperacionId", maestraId}})
                    For Each docto In If(pago.Documentos, New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado))
                        AddBookRow("ComplementosPagosDoctoRelacionado", IdPagoDocto, docto, Nothing, New Dictionary(Of String, Object) From {{"OperacionId", pagoId}})
                        IdPagoDocto += 1
                    Next
                    IdPago += 1
                Next

                For Each comercio As CLS_ComercioExteriorInfo In If(ComercioExterior, New List(Of CLS_ComercioExteriorInfo))
                    AddBookRow("gComercioExterior", IdComercioExterior, comercio, Nothing, New Dictionary(Of String, Object) From {{"OperacionId", maestraId}})
                    IdComercioExterior += 1
                Next

                If AddendaNumOrden IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(AddendaNumOrden.numOrden) Then
                    AddBookRow("AddendaNumOrden", IdAddendanumOrden, New With {.UUID = MaestraInfo.UUID, .NumOrden = AddendaNumOrden.numOrden}, Nothing, Nothing)
                    IdAddendanumOrden += 1
                End If
                If ValesDeDespensa IsNot Nothing Then
                    Dim valesId As Integer = IdValesDeDespensa
                    AddBookRow("ValesDeDespensa", valesId, ValesDeDespensa, Nothing, Nothing)
                    Dim line As Integer = 0
                    For Each vale As CLS_ValesDeDespensaDET_Info In If(ValesDeDespensa.Detalle, New List(Of CLS_ValesDeDespensaDET_Info))
                        line += 1
                        AddBookRow("ValesDeDespensaDET", valesId, vale, Nothing, New Dictionary(Of String, Object) From {{Functions.LineNumberField, line}})
                    Next
                    IdValesDeDespensa += 1
                End If
                Return String.Empty
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' A new row in the book's table of BooksList (when the import loaded that book), its Num_Doc the
        ''' local number, its columns from the entity's properties of the same name (or the alias), then
        ''' the given values.
        ''' </summary>
        Private Sub AddBookRow(Book As String, LocalNumber As Integer, Entity As Object, Aliases As Dictionary(Of String, String), Values As Dictionary(Of String, Object))
            If BooksList Is Nothing Then Throw New InvalidOperationException("BooksList no tiene los libros de la importación.")
            Dim found = BooksList.Where(Function(b) String.Equals(b.BookName, Book, StringComparison.OrdinalIgnoreCase) AndAlso b.DataContent IsNot Nothing).ToList()
            If found.Count = 0 Then Return
            Dim table As DataTable = found(0).DataContent
            Dim row As DataRow = table.NewRow()
            Dim properties = Entity.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.GetIndexParameters().Length = 0).ToList()
            For Each column As DataColumn In table.Columns
                If column.ReadOnly OrElse ComputedColumns.Contains(column.ColumnName) Then Continue For
                Dim name As String = column.ColumnName
                Dim source As String = Nothing
                If Aliases IsNot Nothing AndAlso Aliases.TryGetValue(name, source) Then name = source
                Dim prop As PropertyInfo = properties.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
                If prop IsNot Nothing Then SetCell(row, column, prop.GetValue(Entity))
            Next
            If table.Columns.Contains(Functions.DocumentNumberField) Then row(Functions.DocumentNumberField) = LocalNumber
            If Values IsNot Nothing Then
                For Each pair As KeyValuePair(Of String, Object) In Values
                    If table.Columns.Contains(pair.Key) Then SetCell(row, table.Columns(pair.Key), pair.Value)
                Next
            End If
            table.Rows.Add(row)
        End Sub

        ''' <summary>A value into a cell of the column's type: yes/no as 1/0, unset dates and Nothing as NULL.</summary>
        Private Shared Sub SetCell(Row As DataRow, Column As DataColumn, Value As Object)
            If Value Is Nothing OrElse (TypeOf Value Is Date AndAlso CDate(Value) = Date.MinValue) Then
                Row(Column) = DBNull.Value
                Return
            End If
            If TypeOf Value Is Boolean Then Value = If(CBool(Value), 1, 0)
            If Not Value.GetType().IsPrimitive AndAlso Not TypeOf Value Is String AndAlso Not TypeOf Value Is Date AndAlso Not TypeOf Value Is Decimal Then Return
            Try
                If Column.DataType Is GetType(String) Then
                    Row(Column) = Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
                Else
                    Row(Column) = Convert.ChangeType(Value, Column.DataType, Globalization.CultureInfo.InvariantCulture)
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Row(Column) = DBNull.Value
            End Try
        End Sub

#End Region

#Region "InsertBooksG"

        ''' <summary>
        ''' Writes the rows BooksList holds: each book's rows get the book's next document numbers (past
        ''' its last document and its folio in dbCONF_BLOQ, which moves past them), the links between the
        ''' books follow, and every row is inserted, all in one transaction. Returns an empty string, or
        ''' the error's message (nothing is written then).
        ''' </summary>
        Public Shadows Function InsertBooksG() As String
            If BooksList Is Nothing Then Return String.Empty
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Using connection As New SqlConnection(ConnectionString)
                connection.Open()
                Using transaction As SqlTransaction = connection.BeginTransaction()
                    Try
                        Dim bases As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                        Dim books = BooksList.Where(Function(b) b.DataContent IsNot Nothing AndAlso b.DataContent.Rows.Count > 0).ToList()
                        ' The numbers of each header book.
                        For Each book In books
                            If DetailBooks.ContainsKey(book.BookName) OrElse Not book.DataContent.Columns.Contains(Functions.DocumentNumberField) Then Continue For
                            Dim table As String = maestra.GetHeaderTableName(book.BookName)
                            If String.IsNullOrEmpty(table) Then Throw New InvalidOperationException(String.Format("No existe el libro {0}.", book.BookName))
                            bases(book.BookName) = Reserve(transaction, book.BookName, table, book.DataContent.Rows.Count)
                        Next
                        ' Own numbers, then links, then lines.
                        Dim locals As New Dictionary(Of String, Dictionary(Of Integer, Integer))(StringComparer.OrdinalIgnoreCase)
                        For Each book In books
                            If Not bases.ContainsKey(book.BookName) Then Continue For
                            Dim map As New Dictionary(Of Integer, Integer)
                            For i As Integer = 0 To book.DataContent.Rows.Count - 1
                                Dim row As DataRow = book.DataContent.Rows(i)
                                Dim local As Integer = If(IsDBNull(row(Functions.DocumentNumberField)), i, Convert.ToInt32(row(Functions.DocumentNumberField)))
                                If Not map.ContainsKey(local) Then map(local) = bases(book.BookName) + i
                                row(Functions.DocumentNumberField) = bases(book.BookName) + i
                            Next
                            locals(book.BookName) = map
                        Next
                        For Each link In Links
                            Dim child = books.FirstOrDefault(Function(b) String.Equals(b.BookName, link.Child, StringComparison.OrdinalIgnoreCase))
                            If child.DataContent Is Nothing OrElse Not child.DataContent.Columns.Contains(link.Column) OrElse Not bases.ContainsKey(link.Parent) Then Continue For
                            For Each row As DataRow In child.DataContent.Rows
                                If IsDBNull(row(link.Column)) Then Continue For
                                row(link.Column) = Parent(locals(link.Parent), bases(link.Parent), Convert.ToInt32(row(link.Column)))
                            Next
                        Next
                        For Each book In books
                            Dim header As String = Nothing
                            If Not DetailBooks.TryGetValue(book.BookName, header) OrElse Not bases.ContainsKey(header) Then Continue For
                            For Each row As DataRow In book.DataContent.Rows
                                row(Functions.DocumentNumberField) = Parent(locals(header), bases(header), Convert.ToInt32(row(Functions.DocumentNumberField)))
                            Next
                        Next
                        ' The rows.
                        For Each book In books
                            Dim table As String
                            Dim header As String = Nothing
                            If DetailBooks.TryGetValue(book.BookName, header) Then
                                table = maestra.GetDetailTableName(header)
                            ElseIf Not book.DataContent.Columns.Contains(Functions.DocumentNumberField) Then
                                table = book.BookName
                            Else
                                table = maestra.GetHeaderTableName(book.BookName)
                            End If
                            If String.IsNullOrEmpty(table) Then Continue For
                            Dim bookId As Integer = New CLS_Conf_Bloq(ConnectionString).GetBookId(If(header, book.BookName))
                            InsertRows(transaction, table, book.DataContent, bookId)
                        Next
                        transaction.Commit()
                        Return String.Empty
                    Catch ex As Exception
                        transaction.Rollback()
                        Return ex.Message
                    End Try
                End Using
            End Using
        End Function

        Private Shared Function Parent(Map As Dictionary(Of Integer, Integer), Base As Integer, Local As Integer) As Integer
            Dim number As Integer
            If Map.TryGetValue(Local, number) Then Return number
            Return Base + Local
        End Function

        ''' <summary>Takes Count numbers of a book: the first is past its last document and its folio; the folio moves past the last.</summary>
        Private Shared Function Reserve(Transaction As SqlTransaction, Book As String, Table As String, Count As Integer) As Integer
            Dim first As Integer
            Using command As New SqlCommand(String.Format("SELECT ISNULL(MAX([{1}]), 0) + 1 FROM [{0}]", Table, Functions.DocumentNumberField), Transaction.Connection, Transaction)
                first = Convert.ToInt32(command.ExecuteScalar())
            End Using
            Using command As New SqlCommand("SELECT ISNULL(FOL_ACT, 0) FROM dbCONF_BLOQ WHERE DES_BLOQ = @p0", Transaction.Connection, Transaction)
                command.Parameters.AddWithValue("@p0", Book)
                Dim folio As Object = command.ExecuteScalar()
                If folio IsNot Nothing AndAlso Not IsDBNull(folio) Then first = Math.Max(first, Convert.ToInt32(folio))
            End Using
            Using command As New SqlCommand("UPDATE dbCONF_BLOQ SET FOL_ACT = @p0 WHERE DES_BLOQ = @p1", Transaction.Connection, Transaction)
                command.Parameters.AddWithValue("@p0", first + Count)
                command.Parameters.AddWithValue("@p1", Book)
                command.ExecuteNonQuery()
            End Using
            Return first
        End Function

        ''' <summary>Inserts the rows into the table: the columns both have, the engine's own ones filled.</summary>
        Private Shared Sub InsertRows(Transaction As SqlTransaction, Table As String, Rows As DataTable, BookId As Integer)
            Dim existing As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using command As New SqlCommand("SELECT name FROM syscolumns WHERE id = OBJECT_ID(@p0)", Transaction.Connection, Transaction)
                command.Parameters.AddWithValue("@p0", Table)
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        existing.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            Dim columns = Rows.Columns.Cast(Of DataColumn)().Where(Function(c) existing.Contains(c.ColumnName) AndAlso Not ComputedColumns.Contains(c.ColumnName) AndAlso
                                                                         Not String.Equals(c.ColumnName, Table & "_Id", StringComparison.OrdinalIgnoreCase)).ToList()
            Dim isBook As Boolean = existing.Contains(Functions.DocumentNumberField)
            If Not isBook Then columns = columns.Where(Function(c) Not String.Equals(c.ColumnName, "Id", StringComparison.OrdinalIgnoreCase)).ToList()
            For Each row As DataRow In Rows.Rows
                Dim names As New List(Of String)
                Dim values As New List(Of Object)
                For Each column As DataColumn In columns
                    names.Add(column.ColumnName)
                    values.Add(row(column))
                Next
                If isBook Then
                    Dim number As Object = row(Functions.DocumentNumberField)
                    For Each pair In {(Functions.DocumentKeyField, number), (Functions.DataIdField, number), (Functions.BookIdField, CObj(BookId))}
                        If Not existing.Contains(pair.Item1) Then Continue For
                        Dim index As Integer = names.FindIndex(Function(n) String.Equals(n, pair.Item1, StringComparison.OrdinalIgnoreCase))
                        If index >= 0 Then
                            If IsDBNull(values(index)) OrElse pair.Item1 = Functions.BookIdField Then values(index) = pair.Item2
                        Else
                            names.Add(pair.Item1)
                            values.Add(pair.Item2)
                        End If
                    Next
                    If existing.Contains("FHA_ALTA") AndAlso Not names.Contains("FHA_ALTA", StringComparer.OrdinalIgnoreCase) Then
                        names.Add("FHA_ALTA")
                        values.Add(Date.Now)
                    End If
                End If
                Dim sql As String = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", Table, String.Join(", ", names.Select(Function(n) "[" & n & "]")),
                                                  String.Join(", ", Enumerable.Range(0, names.Count).Select(Function(i) "@p" & i.ToString())))
                Using command As New SqlCommand(sql, Transaction.Connection, Transaction)
                    For i As Integer = 0 To values.Count - 1
                        command.Parameters.AddWithValue("@p" & i.ToString(), If(values(i), DBNull.Value))
                    Next
                    command.ExecuteNonQuery()
                End Using
            Next
        End Sub

#End Region

    End Class
End Namespace
