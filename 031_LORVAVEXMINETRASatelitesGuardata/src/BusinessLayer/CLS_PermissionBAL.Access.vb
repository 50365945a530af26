Namespace BusinessLayer

    ' The permission numbers of each module, which the first commit does not hold. A number is the
    ' id_right that CLS_PERMISOS indexes, so each enum counts from 0 in the order the Verify method
    ' creates the permissions; the callers read them by number (Guardata: 1 SAT validation,
    ' 2 customers, 3 suppliers, 4 payroll; AuditaNET: 0 customers, 1 suppliers, 2 payroll,
    ' 6 the SAT request monitor).

    ''' <summary>FACTURAK's permissions (system code EFACT).</summary>
    Public Enum FACTURAK_ACCESS
        ADD = 0
        EDIT = 1
        VIEW = 2
        GET_CAPTURE_ADDENDA = 3
        GENERAR_CFD = 4
        VIEW_FACTURA = 5
        SEND_FACTURA = 6
        CANCEL_SEND_FACTURA = 7
        VIEW_XML = 8
        EDIT_ADDENDA = 9
        COPY = 10
        CANCEL_FACTURA = 11
        EXPORT_XML = 12
        VALIDAR_SAT = 13
        DELETE_COMPROBANTE_FIXED = 14
        PAGAR_FACTURAS = 15
        PAGAR_FACTURAJE = 16
        CANCELACIONES_PENDIENTES = 17
    End Enum

    ''' <summary>VALIDANET's permissions (system code EVALID).</summary>
    Public Enum VALIDANET_ACCESS
        MARCAR_COMO_PAGADO = 0
        PERMITIR_CANCELAR = 1
        VALIDAR_SAT = 2
    End Enum

    ''' <summary>Guardata's permissions.</summary>
    Public Enum GUARDAT_ACCESS
        PERMITIR_CANCELAR = 0
        VALIDAR_SAT = 1
        VER_COMPROBANTES_CLIENTES = 2
        VER_COMPROBANTES_PROVEEDORES = 3
        VER_COMPROBANTES_NOMINA = 4
        PERMITIR_CANCELAR_EN_SAT = 5
    End Enum

    ''' <summary>AuditaNET's permissions.</summary>
    Public Enum AUDITANET_ACCESS
        VER_COMPROBANTES_CLIENTES = 0
        VER_COMPROBANTES_PROVEEDORES = 1
        VER_COMPROBANTES_NOMINA = 2
        VER_COMPROBANTE_NOMINA_X_TRABAJADOR = 3
        PERMITIR_LIMPIAR_BITACORA_SAT = 4
        AUDITORIA_NOMINA = 5
        MONITOR_SOLICITUD_SAT = 6
    End Enum

End Namespace
