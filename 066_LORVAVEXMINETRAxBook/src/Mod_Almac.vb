''' <summary>
''' Field, column and book names of the inventory, purchase-reception and supplier-promise
''' handlers. Written from their callers: each value is the column or field the name gives.
''' </summary>
Public Module Mod_Almac

    ' Physical inventory reconciliation grid (InventValidInventarioFisico)
    Public Const constFldCodigo As String = "Codigo"
    Public Const constFldPrecio As String = "Precio"
    Public Const constFldConciliacionImporte As String = "ConciliacionImporte"
    Public Const constFldDiferencia As String = "Diferencia"
    ''' <summary>The licence row of the system database; its CostType names the price catalogue table.</summary>
    Public Const SELECT_ADM_LICENSE As String = "SELECT CostType FROM ADM_LICENSE"

    ' Transactions book: promise dates from the matrix book and the supplier sheet (LoadBookInfo)
    Public Const BOOK_MATRIZ_TRANSACTION As String = "MATRIZ_TRANSACTION"
    Public Const BOOK_FICHA_TRANSACTION As String = "FICHA_TRANSACTION"
    Public Const FIELD_MODULO_ID As String = "ModuloId"
    Public Const FIELD_SECUENCIA As String = "Secuencia"
    Public Const FIELD_SECUENCIA_MATRIZ As String = "SecuenciaMatriz"
    Public Const FIELD_PROMESA_PRELIMINAR As String = "PromesaPreliminar"
    Public Const FIELD_PROMESA_DEFINITIVA As String = "PromesaDefinitiva"
    Public Const FIELD_FECHA_PROMESA_EMBARQUE1 As String = "FechaPromesaEmbarque1"
    Public Const DB_COLUMN_promesaPreliminar As String = "promesaPreliminar"
    Public Const DB_COLUMN_promesaDefinitiva As String = "promesaDefinitiva"
    Public Const DB_COLUMN_fechaPreliminar As String = "fechaPreliminar"
    Public Const DB_COLUMN_fechaPromesaDefinitiva As String = "fechaPromesaDefinitiva"
    Public Const DB_COLUMN_outputPromesaPreliminar As String = "outputPromesaPreliminar"
    Public Const DB_COLUMN_outputPromesaDefinitiva As String = "outputPromesaDefinitiva"
    Public Const DB_COLUMN_fechaPromesaEmbarque1 As String = "fechaPromesaEmbarque1"

    ' Selection of a range (SyncSelectionFlags)
    Public Const FIELD_SELECCION As String = "SELECCION"
    Public Const FIELD_RANGO_DESDE As String = "RANGO_DESDE"
    Public Const FIELD_RANGO_HASTA As String = "RANGO_HASTA"
    Public Const TYPE_TRUE As String = "TRUE"

    ' Reception notes: net of the pending quantity (CalculateAmount)
    Public Const FIELD_ITEM_CANTIDAD_PENDIENTE As String = "CantidadPendiente"
    Public Const FIELD_ITEM_CONVERSION_TYPE As String = "ConversionType"
    Public Const FIELD_ITEM_UNIDAD_MEDIDA_PENDIENTE As String = "UnidadMedidaPendiente"
    Public Const FIELD_RECEPTION_NOTES_TIPO_CALCULO As String = "TipoCalculo"
    Public Const FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID As String = "PorcientoAplicadoPrepaid"
    Public Const FIELD_RECEPTION_NOTES_NETO As String = "Neto"
    Public Const TIPO_CALCULO_PORCENTAJE As String = "PORCENTAJE"
    Public Const CONVERSION_TYPE_DIVIDE As String = "DIVIDE"
    Public Const MEDIDA_KILOGRAMO As String = "KG"
    ''' <summary>The grid row that holds the capacity.</summary>
    Public Const FILTER_ITEM_CAPACIDAD As String = "Item = 'CAPACIDAD'"

End Module
