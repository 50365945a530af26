Imports DevExpress.XtraBars

' Capture and stamping of invoices: the series is chosen, the operation (pre-invoice) captured and
' saved in the series' book, and a pending operation stamped as a CFDI, through eFacturasCore.

''' <summary>
''' Chooses the series of a new operation among the user's series (cboSerie holds the series'
''' id); ViewSeries preselects one. OperationBook is the book of the chosen series.
''' </summary>
Public Class InvoiceSelectionDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Public ReadOnly cboSerie As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 32), .Size = New Size(260, 21)}
    Private ReadOnly btnOk As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Location = New Point(116, 70)}
    Private ReadOnly btnCancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 70)}
    Private series As List(Of CLS_SerieInfo)

    Public Property ViewSeries As String = String.Empty

    Public Property ViewOperation As String = String.Empty

    Public Sub New()
        Text = "Serie del comprobante"
        ClientSize = New Size(284, 105)
        Controls.AddRange(New Control() {New Label With {.Text = "Serie", .Location = New Point(12, 12), .AutoSize = True}, cboSerie, btnOk, btnCancel})
        AcceptButton = btnOk
        CancelButton = btnCancel
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Public ReadOnly Property OperationBook As Integer
        Get
            Dim serie As CLS_SerieInfo = SelectedSerie()
            Return If(serie Is Nothing, 0, serie.BookId)
        End Get
    End Property

    Public Function SelectedSerie() As CLS_SerieInfo
        If series Is Nothing OrElse cboSerie.SelectedIndex < 0 Then Return Nothing
        Return series(cboSerie.SelectedIndex)
    End Function

    Private Sub InvoiceSelectionDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        series = New CLS_SerieBAL().GetSeries()
        If series Is Nothing Then series = New List(Of CLS_SerieInfo)
        cboSerie.DisplayMember = "Serie"
        cboSerie.ValueMember = "Id"
        cboSerie.DataSource = series
        Dim preset As Integer = series.FindIndex(Function(s) s.Serie = ViewSeries)
        If preset >= 0 Then cboSerie.SelectedIndex = preset
    End Sub

End Class

''' <summary>
''' Captures an operation (pre-invoice) of a series: the client, the concepts and their
''' amounts; saving it in the series' book gives IdPrefactura.
''' </summary>
Public Class OperationForm
    Inherits eFacturasForm

    Private ReadOnly SaveButton As New BarButtonItem With {.Caption = "Guardar"}
    Private ReadOnly ClientCombo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
    Private ReadOnly Concepts As New DataTable("Conceptos")
    Private clients As List(Of CLS_ClienteInfo)

    Public Property OperationId As Integer

    Public Property SerieInfo As CLS_SerieInfo

    Public Property IdPrefactura As Integer

    Public Sub New()
        Text = "Operación"
        Concepts.Columns.Add("Cantidad", GetType(Decimal))
        Concepts.Columns.Add("Unidades", GetType(String))
        Concepts.Columns.Add("Descripcion", GetType(String))
        Concepts.Columns.Add("ValorUnitario", GetType(Decimal))
        DataView.OptionsBehavior.Editable = True
        ClientPanel.Controls.Add(ClientCombo)
        AddButton(SaveButton, AddressOf SaveOperation)
    End Sub

    Protected Overrides Function LoadData() As Object
        clients = New CLS_ClienteBAL().FindBy(New CLS_ClienteInfo())
        If clients Is Nothing Then clients = New List(Of CLS_ClienteInfo)
        ClientCombo.DisplayMember = "RazonSocial"
        ClientCombo.DataSource = clients
        Return Concepts
    End Function

    ''' <summary>The captured operation, its totals from the concepts at the series' VAT rate.</summary>
    Public Function GetOperation() As CLS_OperacionInfo
        Dim operation As New CLS_OperacionInfo With {.Id = OperationId, .FechaFactura = Now, .Serie = SerieInfo}
        If ClientCombo.SelectedIndex >= 0 Then operation.Receptor = clients(ClientCombo.SelectedIndex)
        For Each row As DataRow In Concepts.Rows
            If row.RowState = DataRowState.Deleted OrElse IsDBNull(row("Cantidad")) OrElse IsDBNull(row("ValorUnitario")) Then Continue For
            Dim concept As New CLS_OperacionDetalleInfo With {.Cantidad = CDec(row("Cantidad")), .Unidades = row("Unidades").ToString(),
                                                             .Descripcion = row("Descripcion").ToString(), .ValorUnitario = CDec(row("ValorUnitario"))}
            concept.Importe = concept.Cantidad * concept.ValorUnitario
            operation.Detalle.Add(concept)
            operation.Subtotal += concept.Importe
        Next
        operation.TotalImporte = operation.Subtotal
        Return operation
    End Function

    Private Sub SaveOperation()
        If SerieInfo Is Nothing Then Throw New InvalidOperationException("No se indicó la serie de la operación.")
        Dim operation As CLS_OperacionInfo = GetOperation()
        If operation.Receptor Is Nothing OrElse operation.Detalle.Count = 0 Then Throw New InvalidOperationException("Indique el cliente y al menos un concepto.")
        IdPrefactura = New CLS_OperacionBAL().Save(SerieInfo, operation)
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class

''' <summary>
''' Invoices by the configured CFD version: the operations still to stamp; Nueva captures one in
''' a series (InvoiceSelectionDialog, OperationForm), Timbrar stamps the selected one as a CFDI.
''' </summary>
Public Class CaptureForm
    Inherits eFacturasForm

    Private ReadOnly NewButton As New BarButtonItem With {.Caption = "Nueva"}
    Private ReadOnly StampButton As New BarButtonItem With {.Caption = "Timbrar"}

    Public Sub New()
        AddButton(NewButton, AddressOf NewOperation)
        AddButton(StampButton, AddressOf StampOperation)
    End Sub

    Protected Overrides Function LoadData() As Object
        Return New CLS_OperacionBAL().GetOperacionesPendientesTable()
    End Function

    Private Sub NewOperation()
        Using selector As New InvoiceSelectionDialog With {.ViewSeries = ViewSeries, .ViewOperation = ViewOperation}
            If selector.ShowDialog(Me) <> DialogResult.OK OrElse selector.SelectedSerie() Is Nothing Then Return
            Using capture As New OperationForm With {.SerieInfo = selector.SelectedSerie()}
                capture.ShowDialog(Me)
            End Using
        End Using
        ShowData()
    End Sub

    ''' <summary>The selected operation's series is the one its document (series and folio) begins with.</summary>
    Private Sub StampOperation()
        Dim row As DataRow = SelectedRow()
        If row Is Nothing Then Return
        Dim document As String = row("Documento").ToString()
        Dim serie As CLS_SerieInfo = New CLS_SerieBAL().GetSeries().
            Where(Function(s) document.StartsWith(s.Serie)).OrderByDescending(Function(s) s.Serie.Length).FirstOrDefault()
        If serie Is Nothing Then Throw New InvalidOperationException(String.Format("No se encontró la serie del documento {0}.", document))
        Dim operations As New CLS_OperacionBAL()
        Dim comprobante As CLS_ComprobanteInfo = operations.CreateCfdWithLorvavexLibrary2(operations.GetOperacion(serie, CInt(row("Id"))))
        MessageBox.Show(String.Format("Comprobante {0}{1} timbrado: {2}", comprobante.FolioSeries, comprobante.FolioNumber, comprobante.UUID), Text)
        ShowData()
    End Sub

End Class

''' <summary>CFD of the configured version (other than CFDI 3.3).</summary>
Public Class xFEC240011
    Inherits CaptureForm
End Class

''' <summary>CFDI 3.3.</summary>
Public Class xFEC240012
    Inherits CaptureForm
End Class

''' <summary>CFDI 3.3, by the configured version.</summary>
Public Class xFEC260010
    Inherits CaptureForm
End Class

''' <summary>CFDI 3.3 (eBC240012).</summary>
Public Class xFEC220012
    Inherits CaptureForm
End Class

''' <summary>Credit notes (xFEC640110): captured and stamped in a credit note series.</summary>
Public Class CreditNoteForm
    Inherits CaptureForm
End Class
