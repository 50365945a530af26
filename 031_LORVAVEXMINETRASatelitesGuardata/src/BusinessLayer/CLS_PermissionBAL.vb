' Registers four systems in the system catalog under the codes EFACT, EVALID, EGUARDA and AUDITA,
' attaches a fixed permission list to each, and reads the current user's permissions over any one
' of them. Each code has a pair of methods. The Verify method looks the code up through
' CLS_System, saves a new CLS_SystemInfo when no row with a positive Id is found, and then calls
' CLS_Permission.CreateSystemPermission once per permission with that Id. The
' GetUserPermissionsOver method looks up the same code and passes its Id, along with the global
' gUsuario's ID, Puesto and GroupId, to CLS_PERMISOS.GetAllPerms_; it finds nothing until the
' matching Verify method has stored the system row. Every method writes a failure message to the
' console and rethrows it as a new Exception that carries only that text.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace BusinessLayer
''' <summary>
''' Stateless: each method creates its own CLS_System and CLS_Permission objects, so calls share
''' nothing except the global gUsuario.
''' </summary>
Public Class CLS_PermissionBAL
    ''' <summary>
    ''' Returns True once the permissions have been requested. If no positive system Id can be found
    ''' or saved, the function ends without an explicit Return, so Visual Basic hands back the
    ''' default, False.
    ''' </summary>
    Public Function VerifyFacturakPermissions() As Boolean
        Try

            Dim Sys_ As New CLS_System
            ' The system code is the lookup key; the same literal must match in the Get method
            ' further down, or the two halves of the pair will refer to different systems.
            Dim SisInfo As CLS_SystemInfo = Sys_.GetEntityObject("EFACT")
            Dim _SysId As Integer = 0
            ' A null result and an Id of zero or less are both treated as "not registered", so a
            ' lookup returning an empty entity with Id 0 also triggers a save.
            If (SisInfo Is Nothing OrElse SisInfo.Id <= 0) Then
                SisInfo = New CLS_SystemInfo
                With SisInfo
                    .Code = "EFACT"
                    .Description = "FACTURAK"
                End With
                ' The value returned by Save is used directly as the new Id. For example, if Save
                ' returns 12, all eighteen permissions below are attached to system 12; a return
                ' of 0 skips them all.
                _SysId = Sys_.Save(SisInfo)
            Else
                _SysId = SisInfo.Id
            End If
            ' The calls below run the same way whether the system row was just saved or already
            ' existed, so repeated calls repeat every CreateSystemPermission request.
            If (_SysId > 0) Then
                Dim Prms As New CLS_Permission
                ' Each call pairs an enum value from FACTURAK_ACCESS with a display label and a
                ' flag. The first fourteen pass True and the last four pass False; what the flag
                ' does is decided inside CreateSystemPermission.
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.ADD, "Nueva Pre-Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.EDIT, "Editar Pre-Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.VIEW, "Visualizar Pre-Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.GET_CAPTURE_ADDENDA, "Capturar Addenda", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.GENERAR_CFD, "Generar CFD", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.VIEW_FACTURA, "Visualizar Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.SEND_FACTURA, "Enviar Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.CANCEL_SEND_FACTURA, "Descartar Envio", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.VIEW_XML, "Visualizar XML", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.EDIT_ADDENDA, "Modificar Addenda", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.COPY, "Copiar Pre-Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.CANCEL_FACTURA, "Cancelar Factura", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.EXPORT_XML, "Exportar XML", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.VALIDAR_SAT, "Validar En SAT", True)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.DELETE_COMPROBANTE_FIXED, "Eliminar Factura Fija", False)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.PAGAR_FACTURAS, "Pagar Facturas", False)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.PAGAR_FACTURAJE, "Pagar x Facturaje", False)
                Prms.CreateSystemPermission(_SysId, FACTURAK_ACCESS.CANCELACIONES_PENDIENTES, "Cancelaciones Pendientes", False)
                ' Only this path returns True explicitly; an exception from any
                ' CreateSystemPermission call skips it and goes to the Catch block.
                Return True
            End If
        Catch ex As Exception
            ' Only ex.Message survives in the rethrown exception. The original exception type and
            ' stack trace are not passed on, so callers see a plain Exception.
            Dim Error_ As String = String.Format("CLS_PermisionBAL.VerifyFacturakPermissions: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when EFACT is not registered, because execution leaves the If without a
    ''' Return. Callers must null-check the result or run VerifyFacturakPermissions first.
    ''' </summary>
    Public Function GetUserPermissionsOverFacturak() As CLS_PERMISOS
        Try

            Dim SisInfo As CLS_SystemInfo = (New CLS_System).GetEntityObject("EFACT")
            If (SisInfo IsNot Nothing AndAlso SisInfo.Id > 0) Then
                ' The permission set is resolved from four inputs: the system Id, plus the current
                ' user's ID, Puesto and GroupId taken from the global gUsuario at call time.
                Return CLS_PERMISOS.GetAllPerms_(SisInfo.Id, gUsuario.ID, gUsuario.Puesto, gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermissionBAL.GetUserPermissionsOverFacturak: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as the EFACT method, for code EVALID, with three permissions that all pass
    ''' False as the flag.
    ''' </summary>
    Public Function VerifyValidaNETPermissions() As Boolean
        Try

            Dim Sys_ As New CLS_System
            Dim SisInfo As CLS_SystemInfo = Sys_.GetEntityObject("EVALID")
            Dim _SysId As Integer = 0
            If (SisInfo Is Nothing OrElse SisInfo.Id <= 0) Then
                SisInfo = New CLS_SystemInfo
                With SisInfo
                    .Code = "EVALID"
                    .Description = "VALIDANET"
                End With
                _SysId = Sys_.Save(SisInfo)
            Else
                _SysId = SisInfo.Id
            End If
            ' As above, a non-positive Id from Save leaves the function without registering
            ' anything and with a return value of False.
            If (_SysId > 0) Then
                Dim Prms As New CLS_Permission
                Prms.CreateSystemPermission(_SysId, VALIDANET_ACCESS.MARCAR_COMO_PAGADO, "Marcar Como Pagado", False)
                Prms.CreateSystemPermission(_SysId, VALIDANET_ACCESS.PERMITIR_CANCELAR, "Permitir Cancelar", False)
                Prms.CreateSystemPermission(_SysId, VALIDANET_ACCESS.VALIDAR_SAT, "Validar En SAT", False)
                Return True
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermisionBAL.VerifyValidaNETPermissions: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing if EVALID has no stored row with a positive Id.
    ''' </summary>
    Public Function GetUserPermissionsOverValidaNET() As CLS_PERMISOS
        Try

            Dim SisInfo As CLS_SystemInfo = (New CLS_System).GetEntityObject("EVALID")
            If (SisInfo IsNot Nothing AndAlso SisInfo.Id > 0) Then
                Return CLS_PERMISOS.GetAllPerms_(SisInfo.Id, gUsuario.ID, gUsuario.Puesto, gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermissionBAL.GetUserPermissionsOverValidaNET: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Same lookup-or-save pattern for code EGUARDA, registering six GUARDAT_ACCESS permissions.
    ''' </summary>
    Public Function VerifyGuardataPermissions() As Boolean
        Try

            Dim Sys_ As New CLS_System
            Dim SisInfo As CLS_SystemInfo = Sys_.GetEntityObject("EGUARDA")
            Dim _SysId As Integer = 0
            If (SisInfo Is Nothing OrElse SisInfo.Id <= 0) Then
                SisInfo = New CLS_SystemInfo
                With SisInfo
                    .Code = "EGUARDA"
                    .Description = "GUARDATA"
                End With
                _SysId = Sys_.Save(SisInfo)
            Else
                _SysId = SisInfo.Id
            End If
            If (_SysId > 0) Then
                Dim Prms As New CLS_Permission
                ' The flags are mixed in this group: the two cancel permissions and the validation
                ' permission pass False, while the three view permissions pass True.
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.PERMITIR_CANCELAR, "Permitir Cancelar", False)
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.VALIDAR_SAT, "Validar en SAT", False)
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.VER_COMPROBANTES_CLIENTES, "Ver Comprobantes Clientes", True)
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.VER_COMPROBANTES_PROVEEDORES, "Ver Commprobantes Proveedores", True)
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.VER_COMPROBANTES_NOMINA, "Ver Comprobantes Nomina", True)
                Prms.CreateSystemPermission(_SysId, GUARDAT_ACCESS.PERMITIR_CANCELAR_EN_SAT, "Permitir Cancelar en SAT", False)
                Return True
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermisionBAL.VerifyGuardataPermissions: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing if EGUARDA is not yet registered. Otherwise it returns whatever GetAllPerms_
    ''' builds for the current gUsuario.
    ''' </summary>
    Public Function GetUserPermissionsOverGuardata() As CLS_PERMISOS
        Try

            Dim SisInfo As CLS_SystemInfo = (New CLS_System).GetEntityObject("EGUARDA")
            If (SisInfo IsNot Nothing AndAlso SisInfo.Id > 0) Then
                Return CLS_PERMISOS.GetAllPerms_(SisInfo.Id, gUsuario.ID, gUsuario.Puesto, gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermissionBAL.GetUserPermissionsOverGuardata: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern for code AUDITA, whose description is AUDITANET, registering seven
    ''' AUDITANET_ACCESS permissions.
    ''' </summary>
    Public Function VerifyAuditaNetPermissions() As Boolean
        Try

            Dim Sys_ As New CLS_System
            Dim SisInfo As CLS_SystemInfo = Sys_.GetEntityObject("AUDITA")
            Dim _SysId As Integer = 0
            If (SisInfo Is Nothing OrElse SisInfo.Id <= 0) Then
                SisInfo = New CLS_SystemInfo
                With SisInfo
                    .Code = "AUDITA"
                    .Description = "AUDITANET"
                End With
                _SysId = Sys_.Save(SisInfo)
            Else
                _SysId = SisInfo.Id
            End If
            If (_SysId > 0) Then
                Dim Prms As New CLS_Permission
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.VER_COMPROBANTES_CLIENTES, "Ver Comprobantes Clientes", True)
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.VER_COMPROBANTES_PROVEEDORES, "Ver Comprobantes Proveedores", True)
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.VER_COMPROBANTES_NOMINA, "Ver Comprobantes Nomina", True)
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.VER_COMPROBANTE_NOMINA_X_TRABAJADOR, "Ver Comprobantes Por Trabajador", True)
                ' This is the only entry in the AUDITA group that passes False; the other six pass
                ' True.
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.PERMITIR_LIMPIAR_BITACORA_SAT, "Permitir Limpiar Bitácora SAT", False)
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.AUDITORIA_NOMINA, "Auditar Nomina", True)
                Prms.CreateSystemPermission(_SysId, AUDITANET_ACCESS.MONITOR_SOLICITUD_SAT, "Abrir Monitor Solicitudes SAT", True)
                Return True
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermisionBAL.VerifyAuditaNetPermissions: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when AUDITA is missing. The console message and rethrow follow the same
    ''' format as the other Get methods.
    ''' </summary>
    Public Function GetUserPermissionsOverAuditaNet() As CLS_PERMISOS
        Try

            Dim SisInfo As CLS_SystemInfo = (New CLS_System).GetEntityObject("AUDITA")
            If (SisInfo IsNot Nothing AndAlso SisInfo.Id > 0) Then
                Return CLS_PERMISOS.GetAllPerms_(SisInfo.Id, gUsuario.ID, gUsuario.Puesto, gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim Error_ As String = String.Format("CLS_PermissionBAL.GetUserPermissionsOverAuditaNet: {0}", ex.Message)
            Console.WriteLine(Error_)
            Throw New Exception(Error_)
        End Try
    End Function
End Class
End Namespace
