' Checks that a reference budget book exists and matches the scenario chosen on the form, then
' fills the form and its grid from a target document located through a folder code. All form
' access goes through late-bound CallByName: a read takes a key argument, and a write calls one
' method with a key and a value. The grid's bound DataTable is filled only when it has no current
' rows. Rows with the same key are merged by summing, and three column totals are written back to
' the form before SaveDocumentTotals is called. Every early exit returns True, except the two
' conflict checks and any exception, which return False.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Public Class xBook
#Region " READS & SCENARIO "
#Region "--- SaveBookDocument"
    ''' <summary>
    ''' Returns False only when a task or child conflict is found, or when an exception is caught;
    ''' every other path, including the ones that quietly skip work, returns True so the caller can
    ''' go on.
    ''' </summary>
    Private Shared Function SaveBookDocument(ByVal bookForm As Object, ByVal bookData As Object) As Boolean

        ' Starts as False, so a path that ends in the Catch block returns False without setting
        ' it.
        Dim bResult As Boolean
        Dim NewRow As DataRow
        Dim CLS_BDC_End As CLS_Book_Document
        Dim dtTaskEnd As DataTable

        Dim dbGrid As New DataGridView
        ' The grid is fetched by name from the form; its DataSource is later cast to a DataTable,
        ' so it must be bound to one.
        dbGrid = CallByName(bookForm, StringLookup.dc(1078657387), CallType.Get)

        Dim CtFinalTask, TrafficLine As Integer
        Dim CodeFolderForSD As String
        Dim dtTaskStart As DataTable
        ' Stays 0 unless a scalar query sets it; the end document and store lookups at the later
        ' steps are keyed by this number.
        Dim NumDoctoBook As Integer = 0
        Dim dtStore As New DataTable
        Dim dtBookStart As DataTable
        Dim ScenarioBook As String
        Dim dtGrid As DataTable
        Dim SelectedRows() As DataRow
        ' Running sums over all grid rows, reset just before the totalling loop and written back
        ' to the form under three keys.
        Dim baseDeIncr, baseIncr, incr As Double
        Dim CLS_BDC_Start As CLS_Book_Document
        Dim TotalRow As DataRow
        ' Defaults to empty so the store comparison inside the row loop still works when no store
        ' row is found.
        Dim StoreCode As String = String.Empty

        dtBookStart = New DataTable

        Try
            '1- El Orçamento Inicial deve estar escolhido
            '-----------------------------------------------------------------------------
            dtBookStart = SqlHelper.ExecuteDatatable(StringLookup.dc(1078662514), CONFIG.SystemConnectionString)
            ' Without a row whose looked-up column is non-blank, nothing else runs and the
            ' function returns True.
            If Not dtBookStart Is Nothing AndAlso dtBookStart.Rows.Count > 0 AndAlso dtBookStart.Rows(0)(StringLookup.dc(1078657652)).ToString.Trim <> String.Empty Then

                '2-Carregar o Cls_Documento_Notas (Budget) 
                '-----------------------------------------------------------------------------
                CLS_BDC_Start = New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658196)))
                ' The start document is always read as document number 1 of its book.
                CLS_BDC_Start.SetNumDocto(1)

                '3- Obter o Código do Orçamento Inicial de Referência
                '-------------------------------------------------------------------------- 
                ScenarioBook = CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString.Trim

                ' Or does not short-circuit, so both tests are evaluated; either an empty value or
                ' the looked-up placeholder string stops here with an information message and a
                ' True result.
                If ScenarioBook = String.Empty Or ScenarioBook = StringLookup.dc(1078657395) Then

                    MessageBox.Show(StringLookup.dc(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bResult = True : Exit Try

                ElseIf CLS_BDC_Start.dtEnc.Rows(0)(StringLookup.dc(1078658222)) = ScenarioBook Or CLS_BDC_Start.dtEnc.Rows(0)(StringLookup.dc(1078658237)) = ScenarioBook Then

                    '4- Obter o Código do Orçamento de Desbobramento
                    '-------------------------------------------------------------------------- 
                    CodeFolderForSD = CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078658280)).ToString.Trim

                    ' The same empty and placeholder test as for the scenario; a failure leads to
                    ' the silent True exit in the Else branch.
                    If CodeFolderForSD <> String.Empty AndAlso CodeFolderForSD <> StringLookup.dc(1078657395) Then

                        Dim GridRowCount As Integer = 0

                        ' A non-empty nested form value is taken as a number: its task row is
                        ' checked against the folder code before any book data is loaded.
                        If CallByName(CallByName(CallByName(bookForm, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty Then

                            dtTaskStart = New DataTable
                            GridRowCount = Convert.ToInt32(CallByName(CallByName(CallByName(bookForm, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get))
                            ' The number is inserted into the query text by String.Format, and
                            ' Convert.ToInt32 above throws on non-numeric text, which the Catch
                            ' block turns into a False result.
                            dtTaskStart = SqlHelper.ExecuteDatatable(String.Format(StringLookup.dc(1078705375), GridRowCount), CONFIG.SystemConnectionString)
                            If Not dtTaskStart Is Nothing AndAlso dtTaskStart.Rows.Count > 0 Then

                                'No Orçamento de Desbobramento, da verifição da Existência da TaskStart
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078658280), dtTaskStart.Rows(0)(0).ToString)

                                ' A mismatch shows the found code and returns False; a match
                                ' returns True without loading anything. If the query returns no
                                ' rows, neither branch runs and control falls through to the
                                ' document steps below.
                                If dtTaskStart.Rows(0)(0).ToString <> CodeFolderForSD Then

                                    MsgBox(StringLookup.dc(1078705289) & dtTaskStart.Rows(0)(0).ToString())
                                    bResult = False
                                    Exit Try

                                ElseIf dtTaskStart.Rows(0)(0).ToString = CodeFolderForSD Then
                                    bResult = True : Exit Try
                                End If

                            End If

                        Else

                            '6- Obter o Numero de Pasta, Pois é apartir de lá que se dará todo o processo de sugestão da Tarefa no Orçamento
                            '--------------------------------------------------------------------------
                            NumDoctoBook = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078705239), CodeFolderForSD.ToString.Replace("'", "''")), CONFIG.SystemConnectionString))

                            '7- Verificar se o LH em apreço já possui filhos. Se sim não pode continuar
                            '--------------------------------------------------------------------------
                            If NumDoctoBook > 0 AndAlso CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078706132), CodeFolderForSD.Replace("'", "''")), CONFIG.SystemConnectionString)) > 0 Then

                                MsgBox(StringLookup.dc(1078706037))
                                bResult = False
                                Exit Try

                            End If
                        End If

                        '6- Obter o Numero de Pasta, Pois é apartir de lá que se dará todo o processo de sugestão da Tarefa no Orçamento
                        '--------------------------------------------------------------------------
                        NumDoctoBook = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078662844), CodeFolderForSD.Replace("'", "''")), CONFIG.SystemConnectionString))

                        '7- Obter o Magazem
                        '--------------------------------------------------------------------------
                        dtStore = SqlHelper.ExecuteDatatable(String.Format(StringLookup.dc(1078705979), NumDoctoBook), CONFIG.SystemConnectionString)
                        If Not dtStore Is Nothing AndAlso dtStore.Rows.Count > 0 Then
                            ' IIf evaluates both arguments, which is harmless here because
                            ' ToString on a DBNull value gives an empty string.
                            StoreCode = IIf(IsDBNull(dtStore.Rows(0)(0)), String.Empty, dtStore.Rows(0)(0).ToString)
                        End If

                        '8- Obter as datas (Fim&início) nas Estruturas para recalcular no documento de destino.
                        '--------------------------------------------------------------------------
                        CLS_BDC_End = New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658210)))
                        ' The target document is read by the number found above; if that number is
                        ' 0 and the header comes back empty, control reaches the message near the
                        ' end.
                        CLS_BDC_End.SetNumDocto(NumDoctoBook)

                        ' Only a target document with a header row fills the form; otherwise the
                        ' function shows the folder code and returns True.
                        If Not CLS_BDC_End.dtEnc Is Nothing AndAlso CLS_BDC_End.dtEnc.Rows.Count > 0 Then

                            ' These three header fields are copied to the form unconditionally,
                            ' overwriting whatever the form held.
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078698062), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078698062)))
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705852), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078705852)))
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705830), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078705830)))

                            ' Each conditional copy only fills a form field that still equals the
                            ' placeholder string, so values already entered by the user are kept.
                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699792)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699792), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699792)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699669)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699669), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699669)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699711)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699711), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699711)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078705747)).ToString.Trim = StringLookup.dc(1078657395) Then
                                ' This copy reads a header column whose key differs from the form
                                ' key it writes; the form key is overwritten again by a computed
                                ' total after the grid loop.
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705747), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699766)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699753)).ToString.Trim = StringLookup.dc(1078657395) Then
                                ' This key and the keys used at the other two total writes later
                                ' receive the computed totals, so any header values copied here
                                ' last only until then.
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699753), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699753)))
                            End If

                            ' Written unconditionally, unlike its neighbours, so this form field
                            ' always takes the header value.
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699739), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699739)))

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699587)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699587), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699587)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699690)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699690), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699690)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699630)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699630), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699630)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699615)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699615), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699615)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699600)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699600), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699600)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078705788)).ToString.Trim = StringLookup.dc(1078657395) Then
                                ' Another copy where the header column key and the form key
                                ' differ.
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705788), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699723)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078658510)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078658510), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078658510)))
                            End If

                            If CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699549)).ToString.Trim = StringLookup.dc(1078657395) Then
                                CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699549), CLS_BDC_End.dtEnc.Rows(0)(StringLookup.dc(1078699549)))
                            End If

                            dtGrid = dbGrid.DataSource
                            ' An empty filter and sort with CurrentRows returns every row that is
                            ' not deleted, so the count below is the number of live grid rows.
                            SelectedRows = dtGrid.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)

                            ' The grid is built from the target tasks only when it has no live
                            ' rows; a grid the user has already filled keeps its rows and only the
                            ' totals are recomputed.
                            If SelectedRows.Count = 0 Then
                                If Not SelectedRows Is Nothing AndAlso SelectedRows.Length > 0 Then

                                    For ctDelRows = 0 To SelectedRows.Length - 1 Step 1
                                        SelectedRows(ctDelRows).Delete()
                                    Next

                                End If

                                ' Cálculo do Material Global
                                '--------------------------------------------------------------------------
                                Dim TaskCode As String = String.Format(StringLookup.dc(1078705771), NumDoctoBook)
                                dtTaskEnd = New DataTable
                                dtTaskEnd = SqlHelper.ExecuteDatatable(TaskCode, CONFIG.SystemConnectionString)
                                If Not dtTaskEnd Is Nothing AndAlso dtTaskEnd.Rows.Count > 0 Then

                                    For CtFinalTask = 0 To dtTaskEnd.Rows.Count - 1 Step 1

                                        Dim LineFound As Boolean

                                        'Criação de uma nova linha no Grid
                                        '--------------------------------------------------------------------------
                                        NewRow = dtGrid.NewRow
                                        ' The quantity column is copied first; when the store code
                                        ' equals the looked-up value, the next line replaces it
                                        ' with another task column.
                                        NewRow(StringLookup.dc(1078657307)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078657307))

                                        If StoreCode = StringLookup.dc(1078657947) Then NewRow(StringLookup.dc(1078657307)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078658410))

                                        NewRow(StringLookup.dc(1078657314)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078657314))
                                        NewRow(StringLookup.dc(1078668865)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078668865))
                                        NewRow(StringLookup.dc(1078657960)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078657960))
                                        NewRow(StringLookup.dc(1078657594)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078657594))
                                        NewRow(StringLookup.dc(1078658527)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078658527))

                                        ' Each derived amount is percentage / 100 * unit value *
                                        ' quantity; for example a percentage of 20, a unit value
                                        ' of 5 and a quantity of 10 give 20 / 100 * 5 * 10 = 10.
                                        NewRow(StringLookup.dc(1078658720)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078657594)) / 100 * NewRow(StringLookup.dc(1078657960)) * NewRow(StringLookup.dc(1078657307))
                                        NewRow(StringLookup.dc(1078658643)) = dtTaskEnd.Rows(CtFinalTask)(StringLookup.dc(1078658527)) / 100 * NewRow(StringLookup.dc(1078657960)) * NewRow(StringLookup.dc(1078657307))
                                        ' The base amount has no percentage factor: with the same
                                        ' figures it is 5 * 10 = 50.
                                        NewRow(StringLookup.dc(1078658674)) = NewRow(StringLookup.dc(1078657960)) * NewRow(StringLookup.dc(1078657307))

                                        ' Cálculo da Verificação para Soma Igual Apresentar
                                        '--------------------------------------------------------------------------
                                        LineFound = False
                                        ' Rows already in the grid are scanned for the same key;
                                        ' since the loop does not exit on a match, every matching
                                        ' row receives the sums.
                                        For TrafficLine = 0 To dbGrid.Rows.Count - 1 Step 1

                                            If dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078657314)).Value = NewRow(StringLookup.dc(1078657314)) Then
                                                ' Values go through ToString and CDbl, so a null or
                                                ' non-numeric cell throws and the whole call ends in
                                                ' the Catch block with False.
                                                dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078657307)).Value = CDbl(dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078657307)).Value.ToString) + CDbl(NewRow(StringLookup.dc(1078657307)).ToString)
                                                dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658720)).Value = CDbl(dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658720)).Value.ToString) + CDbl(NewRow(StringLookup.dc(1078658720)).ToString)
                                                dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658643)).Value = CDbl(dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658643)).Value.ToString) + CDbl(NewRow(StringLookup.dc(1078658643)).ToString)
                                                ' For example, two tasks with the same key and
                                                ' quantities 3 and 4 end up as one grid row with
                                                ' quantity 7, and their amounts are summed the same
                                                ' way.
                                                dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658674)).Value = CDbl(dbGrid.Rows(TrafficLine).Cells(StringLookup.dc(1078658674)).Value.ToString) + CDbl(NewRow(StringLookup.dc(1078658674)).ToString)

                                                LineFound = True
                                            End If

                                        Next
                                        ' Grid Table
                                        '----------------------------------------------------------------------------
                                        If Not LineFound AndAlso NewRow(StringLookup.dc(1078657307)) > 0 Then
                                            dtGrid.Rows.Add(NewRow)
                                        End If
                                    Next
                                End If
                            End If

                            baseDeIncr = 0
                            baseIncr = 0
                            incr = 0

                            ' The totals cover every row of the bound table, whether it was just
                            ' built here or was already filled by the user.
                            For Each TotalRow In dtGrid.Rows
                                ' The first derived amount adds up into baseIncr, the second into
                                ' incr, and the base amount into baseDeIncr, matching the three
                                ' form keys written below.
                                baseIncr = baseIncr + CDbl(TotalRow(StringLookup.dc(1078658720)))
                                incr = incr + CDbl(TotalRow(StringLookup.dc(1078658643)))
                                baseDeIncr = baseDeIncr + CDbl(TotalRow(StringLookup.dc(1078658674)))
                            Next

                            ' The three sums replace the values copied from the target header
                            ' earlier under the same keys.
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699753), baseDeIncr)
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705747), baseIncr)
                            CallByName(CallByName(bookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078658510), incr)

                            ' Document totals are saved only after the form holds the new sums;
                            ' this is the only path that reaches this call.
                            SaveDocumentTotals(bookForm, bookData)
                            bResult = True
                            Exit Try

                        End If

                        ' Reached only when the target document has no header row: the folder code
                        ' is shown and the result is still True.
                        MsgBox(StringLookup.dc(1078705705) & CodeFolderForSD)
                        bResult = True : Exit Try

                    Else
                        ' An empty or placeholder folder code ends the process without any
                        ' message.
                        bResult = True : Exit Try

                    End If

                Else

                    ' A scenario that matches neither header field of the start document also
                    ' returns True without a message.
                    bResult = True : Exit Try
                    '-------------------------------------------------------------------------
                End If
            Else
                bResult = True
            End If

        Catch ex As Exception
            ' The exception message is shown and bResult keeps its initial False, which the caller
            ' receives.
            MsgBox(StringLookup.dc(1078702579) & ex.Message)
        End Try

        ' Every Exit Try lands here, so bResult holds whatever the path set before leaving.
        Return bResult

    End Function
#End Region
#End Region

End Class
