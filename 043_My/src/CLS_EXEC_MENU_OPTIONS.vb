Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

''' <summary>
''' Runs a menu option of the main window. An option of type EXE starts its program with the
''' option's parameters, where &amp;USR and &amp;PASS stand for the signed-in user's login and password
''' (satellites are started as "program login password OPTION [parameters]"). The program is looked
''' for in the working path of the option type, or beside this program when the type has none.
''' </summary>
Public Class CLS_EXEC_MENU_OPTIONS

    Private Const OPTIONTYPE_EXE As String = "EXE"
    Private Const USER_TOKEN As String = "&USR"
    Private Const PASSWORD_TOKEN As String = "&PASS"

    ''' <summary>
    ''' The window the option was chosen in.
    ''' </summary>
    Public Property ParentForm As Form

    ''' <summary>
    ''' Runs the option and gives back the started process. SystemId is the menu system (1, the
    ''' main menu) and SessionId the eBook session the option runs in (0, none).
    ''' </summary>
    Public Function ExecuteOptionMenu(ByVal OptionInfo As CLS_MenuOptionInfo, ByVal SystemId As Integer, ByVal SessionId As Integer) As Process
        If OptionInfo Is Nothing Then
            Throw New ArgumentNullException("OptionInfo")
        End If

        Dim optionType As CLS_OptionTypeInfo = New CLS_OptionType().GetEntityObject(OptionInfo.ItemType)
        If optionType Is Nothing OrElse optionType.Id <= 0 Then
            Throw New Exception(String.Format("La opción {0} no tiene un tipo de opción válido.", OptionInfo.ShortDescription))
        End If
        If Not String.Equals(optionType.OptionType.Trim(), OPTIONTYPE_EXE, StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException(String.Format("Las opciones de tipo {0} no se ejecutan desde esta versión del programa.", optionType.OptionType.Trim()))
        End If

        Dim workingPath As String = optionType.Path
        If String.IsNullOrWhiteSpace(workingPath) Then
            workingPath = Application.StartupPath
        End If
        Dim programFile As String = OptionInfo.FileFullPath.Trim()
        If Not Path.IsPathRooted(programFile) Then
            programFile = Path.Combine(workingPath, programFile)
        End If
        If Not File.Exists(programFile) Then
            Throw New FileNotFoundException(String.Format("No se encontró el programa de la opción: {0}", programFile), programFile)
        End If

        Dim arguments As String = If(OptionInfo.Parameters, String.Empty).Trim()
        arguments = arguments.Replace(USER_TOKEN, [GLOBAL].gUsuario.Login)
        arguments = arguments.Replace(PASSWORD_TOKEN, [GLOBAL].gUsuario.Password)

        Dim startInfo As New ProcessStartInfo(programFile, arguments)
        startInfo.WorkingDirectory = Path.GetDirectoryName(programFile)
        startInfo.UseShellExecute = False
        Return Process.Start(startInfo)
    End Function

End Class
