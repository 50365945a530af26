''' <summary>
''' Control, field and column names of the service, payment and e-mail handlers. Written from
''' their callers: each value is the control or column the name gives.
''' </summary>
Public Module Mod_Formas

    ' Service console controls that are disabled while a factory service is open (SetControlsEnabled)
    Public Const FACTORY_SERVICE_COUNT As String = "ServiceCount"
    Public Const REF_CONSOLE_CONCEPTO As String = "CONCEPTO"
    Public Const REF_CONSOLE_IMPORTE As String = "IMPORTE"
    Public Const REF_CONSOLE_IMPORTEORIGINAL As String = "IMPORTEORIGINAL"
    Public Const REF_CONSOLE_IMPORTE_IVA_INCLUIDO As String = "IMPORTE_IVA_INCLUIDO"
    Public Const REF_CONSOLE_IVAORIGINAL As String = "IVAORIGINAL"
    Public Const REF_CONSOLE_DESCRIPCION As String = "DESCRIPCION"
    Public Const REF_CONSOLE_CANTIDAD As String = "CANTIDAD"
    Public Const REF_CONSOLE_PRECIO_UNITARIO As String = "PRECIO_UNITARIO"
    Public Const REF_CONSOLE_WEBPRICEADJ As String = "WEBPRICEADJ"
    Public Const REF_CONSOLE_WEBLBORIGINAL As String = "WEBLBORIGINAL"
    Public Const REF_CONSOLE_ESTATUS As String = "ESTATUS"
    Public Const REF_CONSOLE_USOCFDI As String = "USOCFDI"
    Public Const REF_CONSOLE_CODIGOSATUND As String = "CODIGOSATUND"
    Public Const REF_CONSOLE_CODIGOSATID As String = "CODIGOSATID"
    Public Const REF_CONSOLE_TAXCODES As String = "TAXCODES"
    ''' <summary>Type name, upper-cased, of the text controls.</summary>
    Public Const REF_CONSOLE_TXT_CONTROL As String = "TEXTBOX"

    ' Applied payments of a project (ValidarImporteContraPagos, SendProjectFinishedEmail)
    Public Const APPLIED_PAYMENT_TOTAL_PAY As String = "TotalPago"
    Public Const APPLIED_PAYMENT_TOTAL As String = "TotalAplicado"
    Public Const FLD_PAYMENT_FORMAT As String = "FormaPago"
    Public Const FLD_INVOICE As String = "Factura"
    Public Const FLD_COMPANY_NAME As String = "NombreEmpresa"
    Public Const FLD_STATUS_FACTURA As String = "EstatusFactura"
    ''' <summary>SAT payment method "pago en parcialidades o diferido".</summary>
    Public Const CLAVE_DE_PAGO_PPD As String = "PPD"
    Public Const ESTATUS_FACTURADA As String = "FACTURADA"

    ' Mail account of the Estuder database
    Public Const SELECT_ADM_MAIL As String = "SELECT MailHost, MailPort, MailUser, MailPassword FROM ADM_MAIL"
    Public Const MAIL_HOST As String = "MailHost"
    Public Const MAIL_PORT As String = "MailPort"
    Public Const MAIL_USER As String = "MailUser"
    Public Const MAIL_PASSWORD As String = "MailPassword"

    ' Integrator parameters as ParseFilterString splits them: the fields, and the operator and value
    Public ReadOnly KEY_CAMPO As String = StringLookup.dc(1078657947)
    Public ReadOnly KEY_VALORES_CAMPO As String = StringLookup.dc(1078661766)

End Module
