Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Controls

    ''' <summary>
    ''' The products of the current project: the version installed and the version the products
    ''' service offers. A product is installed or updated from here.
    ''' </summary>
    Public Class DownloadSatellitesXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Friend WithEvents ProductsGrid As DataGridView
        Friend WithEvents InstallButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents RefreshButton As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents MessageLabel As Label

        Private m_Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Private ReadOnly m_Products As New List(Of CLS_SatelliteInstaller.CLS_ProductInfo)

        Public Sub New()
            ProductsGrid = New DataGridView()
            InstallButton = New DevExpress.XtraEditors.SimpleButton()
            RefreshButton = New DevExpress.XtraEditors.SimpleButton()
            MessageLabel = New Label()
            SuspendLayout()
            ProductsGrid.AllowUserToAddRows = False
            ProductsGrid.AllowUserToDeleteRows = False
            ProductsGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            ProductsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ProductsGrid.Location = New Point(8, 8)
            ProductsGrid.MultiSelect = False
            ProductsGrid.Name = "ProductsGrid"
            ProductsGrid.ReadOnly = True
            ProductsGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ProductsGrid.Size = New Size(560, 250)
            ProductsGrid.Columns.Add("Name", "Producto")
            ProductsGrid.Columns.Add("Version", "Versión instalada")
            ProductsGrid.Columns.Add("NewVersion", "Versión disponible")
            MessageLabel.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            MessageLabel.Location = New Point(8, 264)
            MessageLabel.Name = "MessageLabel"
            MessageLabel.Size = New Size(560, 30)
            RefreshButton.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            RefreshButton.Location = New Point(358, 298)
            RefreshButton.Name = "RefreshButton"
            RefreshButton.Size = New Size(100, 26)
            RefreshButton.Text = "Actualizar lista"
            InstallButton.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
            InstallButton.Location = New Point(468, 298)
            InstallButton.Name = "InstallButton"
            InstallButton.Size = New Size(100, 26)
            InstallButton.Text = "Instalar"
            Controls.AddRange(New Control() {ProductsGrid, MessageLabel, RefreshButton, InstallButton})
            Name = "DownloadSatellitesXtraUserControl"
            Size = New Size(576, 332)
            ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Reads the products installed in the current project and those the service offers.
        ''' </summary>
        Public Sub LoadData()
            m_Products.Clear()
            ProductsGrid.Rows.Clear()
            MessageLabel.Text = String.Empty
            Try
                Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
                If config Is Nothing Then Throw New Exception(NOT_EXIST_PRJ_FOR_INSTALL)
                m_Project = New CLS_Project().GetProjectFromSys(CInt(config.ProjectCode))

                For Each satellite In New CLS_SatelliteBAL() With {.ConnectionString = config.SystemConnectionString}.GetSatellites()
                    m_Products.Add(New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = satellite.ProgramCode, .Version = satellite.Version})
                Next

                If m_Project IsNot Nothing Then
                    Dim offered As List(Of CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(m_Project)
                    For Each product As CLS_ProductoSatelliteInfo In offered
                        Dim installed = m_Products.Find(Function(p) String.Equals(p.Name, product.Name, StringComparison.OrdinalIgnoreCase))
                        If installed Is Nothing Then
                            installed = New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = product.Name}
                            m_Products.Add(installed)
                        End If
                        installed.NewVersion = product.Version
                    Next
                End If
            Catch ex As Exception
                MessageLabel.Text = ex.Message
            End Try
            For Each product In m_Products
                ProductsGrid.Rows.Add(product.Name, product.Version, product.NewVersion)
            Next
        End Sub

        Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
            LoadData()
        End Sub

        Private Sub InstallButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InstallButton.Click
            If ProductsGrid.CurrentRow Is Nothing OrElse m_Project Is Nothing Then Exit Sub
            Dim product = m_Products(ProductsGrid.CurrentRow.Index)
            If String.IsNullOrEmpty(product.NewVersion) Then
                MessageLabel.Text = excepMsgInstallationRefNotFound
                Exit Sub
            End If
            Using installation As New Forms.xCNC270010 With {.SatelliteName = product.Name, .SatelliteVersion = product.NewVersion, .ProyectName = m_Project}
                installation.NameForm = installation
                installation.ShowDialog(Me)
                If installation.Result Then
                    Dim satellites As New CLS_SatelliteBAL()
                    satellites.RegisterSatellite(product.Name, product.NewVersion)
                End If
            End Using
            LoadData()
        End Sub

    End Class

End Namespace
