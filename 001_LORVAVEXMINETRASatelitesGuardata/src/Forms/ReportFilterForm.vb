' Collects a date range and an S/N flag, builds a comma-separated list of origins from the current
' user's permissions for the chosen satellite, and opens a report. CurrentSatellite decides which
' permission slots are read and how the report is shown. For AuditaNET, a viewer dialog receives
' the dates, origins and connection string directly. Otherwise, a report definition is looked up
' by name and run with an ordered parameter list.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace Forms
Public Class ReportFilterForm

#Region "Member Types"
    Public Enum SatelliteType
        Guardata = 0
        AuditaNET = 1
    End Enum
#End Region

    ''' <summary>
    ''' The caller sets this before the accept button is pressed; if it is never set it stays
    ''' Guardata, the enum's zero value.
    ''' </summary>
    Public CurrentSatellite As SatelliteType

    Private Sub ReportFilterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both dates start at today, so an untouched form covers a single day.
        DateEdit1.EditValue = Now.Date
        DateEdit2.EditValue = Now.Date

        FormNameBarStaticItem.Caption = Me.Name
        UserNameBarStaticItem.Caption = gUsuario.Iniciales
    End Sub

    Private Sub SimpleButton_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton_Aceptar.Click

        Dim _Origen As String = String.Empty
        Dim dn As New Core.BusinessLayer.CLS_PermissionBAL
        Dim _perm As CLS_PERMISOS
        If CurrentSatellite = SatelliteType.Guardata Then
            _perm = dn.GetUserPermissionsOverGuardata()
            If _perm IsNot Nothing Then
                ' Guardata reads permission slots 2 to 4, while AuditaNET reads 0 to 2; the If
                ' adds a comma only after the first origin. Example: slots 2 and 4 true gives
                ' "Clientes,Recibos de Nómina". With no permissions, or _perm Nothing, _Origen
                ' stays empty.
                If _perm(2) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Clientes", "Clientes")
                If _perm(3) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Proveedores", "Proveedores")
                If _perm(4) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Recibos de Nómina", "Recibos de Nómina")
            End If
        End If
        If CurrentSatellite = SatelliteType.AuditaNET Then
            _perm = dn.GetUserPermissionsOverAuditaNet()
            If _perm IsNot Nothing Then
                If _perm(0) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Clientes", "Clientes")
                If _perm(1) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Proveedores", "Proveedores")
                If _perm(2) = True Then _Origen = _Origen & If(_Origen <> String.Empty, ",Recibos de Nómina", "Recibos de Nómina")
            End If
        End If

        ' Positional order is start date, end date, origins, flag.
        Dim colParam As New ArrayList
        colParam.Add(DateEdit1.EditValue)
        colParam.Add(DateEdit2.EditValue)
        colParam.Add(_Origen)
        Dim _SelloOrNo As String = ""
        ' Only S or N in either case is kept, upper-cased; anything else, blank included, becomes
        ' N.
        If Convert.ToString(TextEditMostrar.EditValue).ToUpper = "N" Or Convert.ToString(TextEditMostrar.EditValue).ToUpper = "S" Then
            _SelloOrNo = TextEditMostrar.EditValue.ToString.ToUpper
        Else
            _SelloOrNo = "N"
        End If
        colParam.Add(_SelloOrNo)

        ' colParam is used only by the stored report branch below.
        If CurrentSatellite = SatelliteType.AuditaNET Then
            Dim _reporte As New Visor_Reporte
            _reporte.CurrentSatellite = CurrentSatellite
            _reporte._ConexionBd = CONFIG.CONN_STRING_BOOK
            _reporte._Fecha_inicio = CType(Me.DateEdit1.EditValue, Date)
            _reporte._Fecha_fin = CType(Me.DateEdit2.EditValue, Date)
            _reporte._Origen = _Origen
            _reporte.ShowDialog()
            _reporte.Dispose()
            _reporte = Nothing
        Else
            Dim oblReport As New BusinessLayer.CLS_ReportBAL
            Dim oetReportInfo As New EntityObjects.CLS_ReportInfo

            ' The report definition is found by name, and its Id is run with colParam.
            oetReportInfo = oblReport.GetReport(If(CurrentSatellite = SatelliteType.Guardata, "Guardata_Comprobantes", "AuditaNET_Comprobantes"))

            Dim oGLOReport As New WinForms.eBook.CLS_Report
            oGLOReport.PerformReport(oetReportInfo.Id, colParam, 0)
            oGLOReport = Nothing
        End If


    End Sub

    Private Sub SimpleButton_cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton_cancelar.Click
        Me.Close()
    End Sub

    Private Sub DateEdit2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateEdit2.KeyPress
        ' Pressing Enter in the end date field acts as the accept button.
        If e.KeyChar = ChrW(Keys.Enter) Then SimpleButton_Aceptar.PerformClick()
    End Sub
End Class
End Namespace
