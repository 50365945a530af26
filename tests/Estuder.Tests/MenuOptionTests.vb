Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

''' <summary>
''' A menu option of the main window runs through CLS_EXEC_MENU_OPTIONS: its option type (EXEC02,
''' in the Estuder database of the stand-in) says how, the option says what. The rows are written
''' as the satellites' installers write them (CLS_MENU.CreateMenuOption) and read as the main
''' window reads them (CLS_MENU_FILE.GetMenuOption); the libraries and programs they name stand
''' beside the test's program, the working path given to the script's types DLL and custom.
''' </summary>
Public Class MenuOptionTests
    Implements IDisposable

    Private ReadOnly StandIn As New SqlServerStandIn()
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "estuder-menu-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = StandIn.Config()
        Config.CONN_STRING_SIST = Config.EstuderConnectionString
        Config.CONN_STRING_PASS = Config.PassConnectionString
        Config.CONN_STRING_BOOK = Config.SystemConnectionString
        LORVAVEX.EVRERA.GLOBAL.CONFIG = Config
        LORVAVEX.EVRERA.GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("admin")
        For Each TypeName As String In {"DLL", "custom"}
            Dim Type As CLS_OptionTypeInfo = New CLS_OptionType().GetEntityObject(TypeName)
            Type.Path = AppDomain.CurrentDomain.BaseDirectory
            Call New CLS_OptionType().Save(Type)
        Next
    End Sub

    Private Function OptionOfType(ByVal OptionType As String, ByVal FileName As String) As CLS_MenuOptionInfo
        Dim TypeId As Integer = New CLS_OptionType().Save(New CLS_OptionTypeInfo() With {.OptionType = OptionType, .Path = Folder})
        Return New CLS_MenuOptionInfo() With {.ItemType = TypeId, .FileFullPath = FileName, .Parameters = "&USR &PASS OPC1", .ShortDescription = "Opción"}
    End Function

    Private Shared Function InstalledOption(ByVal OptionType As String, ByVal AssemblyPath As String, ByVal Parameters As String) As CLS_MenuOptionInfo
        Return New CLS_MENU_FILE().GetMenuOption(New CLS_MENU().CreateMenuOption(0, "Opción", "", OptionType, AssemblyPath, Parameters, Nothing, "", "Pruebas"))
    End Function

    <Fact>
    Public Sub An_EXE_option_starts_its_program_with_the_users_login_password_and_option()
        Dim Marker As String = Path.Combine(Folder, "args.txt")
        File.WriteAllText(Path.Combine(Folder, "satelite.sh"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & Marker & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(Folder, "satelite.sh") & """").WaitForExit()

        Dim Started As Process = New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(OptionOfType("EXE", "satelite.sh"), 1, 0)

        Assert.True(Started.WaitForExit(20000))
        Assert.Equal("admin admin OPC1", File.ReadAllText(Marker).Trim())
    End Sub

    <Fact>
    Public Sub A_DLL_option_opens_the_form_of_its_code_in_the_library_for_the_signed_in_user()
        Using Closer As New DialogCloser()
            Call New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(InstalledOption("DLL", "SATProcessWinForm.dll", "&USR &PASS INSTALL"), 1, 0)
            Assert.Contains("xSPC500012", Closer.Windows)
        End Using

        ' The library signs the user in again: another password opens nothing and the option is reported.
        LORVAVEX.EVRERA.GLOBAL.gUsuario.Password = "otra"
        Using Closer As New DialogCloser()
            Dim Refused As Exception = Assert.ThrowsAny(Of Exception)(Function() New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(InstalledOption("DLL", "SATProcessWinForm.dll", "&USR &PASS INSTALL"), 1, 0))
            Assert.Contains("no se pudo ejecutar", Refused.Message)
            Assert.Empty(Closer.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub An_option_whose_library_is_not_in_the_types_folder_is_refused()
        Dim Refused As FileNotFoundException = Assert.Throws(Of FileNotFoundException)(Function() New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(OptionOfType("DLL", "NoExiste.dll"), 1, 0))
        Assert.Equal(Path.Combine(Folder, "NoExiste.dll"), Refused.FileName)
    End Sub

    <Fact>
    Public Sub A_custom_option_runs_its_key_through_the_menu_options_of_the_assembly_it_names()
        Using Closer As New DialogCloser()
            Call New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(InstalledOption("custom", "BlackListsNET", "Menu\BlackListsNET\Configuration"), 1, 0)
            Assert.Contains("SettingsForm", Closer.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub A_BOOK_option_opens_the_window_of_its_book()
        Dim Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.Name = "eCurrency", .HeaderTableName = "eCurrency", .DetailTableName = "eCurrency_DET"}
        Book.Id = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq().Insert(Book)
        Assert.True(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().CreateBookTablesOnlyFixedFields(Book.Id))
        Dim Divisas As CLS_MenuOptionInfo = New CLS_MENU_FILE().GetMenuOption(New CLS_MENU().CreateMenuOption(0, "Divisas", "", "BOOK", Book.Id, Nothing, "", "eFacturas"))

        Using Closer As New DialogCloser()
            Call New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(Divisas, 1, 0)
            Assert.Contains("xEBC110014", Closer.Windows)
            Assert.Contains("eCurrency", Closer.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub An_option_type_that_nothing_answers_keeps_its_message()
        Dim Refused As NotSupportedException = Assert.Throws(Of NotSupportedException)(Function() New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(InstalledOption("SUBSET", "", "&USR &PASS 7"), 1, 0))
        Assert.Equal("Las opciones de tipo SUBSET no se ejecutan desde esta versión del programa.", Refused.Message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandIn.Dispose()
        Directory.Delete(Folder, True)
    End Sub

End Class
