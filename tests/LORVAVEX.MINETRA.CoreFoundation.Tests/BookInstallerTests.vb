Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

''' <summary>
''' A satellite's installer (CLS_AssemblyStructure.ExecuteAssemblyBookStructure) on a new project's
''' databases: each of its books enters the book catalogue with its template and fields and gets its
''' table; run again, it finds them and creates none.
''' </summary>
Public Class BookInstallerTests
    Implements IClassFixture(Of SqlServerStandIn)

    ''' <summary>An installer with the clients' and the suppliers' books, as the satellites list them.</summary>
    Private Class PartyBooks
        Inherits CLS_AssemblyStructure

        Public Overrides Function GetAssemblyName() As String
            Return "Pruebas"
        End Function

        Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
            Return New List(Of CLS_BookStructure) From {New Client().GetClientsBookStructure(GetAssemblyName()), New CLS_SupplierBAL().GetBookStructure(GetAssemblyName())}
        End Function
    End Class

    Public Sub New(ByVal Sql As SqlServerStandIn)
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1, .Login = "admin"}
    End Sub

    <Fact>
    Public Sub TheInstallerCreatesItsBooksOnce()
        Assert.Equal(2, New PartyBooks().ExecuteAssemblyBookStructure())

        Dim Book As CLS_BookInfo = New CLS_Book().GetBook(Client.BookName)
        Dim Template As New CLS_Template(Book.TemplateId)
        Assert.Equal(Client.BookName, Template.Description)
        Assert.Equal(20, Template.Fields.Count)
        Assert.True(DataAccess.SqlHelper.TableContainsColumn(Book.HeaderTableName, "RFC", [GLOBAL].CONFIG.SystemConnectionString))
        Assert.True(New CLS_Book().ChkifBookExists("eSupplier"))

        Assert.Equal(0, New PartyBooks().ExecuteAssemblyBookStructure())
        Assert.Equal(Book.Id, New CLS_Book().GetId(Client.BookName))
    End Sub

    ''' <summary>A template installed again under a newer version (1.10 after 1.9) is saved with it.</summary>
    <Fact>
    Public Sub ANewerTemplateVersionIsSaved()
        Dim First As New CLS_Template With {.Description = "Versiones", .Version = "1.9"}
        First.VerifyTemplateStruct([GLOBAL].CONFIG.SystemConnectionString, False)
        Dim Newer As New CLS_Template With {.Description = "Versiones", .Version = "1.10"}

        Assert.Equal(First.Id, Newer.VerifyTemplateStruct([GLOBAL].CONFIG.SystemConnectionString, False))
        Assert.Equal("1.10", New CLS_Template("Versiones").Version)
    End Sub

    ''' <summary>
    ''' The project check's book step (CLS_InternalBook_StructVerification) makes the built-in books
    ''' of positions, procedures and policy fields from their templates.
    ''' </summary>
    <Fact>
    Public Sub TheProjectCheckMakesTheBuiltInBooksFromTheirTemplates()
        Dim Books As New CLS_Book
        For Each Book As InternalBooks.IInternalBook In New InternalBooks.IInternalBook() {New InternalBooks.CLS_Position(), New InternalBooks.CLS_ProceduresDbBAL(), New InternalBooks.CLS_PolicyFieldConfigBAL()}
            Books.VerifyBookStruct(New CLS_BookInfo With {.Name = Book.BookName, .Description = Book.BookDescription},
                                   New CLS_Template With {.Description = Book.BookDescription, .Version = Book.Version, .Fields = Book.GetTemplateFieldStruct()}, False)
            Assert.True(Books.ChkifBookExists(Book.BookName), Book.BookName)
        Next
    End Sub

    ''' <summary>The installer's ribbon element points at the menu option of its caption in its program.</summary>
    <Fact>
    Public Sub TheRibbonElementPointsAtTheMenuOptionOfItsCaption()
        Dim Menu As New Estuder.BusinessLayer.CLS_MENU
        Dim Other As Integer = Menu.CreateMenuOption(0, "Empresa", "", "custom", "OtroPrograma", "OP1", Nothing, "", "OtroPrograma")
        Dim OptionId As Integer = Menu.CreateMenuOption(0, "Empresa", "", "custom", "Pruebas", "P1", Nothing, "", "Pruebas")
        Dim Ribbon As New Estuder.BusinessLayer.CLS_RibbonConfiguration

        Ribbon.RibbonAddItems(7, New List(Of String) From {"Empresa"}, "Pruebas")

        Dim Element = Ribbon.RibbonGetElementById(Ribbon.RibbonGetElementId(New Estuder.EntityObjects.CLS_RibbonConfigurationInfo With {
            .ProgramCode = "Pruebas", .ItemType = Estuder.EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Elemento, .Descripcion = "Empresa", .ParentId = 7}))
        Assert.True(Other > 0 AndAlso OptionId > Other)
        Assert.Equal(OptionId, Element.MenuOptionId)
    End Sub

End Class
