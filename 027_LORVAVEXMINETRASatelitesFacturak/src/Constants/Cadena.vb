''' <summary>
''' Texts the interface composes: the mail addresses of a queued invoice and the separator of related UUIDs; the account of payments is looked up by its own name.
''' </summary>
Public NotInheritable Class Cadena
    Public Const CtaContablePorPagoCadena As String = "CtaContablePorPagoCadena"
    Public NotInheritable Class Diagnostic
        Public Const SeparadorPunto As String = ",{0}"
    End Class
    Public Const InvoiceSendCopyTo As String = ";{0}"
    Public Const MailInQueue As String = "{0}{1}"
End Class
