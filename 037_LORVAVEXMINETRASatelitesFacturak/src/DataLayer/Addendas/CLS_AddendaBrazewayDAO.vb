' Gives this addenda's book name and, in the nested FieldNames class, the field names of its
' header and detail parts as string constants. Nothing here reads or writes data, so code that
' does can use these constants instead of literal field names.
Namespace DataLayer.Addendas

    Public Class CLS_AddendaBrazewayDAO
        Public Const BookName As String = "eFact_AddendaBrazeway"

        ''' <summary>
        ''' Detail constants carry a d_ prefix that their values lack, so d_precio holds "precio".
        ''' Header constants hold their own names exactly, including mixed casing such as tipomoneda
        ''' and TipoimpRetenido.
        ''' </summary>
        Public Class FieldNames
            'Header
            Public Const version As String = "version"
            Public Const tipoDocumento As String = "tipoDocumento"
            Public Const ordenCompra As String = "ordenCompra"
            Public Const tipomoneda As String = "tipomoneda"
            Public Const IdProveedor As String = "IdProveedor"
            Public Const IdPlantaEntrega As String = "IdPlantaEntrega"
            Public Const Subtotal As String = "Subtotal"
            Public Const tipoImpTras As String = "tipoImpTras"
            Public Const TasaTras As String = "TasaTras"
            Public Const ImpTrasladado As String = "ImpTrasladado"
            Public Const TipoimpRetenido As String = "TipoimpRetenido"
            Public Const TasaRetenido As String = "TasaRetenido"
            Public Const ImpRetenido As String = "ImpRetenido"
            Public Const ImporteTotal As String = "ImporteTotal"
            'Details
            Public Const d_CodigoArticulo As String = "CodigoArticulo"
            Public Const d_descripcion As String = "descripcion"
            Public Const d_unidad As String = "unidad"
            Public Const d_cantidad As String = "cantidad"
            Public Const d_precio As String = "precio"
            Public Const d_importe As String = "importe"
        End Class

    End Class

End Namespace
