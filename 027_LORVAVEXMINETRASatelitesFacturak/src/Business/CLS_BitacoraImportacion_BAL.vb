Namespace Business
    ''' <summary>
    ''' Guardata's book of bitácora de importación (gBitacoraImportacion), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_BitacoraImportacion_BAL
        Public Const BookName As String = "gBitacoraImportacion"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Bitácora de importación", GetType(Entities.Guardata.CLS_BitacoraImportacion_Info.FieldName))
        End Function

        ''' <summary>The SQL report over the import log's table, found by name and kept to the current query, else created. Returns its Id.</summary>
        Public Function GetOrCreateReporteBitacora() As Integer
            Dim TableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport(BookName)
            If Report Is Nothing OrElse Report.Id <= 0 Then Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
            With Report
                .Name = BookName
                .Description = "Bitácora de importación"
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQLQuery
                .SQLStatement = String.Format("SELECT * FROM [{0}]", TableName)
            End With
            Dim ReportId As Integer = ReportBAL.Save(Report, New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo))
            Return If(Report.Id > 0, Report.Id, ReportId)
        End Function
    End Class
End Namespace
