Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook

    ''' <summary>
    ''' Opens the OLAP data cubes of the books: the rows of the cube's report crossed in a pivot grid by its
    ''' fields (their areas as the cube's field layout gives them).
    ''' </summary>
    Public Class CLS_OLAPCube

        Public Property OlapCubeId As Integer

        ''' <summary>Shows the cube OlapCubeId, asking the answers to its report's questions.</summary>
        Public Sub PerformOlapCube()
            Dim Cube As CLS_OLAPCubeInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube().GetById(OlapCubeId)
            If Cube Is Nothing Then Throw New Exception(String.Format("No existe el cubo {0}.", OlapCubeId))
            Dim Reports As New CLS_ReportBAL()
            Dim Report As CLS_ReportInfo = Reports.GetReport(Cube.ReportSourceId)
            If Report Is Nothing OrElse Report.Id <= 0 Then Throw New Exception(String.Format("No existe el informe {0}.", Cube.ReportSourceId))
            Dim Status As Boolean
            Dim Answers As Hashtable = CLS_Report.LoadReportAnswers(Nothing, Reports.GetReportVariables(Report.Id), New ArrayList(), Status)
            If Not Status Then Return
            Dim Rows As DataTable = If(String.IsNullOrWhiteSpace(Report.StoredProcedure), Reports.GetReportTable(Report.SQLStatement, Answers), Reports.GetReportTableFromStoredProcedure(Report, Answers))

            Dim Pivot As New DevExpress.XtraPivotGrid.PivotGridControl With {.Dock = DockStyle.Fill}
            For Each Field As CLS_OLAPCubeFieldsCfgInfo In New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCubeFieldCfg().FindBy(New CLS_OLAPCubeFieldsCfgInfo With {.OLAPCubeId = Cube.Id})
                Pivot.Fields.Add(New DevExpress.XtraPivotGrid.PivotGridField(Field.FieldName, CType(Field.area, DevExpress.XtraPivotGrid.PivotArea)) With {.Caption = Field.Caption})
            Next
            Pivot.DataSource = Rows
            Using Window As New Form With {.Text = If(String.IsNullOrEmpty(Cube.Description), Cube.Name, Cube.Description), .Size = New Size(900, 600), .StartPosition = FormStartPosition.CenterScreen}
                Window.Controls.Add(Pivot)
                Window.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace
