' Passes every invoice-control operation straight to one CLS_InvoiceControlDAO that the instance
' owns. The instance methods share that DAO's connection string, which is set through
' ConnectionString. CreateInvoiceControlTable is Shared and does not use the instance's connection
' string.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Namespace BusinessLayer.Interfaces
Public Class CLS_InvoiceControlBAL

    Private _dao As CLS_InvoiceControlDAO = New CLS_InvoiceControlDAO

    ''' <summary>
    ''' The transaction argument is required here, unlike in SetAsProcessed, where it defaults to
    ''' Nothing; Delete takes no transaction at all.
    ''' </summary>
    Public Function Insert(ByVal serie As String, ByVal folio As String, ByVal rfcEmisor As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Boolean
        Return _dao.Insert(serie, folio, rfcEmisor, Transaction)
    End Function

    Public Function SetAsProcessed(ByVal Serie As String, ByVal Folio As String, ByVal RFCEmisor As String, Optional ByVal Transaction As CLS_SqlCommandWithTransaction = Nothing) As Boolean
        Return _dao.SetAsProcessed(Serie, Folio, RFCEmisor, Transaction)
    End Function

    Public Shared Function CreateInvoiceControlTable() As Boolean
        Return CLS_InvoiceControlDAO.CreateInvoiceControlTable
    End Function

    Public Function Delete(ByVal Serie As String, ByVal Folio As String, ByVal RFCEmisor As String) As Boolean
        Return _dao.Delete(Serie, Folio, RFCEmisor)
    End Function
    ''' <summary>
    ''' The property is declared without a type, so it is Object. It reads and writes the DAO's
    ''' value directly.
    ''' </summary>
    Public Property ConnectionString()
        Get
            Return _dao.ConnectionString
        End Get
        Set(ByVal value)
            _dao.ConnectionString = value
        End Set
    End Property

End Class
End Namespace
