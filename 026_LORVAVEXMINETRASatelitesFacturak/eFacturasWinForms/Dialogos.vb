' Small dialogs of the invoicing windows.

''' <summary>Picks one of a list of options (SelectedOption).</summary>
Public Class SelectionForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private ReadOnly OptionsList As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Me.New("Clientes", "Empresas", "Series", "Admin de Certificados")
    End Sub

    Public Sub New(ByVal ParamArray options As String())
        Text = "Seleccione una opción"
        ClientSize = New Size(300, 200)
        OptionsList.Items.AddRange(options)
        Dim okButton As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Controls.AddRange(New Control() {OptionsList, okButton})
        AcceptButton = okButton
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Public ReadOnly Property SelectedOption As String
        Get
            Return If(OptionsList.SelectedItem Is Nothing, String.Empty, OptionsList.SelectedItem.ToString())
        End Get
    End Property
End Class

''' <summary>Asks for a day (SelectedDate).</summary>
Public Class SimpleDateSelection
    Inherits DevExpress.XtraEditors.XtraForm

    Private ReadOnly DatePicker As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Dock = DockStyle.Top}

    Public Sub New()
        Text = "Seleccione el día"
        ClientSize = New Size(240, 70)
        Dim okButton As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Controls.AddRange(New Control() {DatePicker, okButton})
        AcceptButton = okButton
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Public Property SelectedDate As Date
        Get
            Return DatePicker.Value.Date
        End Get
        Set(ByVal value As Date)
            DatePicker.Value = value
        End Set
    End Property
End Class

''' <summary>Cancellation of a CFDI (Comprobante): OK when it was cancelled.</summary>
Public Class InvoiceEditorForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private ReadOnly Summary As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Property Comprobante As CLS_ComprobanteInfo

    Public Sub New()
        Text = "Cancelación de CFDI"
        ClientSize = New Size(420, 120)
        Dim cancelButton As New Button With {.Text = "Cancelar CFDI", .Dock = DockStyle.Bottom}
        AddHandler cancelButton.Click, AddressOf CancelInvoice
        Controls.AddRange(New Control() {Summary, cancelButton})
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub InvoiceEditorForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Summary.Text = String.Format("{0}{1}  {2}", Comprobante.FolioSeries, Comprobante.FolioNumber, Comprobante.UUID)
    End Sub

    Private Sub CancelInvoice(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If New CLS_ComprobanteBAL().CancelaComprobante(Comprobante) > 0 Then
                DialogResult = DialogResult.OK
            Else
                MessageBox.Show("No fue posible cancelar el comprobante.", Text)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub
End Class

''' <summary>The program, its version and the project it works on.</summary>
Public Class AboutDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()
        Text = "Acerca de"
        ClientSize = New Size(320, 110)
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub AboutDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                     .Text = String.Format("{0} {1}{2}{3}", LORVAVEX.EVRERA.[GLOBAL].SateliteProductName, LORVAVEX.EVRERA.[GLOBAL].SateliteProductVersion,
                                           Environment.NewLine, If(config Is Nothing, String.Empty, config.ProjectName))})
    End Sub
End Class

Public Class AboutForm
    Inherits AboutDialog
End Class
