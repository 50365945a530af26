' Stores electronic invoice records as rows in named books and reads sales note headers. The
' Insert overloads either receive a caller's transaction or open their own and commit it after the
' inner call returns. The overload that takes a transaction but no book name picks a per-month
' book from the invoice date. InsertaNota maps each invoice property to a column value and inserts
' the row into the given book on the caller's transaction. It then writes the new row id and the
' book id back onto the same invoice object. GetNotaVenta resolves the sales note header table
' through the master catalog and queries it with a condition supplied by the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports guardaEntities = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' Base of the per-month book names, to which Insert appends a year and a two-digit month.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "eFact_Cfds"
        ''' <summary>
        ''' Returns the bare prefix, without the year and month suffix that Insert appends.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

        Public Property Transaction() As CLS_SqlCommandWithTransaction

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Opens its own transaction and lets the transaction-taking overload choose the monthly
        ''' book. The commit runs only if that call returns; if it throws, the commit is skipped and
        ''' Using still disposes the transaction.
        ''' </summary>
        Public Function Insert(ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Integer
            Using oTransaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                Dim id As Integer = Insert(ComprobanteInfo, oTransaction)
                oTransaction.CommitTransaction()
                Return id
            End Using
        End Function
        Public Function Insert(ComprobanteInfo As Facturak.CLS_ComprobanteInfo, Transaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim book_name As String

                ' The "0#" format pads to at least two digits, so a four-digit year passes through
                ' unchanged: 2024 gives "2024".
                Dim _Year As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                ' Months below 10 get a leading zero so the suffix always has two month digits.
                ' For example, March 2024 yields "03" and the book name "eFact_Cfds202403", while
                ' November yields "11".
                Dim _Month As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
                book_name = String.Format("{0}{1}{2}", m_BookNamePrefix, _Year, _Month)
                ' The transaction is passed on and is not committed here, because the caller owns
                ' it.
                Return Insert(ComprobanteInfo, book_name, Transaction)
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Works like the first overload, but inserts into the book named by the caller instead of
        ''' one derived from InvoiceDate. The commit is reached only when the inner insert returns
        ''' normally.
        ''' </summary>
        Public Function Insert(ComprobanteInfo As Facturak.CLS_ComprobanteInfo, Book_Name As String) As Integer
            Try
                Using oTransaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                    Dim id As Integer = Insert(ComprobanteInfo, Book_Name, oTransaction)
                    oTransaction.CommitTransaction()
                    Return id
                End Using
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Returns every row of the sales note header table that matches the caller's condition.
        ''' </summary>
        Public Function GetNotaVenta(ByVal filtro As String) As DataTable
            Dim sql As String = ""
            Dim _maestra As New CLS_MAESTRA
            _maestra.ConnectionString = ConnectionString

            ' The physical table name is looked up in the master catalog under the key "NOTAVENTA"
            ' rather than being fixed in this code.
            Dim tablenotaventa As String = _maestra.GetHeaderTableName("NOTAVENTA")

            ' The condition num_doc>0 always applies. The filtro text is appended verbatim as a
            ' SQL boolean expression, so it must be a complete predicate; an empty string leaves a
            ' dangling "and" and the query fails.
            sql = $"select * from {tablenotaventa} where num_doc>0 and {filtro} "

            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        End Function

        ''' <summary>
        ''' Inserts the row on the caller's transaction and never commits, so the caller decides
        ''' whether the row persists. The caller's invoice object is modified: CFDXML may be trimmed
        ''' at the front, and Id and ComprobanteBookId are overwritten.
        ''' </summary>
        Public Function InsertaNota(ComprobanteInfo As Facturak.CLS_ComprobanteInfo, Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim _Bloq As New CLS_Conf_Bloq()
                _Bloq.ConnectionString = ConnectionString
                ' The book id is resolved through ConnectionString rather than through the
                ' transaction, and it is stored on the invoice after the insert succeeds.
                Dim idlibro = _Bloq.GetBookId(Book_Name)

                Dim fielvalues As New List(Of CLS_FieldValues)

                ' Drops anything before the first "<" so the stored XML begins at its first tag;
                ' for example, "xx<cfdi/>" becomes "<cfdi/>". An xi of 0 means the text already
                ' starts with a tag and -1 means there is no "<" at all, and both cases leave the
                ' text unchanged.
                Dim xi = ComprobanteInfo.CFDXML.IndexOf("<")
                If (xi > 0) Then
                    ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(xi, ComprobanteInfo.CFDXML.Length - xi)
                End If



                Dim id As Integer
                ' Most column names equal the property names. The exceptions are ReceptorRFC,
                ' NoControl, NoDeOrden, NoRemision and FhaPedimento, which read differently named
                ' properties. Boolean flags are stored as the integers 1 or 0.
                With ComprobanteInfo
                    fielvalues.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim(), ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("FolioSeries", .FolioSeries, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("OriginalString", .OriginalString, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Email", .Email, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, ModEnums.FieldType.DateType))
                    fielvalues.Add(New CLS_FieldValues("OperationType", .OperationType, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("SerieId", .SerieId, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("OperationId", .OperationId, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("ReceptorName", .ReceptorName, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("SubTotal", .SubTotal, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("Descuento", .Descuento, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IVA", .Iva, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("Total", .Total, ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IsSent", IIf(.IsSent, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("NoControl", .NumeroControl, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("NoRemision", .NumeroRemision, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Aduana", .Aduana, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("UUID", .UUID, ModEnums.FieldType.StringType))

                    ' A FechaTimbrado on or before 1 January 1950, such as an unset Date with year
                    ' 1, is left out of the field list entirely.
                    If (.FechaTimbrado > New Date(1950, 1, 1)) Then
                        fielvalues.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, ModEnums.FieldType.DateType))
                    End If

                    fielvalues.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("EmisorName", .EmisorName, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Paridad", .Paridad, ModEnums.FieldType.IntType))



                    fielvalues.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.StringType))
                    fielvalues.Add(New CLS_FieldValues("IsInGuardata", IIf(.IsInGuardata, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IsValid", IIf(.IsValid, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IsCancelledInGuardata", IIf(.IsCancelledInGuardata, 1, 0), ModEnums.FieldType.IntType))
                    fielvalues.Add(New CLS_FieldValues("IDCliente", .IDCliente, ModEnums.FieldType.IntType))
                End With
                ' The row goes into the book named by Book_Name on the caller's transaction, and
                ' the id it returns becomes the method's result.
                id = Functions.InsertinBook(Book_Name, fielvalues, Nothing, Transaction, ConnectionString)

                ' Writing the id and the book id back lets the caller read both from the invoice
                ' object once the method returns.
                ComprobanteInfo.Id = id
                ComprobanteInfo.ComprobanteBookId = idlibro
                Return id
            Catch ex As Exception
                Throw ex
            End Try

        End Function
    End Class
End Namespace
