Imports System.IO

Namespace Common.Classes

    ''' <summary>
    ''' The Excel tasks of LORVAVEX.EVRERA's CLS_Excel, and those of the grids of the forms.
    ''' </summary>
    Public Class CLS_Excel
        Inherits LORVAVEX.EVRERA.BusinessLayer.CLS_Excel

        ''' <summary>
        ''' Writes the rows the grid shows to an Excel file the user names, and opens it; returns the
        ''' file's name, or an empty string when the user cancels.
        ''' </summary>
        Public Shared Function ExportAndOpenExcelFile(ByVal Grid As DevExpress.XtraGrid.GridControl) As String
            Dim fileName As String = AskForExcelFileNameToSave()
            If String.IsNullOrEmpty(fileName) Then Return fileName
            CType(Grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).ExportToXlsx(fileName)
            OpenExcelFile(fileName)
            Return fileName
        End Function

        ''' <summary>
        ''' Writes the cells the pivot grid shows to an Excel file the user names, and opens it; returns
        ''' the file's name, or an empty string when the user cancels.
        ''' </summary>
        Public Shared Function ExportAndOpenExcelFile(ByVal Grid As DevExpress.XtraPivotGrid.PivotGridControl) As String
            Dim fileName As String = AskForExcelFileNameToSave()
            If String.IsNullOrEmpty(fileName) Then Return fileName
            Grid.ExportToXlsx(fileName)
            OpenExcelFile(fileName)
            Return fileName
        End Function

        ''' <summary>
        ''' The .xlsx file the user names, or an empty string when the user cancels.
        ''' </summary>
        Public Shared Function AskForExcelFileNameToSave() As String
            Return AskForFileName("Libro de Excel (*.xlsx)|*.xlsx", "xlsx")
        End Function

        ''' <summary>
        ''' The .xls file the user names, or an empty string when the user cancels.
        ''' </summary>
        Public Shared Function AskForExcelFileNameToSave2() As String
            Return AskForFileName("Libro de Excel 97-2003 (*.xls)|*.xls", "xls")
        End Function

        Private Shared Function AskForFileName(ByVal Filter As String, ByVal Extension As String) As String
            Using dialog As New SaveFileDialog()
                dialog.Filter = Filter
                dialog.DefaultExt = Extension
                dialog.AddExtension = True
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.FileName
            End Using
            Return String.Empty
        End Function

    End Class

End Namespace
