' Lets the user enter server connection details and three file-related values, test the
' connection, and save everything to DAT_Servidor.xml. On load the form reads that file back into
' the editors. The save ribbon item and ButtonGroup stay hidden or disabled until the file already
' exists or a connection test succeeds. Saving runs both validators, then rewrites the file with a
' Datos element holding the connection values and a Servidor element holding the file values, with
' the password passed through CLS_Encryption. Load and save use the same pairing of elements to
' editors, so changing one side means changing the other.
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer

Public NotInheritable Class ConnectionSettingsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Descripción: Evento de Carga del Formulario
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form starts locked, and only an existing file or a successful connection test
        ' unlocks saving.
        ButtonGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        SaveItem.Enabled = False

        ' The relative path resolves against the process's current directory, which need not be
        ' the executable's folder.
        If IO.File.Exists("DAT_Servidor.xml") Then
            SaveItem.Enabled = True
            ButtonGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always

            Dim sds As New DataSet
            ' ReadXml turns the Datos and Servidor child elements of the root into DataSet tables
            ' of those names, each with the one row that SaveItem_ItemClick writes.
            sds.ReadXml("DAT_Servidor.xml")
            If sds.Tables Is Nothing Then Exit Sub
            If sds.Tables("Datos").Rows.Count > 0 Then
                If sds.Tables("Servidor").Rows.Count > 0 Then
                    ' Each editor takes back the element that SaveItem_ItemClick wrote from it,
                    ' for example ServerEdit through Tipo and DatabaseEdit through Servidor.
                    ServerEdit.EditValue = sds.Tables("Datos").Rows(0).Item("Tipo")
                    ProviderCombo.EditValue = sds.Tables("Datos").Rows(0).Item("Base")
                    DatabaseEdit.EditValue = sds.Tables("Datos").Rows(0).Item("Servidor")
                    UserEdit.EditValue = sds.Tables("Datos").Rows(0).Item("Tabla")
                    InstanceEdit.EditValue = sds.Tables("Datos").Rows(0).Item("Puerto")
                    ' The Usuario element holds the password as produced by AES256_Encrypt on
                    ' save, so it is passed through AES256_Decrypt before it reaches the editor.
                    PasswordEdit.EditValue = CLS_Encryption.AES256_Decrypt(Convert.ToString(sds.Tables("Datos").Rows(0).Item("Usuario")))

                    SourceEdit.EditValue = sds.Tables("Servidor").Rows(0).Item("Fecha")
                    TargetEdit.EditValue = sds.Tables("Servidor").Rows(0).Item("Configuracion")
                    BackupEdit.EditValue = sds.Tables("Servidor").Rows(0).Item("Archivo")
                End If
            End If
        End If
    End Sub

    'Descripción: Evento del botón que guarda la configuración
    Private Sub SaveItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveItem.ItemClick
        Try

            ' Both validators show their own message box and return False, so exiting silently
            ' here is enough.
            If HasRequiredConnectionFields() = False Then Exit Sub
            If HasRequiredFileFields() = False Then Exit Sub

            Dim Ajuste As New XmlWriterSettings()
            Ajuste.Indent = True

            ' A failed delete is swallowed, and XmlWriter.Create below then creates or overwrites
            ' the file anyway.
            If IO.File.Exists("DAT_Servidor.xml") Then
                Try
                    IO.File.Delete("DAT_Servidor.xml")
                Catch
                End Try
            End If

            ' The indent setting only changes layout, and ReadXml in Me_Load reads the file either
            ' way.
            Using wr As XmlWriter = XmlWriter.Create("DAT_Servidor.xml", Ajuste)
                wr.WriteStartDocument()

                wr.WriteStartElement("Servidores")
                wr.WriteStartElement("Datos")
                wr.WriteElementString("Tipo", CStr(ServerEdit.EditValue))
                wr.WriteElementString("Base", CStr(ProviderCombo.EditValue))
                wr.WriteElementString("Servidor", CStr(DatabaseEdit.EditValue))
                wr.WriteElementString("Tabla", CStr(UserEdit.EditValue))
                wr.WriteElementString("Puerto", CStr(InstanceEdit.EditValue))
                wr.WriteElementString("Usuario", CLS_Encryption.AES256_Encrypt(CStr(PasswordEdit.EditValue)))
                wr.WriteEndElement()
                wr.WriteStartElement("Servidor")
                wr.WriteElementString("Fecha", CStr(SourceEdit.EditValue))
                wr.WriteElementString("Configuracion", CStr(TargetEdit.EditValue))
                wr.WriteElementString("Archivo", CStr(BackupEdit.EditValue))
                wr.WriteEndElement()
                wr.WriteEndDocument()
            End Using

            ' Whether the file exists is the only success check here, and the form closes after
            ' either message.
            If IO.File.Exists("DAT_Servidor.xml") Then
                MessageBox.Show("Acceso al servidor configurado con éxito.", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No se pudo configurar el acceso a los datos del servidor.", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("Se presneto el siguiente error. {0}", ex.Message), "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Try
            Dim cls As New CLS_ImportTHFromView_BAL
            If HasRequiredConnectionFields() = False Then Exit Sub
            ' The values are trimmed for the test but saved untrimmed from EditValue. A False
            ' result shows no message and leaves saving locked.
            If cls.TestConnection(ProviderCombo.Text.Trim, ServerEdit.Text.Trim, DatabaseEdit.Text.Trim, UserEdit.Text.Trim, InstanceEdit.Text.Trim, PasswordEdit.Text.Trim) = True Then
                MessageBox.Show("Conexión Realizada.", "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ButtonGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                SaveItem.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show("La conexión no se Realizo." & ex.Message, "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    'Descripción: Función que revisa la validez lógica de los datos
    Public Function HasRequiredFileFields() As Boolean
        ' This check fails only when all three editors are empty, so a single filled value lets it
        ' pass.
        Try
            If String.IsNullOrEmpty(SourceEdit.Text) AndAlso String.IsNullOrEmpty(TargetEdit.Text) AndAlso String.IsNullOrEmpty(BackupEdit.Text) Then Throw New Exception("No se Realizo la conexión.")
            Return True
        Catch ex As Exception
            ' Leaving the Catch without a Return makes the function return the default False.
            MessageBox.Show(ex.Message, "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Public Function HasRequiredConnectionFields() As Boolean
        Try
            ' The checks stop at the first empty editor, so the user sees one message at a time,
            ' and the Catch returns the default False.
            If String.IsNullOrEmpty(ServerEdit.Text) Then Throw New Exception("Selecciona el Tipo de Servidor.")
            If String.IsNullOrEmpty(ProviderCombo.Text) Then Throw New Exception("Inserta el Nombre del Servidor.")
            If String.IsNullOrEmpty(DatabaseEdit.Text) Then Throw New Exception("Inserta el Puerto.")
            If String.IsNullOrEmpty(UserEdit.Text) Then Throw New Exception("Escriba el nombre de la Base")
            If String.IsNullOrEmpty(InstanceEdit.Text) Then Throw New Exception("Ingresa el Usuario")
            If String.IsNullOrEmpty(PasswordEdit.Text) Then Throw New Exception("Ingresa la Contraseña")
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "MINETRA", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
