Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_AccountingSystemInfo

    ''' <summary>
    ''' Most column names equal their property names. The exceptions are Id, the Cuenta/Depto
    ''' relation, the lowercase x in the Depto summary and the lock flag; they must match the table
    ''' as written.
    ''' </summary>
    Public Class CLS_DataBaseFields
        ''' <summary>
        ''' The key column is Num_Doc, not Id.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const IdBalanzaComprobacion As String = "IdBalanzaComprobacion"
        Public Const IdBalanzaComprobacionAnual As String = "IdBalanzaComprobacionAnual"
        Public Const IdCatalogoCuentas As String = "IdCatalogoCuentas"
        Public Const IdCatalogoDeptos As String = "IdCatalogoDeptos"
        Public Const IdBookPolizas As String = "IdBookPolizas"
        Public Const IdBookSaldos As String = "IdBookSaldos"
        Public Const IdBookPresupuestos As String = "IdBookPresupuestos"
        Public Const IdCapturaContable As String = "IdCapturaContable"
        Public Const IdPolizasPorFecha As String = "IdPolizasPorFecha"
        Public Const IdPolizasXFechaResumen As String = "IdPolizasXFechaResumen"
        Public Const IdAuxMensual As String = "IdAuxMensual"
        Public Const IdAuxAnual As String = "IdAuxAnual"
        ''' <summary>
        ''' The column is BookRelCuentaDepto and the property is BookRelacionCuentaDepto; neither
        ''' has this constant's Id prefix. With no As clause, the constant is typed String from its
        ''' literal.
        ''' </summary>
        Public Const IdBookRelacionCuentaDepto = "BookRelCuentaDepto"
        Public Const IdAuxiliarMensualDepto As String = "IdAuxiliarMensualDepto"
        Public Const IdAuxiliarMensualDeptoNivel = "IdAuxiliarMensualDeptoNivel"
        Public Const IdAuxiliarAnualDepto As String = "IdAuxiliarAnualDepto"
        Public Const IdAuxiliarAnualDeptoNivel = "IdAuxiliarAnualDeptoNivel"
        ''' <summary>
        ''' The column uses a lowercase x, unlike both this constant and its property.
        ''' </summary>
        Public Const IdPolizasXFechaResumenDepto As String = "IdPolizasxFechaResumenDepto"
        Public Const IdEstadoResultados As String = "IdEstadoResultados"
        Public Const IdEstadoResultadosxDepto As String = "IdEstadoResultadosxDepto"
        Public Const IdBalanceGeneral As String = "IdBalanceGeneral"
        Public Const EsEmpresaConsolidadora As String = "EsEmpresaConsolidadora"
        ''' <summary>
        ''' This constant maps to the column lEditarPolizas, whose name drops Bloquear.
        ''' </summary>
        Public Const lBloquearEditarPolizas As String = "lEditarPolizas"

    End Class

    '************************************************************************************
    'Propiedades
    '************************************************************************************
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Nombre As String
    Public Property Descripcion As String
    Public Property IdBalanzaComprobacion As Integer
    Public Property IdBalanzaComprobacionAnual As Integer
    Public Property IdCatalogoCuentas As Integer
    Public Property IdCatalogoDeptos As Integer
    Public Property IdBookPolizas As Integer
    Public Property IdBookSaldos As Integer
    Public Property IdBookPresupuestos As Integer
    Public Property IdCapturaContable As Integer
    Public Property IdPolizasPorFecha As Integer
    Public Property IdPolizasXFechaResumen As Integer
    Public Property IdAuxMensual As Integer
    Public Property IdAuxAnual As Integer
    ''' <summary>
    ''' This value and lBloquearEditarPolizas are Strings, not flags, so they cannot be tested as
    ''' Booleans.
    ''' </summary>
    Public Property EsEmpresaConsolidadora As String 'delegate que indica que este sistema es una empresa consolidadora
    Public Property lBloquearEditarPolizas As String 'delegate que indica si se bloquea la edicion de polizas
    Public Property BookRelacionCuentaDepto As Integer ''propiediad que lleva el id del libro que contine las Relaciones de Cuentas/Deptos usadas para el modulo de Presupuestos
    ''' <summary>
    ''' The book references from here down are Strings, unlike the Integer ones above, and nothing
    ''' here parses them or checks their range.
    ''' </summary>
    Public Property IdAuxiliarMensualDepto As String ' IDs de los libros con los auxiliares de los saldos mensuales por departamento asociados al libro de Polizas
    Public Property IdAuxiliarMensualDeptoNivel As String ' IDs de los libros con los auxiliares de los saldos mensuales por departamento asociados al libro de Polizas
    Public Property IdAuxiliarAnualDepto As String ' IDs de los libros con los auxiliares de los saldos ANUALES por departamento asociados al libro de Polizas
    Public Property IdAuxiliarAnualDeptoNivel As String ' IDs de los libros con los auxiliares de los saldos ANUALES por departamento asociados al libro de Polizas
    Public Property IdPolizasXFechaResumenDepto As String ' IDs de los libros con Polizas x Fecha RESUMEN por departamento asociados al libro de Polizas
    Public Property IdEstadoResultados As String ' IDs de los libros con el Estado de Resultados
    Public Property IdEstadoResultadosxDepto As String ' IDs de los libros con el Estado de Resultados por departamento
    Public Property IdBalanceGeneral As String ' IDs de los libros con el Balance General
End Class
End Namespace
