Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK

    ''' <summary>
    ''' Runs an element named by an option or a process button: a report, a stored procedure, a
    ''' task list, a book's window, or a screen of the book engine (subset, view, cube,
    ''' integrator), which this build does not include.
    ''' </summary>
    Public Class CLS_eBookElement

        Public Function ExecuteReport(ByVal ReportId As Integer, ByVal SessionId As Integer) As Integer
            Return New CLS_Report().PerformReport(ReportId, New ArrayList(), SessionId)
        End Function

        ''' <summary>
        ''' Runs the stored procedure of the procedures book; it reads the session's variables
        ''' itself.
        ''' </summary>
        Public Function ExecuteProcedure(ByVal ProcedureId As Integer, ByVal SessionId As Integer) As Boolean
            Dim procedures As New CLS_ProceduresDbBAL()
            Dim procedure As CLS_ProceduresDbInfo = procedures.GetEntityObjects(ProcedureId)
            If procedure Is Nothing Then Throw New Exception(String.Format("No existe el procedimiento {0}.", ProcedureId))
            SqlHelper.ExecuteStoredProcedure(procedure.Name, Nothing, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Starts the task list, with the session as its first global variable.
        ''' </summary>
        Public Function ExecuteTaskList(ByVal TaskListId As Integer, ByVal SessionId As Integer) As Integer
            Return New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList(TaskListId).InitTaskListExecution(New String() {SessionId.ToString()})
        End Function

        Public Function ExecuteSubSet(ByVal SubSetId As Integer, ByVal SessionId As Integer, ByVal ShowParameters As Boolean) As Integer
            Throw New NotSupportedException(EngineScreenMessage("subconjunto", SubSetId))
        End Function

        ''' <summary>
        ''' Opens the window of the book.
        ''' </summary>
        Public Function ExecuteBook(ByVal BookId As Integer, ByVal ParameterValues As Hashtable) As Integer
            Using bookWindow As New xEBC110014 With {.BookId = BookId}
                bookWindow.ShowDialog()
            End Using
            Return BookId
        End Function

        Public Function ExecuteView(ByVal ViewId As Integer, ByVal ParameterValues As Hashtable) As Integer
            Throw New NotSupportedException(EngineScreenMessage("vista", ViewId))
        End Function

        Public Function ExecuteCube(ByVal CubeId As Integer) As Integer
            Throw New NotSupportedException(EngineScreenMessage("cubo", CubeId))
        End Function

        Public Function ExecuteIntegrador(ByVal IntegradorId As Integer, ByVal Index As Integer) As Integer
            Throw New NotSupportedException(EngineScreenMessage("integrador", IntegradorId))
        End Function

        Private Shared Function EngineScreenMessage(ByVal Element As String, ByVal Id As Integer) As String
            Return String.Format("La pantalla del {0} {1} pertenece al motor de libros, que no forma parte de esta compilación.", Element, Id)
        End Function

    End Class

End Namespace
