' Writes electronic receipts into named storage books and reads sales-note header rows. The Insert
' overloads either open a transaction of their own and commit it, or use one the caller supplies.
' The date-based overload sends each receipt to a monthly book whose name is built from its
' invoice date. InsertaNota turns the receipt's properties into a list of named field values and
' writes them to the chosen book through Functions.InsertinBook. It then stores the new row id and
' the book id back on the same receipt object, so callers read both from the object after the
' call. GetNotaVenta resolves its table name through CLS_MAESTRA and returns the rows that match a
' caller-written condition.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.ModEnums
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Modelo.DataLayer
Imports System.Security.Cryptography.X509Certificates
Imports CFD3.ComprobanteInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.ModEnums
Imports Oracle.ManagedDataAccess.Client
Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Fixed prefix of the monthly book names; the Insert overload below builds those names from
    ''' the same literal text.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Cfds"
    Public Shared ReadOnly Property BookName As String
        Get
            Return "eFact_Cfds"
        End Get
    End Property
    ''' <summary>
    ''' Backing store for the Transaction property; the methods shown here use their Transaction
    ''' parameters or locals instead of this field.
    ''' </summary>
    Private m_Transaction As CLS_SqlCommandWithTransaction
    ''' <summary>The receipt entity whose column names (k_*) the queries read.</summary>
    Private _CLS_ComprobanteInfo As CLS_ComprobanteInfo
    ''' <summary>
    ''' Lets a caller attach an existing transaction to this object; the value is stored as given.
    ''' </summary>
    Public Property Transaction As CLS_SqlCommandWithTransaction
        Get
            Return m_Transaction
        End Get
        Set(ByVal Value As CLS_SqlCommandWithTransaction)
            m_Transaction = Value
        End Set
    End Property
    ''' <summary>
    ''' Opens its own transaction and routes through the date-based overload. The commit runs only
    ''' after that call returns, so an exception leaves the Using block without committing.
    ''' </summary>
    Public Function Insert(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' The local named Transaction hides the Transaction property inside this block.
        Using Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)
            Dim ComprobanteId As Integer = Insert(ComprobanteInfo, Transaction)
            Transaction.CommitTransaction()
            Return ComprobanteId
        End Using
    End Function
    ''' <summary>
    ''' Chooses the monthly book from the receipt's invoice date, then writes within the caller's
    ''' transaction and leaves the commit to the caller.
    ''' </summary>
    Public Function Insert(ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim Fecha As DateTime = ComprobanteInfo.InvoiceDate()
            ' The "0000" format pads the year to four digits, so year 5 becomes "0005".
            Dim Anio = Format(Fecha.Year, "0000")
            ' Months below 10 get a leading zero, so the month part always has two digits and the
            ' names sort in month order.
            Dim Mes = If(Fecha.Month < 10, String.Format("0{0}", Fecha.Month), Fecha.Month.ToString)
            ' For year 5, month 7 the name is "eFact_Cfds_0005_07".
            Dim Book_Name As String = String.Format("{0}_{1}_{2}", "eFact_Cfds", Anio, Mes)

            ' Hands the receipt and the computed book name to the overload that takes both with a
            ' transaction.
            Return Insert(ComprobanteInfo, Book_Name, Transaction)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Use this overload when the caller has already chosen the book; it opens its own transaction
    ''' and commits it only after a successful write.
    ''' </summary>
    Public Function Insert(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String) As Integer
        Try
            Using Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                Dim ComprobanteId As Integer = Insert(ComprobanteInfo, Book_Name, Transaction)
                Transaction.CommitTransaction()
                Return ComprobanteId
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' filtro is placed verbatim inside the parentheses of the WHERE clause, so it must be a valid
    ''' SQL condition. It may refer to columns through the alias c.
    ''' </summary>
    Public Function GetNotaVenta(filtro As String) As DataTable
        Dim oResultado As DataTable
        ' The header table name is looked up at run time for the sales-note entry of gMaestra, not
        ' fixed in this file.
        Dim pTable_Name As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(gMaestra.NotaPVenta)
        ' Selects every column of the matching rows, using this object's connection rather than
        ' any transaction.
        oResultado = SqlHelper.ExecuteDatatable(String.Format("select * from {0} c where ({1})", pTable_Name, filtro), Me.ConnectionString)
        Return oResultado
    End Function

    ''' <summary>
    ''' Builds one named field value per receipt property and writes them as a single row into
    ''' Book_Name within the given transaction. Returns the new row id.
    ''' </summary>
    Public Function InsertaNota(ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The book id is looked up before the write; it is assigned to ComprobanteBookId only
            ' after the insert succeeds.
            Dim BookId As Integer = New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}.GetBookId(Book_Name)
            Dim Field_Values As New List(Of CLS_FieldValues)
            ' Anything before the first "<" is cut off. For "ab<x>" the index is 2, and
            ' Substring(2, 3) leaves "<x>". An index of 0 or -1 leaves the text as it is.
            Dim iEncabezadoXML As Integer = ComprobanteInfo.CFDXML.IndexOf("<")
            If iEncabezadoXML > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(iEncabezadoXML, ComprobanteInfo.CFDXML.Length - iEncabezadoXML)
            End If
            With ComprobanteInfo
                Field_Values.Add(New CLS_FieldValues("NUMEROCERTIFICADO", .CertificateSerialNumber))
                ' The stored XML is also trimmed of surrounding whitespace; the receipt object
                ' keeps the untrimmed text.
                Field_Values.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim))
                Field_Values.Add(New CLS_FieldValues("DIGITALSEAL", .DigitalSeal))
                ' Fields passed with FieldType.Number or FieldType.DateTime carry an explicit
                ' type; the rest use the CLS_FieldValues default.
                Field_Values.Add(New CLS_FieldValues("FOLIOAPPROVALNUMBER", .FolioApprovalNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Folio del SAT
                Field_Values.Add(New CLS_FieldValues("FOLIONUMBER", .FolioNumber))
                Field_Values.Add(New CLS_FieldValues("FOLIOAPPROVALYEAR", .FolioApprovalYear, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Folio del SAT
                Field_Values.Add(New CLS_FieldValues("FOLIOSERIES", .FolioSeries))
                Field_Values.Add(New CLS_FieldValues("ORIGINALSTRING", .OriginalString))
                Field_Values.Add(New CLS_FieldValues("VERSION", .Version))
                Field_Values.Add(New CLS_FieldValues("EMAIL", .Email))
                Field_Values.Add(New CLS_FieldValues("INVOICEDATE", .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime)) 'Fecha del Comprobante
                Field_Values.Add(New CLS_FieldValues("OPERATIONTYPE", .OperationType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Tipo de Operación
                Field_Values.Add(New CLS_FieldValues("SERIEID", .SerieId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Tipo de Serie
                Field_Values.Add(New CLS_FieldValues("OPERATIONBOOKID", .OperationBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Libro de la Operación
                Field_Values.Add(New CLS_FieldValues("OPERATIONID", .OperationId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Operación
                Field_Values.Add(New CLS_FieldValues("RECEPTRFC", .ReceptorRfc))
                'RFC del Receptor
                Field_Values.Add(New CLS_FieldValues("RECEPTNAME", .ReceptorName))
                'Nombre del Receptor
                Field_Values.Add(New CLS_FieldValues("RECEPTRESPONSE", .ReceptorResponse))
                'Respuesta del Receptor
                Field_Values.Add(New CLS_FieldValues("SUBTOTAL", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Subtotal
                Field_Values.Add(New CLS_FieldValues("DESCUENTO", .Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Descuento
                Field_Values.Add(New CLS_FieldValues("TASAIVA", .TasaIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Tasa del IVA
                Field_Values.Add(New CLS_FieldValues("IVA", .Iva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Iva
                Field_Values.Add(New CLS_FieldValues("IVARETENIDO", .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                ' Withheld amounts are stored as numbers alongside the IVA fields above.
                Field_Values.Add(New CLS_FieldValues("ISRRETENIDO", .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("TOTAL", .Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Total
                Field_Values.Add(New CLS_FieldValues("ISCANCELLED", If(.IsCancelled, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Cancelado (si o no?)
                Field_Values.Add(New CLS_FieldValues("ISSENT", If(.IsSent, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                'Enviada (si o no?)
                Field_Values.Add(New CLS_FieldValues("NUMEROCONTROL", .NumeroControl))
                '  Nota de Credito venta Global,registrar la cantidad CFDI de facturas que involucra
                Field_Values.Add(New CLS_FieldValues("NUMEROORDEN", .NumeroOrden))
                Field_Values.Add(New CLS_FieldValues("NUMEROREMISION", .NumeroRemision))
                'Numero de Remision
                Field_Values.Add(New CLS_FieldValues("PEDIMENTO", .Pedimento))
                Field_Values.Add(New CLS_FieldValues("FECHAPEDIMENTO", .FechaPedimento))
                Field_Values.Add(New CLS_FieldValues("ADUANA", .Aduana))
                'regsitro de aduana
                Field_Values.Add(New CLS_FieldValues("ISPAID", If(.IsPaid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("UUID", .UUID))
                ' The stamp date is added only when it is later than the cutoff. An unset DateTime
                ' (DateTime.MinValue) falls below it, so FECHATIMBRADO is left out of the row.
                If .FechaTimbrado > New DateTime(1950, 1, 1) Then
                    'Validar problema fecha de timbrado vacía
                    Field_Values.Add(New CLS_FieldValues("FECHATIMBRADO", .FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                End If
                Field_Values.Add(New CLS_FieldValues("EMISORCLAVE", .EmisorClave))
                Field_Values.Add(New CLS_FieldValues("EMISORRFC", .EmisorRFC))
                Field_Values.Add(New CLS_FieldValues("EMISORNAME", .EmisorName))
                Field_Values.Add(New CLS_FieldValues("MONEDA", .Moneda))
                Field_Values.Add(New CLS_FieldValues("PARIDAD", .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("CLAVECLIENTE", .ClaveCliente))
                Field_Values.Add(New CLS_FieldValues("DEPARTAMENTO", .Departamento))
                ' Booleans are stored as the numbers 1 or 0, like ISCANCELLED, ISSENT and ISPAID
                ' above.
                Field_Values.Add(New CLS_FieldValues("ISINGUARDATA", If(.IsInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("ISVALID", If(.IsValid, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("ISCANCELLEDINGUARDATA", If(.IsCancelledInGuardata, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                Field_Values.Add(New CLS_FieldValues("IDCLIENTE", .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
            End With
            Dim data As Integer
            ' The integer returned by InsertinBook is taken as the new row's id.
            data = Functions.InsertinBook(Book_Name, Field_Values, Nothing, Transaction, ConnectionString)
            ' The caller's receipt object is changed in place: Id and ComprobanteBookId hold the
            ' new row id and its book id when the method returns.
            ComprobanteInfo.Id = data
            ComprobanteInfo.ComprobanteBookId = BookId
            Return data
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
