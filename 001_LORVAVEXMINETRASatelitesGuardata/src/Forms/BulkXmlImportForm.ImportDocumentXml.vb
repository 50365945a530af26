' Turns one XML file into a data row through the business layer, and validates every row of a
' table one by one.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace Forms
Partial Public Class BulkXmlImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Function ImportDocumentXML(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, ByVal FilePath As String, ByVal ErrorPath As String _
                                      , ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow
        Dim lBAL As New CLS_IoXMLBAL
        ' TryCast gives Nothing instead of throwing when the grid's DataSource is not a DataTable.
        Return lBAL.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, FilePath, ErrorPath, TryCast(ValidatedFilesGridControl.DataSource, DataTable), BitacoraInfo, False)
    End Function

    Public Sub ValidarDocumentosBULK(dt As DataTable)
        ' Rows are checked in table order, and an empty table does nothing.
        For Each dr As DataRow In dt.Rows
            ValidarDocumento(dr)
        Next
    End Sub

End Class
End Namespace
