' A Windows Forms dialog that collects the settings for an Oracle-based import and saves them
' through CLS_Conf_Import_SPBAL. The settings are the server, port, service name, database,
' credentials, and the function, package and stored procedure names. Callers set Nuevo,
' IDConexion, TipoComprobante and MultiEmpresa before the form loads, because Load reads them
' once. When MultiEmpresa is 1, leaving the license field checks the key against the license
' service and, if it passes, fills the project lookup, which Guardar then requires. The validate
' button only opens and closes an Oracle connection built from the same fields and never saves.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports Oracle.ManagedDataAccess.Client
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Forms
Public Class xSYSALIX370010
    Private Dt_Conf As DataTable
    ''' <summary>
    ''' Set in Load from m_Nuevo, so exactly one of this and Actualizar ends up True.
    ''' </summary>
    Private Insertar As Boolean = False
    Private Actualizar As Boolean = False
    Private m_Nuevo As Boolean = False
    Private m_IDConexion As Integer
    Private m_TipoComprobante As String
    ''' <summary>
    ''' A value of 1 turns on the license and project requirements, and any other value is
    ''' single-company mode. This public field and the MultiEmpresa property hold the same value.
    ''' </summary>
    Public m_MultiEmpresa As Integer = 0
    ''' <summary>
    ''' Created with the form, and recreated in TextEditLicencia_Validating if it has become
    ''' Nothing.
    ''' </summary>
    Private LicenseServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
    ''' <summary>
    ''' Replaced by the result of GetLicense on each license validation, so it can become Nothing
    ''' after an unknown key.
    ''' </summary>
    Private LicenseInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo

    ''' <summary>
    ''' Read only in Load, so setting it after the form is shown has no effect.
    ''' </summary>
    Public Property Nuevo() As Boolean
        Set(ByVal value As Boolean)
            m_Nuevo = value
        End Set
        Get
            Return m_Nuevo
        End Get
    End Property
    ''' <summary>
    ''' Copied into Conf.Id when saving.
    ''' </summary>
    Public Property IDConexion() As Integer
        Set(ByVal value As Integer)
            m_IDConexion = value
        End Set
        Get
            Return m_IDConexion
        End Get
    End Property
    ''' <summary>
    ''' Load compares this case-sensitively to PROVEEDOR, ACREEDOR and CLIENTE, and any other value
    ''' leaves the combo selection untouched.
    ''' </summary>
    Public Property TipoComprobante() As String
        Set(ByVal value As String)
            m_TipoComprobante = value
        End Set
        Get
            Return m_TipoComprobante
        End Get
    End Property
    Public Property MultiEmpresa() As Integer
        Set(ByVal value As Integer)
            m_MultiEmpresa = value
        End Set
        Get
            Return m_MultiEmpresa
        End Get
    End Property
    Private Sub xSYSALIX370010_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name

        ' Both Select calls run when editing a multi-company record, and focus ends on txtservidor
        ' because it is selected last.
        If m_MultiEmpresa = 1 And m_Nuevo = False Then
            TextEditLicencia.Select()
            txtservidor.Select()
        End If

        If m_Nuevo = False Then
            Actualizar = True
        ElseIf m_Nuevo = True Then
            Insertar = True
        End If

        ' Relies on the combo's item order, so for example ACREEDOR selects index 1.
        If m_TipoComprobante = "PROVEEDOR" Then
            TipoComprobanteComboBoxEdit.SelectedIndex = 0
        ElseIf m_TipoComprobante = "ACREEDOR" Then
            TipoComprobanteComboBoxEdit.SelectedIndex = 1
        ElseIf m_TipoComprobante = "CLIENTE" Then
            TipoComprobanteComboBoxEdit.SelectedIndex = 2
        End If
    End Sub

    Private Sub BarButtonItemGuardar_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGuardar.ItemClick
        Try

            ' The checks run in order and stop at the first empty field, so only one warning
            ' appears per click. Values made only of spaces pass.
            If String.IsNullOrEmpty(txtservidor.EditValue) Then
                MessageBox.Show("No se ingresado el servidor, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtPuerto.EditValue) Then
                MessageBox.Show("No se ingresado el Puerto, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtNombreServicio.EditValue) Then
                MessageBox.Show("No se ingresado el Nombre del Servicio, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(DBComboBoxEdit.EditValue) Then
                MessageBox.Show("No se ingresado la Base de Datos, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtUsuario.EditValue) Then
                MessageBox.Show("No se ingresado el Usuario, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtpassword.EditValue) Then
                MessageBox.Show("No se ingresado el Password, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(TextEditFuncion.EditValue) Then
                MessageBox.Show("No se ingresado el nombre de la fucnion, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(TextEditPaquete.EditValue) Then
                MessageBox.Show("No se ingresado el nombre del paquete, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(TextEditSP.EditValue) Then
                MessageBox.Show("No se ingresado el nombre del procedimiento almacenado, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' License and project are required only in multi-company mode.
            If m_MultiEmpresa = 1 Then
                If String.IsNullOrEmpty(TextEditLicencia.EditValue) Then
                    MessageBox.Show("No se ingresado la licencia del proyecto, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If String.IsNullOrEmpty(ProyectosLookUpEdit1.EditValue) Then
                    MessageBox.Show("No se seleccionado un proyecto, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

            End If


            Dim Conf = New CLS_Conf_Import_SPInfo
            Dim ConfBAL = New CLS_Conf_Import_SPBAL


            ' Database, service name and user are stored uppercased. Server, port and password are
            ' stored exactly as typed, without trimming. ToString is reached only after the empty
            ' checks above have passed.
            Conf.DataBase = DBComboBoxEdit.EditValue.ToString.ToUpper
            Conf.Funcion = TextEditFuncion.EditValue
            Conf.Id = IDConexion
            ' Origen takes the combo's current EditValue, which is the entry chosen in Load or by
            ' the user.
            Conf.Origen = TipoComprobanteComboBoxEdit.EditValue
            Conf.Paquete = TextEditPaquete.EditValue
            Conf.Password = txtpassword.EditValue
            Conf.Procedimiento = TextEditSP.EditValue
            ' Protocol is never checked above, so it can be saved empty.
            Conf.Protocolo = txtProtocolo.EditValue
            Conf.Puerto = txtPuerto.EditValue
            Conf.Service_Name = txtNombreServicio.EditValue.ToString.ToUpper
            Conf.Servidor = txtservidor.EditValue
            Conf.USR = txtUsuario.EditValue.ToString.ToUpper
            ' Always saved as an empty string from this form.
            Conf.TablaCancelaciones = ""

            If m_MultiEmpresa = 1 Then
                Conf.LicenciaM = TextEditLicencia.EditValue
                ' Taken from the checkbox, so a form opened in multi-company mode can still save
                ' MultiEmpresa as False.
                Conf.MultiEmpresa = CheckEditMultiEmpresa.Checked
                Conf.Id_Proyecto = ProyectosLookUpEdit1.EditValue
            Else
                Conf.MultiEmpresa = False
            End If

            ' Set to 0 whether Nuevo is True or False, so the insert and update flags never reach
            ' the saved object.
            Conf.TipoAcccion = 0

            ConfBAL.Save(Conf)

            MessageBox.Show("Datos Guardados", "Guardar", MessageBoxButtons.OK)

            ' Reached only when Save returns normally. Any exception skips this, shows the error
            ' and leaves the form open with its data.
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("No se pudieron guardar los datos: " & ex.Message, "Guardar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Repeats only the first six checks from Guardar, because a connection test needs no function,
    ''' package, SP or license.
    ''' </summary>
    Private Sub btnvalidar_Click(sender As System.Object, e As System.EventArgs) Handles btnvalidar.Click
        Try
            If String.IsNullOrEmpty(txtservidor.EditValue) Then
                MessageBox.Show("No se ingresado el servidor, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtPuerto.EditValue) Then
                MessageBox.Show("No se ingresado el Puerto, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtNombreServicio.EditValue) Then
                MessageBox.Show("No se ingresado el Nombre del Servicio, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(DBComboBoxEdit.EditValue) Then
                MessageBox.Show("No se ingresado la Base de Datos, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtUsuario.EditValue) Then
                MessageBox.Show("No se ingresado el Usuario, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtpassword.EditValue) Then
                MessageBox.Show("No se ingresado el Password, favor de capturarla", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim conn As New OracleConnection

            ' Uses trimmed Text values and uppercases the service name and user, as the save does.
            ' For example, protocol TCP, host dbhost and port 1521 give Data
            ' Source=(DESCRIPTION=(ADDRESS=(PROTOCOL=TCP)(HOST=dbhost)(PORT=1521))(CONNECT_DATA=(SERVICE_NAME=…))),
            ' with a 60-second connection timeout.
            conn.ConnectionString = String.Format("Data Source=(DESCRIPTION=(ADDRESS=(PROTOCOL={0})(HOST={1})(PORT={2}))(CONNECT_DATA=(SERVICE_NAME={3})));" _
                                                & "User Id = {4}; " _
                                                & "Password = {5}; " _
                                                & "Connection Timeout=60; ", txtProtocolo.Text.Trim, txtservidor.Text.Trim, txtPuerto.Text.Trim, txtNombreServicio.Text.Trim.ToUpper, _
                                                 txtUsuario.Text.Trim.ToUpper, txtpassword.Text.Trim)
            ' Opening proves that the address and credentials are accepted. The connection is
            ' closed at once, and any failure from Open falls to the Catch as an information
            ' message.
            conn.Open()
            conn.Close()
            MessageBox.Show("Conexion Satisfactoria", "Conexion", MessageBoxButtons.OK)


        Catch ex As Exception
            MessageBox.Show("La conexión no pude realizarse: " & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the license field.
    ''' </summary>
    Private Sub TextEditLicencia_Validating(sender As Object, e As CancelEventArgs) Handles TextEditLicencia.Validating
        Try
            Dim msg As String
            ' An empty key only shows a message and does not cancel, so focus may still move on.
            If String.IsNullOrEmpty(TextEditLicencia.Text.Trim()) Then
                MessageBox.Show("Favor de capturar la Licencia donde se encuentra la Biblioteca.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Not String.IsNullOrEmpty(TextEditLicencia.Text.Trim()) Then
                ' Length is measured on the untrimmed text, so a 19-character key with a trailing
                ' space (20 characters) is rejected. The field is cleared and focus is kept here.
                If TextEditLicencia.Text.Length <> 19 Then
                    MessageBox.Show("Favor de capturar la Licencia donde se encuentra la Biblioteca.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TextEditLicencia.Text = ""
                    e.Cancel = True
                    Exit Sub
                End If

                If LicenseServiceProxy Is Nothing Then
                    LicenseServiceProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                End If
                msg = String.Format("Servidor: {0}", LicenseServiceProxy.LicenseServiceActive().ToString())

                LicenseInfo = LicenseServiceProxy.GetLicense(TextEditLicencia.Text.Trim)

                ' An unknown key keeps focus in the field but leaves its text, unlike the
                ' wrong-length case.
                If LicenseInfo Is Nothing Then
                    MessageBox.Show("La Licencia capturada no es válida, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                If Not String.IsNullOrEmpty(TextEditLicencia.Text.Trim) Then
                    ' If ValidateLicense returns False, nothing is shown or cancelled, and the
                    ' lookup keeps whatever data source it had before.
                    If LicenseServiceProxy.ValidateLicense(LicenseInfo) Then
                        Dim dt As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
                        dt = LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)
                        ' The list is bound with ValueMember Id, so
                        ' ProyectosLookUpEdit1.EditValue, which is saved as Id_Proyecto, is the
                        ' project Id, while ConfigurationName is what the user sees.
                        ProyectosLookUpEdit1.Properties().DataSource = dt
                        ProyectosLookUpEdit1.Properties().DisplayMember = "ConfigurationName"
                        ProyectosLookUpEdit1.Properties().ValueMember = "Id"
                    End If
                End If
            End If

        Catch ex As Exception
            ' Service errors are reported but do not cancel, so focus can leave the field.
            MessageBox.Show("LicenciaTextEdit: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' True masks the typed characters, and False shows them.
    ''' </summary>
    Private Sub setViewPaswChar_Show(sender As DevExpress.XtraEditors.TextEdit, Opcion As Boolean)
        sender.Properties.UseSystemPasswordChar = Opcion
    End Sub

    ''' <summary>
    ''' The password is shown in clear while the field has focus.
    ''' </summary>
    Private Sub txtpassword_Enter(sender As Object, e As EventArgs) Handles txtpassword.Enter
        setViewPaswChar_Show(sender, False)
    End Sub

    ''' <summary>
    ''' The password is masked again as soon as focus leaves the field.
    ''' </summary>
    Private Sub txtpassword_Leave(sender As Object, e As EventArgs) Handles txtpassword.Leave
        setViewPaswChar_Show(sender, True)
    End Sub

End Class
End Namespace
