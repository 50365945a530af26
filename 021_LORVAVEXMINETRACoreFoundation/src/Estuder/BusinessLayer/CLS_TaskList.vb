' Loads, edits, stores and runs a task list made of one header record and its ordered detail
' items. Constructing with an id loads the header and items, copies each item into parallel arrays
' indexed by zero-based step, and counts items by run status. InsertTaskList and UpdateTaskList
' rebuild detail rows from those arrays, while SaveTaskList rebuilds them from ListDetail. A run
' opens a session variable store with InitTaskListExecution, calls Pre_ProcessTask_Item before
' each step and Post_ProcessTask_Item after it, and ends with CloseSession, writing events to a
' task-list log along the way. Shared helpers return log history and session-variable catalogue
' rows as DataTables.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace Estuder.BusinessLayer
Public Class CLS_TaskList

    Private es As CLS_TASKLIST_HDR = New CLS_TASKLIST_HDR()
    Private b As CLS_TASKLIST_DET = New CLS_TASKLIST_DET()
    Private itemIds As Integer()
    ''' <summary>
    ''' Stored run-status codes of a detail item: GetTaskList counts items by these values and
    ''' StringItemRunStatus maps them to the labels below; updateItem writes only 1 or 2, and
    ''' ResetList writes 0.
    ''' </summary>
    Public Const ItemRunStatusPending As Int32 = 0
    Public Const ItemRunStatusOK As Int32 = 1
    Public Const ItemRunStatusError As Int32 = 2

    Public Const StringItemRunStatusPending As String = "Pendiente"
    Public Const StringItemRunStatusOK As String = "Ejecutada OK"
    Public Const StringItemRunStatusError As String = "Ejecutada Error"

    Public Const DateFormat As String = "yyyy-MM-dd"

    ''' <summary>
    ''' Event-type codes passed to insertLogEntry: InitTaskListExecution logs 1, updateItem logs 3
    ''' or 4 depending on its origin argument, and ResetList logs 5.
    ''' </summary>
    Public Const LogBeginExecuteListSeq As Integer = 1
    Public Const LogEndExecuteListSeq As Integer = 2
    Public Const LogExecuteStepSeq As Integer = 3
    Public Const LogExecuteStep As Integer = 4
    Public Const LogResetList As Integer = 5
    Public Const LogCancelExecuteList As Integer = 6

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loading happens during construction, so a failed load surfaces as an exception from New
    ''' carrying the message built in GetTaskList.
    ''' </summary>
    Public Sub New(TaskId As Integer)
        MyBase.New()
        Me.getTaskList(TaskId)
    End Sub


    'Lista de Opciones de MenuTask ----------------------------------


    Property Id As Int32
    Property Code As String = String.Empty
    Property Name As String = String.Empty
    Property Description As String = String.Empty
    ''' <summary>
    ''' Copied from the header at load; UpdateNextStep changes the header's value but not this
    ''' property.
    ''' </summary>
    Property currentStep As Integer
    Property IsSilenceMode As Boolean = False
    Property NbrItems As Int32
    ''' <summary>
    ''' MenuItems and the Item and NextItem arrays below are parallel: index k describes the step at
    ''' zero-based position k. GetTaskList fills all of them from ListDetail except MenuItems, which
    ''' it sizes but leaves with Nothing entries. InsertTaskList and UpdateTaskList read MenuItems,
    ''' ItemDesc, ItemTypes, ItemParams and ItemPreProc at the same index, so those arrays must be
    ''' at least MenuItems.Length long before either call.
    ''' </summary>
    Property MenuItems As CLS_MenuOptionInfo()
    ''' <summary>
    ''' Detail items in load order; updateItem, Post_ProcessTask_Item and SaveTaskList index it by
    ''' the same zero-based step as the arrays.
    ''' </summary>
    Public Property ListDetail As List(Of CLS_TaskItemInfo)
    Property ItemTypes As Integer()
    Property ItemParams As String()
    Property NextItemSucc As Integer()
    Property NextItemFail As Integer()
    Property ItemDesc As String()
    Property ItemPreProc As String()
    Property ItemPostProc As String()
    Property ItemRunStatus As Integer()
    Property ItemLastRun As Date()

    ''' <summary>
    ''' These counters are incremented only in GetTaskList, and no method here resets them.
    ''' </summary>
    Property nbrPending As Integer
    Property nbrRunOK As Integer
    Property nbrRunError As Integer
    'Record header
    Private TaskList As CLS_TaskListInfo

    'Carga el objeto header y detalle abart de leerlos de la BD
    Private Sub GetTaskList(ByVal tasklist_id As Int32)


        Try

            Dim idx As Int32
            Me.TaskList = es.GetTaskList(tasklist_id)

            'detail
            Dim itemSearch As New CLS_TaskItemInfo
            itemSearch.TaskListId = tasklist_id
            Me.ListDetail = b.FindBy(itemSearch)

            ' A missing header or a Nothing item list is an error. An empty item list is not, but
            ' then NbrItems is 0 and none of the header fields below are copied, so Name, Id, Code
            ' and the rest keep their defaults.
            If TaskList IsNot Nothing AndAlso ListDetail IsNot Nothing Then

                NbrItems = ListDetail.Count

                If NbrItems > 0 Then

                    Name = TaskList.Name
                    Id = tasklist_id
                    Code = Me.TaskList.Code
                    Description = Me.TaskList.Description
                    currentStep = Me.TaskList.CurrentStep
                    IsSilenceMode = Me.TaskList.IsSilenceMode

                    For idx = 1 To NbrItems

                        ' Each array grows by one slot per item through ReDim Preserve, so after
                        ' the loop each holds NbrItems entries.
                        ReDim Preserve Me.MenuItems(idx - 1)
                        ReDim Preserve Me.NextItemSucc(idx - 1)
                        ReDim Preserve Me.NextItemFail(idx - 1)
                        ReDim Preserve Me.ItemDesc(idx - 1)
                        ReDim Preserve Me.ItemTypes(idx - 1)
                        ReDim Preserve Me.ItemParams(idx - 1)
                        ReDim Preserve Me.ItemRunStatus(idx - 1)
                        ReDim Preserve Me.ItemLastRun(idx - 1)
                        ReDim Preserve Me.ItemPreProc(idx - 1)
                        ReDim Preserve Me.ItemPostProc(idx - 1)

                        Me.ItemDesc(idx - 1) = Me.ListDetail(idx - 1).ItemDescription
                        Me.ItemTypes(idx - 1) = Me.ListDetail(idx - 1).ItemTypeId
                        Me.ItemParams(idx - 1) = Me.ListDetail(idx - 1).ItemParam
                        Me.ItemPreProc(idx - 1) = Me.ListDetail(idx - 1).InputVariables
                        Me.ItemPostProc(idx - 1) = Me.ListDetail(idx - 1).OutputVariables
                        Me.NextItemSucc(idx - 1) = Me.ListDetail(idx - 1).NextItemSucc
                        Me.NextItemFail(idx - 1) = Me.ListDetail(idx - 1).NextItemFail
                        ' With stored statuses 0, 1, 1, 2 the loop ends with nbrPending 1,
                        ' nbrRunOK 2 and nbrRunError 1; any other value is kept in ItemRunStatus
                        ' but counted nowhere.
                        Dim i As Integer = Me.ListDetail(idx - 1).ExecutionStatus
                        Me.ItemRunStatus(idx - 1) = i
                        Me.ItemLastRun(idx - 1) = Me.ListDetail(idx - 1).LastExecution


                        If (i = 0) Then
                            Me.nbrPending += 1
                        End If

                        If (i = 1) Then
                            Me.nbrRunOK += 1
                        End If

                        If (i = 2) Then
                            Me.nbrRunError += 1
                        End If

                    Next

                End If

            Else
                Throw New Exception("No se encontraron ítems válidos asociados al 'task_id' especificado.")
            End If

        Catch ex As Exception
            ' Every failure, including the not-found exception above, is written to the console
            ' and rethrown as a plain Exception with this prefix; the original exception is not
            ' attached as an inner exception. Most methods below follow the same pattern.
            Dim s As String = String.Format("Error recuperando tarea pendiente: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try


    End Sub

    ''' <summary>
    ''' Maps ItemRunStatus(index) to its label; index is zero-based and must fall within the loaded
    ''' arrays. A value of 2 returns StringItemRunStatusError, and a value of 7 returns the unknown
    ''' text.
    ''' </summary>
    Public Function StringItemRunStatus(ByVal index As Integer) As String

        If (ItemRunStatus(index) = CLS_TaskList.ItemRunStatusPending) Then
            Return CLS_TaskList.StringItemRunStatusPending
        Else

            If (ItemRunStatus(index) = CLS_TaskList.ItemRunStatusOK) Then
                Return CLS_TaskList.StringItemRunStatusOK
            Else

                If (ItemRunStatus(index) = CLS_TaskList.ItemRunStatusError) Then
                    Return CLS_TaskList.StringItemRunStatusError
                Else
                    Return "Desconocido"
                End If

            End If

        End If

    End Function


    ''' <summary>
    ''' Records one execution result on the in-memory item at position step_, persists it, and logs
    ''' it. Run_Status is read exit-code style: 0 becomes ItemRunStatusOK (1), and any other value,
    ''' such as -1 or 3, becomes ItemRunStatusError (2). statusDesc and newDate are ByRef outputs
    ''' for the caller; newDate is reset to the default Date first, so it keeps that value if the
    ''' update fails.
    ''' </summary>
    Private Function updateItem(ByVal itemId As Int32, ByVal Run_Status As Int32, ByVal step_ As Int32 _
                        , ByRef statusDesc As String, ByRef newDate As Date, ByVal origin As Int32) As Int32

        Dim ltaskDet As CLS_TaskItemInfo
        Dim desc As String = String.Empty
        Dim runStatus As Integer
        newDate = Nothing

        Try


            If (Run_Status = 0) Then
                runStatus = CLS_TaskList.ItemRunStatusOK
                statusDesc = CLS_TaskList.StringItemRunStatusOK
            Else
                runStatus = CLS_TaskList.ItemRunStatusError
                statusDesc = CLS_TaskList.StringItemRunStatusError
            End If

            ' step_ is a zero-based index into ListDetail, not an ItemOrder; itemId is used only
            ' for the log entry.
            ltaskDet = Me.ListDetail(step_)
            ltaskDet.ExecutionStatus = runStatus
            ltaskDet.LastExecution = Now()
            Dim result As Int32 = b.Update(ltaskDet)
            newDate = ltaskDet.LastExecution
            desc = ltaskDet.ItemDescription
            ' An origin of 1 logs as LogExecuteStep (4) and any other value as LogExecuteStepSeq
            ' (3); the step index is logged as the item order and the mapped status as the result.
            insertLogEntry(IIf(origin = 1, CLS_TaskList.LogExecuteStep, CLS_TaskList.LogExecuteStepSeq), "Ejecuta tarea: " & desc, itemId, desc, step_, runStatus)
            Return result


        Catch ex As Exception
            Dim s As String = String.Format("Error actualizando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Requires a loaded header, because it sets CurrentStep on TaskList and stores only that
    ''' record.
    ''' </summary>
    Public Function UpdateNextStep(ByVal currentStep As Integer) As Int32

        Try

            Me.TaskList.CurrentStep = currentStep
            Return es.Update(Me.TaskList)

        Catch ex As Exception
            Dim s As String = String.Format("Error actualizando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Marks every non-null item as pending (0) with the current time, then resets the header step
    ''' to 0 and logs LogResetList. Only the stored rows and the ListDetail objects change:
    ''' ItemRunStatus, ItemLastRun and the nbr counters keep their loaded values until the list is
    ''' loaded again.
    ''' </summary>
    Public Sub ResetList()

        Try

            Dim aux As CLS_TaskItemInfo
            For Each taskItem As CLS_TaskItemInfo In Me.ListDetail
                If Not taskItem Is Nothing Then
                    aux = taskItem
                    aux.ExecutionStatus = 0
                    aux.LastExecution = Now()
                    b.Update(aux)
                End If
            Next

            'Actualizando estado de lista de tareas
            Me.TaskList.CurrentStep = 0
            es.Update(Me.TaskList)
            insertLogEntry(CLS_TaskList.LogResetList, "Reinicializa ejecución de lista de tareas: " + Me.Name, 0, String.Empty, 0, 0)


        Catch ex As Exception
            Dim s As String = String.Format("Error reinicializando estado de lista de tareas: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Sub


    ''' <summary>
    ''' Creates a new header from Code, Name, Description and IsSilenceMode, then one detail row for
    ''' each non-null MenuItems entry, built from the parallel arrays. The value returned by
    ''' es.Insert is used as the new list id. When that value is not positive, no items are written
    ''' and the value is returned unchanged.
    ''' </summary>
    Public Function InsertTaskList() As Int32

        Dim idx As Integer
        Dim resultTaskList As Int32
        Dim newItem As CLS_TaskItemInfo
        Dim aux As CLS_TaskItemInfo

        Try

            TaskList = New CLS_TaskListInfo
            TaskList.Code = Me.Code
            TaskList.Name = Me.Name
            TaskList.Description = Me.Description
            TaskList.IsSilenceMode = Me.IsSilenceMode

            resultTaskList = es.Insert(TaskList)

            If resultTaskList > 0 Then

                ' ItemOrder is idx + 1 even when earlier slots are skipped, so MenuItems {A,
                ' Nothing, C} yields rows with orders 1 and 3. Each row is also appended to
                ' ListDetail, which must already exist.
                For idx = 0 To MenuItems.Length - 1

                    If Not (Me.MenuItems(idx) Is Nothing) Then

                        newItem = New CLS_TaskItemInfo
                        aux = newItem
                        aux.TaskListId = resultTaskList
                        If MenuItems(idx) IsNot Nothing Then
                            aux.ItemId = MenuItems(idx).Id
                        End If
                        aux.ItemDescription = Me.ItemDesc(idx)
                        aux.ItemTypeId = Me.ItemTypes(idx)
                        aux.ItemParam = Me.ItemParams(idx)
                        aux.ItemOrder = idx + 1

                        ' InputVariables keeps its default when the slot's ItemPreProc is Nothing.
                        If (Not (Me.ItemPreProc(idx) Is Nothing)) Then
                            aux.InputVariables = ItemPreProc(idx)
                        End If

                        b.Insert(newItem)
                        aux = Nothing

                        Me.ListDetail.Add(newItem)

                    End If

                Next

            End If

            Return resultTaskList

        Catch ex As Exception
            Dim s As String = String.Format("Error adicionando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites an existing list: the header is updated first with its step reset to 0, then every
    ''' stored item is deleted and recreated from the parallel arrays. Returns the header update
    ''' result, or 0 when no header is loaded; in that case the items are still rebuilt under Me.Id.
    ''' </summary>
    Public Function UpdateTaskList() As Int32

        Dim resultUpdate As Integer
        Dim idx As Integer
        Dim itemSearch As CLS_TaskItemInfo
        Dim newItem As CLS_TaskItemInfo
        Dim aux As CLS_TaskItemInfo

        Try

            'Actualizando tarea
            If Me.TaskList IsNot Nothing Then

                Me.TaskList.Code = Me.Code
                Me.TaskList.Name = Me.Name
                Me.TaskList.Description = Me.Description
                Me.TaskList.CurrentStep = 0
                Me.TaskList.IsSilenceMode = Me.IsSilenceMode
                resultUpdate = es.Update(Me.TaskList)
            End If

            'Actualizando ítems asociados a la tarea

            If Me.ListDetail IsNot Nothing Then
                'Borrando ítems
                For Each taskDet As CLS_TaskItemInfo In Me.ListDetail
                    If Not taskDet Is Nothing Then
                        itemSearch = taskDet
                        ' Rows are removed by the TaskListId and ItemOrder held in memory;
                        ' ListDetail is then emptied so the loop below can refill it.
                        b.Delete(itemSearch.TaskListId, itemSearch.ItemOrder)
                    End If
                Next
                Me.ListDetail.Clear()

            End If


            ' Unlike InsertTaskList, every slot is written here, including those whose MenuItems
            ' entry is Nothing; for those, ItemId keeps its default. New entries are appended, and
            ' earlier entries are removed from ListDetail first.
            For idx = 0 To MenuItems.Length - 1

                newItem = New CLS_TaskItemInfo
                aux = newItem
                aux.TaskListId = Me.Id
                If Me.MenuItems(idx) IsNot Nothing Then
                    aux.ItemId = Me.MenuItems(idx).Id
                End If
                aux.ItemDescription = Me.ItemDesc(idx)
                aux.ItemTypeId = Me.ItemTypes(idx)
                aux.ItemParam = Me.ItemParams(idx)
                aux.ItemOrder = idx + 1
                aux.InputVariables = ItemPreProc(idx)
                aux = Nothing

                Me.b.Insert(newItem)
                Me.ListDetail.Add(newItem)

            Next

            Return resultUpdate

        Catch ex As Exception
            Dim s As String = String.Format("Error actualizando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Saves the list as edited through ListDetail rather than through the parallel arrays.
    ''' ConfigurationIsValid either returns True or throws, so invalid input ends in the catch with
    ''' the storage prefix. A header Id of 0 means the list is not stored yet: the header is
    ''' inserted and the returned id is copied to both the header and Me.Id. Otherwise the header is
    ''' updated. Returns the header id.
    ''' </summary>
    Public Function SaveTaskList() As Int32

        Dim idx As Integer

        Try

            If ConfigurationIsValid() Then

                If Me.TaskList Is Nothing Then
                    Me.TaskList = New CLS_TaskListInfo
                End If

                Me.TaskList.Code = Me.Code
                Me.TaskList.Name = Me.Name
                Me.TaskList.Description = Me.Description
                Me.TaskList.CurrentStep = 0
                Me.TaskList.IsSilenceMode = Me.IsSilenceMode
                ' CreationUser is set on every save, including updates, to the current global
                ' user's initials.
                Me.TaskList.CreationUser = PROCNASA.GLOBAL.gUsuario.Iniciales

                If TaskList.Id = 0 Then
                    TaskList.Id = es.Insert(Me.TaskList)
                    Me.Id = TaskList.Id
                Else
                    es.Update(Me.TaskList)
                End If

                ' All stored items of the list are cleared before reinsertion, so removed or
                ' reordered entries leave no old rows behind.
                b.ClearItems(TaskList.Id)

                'Add items
                For idx = 0 To ListDetail.Count() - 1

                    Dim det As CLS_TaskItemInfo
                    det = ListDetail(idx)
                    ' Order here is the zero-based index, unlike the idx + 1 used by
                    ' InsertTaskList and UpdateTaskList; the ListDetail objects themselves receive
                    ' the new order and list id.
                    det.ItemOrder = idx
                    det.TaskListId = TaskList.Id
                    b.Insert(det)

                Next


                Return TaskList.Id

            End If


        Catch ex As Exception
            Dim s As String = String.Format("Error almacenando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Reports problems only by throwing, and the first rule that fails supplies the message. An
    ''' item with ItemId 0, ItemParam "p" and ItemTypeId 0 passes the parameter check but fails the
    ''' type check; an item with a nonzero ItemId needs only a description.
    ''' </summary>
    Public Function ConfigurationIsValid() As Boolean

        If String.IsNullOrEmpty(Me.Code) Then
            Throw New Exception("Debe especificar un código para la lista de tareas.")
        End If

        If String.IsNullOrEmpty(Me.Name) Then
            Throw New Exception("Debe dar un nombre a la lista de tareas.")
        End If

        If (ListDetail Is Nothing) OrElse (Me.ListDetail.Count <= 0) Then
            Throw New Exception("La lista de tareas está vacía.")
        End If

        'Verifica que cada ítem tenga una descripción y que el tipo sea opción de menú y el itemId sea distinto de 0
        'o que el tipo sea procedimiento y el item param esté lleno
        For Each item As CLS_TaskItemInfo In ListDetail
            If String.IsNullOrEmpty(item.ItemDescription) Then
                Throw New Exception("Hay un ítem con descripción vacía. Por favor, verifique.")
            Else
                If (item.ItemId = 0) AndAlso (String.IsNullOrEmpty(item.ItemParam)) Then
                    Throw New Exception(String.Format("Tarea '{0}' incompleta. Verifique el procedimiento asociado.", item.ItemDescription))
                End If
                If (item.ItemId = 0) AndAlso (item.ItemTypeId <= 0) Then
                    Throw New Exception(String.Format("Tarea '{0}' incompleta. Verifique el tipo de ítem de menú.", item.ItemDescription))
                End If
            End If
        Next

        Return True

    End Function


    ''' <summary>
    ''' Writes one log row tagged with this list's Id and Name, the current time and the global
    ''' user's initials. Unlike the other methods, a failure here does not throw: it shows an error
    ''' message box and returns -1. InitTaskListExecution passes that -1 back, and
    ''' Pre_ProcessTask_Item treats it as a reason to stop.
    ''' </summary>
    Public Function insertLogEntry(ByVal eventType As Int32, ByVal eventDesc As String, _
                                   ByVal ItemId As Integer, ByVal ItemDesc As String, _
                                   ByVal ItemOrder As Integer, ByVal eventResult As Integer) As Integer

        Try

            Dim eventLog As New CLS_TASKLIST_LOG

            eventLog.TaskList_id = Me.Id
            eventLog.TaskList_Name = Me.Name
            eventLog.Item_Id = ItemId
            eventLog.Item_Desc = ItemDesc
            eventLog.Item_Order = ItemOrder
            eventLog.Event_Type = eventType
            eventLog.Event_Date = DateAndTime.Now
            eventLog.Event_User = PROCNASA.GLOBAL.gUsuario.Iniciales
            eventLog.Event_Desc = eventDesc
            eventLog.Event_Result = eventResult

            Return eventLog.Insert()

        Catch ex As Exception

            System.Windows.Forms.MessageBox.Show("Error guardando registro de log: " & ex.Message, PROCNASA.GLOBAL.gMensajePn, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Stores s as the InputVariables text of the stored item found by this list's Id and the given
    ''' itemOrder. The in-memory ItemPreProc array is not changed, and a missing item raises an
    ''' exception wrapped with the preprocessing prefix.
    ''' </summary>
    Public Function SavePrevProc(ByVal s As String, ByVal itemId As Integer, ByVal itemOrder As Integer) As Int32

        Try
            Dim currentItem As CLS_TaskItemInfo

            currentItem = Me.b.GetTaskListItem(Me.Id, itemOrder)

            If (currentItem IsNot Nothing) Then
                currentItem.InputVariables = s
                Return Me.b.Update(currentItem)
            Else
                Throw New Exception(String.Format("No hay ítem #{0}, para la tarea #{1}.", itemOrder, Me.Id))
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error almacenando preprocesamiento: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function


    ''' <summary>
    ''' Session variable store for one run: created by InitTaskListExecution, read and written by
    ''' Pre_ProcessTask_Item, and released and set to Nothing by CloseSession, so a later run starts
    ''' with a new store.
    ''' </summary>
    Private movarSession As CLS_SESS_VARS

    ''' <summary>
    ''' Opens a new session store and seeds it with the session id, the date, the optional global
    ''' values and fields of the current user. It then logs the start of the run and returns that
    ''' log result, which is -1 if logging failed.
    ''' </summary>
    Public Function InitTaskListExecution(ByVal GlobalVars As String()) As Int32

        Try

            movarSession = New CLS_SESS_VARS()

            Me.movarSession.putVar("@CON_SESSION_ID", Me.movarSession.getSessionId())
            ' Uses the same yyyy-MM-dd pattern as DateFormat.
            Me.movarSession.putVar("@CON_SESSION_DATE", Format(DateAndTime.Now, "yyyy-MM-dd"))

            If Not GlobalVars Is Nothing Then

                If GlobalVars.Length > 0 Then
                    For index As Integer = 0 To GlobalVars.Length - 1
                        If (Not GlobalVars(index) Is Nothing) Then
                            ' Names follow the zero-based array position, and Nothing entries
                            ' leave a gap: {"a", Nothing, "c"} defines only @CON_GVAR_0 and
                            ' @CON_GVAR_2.
                            movarSession.putVar(String.Concat("@CON_GVAR_", index), GlobalVars(index))
                        End If
                    Next

                End If

            End If

            Me.movarSession.putVar("@CON_SESSION_USER", PROCNASA.GLOBAL.gUsuario.Iniciales)
            ' The user level is read after casting the global user to CLS_ELEMENTO; the user code
            ' is stored as an empty string when it is Nothing.
            Me.movarSession.putVar("@GLB_USUARIO_NIVEL_USUARIO", DirectCast(PROCNASA.GLOBAL.gUsuario, PROCNASA.Classes.CLS_ELEMENTO).Nivel)
            Me.movarSession.putVar("@GLB_USUARIO_POSITION_CODE", PROCNASA.GLOBAL.gUsuario.PositionCode)
            Me.movarSession.putVar("@GLB_USUARIO_GROUP_CODE", PROCNASA.GLOBAL.gUsuario.GroupCode)
            Me.movarSession.putVar("@GLB_USUARIO_USERCODE", IIf(IsNothing(PROCNASA.GLOBAL.gUsuario.Codigo), String.Empty, PROCNASA.GLOBAL.gUsuario.Codigo))
            Me.movarSession.putVar("@GLB_USUARIO_IDJEFE", PROCNASA.GLOBAL.gUsuario.IdJefe)

            Return insertLogEntry(CLS_TaskList.LogBeginExecuteListSeq, "Ejecuta lista de tareas: " & Me.Name, 0, String.Empty, 0, 0)

        Catch ex As Exception
            Dim s As String = String.Format("Error inicializando ambiente de sesión: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Fills session variables for step step_ (zero-based) from that item's input-variable text
    ''' before the step runs, opening a session on demand when none exists. Returns -1 when there
    ''' are no MenuItems, when the step lies past their end, or when the on-demand start failed to
    ''' log. Returns 0 when the session id is not positive or the step has no input text. Otherwise
    ''' returns the number of ';'-separated parts.
    ''' </summary>
    Public Function Pre_ProcessTask_Item(ByVal step_ As Int32) As Int32

        Dim m_new_sess As Integer
        Dim inSessionIdx As Integer
        Dim inputVarPairs As String()
        Dim inFoundText As Boolean

        Try

            If (Me.MenuItems IsNot Nothing) AndAlso (step_ < Me.MenuItems.Length) Then

                If (movarSession Is Nothing) Then
                    m_new_sess = InitTaskListExecution(Nothing)
                End If

                ' m_new_sess stays 0 when a session already existed, so only a failed on-demand
                ' start (-1) takes the else branch.
                If m_new_sess >= 0 Then

                    If (movarSession Is Nothing) Then
                        Return 0
                    End If

                    If (CInt(movarSession.getSessionId()) <= 0) Then
                        Return 0
                    End If


                    If (Me.ItemPreProc(step_) Is Nothing) Then
                        Return 0
                    End If


                    If (Me.ItemPreProc(step_).Length = 0) Then
                        Return 0
                    End If

                    ' Stored one-based, so step_ 0 is published as 1.
                    Me.movarSession.putVar("@CON_SESSION_ENTRY_STEP", step_ + 1)

                    ' The text holds name=source pairs separated by ';'. The loop runs index 1 to
                    ' Length - 1 and reads part index - 1, so the last part is not read. For
                    ' "@A='x';@B=@C;" the parts are @A='x', @B=@C and an empty string, and both
                    ' assignments are made.
                    inputVarPairs = Me.ItemPreProc(step_).Split(";"c)
                    'separa cada variable a llenar

                    For inSessionIdx = 1 To inputVarPairs.Length - 1
                        Dim dbVarValue As String
                        Dim sessionName As String = String.Empty
                        ' A source that contains one '=' of its own is rejoined: "@X=SELECT v FROM
                        ' t WHERE id=5" splits into three pieces and becomes the name @X with the
                        ' source "SELECT v FROM t WHERE id=5"; pieces past the third are not used.
                        Dim inputVar As String() = inputVarPairs(inSessionIdx - 1).Split("="c)
                        'separa la variable de sesión a poblar de la variable de preprocesamiento

                        If (inputVar.Length > 2) Then
                            'hack para soportar select con condicion
                            inputVar(1) &= "=" & inputVar(2)
                        End If

                        ' Pieces without '=' are ignored. A source that starts with a single quote
                        ' is a literal whose first and last characters are dropped, so 'abc' gives
                        ' abc, and a lone quote falls back to an empty string. Any other source is
                        ' read as a session variable through getVar.
                        If (inputVar.Length >= 2) Then
                            'determina si es fija o recuperada de BD
                            Dim sessionVar As String = inputVar(0)
                            'quita comillas y verifica si tiene inicial comilla simple 
                            If (inputVar(1).Substring(0, 1) = "'") Then

                                Try
                                    dbVarValue = inputVar(1).Substring(1, inputVar(1).Length - 2)
                                Catch
                                    dbVarValue = String.Empty
                                End Try

                            Else
                                'es un origen BD: lo lanza

                                sessionName = inputVar(1)

                                'determina el origen de la asignación
                                dbVarValue = Me.movarSession.getVar(sessionName, inFoundText)

                            End If

                            Me.movarSession.putVar(sessionVar, dbVarValue)

                        End If

                    Next
                    ' After the loop, inSessionIdx holds the loop variable's exit value, which
                    ' equals inputVarPairs.Length, so 3 in the example above.
                    Return inSessionIdx
                Else

                    Return -1

                End If

            Else
                Console.WriteLine("No hay ítems asociados a la lista de tareas.")
                Return -1
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error inicializando ejecución de ítem: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try


    End Function

    ''' <summary>
    ''' Records the outcome of step step_ after it runs. updateItem maps Run_Status and persists it,
    ''' with InteractiveMode choosing the log event type (1 for LogExecuteStep). An entry naming the
    ''' list and item is then pushed through CLS_Bitacora for the global user's ID. Returns the item
    ''' update result; newStatus and newDate are filled through updateItem.
    ''' </summary>
    Public Function Post_ProcessTask_Item(ByVal step_ As Int32, ByVal Run_Status As Int32, _
            ByRef newStatus As String, ByRef newDate As Date, ByVal InteractiveMode As Int32) As Integer

        Try

            Dim resultUpdLocalItem = updateItem(Me.ListDetail(step_).ItemId, Run_Status, step_, newStatus, newDate, InteractiveMode)
            'Actualiza Bitácora
            Dim bitacora As New CLS_Bitacora
            bitacora.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CLS_BitacoraInfo.eType.EjecutarTareas, String.Format("Se ejecutó la tarea '{0}' ítem '{1}'.", Me.Name, Me.ListDetail(step_).ItemDescription))

            Return resultUpdLocalItem

        Catch ex As Exception
            Dim s As String = String.Format("Error actualizando tarea: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function

    ''' <summary>
    ''' Errors while closing are only written to the console and never reach the caller; if
    ''' closeSession fails, movarSession keeps its value.
    ''' </summary>
    Public Sub CloseSession()

        Try

            If (movarSession IsNot Nothing) Then
                movarSession.closeSession()
                movarSession = Nothing
            End If

        Catch ex As Exception
            Console.WriteLine("Error cerrando sesiones del ambiente: " & ex.TargetSite.Name & "-" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0, the function's default value, when no session is open.
    ''' </summary>
    Public Function SessionId() As Int32

        Try

            If (movarSession IsNot Nothing) Then
                Return CInt(movarSession.getSessionId())
            End If

        Catch ex As Exception
            Dim s As String = String.Format("Error cerrando sesiones del ambiente: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function

    ''' <summary>
    ''' Removes one item. The stored row is deleted only when the item belongs to a saved list
    ''' (TaskListId above 0), and the object is dropped from ListDetail if it is present. Returns
    ''' True for any non-null item and False, the default, for Nothing. The remaining items keep
    ''' their ItemOrder values.
    ''' </summary>
    Public Function DeleteTask(ByVal TaskItem As CLS_TaskItemInfo) As Boolean

        Try

            If TaskItem IsNot Nothing Then

                If (TaskItem.TaskListId > 0) Then
                    Me.b.Delete(TaskItem.TaskListId, TaskItem.ItemOrder)
                End If

                If (Me.ListDetail.Contains(TaskItem)) Then
                    Me.ListDetail.Remove(TaskItem)
                End If

                Return True

            End If

        Catch ex As Exception
            Dim s As String = String.Format("Error eliminando ítem: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    ''' <summary>
    ''' Items are cleared before the header is deleted; returns True only when both calls complete.
    ''' </summary>
    Public Function DeleteTaskList(ByVal TaskListId As Int32) As Boolean

        Try

            b.ClearItems(TaskListId)
            es.Delete(TaskListId)

            Return True

        Catch ex As Exception
            Dim msg As String = String.Format("Error almacenando preprocesamiento: {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function


    ''' <summary>
    ''' Passes the call straight through without the wrapping used elsewhere, so exceptions reach
    ''' the caller unchanged.
    ''' </summary>
    Public Function GetTaskListId(ByVal TrasList_Name As String) As Int32

        Return Me.es.GetTaskListId(TrasList_Name)

    End Function


    ''' <summary>
    ''' Builds a three-column table of time, user and description from all log rows of the given
    ''' list id, in the order they are returned; an empty or Nothing result gives an empty table
    ''' that still has the columns.
    ''' </summary>
    Public Shared Function GetLogMain(ByVal TaskListId As Integer) As DataTable

        Try

            Dim logRecords As CLS_TASKLIST_LOG()

            'Obteniendo registros
            logRecords = CLS_TASKLIST_LOG.findBy(New CLS_TASKLIST_LOG With {.TaskList_id = TaskListId})

            Dim localTable As New DataTable("LogTareas")

            localTable.Columns.Add("Evento", GetType(DateTime))
            localTable.Columns.Add("Usuario", GetType(String))
            localTable.Columns.Add("Descripcion", GetType(String))

            If logRecords IsNot Nothing Then
                If (logRecords.Length > 0) Then
                    For Each lrow As CLS_TASKLIST_LOG In logRecords
                        Dim row As DataRow = localTable.NewRow
                        row("Descripcion") = lrow.Event_Desc
                        row("Evento") = lrow.Event_Date
                        row("Usuario") = lrow.Event_User
                        localTable.Rows.Add(row)
                    Next
                End If
            End If

            Return localTable


        Catch ex As Exception
            Dim s As String = String.Format("Error recuperando historial: {0}.", ex.Message)
            Console.WriteLine(s)
            Throw New Exception(s)
        End Try

    End Function


    Public Function GetSimpleHelpTable() As DataTable

        Return Me.es.GetSimpleHelpTable()

    End Function


    Public Function FindBy(ByVal TaskList As CLS_TaskListInfo) As List(Of CLS_TaskListInfo)

        Return Me.es.FindBy(TaskList)

    End Function


    ''' <summary>
    ''' Returns the catalogue variables that match both the module name and the mode. var_id is
    ''' declared but never filled, so it is DBNull in every row. Any error is written to the console
    ''' and Nothing is returned instead of throwing.
    ''' </summary>
    Public Shared Function GetModuleVars(ByVal moduleName As String, ByVal varMode As String) As DataTable

        Try
            Dim logRecord As CLS_SESS_VARS_CAT()

            'Obteniendo variables

            Dim localTable As New DataTable()

            localTable.Columns.Add("var_id", GetType(Integer))
            localTable.Columns.Add("module_name", GetType(String))
            localTable.Columns.Add("var_name", GetType(String))
            localTable.Columns.Add("var_desc", GetType(String))
            localTable.Columns.Add("var_type", GetType(String))
            localTable.Columns.Add("create_date", GetType(Date))
            localTable.Columns.Add("var_mode", GetType(String))

            logRecord = CLS_SESS_VARS_CAT.findBy(New CLS_SESS_VARS_CAT With {.Module_Name = moduleName, .Var_Mode = varMode})
            If logRecord IsNot Nothing Then
                If logRecord.Length > 0 Then
                    For Each lrow As CLS_SESS_VARS_CAT In logRecord
                        If (lrow IsNot Nothing) Then
                            Dim row As DataRow = localTable.NewRow
                            row("module_name") = lrow.Module_Name
                            row("var_name") = lrow.Var_Name
                            row("var_desc") = lrow.Var_Desc
                            row("var_type") = lrow.Var_Type
                            row("create_date") = lrow.Create_Date
                            row("var_mode") = lrow.Var_Mode
                            localTable.Rows.Add(row)
                        End If
                    Next
                End If
            End If

            localTable.TableName = "VariblesBitacora"

            Return localTable

        Catch ex As Exception

            Console.WriteLine("Error recuperando variables del módulo.")
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Combines catalogue variables for several modules into one table. localTable only defines the
    ''' schema, and rows go into its Clone. var_id holds the one-based position of the module in
    ''' moduleNames, so with {"M1", "M2"} the rows from M2 get var_id 2. An empty array returns
    ''' Nothing, as does any error.
    ''' </summary>
    Public Shared Function GetPriorModuleVars(ByVal moduleNames As String(), ByVal varMode As String) As DataTable

        Try

            Dim logRecord As CLS_SESS_VARS_CAT()

            'Obteniendo variables

            Dim localTable As New DataTable()

            localTable.Columns.Add("var_id", GetType(Integer))
            localTable.Columns.Add("module_name", GetType(String))
            localTable.Columns.Add("var_name", GetType(String))
            localTable.Columns.Add("var_desc", GetType(String))
            localTable.Columns.Add("var_type", GetType(String))
            localTable.Columns.Add("create_date", GetType(Date))
            localTable.Columns.Add("var_mode", GetType(String))

            Dim copyTable As DataTable = Nothing


            If (moduleNames.Length > 0) Then

                copyTable = localTable.Clone
                Dim nbrModules As Integer = moduleNames.Length
                For idx As Integer = 1 To nbrModules

                    logRecord = CLS_SESS_VARS_CAT.findBy(New CLS_SESS_VARS_CAT With {.Module_Name = moduleNames(idx - 1), .Var_Mode = varMode})
                    If logRecord IsNot Nothing AndAlso logRecord.Length > 0 Then
                        For Each lrow As CLS_SESS_VARS_CAT In logRecord
                            ' Rows whose Module_Name is blank after trimming are skipped.
                            If lrow IsNot Nothing AndAlso lrow.Module_Name.Trim() <> String.Empty Then
                                Dim row As DataRow = copyTable.NewRow
                                row("var_id") = idx
                                row("module_name") = lrow.Module_Name
                                row("var_name") = lrow.Var_Name
                                row("var_desc") = lrow.Var_Desc
                                row("var_type") = lrow.Var_Type
                                row("create_date") = lrow.Create_Date
                                row("var_mode") = lrow.Var_Mode
                                copyTable.Rows.Add(row)
                            End If
                        Next
                    End If


                Next

            End If

            Return copyTable


        Catch ex As Exception

            System.Console.WriteLine("Error recuperando variables de módulos previos: " & ex.Message)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Returns every catalogue variable. The table is created only when records come back; with
    ''' none, localTable is still Nothing at the TableName assignment, the resulting exception is
    ''' caught, and Nothing is returned, the same as for any other error.
    ''' </summary>
    Public Shared Function GetAllModuleVars() As DataTable

        Try
            Dim logRecord As CLS_SESS_VARS_CAT()

            'Obteniendo variables
            Dim localTable As DataTable = Nothing
            Dim row As DataRow

            logRecord = CLS_SESS_VARS_CAT.findBy(New CLS_SESS_VARS_CAT)
            If logRecord IsNot Nothing Then
                If logRecord.Length > 0 Then
                    localTable = New DataTable()
                    localTable.Columns.Add("var_id", GetType(Integer))
                    localTable.Columns.Add("module_name", GetType(String))
                    localTable.Columns.Add("var_name", GetType(String))
                    localTable.Columns.Add("var_desc", GetType(String))
                    localTable.Columns.Add("var_type", GetType(String))
                    localTable.Columns.Add("create_date", GetType(Date))
                    localTable.Columns.Add("var_mode", GetType(String))
                    For Each lrow As CLS_SESS_VARS_CAT In logRecord
                        If (lrow IsNot Nothing) Then
                            row = localTable.NewRow
                            row("module_name") = lrow.Module_Name
                            row("var_name") = lrow.Var_Name
                            row("var_desc") = lrow.Var_Desc
                            row("var_type") = lrow.Var_Type
                            row("create_date") = lrow.Create_Date
                            row("var_mode") = lrow.Var_Mode
                            localTable.Rows.Add(row)
                        End If
                    Next
                End If
            End If


            localTable.TableName = "VarsModulos"

            Return localTable

        Catch ex As Exception

            Console.WriteLine("Error recuperando variables de módulos.")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string when the option may be added to a task list and an error text
    ''' otherwise. An option that cannot be found, or whose Id is 0 or less, is rejected. So is an
    ''' option whose ItemType equals the Id of the option type fetched by the name PROCEDURE. Errors
    ''' inside the try also come back as text.
    ''' </summary>
    Public Shared Function ValidateMenuElementForList(ByVal OptionId As Integer) As String

        Try

            Dim myElement As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
            Dim menuElementManager As BusinessLayer.CLS_MENU_FILE
            Dim menuTypeDef As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo

            menuElementManager = New CLS_MENU_FILE
            myElement = menuElementManager.GetEntityObject(OptionId, False)

            If Not myElement Is Nothing AndAlso myElement.Id > 0 Then

                Dim locDef = New CLS_OptionType
                menuTypeDef = locDef.GetEntityObject("PROCEDURE")

                If myElement.ItemType = menuTypeDef.Id Then
                    Console.WriteLine("Error: No es posible asignar un elemento de menú a través de la creación de listas de tareas.")
                    Return "Error: No es posible asignar un elemento de menú a través de la creación de listas de tareas."
                Else
                    Return String.Empty
                End If

            Else
                Console.WriteLine("No existe el elemento de menú.")
                Return "Error: La opción del elemento de menú no existe."
            End If


        Catch ex As Exception

            Console.WriteLine("Error validando elemento de menú para tarea: " & ex.TargetSite.Name & "-" & ex.Message)
            Return "Error validando la inserción del elemento de menú: " + ex.Message

        End Try

    End Function


    Public Function GetTaskListName(ByVal TaskList_Id As Integer) As String

        Return Me.es.GetTaskListName(TaskList_Id)

    End Function

End Class
End Namespace
