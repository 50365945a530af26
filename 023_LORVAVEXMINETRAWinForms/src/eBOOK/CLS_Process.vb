' Runs the action attached to an eBook button and opens the form that configures such actions.
' ExecuteProcess branches on the button's process type. Internal Minetra elements go to a
' CLS_eBookElement. For subsets, reports, procedures and task lists, each caller parameter is
' first written as a session variable under the current session id, and that id is passed on.
' Executables get an argument string built from the global user's login and password plus caller
' parameters, and run synchronously in their own folder. OpenOptionProcesses wraps a program,
' section and element id in a CLS_ButtonInfo and shows ProcessInfoForm for it.
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA

Namespace eBook
Public Class CLS_Process
    ''' <summary>
    ''' ProcessInfo selects what runs: ProcessType picks internal element or executable,
    ''' MinetraOptionType picks the element kind, and OptionTypeId is its identifier.
    ''' ParameterValues maps placeholder names to values. The same hashtable either becomes session
    ''' variables, is passed straight through, or is substituted textually into argument strings,
    ''' depending on the branch. Unknown process or element types fall through to empty Case Else
    ''' blocks and do nothing.
    ''' </summary>
    Public Function ExecuteProcess(ProcessInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo, ParameterValues As Hashtable) As Boolean
        Dim lsAux As String
        Dim liCount As Integer
        Dim strArray() As String
        Dim oProcess As Process
        Dim oStartInfo As ProcessStartInfo

        ' A missing button description is the only case that raises an exception here; every other
        ' unmatched case silently does nothing.
        If Not ProcessInfo Is Nothing Then
            Select Case ProcessInfo.ProcessType
                Case CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.ElementoDeMinetra
                    Dim xIndice As Integer
                    Dim xRes As New CLS_eBookElement
                    Select Case ProcessInfo.MinetraOptionType
                        ' All session-based element branches share one shape: obtain the session
                        ' id, publish every parameter as a session variable, then hand the element
                        ' id and session id to the matching CLS_eBookElement method.
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Subconjunto
                            Dim lCurSession As Integer = 0
                            Dim vars As New CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS()
                            lCurSession = vars.getSessionId()
                            If Not ParameterValues Is Nothing Then
                                If ParameterValues.Count > 0 Then
                                    For xIndice = 0 To ParameterValues.Count - 1
                                        ' The variable name is formatted from a fixed pattern, a
                                        ' branch-specific prefix and the parameter key, so each
                                        ' kind of element gets its own namespace of session
                                        ' variables. Each value is converted with CType to String.
                                        vars.putVar(String.Format(StringTable.a(-680720785), StringTable.a(-680585381), ParameterValues.Keys(xIndice)), CType(ParameterValues.Item(ParameterValues.Keys(xIndice)), String))
                                    Next xIndice
                                End If
                            End If
                            xRes.ExecuteSubSet(CType(ProcessInfo.OptionTypeId, Integer), lCurSession, False)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Reporte
                            Dim lCurSession As Integer = 0
                            Dim vars As New CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS()
                            lCurSession = vars.getSessionId()
                            If Not ParameterValues Is Nothing Then
                                If ParameterValues.Count > 0 Then
                                    For xIndice = 0 To ParameterValues.Count - 1
                                        vars.putVar(String.Format(StringTable.a(-680594533), StringTable.a(-680720803), ParameterValues.Keys(xIndice)), CType(ParameterValues.Item(ParameterValues.Keys(xIndice)), String))
                                    Next xIndice
                                End If
                            End If
                            ' Build the report's parameter text by replacing the user placeholders
                            ' for login, password and name with the global user's values. Caller
                            ' parameters are then substituted into it.
                            lsAux = ProcessInfo.MinetraParameters.Trim()
                            lsAux = lsAux.Replace(StringTable.a(-680611919), [GLOBAL].gUsuario.Login)
                            lsAux = lsAux.Replace(StringTable.a(-680611932), [GLOBAL].gUsuario.Password)
                            lsAux = lsAux.Replace(StringTable.a(-680720820), [GLOBAL].gUsuario.Nombre)
                            ' The text is read as "name=value;name=value". Both sides of every "="
                            ' are checked as keys, so a left-hand name that matches a key is
                            ' replaced as well as a value.
                            Dim paramvals() As String = lsAux.Trim.Split(New Char() {";"c})
                            For Each pk As String In paramvals
                                Dim varp() As String = Nothing
                                varp = pk.Trim.Split(New Char() {"="c})
                                If Not varp Is Nothing AndAlso varp.Count > 0 Then
                                    For Each key As String In varp
                                        If Not String.IsNullOrEmpty(key) AndAlso Not ParameterValues Is Nothing AndAlso ParameterValues.ContainsKey(key) Then
                                            ' String.Replace acts on every occurrence and on
                                            ' substrings too. With "Id=@I;Ref=@ID" and key "@I"
                                            ' mapped to " 7 ", the text becomes "Id=7;Ref=7D",
                                            ' because the value is trimmed first.
                                            lsAux = lsAux.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                            key.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                        End If
                                    Next
                                End If
                            Next
                            xRes.ExecuteReport(CType(ProcessInfo.OptionTypeId, Integer), lCurSession)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                            ' Books and views receive the caller's hashtable as is, with no
                            ' session variables written.
                            xRes.ExecuteBook(CType(ProcessInfo.OptionTypeId, Integer), ParameterValues)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Vista
                            xRes.ExecuteView(CType(ProcessInfo.OptionTypeId, Integer), ParameterValues)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.CuboDeDatos
                            ' Data cubes are opened by id alone; ParameterValues is not consulted.
                            xRes.ExecuteCube(CType(ProcessInfo.OptionTypeId, Integer))
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Integrador
                            ' The integrator takes one integer. After the loop it holds the last
                            ' value enumerated, converted implicitly to Integer. Hashtable
                            ' enumeration order is not defined, so with several entries it is not
                            ' predictable which value wins.
                            Dim lIndice As Integer = 0
                            For Each clave As String In ParameterValues.Keys
                                lIndice = ParameterValues.Item(clave)
                            Next
                            xRes.ExecuteIntegrador(CType(ProcessInfo.OptionTypeId, Integer), lIndice)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Procedimiento
                            Dim lCurSession As Integer = 0
                            Dim vars As New CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS()
                            lCurSession = vars.getSessionId()
                            If Not ParameterValues Is Nothing Then
                                If ParameterValues.Count > 0 Then
                                    For xIndice = 0 To ParameterValues.Count - 1
                                        vars.putVar(String.Format(StringTable.a(-680594533), StringTable.a(-680720845), ParameterValues.Keys(xIndice)), CType(ParameterValues.Item(ParameterValues.Keys(xIndice)), String))
                                    Next xIndice
                                End If
                            End If
                            ' Procedures wrap MinetraParameters in a format string before
                            ' substitution. Only login and password are replaced, not the user
                            ' name.
                            Dim lsText As String = String.Format(StringTable.a(-680632943), ProcessInfo.MinetraParameters)
                            lsText = lsText.Replace(StringTable.a(-680611919), [GLOBAL].gUsuario.Login)
                            lsText = lsText.Replace(StringTable.a(-680611932), [GLOBAL].gUsuario.Password)
                            Dim paramvals() As String = lsText.Trim.Split(New Char() {";"c})
                            For Each pk As String In paramvals
                                Dim varp() As String = Nothing
                                varp = pk.Trim.Split(New Char() {"="c})
                                If Not varp Is Nothing AndAlso varp.Count > 0 Then
                                    For Each key As String In varp
                                        If Not String.IsNullOrEmpty(key) AndAlso Not ParameterValues Is Nothing AndAlso ParameterValues.ContainsKey(key) Then
                                            lsText = lsText.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                            key.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                        End If
                                    Next
                                End If
                            Next

                            ' The procedure receives only its id and the session id, so the
                            ' session variables written above are its input channel.
                            xRes.ExecuteProcedure(CType(ProcessInfo.OptionTypeId, Integer), lCurSession)
                        Case CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ListaDeTareas
                            Dim lCurSession As Integer = 0
                            Dim vars As New CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS()
                            lCurSession = vars.getSessionId()
                            If Not ParameterValues Is Nothing Then
                                If ParameterValues.Count > 0 Then
                                    For xIndice = 0 To ParameterValues.Count - 1
                                        vars.putVar(String.Format(StringTable.a(-680594533), StringTable.a(-680720857), ParameterValues.Keys(xIndice)), CType(ParameterValues.Item(ParameterValues.Keys(xIndice)), String))
                                    Next xIndice
                                End If
                            End If
                            ' Same substitution pattern as the procedure branch, using the
                            ' task-list prefix for session variables.
                            Dim lsText As String = String.Format(StringTable.a(-680632943), ProcessInfo.MinetraParameters)
                            lsText = lsText.Replace(StringTable.a(-680611919), [GLOBAL].gUsuario.Login)
                            lsText = lsText.Replace(StringTable.a(-680611932), [GLOBAL].gUsuario.Password)
                            Dim paramvals() As String = lsText.Trim.Split(New Char() {";"c})
                            For Each pk As String In paramvals
                                Dim varp() As String = Nothing
                                varp = pk.Trim.Split(New Char() {"="c})
                                If Not varp Is Nothing AndAlso varp.Count > 0 Then
                                    For Each key As String In varp
                                        If Not String.IsNullOrEmpty(key) AndAlso Not ParameterValues Is Nothing AndAlso ParameterValues.ContainsKey(key) Then
                                            lsText = lsText.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                            key.Replace(key, ParameterValues.Item(key).ToString.Trim)
                                        End If
                                    Next
                                End If
                            Next

                            ' Task lists are executed with the session id after their parameters
                            ' have been published to the session.
                            xRes.ExecuteTaskList(CType(ProcessInfo.OptionTypeId, Integer), lCurSession)
                        Case Else

                    End Select

                Case CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Exe
                    ' The command line starts from ExeParameters with the user login and password
                    ' placeholders replaced.
                    lsAux = ProcessInfo.ExeParameters.Trim
                    'Iterar en los parámetros a reemplazar
                    lsAux = lsAux.Replace(StringTable.a(-680611919), [GLOBAL].gUsuario.Login)
                    lsAux = lsAux.Replace(StringTable.a(-680611932), [GLOBAL].gUsuario.Password)
                    If Not ParameterValues Is Nothing Then
                        If ParameterValues.Count > 0 Then
                            ' Placeholders are found by splitting on single spaces, so a key must
                            ' appear as a whole space-delimited token to be recognised. For
                            ' example, "/x KEYA" with KEYA mapped to " 5 " becomes "/x 5".
                            Dim paramkeys() As String = lsAux.Split(New Char() {" "c})
                            For Each pk As String In paramkeys
                                If Not String.IsNullOrEmpty(pk) Then
                                    If ParameterValues.ContainsKey(pk) Then
                                        lsAux = lsAux.Replace(pk, ParameterValues.Item(pk).ToString.Trim)

                                    End If
                                End If
                            Next
                        End If
                    End If
                    If Not ParameterValues Is Nothing Then
                        ' When the parameters carry this key, its value is taken as a session id.
                        ' The command line is then rebuilt around that session instead of using
                        ' the substituted text.
                        If ParameterValues.ContainsKey(StringTable.a(-680727718)) Then

                            Dim lSessId As Integer = CInt(ParameterValues.Item(StringTable.a(-680727718)))
                            ' This session object is bound to the given id rather than the current
                            ' one, and every parameter is stored in it, including the session id
                            ' entry itself.
                            Dim oses As New CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS(CStr(lSessId))
                            If Not ParameterValues Is Nothing Then
                                If ParameterValues.Count > 0 Then
                                    For liCount = 0 To ParameterValues.Count - 1
                                        oses.putVar(String.Format(StringTable.a(-680594533), StringTable.a(-680720796), ParameterValues.Keys(liCount)), CStr(ParameterValues.Item(ParameterValues.Keys(liCount))))
                                    Next
                                End If
                            End If
                            ' The tokens come from the raw ExeParameters, not the substituted
                            ' text, and the third one (index 2) is used, so at least three
                            ' space-separated tokens are required. The final argument string joins
                            ' login, password, that token and the session id with the same
                            ' separator.
                            strArray = ProcessInfo.ExeParameters.Split(New Char() {" "c})
                            lsAux = [GLOBAL].gUsuario.Login & StringTable.a(-680625820) & [GLOBAL].gUsuario.Password & StringTable.a(-680625820) & strArray(2).ToString.Trim() & StringTable.a(-680625820) & lSessId
                        End If
                    End If

                    oStartInfo = New ProcessStartInfo(ProcessInfo.ExeFullPath, lsAux)
                    ' InStrRev returns a 1-based position, so the substring keeps everything up to
                    ' and including the last separator. If it sits at position 7, the first 7
                    ' characters remain. If it is absent, InStrRev gives 0 and the working
                    ' directory becomes an empty string.
                    Dim path As String = ProcessInfo.ExeFullPath.Substring(0, InStrRev(ProcessInfo.ExeFullPath, StringTable.a(-680613848)))
                    oStartInfo.WorkingDirectory = path
                    ' Create your Process  
                    oProcess = New Process()

                    oProcess.StartInfo = oStartInfo
                    ' WaitForExit blocks the calling thread until the executable ends, so
                    ' ExecuteProcess only returns after the external program has finished.
                    oProcess.Start()

                    ' Wait for Process to Finish  
                    oProcess.WaitForExit()
                    oProcess.Dispose()
                Case Else

            End Select
        Else
            Throw New Exception(StringTable.a(-680720876))
        End If
    End Function

    ''' <summary>
    ''' ElementId identifies the stored configuration to show. MdiContainer decides whether the form
    ''' opens as a non-modal MDI child or as a modal dialog owned by ParentForm.
    ''' </summary>
    Public Sub OpenOptionProcesses(ProgramName As String, SectionName As String, ElementId As Integer, ParentForm As Form, MdiContainer As Form, ShowGeneralInfoGroup As Boolean)
        Dim processInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
        Dim myForm As ProcessInfoForm
        processInfo.ProgramName = ProgramName
        processInfo.ProgramSectionName = SectionName
        processInfo.IdConfiguracion = ElementId
        Try
            ' Zero or negative ids show an information message instead of opening the form.
            If ElementId > 0 Then
                Dim frm As New ProcessInfoForm With {.ProcessInfo = processInfo, .ShowGeneralInfoGroup = ShowGeneralInfoGroup}
                myForm = frm
                ' As an MDI child the form stays open after this method returns, so it is not
                ' disposed here and its lifetime belongs to the container.
                If Not MdiContainer Is Nothing Then
                    myForm.MdiParent = MdiContainer
                    myForm.Show()
                Else
                    ' ShowDialog blocks until the user closes the form, after which it is disposed
                    ' immediately.
                    myForm.ShowDialog(ParentForm)
                    myForm.Dispose()
                End If
                myForm = Nothing

            Else
                MessageBox.Show(StringTable.a(-680719919), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

            ' Any failure while creating or showing the form is reported as a message with the
            ' exception text, not rethrown to the caller.
            MessageBox.Show(String.Format(StringTable.a(-680719941), ex.Message))

        End Try

    End Sub
End Class
End Namespace
