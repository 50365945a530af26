' Copies sales documents from the ERP database into an interface database, and writes assigned
' folio data back to the ERP. ImportInvoices and ImportCreditNotes each resolve the ERP connection
' string through AddInterfaseParams and read a last-processed document number from
' tblLastIdSistemaExterno. They then select newer OINV headers and insert each one as a
' tblFacturas row. Each document's INV1 lines go into tblFacturasDetalle, keyed by the new header
' identity, and the header's SubTotal is then updated. ImportDocuments runs the two imports in
' that order, while ExecuteFeedBackProcess goes the other way, stamping a folio series and number
' onto the matching OINV row.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Comprobantes
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Holds two connection strings shared by every method. InterfaseConnString is used for the
    ''' progress marker and the tblFacturas/tblFacturasDetalle writes. SAPConnectionString is used
    ''' for the OINV/INV1 reads and the folio update.
    ''' </summary>
    Public Class CLS_SAPB1DAO
        ''' <summary>
        ''' Starts empty and the parameterless constructor leaves it so; it has to be given a value
        ''' through the constructor or the property before any import, since every interface
        ''' statement runs on it.
        ''' </summary>
        Private _InterfaseConnString As String = String.Empty
        ''' <summary>
        ''' Stays Nothing until it is set through the property or until AddInterfaseParams fills it
        ''' on first use; a value set beforehand is kept and never looked up again.
        ''' </summary>
        Private _SAPConnectionString As String

        Public Sub New()
        End Sub
        Public Sub New(ByVal InterfaseConnectionString As String)
            Me._InterfaseConnString = InterfaseConnectionString
        End Sub

        Public Property InterfaseConnString() As String
            Get
                Return Me._InterfaseConnString
            End Get
            Set(ByVal value As String)
                Me._InterfaseConnString = value
            End Set
        End Property
        Public Property SAPConnectionString() As String
            Get
                Return Me._SAPConnectionString
            End Get
            Set(ByVal value As String)
                Me._SAPConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Resolves the ERP connection string lazily. Only when it is Nothing or empty does it
        ''' fetch connection info for the two fixed keys through CLS_DatabaseConnection and build
        ''' the string, so later calls on the same instance reuse it. Each public method calls this
        ''' first, before any query that uses SAPConnectionString.
        ''' </summary>
        Private Sub AddInterfaseParams()
            If String.IsNullOrEmpty(Me.SAPConnectionString) Then
                Dim connBL As New CLS_DatabaseConnection
                Dim connectionEO As CLS_DatabaseConnectionInfo = connBL.GetEntityObject("SAP_DBSWAC", "RevelacSAPDB")
                Me.SAPConnectionString = connBL.GetConnectionString(connectionEO)
            End If
        End Sub
        ''' <summary>
        ''' Runs the invoice import and then the credit-note import, and returns the sum of the two
        ''' values they return. Both rethrow on failures outside their per-document loop, so an
        ''' exception from ImportInvoices ends this method before any credit note is imported.
        ''' </summary>
        Public Function ImportDocuments() As Integer
            Dim TotalInvoices As Integer = ImportInvoices()
            Dim TotalCreditNotes As Integer = -1
            TotalCreditNotes = ImportCreditNotes()
            Return TotalInvoices + TotalCreditNotes
        End Function

        ''' <summary>
        ''' Imports invoices newer than the stored marker. For each document it inserts the header
        ''' and gets its identity, looks up the document's lines, inserts them in one batch and then
        ''' updates SubTotal. Per-document errors are reported and skipped; errors outside the loop
        ''' are rethrown.
        ''' </summary>
        Public Function ImportInvoices() As Integer
            Try
                AddInterfaseParams()

                ' Reads the last processed document number for type 'FE' from the interface
                ' database with an exclusive-lock table hint. The result can be Nothing when no
                ' row matches, or DBNull when the column is null.
                Dim CurrentId As Object = SqlHelper.ExecuteScalar("SELECT IdLast FROM tblLastIdSistemaExterno WITH (XLOCK) WHERE TipoComprobante = 'FE'", InterfaseConnString)
                ' Selects invoice headers with DocNum above the marker, excluding series 'CM' and
                ' 'NC', ordered by DocNum. MetodoPago is 'PUE' when PaidToDate is above 0 (250
                ' gives 'PUE', 0 gives 'PPD'). TaxDate is exposed under the alias
                ' U_TipoComprobante. TipoCambio is DocTotal divided by DocTotalFC, or 1 when the
                ' two are equal, so 1000 over 50 gives 20.
                Dim sFormatoSQLCommand As String = "SELECT F.DocNum, F.DocEntry, F.DocDate, C.LicTradNum, F.CardName, CASE WHEN F.PaidToDate > 0 THEN 'PUE' ELSE 'PPD' END AS MetodoPago, F.NumAtCard, F.DocTotal, F.VatSum, F.DiscSum AS TotalDiscount, F.TaxDate U_TipoComprobante, TipoCambio = CASE WHEN F.DocTotal = F.DocTotalFC THEN 1 ELSE F.DocTotal / F.DocTotalFC END FROM OINV F INNER JOIN OCRD C ON C.CardCode = F.CardCode WHERE F.DocNum > {0} AND SeriesName  NOT IN ('CM', 'NC') ORDER BY F.DocNum"
                ' The marker is used only if it is present, not DBNull and numeric; otherwise '0'
                ' is substituted, so every document with DocNum above 0 is selected. For example,
                ' an IdLast of 1520 yields WHERE F.DocNum > 1520.
                Dim SqlComand = String.Format(sFormatoSQLCommand, IIf(CurrentId IsNot Nothing AndAlso Not IsDBNull(CurrentId) AndAlso IsNumeric(CurrentId), String.Format("{0}", CurrentId), "0"))
                ' Headers are read from the ERP database, while all inserts below go to the
                ' interface database.
                Dim dtFacturas As DataTable = SqlHelper.ExecuteDatatable(SqlComand, SAPConnectionString)
                If dtFacturas IsNot Nothing Then
                    If dtFacturas.Rows.Count > 0 Then
                        Dim Factura As DataRow
                        For Each Factura In dtFacturas.Rows
                            ' Each document has its own Try, so a failing document is passed to
                            ' SetNewMensaje and the loop moves on to the next one. The statements
                            ' run as separate calls, so a failure in the line step happens after
                            ' the header row has already been written.
                            Try
                                Dim sInsertHeader As New System.Text.StringBuilder
                                ' The INSERT has no column list, so values bind to tblFacturas
                                ' columns by position. The appended values below must follow the
                                ' table's column order, and adding or removing one shifts every
                                ' later column.
                                Dim sInsertClauseHeader As String = "INSERT INTO tblFacturas"
                                sInsertHeader.AppendLine(sInsertClauseHeader)
                                'Valores
                                sInsertHeader.AppendLine("VALUES (")
                                ' The list opens with the document type 'FE', a literal 0 and the
                                ' ERP DocNum.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "FE", 0, Factura("DocNum")))
                                ' DocDate is written as day/month/year text, and the currency text
                                ' is the same fixed literal for every document.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 1, Format(Factura("DocDate"), "dd/MM/yyyy"), "PESOS MEXICANOS"))
                                ' Single quotes are doubled in each text value taken from the ERP
                                ' so it stays inside its quoted literal. The third value is the
                                ' trimmed CardName cut by Mid to its first 50 characters.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Replace(Factura("LicTradNum").ToString.Trim, "'", "''"), Replace(Factura("CardName").ToString, "'", "''"), Replace(Mid(Factura("CardName").ToString.Trim, 1, 50), "'", "''")))
                                ' The first value is '616' only when the trimmed LicTradNum equals
                                ' the literal shown, otherwise it is empty. MetodoPago is the
                                ' PUE/PPD value computed by the header query.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", IIf(Factura("LicTradNum").ToString.Trim = "XEXX010101000", "616", ""), Replace(Factura("MetodoPago").ToString, "'", "''"), Replace(Factura("NumAtCard").ToString, "'", "''")))
                                ' TipoCambio is the ratio computed by the header query, 1 for a
                                ' document whose totals match.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, Factura("TipoCambio")))
                                ' The TaxDate value aliased as U_TipoComprobante fills four
                                ' consecutive positions, here and on the next line, some trimmed
                                ' and some not.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Replace(Factura("U_TipoComprobante").ToString, "'", "''"), Replace(Factura("U_TipoComprobante").ToString.Trim, "'", "''"), Replace(Factura("U_TipoComprobante").ToString, "'", "''")))
                                sInsertHeader.Append(String.Format("'{0}', 'ERP SAP Business One', 'ERP SAP Business One',", Replace(Factura("U_TipoComprobante").ToString.Trim, "'", "''")))
                                ' The fixed codes on this line and the next two are the same for
                                ' every imported invoice.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "02", "02", "01"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", "01"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", "02"))
                                ' MetodoPago appears a second time here, trimmed, ahead of two
                                ' fixed codes.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Replace(Factura("MetodoPago").ToString.Trim, "'", "''"), "01", "01"))
                                ' The derived amount is DocTotal minus VatSum plus TotalDiscount;
                                ' for example, 1160 - 160 + 40 = 1040.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", Factura("DocTotal") - Factura("VatSum") + Factura("TotalDiscount")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Factura("VatSum"), Factura("TotalDiscount"), 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, Factura("VatSum")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Factura("DocTotal"), String.Empty, String.Empty))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", String.Empty, String.Empty, String.Empty))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", String.Empty, 0, 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, String.Empty))
                                ' The list closes with an unquoted 1, three more values and an
                                ' empty string literal.
                                sInsertHeader.Append(String.Format("1, '{0}', '{1}', '{2}', ''", String.Empty, String.Empty, 0))
                                sInsertHeader.Append(")")
                                ' Appending SELECT SCOPE_IDENTITY() in the same batch makes
                                ' ExecuteScalar return the identity generated by this insert,
                                ' which is then converted to Integer as the header key.
                                sInsertHeader.AppendLine(";SELECT SCOPE_IDENTITY()")
                                Dim FacturakId As Integer = SqlHelper.ExecuteScalar(sInsertHeader.ToString, InterfaseConnString)

                                ' Lines are looked up by DocEntry, while the progress filter uses
                                ' DocNum. The CASE picks one tax amount: the withheld amount when
                                ' the regular one is 0, or the regular amount when the withheld
                                ' one is 0. For example, 0 and 12 give 12, 30 and 0 give 30, and
                                ' 30 and 12 give NULL.
                                Dim dtFacturasDetalle As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT L.Quantity, L.PriceBefDi,  L.DiscPrcnt ,L.LineTotal, L.VatSum, L.TaxCode, U_LORVAVEX_C_Impuesto_PN, U_LORVAVEX_Impuesto_Importe = CASE WHEN U_LORVAVEX_Impuesto_Importe = 0  THEN U_LORVAVEX_Impuesto_Retenido  WHEN U_LORVAVEX_Impuesto_Retenido = 0 THEN U_LORVAVEX_Impuesto_Importe END FROM INV1 L WHERE L.DocEntry = {0}", Factura("DocEntry")), SAPConnectionString)
                                If dtFacturasDetalle IsNot Nothing Then
                                    ' A document with no lines keeps its header row but gets no
                                    ' line inserts and no SubTotal update.
                                    If dtFacturasDetalle.Rows.Count > 0 Then
                                        Dim Concepto As DataRow
                                        Dim SumaIva As Decimal = 0
                                        Dim Subtotal As Decimal = 0
                                        Dim sImportInvoiceDetail As New System.Text.StringBuilder
                                        Dim sTempImportInvoiceDetail As String
                                        sTempImportInvoiceDetail = "INSERT INTO tblFacturasDetalle"
                                        ' All of the document's line inserts are accumulated into
                                        ' one multi-statement batch, each with its own INSERT
                                        ' clause, and executed once after the loop.
                                        For Each Concepto In dtFacturasDetalle.Rows
                                            Dim Importe As Decimal = 0
                                            Dim ImporteIVA As Decimal = 0
                                            Dim tasa As Decimal = 0
                                            ' A DBNull line total or tax percentage counts as 0,
                                            ' so such a line adds nothing to Subtotal and gets a
                                            ' computed tax of 0.
                                            If Not IsDBNull(Concepto("LineTotal")) Then
                                                Importe = CDec(Concepto("LineTotal"))
                                            End If
                                            If Not IsDBNull(Concepto("U_LORVAVEX_C_Impuesto_PN")) Then
                                                tasa = CDec(Concepto("U_LORVAVEX_C_Impuesto_PN"))
                                            End If
                                            ' Line tax is the amount times the percentage divided
                                            ' by 100; a LineTotal of 500 with a
                                            ' U_LORVAVEX_C_Impuesto_PN of 16 gives 80.
                                            ImporteIVA = ((Importe * tasa) / 100)
                                            SumaIva += ImporteIVA
                                            Subtotal += Importe
                                            sImportInvoiceDetail.AppendLine(sTempImportInvoiceDetail)
                                            sImportInvoiceDetail.AppendLine("VALUES (")
                                            ' FacturakId goes first so each line row refers to the
                                            ' header inserted above. As with the header, values
                                            ' bind to columns by position.
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", FacturakId, Concepto("Quantity"), Concepto("PriceBefDi")))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", Concepto("DiscPrcnt"), Replace(Concepto("TaxCode").ToString, "'", "''"), Replace(Concepto("TaxCode").ToString, "'", "''")))
                                            ' These are the tax amount chosen by the CASE, then
                                            ' the ERP LineTotal and VatSum as stored.
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", Concepto("U_LORVAVEX_Impuesto_Importe"), Concepto("LineTotal"), Concepto("VatSum")))
                                            ' The computed amount and tax follow, and the
                                            ' percentage used comes on the next line.
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", 0, Importe, ImporteIVA))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}'", tasa, String.Empty))
                                            sImportInvoiceDetail.Append(")"c)
                                        Next
                                        ' One round trip inserts every line of this document.
                                        SqlHelper.ExecuteScalar(sImportInvoiceDetail.ToString, InterfaseConnString)
                                        ' SubTotal becomes the sum of the line totals; for
                                        ' example, lines of 500 and 250 give 750.
                                        SqlHelper.ExecuteScalar(String.Format("UPDATE tblFacturas SET SubTotal = {0} WHERE IdFactura={1}", Subtotal, FacturakId), InterfaseConnString)
                                    End If
                                End If
                            Catch ex As Exception
                                SetNewMensaje(String.Format("Ocurrio el siguiente error al ejecutar transacción comprobante: {0}", ex.Message))
                            End Try

                        Next
                    End If
                End If
            Catch ex As Exception
                ' Failures outside the per-document loop, such as reading the marker or the header
                ' query, are written to the console. They are then rethrown as a new Exception
                ' carrying only the message text.
                Dim sMesagge As String = String.Format("Ocurrio el siguiente error al ejecutar transacción: {0}", ex.Message)
                Console.WriteLine(sMesagge)
                Throw New Exception(sMesagge)
            End Try
        End Function

        ''' <summary>
        ''' Follows the same flow as ImportInvoices, but with marker type 'NC' and documents stored
        ''' as 'NC'; the differences are noted below.
        ''' </summary>
        Public Function ImportCreditNotes() As Integer
            Try
                AddInterfaseParams()

                Dim CurrentId As Object = SqlHelper.ExecuteScalar("SELECT IdLast FROM tblLastIdSistemaExterno WITH (XLOCK) WHERE TipoComprobante = 'NC'", InterfaseConnString)
                ' Reads the same OINV table and columns as the invoice import but keeps only
                ' series 'CM'. Series 'NC' is left out by both imports' filters.
                Dim sFormatoSQLCommand As String = "SELECT F.DocNum, F.DocEntry, F.DocDate, C.LicTradNum, F.CardName, CASE WHEN F.PaidToDate > 0 THEN 'PUE' ELSE 'PPD' END AS MetodoPago, F.NumAtCard, F.DocTotal, F.VatSum, F.DiscSum AS TotalDiscount, F.TaxDate U_TipoComprobante, TipoCambio = CASE WHEN F.DocTotal = F.DocTotalFC THEN 1 ELSE F.DocTotal / F.DocTotalFC END FROM OINV F INNER JOIN OCRD C ON C.CardCode = F.CardCode WHERE F.DocNum > {0} AND SeriesName IN ('CM') ORDER BY F.DocNum"
                Dim SqlComand = String.Format(sFormatoSQLCommand, IIf(CurrentId IsNot Nothing AndAlso Not IsDBNull(CurrentId) AndAlso IsNumeric(CurrentId), String.Format("{0}", CurrentId), "0"))
                Dim dtFacturas As DataTable = SqlHelper.ExecuteDatatable(SqlComand, SAPConnectionString)
                If dtFacturas IsNot Nothing Then
                    If dtFacturas.Rows.Count > 0 Then
                        Dim Factura As DataRow
                        For Each Factura In dtFacturas.Rows
                            Try
                                Dim sInsertHeader As New System.Text.StringBuilder
                                Dim sInsertClauseHeader As String = "INSERT INTO tblFacturas"
                                sInsertHeader.AppendLine(sInsertClauseHeader)
                                'Valores
                                sInsertHeader.AppendLine("VALUES (")
                                ' Rows from this import are stored with the type 'NC', so they can
                                ' be told apart from invoices in tblFacturas.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "NC", 0, Factura("DocNum")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 1, Format(Factura("DocDate"), "dd/MM/yyyy"), "PESOS MEXICANOS"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Replace(Factura("LicTradNum").ToString.Trim, "'", "''"), Replace(Factura("CardName").ToString, "'", "''"), Replace(Mid(Factura("CardName").ToString.Trim, 1, 50), "'", "''")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", IIf(Factura("LicTradNum").ToString.Trim = "XEXX010101000", "616", ""), Replace(Factura("MetodoPago").ToString, "'", "''"), Replace(Factura("NumAtCard").ToString, "'", "''")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, Factura("TipoCambio")))
                                ' Unlike in the invoice import, the aliased TaxDate value is
                                ' written here without trimming in all four positions.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Replace(Factura("U_TipoComprobante").ToString, "'", "''"), Replace(Factura("U_TipoComprobante").ToString, "'", "''"), Replace(Factura("U_TipoComprobante").ToString, "'", "''")))
                                sInsertHeader.Append(String.Format("'{0}', 'ERP SAP Business One', 'ERP SAP Business One',", Replace(Factura("U_TipoComprobante").ToString, "'", "''")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "02", "02", "01"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", "01"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", "02"))
                                ' Where the invoice import writes the computed MetodoPago, credit
                                ' notes always get the fixed 'PPD'.
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "PPD", "01", "01"))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", "01", "01", Factura("DocTotal") - Factura("VatSum") + Factura("TotalDiscount")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Factura("VatSum"), Factura("TotalDiscount"), 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, Factura("VatSum")))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", Factura("DocTotal"), String.Empty, String.Empty))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", String.Empty, String.Empty, String.Empty))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", String.Empty, 0, 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, 0))
                                sInsertHeader.Append(String.Format("'{0}', '{1}', '{2}',", 0, 0, String.Empty))
                                sInsertHeader.Append(String.Format("1, '{0}', '{1}', '{2}', ''", String.Empty, String.Empty, 0))
                                sInsertHeader.Append(")")
                                sInsertHeader.AppendLine(";SELECT SCOPE_IDENTITY()")
                                Dim FacturakId As Integer = SqlHelper.ExecuteScalar(sInsertHeader.ToString, InterfaseConnString)

                                ' The line lookup is the same as in the invoice import, also from
                                ' INV1 by the header's DocEntry.
                                Dim dtFacturasDetalle As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT L.Quantity, L.PriceBefDi,  L.DiscPrcnt ,L.LineTotal, L.VatSum, L.TaxCode, U_LORVAVEX_C_Impuesto_PN, U_LORVAVEX_Impuesto_Importe = CASE WHEN U_LORVAVEX_Impuesto_Importe = 0  THEN U_LORVAVEX_Impuesto_Retenido  WHEN U_LORVAVEX_Impuesto_Retenido = 0 THEN U_LORVAVEX_Impuesto_Importe END FROM INV1 L WHERE L.DocEntry = {0}", Factura("DocEntry")), SAPConnectionString)
                                If dtFacturasDetalle IsNot Nothing Then
                                    If dtFacturasDetalle.Rows.Count > 0 Then
                                        Dim Concepto As DataRow
                                        Dim SumaIva As Decimal = 0
                                        Dim Subtotal As Decimal = 0
                                        Dim sImportInvoiceDetail As New System.Text.StringBuilder
                                        Dim sTempImportInvoiceDetail As String
                                        sTempImportInvoiceDetail = "INSERT INTO tblFacturasDetalle"
                                        For Each Concepto In dtFacturasDetalle.Rows
                                            Dim Importe As Decimal = 0
                                            Dim ImporteIVA As Decimal = 0
                                            Dim tasa As Decimal = 0
                                            If Not IsDBNull(Concepto("LineTotal")) Then
                                                Importe = CDec(Concepto("LineTotal"))
                                            End If
                                            If Not IsDBNull(Concepto("U_LORVAVEX_C_Impuesto_PN")) Then
                                                tasa = CDec(Concepto("U_LORVAVEX_C_Impuesto_PN"))
                                            End If
                                            ImporteIVA = ((Importe * tasa) / 100)
                                            SumaIva += ImporteIVA
                                            Subtotal += Importe
                                            sImportInvoiceDetail.AppendLine(sTempImportInvoiceDetail)
                                            sImportInvoiceDetail.AppendLine("VALUES (")
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", FacturakId, Concepto("Quantity"), Concepto("PriceBefDi")))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", Concepto("DiscPrcnt"), Replace(Concepto("TaxCode").ToString, "'", "''"), Replace(Concepto("TaxCode").ToString, "'", "''")))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", Concepto("U_LORVAVEX_Impuesto_Importe"), Concepto("LineTotal"), Concepto("VatSum")))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}', '{2}',", 0, Importe, ImporteIVA))
                                            sImportInvoiceDetail.Append(String.Format("'{0}', '{1}'", tasa, String.Empty))
                                            sImportInvoiceDetail.Append(")"c)
                                        Next
                                        SqlHelper.ExecuteScalar(sImportInvoiceDetail.ToString, InterfaseConnString)
                                        ' As for invoices, SubTotal is the plain sum of the
                                        ' LineTotal values, with DBNull counted as 0.
                                        SqlHelper.ExecuteScalar(String.Format("UPDATE tblFacturas SET SubTotal = {0} WHERE IdFactura={1}", Subtotal, FacturakId), InterfaseConnString)
                                    End If
                                End If
                            Catch ex As Exception
                                SetNewMensaje(String.Format("Ocurrio el siguiente error al ejecutar transacción comprobante: {0}", ex.Message))
                            End Try

                        Next
                    End If
                End If
            Catch ex As Exception
                Dim sMesagge As String = String.Format("Ocurrio el siguiente error al ejecutar transacción: {0}", ex.Message)
                Console.WriteLine(sMesagge)
                Throw New Exception(sMesagge)
            End Try
        End Function

        ''' <summary>
        ''' Writes the folio series and number held by Comprobante back onto the ERP document whose
        ''' DocNum equals GenericSQLOperation.NumeroControl. Failures are printed and rethrown with
        ''' a new message.
        ''' </summary>
        Public Function ExecuteFeedBackProcess(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal Comprobante As CLS_ComprobanteInfo) As Integer
            Try
                AddInterfaseParams()

                Dim TipoComprobante As String = String.Empty
                ' A TipoCfd of Ingreso maps to 'FE', and any other type maps to 'NC'.
                If GenericSQLOperation.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                    TipoComprobante = "FE"
                Else
                    TipoComprobante = "NC"
                End If

                ' Both folio values pass through String.Format, so Nothing becomes an empty
                ' string, and have single quotes doubled before going into quoted literals. The
                ' table is OINV for both document types.
                Dim sTableComFiscal As New System.Text.StringBuilder(String.Format("UPDATE {0} SET U_MINETRA_FE_Serie= '{1}',U_MINETRA_FE_Folio= '{2}'", "OINV", Replace(String.Format("{0}", Comprobante.FolioSeries), "'", "''"), Replace(String.Format("{0}", Comprobante.FolioNumber), "'", "''")))
                ' NumeroControl is placed unquoted. If no row has that DocNum, the update changes
                ' nothing and raises no error.
                sTableComFiscal.Append(String.Format(" WHERE DocNum = {0}", GenericSQLOperation.NumeroControl))
                SqlHelper.ExecuteNonQuery(sTableComFiscal.ToString, SAPConnectionString)
            Catch ex As Exception
                Dim MessageE As String = String.Format("Error al crear transacción de retroalimentación: {0}", ex.Message)
                Console.WriteLine(MessageE)
                Throw New Exception(MessageE)
            End Try
        End Function
    End Class
End Namespace
