Namespace Estuder.EntityObjects

''' <summary>
''' Entidad que representa un renglón de la tabla Items.
''' </summary>
Public Class CLS_TaskItemInfo
    ''' <summary>
    ''' Clase decoradora que contiene las constantes con los nombres de los campos de la tabla Items
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Several constants differ from their property names: RunStatus is the column of
        ''' ExecutionStatus, InputVariables is Pre_Proc, OutputVariables is Post_Proc and
        ''' LastExecution is Last_Run. Mapping must therefore go through these constants.
        ''' </summary>
        Public Const TaskListId As String = "TaskList_Id"
        Public Const ItemId As String = "Item_Id"
        Public Const ItemDescription As String = "Item_Desc"
        Public Const ItemTypeId As String = "ItemTypeId"
        Public Const ItemParam As String = "ItemParam"
        Public Const ItemOrder As String = "Item_Order"
        Public Const NextItemSucc As String = "Next_Item_Succ"
        Public Const NextItemFail As String = "Next_Item_Fail"
        Public Const EnabledStatus As String = "EnabledStatus"
        Public Const RunStatus As String = "Run_Status"
        Public Const InputVariables As String = "Pre_Proc"
        Public Const OutputVariables As String = "Post_Proc"
        Public Const LastExecution As String = "Last_Run"
    End Class

    Private mTaskListId As Integer
    Private mItemId As Integer
    ''' <summary>
    ''' The string fields in this class start as String.Empty, so values that have not been loaded
    ''' read as empty rather than Nothing.
    ''' </summary>
    Private mItemDescription As String = String.Empty
    Private mItemTypeId As Integer
    Private mItemParam As String = String.Empty
    ''' <summary>
    ''' ItemOrder is kept apart from NextItemSucc and NextItemFail. Nothing here ties the order of
    ''' items to those jump targets.
    ''' </summary>
    Private mItemOrder As Integer
    ''' <summary>
    ''' These are plain integers that default to 0. Nothing here checks that they name an item in
    ''' the same list.
    ''' </summary>
    Private mNextItemSucc As Integer
    Private mNextItemFail As Integer
    ''' <summary>
    ''' Both statuses default to 0, which for ExecutionStatus is the Ninguna code.
    ''' </summary>
    Private mEnabledStatus As Integer
    Private mExecutionStatus As Integer
    ''' <summary>
    ''' Today is taken when the instance is created. An item that is not loaded from a row therefore
    ''' reports midnight of that day as its last execution, even if it never ran.
    ''' </summary>
    Private mLastExecution As Date = Today
    Private mInputVariables As String = String.Empty
    Private mOutputVariables As String = String.Empty

    ''' <summary>
    ''' Identificador de la Lista de Tareas a la cual pertenece el elemento
    ''' </summary>
    Public Property TaskListId() As Integer
        Get
            Return mTaskListId
        End Get
        Set(ByVal Value As Integer)
            mTaskListId = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del elemento
    ''' </summary>
    Public Property ItemId() As Integer
        Get
            Return mItemId
        End Get
        Set(ByVal Value As Integer)
            mItemId = Value
        End Set
    End Property

    ''' <summary>
    ''' Descripción del elemento
    ''' </summary>
    Public Property ItemDescription() As String
        Get
            Return mItemDescription
        End Get
        Set(ByVal Value As String)
            mItemDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del tipo de elemento
    ''' </summary>
    Public Property ItemTypeId() As Integer
        Get
            Return mItemTypeId
        End Get
        Set(ByVal Value As Integer)
            mItemTypeId = Value
        End Set
    End Property

    ''' <summary>
    ''' Parámetros de ejecucion del elemento
    ''' </summary>
    Public Property ItemParam() As String
        Get
            Return mItemParam
        End Get
        Set(ByVal Value As String)
            mItemParam = Value
        End Set
    End Property

    ''' <summary>
    ''' Orden del Elemento dentro de la Lista
    ''' </summary>
    Public Property ItemOrder() As Integer
        Get
            Return mItemOrder
        End Get
        Set(ByVal Value As Integer)
            mItemOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' Siguiente elemento a ejecutarse en caso de éxito
    ''' </summary>
    Public Property NextItemSucc() As Integer
        Get
            Return mNextItemSucc
        End Get
        Set(ByVal Value As Integer)
            mNextItemSucc = Value
        End Set
    End Property

    ''' <summary>
    ''' Siguiente elemento a ejecutar en caso de falla
    ''' </summary>
    Public Property NextItemFail() As Integer
        Get
            Return mNextItemFail
        End Get
        Set(ByVal Value As Integer)
            mNextItemFail = Value
        End Set
    End Property

    ''' <summary>
    ''' Status del elemento
    ''' </summary>
    Public Property EnabledStatus() As Integer
        Get
            Return mEnabledStatus
        End Get
        Set(ByVal Value As Integer)
            mEnabledStatus = Value
        End Set
    End Property


    ''' <summary>
    ''' Estatus de ejecucion del elemento
    '''0 Ninguna
    '''    1 En Ejecución
    '''    2 Finalizó exitosamente
    '''    3 Finalizó con error
    ''' </summary>
    Public Property ExecutionStatus() As Integer
        Get
            Return mExecutionStatus
        End Get
        Set(ByVal Value As Integer)
            ' Any Integer is accepted; nothing here limits the value to the codes 0 to 3 listed
            ' above.
            mExecutionStatus = Value
        End Set
    End Property


    ''' <summary>
    ''' Fecha de ejecucion de la Tarea
    ''' </summary>
    Public Property LastExecution() As Date
        Get
            Return mLastExecution
        End Get
        Set(ByVal Value As Date)
            mLastExecution = Value
        End Set
    End Property

    ''' <summary>
    ''' Variables pre ejecución de la Tarea
    ''' </summary>
    Public Property InputVariables() As String
        Get
            Return mInputVariables
        End Get
        Set(ByVal Value As String)
            mInputVariables = Value
        End Set
    End Property

    ''' <summary>
    ''' Variables post ejecución de la Tarea
    ''' </summary>
    Public Property OutputVariables() As String
        Get
            Return mOutputVariables
        End Get
        Set(ByVal Value As String)
            mOutputVariables = Value
        End Set
    End Property

End Class
End Namespace
