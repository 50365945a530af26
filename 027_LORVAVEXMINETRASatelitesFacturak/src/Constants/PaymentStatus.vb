''' <summary>
''' Payment statuses; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum PaymentStatus
    UnPaid
End Enum
