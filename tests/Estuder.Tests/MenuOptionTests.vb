Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

''' <summary>
''' A menu option of the main window runs through CLS_EXEC_MENU_OPTIONS: its option type (EXEC02,
''' in the Estuder database of the stand-in) says how, the option says what.
''' </summary>
Public Class MenuOptionTests
    Implements IDisposable

    Private ReadOnly StandIn As New SqlServerStandIn()
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "estuder-menu-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        LORVAVEX.EVRERA.GLOBAL.CONFIG = StandIn.Config()
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New CLS_USUARIO() With {.Login = "ana", .Password = "secreta"}
    End Sub

    Private Function OptionOfType(ByVal OptionType As String, ByVal FileName As String) As CLS_MenuOptionInfo
        Dim TypeId As Integer = New CLS_OptionType().Save(New CLS_OptionTypeInfo() With {.OptionType = OptionType, .Path = Folder})
        Return New CLS_MenuOptionInfo() With {.ItemType = TypeId, .FileFullPath = FileName, .Parameters = "&USR &PASS OPC1", .ShortDescription = "Opción"}
    End Function

    <Fact>
    Public Sub An_EXE_option_starts_its_program_with_the_users_login_password_and_option()
        Dim Marker As String = Path.Combine(Folder, "args.txt")
        File.WriteAllText(Path.Combine(Folder, "satelite.sh"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & Marker & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(Folder, "satelite.sh") & """").WaitForExit()

        Dim Started As Process = New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(OptionOfType("EXE", "satelite.sh"), 1, 0)

        Assert.True(Started.WaitForExit(20000))
        Assert.Equal("ana secreta OPC1", File.ReadAllText(Marker).Trim())
    End Sub

    <Fact>
    Public Sub An_EXE_option_whose_program_is_not_in_the_types_folder_is_refused()
        Assert.Throws(Of FileNotFoundException)(Function() New CLS_EXEC_MENU_OPTIONS().ExecuteOptionMenu(OptionOfType("EXE", "no-existe.exe"), 1, 0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StandIn.Dispose()
        Directory.Delete(Folder, True)
    End Sub

End Class
