''' <summary>
''' Fields of the generated CFDs; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum CfdGenericFields
    CertificateSerialNumber
    CFDXML
    DigitalSeal
    Email
    FechaTimbrado
    FolioApprovalNumber
    FolioApprovalYear
    FolioNumber
    FolioSeries
    InvoiceDate
    OriginalString
    UUID
    Version
End Enum
