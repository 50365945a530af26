Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace Forms
''' <summary>
''' The payroll receipts (gMaestra documents of origin "Recibos de Nómina") for the satellite
''' whose payroll permission opened it: 0 Guardata, 1 AuditaNET.
''' </summary>
Public Class xSYSALIX260010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Property Satellite As Integer

    Friend WithEvents RecibosGridControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Name = "xSYSALIX260010"
        ClientPanel.Controls.Add(RecibosGridControl)
    End Sub

    Private Sub xSYSALIX260010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = String.Format("Recibos de nómina - {0}", If(Satellite = 1, "AuditaNET", "Guardata"))
        FormNameBarStaticItem.Caption = Name
        RecibosGridControl.DataSource = New CLS_gMaestraBAL().GetEntityObjects("Recibos de Nómina")
    End Sub

End Class
End Namespace
