''' <summary>
''' Column names and states of the inventory documents (header, detail, return detail). Written
''' from their callers: each value is the column the name gives, as the handlers' own SQL and
''' cell names spell them.
''' </summary>
Public NotInheritable Class ConstantsConceptos

    Public NotInheritable Class ConstantsEncabezado
        Public Const NumDcto As String = "NumDcto"
        Public Const NumDctoRef As String = "NumDctoRef"
        Public Const TipoDocumento As String = "TipoDocumento"
        Public Const Estado As String = "Estado"
        Public Const CodigoUsuario As String = "CodigoUsuario"
    End Class

    Public NotInheritable Class ConstantsDetalle
        Public Const CodProducto As String = "CodProducto"
        Public Const Cantidad As String = "Cantidad"
        Public Const CantidadSoli As String = "CantidadSoli"
        Public Const PrdReservado As String = "PrdReservado"
        Public Const PrdDisponible As String = "PrdDisponible"
        Public Const Disponible As String = "Disponible"
        Public Const AplicaSerial As String = "AplicaSerial"
    End Class

    Public NotInheritable Class ConstantsDetalleDev
        Public Const CantidadDev As String = "CantidadDev"
        Public Const Precio As String = "Precio"
        Public Const AplicaIVA As String = "AplicaIVA"
        Public Const PorcentajeIVA As String = "PorcentajeIVA"
        Public Const UdEntradaSalida As String = "UdEntradaSalida"
    End Class

    Public NotInheritable Class ConstantsStatusDocumento
        Public Const Temporal As String = "Temporal"
        Public Const Cerrado As String = "Cerrado"
        Public Const Anulado As String = "Anulado"
    End Class

End Class
