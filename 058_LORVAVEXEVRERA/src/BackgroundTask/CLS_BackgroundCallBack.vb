Namespace BackgroundTask
Public Class CLS_BackgroundCallBack
    ''' <summary>
    ''' Taken when the object is built: build it on the form's thread, or handlers may run on a pool
    ''' thread.
    ''' </summary>
    Public ReadOnly SyncContext As System.Threading.SynchronizationContext = System.ComponentModel.AsyncOperationManager.SynchronizationContext

    Public Sub New()

    End Sub

    Public Sub New(_obj As Object)
        Me.obj = _obj
    End Sub

    'ESTABLECER UN OBJETO QUE PERTENESCA AL FORMULARIO QUE DISPARA EL EVENTO.
    Public Property obj As Object

    'EVENTO QUE SE DISIPARÁ CADA VEZ QUE SE REPORTE UN CAMBIO EN LOS DATOS DEL EVENTO
    Public Event GralCallBack As EventHandler(Of CLS_BackgroundResponse)

    'Se utiliza para la ejecución del sub asignado llamado al cargar el thread-activity
    Public Property ThreadToRun As Threading.Thread

    'PROPIEDAD DE CONTROL PARA VALIDAR SI SE CANCELA LA TAREA EN CURSO
    Public ReadOnly Property CancellationPending As Boolean

    'Disparador de evento personalizado
    Private Sub FireGralCallBack(response As CLS_BackgroundResponse)
        RaiseEvent GralCallBack(If(obj IsNot Nothing, obj, Me), response)
    End Sub

    Public Sub RunMethod()
        ' Cleared so an earlier CancelTask does not stop this run.
        Me._CancellationPending = False
        If Me.ThreadToRun IsNot Nothing Then
            Me.ThreadToRun.IsBackground = True
            Me.ThreadToRun.Start()
        End If
    End Sub

    Public Sub RunMethod(_ThreadToRun As Threading.Thread)
        Me.ThreadToRun = _ThreadToRun
        Me.RunMethod()
    End Sub

    Public Sub FireEvent(ResponseInfo As CLS_BackgroundResponseInfo)
        ' Post returns at once and the handler reads this same instance later, so send a new one
        ' for each report.
        Me.SyncContext.Post(Sub(x) Me.FireGralCallBack(New CLS_BackgroundResponse(ResponseInfo)), Nothing)
    End Sub

    'PROPIEDAD PARA CANCELAR EL PROCESO LANZADO
    Public Sub CancelTask()
        ' Only a flag; the worker must poll CancellationPending.
        Me._CancellationPending = True
    End Sub

    'PROPIEDAD PARA CANCELAR (FORMA AGRESIVA) EL PROCESO LANZADO
    Public Sub Abort()
        Me.ThreadToRun.Abort()
    End Sub

End Class
End Namespace
