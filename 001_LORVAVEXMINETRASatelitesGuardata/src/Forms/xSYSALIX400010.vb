' Keeps database connection parameters and up to three source view names in an XML file, and lets
' the user test the connection. On load, if the file exists, the import group is shown, the save
' button is enabled, and the fields are filled from the first row of each section. Saving runs
' both validators, rewrites the whole file, and closes the form. The test-connection button shows
' the same group and enables saving when the business-layer test returns True. The password is
' written through the encryption class's encrypt call and read back through its decrypt call.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Namespace Forms
Public Class xSYSALIX400010
    ''' <summary>
    ''' The path is relative, so the load and save handlers resolve it against the process's current
    ''' directory.
    ''' </summary>
    Private Const FileName As String = "THImportFromViewConfig.xml"
    Private Sub xSYSALIX320010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The import group and save button start hidden and disabled; only an existing config file
        ' or a passed connection test turns them on.
        ImportLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        GuardarBarButtonItem.Enabled = False
        If System.IO.File.Exists(FileName) Then
            GuardarBarButtonItem.Enabled = True
            ImportLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Dim dsXml As New DataSet
            dsXml.ReadXml(FileName)
            ' ReadXml turns each child section of the root into a table named after its element,
            ' matching the two sections the save handler writes. Only row 0 of each table is read.
            If Not dsXml.Tables Is Nothing AndAlso dsXml.Tables("ConfigDataBase").Rows.Count > 0 AndAlso dsXml.Tables("ConfigImport").Rows.Count > 0 Then
                txtservidor.EditValue = dsXml.Tables("ConfigDataBase").Rows(0).Item("Host")
                cmbProtocolo.EditValue = dsXml.Tables("ConfigDataBase").Rows(0).Item("PROTOCOL")
                txtPuerto.EditValue = dsXml.Tables("ConfigDataBase").Rows(0).Item("PORT")
                txtNombreServicio.EditValue = dsXml.Tables("ConfigDataBase").Rows(0).Item("SERVICE_NAME")
                txtDB.EditValue = dsXml.Tables("ConfigDataBase").Rows(0).Item("User_Id")
                ' Convert.ToString turns a DBNull cell into an empty string before it is
                ' decrypted.
                txtpassword.EditValue = CLS_Encryption.AES256_Decrypt(Convert.ToString(dsXml.Tables("ConfigDataBase").Rows(0).Item("Password")))

                EmitidosTextEdit.EditValue = dsXml.Tables("ConfigImport").Rows(0).Item("Emitidos")
                RecibidosTextEdit.EditValue = dsXml.Tables("ConfigImport").Rows(0).Item("Recibidos")
                RecibosTextEdit.EditValue = dsXml.Tables("ConfigImport").Rows(0).Item("Recibos")
            End If
        End If
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' AndAlso stops at the first failure, so a missing connection field shows only its own
            ' message and the view check is skipped.
            If isParamConnectioValid() AndAlso isViewsValid() Then
                Dim settings = New Xml.XmlWriterSettings With {.Indent = True}
                ' If the delete fails, the error is swallowed and XmlWriter.Create is still
                ' attempted. Any error it raises goes to the outer handler.
                If System.IO.File.Exists(FileName) Then
                    Try
                        System.IO.File.Delete(FileName)
                    Catch ex As Exception
                    End Try
                End If
                ' This element order is the layout the load handler reads back: an Importation
                ' root holding ConfigDataBase, then ConfigImport, with one element per field.
                Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(FileName, settings)
                    writer.WriteStartDocument()
                    writer.WriteStartElement("Importation")
                    writer.WriteStartElement("ConfigDataBase")
                    ' EditValue is an Object, and WriteElementString expects a String, so each
                    ' value goes through VB's implicit conversion.
                    writer.WriteElementString("HOST", txtservidor.EditValue)
                    writer.WriteElementString("PROTOCOL", cmbProtocolo.EditValue)
                    writer.WriteElementString("PORT", txtPuerto.EditValue)
                    writer.WriteElementString("SERVICE_NAME", txtNombreServicio.EditValue)
                    writer.WriteElementString("User_Id", txtDB.EditValue)
                    writer.WriteElementString("Password", CLS_Encryption.AES256_Encrypt(txtpassword.EditValue))
                    writer.WriteEndElement()

                    writer.WriteStartElement("ConfigImport")
                    writer.WriteElementString("Emitidos", EmitidosTextEdit.EditValue)
                    writer.WriteElementString("Recibidos", RecibidosTextEdit.EditValue)
                    writer.WriteElementString("Recibos", RecibosTextEdit.EditValue)
                    writer.WriteEndElement()
                    writer.WriteEndDocument()
                End Using
                ' The only success check is that the file exists, and either message is followed
                ' by closing the form.
                If System.IO.File.Exists(FileName) Then
                    MessageBox.Show("Se ha guardado la información correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No se ha guardado la información correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show($"GuardarBarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        
    End Sub

    Private Sub TestConnectionSimpleButton_Click(sender As Object, e As EventArgs) Handles TestConnectionSimpleButton.Click
        Try
            Dim bal As New CLS_ImportTHFromView_BAL
            If isParamConnectioValid() Then
                ' Values are trimmed before the test. The save handler writes EditValue as is,
                ' without trimming.
                If bal.TestConnection(cmbProtocolo.Text.Trim, txtservidor.Text.Trim, txtPuerto.Text.Trim, txtNombreServicio.Text.Trim, txtDB.Text.Trim, txtpassword.Text.Trim) Then
                    MessageBox.Show("La conexión se realizó correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ImportLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                    GuardarBarButtonItem.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función TestConnection: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one of the three view boxes has text. Otherwise it shows the
    ''' message and falls out of the Catch, so the function returns the Boolean default, False.
    ''' </summary>
    Public Function isViewsValid() As Boolean
        Try
            If String.IsNullOrEmpty(EmitidosTextEdit.Text) AndAlso String.IsNullOrEmpty(RecibidosTextEdit.Text) AndAlso String.IsNullOrEmpty(RecibosTextEdit.Text) Then
                Throw New Exception("Debe ingresar al menos una vista como origen de datos")
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Fields are checked in a fixed order and only the first empty one is reported; for example,
    ''' an empty server and an empty port show only the server message. Whitespace-only text passes,
    ''' because the test is IsNullOrEmpty. On failure the function returns the default, False.
    ''' </summary>
    Public Function isParamConnectioValid() As Boolean
        Try
            If String.IsNullOrEmpty(txtservidor.Text) Then
                Throw New Exception("Debe ingresar el Servidor")
            End If
            If String.IsNullOrEmpty(cmbProtocolo.Text) Then
                Throw New Exception("Debe seleccionar un Protocolo")
            End If

            If String.IsNullOrEmpty(txtPuerto.Text) Then
                Throw New Exception("Debe ingresar el Puerto")
            End If
            If String.IsNullOrEmpty(txtNombreServicio.Text) Then
                Throw New Exception("Debe ingresar el Nombre del servicio")
            End If
            If String.IsNullOrEmpty(txtDB.Text) Then
                Throw New Exception("Debe ingresar el Usuario")
            End If
            If String.IsNullOrEmpty(txtpassword.Text) Then
                Throw New Exception("Debe ingresar la Contaseña")
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
