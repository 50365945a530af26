Imports LORVAVEX.EVRERA

''' <summary>
''' Menu configuration (F12): the options of the MENUS table, as MenuItem2 reads them.
''' </summary>
Public Class xESC100013
    Inherits Form

    Private MenusGrid As DataGridView

    Public Sub New()
        MenusGrid = New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Controls.Add(MenusGrid)
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(640, 400)
        Name = "xESC100013"
        Text = "Configuración del menú"
    End Sub

    Private Sub xESC100013_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MenusGrid.DataSource = MenuItem2.LoadMenuList()
    End Sub

End Class
