Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports LORVAVEX.Data
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Core.Data
Imports LORVAVEX.MINETRA.Core.Procounting

Imports LORVAVEX.MINETRA.Core.BusinessLayer.Procunasa

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.XmlToDIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.eFacturasCore.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.eFacturasCore.BusinessEntities
Imports LORVAVEX.MINETRA.Satelites.eFacturasCore.BusinessLayer.Procounting
Imports LORVAVEX.MINETRA.Satelites.eFacturasCore.BusinessEntities.Procounting
Imports System.Drawing.Text

Namespace Forms.DIOT
Partial Public Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms

    Private ColumnsDIOT() As String = {"TipoTercero", "TipoOperacion", "RFC", "IDFISCAL", "NombreExtranjero", "PaisResidencia", "Nacionalidad"}
    ''' <summary>
    ''' Seventeen VAT column names; spacing differs between entries, so keep each spelled exactly as
    ''' written.
    ''' </summary>
    Private ColumnsDIOTIImpuestos() As String = {
       "Valor Actos 16%",
       "Valor Actos 15%",
       "IVANoAcreditable16%",
       "Valor Actos 11%",
       "Valor Actos 10%",
       "Valor Actos 8%",
       "IVANoAcreditable11%",
       "IVANoAcreditable8%",
       "ValorActosByS16%",
       "IVANoAcreditableImportacion16%",
       "ValorActosByS11%",
       "IVANoAcreditableImportacion11%",
       "ValorActosBySExentos",
       "Valor Actos 0%",
       "ActosExentos",
       "IVARetenido",
        "Devoluciones"
    }
    ''' <summary>
    ''' Holds the Origen.Guardata member name (the receipts of this program's database) as text, not its number. Field initializers run before
    ''' InitializeComponent in New, so this is already set while designer code runs.
    ''' </summary>
    Private defaultOrigin As String = [Enum].GetName(GetType(CLS_DIOT_BAL.Origen), CLS_DIOT_BAL.Origen.Guardata)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only when disposing is True; components stays
            ' Nothing if the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
