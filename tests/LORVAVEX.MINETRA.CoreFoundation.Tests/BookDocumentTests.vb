Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

''' <summary>A book's document loaded for printing, run against the SQL Server stand-in.</summary>
Public Class BookDocumentTests
    Implements IClassFixture(Of SqlServerStandIn)

    Public Sub New(ByVal Sql As SqlServerStandIn)
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    ''' <summary>
    ''' A cheque's document loaded with conditions keeps its header and only the lines that meet
    ''' theirs; a header condition it does not meet leaves a new, empty document.
    ''' </summary>
    <Fact>
    Public Sub DocumentLoadedWithConditionsKeepsTheLinesThatMeetThem()
        Dim Book As New eBook.EntityObjects.CLS_BookInfo With {.Name = "Cheques", .HeaderTableName = "Cheques", .DetailTableName = "Cheques_DET"}
        Book.Id = New CLS_Conf_Bloq().Insert(Book)
        Assert.True(New CLS_MAESTRA().CreateBookTablesOnlyFixedFields(Book.Id))
        SqlHelper.ExecuteNonQuery("ALTER TABLE [Cheques] ADD [Numero_de_Cheque] NVARCHAR(10) NULL", [GLOBAL].CONFIG.SystemConnectionString)
        SqlHelper.ExecuteNonQuery("ALTER TABLE [Cheques_DET] ADD [Concepto] NVARCHAR(20) NULL", [GLOBAL].CONFIG.SystemConnectionString)
        Dim Number As Integer = Functions.InsertinBook("Cheques", New List(Of CLS_FieldValues) From {New CLS_FieldValues("Numero_de_Cheque", "100")},
                                                       New List(Of List(Of CLS_FieldValues)) From {
                                                           New List(Of CLS_FieldValues) From {New CLS_FieldValues("Concepto", "Pago")},
                                                           New List(Of CLS_FieldValues) From {New CLS_FieldValues("Concepto", "Comision")}})

        Dim Document As New eBook.BusinessLayer.CLS_Book_Document(Book)
        Document.SetNumDocto(Number, "Numero_de_Cheque = '100'", "Concepto = 'Pago'")
        Assert.Equal(Number, Document.NumDocto)
        Assert.Equal("Pago", Document.dtDet.Rows.Cast(Of DataRow)().Single()("Concepto"))

        Document.SetNumDocto(Number, "Numero_de_Cheque = '200'", "")
        Assert.Equal(0, Document.NumDocto)
        Assert.True(IsDBNull(Document.dtEnc.Rows(0)("Numero_de_Cheque")))
    End Sub
End Class
