''' <summary>
''' The option keys of CancellationMenuOptions, each its own name; ValidaNET's PCAN (PCANM too)
''' starts the invoices' cancellation (PB_CANCELACION_FACTURAS, parameter 0 Facturak, 1 ValidaNET),
''' and the installer's "Comprobantes cancelados" row names the mass cancellation.
''' </summary>
Friend Module CancellationOptionKeys

    Public Const PRC_CFDI_ESTATUS As String = "PRC_CFDI_ESTATUS"
    Public Const PB_CANCELACION_CFDI_CMD As String = "PB_CANCELACION_CFDI_CMD"
    Public Const PC_CANCELACION_PRINCIPAL As String = "PC_CANCELACION_PRINCIPAL"
    Public Const PC_CANCELACION_RESPUESTA As String = "PC_CANCELACION_RESPUESTA"
    Public Const PV_CANCELACION_CHK As String = "PV_CANCELACION_CHK"
    Public Const PR_CONFIGURACION As String = "PR_CONFIGURACION"
    Public Const PRC_CFDI_RESPUESTA As String = "PRC_CFDI_RESPUESTA"
    Public Const PC_ACEPTAR_CANCELACION As String = "PC_ACEPTAR_CANCELACION"
    Public Const PC_RECHAZAR_CANCELACION As String = "PC_RECHAZAR_CANCELACION"
    Public Const PC_SATELITE_DOCUMENTO As String = "PC_SATELITE_DOCUMENTO"
    Public Const PC_SATELITE_XML As String = "PC_SATELITE_XML"
    Public Const PC_SATELITE_ACUSE As String = "PC_SATELITE_ACUSE"
    Public Const PC_CANCELACION_SECUNDARIA As String = "PC_CANCELACION_SECUNDARIA"
    Public Const PR_CFDI_ESTATUS As String = "PR_CFDI_ESTATUS"
    Public Const PC_DETALLE As String = "PC_DETALLE"
    Public Const PR_PAC_SETUP As String = "PR_PAC_SETUP"
    Public Const PB_CANCELACION_CFDI As String = "PB_CANCELACION_CFDI"
    Public Const PR_NOTIFICACION_PRUEBA As String = "PR_NOTIFICACION_PRUEBA"
    Public Const PC_ULTIMO_DOCUMENTO As String = "PC_ULTIMO_DOCUMENTO"
    Public Const PC_CANCELACION_CFD As String = "PC_CANCELACION_CFD"
    Public Const PC_CANCELACION_NOMINA As String = "PC_CANCELACION_NOMINA"
    Public Const PC_CANCELACION_CFDI As String = "PC_CANCELACION_CFDI"
    Public Const PV_CANCELACION_DETALLE As String = "PV_CANCELACION_DETALLE"
    Public Const PR_CONSULTAR_ESTATUS As String = "PR_CONSULTAR_ESTATUS"
    Public Const PC_CFDI_INDICE As String = "PC_CFDI_INDICE"
    Public Const PR_CANCELACION_CONFIG As String = "PR_CANCELACION_CONFIG"
    Public Const PB_CANCELACION_FACTURAS As String = "PCAN"

    ''' <summary>The pipe the satellite installer listens on while a satellite's check runs.</summary>
    Public Const GUIDPIPE As String = LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.PipeServerName

End Module
