' Creates a book for fixed invoices when it is missing, reads its rows and generates orders from
' it. VerifyFacturasFijas borrows the template of the book behind the first series of voucher type
' Ingreso, creates the new book with it and has the operation DAO check the book's fields. The two
' other methods pass their work to CLS_FacturasFijasDAL with the system connection string and
' rethrow any error in a Spanish message that repeats the original message text.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer
Public Class CLS_FacturasFijasBAL
    Public Const BookName As String = "eFact_FacturasFijas"
    Public Function VerifyFacturasFijas() As Boolean
        Dim book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        ' If the book already exists the method returns here, so repeated calls never create it
        ' twice.
        If book.ChkifBookExists(BookName) Then Exit Function
        Dim serieBAL As New CLS_SerieBAL
        Dim series As List(Of CLS_SerieInfo) = serieBAL.GetSeries()
        ' With no series there is no template to borrow, so nothing is created.
        If series Is Nothing OrElse series.Count = 0 Then Exit Function
        Dim serieInfo As CLS_SerieInfo = Nothing
        For Each serie1 As CLS_SerieInfo In series
            ' Takes the first non-null series whose voucher type has TipoCfd Ingreso and stops
            ' there, so later matches are ignored.
            If serie1 IsNot Nothing AndAlso New CLS_TipoComprobanteBAL().GetTipoComprobante(serie1.OperationType).TipoCfd = Facturak.TypeCFD.Ingreso Then serieInfo = serie1 : Exit For
        Next
        If serieInfo Is Nothing Then Exit Function
        Dim bk = book.GetBook(serieInfo.BookId)
        ' The new book reuses the template of the chosen series' book instead of defining fields
        ' of its own.
        Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template(bk.TemplateId)
        Dim result = CreateBook(BookName, "Facturas Fijas", True, template, False, EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        ' Fields are checked only when CreateBook returns a value above zero.
        If result > 0 Then
            Dim oOperacionDAO As New CLS_OperacionDAO
            oOperacionDAO.CheckFields(BookName)
        End If
    End Function
    Public Function GetFacturasFijas(ByVal Filter As String) As DataTable
        Dim retorno As DataTable = Nothing
        Try
            Dim oCAboera As New CLS_MAESTRA() With {.ConnectionString = EVRERA.GLOBAL.CONFIG.SystemConnectionString}
            Dim tabla As String = oCAboera.GetHeaderTableName(BookName)

            Dim ofacturasfijasDal As New CLS_FacturasFijasDAL
            Dim oFacturasfijas As DataTable = ofacturasfijasDal.GetFacturasFijas(Filter, EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            retorno = oFacturasfijas
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudieron recuperar las facturas fijas: {0}", ex.Message))

        End Try

        Return retorno
    End Function
    Public Function GeneratePedido(ByVal IDFacturaFija As Integer) As Integer
        Dim Retorno As Integer = 0
        Try
            Dim ofacturasfijasDal As New CLS_FacturasFijasDAL
            Dim oFacturasfijas As Integer = ofacturasfijasDal.GeneratePedido(IDFacturaFija, EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Retorno = oFacturasfijas
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudieron generar los pedidos : {0}", ex.Message))

        End Try

        Return Retorno
    End Function
End Class
End Namespace
