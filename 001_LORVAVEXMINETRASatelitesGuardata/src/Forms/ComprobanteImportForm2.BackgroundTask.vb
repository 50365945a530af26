' Imports a batch of XML voucher files for one RFC on a background task and mirrors the progress
' in this form's grid and loading splash. ImportListFiles turns each file into a DataRow through
' GetRowDocument and imports it. At each stage it fires a CallBack event tagged with StepCustom.
' CallBack_GralCallBack applies those tags to m_DataSource, the grid focus, the splash and the
' shared file collections. The worker sends a row with NEWROW before it refers to it by index in
' UPDATEROW and FOCUSROW, so both sides must agree on row positions; per-file outcomes go into the
' multi-company log object, saved once after the loop.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Validaciones
Imports System.IO
Imports LORVAVEX.EVRERA

Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports System.Threading
Imports MINETRA.Core.BusinessLayer

Namespace Forms
    Partial Public Class ComprobanteImportForm2
        Inherits WinForms.eBookGeneralRibbonForm


#Region "BACKGROUNDTASK"




#Region "Eventos"
        ''' <summary>
        ''' Files are processed in list order. A failure in one file is caught inside the loop,
        ''' counted as an error, and the loop goes on. A failure outside the loop is rethrown. With
        ''' an empty list no work is done and the log is not saved, but the splash is still shown
        ''' and hidden.
        ''' </summary>
        Private Sub ImportListFiles(ByVal ListFiles As List(Of FileInfo), ByVal RFC As String, ByVal ErrorPath As String, ByVal ProcessedPath As String, ByVal MoveXML As Boolean, ByVal Bitacora As CLS_BitacoraMultiempresa_Info)
            Dim countOK As Integer = 0
            Dim contError As Integer = 0
            Dim UUID = String.Empty



            Try

                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
                SetProgramMessage("Obteniendo información del directorio...")

                If ListFiles.Count > 0 Then
                    saveLog(String.Format("Se detectó {0} comprobantes con el RFC {1}", ListFiles.Count, RFC), "INFO")
                    ' When files are not to be moved, an empty processed path is passed to
                    ' ImportComprobante instead of the configured folder.
                    ProcessedPath = IIf(MoveXML, ProcessedPath, String.Empty)

                    SetProgramMessage("Obteniendo información de la configuración general...")
                    Dim GeneralConfig As CLS_GeneralConfigInfo = Me.generalConfigBAL.GetGeneralConfig


                    Dim indexRow As Integer = 0
                    ' rowTotal is the grid index where the next row lands, since NEWROW appends in
                    ' manual mode: with 3 rows already shown, the first file's row becomes index
                    ' 3, UPDATEROW and FOCUSROW target 3, and rowTotal then becomes 4.
                    Dim rowTotal As Integer = m_DataSource.Rows.Count
                    Dim fCount As Integer = 0
                    Dim TotalProcesados As Integer = 0
                    SetProgramMessage("Inicia el ciclo entre los documentos...")
                    ' The searched count is fixed up front from the list size; the imported and
                    ' error counts are refreshed after every file.
                    Bitacora.NumBuscados = ListFiles.Count
                    Dim DetailList As List(Of CLS_BitacoraMultiempresa_Info.detailsInfo) = New List(Of CLS_BitacoraMultiempresa_Info.detailsInfo)


                    For Each fileDocument As FileInfo In ListFiles
                        Dim detailed As New CLS_BitacoraMultiempresa_Info.detailsInfo
                        Dim rowAdded As Boolean = False
                        UUID = String.Empty
                        Try
                            ' TotalProcesados counts files since the last pause, so the first
                            ' five-second pause comes before the 10002nd file, after which the
                            ' counter restarts from zero.
                            If TotalProcesados > 10000 Then
                                saveLog(String.Format("Procesando cambios"), "INFO")
                                Thread.Sleep(5000)
                                TotalProcesados = 0
                            End If

                            ' Manual runs show the grid position rowTotal as progress, automatic
                            ' runs show fCount, the number of files already looped over in this
                            ' call.
                            If (Not (IsAutomatic)) Then
                                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = String.Format("Importando: {0}", RFC), .MssgDet = String.Format("{0} de {1}", rowTotal, ListFiles.Count)})
                            Else
                                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGESPLASH", .MssgGral = String.Format("Importando: {0}", RFC), .MssgDet = String.Format("{0} de {1}", fCount, ListFiles.Count)})
                            End If

                            Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                            ' BitacoraInfo is filled ByRef here and handed on to
                            ' ImportComprobante; if this call throws, rowAdded stays False and no
                            ' grid row exists for the file.
                            Dim RowDocument As DataRow = GetRowDocument(GeneralConfig, fileDocument.FullName, ErrorPath, BitacoraInfo)
                            ' The UUID is kept outside the Try so the Catch can still fill the
                            ' detail with this file's UUID.
                            UUID = RowDocument("uuid").ToString
                            ' The row must reach the grid before ImportComprobante runs so
                            ' UPDATEROW at rowTotal finds it; rowAdded is set right after so
                            ' rowTotal advances even if the import throws.
                            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "NEWROW", .Obj = RowDocument})
                            rowAdded = True
                            ImportComprobante(RowDocument, indexRow, BitacoraInfo, ProcessedPath, ErrorPath)

                            ' A DBNull message becomes an empty string, which lands in the error
                            ' branch below because it lacks the OK text.
                            Dim ResultMessage As String = IIf(Not (RowDocument("ResultMessage") Is DBNull.Value), RowDocument("ResultMessage").ToString, String.Empty)

                            If (Not (detailed Is Nothing)) Then
                                With detailed
                                    .FechaCreacion = Date.Parse(fileDocument.CreationTime)
                                    .RealizadoPor = gUsuario.Nombre
                                    .UUID = RowDocument("uuid")
                                    .Archivo = fileDocument.FullName
                                    .RFCEmpresa = RFC
                                    .Mensaje = ResultMessage
                                    ' Status is OK only when IsValid is not DBNull and its numeric
                                    ' form equals 1, e.g. "1"; a text CDbl cannot convert throws
                                    ' and sends the file to the Catch.
                                    .Status = IIf(Not (RowDocument("IsValid") Is DBNull.Value) AndAlso CDbl(RowDocument("IsValid").ToString) = 1, "OK", "ERROR")
                                End With
                            End If


                            DetailList.Add(detailed)
                            ' Success is judged from the message text, matched case-insensitively
                            ' through ToUpper, not from IsValid, so the counter and the detail
                            ' Status are decided separately.
                            If (ResultMessage.ToUpper.Contains("IMPORTADO OK")) Then
                                countOK += 1
                                saveLog(String.Format("Archivo: {0} RFCEMPRESA: {1} UUID: [{2}] Mensaje: {3}", fileDocument.Name, RFC, RowDocument("uuid"), RowDocument("ResultMessage")), "INFO")
                            Else
                                saveLog(String.Format("Archivo: {0} RFCEMPRESA: {1} UUID: [{2}] Mensaje: {3}", fileDocument.Name, RFC, RowDocument("uuid"), RowDocument("ResultMessage")), "ERROR")

                                contError += 1

                            End If

                            ' IntValue carries rowTotal, which CallBack_GralCallBack replaces with
                            ' 0 in automatic mode.
                            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .IntValue = rowTotal, .MssgGral = RowDocument("ResultMessage"), .StrValue = RowDocument("IsValid")})

                        Catch ex As Exception
                            ' The failed file is copied into a subfolder of ErrorPath named after
                            ' its parent folder, e.g. a file inside folder ABC goes to
                            ' ErrorPath\ABC.
                            Dim ErrorFolder As String = Path.Combine(ErrorPath, New DirectoryInfo(Path.GetDirectoryName(fileDocument.FullName)).Name)
                            OrganizeFiles.CopyToDirectory(fileDocument.FullName, ErrorFolder, Path.GetFileName(fileDocument.FullName), True)
                            saveLog(String.Format("{0}: {1}", fileDocument.FullName, ex.Message), "ERROR")
                            contError += 1
                            If (Not (detailed Is Nothing)) Then
                                With detailed
                                    .RealizadoPor = gUsuario.Nombre
                                    .UUID = UUID
                                    .Archivo = fileDocument.FullName
                                    .RFCEmpresa = RFC
                                    .Mensaje = ex.Message
                                    .Status = "ERROR"
                                    .FechaCreacion = Date.Parse(fileDocument.CreationTime)
                                End With
                                ' The detail is already in the list when the exception came after
                                ' DetailList.Add, so the Contains check keeps it from being added
                                ' twice.
                                If Not DetailList.Contains(detailed) Then DetailList.Add(detailed)
                            End If

                        Finally
                            ' This runs once per file, even on failure, and rowTotal advances by
                            ' one only when the file's row was added.
                            TotalProcesados += 1
                            ' FOCUSROW is sent before rowTotal advances, so it points at the row
                            ' just added.
                            CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FOCUSROW", .IntValue = rowTotal})
                            If rowAdded Then rowTotal += 1
                        End Try
                        ' Counters and details are written back to Bitacora after every file
                        ' rather than once at the end.
                        Bitacora.NumImportados = countOK
                        Bitacora.NumError = contError

                        Bitacora.details = DetailList
                        fCount += 1

                    Next


                    ' The end time is stamped and the log saved once, after all files have been
                    ' looped over.
                    If (Not (Bitacora Is Nothing)) Then
                        Bitacora.FechaTerminacion = Date.Now
                        BitacoraMultiempresaBAL.Save(Bitacora)
                    Else
                        saveLog("No se ha guardado correctamente", "Error")
                    End If

                End If


            Catch ex As Exception
                ' The original message and stack trace travel only as text in the new exception,
                ' not as InnerException.
                Throw New Exception(String.Format("ImportListFiles: {0}: {1}{2}", ex.Message, vbCrLf, ex.StackTrace))

            Finally
                ' These steps run after a rethrow too, so the status line is cleared, the OK total
                ' logged and the splash hidden in every outcome.
                SetProgramMessage("")
                saveLog(String.Format("Se Importó {0} comprobantes", countOK), "INFO")
                CallBack.FireEvent(New BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
            End Try


        End Sub
        ''' <summary>
        ''' Parses one file through CLS_IoXMLBAL into a fresh table built by CreateSourceTable, the
        ''' same schema the grid uses, with the configured date type; BitacoraInfo is filled ByRef
        ''' by that call. The parser's foreign-trade complement is kept on the form as a side
        ''' effect, and DoEvents lets pending window messages run before the row is returned.
        ''' </summary>
        Public Function GetRowDocument(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, ByVal FilePath As String, ByVal ErrorPath As String, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow
            Dim generalConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim ioXMLBAL As CLS_IoXMLBAL = New CLS_IoXMLBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK}
            Dim datasource = CreateSourceTable()

            Dim docRows As DataRow = ioXMLBAL.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, FilePath, ErrorPath, datasource, BitacoraInfo, False)
            Me.ComplementoComercioExterior = ioXMLBAL.ComplementoComercioExteriorInfoFile

            Application.DoEvents()
            Return docRows
        End Function

        ''' <summary>
        ''' Applies each StepCustom tag sent by the worker; unlisted tags are ignored, and any
        ''' exception is shown as a warning box instead of propagating.
        ''' </summary>
        Private Sub CallBack_GralCallBack(sender As Object, e As BackgroundTask.CLS_BackgroundResponse)
            Try
                Select Case e.Response.StepCustom
                    Case "LOAD"
                        m_DataSource = CreateSourceTable()
                        Me.ValidatedFilesGridControl.DataSource = m_DataSource

                    Case "START"
                        ' START turns event handling off until FINISHED and empties the file
                        ' collections that the SAVE steps then fill.
                        bEnableEvents = False
                        InicioEjecucion = Date.Now
                        Me.DictionaryFiles = New Dictionary(Of String, List(Of FileInfo))
                        ListFiles = New List(Of FileInfo)

                    Case "SAVEFILES"
                        ListFiles.AddRange(e.Response.Obj)

                    Case "SAVELIST"
                        Dim listAux As List(Of FileInfo)
                        ' Files are grouped by the key carried in MssgGral, and the list for a key
                        ' is created on its first file.
                        If (Me.DictionaryFiles.ContainsKey(e.Response.MssgGral)) Then
                            Me.DictionaryFiles(e.Response.MssgGral).Add(e.Response.Obj)
                        Else
                            listAux = New List(Of FileInfo)
                            listAux.Add(e.Response.Obj)
                            Me.DictionaryFiles.Add(e.Response.MssgGral, listAux)
                        End If

                    Case "SAVEGROUP"
                        Me.DictionaryFiles = e.Response.Obj

                    Case "NEWROW"
                        Dim myRow As DataRow = e.Response.Obj
                        ' In automatic mode the grid keeps a single row that each new file
                        ' overwrites; manual mode appends. Values are copied through ItemArray
                        ' because a DataRow belonging to another table cannot be added directly.
                        If (m_DataSource.Rows.Count > 0 AndAlso IsAutomatic) Then

                            m_DataSource.Rows(0).ItemArray = myRow.ItemArray
                        Else
                            m_DataSource.Rows.Add(myRow.ItemArray)
                        End If
                        m_DataSource.AcceptChanges()

                    Case "UPDATEROW"
                        ' Automatic mode targets row 0, matching how NEWROW overwrites it.
                        Dim rowPos As Integer = CInt(IIf(IsAutomatic, 0, e.Response.IntValue))
                        m_DataSource.Rows(rowPos)("IsValid") = e.Response.StrValue
                        m_DataSource.Rows(rowPos)("ResultMessage") = e.Response.MssgGral
                        m_DataSource.AcceptChanges()

                    Case "FOCUSROW"
                        Me.ValidateFiles1GridView.FocusedRowHandle = CInt(IIf(IsAutomatic, 0, e.Response.IntValue))

                    Case "MESSAGESPLASH"
                        Me.LoadingSplash.SetCaption(e.Response.MssgGral)
                        Me.LoadingSplash.SetDescription(e.Response.MssgDet)

                    Case "SHOWLOADING"
                        Me.LoadingSplash.Show("Espere un momento", "Importación en proceso...")

                    Case "HIDELOADING"
                        Me.LoadingSplash.Hide()

                    Case "CAPTIONFORM"
                        Me.Text = e.Response.MssgGral

                    Case "ERROR"
                        ' MssgGral is passed to saveLog as the level argument, not as message
                        ' text.
                        saveLog(e.Response.MssgError, e.Response.MssgGral)

                    Case "STARTIMPORT"
                        ' STARTIMPORT, FINISHEDIMPORT and FINISHED all stamp FinEjecucion with the
                        ' current time.
                        FinEjecucion = Date.Now

                    Case "FINISHEDIMPORT"
                        FinEjecucion = Date.Now

                    Case "FINISHED"
                        FinEjecucion = Date.Now
                        bEnableEvents = True
                        SetProgramMessage(e.Response.MssgGral)

                        Me.DictionaryFiles = New Dictionary(Of String, List(Of FileInfo))   ' Parametro1: RFC - Parametro2: Nombre/ListaFile/
                        Me.ListFiles = New List(Of FileInfo)

                        ' An automatic run closes and disposes the form when finished; that close
                        ' still passes through the FormClosing handler.
                        If (IsAutomatic) Then
                            Me.Close()
                            Me.Dispose()
                        End If


                End Select

            Catch ex As Exception
                MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
#End Region

#End Region


        ''' <summary>
        ''' While the worker thread is alive, a manual user must answer Yes or the close is
        ''' cancelled; automatic runs close without asking, and a thread that has ended does not
        ''' stop the close. Exceptions here are swallowed, leaving e.Cancel as it was.
        ''' </summary>
        Private Sub ComprobanteImportForm2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            Try
                If (Me.CallBack.ThreadToRun.IsAlive) Then
                    If (Not (IsAutomatic)) Then
                        If (MessageBox.Show("¿Desea continuar?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                            e.Cancel = False
                        Else
                            e.Cancel = True
                        End If
                    Else
                        e.Cancel = False
                    End If
                End If
            Catch ex As Exception

            End Try

        End Sub

    End Class

End Namespace
