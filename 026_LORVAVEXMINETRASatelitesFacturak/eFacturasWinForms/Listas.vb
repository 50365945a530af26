' The windows that list the invoicing catalogues and documents through eFacturasCore.

''' <summary>Products' catalogue (the eProduct book) from which invoices take their concepts.</summary>
Public Class xFEC230011
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return BookDocuments("eProduct")
    End Function
End Class

''' <summary>Products (xFEC680110): the products' catalogue.</summary>
Public Class ProductForm
    Inherits xFEC230011
End Class

''' <summary>Clients' catalogue.</summary>
Public Class xFEC230210
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_ClienteBAL().GetCatalogoDeClientes()
    End Function
End Class

''' <summary>Clients: the clients' catalogue.</summary>
Public Class ClientForm
    Inherits xFEC230210
End Class

''' <summary>Requests' register: the request templates' book.</summary>
Public Class xFEC230310
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return BookDocuments(DataLayer.CLS_RequestTemplateDAO.m_BookNamePrefix)
    End Function
End Class

''' <summary>Companies (issuers) of the project.</summary>
Public Class CustomerForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_CompaniaBAL().GetCompaniaInfoAsTable()
    End Function
End Class

''' <summary>Catalogue of the invoice book: the kinds of document the series issue.</summary>
Public Class xFEC530011
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_TipoComprobanteBAL().GetTiposComprobanteTable()
    End Function
End Class

''' <summary>Certificates (CSD) of the issuer.</summary>
Public Class xFEC101010
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_CertificadoBAL().GetCertificadosTable()
    End Function
End Class

''' <summary>The log of changes made to the CFDIs.</summary>
Public Class frmBitacoraCFDI
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return BookDocuments(DataLayer.Clientes.ValroNor.CLS_Bitacora_CFDI_DAL.BookName)
    End Function
End Class

''' <summary>The series (folios) the user issues with; ViewSeries, when given, shows only that one.</summary>
Public Class SeriesForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Dim series As DataTable = New CLS_SerieBAL().GetSeriesTable()
        If Not String.IsNullOrEmpty(ViewSeries) AndAlso series IsNot Nothing AndAlso series.Columns.Contains("Serie") Then
            series.DefaultView.RowFilter = String.Format("Serie = '{0}'", ViewSeries.Replace("'", "''"))
            Return series.DefaultView.ToTable()
        End If
        Return series
    End Function
End Class

Namespace Forms

    ''' <summary>The series (folios) of the project.</summary>
    Public Class xFEC840011
        Inherits SeriesForm
    End Class

    ''' <summary>The series, for a client's RFC and an order's folio.</summary>
    Public Class xFEC840111
        Inherits SeriesForm
        Public Property RFC As String = String.Empty
        Public Property FolioPedido As Integer
        Protected Overrides Function LoadData() As Object
            Dim series = TryCast(MyBase.LoadData(), DataTable)
            If Not String.IsNullOrEmpty(RFC) AndAlso series IsNot Nothing AndAlso series.Columns.Contains("RFC") Then
                series.DefaultView.RowFilter = String.Format("RFC = '{0}'", RFC.Replace("'", "''"))
                Return series.DefaultView.ToTable()
            End If
            Return series
        End Function
    End Class

End Namespace

''' <summary>Invoices issued in the current month (FC300010).</summary>
Public Class InvoiceListForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_ComprobanteBAL().GetComprobantesEmitidosTable(Today.Year, Today.Month)
    End Function
End Class

''' <summary>Summary of the month's documents to report.</summary>
Public Class xFEC240310
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_ComprobanteBAL().GetComprobantesToReportTable(Today.Year, Today.Month)
    End Function
End Class

''' <summary>Remissions and pre-invoices of the month (FC300010).</summary>
Public Class RemissionForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_ComprobanteBAL().GetComprobantesEmitidosRecPreFac(Today.Year, Today.Month)
    End Function
End Class

''' <summary>The invoices issued to a client (RFCClient).</summary>
Public Class ClientSearchForm
    Inherits eFacturasForm
    Public Property RFCClient As String = String.Empty
    Protected Overrides Function LoadData() As Object
        Return New CLS_ComprobanteBAL().GetComprobantesEmitidosTable_ByRFCCliente(RFCClient)
    End Function
End Class

''' <summary>
''' Detail of the month's documents (FC670011): the invoices, or with IsRecibonet the payroll
''' receipts (ReciboNET).
''' </summary>
Public Class InvoiceDetailForm
    Inherits eFacturasForm
    Public Property IsRecibonet As Boolean
    Protected Overrides Function LoadData() As Object
        If IsRecibonet Then Return New Business.CLS_ReciboBAL().GetRecibosNominas(Today.Year, Today.Month.ToString())
        Return New CLS_ComprobanteBAL().GetComprobantesEmitidosTable(Today.Year, Today.Month)
    End Function
End Class

''' <summary>Payments (REP) issued this month (FC510011).</summary>
Public Class PaymentForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        Return New CLS_RecepcionPagosBAL().GetComprobantesPagoByFechas(New Date(Today.Year, Today.Month, 1), Today)
    End Function
End Class
