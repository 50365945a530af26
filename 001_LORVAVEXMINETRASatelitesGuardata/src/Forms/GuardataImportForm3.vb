' A form that lets the user pick a year and month and run a database import on a separate thread,
' with progress reported through one shared callback object. Load sets default inputs, creates the
' callback, subscribes its event and builds the loading splash. The import button checks the
' inputs and passes the work thread to the callback, and the cancel button asks that same callback
' to stop. The callback's event handler reacts to named steps by toggling the splash and controls
' or by showing messages.
Imports LORVAVEX.EVRERA.BackgroundTask
Namespace Forms
Public Class GuardataImportForm3
#Region " [MODULAR VARIABLES] "

    ''' <summary>
    ''' Created once in Load and reused by every import and cancel, so the cancel handler reads
    ''' ThreadToRun and CancellationPending from this instance.
    ''' </summary>
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As PROCNASA.Controls.CTRL_LoadingSplash
#End Region

    Private Sub GuardataImportForm3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag is cleared during setup so that handlers checking it ignore changes caused by
        ' setting the defaults below. Finally restores it even if setup throws.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Try
                    AnioSpinEdit.Value = Now.Date.Year
                    ' The combo index is zero-based, so March (month 3) selects index 2.
                    MesComboBoxEdit.SelectedIndex = Now.Date.Month - 1
                    FormNameBarStaticItem.Caption = Me.Name

                    CallBack = New CLS_BackgroundCallBack()
                    AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
                    LoadingSplash = New PROCNASA.Controls.CTRL_LoadingSplash(Me, PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.SpinerPolygon, DevExpress.Utils.HorzAlignment.Center)

                Catch ex As Exception
                    MessageBox.Show(String.Format("ImportarSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ImportarSimpleButton_Click(sender As Object, e As EventArgs) Handles ImportarSimpleButton.Click
        If bEnableEvents Then
            Try
                ' The deletion warning is prepended only when BorrarOrigenCheckEdit is checked, so
                ' the user confirms knowing the source rows will be removed.
                If MessageBox.Show(String.Format("{0}¿Iniciar proceso de importación a Guardata?", If(BorrarOrigenCheckEdit.Checked, "La información del año y mes seleccionado será borrada de la base de datos intermedia después de importar. ", String.Empty)), "Importación", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then
                    bEnableEvents = True
                    Exit Sub
                End If

                Dim oBAL As New Core.BusinessLayer.CLS_gMaestraBAL
                Dim nYear As Integer = Convert.ToInt32(AnioSpinEdit.Value)
                ' Reverses the Load mapping: index 2 gives month 3. With no selection the index is
                ' -1, which gives 0 and is rejected below.
                Dim nMonth As Integer = MesComboBoxEdit.SelectedIndex + 1
                Dim bBorrarOrigen As Boolean = BorrarOrigenCheckEdit.Checked
                Dim bSobreescribir As Boolean = OverwriteCheckEdit.Checked
                ' Years up to and including 2010 are refused.
                If nYear <= 2010 Then
                    MessageBox.Show("El año debe ser superior a 2010.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bEnableEvents = True
                    Exit Sub
                End If

                If nMonth < 1 Then
                    MessageBox.Show("Debe seleccionar un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bEnableEvents = True
                    Exit Sub
                End If

                ' The lambda captures these locals rather than the controls, so the import works
                ' with values read on the form's thread before it starts.
                Dim oThreadAtt As New Threading.Thread(Sub() oBAL.ImportFromDataBase(CallBack, nYear, nMonth, bBorrarOrigen, bSobreescribir))
                ' Controls are not disabled here; that happens when the callback reports the
                ' SHOWLOADING step.
                CallBack.RunMethod(oThreadAtt)
            Catch ex As Exception
                bEnableEvents = True
                MessageBox.Show(String.Format("ImportarSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This handler does not check bEnableEvents, so it still works while an import has the other
    ''' handlers blocked.
    ''' </summary>
    Private Sub CancelarSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelarSimpleButton.Click
        Try
            ' A second request while cancellation is already pending only informs the user.
            If CallBack.CancellationPending Then
                MessageBox.Show("La cancelación ya se encuentra en proceso.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If MessageBox.Show("¿Desea cancelar el proceso de importación?", "Cancelar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                If CallBack.ThreadToRun IsNot Nothing AndAlso CallBack.ThreadToRun.IsAlive Then
                    CallBack.CancelTask()
                    ' CancelTask runs first so that CancellationPending is set; the ERROR branch
                    ' below uses it to show a cancellation notice instead of the error text.
                    CallBack.Abort()
                Else
                    MessageBox.Show("El proceso ya ha finalizado o no se encuentra en ejecución.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("CancelarSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            ' Step names not listed here are ignored.
            Select Case e.Response.StepCustom
                Case "ERROR"
                    Dim oCallBack As CLS_BackgroundCallBack = TryCast(sender, CLS_BackgroundCallBack)
                    If oCallBack IsNot Nothing AndAlso oCallBack.CancellationPending Then
                        MessageBox.Show("Proceso cancelado por el usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Case "SHOWLOADING"
                    ' SHOWLOADING and HIDELOADING bracket a run: the flag blocks new import
                    ' clicks, and the splash covers the form until HIDELOADING arrives.
                    bEnableEvents = False
                    DisableControls()
                    Me.LoadingSplash.Show("Espere un momento", "Importación en proceso...")
                Case "HIDELOADING"
                    Me.LoadingSplash.Hide()
                    EnableControls()
                    bEnableEvents = True
                Case "FINISHED"
                    ' MssgGral from the final response is passed to the base form before the
                    ' success notice.
                    MyBase.SetProgramMessage(e.Response.MssgGral)
                    MessageBox.Show("Proceso de importación finalizado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors DisableControls: the input controls and the import button are enabled, and cancel is
    ''' enabled only while a run is shown as active.
    ''' </summary>
    Private Sub EnableControls()
        AnioSpinEdit.Enabled = True
        MesComboBoxEdit.Enabled = True
        BorrarOrigenCheckEdit.Enabled = True
        ImportarSimpleButton.Enabled = True
        CancelarSimpleButton.Enabled = False
    End Sub

    Private Sub DisableControls()
        AnioSpinEdit.Enabled = False
        MesComboBoxEdit.Enabled = False
        BorrarOrigenCheckEdit.Enabled = False
        ImportarSimpleButton.Enabled = False
        CancelarSimpleButton.Enabled = True
    End Sub
End Class
End Namespace
