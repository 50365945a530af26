Imports System.Threading
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Forms

    ''' <summary>
    ''' Installation of one product in a project: on opening it checks the requirements, and the
    ''' Install button downloads the version, copies its files and runs its installation, showing
    ''' each step. Result is True once the installation has completed.
    ''' </summary>
    Public Class xCNC270010
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents StepsList As ListView
        Friend WithEvents InstallButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents CloseButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents MessageLabel As Label

        Private WithEvents m_CallBack As CLS_BackgroundCallBack
        Private m_Installer As CLS_SatelliteInstaller

        Public Property SatelliteName As String
        Public Property SatelliteVersion As String
        Public Property ProyectName As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

        ''' <summary>
        ''' The form to refresh after a product this one depends on has been installed.
        ''' </summary>
        Public Property NameForm As Object
        Public Property EnableForm As Boolean = True
        Public Property Result As Boolean

        Public Sub New()
            StepsList = New ListView()
            InstallButton = New DevExpress.XtraEditors.SimpleButton()
            CloseButton = New DevExpress.XtraEditors.SimpleButton()
            MessageLabel = New Label()
            SuspendLayout()
            StepsList.Columns.Add("Paso", 160)
            StepsList.Columns.Add("Estado", 90)
            StepsList.Columns.Add("Avance", 60)
            StepsList.Columns.Add("Mensaje", 260)
            StepsList.FullRowSelect = True
            StepsList.Location = New Point(12, 12)
            StepsList.Name = "StepsList"
            StepsList.Size = New Size(590, 260)
            StepsList.View = View.Details
            MessageLabel.Location = New Point(12, 278)
            MessageLabel.Name = "MessageLabel"
            MessageLabel.Size = New Size(590, 34)
            InstallButton.Enabled = False
            InstallButton.Location = New Point(392, 318)
            InstallButton.Name = "InstallButton"
            InstallButton.Size = New Size(100, 26)
            InstallButton.Text = "Instalar"
            CloseButton.DialogResult = DialogResult.Cancel
            CloseButton.Location = New Point(502, 318)
            CloseButton.Name = "CloseButton"
            CloseButton.Size = New Size(100, 26)
            CloseButton.Text = "Cerrar"
            CancelButton = CloseButton
            ClientSize = New Size(614, 356)
            Controls.AddRange(New Control() {StepsList, MessageLabel, InstallButton, CloseButton})
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Name = "xCNC270010"
            StartPosition = FormStartPosition.CenterParent
            ResumeLayout(False)
        End Sub

        Private Sub xCNC270010_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Text = String.Format("Instalación de {0} {1}", SatelliteName, SatelliteVersion)
            OnLoad()
        End Sub

        ''' <summary>
        ''' Checks the requirements of the installation again, in the background.
        ''' </summary>
        Public Sub OnLoad()
            StepsList.Items.Clear()
            InstallButton.Enabled = False
            m_CallBack = New CLS_BackgroundCallBack(Me)
            m_Installer = New CLS_SatelliteInstaller With {.CallBack = m_CallBack, .SatelliteName = SatelliteName, .SatelliteVersion = SatelliteVersion, .ProyectINFOInstall = ProyectName, .isInstallProcess = True}
            m_CallBack.RunMethod(New Thread(AddressOf m_Installer.VerifyRequirementstInstall))
        End Sub

        ''' <summary>
        ''' Disables the Install button; may be called from any thread.
        ''' </summary>
        Public Sub DisableBottom()
            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf DisableBottom))
            Else
                InstallButton.Enabled = False
            End If
        End Sub

        Private Sub InstallButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InstallButton.Click
            InstallButton.Enabled = False
            CloseButton.Enabled = False
            Dim product As New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = SatelliteName, .Version = SatelliteVersion, .NewVersion = SatelliteVersion}
            m_CallBack.RunMethod(New Thread(Sub() m_Installer.NewInstallSatellites(product)))
        End Sub

        Private Sub m_CallBack_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse) Handles m_CallBack.GralCallBack
            Dim info As CLS_BackgroundResponseInfo = e.Response
            Select Case info.StepCustom
                Case SHOW_WARNING_STEP
                    Dim status As CLS_SatelliteInstaller.StatusStep = CType(info.Obj, CLS_SatelliteInstaller.StatusStep)
                    ShowStep(status.CurrentStep.ToString(), status.Status, status.ProgressAmount, status.Message)
                Case SHOW_WARNING_PRODUCT_VERIFY_STEP
                    Dim status As CLS_SatelliteInstaller.StatusVerifyStep = CType(info.Obj, CLS_SatelliteInstaller.StatusVerifyStep)
                    ShowStep(status.CurrentStep.ToString(), status.Status, status.ProgressAmount, status.Message)
                    If status.Status = StatusStepType._Error AndAlso Not String.IsNullOrEmpty(status.ProductName) Then
                        ' A product this one depends on is missing: it may be installed first.
                        If MessageBox.Show(String.Format("¿Desea instalar primero {0}?", status.ProductName), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Call New CLS_SatelliteInstaller.CLS_Processes().InstallDependency(ProyectName, status.ProductName, Me, True)
                        End If
                    End If
                Case SHOW_WARNING_PRODUCT_UPDATE
                    MessageBox.Show(info.MssgGral, info.StrValue, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case PROCESS_ERROR
                    MessageLabel.Text = info.StrValue
                Case VERIFY_COMPLETED
                    InstallButton.Enabled = EnableForm AndAlso m_Installer.VerifyComplete
                    MessageLabel.Text = If(m_Installer.VerifyComplete, "Requisitos verificados.", "No se cumplen los requisitos de la instalación.")
                Case PROCESS_COMPLETED
                    Result = m_Installer.installComplete
                    MessageLabel.Text = If(Result, "Instalación terminada.", "La instalación no terminó.")
                Case PROCESS_FINISHED
                    CloseButton.Enabled = True
            End Select
        End Sub

        Private Sub ShowStep(ByVal StepName As String, ByVal Status As StatusStepType, ByVal Progress As Integer, ByVal Message As String)
            Dim item As ListViewItem = StepsList.Items(StepName)
            If item Is Nothing Then
                item = StepsList.Items.Add(StepName, StepName, 0)
                item.SubItems.Add(String.Empty)
                item.SubItems.Add(String.Empty)
                item.SubItems.Add(String.Empty)
            End If
            item.SubItems(1).Text = Status.ToString().TrimStart("_"c)
            item.SubItems(2).Text = String.Format("{0}%", Progress)
            If Message IsNot Nothing Then item.SubItems(3).Text = Message
        End Sub

    End Class

End Namespace
