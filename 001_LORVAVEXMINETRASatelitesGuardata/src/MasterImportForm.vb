' Lets the user pick a year and month and run an import of that period on a background thread,
' with options for SIAP data and for forcing all data. Load fills the pickers with today's date,
' creates one CLS_BackgroundCallBack and routes its GralCallBack event to a single handler. The
' import then reports back by step name: StartTask locks the form and shows the splash, EndTask
' undoes that, and CancelAll reports how cancellation ended. The bEnableEvents flag is shared by
' the handlers so that clicks are ignored while it is cleared.
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.WinForms

Partial Public NotInheritable Class MasterImportForm
    ''' <summary>
    ''' Created once in Load and reused by every import run. Cancel reads its CancellationPending
    ''' and ThreadToRun, and the callback handler checks whether it is the event's sender.
    ''' </summary>
    Private BackgroundCallBack As CLS_BackgroundCallBack
    Private uCtrl_CTRL_LoadingSplash As CTRL_LoadingSplash

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Private Sub FRM_ImportaGuardataBD_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The flag is cleared while defaults are set, so any handler that checks it skips those
        ' changes. Finally sets it back even if setup throws.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Value = DateAndTime.Now.Date.Year
                ' The month list is zero-based, so March (3) becomes index 2. The OK handler adds
                ' 1 back.
                Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.SelectedIndex = (DateAndTime.Now.Date.Month - 1)
                Me.FormNameBarStaticItem.Caption = MyBase.Name
                BackgroundCallBack = New CLS_BackgroundCallBack()
                AddHandler BackgroundCallBack.GralCallBack, AddressOf BackgroundCallBack_GralCallBack
                ' Built once here. The callback handler shows it on StartTask and hides it on
                ' EndTask.
                Me.uCtrl_CTRL_LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.eChargingOneTask, DevExpress.Utils.HorzAlignment.Center)
            Catch ex As Exception
                MessageBox.Show(String.Format(" :: Exception :: {0}", ex.Message), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub uCtrl_cnxMenuLayout_OK2_SimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles uCtrl_cnxMenuLayout_OK2_SimpleButton.Click
        If Me.bEnableEvents Then
            Try
                ' The SIAP sentence appears in the prompt only when its checkbox is ticked. Any
                ' answer other than Yes returns before anything is read or started.
                If System.Windows.Forms.MessageBox.Show(String.Format("Se descargaran todos los datos de la Fecha .:{0}" & vbCrLf & vbCrLf & "Esta Seguro de Querer Continuar??", If(Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Checked, " Incuyendo la Auditoria Transaccional y Banca Electronica.", String.Empty)), "Consulta Importante", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) <> Windows.Forms.DialogResult.Yes Then
                    Me.bEnableEvents = True : Return
                End If

                Dim gMaestraBAL As New CLS_gMaestraBAL
                ' All inputs are copied into locals on the UI thread, so the lambda below reads no
                ' controls from the worker thread.
                Dim nYear As System.Int32 = System.Convert.ToInt32(uCtrl_cnxMenuLayout_Year2_SpinEdit.Value)
                Dim nMonth As System.Int32 = (uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.SelectedIndex + 1)
                Dim bUnloadSIAP As System.Boolean = uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Checked
                Dim bForceAllData As Boolean = uCtrl_cnxMenuLayout_UnloadAllData_CheckEdit.Checked

                ' Only years above 2010 pass. For example, 2010 is refused and 2011 goes on to the
                ' month check.
                If nYear <= 2010 Then
                    MessageBox.Show("Debe Seleccionar un año apartir del 2012" + "", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.bEnableEvents = True : Return
                Else
                    ' With no month selected, SelectedIndex is -1, so nMonth is 0 and is refused
                    ' here.
                    If nMonth < 1 Then
                        MessageBox.Show("Debe Seleccionar un mes...", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Me.bEnableEvents = True : Return
                    Else
                        ' The thread is handed to RunMethod unstarted. Its body passes the same
                        ' callback object to ImportFromDataBase, which is how the StartTask,
                        ' EndTask and CancelAll steps reach this form.
                        BackgroundCallBack.RunMethod(New System.Threading.Thread(Sub() gMaestraBAL.ImportFromDataBase(BackgroundCallBack, nYear, nMonth, bUnloadSIAP, bForceAllData)))
                    End If
                End If

            Catch ex As Exception : Me.bEnableEvents = True
                MessageBox.Show(String.Format(" :: Exception :: {0}", ex.Message), "Advertencia", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub

    Private Sub uCtrl_cnxMenuLayout_Cancel2_SimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Click
        Try
            ' While a cancellation is already pending, a second click only shows a notice.
            If Me.BackgroundCallBack.CancellationPending Then
                MessageBox.Show("La Cancelacion Ya ha sido solicitada y se encuentra en proceso. Espere un instante", "Advertencia", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Else
                If MessageBox.Show("¿Esta Seguro que Quiere CANCELAR la Carga de Datos?", "Cancelar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' CancelTask and then Abort are called only when a worker thread exists and is
                    ' still alive. Otherwise the user is told there is nothing to cancel.
                    If (Me.BackgroundCallBack.ThreadToRun IsNot Nothing AndAlso Me.BackgroundCallBack.ThreadToRun.IsAlive) Then
                        Me.BackgroundCallBack.CancelTask()
                        Me.BackgroundCallBack.Abort()
                    Else
                        MessageBox.Show("No hay ninguna tarea que requiera cancelarse...", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(" :: Exception :: {0}", ex.Message), "Advertencia", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the StepCustom string, and any other value is ignored. For CancelAll, success
    ''' is reported only when the sender is the callback object with cancellation pending; otherwise
    ''' StrValue is shown as a warning.
    ''' </summary>
    Private Sub BackgroundCallBack_GralCallBack(ByVal sender As System.Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "CancelAll"
                    Dim srcBackgroundObj As CLS_BackgroundCallBack = TryCast(sender, CLS_BackgroundCallBack)
                    If (srcBackgroundObj IsNot Nothing AndAlso srcBackgroundObj.CancellationPending) Then
                        System.Windows.Forms.MessageBox.Show("La Cancelacion Se Realizo Correctamente!" + "", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Else : System.Windows.Forms.MessageBox.Show(e.Response.StrValue, "Advertencia", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    End If
                ' Clearing bEnableEvents makes the OK handler ignore clicks until EndTask sets the
                ' flag again.
                Case "StartTask" : Me.bEnableEvents = False : DisableAllControls() : uCtrl_CTRL_LoadingSplash.Show("Descargando Datos...", "Importando Todos los Datos Necesarios de Guardata Local...")
                ' Undoes StartTask in reverse order: the splash is hidden, the controls are
                ' re-enabled, and only then does the flag allow clicks again.
                Case "EndTask" : uCtrl_CTRL_LoadingSplash.Hide() : EnableAllControls() : Me.bEnableEvents = True
                Case "UpdateProgramaMssg" : SetProgramMessage(e.Response.MssgGral) : MessageBox.Show("Se Termino con Satisfaccion la Carga del Catalogo de Adikto." + "", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception : MessageBox.Show(String.Format("Ocurrio un error: {0}", ex.Message), "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The Cancel button is always set opposite to the inputs. It is enabled only while a task
    ''' holds the form locked.
    ''' </summary>
    Private Sub EnableAllControls()
        Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Enabled = True
        Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Enabled = True
        Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Enabled = True
        Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Enabled = True
        Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Enabled = False
    End Sub

    Private Sub DisableAllControls()
        Me.uCtrl_cnxMenuLayout_OK2_SimpleButton.Enabled = False
        Me.uCtrl_cnxMenuLayout_UnloadSIAP_CheckEdit.Enabled = False
        Me.uCtrl_cnxMenuLayout_Month2_ComboBoxEdit.Enabled = False
        Me.uCtrl_cnxMenuLayout_Year2_SpinEdit.Enabled = False
        Me.uCtrl_cnxMenuLayout_Cancel2_SimpleButton.Enabled = True
    End Sub
End Class
