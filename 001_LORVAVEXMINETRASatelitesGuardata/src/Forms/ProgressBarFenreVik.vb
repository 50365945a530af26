' Shows a progress window while import configurations are run against a database, and collects
' their results. On its first activation the form starts two foreground threads. ThreadTask
' advances a cycling progress bar and an elapsed-time label once a second. Importar loops over
' List_dbConf, imports each origin into a temporary table, reads back duplicate and result data,
' and adds one summary row per configuration to Dt_Result_Det while merging the detail rows into
' Dt_Concentrado. The three Finish flags and ImportProceso are shared between the worker thread,
' the progress thread and the two timers, and every label or bar update goes through the *Org
' helpers so it reaches the UI thread.
Imports System.Threading
Imports System.Data.SqlClient
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
Public Class ProgressBarFenreVik
    Inherits eBookGeneralRibbonForm

    Private Estatus_Splash As Boolean = False
    ''' <summary>
    ''' trdProgress runs ThreadTask and trdProcess runs Importar; Importar aborts trdProgress when
    ''' it finishes, because ThreadTask never leaves its loop on its own.
    ''' </summary>
    Private trdProgress As Thread, trdProcess As Thread
    ''' <summary>
    ''' Elapsed-time counters owned by ThreadTask, which rolls them over at 60 and formats them into
    ''' lblTime.
    ''' </summary>
    Private Seconds, Minutes, Hours As Integer
    Private bContinua As Boolean = True
    ''' <summary>
    ''' bInicio makes the threads start only on the first Activated event; bContinua blocks re-entry
    ''' while they are being created.
    ''' </summary>
    Private bInicio As Boolean = True
    Private m_SessionId As String = ""
    Private Const ModuleName As String = "gMaestra."
    Private m_bookId As Integer
    ''' <summary>
    ''' Per-origin success flags: Importar sets them and ThreadTask and Timer1 read them; ThreadTask
    ''' resets all three to False once it has seen them all True.
    ''' </summary>
    Public FinishImportProveedores As Boolean = False
    Public FinishImportAcreedores As Boolean = False
    Public FinishImportClientes As Boolean = False
    Public _progressStep, newval As Integer
    ''' <summary>
    ''' Step of the rotating status text shown by Timer1, cycling 0 to 1 to 2 and back to 0.
    ''' </summary>
    Public mensaje As Integer = 0

    ''' <summary>
    ''' Signatures used with Invoke to marshal label text (SetTextCallback) and progress values
    ''' (SetTextCallback2) onto the UI thread.
    ''' </summary>
    Public Delegate Sub SetTextCallback(ByVal t As String)
    Public Delegate Sub SetTextCallback2(ByVal val1 As Integer)

    ''' <summary>
    ''' Error text returned by the import call for suppliers, customers and creditors; Nothing or
    ''' empty means success or that the origin was not processed.
    ''' </summary>
    Private ErrorP As String
    Private ErrorC As String
    Private ErrorA As String

    Private m_Servidor As String = ""
    Private m_protocolo As String = ""
    Private m_puerto As String = ""
    Private m_Service_Name As String = ""
    Private m_database As String = ""
    Private m_usuario As String = ""
    Private m_password As String = ""
    Private m_FHAINI As Integer
    Private m_FHAFIN As Integer
    ''' <summary>
    ''' Window title; the worker thread changes it per origin, and Timer2 copies it into the form's
    ''' Text on every tick.
    ''' </summary>
    Public ImportProceso As String = "Progreso de Importación"
    ''' <summary>
    ''' Start value passed as the first argument of every import call in Importar.
    ''' </summary>
    Public Property FHAINI() As Integer
        Get
            Return m_FHAINI
        End Get
        Set(ByVal Value As Integer)
            m_FHAINI = Value
        End Set
    End Property
    ''' <summary>
    ''' End value passed as the second argument of every import call in Importar.
    ''' </summary>
    Public Property FHAFIN() As Integer
        Get
            Return m_FHAFIN
        End Get
        Set(ByVal Value As Integer)
            m_FHAFIN = Value
        End Set
    End Property
    ''' <summary>
    ''' Import configurations processed in list order by Importar, one summary row each; an empty
    ''' list yields no rows and still reaches the success message.
    ''' </summary>
    Private m_List_dbConf As New List(Of CLS_Conf_Import_SPInfo)
    Public Property List_dbConf() As List(Of CLS_Conf_Import_SPInfo)
        Get
            Return m_List_dbConf
        End Get
        Set(ByVal value As List(Of CLS_Conf_Import_SPInfo))
            m_List_dbConf = value
        End Set
    End Property
    Public m_MultiEmpresa As Integer = 0
    ''' <summary>
    ''' A non-zero value makes Importar build each connection string from the project returned by
    ''' the license service instead of using the global book connection string.
    ''' </summary>
    Public Property MultiEmpresa() As Integer
        Get
            Return m_MultiEmpresa
        End Get
        Set(ByVal value As Integer)
            m_MultiEmpresa = value
        End Set
    End Property

    Private Sub ProgressBarFenreVik_Load(sender As Object, e As EventArgs) Handles Me.Load
        FormNameBarStaticItem.Caption = Me.Name
        ' Timer1 rotates the status message and Timer2 refreshes the title; both run for as long
        ' as the form is open.
        Timer1.Start()
        Timer2.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Once all three origins have reported success, the rotating message stops so the final
        ' text stays visible.
        If (Me.FinishImportProveedores = True And Me.FinishImportAcreedores = True And Me.FinishImportClientes = True) Then
            Return
        End If
        If mensaje = 0 Then
            setLblMensajeOrg("Actualizando gMaestra...")
            mensaje = 1
        Else
            If mensaje = 1 Then
                setLblMensajeOrg("Validando registros...")
                mensaje = 2
            Else
                If mensaje = 2 Then
                    setLblMensajeOrg("No apage el equipo...")
                    mensaje = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both threads are foreground (IsBackground = False), so the process cannot exit while either
    ''' one is still alive.
    ''' </summary>
    Private Sub ProgressBarFenreVik_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If bInicio = True Then
            bInicio = False
            If bContinua = True Then
                Try
                    bContinua = False
                    Me.Cursor = Cursors.WaitCursor
                    ' DoEvents lets the wait cursor paint before the threads are created.
                    Application.DoEvents()
                    trdProgress = New Thread(AddressOf ThreadTask)
                    trdProgress.IsBackground = False
                    trdProgress.Name = "FakeProgress"
                    trdProgress.Start()
                    trdProcess = New System.Threading.Thread(AddressOf Importar)
                    trdProcess.IsBackground = False
                    trdProcess.Name = "UpdateProcess"
                    trdProcess.Start()
                Catch ex As Exception
                    MessageBox.Show("Error en la función ProgressBarFenreVik_Activated(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Me.Cursor = Cursors.Default
                    ' bContinua is restored in Finally, but bInicio was already cleared, so later
                    ' activations never start new threads.
                    bContinua = True
                End Try
            End If
        End If
    End Sub
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        MyBase.Text = ImportProceso
    End Sub
    ''' <summary>
    ''' Loops with no exit condition: each pass either fills the bar or advances it, then ticks the
    ''' clock and sleeps one second; it ends only through Abort from Importar.
    ''' </summary>
    Private Sub ThreadTask()
        Dim objNewVal As New Random()
        Do Until False
            ' When all three origins succeed, the bar is set to 100 and the flags are cleared, so
            ' later passes go back to cycling the bar.
            If Me.FinishImportProveedores = True And Me.FinishImportAcreedores = True And Me.FinishImportClientes = True Then
                setPgbActValueOrg(100)
                Me.FinishImportProveedores = False
                Me.FinishImportAcreedores = False
                Me.FinishImportClientes = False
            Else
                ' Step is one fiftieth of Maximum (CInt rounds half to even, so 125 gives 2); with
                ' Maximum 100 the bar goes 96, 98, 100, then 102 exceeds 100 and wraps to 0. With
                ' Maximum 0 the 200 step always exceeds it, so the value stays 0.
                If pgbActualiza.Maximum > 0 Then
                    Me._progressStep = CInt(pgbActualiza.Maximum / 50)
                Else
                    Me._progressStep = 200
                End If
                Me.newval = pgbActualiza.Value + Me._progressStep

                If Me.newval > pgbActualiza.Maximum Then
                    Me.newval = 0
                End If

                setPgbActValueOrg(Me.newval)
            End If
            Seconds += 1
            If Seconds >= 60 Then
                Seconds = 0
                Minutes += 1
                If Minutes >= 60 Then
                    Minutes = 0
                    Hours += 1
                End If
            End If
            ' "0#" pads each part to two digits, so 1 hour, 5 minutes and 9 seconds shows as
            ' 01:05:09.
            setLblTimeOrg(Format(Me.Hours, "0#") + ":" + Format(Me.Minutes, "0#") + ":" + Format(Me.Seconds, "0#"))
            Application.DoEvents()
            System.Threading.Thread.Sleep(1000)
        Loop
    End Sub
    ''' <summary>
    ''' Accumulates every configuration's detail rows through Merge; the form's caller reads this
    ''' after DialogResult is set.
    ''' </summary>
    Public Dt_Concentrado As DataTable
    ''' <summary>
    ''' One row per processed configuration; columns added by name only have type String, so the
    ''' numeric counts are stored as text.
    ''' </summary>
    Public Dt_Result_Det As New DataTable
    Private Sub Importar()
        Dim objCLS_gConf_ImportVirtualBAL As New CLS_gConf_ImportVirtualBAL
        Dim objCLS_gConf_ImportVirtualInfo As New CLS_gConf_ImportVirtualInfo
        Dim objCLS_gMaestraBAL As New CLS_gMaestraBAL
        Dim msg As String = String.Empty
        Dim cnxString As String = String.Empty
        Dim m_Tabla As String = String.Empty
        Dim txtCommand As New Text.StringBuilder
        Dim dta As DataTable
        Dim dtr As DataRow

        Dim nFoundDuplicate As Integer = 0
        Dim nFoundDuplicateRFC As Integer = 0

        ' Columns are added on each call, so Importar can only run once per form instance; a
        ' second Add of the same name would throw.
        Dt_Result_Det.Columns.Add("Origen")
        Dt_Result_Det.Columns.Add("Encontrados")
        Dt_Result_Det.Columns.Add("EncontradosRFC")
        Dt_Result_Det.Columns.Add("Cancelados")
        Dt_Result_Det.Columns.Add("Vigentes")
        Dt_Result_Det.Columns.Add("Duplicados")
        Dt_Result_Det.Columns.Add("TOT_Duplicados")
        Dt_Result_Det.Columns.Add("Procesados")

        ' bEnableEvents is cleared for the whole run and restored in Finally, so a call made while
        ' one is running does nothing.
        If bEnableEvents Then
            bEnableEvents = False
            setLblMensajeOrg("Obteniendo la configuración...")
            Try
                ' dta starts as the table from LoadTableResult, so an iteration whose origin
                ' matches none of the three branches, or whose import fails, summarises whatever
                ' dta already holds.
                Dt_Concentrado = objCLS_gMaestraBAL.LoadTableConcentrado
                dta = objCLS_gMaestraBAL.LoadTableResult
                Application.DoEvents()

                Dim iFinal As Integer = 0
                setLblMensajeOrg("Actualizando gMaestra...")
                For Each ConfInfo In m_List_dbConf
                    ' Multi-company mode looks up the project by Id_Proyecto and builds a
                    ' connection from its eBook server, database and credentials.
                    If MultiEmpresa <> 0 Then
                        Dim objCLS_LicenseServiceProxy As New CLS_LicenseServiceProxy
                        objCLS_LicenseServiceProxy.LicenseServiceActive()
                        Dim objCLS_ProjectInfo As New CLS_ProjectInfo
                        objCLS_ProjectInfo = objCLS_LicenseServiceProxy.GetProject(ConfInfo.Id_Proyecto)
                        Dim objCLS_DatabaseConnectionInfo As New CLS_DatabaseConnectionInfo

                        objCLS_DatabaseConnectionInfo.Server = objCLS_ProjectInfo.EbookServer
                        objCLS_DatabaseConnectionInfo.Database = objCLS_ProjectInfo.EbookDatabase
                        objCLS_DatabaseConnectionInfo.UserName = objCLS_ProjectInfo.EbookUser
                        objCLS_DatabaseConnectionInfo.Password = objCLS_ProjectInfo.EbookPassword
                        Dim objCLS_DatabaseConnection As New CLS_DatabaseConnection
                        cnxString = objCLS_DatabaseConnection.GetConnectionString(objCLS_DatabaseConnectionInfo)
                    Else
                        cnxString = PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK
                    End If

                    Dim openingBookBAL As New CLS_Book
                    Dim openingBookInfoActual As CLS_BookInfo
                    ' The header table of the "gMaestra" book is the target table passed to the
                    ' duplicate and result queries.
                    openingBookInfoActual = openingBookBAL.GetBook("gMaestra")
                    Dim strTabla As String

                    strTabla = openingBookInfoActual.HeaderTableName


                    Dim objCLS_CompaniaBAL As New CLS_CompaniaBAL With {
                        .ConnectionString = cnxString}

                    Dim objCLS_CompaniaInfo As New CLS_CompaniaInfo
                    ' The company RFC read here is passed to the import call and to both result
                    ' queries for this configuration.
                    objCLS_CompaniaInfo = objCLS_CompaniaBAL.GetCompaniaInfo
                    If ConfInfo.Origen = "PROVEEDOR" Then
                        ImportProceso = "Progreso de Importación de Proveedores"
                        ' Temp table name joins origin, login and hour, minute and second without
                        ' padding; for example CLIENTE, usr1 at 9:05:07 gives TEMP_CLIENTEusr1957.
                        m_Tabla = String.Format("TEMP_{0}{1}{2}{3}{4}", ConfInfo.Origen, PROCNASA.GLOBAL.gUsuario.Login, Now.Hour, Now.Minute, Now.Second)
                        ' The name is bracket-quoted with ] doubled, and also quote-escaped inside
                        ' the N'' literal, so a login containing ] or ' still produces valid SQL.
                        txtCommand.AppendLine(String.Format("IF OBJECT_ID (N'dbo.[{0}]', N'U') IS NOT NULL  BEGIN", m_Tabla.Replace("]", "]]").Replace("'", "''")))
                        txtCommand.AppendLine(String.Format("DROP TABLE [{0}]", m_Tabla.Replace("]", "]]")))
                        txtCommand.AppendLine("END")
                        ErrorP = objCLS_gMaestraBAL.ImportarFenreVikGuardata(m_FHAINI, m_FHAFIN,
                                                                            ConfInfo.Servidor, ConfInfo.Protocolo, ConfInfo.Puerto, ConfInfo.Service_Name, ConfInfo.DataBase, ConfInfo.USR, ConfInfo.Password,
                                                                            ConfInfo.Origen, ConfInfo.Paquete, ConfInfo.Funcion, ConfInfo.Procedimiento, Me.m_MultiEmpresa, ConfInfo.LicenciaM, ConfInfo.Id_Proyecto, cnxString, m_Tabla, objCLS_CompaniaInfo.Rfc)
                        ' A null or empty error string counts as success; only then are the
                        ' duplicate count and the result rows read back from the temp table.
                        If String.IsNullOrEmpty(ErrorP) Then
                            Me.FinishImportProveedores = True
                            nFoundDuplicate = objCLS_gMaestraBAL.GetResultadosDuplicados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                            dta = objCLS_gMaestraBAL.GetResultados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                        Else
                            Me.FinishImportProveedores = False
                        End If
                    End If
                    ' Creditor import follows the supplier steps, using ErrorA and
                    ' FinishImportAcreedores.
                    If ConfInfo.Origen = "ACREEDOR" Then
                        ImportProceso = "Progreso de Importación de Acreedores"
                        m_Tabla = String.Format("TEMP_{0}{1}{2}{3}{4}", ConfInfo.Origen, PROCNASA.GLOBAL.gUsuario.Login, Now.Hour, Now.Minute, Now.Second)
                        txtCommand.AppendLine(String.Format("IF OBJECT_ID (N'dbo.[{0}]', N'U') IS NOT NULL  BEGIN", m_Tabla.Replace("]", "]]").Replace("'", "''")))
                        txtCommand.AppendLine(String.Format("DROP TABLE [{0}]", m_Tabla.Replace("]", "]]")))
                        txtCommand.AppendLine("END")
                        ErrorA = objCLS_gMaestraBAL.ImportarFenreVikGuardata(m_FHAINI, m_FHAFIN,
                                                                            ConfInfo.Servidor, ConfInfo.Protocolo, ConfInfo.Puerto, ConfInfo.Service_Name, ConfInfo.DataBase, ConfInfo.USR, ConfInfo.Password,
                                                                            ConfInfo.Origen, ConfInfo.Paquete, ConfInfo.Funcion, ConfInfo.Procedimiento, Me.m_MultiEmpresa, ConfInfo.LicenciaM, ConfInfo.Id_Proyecto, cnxString, m_Tabla, objCLS_CompaniaInfo.Rfc)
                        If String.IsNullOrEmpty(ErrorA) Then
                            Me.FinishImportAcreedores = True
                            nFoundDuplicate = objCLS_gMaestraBAL.GetResultadosDuplicados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                            dta = objCLS_gMaestraBAL.GetResultados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                        Else
                            Me.FinishImportAcreedores = False
                        End If
                    End If
                    ' Customer import follows the same steps, using ErrorC and
                    ' FinishImportClientes.
                    If ConfInfo.Origen = "CLIENTE" Then
                        ImportProceso = "Progreso de Importación de Clientes"
                        m_Tabla = String.Format("TEMP_{0}{1}{2}{3}{4}", ConfInfo.Origen, PROCNASA.GLOBAL.gUsuario.Login, Now.Hour, Now.Minute, Now.Second)
                        txtCommand.AppendLine(String.Format("IF OBJECT_ID (N'dbo.[{0}]', N'U') IS NOT NULL  BEGIN", m_Tabla.Replace("]", "]]").Replace("'", "''")))
                        txtCommand.AppendLine(String.Format("DROP TABLE [{0}]", m_Tabla.Replace("]", "]]")))
                        txtCommand.AppendLine("END")
                        ErrorC = objCLS_gMaestraBAL.ImportarFenreVikGuardata(m_FHAINI, m_FHAFIN,
                                                                ConfInfo.Servidor, ConfInfo.Protocolo, ConfInfo.Puerto, ConfInfo.Service_Name, ConfInfo.DataBase, ConfInfo.USR, ConfInfo.Password,
                                                                ConfInfo.Origen, ConfInfo.Paquete, ConfInfo.Funcion, ConfInfo.Procedimiento, Me.m_MultiEmpresa, ConfInfo.LicenciaM, ConfInfo.Id_Proyecto, cnxString, m_Tabla, objCLS_CompaniaInfo.Rfc)
                        If String.IsNullOrEmpty(ErrorC) Then
                            Me.FinishImportClientes = True
                            nFoundDuplicate = objCLS_gMaestraBAL.GetResultadosDuplicados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                            dta = objCLS_gMaestraBAL.GetResultados(strTabla, ConfInfo.Origen, objCLS_CompaniaInfo.Rfc, m_Tabla, cnxString)
                        Else
                            Me.FinishImportClientes = False
                        End If
                    End If
                    Dim nFound As Integer
                    Dim nTotal As Integer
                    Dim tCanceladas As Integer
                    Dim tValidas As Integer
                    ' Encontrados and EncontradosRFC are taken from the first result row only; the
                    ' processed total is the row count.
                    If dta.Rows.Count > 0 Then
                        nFound = CInt(dta.Rows(0).Item("Encontrados"))
                        nTotal = dta.Rows.Count
                        nFoundDuplicateRFC = CInt(dta.Rows(0).Item("EncontradosRFC"))
                    Else
                        nFound = 0
                        nTotal = 0
                        nFoundDuplicateRFC = 0
                    End If
                    ' Counts result rows by Estatus; the Nothing checks fall back to 0.
                    Dim tt = dta.Compute("count(uuid)", "Estatus='Cancelado'")
                    tCanceladas = 0
                    If Not tt Is Nothing Then
                        tCanceladas = CInt(tt)
                    End If
                    Dim tv = dta.Compute("count(uuid)", "Estatus='Vigente'")
                    tValidas = 0
                    If Not tv Is Nothing Then
                        tValidas = CInt(tv)
                    End If
                    dtr = Dt_Result_Det.NewRow
                    dtr.Item("Origen") = ConfInfo.Origen
                    dtr.Item("Encontrados") = nFound
                    dtr.Item("EncontradosRFC") = nFoundDuplicateRFC
                    dtr.Item("Cancelados") = tCanceladas
                    dtr.Item("Vigentes") = tValidas
                    ' nFoundDuplicate is declared outside the loop, so a configuration whose
                    ' import fails repeats the previous configuration's count.
                    dtr.Item("Duplicados") = nFoundDuplicate
                    ' TOT_Duplicados is EncontradosRFC minus rows processed; for example 120 and
                    ' 100 give 20.
                    dtr.Item("TOT_Duplicados") = nFoundDuplicateRFC - nTotal
                    dtr.Item("Procesados") = nTotal
                    Dt_Result_Det.Rows.Add(dtr)
                    Dt_Concentrado.Merge(dta)
                    ' txtCommand keeps every drop block appended so far, so each pass re-issues
                    ' the drops for all earlier temp tables as well; the OBJECT_ID guard makes the
                    ' repeats harmless.
                    SqlHelper.ExecuteNonQuery(txtCommand.ToString, cnxString)

                Next
                ImportProceso = "Progreso de Importación Finalizando"
                ' An origin passes if its flag is set or its error is empty; an origin with no
                ' configuration has a Nothing error and so does not block success.
                If (Me.FinishImportProveedores Or String.IsNullOrEmpty(ErrorP)) And (Me.FinishImportAcreedores Or String.IsNullOrEmpty(ErrorA)) And (Me.FinishImportClientes Or String.IsNullOrEmpty(ErrorC)) Then
                    setLblMensajeOrg("Finalizando Importación...")
                    msg = "Importacion Finalizada correctamente"
                Else
                    msg = "Problemas de Importacion" & vbCrLf
                    ' Reached only when some origin has a non-empty error; origins whose flag is
                    ' False still get a line, with empty text when they had no error.
                    If Not Me.FinishImportProveedores Then
                        msg += "Proveedores: " & ErrorP & vbCrLf
                    End If
                    If Not Me.FinishImportAcreedores Then
                        msg += "Acreedores: " & ErrorA & vbCrLf
                    End If
                    If Not Me.FinishImportClientes Then
                        msg += "Clientes: " & ErrorC
                    End If
                End If
                System.Threading.Thread.Sleep(1000)
                ' Setting DialogResult closes a modal form; the progress thread is then aborted
                ' before the summary box is shown.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Application.DoEvents()
                If trdProgress IsNot Nothing Then
                    If trdProgress.IsAlive Then
                        trdProgress.Abort()
                    End If
                End If
                MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Application.DoEvents()
            Catch ex As Exception
                ' The catch path runs the accumulated drops on the last connection string built,
                ' then closes and reports just like the normal path.
                SqlHelper.ExecuteNonQuery(txtCommand.ToString, cnxString)
                System.Threading.Thread.Sleep(1000)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Application.DoEvents()
                If trdProgress IsNot Nothing Then
                    If trdProgress.IsAlive Then
                        trdProgress.Abort()
                    End If
                End If
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                bEnableEvents = True
                ' Clears the program message whether the import succeeded or failed.
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' These three setters touch the controls directly and must run on the UI thread; the *Org
    ''' versions below ensure that.
    ''' </summary>
    Private Sub setLblTime(ByVal value As String)
        lblTime.Text = value
    End Sub
    Private Sub setLblMensaje(ByVal value As String)
        lblMensaje.Text = value
    End Sub

    Private Sub setPgbActValue(ByVal value As Integer)
        pgbActualiza.Value = value
    End Sub
    ''' <summary>
    ''' Uses Invoke, which blocks the calling thread until the UI thread has applied the text.
    ''' </summary>
    Private Sub setLblTimeOrg(ByVal value As String)
        If lblTime.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf setLblTime)
            Me.Invoke(d, New Object() {value})
        Else
            setLblTime(value)
        End If

    End Sub
    ''' <summary>
    ''' Callers on both the worker thread and the Timer1 tick go through here, so the same code
    ''' works on either thread.
    ''' </summary>
    Private Sub setLblMensajeOrg(ByVal value As String)
        If lblMensaje.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf setLblMensaje)
            Me.Invoke(d, New Object() {value})
        Else
            setLblMensaje(value)
        End If

    End Sub
    ''' <summary>
    ''' The bar value must lie between Minimum and Maximum; ThreadTask wraps to 0 or sets 100 to
    ''' stay within that range.
    ''' </summary>
    Private Sub setPgbActValueOrg(ByVal value As Integer)
        If pgbActualiza.InvokeRequired Then
            Dim d As New SetTextCallback2(AddressOf setPgbActValue)
            Me.Invoke(d, New Object() {value})
        Else
            setPgbActValue(value)
        End If

    End Sub
End Class
End Namespace
