''' <summary>
''' Fields of the receipts' book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum ComprobanteGenericFields
    Aduana
    AgrupacionId
    CertificadoSAT
    ClaveCliente
    Departamento
    Descuento
    EmisorClave
    EmisorName
    EmisorRFC
    EstadoPagado
    EstatusCancelacion
    EstatusRelacion
    FechaPedimento
    FolioCancelacion
    IDCliente
    IsCancelled
    IsCancelledInGuardata
    IsInGuardata
    IsPaid
    IsProgramado
    ISRRetenido
    IsSent
    IsValid
    IVA
    IVARetenido
    LugarExpedicion
    Moneda
    NumeroControl
    NumeroOrden
    NumeroRemision
    OperationBookId
    OperationId
    OperationType
    Paridad
    Pedimento
    PSECFDI
    PSECFDICAN
    ReceptorName
    ReceptorResponse
    ReceptorRFC
    SerieId
    SubTotal
    Sucursal
    TasaIVA
    TimbreDigital
    Total
    TotalEnLetras
End Enum
