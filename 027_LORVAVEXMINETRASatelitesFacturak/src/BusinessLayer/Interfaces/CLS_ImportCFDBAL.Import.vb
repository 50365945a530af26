Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' The import of a received CFD: the suppliers' catalogue it reads, the check that a loaded
    ''' comprobante can be imported (its header copied into the queue's row), and the save of the
    ''' comprobante among the received CFDs.
    ''' </summary>
    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>The suppliers' catalogue (CoreFoundation's suppliers book), loaded once per import run.</summary>
        Private m_Suppliers As List(Of CLS_SupplierInfo)

        Private Sub LoadSupplierInfo()
            m_Suppliers = New CLS_SupplierBAL With {.ConnectionString = ConnectionString}.FindBy(New CLS_SupplierInfo)
        End Sub

        ''' <summary>Copies the comprobante's header (issuer, receiver, series, folio, date, totals, UUID) into its queue row.</summary>
        Private Sub HandleComprobante(ByVal Row As DataRow, ByVal Comprobante As Object)
            ValidateCFD(Row, Comprobante)
        End Sub

        ''' <summary>
        ''' True when the comprobante loaded and its header went into the row; else the row's first
        ''' stage records the error, ErrorNumber is set and False is returned.
        ''' </summary>
        Public Function IsValidForImport(ByVal Comprobante As Object, ByVal Row As DataRow, ByRef ErrorNumber As Integer, ByVal ShowMessages As Boolean, ByVal IsForCFDExt2FE As Boolean, ByVal FormForImportProcess As System.Windows.Forms.Form) As Boolean
            Try
                If Comprobante Is Nothing Then Throw New Exception("No se pudo leer el comprobante")
                HandleComprobante(Row, Comprobante)
                ErrorNumber = 0
                Return True
            Catch ex As Exception
                ErrorNumber = 1
                SetVerificationStatus(Row, 1, False, ex.Message)
                If ShowMessages Then System.Windows.Forms.MessageBox.Show(FormForImportProcess, ex.Message)
                Return False
            End Try
        End Function

        Public Function IsValidForImport_MultiRFC(ByVal Comprobante As Object, ByVal Row As DataRow, ByRef ErrorNumber As Integer) As Boolean
            Return IsValidForImport(Comprobante, Row, ErrorNumber, False, False, Nothing)
        End Function

        ''' <summary>
        ''' Saves the CFD of XMLPath (header taken from its queue row) among the received CFDs; returns
        ''' the saved comprobante, or Nothing when the CFD stood there already.
        ''' </summary>
        Public Function ImportCfdEx(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow, Optional ByVal Sucursal As String = "1", Optional ByVal isForCFDExt2FE As Boolean = False, Optional ByVal FormForImportProcess As System.Windows.Forms.Form = Nothing) As CLS_ComprobanteInfo
            HandleComprobante(Row, LoadComprobante(XMLPath, Version))
            Dim Field = Function(Name As String) If(Row.Table.Columns.Contains(Name) AndAlso Not IsDBNull(Row(Name)), Row(Name).ToString(), String.Empty)
            Dim Comprobante As New CLS_ComprobanteInfo With {
                .EmisorRFC = Field(FieldNamesToImportCFD.RFC_EMISOR), .EmisorName = Field(FieldNamesToImportCFD.NOMBRE_EMISOR),
                .ReceptorRfc = Field(FieldNamesToImportCFD.RFC_RECEPTOR), .ReceptorName = Field(FieldNamesToImportCFD.NOMBRE_RECEPTOR),
                .FolioSeries = Field(FieldNamesToImportCFD.SERIE), .FolioNumber = Field(FieldNamesToImportCFD.FOLIO),
                .UUID = Field(FieldNamesToImportCFD.UUID_TIMBRE), .CFDXML = IO.File.ReadAllText(XMLPath), .SatReport = String.Empty}
            Dim Fecha As Date
            If Date.TryParse(Field(FieldNamesToImportCFD.FECHA), Fecha) Then Comprobante.InvoiceDate = Fecha
            Dim Total As Decimal
            If Decimal.TryParse(Field(FieldNamesToImportCFD.TOTAL), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Total) Then Comprobante.Total = Total
            Comprobante.Id = New CLS_ReceivedComprobanteBAL With {.ConnectionString = ConnectionString}.SaveComprobanteCBB(Comprobante)
            Return If(Comprobante.Id > 0, Comprobante, Nothing)
        End Function

        Public Function ImportCfdEx_MultiRFC(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow) As CLS_ComprobanteInfo
            Return ImportCfdEx(XMLPath, Version, Row)
        End Function

    End Class
End Namespace
