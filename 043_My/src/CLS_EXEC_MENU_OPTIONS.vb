Imports System.IO
Imports System.Reflection
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBOOK

''' <summary>
''' Runs a menu option of the main window by its option type. In the option's parameters &amp;USR
''' and &amp;PASS stand for the signed-in user's login and password.
''' - EXE starts its program with the parameters (satellites are started as "program login
'''   password OPTION [parameters]").
''' - DLL loads the library and calls ExecuteOption(Id, Args, Path) of its class CLS_Execute with
'''   the option's id, the parameters and the library's folder, as the add-on host does
'''   ("SATProcessWinForm.dll &amp;USR &amp;PASS code").
''' - custom runs the key that the parameters hold through the menu-option dispatcher of the
'''   assembly the option names (its BaseMenuOptions class), as a program's own main window does.
''' - BOOK, REPORTE, LISTA and DASHBOARD open the book's window, the report, the task list or the
'''   dashboard whose id ends the parameters ("Instruction=id", "id" or "&amp;USR &amp;PASS id").
''' The program or assembly is looked for in the working path of the option type, or beside this
''' program when the type has none.
''' </summary>
Public Class CLS_EXEC_MENU_OPTIONS

    Private Const OPTIONTYPE_EXE As String = "EXE"
    Private Const OPTIONTYPE_DLL As String = "DLL"
    Private Const OPTIONTYPE_CUSTOM As String = "CUSTOM"
    Private Const OPTIONTYPE_BOOK As String = "BOOK"
    Private Const OPTIONTYPE_REPORT As String = "REPORTE"
    Private Const OPTIONTYPE_TASKLIST As String = "LISTA"
    Private Const OPTIONTYPE_DASHBOARD As String = "DASHBOARD"
    Private Const USER_TOKEN As String = "&USR"
    Private Const PASSWORD_TOKEN As String = "&PASS"

    ''' <summary>
    ''' The window the option was chosen in.
    ''' </summary>
    Public Property ParentForm As Form

    ''' <summary>
    ''' Runs the option and gives back the started process (EXE; Nothing for the other types).
    ''' SystemId is the menu system (1, the main menu) and SessionId the eBook session the option
    ''' runs in (0, none).
    ''' </summary>
    Public Function ExecuteOptionMenu(ByVal OptionInfo As CLS_MenuOptionInfo, ByVal SystemId As Integer, ByVal SessionId As Integer) As Process
        If OptionInfo Is Nothing Then
            Throw New ArgumentNullException("OptionInfo")
        End If

        Dim optionType As CLS_OptionTypeInfo = New CLS_OptionType().GetEntityObject(OptionInfo.ItemType)
        If optionType Is Nothing OrElse optionType.Id <= 0 Then
            Throw New Exception(String.Format("La opción {0} no tiene un tipo de opción válido.", OptionInfo.ShortDescription))
        End If

        Dim arguments As String = If(OptionInfo.Parameters, String.Empty).Trim()
        arguments = arguments.Replace(USER_TOKEN, [GLOBAL].gUsuario.Login)
        arguments = arguments.Replace(PASSWORD_TOKEN, [GLOBAL].gUsuario.Password)

        Select Case optionType.OptionType.Trim().ToUpper()
            Case OPTIONTYPE_EXE
                Dim programFile As String = OptionFile(OptionInfo, optionType)
                Dim startInfo As New ProcessStartInfo(programFile, arguments)
                startInfo.WorkingDirectory = Path.GetDirectoryName(programFile)
                startInfo.UseShellExecute = False
                Return Process.Start(startInfo)
            Case OPTIONTYPE_DLL
                ExecuteLibraryOption(OptionInfo, OptionFile(OptionInfo, optionType), arguments)
            Case OPTIONTYPE_CUSTOM
                Dim keyAndParameters() As String = arguments.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                BaseMenuOptions.Perform(Assembly.LoadFrom(OptionFile(OptionInfo, optionType)), keyAndParameters(0), ParentForm, keyAndParameters.Skip(1).ToArray())
            Case OPTIONTYPE_BOOK
                Call New CLS_eBookElement().ExecuteBook(ElementId(arguments), Nothing)
            Case OPTIONTYPE_REPORT
                Call New CLS_eBookElement().ExecuteReport(ElementId(arguments), SessionId)
            Case OPTIONTYPE_TASKLIST
                Call New CLS_eBookElement().ExecuteTaskList(ElementId(arguments), SessionId)
            Case OPTIONTYPE_DASHBOARD
                Call New CLS_DashboardReal With {.MdiParent = ParentForm}.PerformDashboard(ElementId(arguments), SessionId)
            Case Else
                Throw New NotSupportedException(String.Format("Las opciones de tipo {0} no se ejecutan desde esta versión del programa.", optionType.OptionType.Trim()))
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The option's file in the working path of its type, or beside this program when the type has
    ''' none; an assembly named without its extension (custom options) is its .dll or .exe.
    ''' </summary>
    Private Function OptionFile(ByVal OptionInfo As CLS_MenuOptionInfo, ByVal OptionType As CLS_OptionTypeInfo) As String
        Dim workingPath As String = OptionType.Path
        If String.IsNullOrWhiteSpace(workingPath) Then
            workingPath = Application.StartupPath
        End If
        Dim programFile As String = OptionInfo.FileFullPath.Trim()
        If Not Path.IsPathRooted(programFile) Then
            programFile = Path.Combine(workingPath, programFile)
        End If
        Dim foundFile As String = {programFile, programFile & ".dll", programFile & ".exe"}.FirstOrDefault(AddressOf File.Exists)
        If foundFile Is Nothing Then
            Throw New FileNotFoundException(String.Format("No se encontró el programa de la opción: {0}", programFile), programFile)
        End If
        Return foundFile
    End Function

    ''' <summary>
    ''' Calls CLS_Execute.ExecuteOption of the library, which signs the user in and runs the option;
    ''' it answers 0 when the sign-in or the option fails.
    ''' </summary>
    Private Sub ExecuteLibraryOption(ByVal OptionInfo As CLS_MenuOptionInfo, ByVal LibraryFile As String, ByVal Arguments As String)
        Dim executeType As Type = Assembly.LoadFrom(LibraryFile).GetTypes().FirstOrDefault(Function(t) t.Name = "CLS_Execute")
        Dim executeOption As MethodInfo = If(executeType Is Nothing, Nothing, executeType.GetMethod("ExecuteOption", {GetType(String), GetType(String), GetType(String)}))
        If executeOption Is Nothing Then
            Throw New Exception(String.Format("{0} no tiene la función CLS_Execute.ExecuteOption(Id, Args, Path).", Path.GetFileName(LibraryFile)))
        End If
        Dim result As Object = executeOption.Invoke(Activator.CreateInstance(executeType), New Object() {OptionInfo.Id.ToString(), Arguments, Path.GetDirectoryName(LibraryFile)})
        If Object.Equals(result, 0) Then
            Throw New Exception(String.Format("La opción {0} no se pudo ejecutar.", OptionInfo.ShortDescription))
        End If
    End Sub

    ''' <summary>
    ''' The id of the element an option opens: the number that ends its parameters.
    ''' </summary>
    Private Shared Function ElementId(ByVal Arguments As String) As Integer
        Return CInt(Arguments.Split(" "c, "="c).Last())
    End Function

End Class
