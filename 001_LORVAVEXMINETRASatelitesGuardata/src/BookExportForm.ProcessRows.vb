' Looks up an XML file's row in the grid's bound table, and runs each row of a given table through
' per-record processing.
Imports LORVAVEX.MINETRA.Common.Windows.Controls.Grid
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.Utils


Partial Public NotInheritable Class BookExportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Public Methods"

  Public Function FindXmlFileRow(ByVal oCLS_GeneralConfigInfo As Core.EntityObjects.CLS_GeneralConfigInfo, ByVal valor As String, ByVal tipoBusquedaNombre As String, ByRef oCLS_BitacoraInfo As Core.EntityObjects.CLS_BitacoraInfo) As DataRow
      Dim oCLS_IoXMLBAL As New Core.BusinessLayer.CLS_IoXMLBAL
      ' TryCast gives Nothing when the grid's source isn't a DataTable, and the log info is passed
      ' on by reference.
      Return oCLS_IoXMLBAL.GetXmlFileInfo(oCLS_GeneralConfigInfo.TipoFecha, valor, tipoBusquedaNombre, TryCast(Me.grdList.DataSource, DataTable), oCLS_BitacoraInfo, False)

  End Function

  Public Sub ProcessRows(ByVal dtDatos As DataTable)
      ' Rows are processed one at a time, in table order.
      For Each row As DataRow In dtDatos.Rows
          Me.ProcessCfdiRecord(row)
      Next

  End Sub

#End Region
End Class
