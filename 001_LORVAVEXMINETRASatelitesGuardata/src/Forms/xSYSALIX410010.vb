Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Forms
''' <summary>
''' The import from the TH views (option IMPORTTH): each view that THImportFromViewConfig.xml names
''' (issued, received, payroll; xSYSALIX400010 writes the file) is read, each row becomes a gMaestra
''' document and is saved unless its UUID is already stored.
''' </summary>
Public Class xSYSALIX410010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Const FileName As String = "THImportFromViewConfig.xml"

    Friend WithEvents ImportSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Importar", .Dock = DockStyle.Top}
    Friend WithEvents ResultsGridControl As New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Importación desde vistas"
        Name = "xSYSALIX410010"
        ClientPanel.Controls.Add(ResultsGridControl)
        ClientPanel.Controls.Add(ImportSimpleButton)
    End Sub

    Private Sub xSYSALIX410010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name
    End Sub

    Private Sub ImportSimpleButton_Click(sender As Object, e As EventArgs) Handles ImportSimpleButton.Click
        If Not IO.File.Exists(FileName) Then
            MessageBox.Show("Configure la conexión de importación desde vistas.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Try
            Dim Config As New DataSet
            Config.ReadXml(FileName)
            Dim Server As DataRow = Config.Tables("ConfigDataBase").Rows(0)
            Dim Views As DataRow = Config.Tables("ConfigImport").Rows(0)
            Dim ConnectionString As String = CLS_ImportTHFromView_BAL.GetConnectionString(CStr(Server("PROTOCOL")), CStr(Server("HOST")), CStr(Server("PORT")), CStr(Server("SERVICE_NAME")), CStr(Server("User_Id")), CLS_Encryption.AES256_Decrypt(CStr(Server("Password"))))
            Dim Results As New DataTable
            Results.Columns.Add("Vista")
            Results.Columns.Add("UUID")
            Results.Columns.Add("Resultado")
            Dim MaestraBAL As New CLS_gMaestraBAL
            For Each View As CLS_ImportTHFromView_Info.Vistas In {CLS_ImportTHFromView_Info.Vistas.Emitidos, CLS_ImportTHFromView_Info.Vistas.Recibidos, CLS_ImportTHFromView_Info.Vistas.Recibos}
                Dim ViewName As String = If(Views.Table.Columns.Contains(View.ToString()), Convert.ToString(Views(View.ToString())), String.Empty)
                If String.IsNullOrWhiteSpace(ViewName) Then Continue For
                For Each Row As DataRow In New CLS_ImportTHFromView_BAL().GetViewRows(ConnectionString, ViewName).Rows
                    For Each Documento As CLS_gMaestraInfo In If(New CLS_ImportTHRowFromViewBAL().ImportRowFromView(Row, View), New List(Of CLS_gMaestraInfo))
                        If MaestraBAL.ExistComprobante(Documento.uuid) Then
                            Results.Rows.Add(ViewName, Documento.uuid, "Existente")
                        Else
                            MaestraBAL.Save(Documento)
                            Results.Rows.Add(ViewName, Documento.uuid, "Importado")
                        End If
                    Next
                Next
            Next
            ResultsGridControl.DataSource = Results
        Catch ex As Exception
            MessageBox.Show(String.Format("ImportSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
