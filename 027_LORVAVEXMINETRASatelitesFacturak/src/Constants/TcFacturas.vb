''' <summary>
''' Tally of the documents the XML import has taken, by kind (CFD and CFDI invoices and credit
''' notes, payments): each import of a kind adds one to its count.
''' </summary>
Public NotInheritable Class TcFacturas
    Public Shared Property Facturas As Integer
    Public Shared Property FacturasCFD As Integer
    Public Shared Property Notas As Integer
    Public Shared Property NotasCFD As Integer
    Public Shared Property Pagos As Integer

    Public Shared Sub ImportarFactura()
        Facturas += 1
    End Sub

    Public Shared Sub ImportarFacturaCFD()
        FacturasCFD += 1
    End Sub

    Public Shared Sub ImportarNota()
        Notas += 1
    End Sub

    Public Shared Sub ImportarNotaCFD()
        NotasCFD += 1
    End Sub

    Public Shared Sub ImportarPago()
        Pagos += 1
    End Sub
End Class
