Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Forms

    ''' <summary>
    ''' Project wizard: lists the projects of this computer (Projects.sys), tests the connection to
    ''' a project's three databases, and on acceptance brings the databases up to date and saves
    ''' the project's configuration in the file the program reads (GLOBAL.CONFIG's, else
    ''' Lorvavex.config in the program folder).
    ''' </summary>
    Public Class ProjectWizardForm
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents ProjectsGrid As DataGridView
        Friend WithEvents TestButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents AcceptButtonControl As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents CancelButtonControl As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents StatusLabel As Label
        Friend WithEvents StepProgressBar As ProgressBar

        Private m_Projects As List(Of CLS_ProjectInfo)
        Private WithEvents m_ProgressTable As DataTable

        Public Sub New()
            ProjectsGrid = New DataGridView()
            TestButton = New DevExpress.XtraEditors.SimpleButton()
            AcceptButtonControl = New DevExpress.XtraEditors.SimpleButton()
            CancelButtonControl = New DevExpress.XtraEditors.SimpleButton()
            StatusLabel = New Label()
            StepProgressBar = New ProgressBar()
            SuspendLayout()
            ProjectsGrid.AllowUserToAddRows = False
            ProjectsGrid.AllowUserToDeleteRows = False
            ProjectsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ProjectsGrid.Location = New Point(12, 12)
            ProjectsGrid.MultiSelect = False
            ProjectsGrid.Name = "ProjectsGrid"
            ProjectsGrid.ReadOnly = True
            ProjectsGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ProjectsGrid.Size = New Size(560, 220)
            ProjectsGrid.Columns.Add("Id", "Id")
            ProjectsGrid.Columns.Add("ConfigurationName", "Proyecto")
            ProjectsGrid.Columns.Add("EbookServer", "Servidor")
            ProjectsGrid.Columns.Add("EbookDatabase", "Base de datos")
            StatusLabel.Location = New Point(12, 240)
            StatusLabel.Name = "StatusLabel"
            StatusLabel.Size = New Size(560, 34)
            StepProgressBar.Location = New Point(12, 276)
            StepProgressBar.Name = "StepProgressBar"
            StepProgressBar.Size = New Size(560, 16)
            TestButton.Location = New Point(12, 302)
            TestButton.Name = "TestButton"
            TestButton.Size = New Size(130, 26)
            TestButton.Text = "Probar conexión"
            AcceptButtonControl.Location = New Point(362, 302)
            AcceptButtonControl.Name = "AcceptButtonControl"
            AcceptButtonControl.Size = New Size(100, 26)
            AcceptButtonControl.Text = "Aceptar"
            CancelButtonControl.DialogResult = DialogResult.Cancel
            CancelButtonControl.Location = New Point(472, 302)
            CancelButtonControl.Name = "CancelButtonControl"
            CancelButtonControl.Size = New Size(100, 26)
            CancelButtonControl.Text = "Cancelar"
            CancelButton = CancelButtonControl
            ClientSize = New Size(584, 340)
            Controls.AddRange(New Control() {ProjectsGrid, StatusLabel, StepProgressBar, TestButton, AcceptButtonControl, CancelButtonControl})
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Name = "ProjectWizardForm"
            StartPosition = FormStartPosition.CenterScreen
            Text = "Configuración del proyecto"
            ResumeLayout(False)
        End Sub

        Private Sub ProjectWizardForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Try
                m_Projects = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DeserializeProjects()
            Catch ex As Exception
                StatusLabel.Text = ex.Message
            End Try
            If m_Projects Is Nothing Then m_Projects = New List(Of CLS_ProjectInfo)
            For Each project As CLS_ProjectInfo In m_Projects
                ProjectsGrid.Rows.Add(project.Id, project.ConfigurationName, project.EbookServer, project.EbookDatabase)
            Next
            If m_Projects.Count = 0 Then StatusLabel.Text = "No hay proyectos registrados en este equipo."
            TestButton.Enabled = m_Projects.Count > 0
            AcceptButtonControl.Enabled = m_Projects.Count > 0
        End Sub

        Private ReadOnly Property SelectedProject As CLS_ProjectInfo
            Get
                If ProjectsGrid.CurrentRow Is Nothing Then Return Nothing
                Return m_Projects(ProjectsGrid.CurrentRow.Index)
            End Get
        End Property

        Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TestButton.Click
            Dim project As CLS_ProjectInfo = SelectedProject
            If project Is Nothing Then Exit Sub
            Cursor = Cursors.WaitCursor
            Try
                If New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().VerifyConnectionToProjectDatabases(project) Then
                    StatusLabel.Text = "Conexión correcta con las bases de datos del proyecto."
                Else
                    StatusLabel.Text = ProjectVerifyError
                End If
            Catch ex As Exception
                StatusLabel.Text = ex.Message
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Brings the project's databases up to date and saves its configuration where the
        ''' programs read it.
        ''' </summary>
        Private Sub AcceptButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcceptButtonControl.Click
            Dim project As CLS_ProjectInfo = SelectedProject
            If project Is Nothing Then Exit Sub
            Cursor = Cursors.WaitCursor
            AcceptButtonControl.Enabled = False
            Try
                Dim projectBL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                If Not projectBL.VerifyConnectionToProjectDatabases(project) Then Throw New Exception(ProjectVerifyError)

                ' The program that opened the wizard has put the configuration it reads in
                ' GLOBAL.CONFIG (the check replaces it): the project's goes to that same file.
                Dim current As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = LORVAVEX.EVRERA.[GLOBAL].CONFIG
                Dim verification As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project()
                m_ProgressTable = verification.ProgressTable
                verification.VerifyProjectDatabases(project)

                Dim config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = projectBL.GetConnectionStringsObject(project)
                config.LoadXMLSchema()
                config.ConfigFileName = If(current IsNot Nothing AndAlso Not String.IsNullOrEmpty(current.ConfigFileName), current.ConfigFileName, UpdateConfigFileName)
                config.Save()
                LORVAVEX.EVRERA.[GLOBAL].CONFIG = config

                DialogResult = DialogResult.OK
            Catch ex As Exception
                StatusLabel.Text = ex.Message
                AcceptButtonControl.Enabled = True
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub m_ProgressTable_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs) Handles m_ProgressTable.ColumnChanged
            Dim row As DataRow = e.Row
            StatusLabel.Text = CStr(row("Message"))
            StepProgressBar.Maximum = Math.Max(1, CInt(row("Maximum")))
            StepProgressBar.Value = Math.Max(0, Math.Min(StepProgressBar.Maximum, CInt(row("Value"))))
            StatusLabel.Refresh()
        End Sub

    End Class

End Namespace
