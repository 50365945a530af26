' Shows a progress dialog while a gMaestra book update runs on a worker thread. On first
' activation it starts two foreground threads: ThreadTask advances the bar and an elapsed-time
' clock once a second, while Importar loads the configuration for ID_Select and performs the
' update. Timer1 rotates status messages on the UI thread until FinishImport is set. Both threads
' reach the controls only through the Org helpers, which marshal the call to the UI thread with
' Invoke. ID_Select must be assigned before the form is shown, because Importar reads it.
Imports System.Threading
Namespace Forms
Partial Public Class frmProgressBar
    Private Estatus_Splash As Boolean = False
    Private trdProgress As System.Threading.Thread
    Private trdProcess As System.Threading.Thread
    ''' <summary>
    ''' Elapsed-time counters, advanced only by ThreadTask and shown as hh:mm:ss.
    ''' </summary>
    Private Seconds As Integer
    Private Minutes As Integer
    Private Hours As Integer
    Dim bContinua As Boolean = True
    ''' <summary>
    ''' bInicio makes Activated start the threads on the first activation only, and bContinua is
    ''' cleared while they are being created.
    ''' </summary>
    Dim bInicio As Boolean = True
    Dim m_SessionId As String = ""
    Private Const ModuleName As String = "gMaestra."
    Dim m_bookId As Integer


    ''' <summary>
    ''' Matches setLblTime and setLblMensaje, so either can be passed to Invoke.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal t As String)
    ''' <summary>
    ''' Runs on its own thread and loops forever, once a second. It stops only when Importar aborts
    ''' it as the import ends.
    ''' </summary>
    Private Sub ThreadTask()
        Dim random As New Random()
        While (True)
            ' FinishImport is set by Importar on success. The bar is filled, and the flag stays
            ' set so later passes keep it full.
            If FinishImport Then
                setPgbActValueOrg(100)
            Else
                ' The step is one fiftieth of the range, so the bar sweeps in about fifty seconds.
                ' With Maximum 100, stp is 2: a Value of 98 goes to 100, and the next pass gives
                ' 102, which is over the maximum, so it wraps to 0. With no positive Maximum the
                ' step is 200, and every pass wraps to 0.
                If pgbActualiza.Maximum > 0 Then
                    stp = pgbActualiza.Maximum / 50
                Else
                    stp = 200
                End If
                newval = (pgbActualiza.Value + stp)
                If newval > pgbActualiza.Maximum Then
                    newval = 0
                End If
                setPgbActValueOrg(newval)
            End If

            ' Seconds carry into minutes and minutes into hours, so after 75 passes the label
            ' reads 00:01:15.
            Seconds += 1
            If Seconds >= 60 Then
                Seconds = 0
                Minutes += 1
                If Minutes >= 60 Then
                    Minutes = 0
                    Hours += 1
                End If
            End If
            setLblTimeOrg(Format(Hours, "0#") & ":" & Format(Minutes, "0#") & ":" & Format(Seconds, "0#"))


            System.Windows.Forms.Application.DoEvents()
            ' The sleep paces the loop at one pass per second, which drives both the bar step and
            ' the clock.
            System.Threading.Thread.Sleep(1000)
        End While
    End Sub
    ''' <summary>
    ''' Runs on trdProcess. If the copy returns False, nothing is reported, the bar stops and the
    ''' messages keep going.
    ''' </summary>
    Private Sub Importar()
        Dim oDataLayer = New Core.BusinessLayer.CLS_gConf_ImportVirtualBAL
        Dim Info = New Facturak.Entity.CLS_gConf_ImportVirtualInfo
        ' bEnableEvents prevents a second run: it is cleared here and restored in Finally whatever
        ' the outcome.
        If bEnableEvents Then
            bEnableEvents = False
            setLblMensajeOrg("Obteniendo la configuración...")
            Try
                Dim val1, val2 As Integer
                Application.DoEvents()
                val1 = m_ID_Select
                ' Loads the import configuration for the selected ID, whose origin and destination
                ' book IDs feed the update below.
                Info = oDataLayer.GetEntityObject(val1)
                val2 = 0
                setLblMensajeOrg("Actualizando gMaestra...")
                If oDataLayer.InsertUpdategMaestra(Info.Book_ID_Origin, val1, Info.Book_ID_Destino) Then
                    FinishImport = True
                    setLblMensajeOrg("Finalizando Importación...")
                    ' ThreadTask wakes once a second, so this pause lets it make a pass with
                    ' FinishImport set and show the bar full before it is aborted.
                    Threading.Thread.Sleep(1000)
                    ' An OK result tells whoever showed the dialog that the update succeeded.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    System.Windows.Forms.Application.DoEvents()
                    If Not trdProgress Is Nothing AndAlso trdProgress.IsAlive Then
                        trdProgress.Abort()
                    End If
                    MessageBox.Show("Book Actualizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    System.Windows.Forms.Application.DoEvents()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' This runs on every path, so the progress thread is also stopped after an
                ' exception or a False result, which the success branch does not handle.
                If Not trdProgress Is Nothing AndAlso trdProgress.IsAlive Then
                    trdProgress.Abort()
                End If
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private m_ID_Select As Integer
    ''' <summary>
    ''' Must be set before the form is activated, because Importar reads the backing field when it
    ''' starts.
    ''' </summary>
    Public Property ID_Select As Integer
        Get
            Return m_ID_Select
        End Get
        Set(value As Integer)
            m_ID_Select = value
        End Set
    End Property
    Private Sub frmProgressBar_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.FormNameBarStaticItem.Caption = Name
        ' Starts the message rotation before Activated launches the threads.
        Timer1.Start()
    End Sub
    Private Sub frmProgressBar_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        If bInicio Then
            bInicio = False
            If bContinua Then
                Try
                    bContinua = False
                    Me.Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                    trdProgress = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadTask))
                    ' Foreground threads keep the process alive until they end, and ThreadTask
                    ' ends only when Importar aborts it.
                    trdProgress.IsBackground = False
                    trdProgress.Name = "FakeProgress"
                    trdProgress.Start()

                    trdProcess = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Importar))
                    trdProcess.IsBackground = False
                    trdProcess.Name = "UpdateProcess"
                    trdProcess.Start()
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Error en la función EP300010_Activated(" & ex.TargetSite.Name & "): " & ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Finally
                    Me.Cursor = Cursors.Default
                    bContinua = True

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared with ThreadTask: stp is the bar increment and newval the next value. FinishImport is
    ''' set by Importar; it stops the message rotation and pins the bar at 100.
    ''' </summary>
    Public stp As Integer
    Public newval As Integer
    Public FinishImport As Boolean = False
    Public mensaje As Integer = 0
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        If FinishImport Then
            Exit Sub
        End If
        ' mensaje cycles 0, 1, 2 and back to 0, showing one of three messages per tick.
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

#Region " Setup a local text value "
    ''' <summary>
    ''' These setters touch the controls directly, so they must run on the UI thread; the Org
    ''' wrappers below route calls to them.
    ''' </summary>
    Private Sub setLblTime(ByVal value As String)
        Me.lblTime.Text = value
    End Sub
    Private Sub setLblMensaje(ByVal value As String)
        Me.lblMensaje.Text = value
    End Sub
    Private Sub setPgbActValue(ByVal value As Integer)
        Me.pgbActualiza.Value = value
    End Sub
#End Region

#Region " Setup a cross-thread call "
    Private Sub setLblTimeOrg(ByVal value As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.lblTime.InvokeRequired Then
            Dim s As New SetTextCallback(AddressOf setLblTime)
            ' Invoke blocks the worker until the UI thread has applied the text.
            Me.Invoke(s, New Object() {value})
        Else
            Call setLblTime(value)
        End If
    End Sub
    Private Sub setLblMensajeOrg(ByVal value As String)
        If Me.lblMensaje.InvokeRequired Then
            Dim s As New SetTextCallback(AddressOf setLblMensaje)
            Me.Invoke(s, New Object() {value})
        Else
            Call setLblMensaje(value)
        End If
    End Sub
    ''' <summary>
    ''' Integer counterpart of SetTextCallback, used for the progress bar value.
    ''' </summary>
    Delegate Sub SetTextCallback2(ByVal [val1] As Integer)
    Private Sub setPgbActValueOrg(ByVal value As Integer)
        If Me.pgbActualiza.InvokeRequired Then
            Dim s As New SetTextCallback2(AddressOf setPgbActValue)
            Me.Invoke(s, New Object() {value})
        Else
            Call setPgbActValue(value)
        End If
    End Sub

#End Region


End Class
End Namespace
