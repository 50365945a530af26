Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

''' <summary>
''' Project selection (F9 and the project check at the start): lists the projects of Projects.sys
''' and gives back the one chosen with Aceptar.
''' </summary>
Public Class xESP110011
    Inherits Form

    Private WithEvents ProjectsListBox As ListBox
    Private WithEvents AcceptButtonControl As Button
    Private CancelButtonControl As Button

    Public Property Projects As List(Of CLS_ProjectInfo)
    Public Property SelectedProject As CLS_ProjectInfo

    Public Sub New()
        ProjectsListBox = New ListBox() With {.Dock = DockStyle.Fill, .DisplayMember = "ConfigurationName"}
        AcceptButtonControl = New Button() With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
        CancelButtonControl = New Button() With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}
        Dim buttons As New Panel() With {.Dock = DockStyle.Bottom, .Height = 30}
        buttons.Controls.Add(AcceptButtonControl)
        buttons.Controls.Add(CancelButtonControl)
        Controls.Add(ProjectsListBox)
        Controls.Add(buttons)
        AcceptButton = AcceptButtonControl
        CancelButton = CancelButtonControl
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(400, 300)
        Name = "xESP110011"
        Text = "Selección de proyecto"
    End Sub

    Private Sub xESP110011_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Projects IsNot Nothing Then
            ProjectsListBox.DataSource = Projects
        End If
    End Sub

    Private Sub AcceptButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcceptButtonControl.Click
        SelectedProject = TryCast(ProjectsListBox.SelectedItem, CLS_ProjectInfo)
    End Sub

    Private Sub ProjectsListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ProjectsListBox.DoubleClick
        If ProjectsListBox.SelectedItem IsNot Nothing Then
            SelectedProject = TryCast(ProjectsListBox.SelectedItem, CLS_ProjectInfo)
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
