Imports LORVAVEX.MINETRA.CoreFoundation.Object.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Nombre del Objeto: CLS_CicloDeFirmasInfo
    ''' </summary>
    ''' <remarks>
    ''' Clase que se usa para crear objetos con la informacion
    ''' de la tabla de ciclos de firmas y asi poder enviarla a 
    ''' procesos mas profundos sin problema y tener la correcta
    ''' separacion de la informacion, la cual nos ayuda que no 
    ''' importando cual sea la integracion los objetos cliente @
    ''' servidor pueda gestionar satisfactoriamente la informacion.
    ''' </remarks>
    Public Class CLS_CicloDeFirmasInfo

        ''' <summary>
        ''' Column names for each property. Id is stored in NUM_DOC, not in a column named Id.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const BookId As String = "BookId"
            Public Const TipoDeCiclo As String = "TipoDeCiclo"
            Public Const PermitirCancelar As String = "PermitirCancelar"
            Public Const PermitirDescartar As String = "PermitirDescartar"
            Public Const ProcesoTerminalCiclo As String = "ProcesoTerminalCiclo"
            Public Const UseSchedule As String = "UseSchedule"
            Public Const ScheduleId As String = "ScheduleId"
            Public Const ActivarFirmaLote As String = "ActivarFirmaLote"
            Public Const AutoFinalizaProceso As String = "AutoFinalizaProceso"
            ''' <summary>
            ''' The column is ReporteLote, singular, while the property is ReporteLotes, so map them
            ''' by this constant and not by the property name.
            ''' </summary>
            Public Const ReporteLote As String = "ReporteLote"
            Public Const ActivaDevolucion As String = "ActivaDevolucion"
            Public Const ReporteDevolucion As String = "ReporteDevolucion"
            Public Const CamposValidacionSustitucion As String = "CamposValidacionSustitucion"
        End Class

        ''' <summary>
        ''' Members take implicit values 0, 1 and 2 (FlujoDeTrabajo = 2). Inserting or reordering
        ''' members changes what stored numbers mean.
        ''' </summary>
        Public Enum eTipoDeCiclo As Integer
            Mancomunada
            Jerarquica
            FlujoDeTrabajo
            ''' <summary>The groups sign one after another, in their hierarchical order.</summary>
            Secuencial = Jerarquica
        End Enum

        Public Property Id() As Integer

        Public Property Clave() As String

        Public Property Nombre() As String

        Public Property Descripcion() As String

        Public Property BookId() As Integer

        ''' <summary>
        ''' A new instance starts as Mancomunada, the zero value.
        ''' </summary>
        Public Property TipodeCiclo() As eTipoDeCiclo

        ''' <summary>
        ''' This is an Integer rather than a Boolean, so any stored number passes through unchanged.
        ''' </summary>
        Public Property PermitirCancelar() As Integer

        Public Property PermitirDescartar() As Integer

        Public Property ProcesoTerminalCiclo() As Integer

        Public Property UseSchedule() As Boolean

        Public Property ScheduleId() As Integer

        Public Property ActivarFirmaLote() As Boolean

        Public Property AutoFinalizaProceso() As Boolean

        Public Property ReporteLotes() As Integer

        Public Property ActivaDevolucion() As Boolean

        Public Property ReporteDevolucion() As Integer

        Public Property CamposValidacionSustitucion() As String
    End Class

End Namespace
