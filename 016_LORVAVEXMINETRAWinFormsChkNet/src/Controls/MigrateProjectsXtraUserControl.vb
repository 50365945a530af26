Imports System.Threading
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Controls

    ''' <summary>
    ''' Brings the products of every project of this computer to the version the products service
    ''' offers: it checks the requirements, then runs each product's installation in each project,
    ''' and shows the state of each project.
    ''' </summary>
    Public Class MigrateProjectsXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public Enum StepProcess
            Requirements
            Update
        End Enum

        Public Enum TypeProcess
            Verify
            Migrate
        End Enum

        Friend WithEvents ProjectsGrid As DataGridView
        Friend WithEvents MigrateButton As DevExpress.XtraEditors.SimpleButton

        Private WithEvents m_CallBack As CLS_BackgroundCallBack
        Private m_Installer As CLS_SatelliteInstaller
        Private ReadOnly m_Projects As New List(Of CLS_SatelliteInstaller.CLS_ProjectInfo)
        Private ReadOnly m_Status As New List(Of ProcessStatus)

        ''' <summary>
        ''' The run reports PROCESS_FINISHED twice: after the requirements and after the updates.
        ''' </summary>
        Private m_FinishedCount As Integer

        Public Sub New()
            ProjectsGrid = New DataGridView()
            MigrateButton = New DevExpress.XtraEditors.SimpleButton()
            SuspendLayout()
            ProjectsGrid.AllowUserToAddRows = False
            ProjectsGrid.AllowUserToDeleteRows = False
            ProjectsGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            ProjectsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ProjectsGrid.Location = New Point(8, 8)
            ProjectsGrid.Name = "ProjectsGrid"
            ProjectsGrid.ReadOnly = True
            ProjectsGrid.Size = New Size(560, 284)
            ProjectsGrid.Columns.Add("ProjectName", "Proyecto")
            ProjectsGrid.Columns.Add("Status", "Estado")
            ProjectsGrid.Columns.Add("Message", "Mensaje")
            MigrateButton.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            MigrateButton.Location = New Point(468, 298)
            MigrateButton.Name = "MigrateButton"
            MigrateButton.Size = New Size(100, 26)
            MigrateButton.Text = "Actualizar"
            Controls.AddRange(New Control() {ProjectsGrid, MigrateButton})
            Name = "MigrateProjectsXtraUserControl"
            Size = New Size(576, 332)
            ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Reads the projects of this computer and the products installed in each.
        ''' </summary>
        Public Sub LoadData()
            m_Projects.Clear()
            m_Status.Clear()
            ProjectsGrid.Rows.Clear()
            Dim projects = New CLS_Project().DeserializeProjects()
            If projects Is Nothing Then Exit Sub
            For Each source In projects
                Dim project = CLS_SatelliteInstaller.CLS_ProjectInfo.Convert(source)
                project.DoBackup = True
                project.ProductsListInfo = New List(Of CLS_SatelliteInstaller.CLS_ProductInfo)
                Dim status As New ProcessStatus With {.Index = m_Status.Count, .ProjectIndex = m_Projects.Count, .ProjectId = project.Id, .ProjectName = project.ConfigurationName, .TypeProcess = TypeProcess.Verify, .StepProcess = StepProcess.Requirements, .Status = Funciones.StatusProcess.Waiting}
                Try
                    Dim config = New CLS_Project().GetConnectionStringsObject(project)
                    For Each satellite In New CLS_SatelliteBAL() With {.ConnectionString = config.SystemConnectionString}.GetSatellites()
                        project.ProductsListInfo.Add(New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = satellite.ProgramCode, .Version = satellite.Version})
                    Next
                Catch ex As Exception
                    status.Status = Funciones.StatusProcess.Error
                    status.MessageError = ex.Message
                End Try
                m_Projects.Add(project)
                m_Status.Add(status)
                ProjectsGrid.Rows.Add(status.ProjectName, status.Status.ToString(), status.MessageError)
            Next
        End Sub

        Private Sub MigrateProjectsXtraUserControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            LoadData()
        End Sub

        Private Sub MigrateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MigrateButton.Click
            If m_Projects.Count = 0 Then Exit Sub
            MigrateButton.Enabled = False
            m_FinishedCount = 0
            m_CallBack = New CLS_BackgroundCallBack(Me)
            m_Installer = New CLS_SatelliteInstaller With {.CallBack = m_CallBack}
            Dim projects As New List(Of CLS_SatelliteInstaller.CLS_ProjectInfo)(m_Projects)
            m_CallBack.RunMethod(New Thread(Sub()
                                                m_Installer.VerifyRequirements(projects)
                                                CLS_SatelliteInstaller.GetAllSatellitesUpdates(projects)
                                                m_Installer.UpdateSatellites(projects)
                                            End Sub))
            For Each status In m_Status
                status.TypeProcess = TypeProcess.Migrate
                status.Status = Funciones.StatusProcess.Processing
            Next
            ShowStatus()
        End Sub

        Private Sub m_CallBack_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse) Handles m_CallBack.GralCallBack
            Dim info = e.Response
            Select Case info.StepCustom
                Case SHOW_WARNING_STEP
                    Dim stepStatus = CType(info.Obj, CLS_SatelliteInstaller.StatusStep)
                    Dim status = m_Status.Find(Function(s) s.ProjectId = stepStatus.ProyectId)
                    If status IsNot Nothing Then
                        status.StepProcess = StepProcess.Update
                        status.Progress = stepStatus.ProgressAmount
                        If stepStatus.Message IsNot Nothing Then status.Message = String.Format("{0}: {1}", stepStatus.ProductName, stepStatus.Message)
                        If stepStatus.Status = StatusStepType._Error Then status.Status = Funciones.StatusProcess.Error
                    End If
                Case PROCESS_ERROR
                    For Each status In m_Status
                        status.Status = Funciones.StatusProcess.Error
                        status.MessageError = info.StrValue
                    Next
                Case PROCESS_FINISHED
                    m_FinishedCount += 1
                    If m_FinishedCount < 2 Then Exit Select
                    For Each status In m_Status
                        Dim project = m_Projects(status.ProjectIndex)
                        If status.Status <> Funciones.StatusProcess.Error AndAlso status.TypeProcess = TypeProcess.Migrate Then
                            status.Status = If(project.UpdateCompleted = 2, Funciones.StatusProcess.Completed, Funciones.StatusProcess.Error)
                        End If
                    Next
                    MigrateButton.Enabled = True
            End Select
            ShowStatus()
        End Sub

        Private Sub ShowStatus()
            For Each status In m_Status
                Dim row = ProjectsGrid.Rows(status.Index)
                row.Cells(1).Value = status.Status.ToString()
                row.Cells(2).Value = If(String.IsNullOrEmpty(status.MessageError), status.Message, status.MessageError)
            Next
        End Sub

    End Class

End Namespace
