Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Namespace Forms.DIOT
''' <summary>
''' The DIOT settings (origin of the CFDI and of the accounts, ContaNET) kept in the file that the
''' DIOT reports read when this dialog closes.
''' </summary>
Public Class DiotSettingsForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private ReadOnly ConfigFile As String = CLS_ConfigDIOT_Info.FIleName.Replace("<0>", "")
    Private ReadOnly Settings As CLS_ConfigDIOT_Info
    Friend WithEvents SettingsPropertyGrid As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False}
    Friend WithEvents SaveSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Guardar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Configuración DIOT"
        Name = "DiotSettingsForm"
        StartPosition = FormStartPosition.CenterParent
        Settings = If(IO.File.Exists(ConfigFile), CLS_ConfigDIOT_Info.Deserialize(ConfigFile), New CLS_ConfigDIOT_Info())
        SettingsPropertyGrid.SelectedObject = Settings.configGeneral
        Controls.Add(SettingsPropertyGrid)
        Controls.Add(SaveSimpleButton)
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        CLS_ConfigDIOT_Info.Serialize(ConfigFile, Settings)
        DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
