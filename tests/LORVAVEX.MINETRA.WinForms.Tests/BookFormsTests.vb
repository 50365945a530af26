Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.eBOOK

''' <summary>
''' Rules of the pieces the book screens are built from: a report's answers, the editor of a
''' filter, the entry of a template field.
''' </summary>
Public Class BookFormsTests

    <Fact>
    Public Sub AnswersGivenInOrderAnswerTheQuestionsWithoutAsking()
        Dim questions As New List(Of CLS_ReportQuestionInfo) From {
            New CLS_ReportQuestionInfo With {.FilterName = "@EJERCICIO"},
            New CLS_ReportQuestionInfo With {.FilterName = "@PERIODO"}}
        Dim status As Boolean
        Dim answers = CLS_Report.LoadReportAnswers(Nothing, questions, New ArrayList From {"2024", "7"}, status)
        Assert.True(status)
        Assert.Equal("2024", answers("@EJERCICIO"))
        Assert.Equal("7", answers("@PERIODO"))
    End Sub

    <Fact>
    Public Sub FilterEditorFollowsTheFieldType()
        Dim dateFilter As New SelectFilterBarEditItem With {.eBookFieldType = " fecha ", .FieldName = "FECHA", .HelpId = 4}
        dateFilter.LoadControlConfiguration()
        Assert.IsType(Of DevExpress.XtraEditors.Repository.RepositoryItemDateEdit)(dateFilter.Edit)

        Dim helpFilter As New SelectFilterBarEditItem With {.eBookFieldType = "Texto", .FieldName = "RFC", .HelpId = 4}
        helpFilter.LoadControlConfiguration()
        Assert.IsType(Of DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)(helpFilter.Edit)

        Dim plainFilter As New SelectFilterBarEditItem With {.eBookFieldType = "Numero", .FieldName = "IMPORTE", .FilterDescription = "Importe"}
        plainFilter.LoadControlConfiguration()
        Assert.IsType(Of DevExpress.XtraEditors.Repository.RepositoryItemTextEdit)(plainFilter.Edit)
        Assert.Equal("Importe", plainFilter.Caption)

        ' A field with no type gets no editor.
        Dim untyped As New SelectFilterBarEditItem With {.FieldName = "X"}
        untyped.LoadControlConfiguration()
        Assert.Null(untyped.Edit)
    End Sub

    <Fact>
    Public Sub TemplateFieldEntryShowsItsTypeAndOrigin()
        Using list As New ListView()
            Dim image As New CLS_ListViewItem(False) With {.Descripcion = "Foto", .TipoCampo = "Imagen ", .TipoSec = "Fijo"}
            image.addItem(list)
            Dim other As New CLS_ListViewItem(False) With {.Descripcion = "Total", .TipoCampo = "Numero", .TipoSec = "Columna"}
            other.addItem(list)

            Assert.Equal(1, image.ImageIndex)
            Assert.Equal("Fijo", image.SubItems(1).Text)
            Assert.Equal(4, other.ImageIndex)
            Assert.Equal("Columna", other.SubItems(1).Text)
        End Using
    End Sub

End Class
