Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls

Namespace Forms

    ''' <summary>
    ''' Product manager: the products of the current project, and the update of the products of
    ''' every project.
    ''' </summary>
    Public Class SatelliteManagementForm
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents Tabs As TabControl
        Friend WithEvents ProductsPage As TabPage
        Friend WithEvents ProjectsPage As TabPage
        Friend WithEvents DownloadSatellites As DownloadSatellitesXtraUserControl
        Friend WithEvents MigrateProjects As MigrateProjectsXtraUserControl

        Public Sub New()
            Tabs = New TabControl()
            ProductsPage = New TabPage("Productos")
            ProjectsPage = New TabPage("Proyectos")
            DownloadSatellites = New DownloadSatellitesXtraUserControl()
            MigrateProjects = New MigrateProjectsXtraUserControl()
            SuspendLayout()
            DownloadSatellites.Dock = DockStyle.Fill
            MigrateProjects.Dock = DockStyle.Fill
            ProductsPage.Controls.Add(DownloadSatellites)
            ProjectsPage.Controls.Add(MigrateProjects)
            Tabs.Dock = DockStyle.Fill
            Tabs.TabPages.AddRange(New TabPage() {ProductsPage, ProjectsPage})
            ClientSize = New Size(600, 380)
            Controls.Add(Tabs)
            Name = "SatelliteManagementForm"
            StartPosition = FormStartPosition.CenterParent
            Text = "Productos"
            ResumeLayout(False)
        End Sub

        Private Sub SatelliteManagementForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            DownloadSatellites.LoadData()
        End Sub

    End Class

End Namespace
