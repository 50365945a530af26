' Reads and writes task list records in the FWK_TaskList table through SqlHelper, converting
' between database rows and CLS_TaskListInfo objects. Insert, Update and Delete send one SQL batch
' each and return the scalar that batch yields. GetTaskList(Row) is the single row-to-object
' mapper, and GetTaskList(Id) and FindBy both go through it. FindBy and SimpleHelp_FindBy build a
' filter from whichever fields of a sample object differ from a freshly constructed one. Every
' method uses the ConnectionString set by the constructor, and most log a failure to the console
' before rethrowing it as a new Exception.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.DataLayer
    Public Class CLS_TASKLIST_HDR

        ''' <summary>
        ''' Copies the connection string from the global configuration only when that configuration
        ''' exists and its string is non-empty. Otherwise ConnectionString stays Nothing, and a
        ''' caller must assign it before any query, because every method passes it directly to
        ''' SqlHelper.
        ''' </summary>
        Sub New()
            If (Not PROCNASA.GLOBAL.CONFIG Is Nothing) _
                AndAlso (Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.WelraviaConnectionString)) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.WelraviaConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Used by every method in this class, so changing it redirects all later calls of this
        ''' instance.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Adds one row and returns the identity value that SQL Server generated for it. A Nothing
        ''' argument raises an exception instead of inserting anything.
        ''' </summary>
        Public Function Insert(TaskListInfo As CLS_TaskListInfo) As Integer
            Try
                If Not TaskListInfo Is Nothing Then
                    With TaskListInfo
                        ' Booleans go into the SQL as 1 or 0 through IIf: EnabledStatus True with
                        ' IsSilenceMode False gives 1 for {3} and 0 for {6}. CreationDate is
                        ' stamped by GETDATE() on the server, so any date set on the object is
                        ' ignored. SCOPE_IDENTITY() in the same batch returns the Id of this
                        ' insert, and that Id becomes the scalar result.
                        Dim Id As Integer = SqlHelper.ExecuteScalar(String.Format("INSERT INTO FWK_TaskList (Code, Name, Description, EnabledStatus, CreationDate, CreationUser, " _
                                                                                  + "CurrentStep, IsSilenceMode) " _
                                                                                  + "VALUES ('{0}', '{1}', '{2}', {3}, GETDATE(), '{4}', {5}, {6}); " _
                                                                                  + "SELECT SCOPE_IDENTITY();",
                                                                                  PROCNASA.Funciones.sqlEscape(.Code),
                                                                                  PROCNASA.Funciones.sqlEscape(.Name),
                                                                                  PROCNASA.Funciones.sqlEscape(.Description),
                                                                                  IIf(.EnabledStatus, 1, 0),
                                                                                  PROCNASA.Funciones.sqlEscape(.CreationUser),
                                                                                  .CurrentStep,
                                                                                  IIf(.IsSilenceMode, 1, 0)),
                                                                                  ConnectionString)
                        Return Id
                    End With
                Else
                    ' Thrown inside the Try, so the Catch below also catches it and wraps its
                    ' message in the failure format.
                    Throw New Exception(p.a(-1565823255))
                End If
            Catch ex As Exception
                ' Every failure is rethrown as a new plain Exception that holds only the formatted
                ' message. Callers therefore get neither the original exception type nor its stack
                ' trace, only the text that is also written to the console.
                Dim msg As String = String.Format(p.a(-1565823280), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the editable columns of the row whose Id matches. CreationDate and CreationUser
        ''' keep their stored values. Returns the number of rows updated.
        ''' </summary>
        Public Function Update(TaskListInfo As CLS_TaskListInfo) As Integer
            Try
                If Not TaskListInfo Is Nothing Then
                    With TaskListInfo
                        ' The local named Id receives the @@ROWCOUNT value. When no row has the
                        ' given Id, the batch updates nothing and the method returns 0 without
                        ' raising an error.
                        Dim Id As Integer = SqlHelper.ExecuteScalar(String.Format("UPDATE FWK_TaskList SET Code = '{0}', Name = '{1}', Description = '{2}', EnabledStatus = {3}, " _
                                                                                  + "CurrentStep = {4}, IsSilenceMode = {5} " _
                                                                                  + "WHERE Id = {6}; SELECT @@ROWCOUNT;",
                                                                                  PROCNASA.Funciones.sqlEscape(.Code),
                                                                                  PROCNASA.Funciones.sqlEscape(.Name),
                                                                                  PROCNASA.Funciones.sqlEscape(.Description),
                                                                                  IIf(.EnabledStatus, 1, 0),
                                                                                  .CurrentStep,
                                                                                  IIf(.IsSilenceMode, 1, 0),
                                                                                  .Id),
                                                                                  ConnectionString)
                        ' Callers can test this value for 0 to find out that the record they
                        ' edited no longer exists.
                        Return Id
                    End With
                Else
                    Throw New Exception(p.a(-1565823966))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565823990), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Removes the task list with the given key. The key is formatted into the query text, and
        ''' the method returns whatever scalar that query yields, converted to Integer.
        ''' </summary>
        Public Function [Delete](TaskListId As Integer) As Integer
            Try

                Return SqlHelper.ExecuteScalar(String.Format(p.a(-1565823892), TaskListId), ConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565787319), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Loads one task list by key. It returns Nothing when the query yields no table or no
        ''' rows, so callers must check the result for Nothing.
        ''' </summary>
        Public Function GetTaskList(TaskListId As Integer) As CLS_TaskListInfo
            Dim Result As CLS_TaskListInfo = Nothing
            Try
                Dim _dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(p.a(-1565823816), TaskListId), ConnectionString)
                If Not _dt Is Nothing Then
                    If _dt.Rows.Count > 0 Then
                        ' Only the first row is mapped. If more than one row came back, the rest
                        ' are ignored.
                        Result = GetTaskList(_dt.Rows(0))
                    End If
                End If
            Catch ex As Exception
                ' Uses the same message format as the DataRow overload, so a mapping failure that
                ' arises here is wrapped twice: once there and once here.
                Dim msg As String = String.Format(p.a(-1565823745), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Maps one DataRow into a new CLS_TaskListInfo, and it is the mapper FindBy uses for each
        ''' result row. A Nothing row throws, and that exception is rewrapped by the Catch.
        ''' </summary>
        Public Function GetTaskList(Row As DataRow) As CLS_TaskListInfo
            Dim Result As CLS_TaskListInfo = Nothing
            Try
                If Not Row Is Nothing Then
                    Dim TaskList As New CLS_TaskListInfo
                    With TaskList
                        ' Id, CreationDate, CurrentStep and IsSilenceMode are assigned only when
                        ' the column is not DBNull. When it is DBNull, they keep the default value
                        ' of a new CLS_TaskListInfo.
                        If Not IsDBNull(Row(p.a(-1565824627))) Then
                            .Id = Row(p.a(-1565824627))
                        End If
                        ' DBNull.ToString() returns an empty string, so Code, Name, Description
                        ' and CreationUser always end up as trimmed strings and never Nothing.
                        .Code = Row(p.a(-1565814724)).ToString().Trim()
                        .Name = Row(p.a(-1565823782)).ToString().Trim()
                        .Description = Row(p.a(-1565794286)).ToString().Trim()

                        ' EnabledStatus is set to True only when the stored value equals 1. A 0,
                        ' any other number, or DBNull leaves it at the default of a new instance.
                        If Not IsDBNull(Row(p.a(-1565823690))) Then
                            If Row(p.a(-1565823690)) = 1 Then
                                .EnabledStatus = True
                            End If
                        End If

                        If Not IsDBNull(Row(p.a(-1565798647))) Then
                            .CreationDate = Row(p.a(-1565798647))
                        End If

                        .CreationUser = Row(p.a(-1565798553)).ToString().Trim()

                        If Not IsDBNull(Row(p.a(-1565823741))) Then
                            .CurrentStep = Row(p.a(-1565823741))
                        End If

                        If Not IsDBNull(Row(p.a(-1565823714))) Then
                            .IsSilenceMode = Row(p.a(-1565823714))
                        End If

                        Result = TaskList
                    End With
                Else
                    Throw New Exception(p.a(-1565823635))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565823745), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Query by example: each supported field of the argument that differs from a new
        ''' CLS_TaskListInfo becomes a filter term. EnabledStatus, IsSilenceMode and CreationDate
        ''' are never used. The method returns Nothing, not an empty list, when nothing matches.
        ''' </summary>
        Public Function FindBy(TaskList As CLS_TaskListInfo) As List(Of CLS_TaskListInfo)
            Dim Result As List(Of CLS_TaskListInfo) = Nothing
            Try
                If Not TaskList Is Nothing Then
                    ' This fresh instance supplies the default value that each field of the sample
                    ' is compared against.
                    Dim vFiltro As CLS_TaskListInfo = New CLS_TaskListInfo
                    Dim Filtro As String = String.Empty

                    ' Create Filter
                    If (String.Compare(TaskList.CreationUser, vFiltro.CreationUser, True) <> 0) Then
                        ' Terms are added in a fixed order: CreationUser, Code, Description,
                        ' CurrentStep, Id, Name. The first term added uses the first format
                        ' string, and every later term uses the second one. For example, a sample
                        ' with only Code and Id set uses the first Code format and the second Id
                        ' format.
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823572), PROCNASA.Funciones.sqlEscape(TaskList.CreationUser))
                        Else
                            Filtro += String.Format(p.a(-1565823614), PROCNASA.Funciones.sqlEscape(TaskList.CreationUser))
                        End If
                    End If

                    If (String.Compare(TaskList.Code, vFiltro.Code, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823515), PROCNASA.Funciones.sqlEscape(TaskList.Code))
                        Else
                            Filtro += String.Format(p.a(-1565823490), PROCNASA.Funciones.sqlEscape(TaskList.Code))
                        End If
                    End If

                    If (String.Compare(TaskList.Description, vFiltro.Description, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823532), PROCNASA.Funciones.sqlEscape(TaskList.Description))
                        Else
                            Filtro += String.Format(p.a(-1565826520), PROCNASA.Funciones.sqlEscape(TaskList.Description))
                        End If
                    End If

                    ' Numeric fields are compared exactly and appended with CStr, so any value
                    ' other than the default, including a negative one, adds a term.
                    If (TaskList.CurrentStep <> vFiltro.CurrentStep) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += p.a(-1565826551) + CStr(TaskList.CurrentStep)
                        Else
                            Filtro += p.a(-1565826461) + CStr(TaskList.CurrentStep)
                        End If
                    End If

                    If (TaskList.Id <> vFiltro.Id) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += p.a(-1565824830) + CStr(TaskList.Id)
                        Else
                            Filtro += p.a(-1565824801) + CStr(TaskList.Id)
                        End If
                    End If

                    If (String.Compare(TaskList.Name, vFiltro.Name, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565826490), PROCNASA.Funciones.sqlEscape(TaskList.Name))
                        Else
                            Filtro += String.Format(p.a(-1565826470), PROCNASA.Funciones.sqlEscape(TaskList.Name))
                        End If
                    End If

                    ' The prefix is added only when at least one term was built. An unchanged
                    ' sample runs the base query with no filter and returns all rows that query
                    ' selects.
                    If (Filtro.Trim() <> String.Empty) Then
                        Filtro = p.a(-1565817396) + Filtro
                    End If

                    ' Each row goes through GetTaskList(Row), so a DBNull column is handled the
                    ' same way as in a single lookup.
                    Dim _dt As DataTable = SqlHelper.ExecuteDatatable(p.a(-1565826373) + Filtro, ConnectionString)
                    If Not (_dt Is Nothing) AndAlso (_dt.Rows.Count > 0) Then
                        Dim TaskList_ls As New List(Of CLS_TaskListInfo)
                        For Each _row As DataRow In _dt.Rows
                            TaskList_ls.Add(GetTaskList(_row))
                        Next
                        Result = TaskList_ls
                    End If
                Else
                    Throw New Exception(p.a(-1565808938))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565826329), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Builds the same filter as FindBy, term by term and in the same order, but runs a
        ''' different base query and fills only a small subset of fields.
        ''' </summary>
        Public Function SimpleHelp_FindBy(TaskList As CLS_TaskListInfo) As List(Of CLS_TaskListInfo)
            Dim Result As List(Of CLS_TaskListInfo) = Nothing
            Try
                If Not TaskList Is Nothing Then
                    Dim vFiltro As CLS_TaskListInfo = New CLS_TaskListInfo
                    Dim Filtro As String = String.Empty

                    ' Create Filter
                    If (String.Compare(TaskList.CreationUser, vFiltro.CreationUser, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823572), PROCNASA.Funciones.sqlEscape(TaskList.CreationUser))
                        Else
                            Filtro += String.Format(p.a(-1565823614), PROCNASA.Funciones.sqlEscape(TaskList.CreationUser))
                        End If
                    End If

                    If (String.Compare(TaskList.Code, vFiltro.Code, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823515), PROCNASA.Funciones.sqlEscape(TaskList.Code))
                        Else
                            Filtro += String.Format(p.a(-1565823490), PROCNASA.Funciones.sqlEscape(TaskList.Code))
                        End If
                    End If

                    If (String.Compare(TaskList.Description, vFiltro.Description, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565823532), PROCNASA.Funciones.sqlEscape(TaskList.Description))
                        Else
                            Filtro += String.Format(p.a(-1565826520), PROCNASA.Funciones.sqlEscape(TaskList.Description))
                        End If
                    End If

                    If (TaskList.CurrentStep <> vFiltro.CurrentStep) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += p.a(-1565826551) + CStr(TaskList.CurrentStep)
                        Else
                            Filtro += p.a(-1565826461) + CStr(TaskList.CurrentStep)
                        End If
                    End If

                    If (TaskList.Id <> vFiltro.Id) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += p.a(-1565824830) + CStr(TaskList.Id)
                        Else
                            Filtro += p.a(-1565824801) + CStr(TaskList.Id)
                        End If
                    End If

                    If (String.Compare(TaskList.Name, vFiltro.Name, True) <> 0) Then
                        If (Filtro.Trim() = String.Empty) Then
                            Filtro += String.Format(p.a(-1565826490), PROCNASA.Funciones.sqlEscape(TaskList.Name))
                        Else
                            Filtro += String.Format(p.a(-1565826470), PROCNASA.Funciones.sqlEscape(TaskList.Name))
                        End If
                    End If

                    If (Filtro.Trim() <> String.Empty) Then
                        Filtro = p.a(-1565817396) + Filtro
                    End If

                    ' The base query differs from FindBy's, while the filter text appended to it
                    ' is identical.
                    Dim _dt As DataTable = SqlHelper.ExecuteDatatable(p.a(-1565826311) + Filtro, ConnectionString)
                    If Not (_dt Is Nothing) AndAlso (_dt.Rows.Count > 0) Then
                        Dim TaskList_ls As New List(Of CLS_TaskListInfo)
                        For Each _row As DataRow In _dt.Rows
                            ' Only Id, Code, Name and Description are filled, and Id is assigned
                            ' directly with no DBNull check. Every other member keeps the default
                            ' of a new CLS_TaskListInfo.
                            TaskList_ls.Add(New CLS_TaskListInfo() With {.Id = _row(p.a(-1565824627)), .Code = _row(p.a(-1565814724)).ToString().Trim(),
                                                                         .Name = _row(p.a(-1565823782)).ToString().Trim(),
                                                                         .Description = _row(p.a(-1565794286)).ToString().Trim()})
                        Next
                        Result = TaskList_ls
                    End If
                Else
                    Throw New Exception(p.a(-1565808938))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565826283), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Returns the rows as a DataTable instead of objects. The four selected column names are
        ''' the same keys that GetTaskList(Row) reads into Id, Code, Name and Description.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Try
                ' ORDER BY 2,1 sorts by the second selected column, the one mapped to Code, and
                ' then by the first, the one mapped to Id.
                Return SqlHelper.ExecuteDatatable(
                    String.Format("SELECT [{0}], [{1}], [{2}], [{3}] FROM [FWK_TaskList] ORDER BY 2,1", p.a(-1565824627), p.a(-1565814724), p.a(-1565823782), p.a(-1565794286)), ConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565826121), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Looks up one value by key and returns the scalar converted to String. The key is
        ''' appended with CStr, so only digits and a possible minus sign enter the query text.
        ''' </summary>
        Public Function GetTaskListName(TaskList_Id As Integer) As String
            Try
                Dim TaskList_Name As String = SqlHelper.ExecuteScalar(p.a(-1565826147) _
                    + CStr(TaskList_Id), ConnectionString)
                Return TaskList_Name
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(-1565826087), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' The reverse lookup of GetTaskListName: the name is escaped with sqlEscape and formatted
        ''' into the query, and the scalar result is converted to Integer.
        ''' </summary>
        Public Function GetTaskListId(TaskList_Name As String) As Integer
            Try
                Return SqlHelper.ExecuteScalar(String.Format(p.a(-1565827072), PROCNASA.Funciones.sqlEscape(TaskList_Name)), ConnectionString)
            Catch ex As Exception
                ' Unlike the other methods, this one writes nothing to the console. Its failure
                ' message uses the same format as GetTaskListName, so both lookups report errors
                ' identically.
                Throw New Exception(String.Format(p.a(-1565826087), ex.Message))
            End Try
        End Function

    End Class
End Namespace
