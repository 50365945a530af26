Namespace BackgroundTask
''' <summary>
''' Carries progress text, error text and results from the worker to the handler. Strings default to
''' empty, numbers to zero and TableValue to a new empty table for each instance, so they can be
''' read without null checks. StepCustom, DictionaryList, Obj and ObjList stay Nothing until set.
''' </summary>
Public Class CLS_BackgroundResponseInfo
    ''' <summary>
    ''' Only labels the step; nothing in these classes acts on it.
    ''' </summary>
    Public Enum StepSQLType
        None
        Selecting
        Inserting
        Updating
        Deleting
    End Enum

    Public Property IsProcessing As Boolean = False

    'MENSAJE GENERAL DE PROGRESO DEL EVENTO
    Public Property MssgGral As String = String.Empty

    'MENSAJE POR ELEMENTO DEL PROCESO
    Public Property MssgDet As String = String.Empty

    'MENSAJE DE ERROR
    Public Property MssgError As String = String.Empty

    'VALOR STRING UTILIZADO PARA COMPARACION QUE REALIZA EL HILO
    'O RESULTADO DEL PROCESO REALIZADO EN EL HILO
    Public Property StrValue As String = String.Empty

    'VALOR ENTERO UTILIZADO PARA COMPARACION QUE REALIZA EL HILO
    'O RESULTADO DEL PROCESO REALIZADO EN EL HILO
    Public Property IntValue As Integer = 0

    'VALOR DOUBLE UTILIZADO PARA COMPARACION QUE REALIZA EL HILO
    'O RESULTADO DEL PROCESO REALIZADO EN EL HILO
    Public Property DoubleValue As Double = 0

    'VALOR DECIMAL UTILIZADO PARA COMPARACION QUE REALIZA EL HILO
    'O RESULTADO DEL PROCESO REALIZADO EN EL HILO
    Public Property DecimalValue As Decimal = Decimal.Zero

    'VALOR BOOLEANO UTILIZADO PARA COMPARACION QUE REALIZA EL HILO
    'O RESULTADO DEL PROCESO REALIZADO EN EL HILO
    Public Property BoolValue As Boolean = False

    'Esta variable puede adquirir el valor de un data table generado por el proceso del hilo
    Public Property TableValue As New DataTable

    'TIPO DE PASO DEL PROCESO
    Public Property StepSQL As StepSQLType = StepSQLType.None

    'CUANDO EL PASO DE PROCESO ES StepSQLType.None
    Public Property StepCustom As String

    'Permite setear un solo par de valore clave
    Public Property DictionaryPair As DictionaryEntry = Nothing

    'Este parametro tiene el proposito de envediar alguna diccionario
    Public Property DictionaryList As List(Of DictionaryEntry) = Nothing

    'Le podemos asignar algun objeto al bucle del proceso.
    Public Property Obj As Object = Nothing

    'Este parámetro es para enviar una lista de objetos
    Public Property ObjList As List(Of Object) = Nothing

End Class
End Namespace
