' Runs lookup dialogs that fill a text box, or an object's properties, from a row the user picks.
' RunCommand compares a command string against resource strings and sends the target to one
' private helper. Each helper gets a DataTable, either from a SQL query run on the shared book
' connection string or from a business-layer call. It then passes the table and the box's current
' text to ayudaF4x_. When a row comes back, the helper writes a display value to Text and an
' identifier to Tag, so callers must read Tag for the key rather than parsing Text.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Funciones


''' <summary>
''' Static-only dispatcher; it holds no state, so each call builds and releases its own connection
''' and table.
''' </summary>
Public NotInheritable Class TextBoxHelpActions

    ''' <summary>
    ''' The If/ElseIf chain tests in order and stops at the first match, so if two resource keys
    ''' ever resolved to the same text, only the earlier branch would run. Several commands share a
    ''' helper, and the branch for key 589867544 does nothing. Any command with no match falls
    ''' through to the file dialog.
    ''' </summary>
    Public Shared Sub RunCommand(ByVal target As Object, ByVal command As String, ByRef state As Integer, ByVal fileDialog As OpenFileDialog)

        ' Late-bound conversion; the box is only used in the file-dialog branch, while the helpers
        ' receive the original object.
        Dim targetBox As TextBox = target

        If command = ResourceStrings.GetString(589867990) Then
            ShowPrimaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867583) Then
            ShowCombinedListHelp(target)
        ElseIf command = ResourceStrings.GetString(589868011) Then
            ShowReportHelp(target)
        ElseIf command = ResourceStrings.GetString(589868018) Then
            ShowItemWithGroupHelp(target)
        ElseIf command = ResourceStrings.GetString(589867526) Then
            ShowDetailListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867629) Then
            ShowAlternateDetailListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867544) Then
        ElseIf command = ResourceStrings.GetString(589867566) Then
            ShowExcelTemplateHelp(target)
        ElseIf command = ResourceStrings.GetString(589867610) Then
            ShowTertiaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867636) Then
            ShowTertiaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867590) Then
            FillObjectFromTaskHelp(target)
        ElseIf command = ResourceStrings.GetString(589867616) Then
            ShowPrimaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867655) Then
            ShowPrimaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867674) Then
            ShowSecondaryListHelp(target)
        ElseIf command = ResourceStrings.GetString(589867571) Then
            LORVAVEX.MINETRA.WinForms.eBOOK.CLS_BasicHelps.SubSetHelp(target)
        ElseIf command = ResourceStrings.GetString(589872269) Then
            LORVAVEX.MINETRA.WinForms.eBOOK.CLS_BasicHelps.OLAPCubeHelp(target)
        ElseIf command = ResourceStrings.GetString(589872286) Then
            ShowPolicyHelp(target)
        Else
            ' Text is changed only when the dialog returns OK; Cancel keeps the previous value.
            If fileDialog.ShowDialog() = DialogResult.OK Then
                targetBox.Text = fileDialog.FileName
            End If
        End If

    End Sub


    ''' <summary>
    ''' Fills a table from one resource query and offers it in the picker, seeded with the current
    ''' text. The chosen row's name column goes through a late-bound property read before landing in
    ''' Text, and its id column goes to Tag. An empty Catch swallows any failure, leaving the box as
    ''' it was.
    ''' </summary>
    Private Shared Sub ShowPrimaryListHelp(ByRef field As TextBox)
        Dim connection As SqlConnection = Nothing
        Dim adapter As SqlDataAdapter = Nothing
        Try
            ' The connection is never opened explicitly; SqlDataAdapter.Fill opens a closed
            ' connection for the query and closes it afterwards.
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            adapter = New SqlDataAdapter(ResourceStrings.GetString(589872272), connection)
            Dim listTable As New DataTable
            adapter.Fill(listTable)
            ' Besides the table and search text, the call passes a title key, a display column and
            ' another column key, and leaves the six optional grouping slots empty.
            Dim selectedRow As DataRow = ayudaF4x_(listTable, field.Text, ResourceStrings.GetString(589872380), ResourceStrings.GetString(589872903), ResourceStrings.GetString(589872920), String.Empty,
                                          String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
            If selectedRow IsNot Nothing Then
                ' CallByName reads a named property from the cell value at run time; CStr then
                ' forces the result to a String for Text.
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872903)), ResourceStrings.GetString(589872934), CallType.Get))

                ' Tag receives the raw cell object, not a string, so consumers must convert it
                ' themselves.
                field.Tag = selectedRow(ResourceStrings.GetString(589872955))
            End If
        Catch ex As Exception
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ShowPrimaryListHelp but with its own query and picker title; its display, id
    ''' and late-bound property keys are the same.
    ''' </summary>
    Private Shared Sub ShowSecondaryListHelp(ByRef field As TextBox)
        Dim connection As SqlConnection = Nothing
        Dim adapter As SqlDataAdapter = Nothing
        Try
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            adapter = New SqlDataAdapter(ResourceStrings.GetString(589872972), connection)
            Dim listTable As New DataTable
            adapter.Fill(listTable)
            Dim selectedRow As DataRow = ayudaF4x_(listTable, field.Text, ResourceStrings.GetString(589873075), ResourceStrings.GetString(589872903), ResourceStrings.GetString(589872920), String.Empty,
                                          String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872903)), ResourceStrings.GetString(589872934), CallType.Get))

                field.Tag = selectedRow(ResourceStrings.GetString(589872955))
            End If
        Catch ex As Exception
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same as ShowPrimaryListHelp except for the query; the picker title key matches the primary
    ''' help.
    ''' </summary>
    Private Shared Sub ShowTertiaryListHelp(ByRef field As TextBox)
        Dim connection As SqlConnection = Nothing
        Dim adapter As SqlDataAdapter = Nothing
        Try
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            adapter = New SqlDataAdapter(ResourceStrings.GetString(589873108), connection)
            Dim listTable As New DataTable
            adapter.Fill(listTable)
            Dim selectedRow As DataRow = ayudaF4x_(listTable, field.Text, ResourceStrings.GetString(589872380), ResourceStrings.GetString(589872903), ResourceStrings.GetString(589872920), String.Empty,
                                          String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872903)), ResourceStrings.GetString(589872934), CallType.Get))

                field.Tag = selectedRow(ResourceStrings.GetString(589872955))
            End If
        Catch ex As Exception
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes its rows from CLS_EXCEL_IMPORT_LIST instead of a query, so no connection is involved.
    ''' Text and Tag both get trimmed strings, and errors are reported in a message box rather than
    ''' swallowed.
    ''' </summary>
    Private Shared Sub ShowExcelTemplateHelp(ByRef field As TextBox)
        Dim templateTable As New DataTable
        Try

            Dim selectedRow As DataRow = ayudaF4x_(CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList, field.Text, ResourceStrings.GetString(589872718),
                                          ResourceStrings.GetString(589872724), ResourceStrings.GetString(589872741), String.Empty, String.Empty, String.Empty,
                                          String.Empty, String.Empty, String.Empty)

            If Not selectedRow Is Nothing Then
                field.Text = selectedRow(ResourceStrings.GetString(589872755)).ToString.Trim
                field.Tag = selectedRow(ResourceStrings.GetString(589872772)).ToString.Trim
            End If

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589872791) & ex.Message, ResourceStrings.GetString(589872816))
        End Try
    End Sub

    ''' <summary>
    ''' Builds one in-memory table that merges two result sets into a two-level list. Each row
    ''' carries a type marker, an id, a display name and a parent id. First-query rows are groups
    ''' with parent 0, and second-query rows are items whose parent is their group id.
    ''' </summary>
    Private Shared Sub ShowCombinedListHelp(ByRef field As TextBox)
        Dim index As Integer
        Dim sourceTable, helpTable As DataTable
        Dim column As DataColumn
        Dim adapter As SqlDataAdapter = Nothing
        Dim selectedRow, groupRow, itemRow As DataRow
        Dim connection As SqlConnection = Nothing
        adapter = Nothing

        Try
            ' The four columns are untyped (String), so numeric ids and the literal 0 are stored
            ' as text.
            helpTable = New DataTable
            column = New DataColumn(ResourceStrings.GetString(589872836))
            helpTable.Columns.Add(column)
            column = New DataColumn(ResourceStrings.GetString(589872857))
            helpTable.Columns.Add(column)
            column = New DataColumn(ResourceStrings.GetString(589872874))
            helpTable.Columns.Add(column)
            column = New DataColumn(ResourceStrings.GetString(589872888))
            helpTable.Columns.Add(column)

            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Dim query As String
            ' Same query key as ShowPrimaryListHelp, so the group level matches that list.
            query = ResourceStrings.GetString(589872272)
            adapter = New SqlDataAdapter(query, connection)
            sourceTable = New DataTable
            adapter.Fill(sourceTable)

            Dim groupCount As Integer = sourceTable.Rows.Count()
            ' One-based counter read back with index - 1; zero rows means the loop body never
            ' runs.
            For index = 1 To groupCount
                groupRow = helpTable.NewRow
                groupRow(ResourceStrings.GetString(589872836)) = ResourceStrings.GetString(589871371)
                groupRow(ResourceStrings.GetString(589872857)) = sourceTable.Rows(index - 1)(ResourceStrings.GetString(589872955))
                groupRow(ResourceStrings.GetString(589872874)) = sourceTable.Rows(index - 1)(ResourceStrings.GetString(589872903))
                ' Groups get parent 0 to mark that they have no parent.
                groupRow(ResourceStrings.GetString(589872888)) = 0
                helpTable.Rows.Add(groupRow)
            Next

            query = ResourceStrings.GetString(589871360)
            ' The adapter variable is reassigned to the item query; the same connection object is
            ' reused.
            adapter = New SqlDataAdapter(query, connection)
            sourceTable = New DataTable
            adapter.Fill(sourceTable)

            Dim itemCount As Integer = sourceTable.Rows.Count()
            For index = 1 To itemCount
                itemRow = helpTable.NewRow
                itemRow(ResourceStrings.GetString(589872836)) = ResourceStrings.GetString(589871445)
                ' An item's id and display name come from columns other than the group's id and
                ' name. Its parent is taken from the column that held the id in the group query.
                itemRow(ResourceStrings.GetString(589872857)) = sourceTable.Rows(index - 1)(ResourceStrings.GetString(589871465))
                itemRow(ResourceStrings.GetString(589872874)) = sourceTable.Rows(index - 1)(ResourceStrings.GetString(589872755))
                itemRow(ResourceStrings.GetString(589872888)) = sourceTable.Rows(index - 1)(ResourceStrings.GetString(589872955))
                helpTable.Rows.Add(itemRow)
            Next

            ' The type-marker column is passed twice in the grouping slots, which is how the
            ' merged groups and items are told apart in the picker.
            selectedRow = ayudaF4x_(helpTable, field.Text, ResourceStrings.GetString(589871483), ResourceStrings.GetString(589872874), ResourceStrings.GetString(589872920), ResourceStrings.GetString(589872836),
                           ResourceStrings.GetString(589872836), String.Empty, String.Empty, String.Empty, String.Empty)

            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872874)), ResourceStrings.GetString(589872934), CallType.Get))
                field.Tag = selectedRow(ResourceStrings.GetString(589872857))
                ' Only item rows get a compound Tag. For example, an item with id 12 whose group
                ' id is 7 yields "7", then the separator resource string, then "12". A group row
                ' keeps just its own id.
                If selectedRow(ResourceStrings.GetString(589872836)) = ResourceStrings.GetString(589871445) Then _
                    field.Tag = selectedRow(ResourceStrings.GetString(589872888)) & ResourceStrings.GetString(589871517) & field.Tag
            End If

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589871509) & ex.Message)
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The report list comes from CLS_Reportes. When the result is Nothing or has no rows, a
    ''' message box is shown and the picker is skipped, so an empty list never opens an empty
    ''' dialog.
    ''' </summary>
    Private Shared Sub ShowReportHelp(ByRef field As TextBox)
        Try
            Dim reportTable As New DataTable

            ' The DataTable created above is replaced at once by the business-layer result.
            reportTable = CLS_Reportes.getAllReports

            If Not reportTable Is Nothing AndAlso reportTable.Rows.Count > 0 Then
                Dim selectedRow As DataRow = ayudaF4x_(reportTable, field.Text, ResourceStrings.GetString(589871537), ResourceStrings.GetString(589871577), ResourceStrings.GetString(589871596),
                                              String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                                              String.Empty)

                If Not selectedRow Is Nothing Then
                    field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589871577)), ResourceStrings.GetString(589872934), CallType.Get))
                    ' Tag comes from a different column than the one shown in Text.
                    field.Tag = selectedRow(ResourceStrings.GetString(589871614))
                End If
            Else
                MsgBox(ResourceStrings.GetString(589871605))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks an item and then makes sure Tag names both the item's group and the item itself. The
    ''' group part comes from the item row when it holds a valid value; otherwise the groups are
    ''' looked up and, if needed, chosen by the user.
    ''' </summary>
    Private Shared Sub ShowItemWithGroupHelp(ByRef field As TextBox)
        Dim selectedRow As DataRow
        Dim groupTable As DataTable

        Dim connection As SqlConnection = Nothing
        Dim query As String
        Dim adapter As SqlDataAdapter = Nothing
        Try
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            query = ResourceStrings.GetString(589871360)
            adapter = New SqlDataAdapter(query, connection)
            Dim itemTable As New DataTable
            adapter.Fill(itemTable)
            selectedRow = ayudaF4x_(itemTable, field.Text, ResourceStrings.GetString(589871144), ResourceStrings.GetString(589872755), ResourceStrings.GetString(589872920), String.Empty, String.Empty,
                           String.Empty, String.Empty, String.Empty, String.Empty)
            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872755)), ResourceStrings.GetString(589872934), CallType.Get))
                ' Concatenating with String.Empty forces Tag to a String holding only the item id
                ' at this point; the group part is added in front below.
                field.Tag = String.Empty & selectedRow(ResourceStrings.GetString(589871465))
                ' The group is used directly only if it is non-null, numeric and above zero. A
                ' null, non-numeric, zero or negative value counts as unassigned and triggers the
                ' lookup.
                If (Not IsDBNull(selectedRow(ResourceStrings.GetString(589872955))) AndAlso IsNumeric(selectedRow(ResourceStrings.GetString(589872955))) AndAlso
                    selectedRow(ResourceStrings.GetString(589872955)) > 0) Then
                    field.Tag = selectedRow(ResourceStrings.GetString(589872955)) & ResourceStrings.GetString(589871517) & field.Tag
                Else
                    ' The resource template's placeholder is filled with a column value from the
                    ' chosen item to build the group query.
                    query = String.Format(ResourceStrings.GetString(589871154), selectedRow(ResourceStrings.GetString(589871245)))

                    Dim groupAdapter As New SqlDataAdapter(query, connection)
                    groupTable = New DataTable
                    groupAdapter.Fill(groupTable)
                    ' More than one candidate group: the user must choose, with an empty search
                    ' string so no candidate is filtered out at the start.
                    If groupTable.Rows.Count > 1 Then
                        Dim groupRow As DataRow = ayudaF4x_(groupTable, String.Empty, ResourceStrings.GetString(589872380), ResourceStrings.GetString(589872903),
                                                      ResourceStrings.GetString(589872920), String.Empty, String.Empty, String.Empty,
                                                      String.Empty, String.Empty, String.Empty)
                        If groupRow IsNot Nothing Then
                            field.Tag = groupRow(ResourceStrings.GetString(589872955)) & ResourceStrings.GetString(589871517) & field.Tag
                        Else
                            MessageBox.Show(ResourceStrings.GetString(589871256), ResourceStrings.GetString(589871286), MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
                            field.Text = String.Empty
                            field.Tag = String.Empty
                        End If
                    ElseIf groupTable.Rows.Count = 1 Then
                        field.Tag = groupTable.Rows(0)(ResourceStrings.GetString(589872955)) & ResourceStrings.GetString(589871517) & field.Tag
                    Else
                        MessageBox.Show(ResourceStrings.GetString(589871305), ResourceStrings.GetString(589871875), MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        field.Text = String.Empty
                        field.Tag = String.Empty
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' The box is cleared only when an item had already been picked, so a failure before or
            ' inside the first picker leaves the old value intact.
            If selectedRow IsNot Nothing Then
                field.Text = String.Empty
                field.Tag = String.Empty
            End If
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the picker with an empty search string, so the box's current text is not used. Four
    ''' extra column keys fill the grouping slots. Text gets a late-bound property of one column and
    ''' Tag the id as a String. Errors name the failing method through ex.TargetSite.
    ''' </summary>
    Private Shared Sub ShowDetailListHelp(ByRef field As TextBox)
        Dim connection As SqlConnection = Nothing
        Dim adapter As SqlDataAdapter = Nothing
        Try
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            adapter = New SqlDataAdapter(ResourceStrings.GetString(589871889), connection)
            Dim listTable As New DataTable
            adapter.Fill(listTable)
            Dim selectedRow As DataRow = ayudaF4x_(listTable, String.Empty, ResourceStrings.GetString(589872012), ResourceStrings.GetString(589871614), ResourceStrings.GetString(589871614),
                                          ResourceStrings.GetString(589872020), ResourceStrings.GetString(589867526), ResourceStrings.GetString(589872037), ResourceStrings.GetString(589872054),
                                          String.Empty, String.Empty)

            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872020)), ResourceStrings.GetString(589872934), CallType.Get))
                field.Tag = String.Empty & selectedRow(ResourceStrings.GetString(589871614))
            End If
        Catch ex As Exception
            ' TargetSite is the method that threw, which may lie inside the data or picker code
            ' rather than this helper.
            MessageBox.Show(ResourceStrings.GetString(589872075) & ex.TargetSite.Name & ResourceStrings.GetString(589867514) & ex.Message, ResourceStrings.GetString(589868540),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Identical to ShowDetailListHelp except for the query and the error-message prefix.
    ''' </summary>
    Private Shared Sub ShowAlternateDetailListHelp(ByRef field As TextBox)
        Dim connection As SqlConnection = Nothing
        Dim adapter As SqlDataAdapter = Nothing
        Try
            connection = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            adapter = New SqlDataAdapter(ResourceStrings.GetString(589872097), connection)
            Dim listTable As New DataTable
            adapter.Fill(listTable)
            Dim selectedRow As DataRow = ayudaF4x_(listTable, String.Empty, ResourceStrings.GetString(589872012), ResourceStrings.GetString(589871614), ResourceStrings.GetString(589871614),
                                          ResourceStrings.GetString(589872020), ResourceStrings.GetString(589867526), ResourceStrings.GetString(589872037), ResourceStrings.GetString(589872054),
                                          String.Empty, String.Empty)
            If selectedRow IsNot Nothing Then
                field.Text = CStr(CallByName(selectedRow(ResourceStrings.GetString(589872020)), ResourceStrings.GetString(589872934), CallType.Get))
                field.Tag = String.Empty & selectedRow(ResourceStrings.GetString(589871614))
            End If
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589871701) & ex.TargetSite.Name & ResourceStrings.GetString(589867514) & ex.Message, ResourceStrings.GetString(589868540),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            connection.Dispose()
            adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Public and typed As Object so it can fill any object that exposes the named properties.
    ''' Properties are read and written through CallByName using resource keys, so a target lacking
    ''' them fails at run time and the message box below reports it.
    ''' </summary>
    Public Shared Sub FillObjectFromTaskHelp(ByVal target As Object)
        Try
            ' Columns are addressed by position: column 0 is the key and column 2 the display
            ' value, so the help table must have at least three columns.
            Dim taskTable As DataTable = New CLS_TaskList().GetSimpleHelpTable
            ' The target's current value, read late-bound, seeds the search.
            Dim selectedRow As DataRow = ayudaF4x_(taskTable, CStr(CallByName(target, ResourceStrings.GetString(589871755), CallType.Get)), ResourceStrings.GetString(589871744), taskTable.Columns(0).ColumnName,
                                          ResourceStrings.GetString(589871614), taskTable.Columns(2).ColumnName, ResourceStrings.GetString(589871776),
                                          String.Empty, String.Empty, String.Empty, String.Empty)
            If Not selectedRow Is Nothing Then
                ' Two properties are set in turn: first the trimmed display value, then the key as
                ' a String. If the second write fails, the first has already changed the target.
                CallByName(target, ResourceStrings.GetString(589871755), CallType.Let, selectedRow(taskTable.Columns(2).ColumnName).ToString.Trim)
                CallByName(target, ResourceStrings.GetString(589871795), CallType.Let, String.Empty & selectedRow(taskTable.Columns(0).ColumnName))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(589871817), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Rows come from CLS_PolicyBAL, so no SQL is run here. Two grouping columns are passed to the
    ''' picker, and both Text and Tag get trimmed strings instead of the raw cell or a late-bound
    ''' property.
    ''' </summary>
    Private Shared Sub ShowPolicyHelp(ByRef field As TextBox)
        Dim policyTable As DataTable = New DataTable
        Try
            Dim selectedRow As DataRow = ayudaF4x_(New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL().GetSimpleHelpTable(),
                                          field.Text, ResourceStrings.GetString(589871825), ResourceStrings.GetString(589871577), ResourceStrings.GetString(589872920),
                                          ResourceStrings.GetString(589871614), ResourceStrings.GetString(589870349), String.Empty, String.Empty, String.Empty,
                                          String.Empty)
            If Not selectedRow Is Nothing Then
                field.Text = selectedRow(ResourceStrings.GetString(589871577)).ToString.Trim
                field.Tag = selectedRow(ResourceStrings.GetString(589871614)).ToString.Trim
            End If
        Catch ex As Exception
            ' Uses the same message and caption keys as the Excel template help.
            MessageBox.Show(ResourceStrings.GetString(589872791) & ex.Message, ResourceStrings.GetString(589872816))

        End Try
    End Sub

End Class
