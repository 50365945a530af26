Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

' The invoice actions the programs call on a CFD(I): its preview, XML, SAT status, cancellation
' and the export of payments (REP), through eFacturasCore.

''' <summary>Texts the invoicing windows share.</summary>
Public NotInheritable Class eFacturasLiterals
    Public Const MessageBoxTitle As String = "eFacturas"
End Class

''' <summary>Shows the XML of a CFD(I).</summary>
Public Class InvoiceXmlViewerForm
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New(ByVal comprobante As CLS_ComprobanteInfo)
        Text = String.Format("{0}{1}", comprobante.FolioSeries, comprobante.FolioNumber)
        ClientSize = New Size(760, 520)
        Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Text = comprobante.CFDXML})
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class

''' <summary>Preview of a CFD(I): its printed format (PDF) or its XML.</summary>
Public NotInheritable Class CLS_FacturaPreview

    Private Sub New()
    End Sub

    ''' <summary>Asks whether to see the printed format (PDF) or the XML of the document.</summary>
    Public Shared Sub ShowPreviewSelector(ByVal comprobante As CLS_ComprobanteInfo, Optional ByVal copies As Integer = 0)
        Select Case MessageBox.Show("¿Desea ver el formato impreso (PDF)? Responda No para ver el XML.", eFacturasLiterals.MessageBoxTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                ShowPreviewPDF(comprobante, False)
            Case DialogResult.No
                Using viewer As New InvoiceXmlViewerForm(comprobante)
                    viewer.ShowDialog()
                End Using
        End Select
    End Sub

    ''' <summary>Writes the document's PDF to the temporary folder and opens it.</summary>
    Public Shared Function ShowPreviewPDF(ByVal comprobante As CLS_ComprobanteInfo, ByVal printIt As Boolean) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "eFacturas")
        IO.Directory.CreateDirectory(folder)
        Dim file As String = CStr(New CLS_ComprobanteBAL().CreatePDF(comprobante, True, folder))
        If Not String.IsNullOrEmpty(file) AndAlso IO.File.Exists(file) Then Process.Start(file)
        Return file
    End Function

    ''' <summary>Preview of a CBB voucher (printed with its two-dimensional bar code): its printed format.</summary>
    Public Shared Sub ShowPreviewCBB(ByVal comprobante As CLS_ComprobanteInfo)
        ShowPreviewPDF(comprobante, False)
    End Sub

End Class

''' <summary>The invoice operations of the programs' lists.</summary>
Public Class CLS_Invoices

    ''' <summary>Modules whose documents a printed format shows.</summary>
    Public Enum eCFDModules As Integer
        FacturasEmitidas
        FacturasRecibidas
        RecibosEmitidos
    End Enum

    ''' <summary>Asks the SAT the status of the CFDI (by its UUID) and shows it; True when it is in force.</summary>
    Public Function ValidarContraElSAT(ByVal uuid As String) As Boolean
        Dim comprobantes As New CLS_ComprobanteBAL()
        Dim comprobante As CLS_ComprobanteInfo = comprobantes.GetComprobanteByUUID(uuid)
        If comprobante Is Nothing OrElse String.IsNullOrEmpty(comprobante.UUID) Then
            MessageBox.Show(String.Format("No existe el comprobante {0}.", uuid), eFacturasLiterals.MessageBoxTitle)
            Return False
        End If
        Dim status As String = comprobantes.EstatusAnteSAT(CStr(comprobante.EmisorRFC), comprobante.ReceptorRfc, CDbl(comprobante.Total), comprobante.UUID)
        MessageBox.Show(String.Format("Estatus ante el SAT del comprobante {0}: {1}", comprobante.UUID, status), eFacturasLiterals.MessageBoxTitle)
        Return comprobantes.EsVigenteAnteSAT(CStr(comprobante.EmisorRFC), comprobante.ReceptorRfc, CDbl(comprobante.Total), comprobante.UUID)
    End Function

    ''' <summary>Preview of the document of a list's row.</summary>
    Public Sub PrintPreview(ByVal row As DataRow)
        CLS_FacturaPreview.ShowPreviewSelector(New CLS_ComprobanteDAO().GetComprobante(row), 0)
    End Sub

    ''' <summary>
    ''' Printed format of the documents given as pairs of book and document number.
    ''' </summary>
    Public Sub VerFormato(ByVal documents As Dictionary(Of Integer, Integer), ByVal printer As String, ByVal copies As Integer, ByVal source As eCFDModules, ByVal printIt As Boolean)
        Dim comprobantes As New CLS_ComprobanteBAL()
        For Each document In documents
            CLS_FacturaPreview.ShowPreviewPDF(comprobantes.GetComprobante(New CLS_ComprobanteInfo With {.ComprobanteBookId = document.Key, .Id = document.Value}), printIt)
        Next
    End Sub

End Class

''' <summary>
''' Payments (REP) given as a list of payment numbers separated by commas, and the date they
''' were registered.
''' </summary>
Public Class CLS_InvoicesPagos

    Private Shared Function Payments(ByVal pagos As String) As IEnumerable(Of String)
        Return pagos.Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p <> String.Empty)
    End Function

    Private Shared Function Payment(ByVal pago As String, ByVal fecha As Date) As CLS_ComprobanteInfo
        Return New CLS_ComprobanteBAL().GetComprobanteByNum_DocFecha(pago, fecha)
    End Function

    Private Shared Function AskFolder() As String
        Using dialog As New FolderBrowserDialog
            Return If(dialog.ShowDialog() = DialogResult.OK, dialog.SelectedPath, String.Empty)
        End Using
    End Function

    Public Sub ViewReport(ByVal pago As Integer, ByVal fecha As Date)
        CLS_FacturaPreview.ShowPreviewPDF(Payment(pago.ToString(), fecha), False)
    End Sub

    Public Sub ViewXML(ByVal pagos As String, ByVal fecha As Date)
        For Each pago In Payments(pagos)
            Using viewer As New InvoiceXmlViewerForm(Payment(pago, fecha))
                viewer.ShowDialog()
            End Using
        Next
    End Sub

    Public Sub Export2PDF(ByVal pagos As String, ByVal fecha As Date)
        Dim folder As String = AskFolder()
        If folder = String.Empty Then Return
        For Each pago In Payments(pagos)
            Call New CLS_ComprobanteBAL().CreatePDF(Payment(pago, fecha), True, folder)
        Next
    End Sub

    Public Sub Export2XML(ByVal pagos As String, ByVal fecha As Date)
        Dim folder As String = AskFolder()
        If folder = String.Empty Then Return
        For Each pago In Payments(pagos)
            Call New CLS_RecepcionPagosBAL().ExportToXML2(CInt(pago), folder, fecha)
        Next
    End Sub

    Public Sub SuprimirPago(ByVal pagos As String, ByVal pregunta As Boolean, ByVal fecha As Date)
        For Each pago In Payments(pagos)
            Call New CLS_RecepcionPagosBAL().SuprimirPago(CInt(pago), pregunta, fecha)
        Next
    End Sub

    ''' <summary>Sends each payment by mail with its print rule.</summary>
    Public Sub EvioPagoF(ByVal pagos As String, ByVal fecha As Date)
        Dim comprobantes As New CLS_ComprobanteBAL()
        For Each pago In Payments(pagos)
            Dim comprobante As CLS_ComprobanteInfo = Payment(pago, fecha)
            comprobantes.SendByMail(comprobante, comprobantes.GetComprobantePrintRule(comprobante))
        Next
    End Sub

    ''' <summary>
    ''' The e-mail of a payment: in what form the value names it is not in the repository, so it
    ''' says so and changes nothing.
    ''' </summary>
    Public Sub UpdateEmail(ByVal value As String)
        Throw New NotSupportedException("La actualización del correo de los pagos no está disponible en esta versión.")
    End Sub

    ''' <summary>The month's payments to an Excel workbook the user names.</summary>
    Public Sub ExportToExcelLineal(ByVal fecha As Date)
        Dim table As DataTable = New CLS_RecepcionPagosBAL().GetComprobantesPagoByFechas(New Date(fecha.Year, fecha.Month, 1), New Date(fecha.Year, fecha.Month, 1).AddMonths(1).AddDays(-1))
        Dim file As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.AskForExcelFileNameToSave()
        If String.IsNullOrEmpty(file) Then Return
        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(table, file)
        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.OpenExcelFile(file)
    End Sub

    Public Sub CancelarPago(ByVal pagos As String, ByVal pregunta As Boolean, ByVal fecha As Date)
        For Each pago In Payments(pagos)
            If pregunta AndAlso MessageBox.Show(String.Format("¿Desea cancelar el pago {0}?", pago), eFacturasLiterals.MessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Continue For
            Call New CLS_ComprobanteBAL().CancelaComprobante(Payment(pago, fecha), True)
        Next
    End Sub

    ''' <summary>Stamps each payment's operation as a CFDI with its payments' complement.</summary>
    Public Sub TimbradoPagos(ByVal pagos As String, ByVal fecha As Date)
        Dim operations As New CLS_OperacionBAL()
        For Each pago In Payments(pagos)
            operations.CreateCfdWithLorvavexLibrary2(operations.GetOperacionByComprobantePago(pago))
        Next
    End Sub

    ''' <summary>Imports each payment into the Guardata project.</summary>
    Public Sub Export2Guardata2(ByVal pagos As String, ByVal fecha As Date)
        Dim guardata As New CLS_Interface2Guardata()
        For Each pago In Payments(pagos)
            guardata.StartImportation(Payment(pago, fecha).UUID, MOD_General.gGuardataConnectionString, eFacturasLiterals.MessageBoxTitle)
        Next
    End Sub

End Class

''' <summary>Sends CFDIs to the Guardata project and cancels them there (eFacturasCore's Guardata interface).</summary>
Public Class CLS_Interface2Guardata
    Inherits CLS_IoXMLBAL.CLS_Interface2GuardataCore
End Class

''' <summary>
''' Payments (REP) of a group of invoices (OPC122): how they are generated from the invoices is
''' not in the repository, so it says so and generates none.
''' </summary>
Public Class CLS_RecepcionPagos

    Public Function GenerarPago(ByVal operations As List(Of CLS_OperacionInfo), ByVal operation As CLS_OperacionInfo, ByVal stamp As Boolean,
                                ByVal bookId As Integer, ByVal sendMail As Boolean, ByVal comments As String) As Boolean
        Throw New NotSupportedException("La generación masiva de pagos no está disponible en esta versión.")
    End Function

End Class
