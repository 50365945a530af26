Namespace BusinessLayer

    ''' <summary>
    ''' The settings of a report's export to an Excel table (CLS_Excel.ExportReportToExcelToTable): the folder and
    ''' base name of the workbook, the report's parameters with the names of those that hold its period, the
    ''' company's RFC and the filter text that name the file.
    ''' </summary>
    Public Class CLS_ConfigExportExcel

        ''' <summary>How the rows are written to the workbook.</summary>
        Public Enum ExportType
            ''' <summary>As an Excel table (header, filters and banded rows) on one sheet.</summary>
            eTable
        End Enum

        Public Property DirectoryName As String
        Public Property FileName As String
        Public Property ParameterNameStartDate As String
        Public Property ParameterNameEndDate As String
        Public Property Parameters As Hashtable
        Public Property RFCCompany As String
        Public Property TextFilter As String
        Public Property ExportTypeToExcel As ExportType = ExportType.eTable

    End Class

End Namespace
