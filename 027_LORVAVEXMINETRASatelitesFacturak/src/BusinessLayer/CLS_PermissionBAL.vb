' Registers four systems (Facturak, Valida.NET, Guardata and AuditaNet) in the core system catalog
' and reads the current user's permissions on each of them. Each region pairs a Verify method with
' a Get method. The Verify method looks the system up by its fixed code, saves a new catalog entry
' when none with a positive Id exists, and then creates that system's numbered permissions. The
' Get method looks up the same code and asks CLS_PERMISOS for the global current user's
' permissions on the system Id it finds. The code literal is the only link between the two methods
' of a region, and both methods log errors to the console and rethrow them with a Spanish message.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

Namespace BusinessLayer
''' <summary>
''' The class holds no state, since every method builds its own CLS_System and CLS_Permission. A Get
''' method can only return something other than Nothing once the matching system has been
''' registered, for example by its Verify method.
''' </summary>
Public Class CLS_PermissionBAL
#Region "Facturak"
    Public Function VerifyFacturakPermissions() As Boolean
        Try
            Dim lBusinessSystem As New CLS_System()
            ' The lookup key is the system Code. An entity that is Nothing or has Id <= 0 counts
            ' as not registered and leads to the create branch below.
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_eFacturasCore_Facturak")
            Dim lNewSystemId As Integer = 0

            If (lEntity Is Nothing OrElse lEntity.Id <= 0) Then
                lEntity = New CLS_SystemInfo()
                lEntity.Code = "eFacturasCore_eFacturasCore_Facturak"
                lEntity.Description = "Facturak de LORVAVEX, Powered by Minetra"
                ' The value returned by Save is taken as the new system Id. If it is 0 or less,
                ' the check below stops the method before any permission is written.
                lNewSystemId = lBusinessSystem.Save(lEntity)
            Else
                lNewSystemId = lEntity.Id
            End If

            If (lNewSystemId <= 0) Then
                ' Nothing in a Boolean function converts to False, so callers see False when the
                ' system could not be saved.
                Return Nothing
            End If

            Dim lPermission As New CLS_Permission()

            ' Each call passes the system Id, a permission number, a Spanish label and a flag.
            ' Numbers 5–9 and 19 are skipped. The flag is True for numbers 0 through 18 and False
            ' for the Ventas numbers 20 through 24.
            lPermission.CreateSystemPermission(lNewSystemId, 0, "Acceso a Facturak de LORVAVEX, Powered by Minetra", True)
            lPermission.CreateSystemPermission(lNewSystemId, 1, "Menús del Módulo de FE", True)
            lPermission.CreateSystemPermission(lNewSystemId, 2, "Menú Compras", True)
            lPermission.CreateSystemPermission(lNewSystemId, 3, "Menú Ventas", True)
            lPermission.CreateSystemPermission(lNewSystemId, 4, "Menú Tablas", True)
            lPermission.CreateSystemPermission(lNewSystemId, 10, "Menú Procesos", True)
            lPermission.CreateSystemPermission(lNewSystemId, 11, "Menú Finanzas", True)
            lPermission.CreateSystemPermission(lNewSystemId, 12, "Menú Exportación", True)
            lPermission.CreateSystemPermission(lNewSystemId, 13, "Menú Reportes", True)
            lPermission.CreateSystemPermission(lNewSystemId, 14, "Menú Callcenter", True)
            lPermission.CreateSystemPermission(lNewSystemId, 15, "Compras - Facturas", True)
            lPermission.CreateSystemPermission(lNewSystemId, 16, "Compras - Importaciones 5", True)
            lPermission.CreateSystemPermission(lNewSystemId, 17, "Compras - Comprobante Electrónico de Retención (CER)", True)
            lPermission.CreateSystemPermission(lNewSystemId, 18, "Compras - Invalidaciones (Comprobantes Electrónicos)", True)
            lPermission.CreateSystemPermission(lNewSystemId, 20, "Ventas - Facturas - Consignaciones", False)
            lPermission.CreateSystemPermission(lNewSystemId, 21, "Ventas - Facturas - Consignaciones Egresos", False)
            lPermission.CreateSystemPermission(lNewSystemId, 22, "Ventas - Comprobante Electrónico de Retención (CER)", False)
            lPermission.CreateSystemPermission(lNewSystemId, 23, "Ventas - Invalidaciones", False)
            lPermission.CreateSystemPermission(lNewSystemId, 24, "Ventas - Nota Débito", False)
            ' True is reached only after all nineteen calls return. An exception in any call skips
            ' the remaining calls and goes to the Catch block.
            Return True

        Catch ex As Exception
            ' Only ex.Message is copied into the new exception, so callers get the Spanish prefix
            ' and the original text but not the original exception object.
            Dim message As String = String.Format("Error al crear la asignación de permisos para Facturak: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no entity with a positive Id exists for the Facturak code. Otherwise it
    ''' returns whatever GetAllPerms_ gives for that Id and the current user.
    ''' </summary>
    Public Function GetUserPermissionsOverFacturak() As PROCNASA.Classes.CLS_PERMISOS
        Dim lUserPerms As PROCNASA.Classes.CLS_PERMISOS = Nothing

        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_eFacturasCore_Facturak")

            If (lEntity IsNot Nothing AndAlso lEntity.Id > 0) Then
                ' PROCNASA.GLOBAL.gUsuario must be set before this call. If it is Nothing, reading
                ' ID throws, and the Catch rethrows with the message below.
                lUserPerms = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(lEntity.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al obtener los permisos del usuario sobre Facturak: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return lUserPerms
    End Function
#End Region

#Region "Valida.NET"
    ''' <summary>
    ''' Follows the same lookup-or-create flow under the code eFacturasCore_Valida, but the
    ''' permissions are created inside If (lNewSystemId &gt; 0). When the Id is 0 or less, no
    ''' permission is created, execution reaches End Function, and the Boolean default False is
    ''' returned.
    ''' </summary>
    Public Function VerifyValidaNETPermissions() As Boolean
        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_Valida")
            Dim lNewSystemId As Integer = 0

            If (lEntity Is Nothing OrElse lEntity.Id <= 0) Then
                lEntity = New CLS_SystemInfo()
                lEntity.Code = "eFacturasCore_Valida"
                lEntity.Description = "Valida.NET"
                lNewSystemId = lBusinessSystem.Save(lEntity)
            Else
                lNewSystemId = lEntity.Id
            End If

            If (lNewSystemId > 0) Then
                Dim lPermission As New CLS_Permission()

                ' All three permissions of this system are created with the flag False.
                lPermission.CreateSystemPermission(lNewSystemId, 0, "Acceso a Valida.NET", False)
                lPermission.CreateSystemPermission(lNewSystemId, 1, "Realizar actualización de credenciales en Valida", False)
                lPermission.CreateSystemPermission(lNewSystemId, 2, "Compras - Invalidaciones (Comprobantes Electrónicos)", False)
                Return True
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al crear la asignación de permisos para Valida.NET: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the Facturak lookup. The code string here must be the same literal that
    ''' VerifyValidaNETPermissions registers.
    ''' </summary>
    Public Function GetUserPermissionsOverValidaNET() As PROCNASA.Classes.CLS_PERMISOS
        Dim lUserPerms As PROCNASA.Classes.CLS_PERMISOS = Nothing

        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_Valida")

            If (lEntity IsNot Nothing AndAlso lEntity.Id > 0) Then
                lUserPerms = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(lEntity.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al obtener los permisos del usuario sobre Valida.NET: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return lUserPerms
    End Function
#End Region

#Region "Guardata"
    ''' <summary>
    ''' Uses the code eFacturasCore_Guardata and creates permission numbers 0 through 5. As in the
    ''' Valida.NET method, an Id of 0 or less skips creation and returns False.
    ''' </summary>
    Public Function VerifyGuardataPermissions() As Boolean
        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_Guardata")
            Dim lNewSystemId As Integer = 0

            If (lEntity Is Nothing OrElse lEntity.Id <= 0) Then
                lEntity = New CLS_SystemInfo()
                lEntity.Code = "eFacturasCore_Guardata"
                lEntity.Description = "Catálogo de documentos escaneados"
                lNewSystemId = lBusinessSystem.Save(lEntity)
            Else
                lNewSystemId = lEntity.Id
            End If

            If (lNewSystemId > 0) Then
                Dim lPermission As New CLS_Permission()

                lPermission.CreateSystemPermission(lNewSystemId, 0, "Realizar actualización de credenciales en Valida", False)
                lPermission.CreateSystemPermission(lNewSystemId, 1, "Acceso a guardar un documento en Guardata", False)
                ' Numbers 2, 3 and 4 are the only Guardata permissions created with the flag True.
                lPermission.CreateSystemPermission(lNewSystemId, 2, "Acceso a ver el documento escaneado desde una Orden de Compra en Facturak", True)
                lPermission.CreateSystemPermission(lNewSystemId, 3, "Acceso a ver el documento escaneado desde Auditanet", True)
                lPermission.CreateSystemPermission(lNewSystemId, 4, "Acceso a ver el documento escaneado desde una Factura en Facturak", True)
                lPermission.CreateSystemPermission(lNewSystemId, 5, "Acceso a ver documentos escaneados desde el Monitor en Auditanet", False)
                Return True
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al crear la asignación de permisos para Guardata: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the other Get methods, keyed on eFacturasCore_Guardata. It returns Nothing
    ''' while that code is not registered.
    ''' </summary>
    Public Function GetUserPermissionsOverGuardata() As PROCNASA.Classes.CLS_PERMISOS
        Dim lUserPerms As PROCNASA.Classes.CLS_PERMISOS = Nothing

        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_Guardata")

            If (lEntity IsNot Nothing AndAlso lEntity.Id > 0) Then
                lUserPerms = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(lEntity.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al obtener los permisos del usuario sobre Guardata: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return lUserPerms
    End Function
#End Region

#Region "Auditanet"
    ''' <summary>
    ''' Uses the code eFacturasCore_AuditaNet. The permission numbers run from 0 through 6 with no
    ''' gaps.
    ''' </summary>
    Public Function VerifyAuditaNetPermissions() As Boolean
        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_AuditaNet")
            Dim lNewSystemId As Integer = 0

            If (lEntity Is Nothing OrElse lEntity.Id <= 0) Then
                lEntity = New CLS_SystemInfo()
                lEntity.Code = "eFacturasCore_AuditaNet"
                lEntity.Description = "AuditaNet"
                lNewSystemId = lBusinessSystem.Save(lEntity)
            Else
                lNewSystemId = lEntity.Id
            End If

            If (lNewSystemId > 0) Then
                Dim lPermission As New CLS_Permission()

                lPermission.CreateSystemPermission(lNewSystemId, 0, "Acceso a ver el documento escaneado desde una Orden de Compra en Facturak", True)
                lPermission.CreateSystemPermission(lNewSystemId, 1, "Menú preferencias", True)
                lPermission.CreateSystemPermission(lNewSystemId, 2, "Acceso a ver el documento escaneado desde una Factura en Facturak", True)
                lPermission.CreateSystemPermission(lNewSystemId, 3, "Acceso a ver el documento escaneado desde el Monitor", True)
                ' Number 4 is the only AuditaNet permission created with the flag False.
                lPermission.CreateSystemPermission(lNewSystemId, 4, "Configuración ADMIN Monitor", False)
                lPermission.CreateSystemPermission(lNewSystemId, 5, "Eliminación de visto bueno liberado", True)
                lPermission.CreateSystemPermission(lNewSystemId, 6, "Botón de Procesar visto bueno", True)
                Return True
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al crear la asignación de permisos para AuditaNet: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the other Get methods, keyed on eFacturasCore_AuditaNet, and it depends on
    ''' the same global user.
    ''' </summary>
    Public Function GetUserPermissionsOverAuditaNet() As PROCNASA.Classes.CLS_PERMISOS
        Dim lUserPerms As PROCNASA.Classes.CLS_PERMISOS = Nothing

        Try
            Dim lBusinessSystem As New CLS_System()
            Dim lEntity As CLS_SystemInfo = lBusinessSystem.GetEntityObject("eFacturasCore_AuditaNet")

            If (lEntity IsNot Nothing AndAlso lEntity.Id > 0) Then
                lUserPerms = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(lEntity.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
            End If
        Catch ex As Exception
            Dim message As String = String.Format("Error al obtener los permisos del usuario sobre AuditaNet: {0}.", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return lUserPerms
    End Function
#End Region

End Class
End Namespace
