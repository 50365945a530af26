' A ribbon form that captures the connection settings for an import configuration, checks that the
' required fields are filled, and saves them as a create action through the import business layer.
' The caller sets the read-only flag, project id, selected origin and operation mode through the
' setters before the form loads, and Load reads them. When the operation mode is 1, leaving the
' license field asks the license service for the license and fills the project lookup, which the
' save handler then reads. A separate test button opens and closes an Oracle connection built from
' the same fields.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects


Namespace Presentation
''' <summary>
''' Se realizaron cambios para soportar el servicio de licencias, pero se deja libre el programa para que contiene
''' dentro del menu la opcion de control de licencias.
''' </summary>
Public Class ConnectionImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private _dataTable As DataTable
    ''' <summary>
    ''' Set only in Load, from _isReadOnly as it stands at that moment; after Load exactly one of
    ''' this flag and _loadedAsEditable is True.
    ''' </summary>
    Private _loadedAsReadOnly As Boolean = False
    Private _loadedAsEditable As Boolean = False
    ''' <summary>
    ''' Read in Load, so SetIsReadOnly has to be called before the form is shown to have any effect
    ''' there.
    ''' </summary>
    Private _isReadOnly As Boolean = False
    ''' <summary>
    ''' Copied into the saved record's Id; it is only assigned from outside the form, through
    ''' SetProjectId.
    ''' </summary>
    Private _projectId As Integer
    ''' <summary>
    ''' Load matches this against the literals "SQL SERVER", "ORACLE" and "POSTGRE"; any other
    ''' value, including Nothing, leaves the origin combo as designed.
    ''' </summary>
    Private _selectedOrigin As String

    ''' <summary>
    ''' Bandera que permite indicar si el programa es capaz de soportar el uso de licencia
    ''' </summary>
    Public _operationMode As Integer = 0

    ''' <summary>
    ''' Created with the form; LicenseEdit_Validating creates a new proxy if this field is Nothing.
    ''' </summary>
    Private _licenseService As New CLS_LicenseServiceProxy
    ''' <summary>
    ''' Replaced by the result of each GetLicense call in LicenseEdit_Validating.
    ''' </summary>
    Private _licenseInfo As New CLS_LicenseInfo

    ''' <summary>
    ''' Directiva que indica que el servidor de base de datos es multiempresa soporta el licenciamiento multiempresa
    ''' </summary>
    Public Function GetIsReadOnly() As Boolean
        Return _isReadOnly
    End Function

    Public Sub SetIsReadOnly(value As Boolean)
        _isReadOnly = value
    End Sub

    Public Function GetProjectId() As Integer
        Return _projectId
    End Function

    Public Sub SetProjectId(value As Integer)
        _projectId = value
    End Sub

    Public Function GetSelectedOrigin() As String
        Return _selectedOrigin
    End Function

    Public Sub SetSelectedOrigin(value As String)
        _selectedOrigin = value
    End Sub

    Public Function GetOperationMode() As Integer
        Return _operationMode
    End Function

    ''' <summary>
    ''' A value of 1 makes the license number and project required on save and adds the license
    ''' fields to the saved record.
    ''' </summary>
    Public Sub SetOperationMode(value As Integer)
        _operationMode = value
    End Sub

#Region "Eventos de la forma"


    Private Sub CLS_Conf_Import_SP_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Name

        ' In license mode on an editable form, both editors are selected in turn, so focus ends on
        ' ServerEdit.
        If _operationMode = 1 And Not _isReadOnly Then
            LicenseEdit.Select()
            ServerEdit.Select()
        End If

        If Not _isReadOnly Then
            _loadedAsEditable = True
        Else
            _loadedAsReadOnly = True
        End If


        ' The comparisons are exact and case-sensitive, so "Oracle" would not select index 1.
        If _selectedOrigin = "SQL SERVER" Then
            OriginCombo.SelectedIndex = 0
        ElseIf _selectedOrigin = "ORACLE" Then
            OriginCombo.SelectedIndex = 1
        ElseIf _selectedOrigin = "POSTGRE" Then
            OriginCombo.SelectedIndex = 2
        End If


    End Sub

    ''' <summary>
    ''' Saves only when every check passes; each failed check shows its message and returns, leaving
    ''' the form open with the values entered.
    ''' </summary>
    Private Sub RibbonButton_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RibbonButton.ItemClick

        Try
            ' The nine fields are checked in screen order, and only the first empty one is
            ' reported.
            If String.IsNullOrEmpty(ServerEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha proporcionado el nombre del servidor.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PortEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el valor del puerto.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(ServiceNameEdit.EditValue) Then
                MessageBox.Show(StringLookup.GetString(1663578033), "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(DatabaseEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el nombre de la base de datos.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(UserEdit.EditValue) Then
                MessageBox.Show("¡ ATENCION!, No se ha capturado la cuenta del usuario.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PasswordEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el valor del Password.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(FunctionEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el valor de la funcion.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PackageTextEdit.EditValue) Then
                MessageBox.Show(StringLookup.GetString(1663576271), "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PackageEdit.EditValue) Then
                MessageBox.Show(StringLookup.GetString(1663576334), "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If


            ' In license mode, the license number and a project chosen in the lookup are also
            ' required; that lookup is filled only after LicenseEdit_Validating has accepted a
            ' license.
            If _operationMode = 1 Then
                If String.IsNullOrEmpty(LicenseEdit.EditValue) Then
                    MessageBox.Show("¡ATENCION!, no se ha proporcionado el número de licenciado para el proyecto.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If


                'Se requiere obtener el identificador del proyecto
                If String.IsNullOrEmpty(ProjectLookup.EditValue) Then
                    MessageBox.Show("¡ATENCION!, no se ha encontrado el identificador del proyecto para el licenciamiento seleccionado.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

            End If


            Dim Import As New LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_Conf_Import_SPInfo
            Dim CLS_Import_SPBAL As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_Conf_Import_SPBAL

            With Import
                ' Database, service name and user are uppercased before saving, for example "prod"
                ' becomes "PROD"; the other text values are stored as entered.
                .DataBase = DatabaseEdit.EditValue.ToString().ToUpper()
                .Funcion = FunctionEdit.EditValue
                ' The record's Id comes from the value set by the caller, not from the project
                ' lookup.
                .Id = GetProjectId()
                .Origen = OriginCombo.EditValue
                .Paquete = PackageTextEdit.EditValue
                .Password = PasswordEdit.EditValue
                .Procedimiento = PackageEdit.EditValue
                .Protocolo = ProtocolCombo.EditValue
                .Puerto = PortEdit.EditValue
                .Service_Name = ServiceNameEdit.EditValue.ToString().ToUpper()
                .Servidor = ServerEdit.EditValue
                .USR = UserEdit.EditValue.ToString().ToUpper()
                .TablaCancelaciones = String.Empty

                ' Outside license mode, only MultiEmpresa is set explicitly to False; the license
                ' and project fields keep the defaults of a new CLS_Conf_Import_SPInfo.
                If _operationMode = 1 Then
                    .LicenciaM = LicenseEdit.EditValue
                    .MultiEmpresa = MultiCompanyCheck.Checked
                    ' ProjectLookup's ValueMember is "Id", so this is the Id of the chosen
                    ' CLS_ProjectInfo.
                    .Id_Proyecto = ProjectLookup.EditValue
                Else
                    .MultiEmpresa = False
                End If

                ' This form always saves with the create action.
                .TipoAcccion = Core.eTipoAccion.Crear

            End With

            ' If Save throws, the catch below shows the message and the form stays open, so the
            ' user can correct the values and save again.
            CLS_Import_SPBAL.Save(Import)

            MessageBox.Show("Se guardaron los datos correctamente.", "Guardar", MessageBoxButtons.OK)

            ' Reached only after a successful save.
            Close()
        Catch ex As Exception
            MessageBox.Show("No se guardaron los datos. Detalle:" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Tests the connection with the Oracle managed provider whatever origin is chosen, and saves
    ''' nothing.
    ''' </summary>
    Private Sub TestButton_Click(sender As System.Object, e As System.EventArgs) Handles TestButton.Click

        Dim OracleConn As Oracle.ManagedDataAccess.Client.OracleConnection

        Try

            ' Only the six fields used in the connection string are checked; function and package
            ' values are not needed for a test.
            If String.IsNullOrEmpty(ServerEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha proporcionado el nombre del servidor.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PortEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el valor del puerto.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(ServiceNameEdit.EditValue) Then
                MessageBox.Show(StringLookup.GetString(1663578033), "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(DatabaseEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el nombre de la base de datos.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(UserEdit.EditValue) Then
                MessageBox.Show("¡ ATENCION!, No se ha capturado la cuenta del usuario.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If String.IsNullOrEmpty(PasswordEdit.EditValue) Then
                MessageBox.Show("¡ATENCION!, no se ha capturado el valor del Password.", "INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If


            OracleConn = New Oracle.ManagedDataAccess.Client.OracleConnection

            ' The format receives six arguments in this order: protocol, server, port, service
            ' name, user and password, all trimmed, with service name and user uppercased to match
            ' what the save stores.
            OracleConn.ConnectionString = String.Format(StringLookup.GetString(1663576548), ProtocolCombo.Text.Trim, ServerEdit.Text.Trim, PortEdit.Text.Trim, ServiceNameEdit.Text.Trim.ToUpper(), UserEdit.Text.Trim.ToUpper, PasswordEdit.Text.Trim)

            ' Open is what proves the settings; any failure from it lands in the catch and is
            ' shown as the connection error.
            OracleConn.Open()
            OracleConn.Close()

            MessageBox.Show("Conexion Exitosa.", "ORACLE", MessageBoxButtons.OK)
        Catch ex As Exception
            MessageBox.Show("No es posible conectarse. Detalle:" & ex.Message, "ERROR DE INFORMACION", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Cuadros de Texto"

    ''' <summary>
    ''' Runs when focus leaves the license field; setting e.Cancel keeps focus in the field.
    ''' </summary>
    Private Sub LicenseEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LicenseEdit.Validating

        Try

            ' An empty field shows a notice but does not cancel, so the user can move on without a
            ' license.
            If String.IsNullOrEmpty(LicenseEdit.Text.Trim) Then
                MessageBox.Show("¡ATENCION!, no se ha proporcionado el número de licenciado válido para utilizar el licenciamiento.", String.Empty, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If Not String.IsNullOrEmpty(LicenseEdit.Text.Trim) Then

                ' Any length other than 19 characters is rejected: the field is cleared and focus
                ' stays. The length is taken on the untrimmed text, while the service calls below
                ' use the trimmed text.
                If LicenseEdit.Text.Length <> 19 Then
                    MessageBox.Show("¡ATENCION!, no se ha proporcionado el número de licenciado válido para utilizar el licenciamiento.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    LicenseEdit.Text = String.Empty
                    e.Cancel = True
                    Return
                End If

                If _licenseService Is Nothing Then
                    _licenseService = New CLS_LicenseServiceProxy()
                End If

                Dim availableTimeMessage As String = "Tiempo disponible para el servicio de licenciamiento {0}"
                String.Format(availableTimeMessage, _licenseService.LicenseServiceActive().ToString)

                ' The service returns Nothing for a license it does not find, which cancels the
                ' focus change below.
                _licenseInfo = _licenseService.GetLicense(LicenseEdit.Text.Trim)

                If _licenseInfo Is Nothing Then
                    MessageBox.Show("El número de licenciado capturado no es válido.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Return
                Else

                    If Not String.IsNullOrEmpty(LicenseEdit.Text.Trim) Then
                        ' When ValidateLicense returns False, the lookup keeps whatever data
                        ' source it had and focus is allowed to leave.
                        If _licenseService.ValidateLicense(_licenseInfo) Then

                            ' Projects are fetched by the license's serial key, not by the text
                            ' typed into the field.
                            Dim Projects As List(Of CLS_ProjectInfo) = _licenseService.GetProjects(_licenseInfo.SerialKey)

                            ProjectLookup.Properties.DataSource = Projects
                            ' Name is shown to the user while Id becomes the lookup's EditValue,
                            ' which the save handler stores in Id_Proyecto.
                            ProjectLookup.Properties.DisplayMember = "Name"
                            ProjectLookup.Properties.ValueMember = "Id"
                        End If
                    End If

                End If

            End If


        Catch ex As Exception
            ' Service failures are reported without cancelling, so focus can still leave the
            ' field.
            MessageBox.Show("Servicio de Licencia no disponible. Detalle" & ex.Message, _
                             String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub


#End Region


    ''' <summary>
    ''' Turns masking on or off for any DevExpress text edit passed in.
    ''' </summary>
    Private Sub SetPasswordChar(edit As DevExpress.XtraEditors.TextEdit, usePasswordChar As Boolean)

        edit.Properties.UseSystemPasswordChar = usePasswordChar

    End Sub

    ''' <summary>
    ''' The password is shown in plain text while the field has focus.
    ''' </summary>
    Private Sub PasswordEdit_Enter(sender As Object, e As System.EventArgs) Handles PasswordEdit.Enter

        SetPasswordChar(DirectCast(sender, DevExpress.XtraEditors.TextEdit), False)

    End Sub

    ''' <summary>
    ''' Masking is restored once focus leaves, so the password is hidden whenever the field is not
    ''' being edited.
    ''' </summary>
    Private Sub PasswordEdit_Leave(sender As Object, e As System.EventArgs) Handles PasswordEdit.Leave

        SetPasswordChar(DirectCast(sender, DevExpress.XtraEditors.TextEdit), True)

    End Sub
End Class
End Namespace
