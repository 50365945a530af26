Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Namespace Forms.DIOT
''' <summary>
''' The accounts catalogue the DIOT reads (option GJP, and the accounts button of the DIOT
''' report), from the accounts origin of the DIOT settings.
''' </summary>
Public Class xSYSALIX480010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents CuentasGridControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Catálogo de cuentas DIOT"
        Name = "xSYSALIX480010"
        ClientPanel.Controls.Add(CuentasGridControl)
    End Sub

    Private Sub xSYSALIX480010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name
        Try
            Dim ConfigFile As String = CLS_ConfigDIOT_Info.FIleName.Replace("<0>", "")
            Dim Settings As CLS_ConfigDIOT_Info = If(IO.File.Exists(ConfigFile), CLS_ConfigDIOT_Info.Deserialize(ConfigFile), New CLS_ConfigDIOT_Info())
            CuentasGridControl.DataSource = New CLS_DIOT_BAL().getCatalogoCuentas(Settings.configGeneral.OriginCuentas)
        Catch ex As Exception
            MessageBox.Show(String.Format("xSYSALIX480010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
End Namespace
