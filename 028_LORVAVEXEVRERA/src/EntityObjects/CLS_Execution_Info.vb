' Records the run state of one scheduled task: its last and next run times, current attempt,
' occurrence count, whether it is due, and whether it is running.
Namespace EntityObjects
	Public Class CLS_Execution_Info

		Public Property ScheduledTaskKey As String
		Public Property LastExecution As DateTime
		Public Property NextExecution As DateTime
		Public Property CurrentAttempt As Int32
		Public Property IsTimeToExecute As Boolean
		Public Property Ocurrences As Int32
		Public Property HasLastExecution As Boolean
		Public Property LastExecutionKey As String
		Public Property Executing As Boolean

	End Class
End Namespace
