' Names one workbook and, in a nested FieldNames class, the string keys of its columns; every
' member is a constant, so callers use them without an instance.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaBrazewayDAO
        Public Const BookName = "eFact_AddendaBrazeway"

        Public Class FieldNames
            ''' <summary>
            ''' The header names run from version to ImporteTotal, and each value equals its member
            ''' name.
            ''' </summary>
            Public Const version = "version"
            Public Const tipoDocumento = "tipoDocumento"
            Public Const ordenCompra = "ordenCompra"
            Public Const tipomoneda = "tipomoneda"
            Public Const IdProveedor = "IdProveedor"
            Public Const IdPlantaEntrega = "IdPlantaEntrega"
            Public Const Subtotal = "Subtotal"
            Public Const tipoImpTras = "tipoImpTras"
            Public Const TasaTras = "TasaTras"
            Public Const ImpTrasladado = "ImpTrasladado"
            Public Const TipoimpRetenido = "TipoimpRetenido"
            Public Const TasaRetenido = "TasaRetenido"
            Public Const ImpRetenido = "ImpRetenido"
            Public Const ImporteTotal = "ImporteTotal"
            ''' <summary>
            ''' Members prefixed d_ drop that prefix in their values, so d_CodigoArticulo maps to
            ''' "CodigoArticulo"; code that matches the raw text must leave out the d_.
            ''' </summary>
            Public Const d_CodigoArticulo = "CodigoArticulo"
            Public Const d_descripcion = "descripcion"
            Public Const d_unidad = "unidad"
            Public Const d_cantidad = "cantidad"
            Public Const d_precio = "precio"
            Public Const d_importe = "importe"


        End Class

    End Class
End Namespace
