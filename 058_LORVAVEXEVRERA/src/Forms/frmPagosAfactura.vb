Namespace Forms
    ''' <summary>
    ''' Shows the invoice whose payments are asked for: account, reference, balance and cut-off
    ''' date. lEsconderVentanaVacia closes the window at once when there is no balance to show.
    ''' </summary>
    Public Class frmPagosAfactura
        Inherits Form

        Public CveCtaContable As String = String.Empty
        Public Referencia As String = String.Empty
        Public Saldo As String = String.Empty
        Public FhaCorte As Date
        Public lEsconderVentanaVacia As Boolean

        Private ReadOnly lblDatos As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(10)}

        Public Sub New()
            Text = "Pagos a factura"
            Size = New Size(380, 200)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(lblDatos)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            lblDatos.Text = String.Format("Cuenta: {0}{4}Referencia: {1}{4}Saldo: {2}{4}Corte: {3:d}", CveCtaContable, Referencia, Saldo, FhaCorte, vbNewLine)
            If lEsconderVentanaVacia AndAlso String.IsNullOrWhiteSpace(Saldo) Then BeginInvoke(New MethodInvoker(AddressOf Close))
        End Sub
    End Class
End Namespace
