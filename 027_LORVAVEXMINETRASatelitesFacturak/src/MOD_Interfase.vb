Imports LORVAVEX.Data

Public Module MOD_Interfase

    ''' <summary>
    ''' Shared log for every caller; InitMessageLogTable must run before any SetNewMensaje, or each
    ''' call fails and is silently absorbed.
    ''' </summary>
    Public dtMENSAJES As DataTable

    ''' <summary>
    ''' Calling this again replaces the table, so every logged row is discarded.
    ''' </summary>
    Public Sub InitMessageLogTable()
        dtMENSAJES = New DataTable("MENSAJES")

        Dim columnItem As DataColumn
        columnItem = New DataColumn("MsgId", GetType(System.Int32))
        ' Rows added without an explicit MsgId get the next number from the table.
        columnItem.AutoIncrement = True
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Mensaje", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Filename", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("FileDate", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("IdFile", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Status1", GetType(System.Boolean))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Status2", GetType(System.Boolean))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Status3", GetType(System.Boolean))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("StatusS", GetType(System.Boolean))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("Serie", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("NumeroOrden", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

        columnItem = New DataColumn("NumeroRemision", GetType(System.String))
        dtMENSAJES.Columns.Add(columnItem)

    End Sub

    ''' <summary>
    ''' This row has no Filename, so no later step can find and update it.
    ''' </summary>
    Public Function SetNewMensaje(Mensaje As String) As Integer
        Try
            Dim newRow As DataRow = dtMENSAJES.NewRow()
            newRow("Mensaje") = Mensaje
            dtMENSAJES.Rows.Add(newRow)
        Catch ex As Exception
            'Error de memoria o no se puede crear la tabla de MESAJES
        End Try
    End Function

    ''' <summary>
    ''' Paso selects the action: 0 creates the row, 1 to 3 set Status1 to Status3, 888 and 999
    ''' record events; any other value does nothing. Any exception is absorbed, so a caller never
    ''' sees a logging failure.
    ''' </summary>
    Public Function SetNewMensaje(FileInfo As CLS_FileInfo, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As Integer
        Try
            Dim newRow As DataRow = Nothing
            Dim nArray As DataRow() = Nothing

            Select Case Paso
                Case 0
                    'Se crea un registro nuevo por cada archivo detectado
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    ' A file detected again keeps its existing row and statuses; no duplicate row
                    ' is added.
                    If nArray Is Nothing Or nArray.Length = 0 Then
                        newRow = dtMENSAJES.NewRow()
                        newRow("Mensaje") = Mensaje
                        newRow("Filename") = FileInfo.FileName
                        newRow("FileDate") = FileInfo.Fecha
                        newRow("Status1") = Status 'Se asume el estatus dependiendo del valor de Status
                        newRow("Status2") = Status 'Se asume el estatus dependiendo del valor de Status
                        newRow("Status3") = Status 'Se asume el estatus dependiendo del valor de Status
                        dtMENSAJES.Rows.Add(newRow)
                    End If
                Case 1 'Actualizar mensaje de proceso LoadToSAT
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        ' Only the first row with this file name is updated; if none exists, the
                        ' message is dropped.
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status1") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 2 'Actualizar mensaje de proceso LoadToProcess
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status2") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 3  'Actualizar mensaje de proceso LoadToMinetra
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status3") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 888 '!Evento controlado: se agrega el mensaje pero el Estatus se reinicia para que aparezca en verde.
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If nArray Is Nothing OrElse nArray.Length = 0 Then
                    Else
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        ' A controlled event always clears StatusS, whatever Status was passed.
                        newRow("StatusS") = False
                    End If
                Case 999 '!Evento no controlado, se manda un mensaje General de error (ERROR) de ejecucion que se nota con tono rojo
                    nArray = dtMENSAJES.Select("Filename = '" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If nArray Is Nothing OrElse nArray.Length = 0 Then
                    Else
                        newRow = nArray(0)
                        ' The prefix marks the error, e.g. Mensaje "timeout" is stored as "ERROR:
                        ' timeout".
                        newRow("Mensaje") = String.Format("ERROR: {0}", Mensaje)
                        newRow("StatusS") = Status
                    End If
            End Select

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Clears only above 2500 rows and then returns True; with 2500 rows or fewer, or no table, it
    ''' returns False and keeps the rows.
    ''' </summary>
    Public Function ClearMessageTable() As Boolean
        If Not dtMENSAJES Is Nothing Then
            If dtMENSAJES.Rows.Count > 2500 Then
                dtMENSAJES.Rows.Clear()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the row created or found, or Nothing when no row matches or an exception occurs, so
    ''' the caller can pass it to the DataRow overload and skip the filter lookup.
    ''' </summary>
    Public Function SetNewMensaje(GenericSQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As DataRow
        Dim newRow As DataRow = Nothing
        Dim nArray As DataRow()
        Try
            Select Case Paso
                ' No duplicate check here: every Paso 0 call adds a new row, even for an operation
                ' already logged.
                Case 0
                    'Se crea un registro nuevo por cada archivo detectado
                    newRow = dtMENSAJES.NewRow()
                    newRow("Mensaje") = Mensaje
                    ' This text is the lookup key for steps 1 to 999; the filters below must build
                    ' exactly the same string, including the space after "#Control:", or updates
                    ' find no row.
                    newRow("Filename") = String.Format("Serie:{0} #Control: {1}", GenericSQLOperationInfo.Serie.Serie, Trim(GenericSQLOperationInfo.NumeroControl))
                    newRow("FileDate") = GenericSQLOperationInfo.FechaFactura
                    newRow("IdFile") = GenericSQLOperationInfo.RfcEmisor
                    newRow("Status1") = Status 'Se asume el estatus dependiendo del valor de Status
                    newRow("Status2") = Status 'Se asume el estatus dependiendo del valor de Status
                    newRow("Status3") = Status 'Se asume el estatus dependiendo del valor de Status
                    ' The Serie column holds NumeroControl, not the series.
                    newRow("Serie") = GenericSQLOperationInfo.NumeroControl
                    newRow("NumeroOrden") = GenericSQLOperationInfo.NumeroOrden
                    newRow("NumeroRemision") = GenericSQLOperationInfo.NumeroRemision
                    dtMENSAJES.Rows.Add(newRow)
                Case 1 'Actualizar mensaje de proceso LoadToSAT
                    nArray = dtMENSAJES.Select(String.Format("Filename = 'Serie:{0} #Control: {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim))
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status1") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 2 'Actualizar mensaje de proceso LoadToProcess
                    nArray = dtMENSAJES.Select(String.Format("Filename = 'Serie:{0} #Control: {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim))
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status2") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 3  'Actualizar mensaje de proceso LoadToMinetra
                    nArray = dtMENSAJES.Select(String.Format("Filename = 'Serie:{0} #Control: {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim))
                    If nArray Is Nothing Then
                    ElseIf nArray.Length > 0 Then
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                        newRow("Status3") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    End If
                Case 888 '!Evento controlado: se agrega el mensaje pero el Estatus se reinicia para que aparezca en verde.
                    nArray = dtMENSAJES.Select(String.Format("Filename = 'Serie:{0} #Control: {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim))
                    ' Unlike the file overload, a controlled event here changes only the message
                    ' and leaves StatusS as it is.
                    If nArray Is Nothing OrElse nArray.Length = 0 Then
                    Else
                        newRow = nArray(0)
                        newRow("Mensaje") = Mensaje
                    End If
                Case 999 '!Evento no controlado, se manda un mensaje General de error (ERROR) de ejecucion que se nota con tono rojo
                    nArray = dtMENSAJES.Select(String.Format("Filename = 'Serie:{0} #Control: {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim))
                    If nArray Is Nothing OrElse nArray.Length = 0 Then
                    Else
                        newRow = nArray(0)
                        newRow("Mensaje") = String.Format("ERROR: {0}", Mensaje)
                        newRow("StatusS") = Status
                    End If
            End Select

        Catch ex As Exception
        End Try
        Return newRow
    End Function

    ''' <summary>
    ''' Works on a row already held by the caller, so no filter lookup is made; a Nothing row is
    ''' ignored and Paso 0 does nothing here.
    ''' </summary>
    Public Function SetNewMensaje(Row As DataRow, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As Integer
        Try
            If Row Is Nothing = False Then
                Select Case Paso
                    Case 1 'Actualizar mensaje de proceso LoadToSAT
                        Row("Mensaje") = Mensaje
                        Row("Status1") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    Case 2 'Actualizar mensaje de proceso LoadToProcess
                        Row("Mensaje") = Mensaje
                        Row("Status2") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    Case 3  'Actualizar mensaje de proceso LoadToMinetra
                        Row("Mensaje") = Mensaje
                        Row("Status3") = Status 'Si se envia un mensaje, se asume el estatus dependiendo del valor de Status
                    Case 888 '!Evento controlado: se agrega el mensaje pero el Estatus se reinicia para que aparezca en verde.
                        Row("Mensaje") = Mensaje
                    Case 999 '!Evento no controlado, se manda un mensaje General de error (ERROR) de ejecucion que se nota con tono rojo
                        Row("Mensaje") = String.Format("ERROR: {0}", Mensaje)
                        Row("StatusS") = Status
                End Select
            End If
        Catch ex2 As Exception
        End Try
    End Function

End Module
