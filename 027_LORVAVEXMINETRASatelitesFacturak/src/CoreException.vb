' Logs errors to the database and moves the files of a failed operation into error folders.
' Constructing the exception writes its message and source as a row in Satelite_ErrorHandler
' through CONFIG.SystemConnectionString. The shared methods build source paths from
' gSystemConfig.InputDirectory, a date-stamped folder name and the operation's FolioSerie or file
' name. They then delete any same-named file at the target and move the file set into "Errores" or
' "Errores Pagos". Another shared method sends an HTML error notice to the admin addresses. Every
' method wraps its work in an empty Catch, so callers never learn whether logging, moving or
' mailing succeeded.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

''' <summary>
''' Creating an instance has a side effect: each constructor writes a database log row before the
''' caller can throw the exception.
''' </summary>
Public Class CoreException
    Inherits Exception

#Region "Properties"
    ''' <summary>
    ''' Holds the origin text that is logged next to the message. The one-argument constructor sets
    ''' it to an empty string, so the escape call and the insert still receive a string.
    ''' </summary>
    Private msource As String
#End Region

#Region "Constructor"
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
        msource = String.Empty
        ' Logging runs after MyBase.New, so Me.Message already holds the text that gets escaped
        ' and inserted.
        CoreException_ManejoErrores()
    End Sub

    Public Sub New(ByVal Message As String, ByVal Source As String)
        MyBase.New(Message)
        msource = Source
        CoreException_ManejoErrores()
    End Sub
#End Region

#Region "Manejo de Errores en BD"
    ''' <summary>
    ''' Builds one INSERT from formatted text. The timestamp is assembled from two Format calls,
    ''' "dd/MM/yyyy" and "HH:mm:ss", joined by a space into a single quoted value.
    ''' </summary>
    Private Sub CoreException_ManejoErrores()
        Try
            ' Both values pass through Funciones.sqlEscape because they are placed inside
            ' single-quoted literals in the statement text.
            Dim securedMessage As String = Funciones.sqlEscape(Me.Message)
            Dim securedSource As String = Funciones.sqlEscape(msource)
            Dim sqlStr As String = "Insert Into Satelite_ErrorHandler(EH_Fecha, EH_Mensaje, EH_Origen) "
            sqlStr = sqlStr + String.Format("Values('{0} {1}','{2}','{3}')", Format(Now.Date, "dd/MM/yyyy"), Format(Now, "HH:mm:ss"), securedMessage, securedSource)

            ' The Using blocks dispose the command and the connection even when Open or
            ' ExecuteNonQuery throws; the empty Catch then swallows the failure.
            Using Connection As New SqlClient.SqlConnection(CONFIG.SystemConnectionString)
                Using cmd As New SqlClient.SqlCommand(sqlStr, Connection)
                    Connection.Open()
                    cmd.ExecuteNonQuery()
                    Connection.Close()
                End Using
            End Using
        Catch

        End Try
    End Sub
#End Region

#Region "Manejo de Errores en Archivos (Facturacion)"

    Public Shared Sub CoreException_ManejoErrores(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal p_message As String)

    End Sub

    ''' <summary>
    ''' Moves one operation's processed files from the current day's folder under InputDirectory
    ''' into the error area. For Veldavik_To_Facturak that is the single TXT file; for other
    ''' processes it is the matching .ws.xml and .ent pair.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosProcesados_AError(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo)
        Try
            'Creacion de directorio para guardado de archivos
            Dim proccessedRootDirectoryPathError As String
            Dim proccessedDirectoryPathError As String
            Dim fileName As String
            ' The folder name is rebuilt from Now, so it only matches a folder created on the
            ' same day, and for Veldavik_To_Facturak within the same minute. The time uses ";"
            ' because ":" is not allowed in Windows paths.
            Dim actualProccessedRootDirectoryPath As String =
                If(gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                   String.Format("{0}\{1}_el_{2}_{3}\",
                    Funciones.mod_path_(gSystemConfig.InputDirectory),
                    Format(Now, "dd-MM-yyyy"),
                    Format(Now, "dd-MM-yyyy HH;mm"),
                    SQLOperationInfo.FolioSerie
                    ),
                    String.Format("{0}\{1}_el_{2}\",
                    Funciones.mod_path_(gSystemConfig.InputDirectory),
                    Format(Now, "dd-MM-yyyy"),
                    SQLOperationInfo.FolioSerie
                ))

            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                ' For Veldavik_To_Facturak each failure gets its own folder under Errores,
                ' named by minute and FolioSerie. Every other process shares one flat Errores
                ' folder.
                proccessedRootDirectoryPathError = String.Format("{0}\Errores\{1}_el_{2}\",
                    Funciones.mod_path_(gSystemConfig.InputDirectory),
                    Format(Now, "dd-MM-yyyy HH;mm"),
                    SQLOperationInfo.FolioSerie)
            Else
                proccessedRootDirectoryPathError = Funciones.mod_path_(gSystemConfig.InputDirectory) + "Errores\"
            End If

            proccessedDirectoryPathError = proccessedRootDirectoryPathError
            ' File.Move does not create missing folders, so the target directory must exist before
            ' any move below.
            If Not IO.Directory.Exists(proccessedDirectoryPathError) Then IO.Directory.CreateDirectory(proccessedDirectoryPathError)

            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                fileName = SQLOperationInfo.FacturakFileNameTXT
                ' An existing file with the same name is deleted first, because File.Move throws
                ' when the destination already exists.
                If IO.File.Exists(String.Format("{0}{1}", Funciones.mod_path_(proccessedDirectoryPathError), fileName)) Then IO.File.Delete(String.Format("{0}{1}", Funciones.mod_path_(proccessedDirectoryPathError), fileName))
                IO.File.Move(actualProccessedRootDirectoryPath + fileName, String.Format("{0}{1}", Funciones.mod_path_(proccessedDirectoryPathError), fileName))
            Else
                fileName = SQLOperationInfo.FacturakFileNameTXT
                ' Mid from position 1 for Length-4 characters drops a four-character extension, so
                ' "F001.txt" becomes "F001", which is then re-suffixed. Names shorter than four
                ' characters give Mid a negative length, which throws, and the empty Catch absorbs
                ' it.
                fileName = Mid(fileName, 1, (fileName.Length - 4))
                If IO.File.Exists(proccessedDirectoryPathError + fileName & ".ws.xml") Then IO.File.Delete(proccessedDirectoryPathError + fileName & ".ws.xml")
                If IO.File.Exists(proccessedDirectoryPathError + fileName & ".ent") Then IO.File.Delete(proccessedDirectoryPathError + fileName & ".ent")
                ' The .ws.xml file moves first; if that move throws, the .ent move never runs and
                ' is left in the source folder.
                IO.File.Move(actualProccessedRootDirectoryPath + fileName & ".ws.xml", proccessedDirectoryPathError + fileName & ".ws.xml")
                IO.File.Move(actualProccessedRootDirectoryPath + fileName & ".ent", proccessedDirectoryPathError + fileName & ".ent")
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Payment counterpart of the method above: it moves only the .ent file from the day's folder
    ''' carrying the "PAGOS" suffix into "Errores Pagos".
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosProcesados_AErrorPago(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo)
        Try
            'Creacion de directorio para guardado de archivos
            Dim proccessedRootDirectoryPathError As String
            Dim proccessedDirectoryPathError As String
            Dim fileName As String
            Dim actualProccessedRootDirectoryPath As String = String.Format("{0}\{1}_el_{2}\",
                Funciones.mod_path_(gSystemConfig.InputDirectory),
                Format(Now, "dd-MM-yyyy"),
                "PAGOS\")

            proccessedRootDirectoryPathError = Funciones.mod_path_(gSystemConfig.InputDirectory) + "Errores Pagos\"

            proccessedDirectoryPathError = proccessedRootDirectoryPathError
            If Not IO.Directory.Exists(proccessedDirectoryPathError) Then IO.Directory.CreateDirectory(proccessedDirectoryPathError)

            fileName = SQLOperationInfo.FacturakFileNameTXT
            ' Strips the last four characters as in the method above, so the TXT name yields the
            ' base name for the ".ent" file.
            fileName = Mid(fileName, 1, (fileName.Length - 4))
            If IO.File.Exists(proccessedDirectoryPathError + fileName + ".ent") Then IO.File.Delete(proccessedDirectoryPathError + fileName + ".ent")
            IO.File.Move(actualProccessedRootDirectoryPath + fileName + ".ent", proccessedDirectoryPathError + fileName + ".ent")

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Moves every file of a failed import to "Errores", taking them from whichever of two folders
    ''' holds them.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AError(ByVal p_fileNameTxt As String, ByVal p_ProcessedPath As String)
        Try
            Dim ProcessedFilesPath As String = Funciones.mod_path_(p_ProcessedPath)
            Dim sourceDirectoryRoot As String = Funciones.mod_path_(gSystemConfig.InputDirectory)
            Dim fileName As String = p_fileNameTxt
            fileName = Mid(fileName, 1, (fileName.Length - 4))
            Dim sourceProcessDirectory As String = String.Empty
            ' The input root is chosen if any of .ws.xml, .ent or .xml exists there; otherwise the
            ' processed path is chosen if a .txt or .ent exists. If neither matches,
            ' sourceProcessDirectory stays empty and the checks below look for the bare file
            ' names.
            If IO.File.Exists(sourceDirectoryRoot + fileName + ".ws.xml") OrElse IO.File.Exists(sourceDirectoryRoot + fileName + ".ent") OrElse IO.File.Exists(sourceDirectoryRoot + fileName + ".xml") Then
                sourceProcessDirectory = sourceDirectoryRoot
            Else
                If IO.File.Exists(String.Format("{0}{1}.txt", ProcessedFilesPath, fileName)) OrElse IO.File.Exists(ProcessedFilesPath + fileName + ".ent") Then sourceProcessDirectory = ProcessedFilesPath
            End If

            Dim targetProcessDirectory As String = Funciones.mod_path_(gSystemConfig.InputDirectory) + "Errores\"
            If Not IO.Directory.Exists(targetProcessDirectory) Then IO.Directory.CreateDirectory(targetProcessDirectory)

            ' All five extensions are cleared at the target first, so none of the guarded moves
            ' below can collide with a leftover file.
            If IO.File.Exists(targetProcessDirectory + fileName + ".ws.xml") Then IO.File.Delete(targetProcessDirectory + fileName + ".ws.xml")
            If IO.File.Exists(targetProcessDirectory + fileName + ".ent") Then IO.File.Delete(targetProcessDirectory + fileName + ".ent")
            If IO.File.Exists(targetProcessDirectory + fileName + ".xml") Then IO.File.Delete(targetProcessDirectory + fileName + ".xml")
            If IO.File.Exists(targetProcessDirectory + fileName + ".pago") Then IO.File.Delete(targetProcessDirectory + fileName + ".pago")
            If IO.File.Exists(targetProcessDirectory + fileName + ".cancelar") Then IO.File.Delete(targetProcessDirectory + fileName + ".cancelar")

            ' Each move is guarded by Exists, so missing extensions are skipped without aborting
            ' the rest, unlike the unguarded moves in the processed-file methods. The .txt file
            ' used to pick the folder is not moved.
            If IO.File.Exists(sourceProcessDirectory + fileName + ".ws.xml") Then IO.File.Move(sourceProcessDirectory + fileName + ".ws.xml", targetProcessDirectory + fileName + ".ws.xml")
            If IO.File.Exists(sourceProcessDirectory + fileName + ".ent") Then IO.File.Move(sourceProcessDirectory + fileName + ".ent", targetProcessDirectory + fileName + ".ent")
            If IO.File.Exists(sourceProcessDirectory + fileName + ".xml") Then IO.File.Move(sourceProcessDirectory + fileName + ".xml", targetProcessDirectory + fileName + ".xml")
            If IO.File.Exists(sourceProcessDirectory + fileName + ".pago") Then IO.File.Move(sourceProcessDirectory + fileName + ".pago", targetProcessDirectory + fileName + ".pago")
            If IO.File.Exists(sourceProcessDirectory + fileName + ".cancelar") Then IO.File.Move(sourceProcessDirectory + fileName + ".cancelar", targetProcessDirectory + fileName + ".cancelar")

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Payment counterpart: looks for the .ent file in the input root first, then in the processed
    ''' path, and moves only that file to "Errores Pagos".
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AErrorPago(ByVal p_fileNameTxt As String, ByVal p_ProcessedPath As String)
        Try
            Dim ProcessedFilesPath As String = Funciones.mod_path_(p_ProcessedPath)
            Dim sourceDirectoryRoot As String = Funciones.mod_path_(gSystemConfig.InputDirectory)
            Dim fileName As String = p_fileNameTxt
            fileName = Mid(fileName, 1, (fileName.Length - 4))

            Dim sourceProcessDirectory As String = String.Empty
            If IO.File.Exists(sourceDirectoryRoot + fileName + ".ent") Then
                sourceProcessDirectory = sourceDirectoryRoot
            Else
                If IO.File.Exists(String.Format("{0}{1}.ent", ProcessedFilesPath, fileName)) Then
                    sourceProcessDirectory = ProcessedFilesPath
                End If
            End If

            Dim targetProcessDirectory As String = Funciones.mod_path_(gSystemConfig.InputDirectory) + "Errores Pagos\"
            If Not IO.Directory.Exists(targetProcessDirectory) Then IO.Directory.CreateDirectory(targetProcessDirectory)

            If IO.File.Exists(targetProcessDirectory + fileName + ".ent") Then IO.File.Delete(targetProcessDirectory + fileName + ".ent")
            ' The Exists guard means nothing is moved when neither folder held the .ent file.
            If IO.File.Exists(sourceProcessDirectory + fileName + ".ent") Then IO.File.Move(sourceProcessDirectory + fileName + ".ent", targetProcessDirectory + fileName + ".ent")
        Catch
        End Try
    End Sub

#End Region

#Region "Enviar Email Error"

    ''' <summary>
    ''' Sends only when ErrorMailAdmon is not blank and AutomaticSendToMailFactura is True. Any
    ''' failure, including the configuration lookup, is swallowed.
    ''' </summary>
    Public Shared Sub CoreException_EnviarCorreoError(ByVal p_sourceError As String, ByVal p_ErrorMessage As String)
        Try

            If gSystemConfig.ErrorMailAdmon.Trim() <> String.Empty Then
                ' SMTP server, port, login, password and SSL setting all come from this one
                ' configuration object, which is loaded before the send flag is checked.
                Dim mailConfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                ' Recipients are separated by semicolons, so "a;b" gives two addresses. A trailing
                ' ";" leaves an empty entry in the array.
                Dim mailTo As String() = gSystemConfig.ErrorMailAdmon.Split(";"c)

                Dim bodyHTML As String = String.Format("<b>Error Proceso</b>{0}", "<br/>")
                bodyHTML = String.Format("{0}<b>Ha ocurrido un error en el proceso de {1}: </b>{2}", bodyHTML, CONFIG.ProjectName, "<br/>")
                bodyHTML = bodyHTML + "<b>Origen: </b>" + p_sourceError + "<br/>"
                ' An empty message is treated as a manually triggered error, and the body says so
                ' instead of showing error text.
                If p_ErrorMessage = String.Empty Then
                    bodyHTML += "<b>Error: </b>(El error fue disparado manualmente)"
                Else
                    ' For a real error, the message is appended raw after a line break, so any
                    ' HTML it contains becomes part of the body.
                    bodyHTML = String.Format("{0}<b>Error: </b>{1}", bodyHTML, "<br/>")
                    bodyHTML += p_ErrorMessage
                End If
                If gSystemConfig.AutomaticSendToMailFactura = True Then
                    ' The mail helper receives an attachment array, so an empty array is passed
                    ' when nothing is attached.
                    Dim attachment As String() = {}
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(mailConfig.SmtpServer, mailConfig.SmtpPort, mailConfig.SmtpLogin, mailConfig.SmtpPass, "notificaciones@correo.example", "Satelites de Facturak", mailTo, "Error Proceso Satelites de Facturak", bodyHTML, False, True, attachment, mailConfig.SmtpSSL)
                End If
            End If

        Catch

        End Try
    End Sub

#End Region
End Class
