' Validates and recalculates quantity and value figures for the current row of a DataGridView,
' then writes document-level totals back to as_Cannon. All three functions take the grid as Object
' and treat a failed cast to DataGridView as success. Header fields are read from as_Cannon
' through nested late-bound CallByName calls, a property get followed by a get that takes a field
' key, and values are written through methods on that same inner object. Column and field names
' come from StringLookup.GetString by numeric key. ValidateRowAmount and WriteDocumentTotals
' compare a header product value against dtEnc on a freshly built CLS_Book_Document, and
' WriteDocumentTotals updates the edited row before summing every row, so the totals include the
' edit.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Public Class xBook


    ''' <summary>
    ''' Checks the received quantity typed into the current row against the row's balance and, when
    ''' it fits, copies it to one column and writes planned minus received to another. Every check
    ''' is a nested If, so a non-matching header, a hidden column or a blank cell falls through to
    ''' Return True. Example: received 12 against a balance of 10 shows a message, puts the planned
    ''' value back into the received cell and returns False.
    ''' </summary>
    Private Shared Function ValidateRowAmount(as_Cannon As Object, ad_DataGridView As Object) As Boolean
        Dim dgvDetails As DataGridView

        Try
            dgvDetails = CType(ad_DataGridView, DataGridView)
        Catch
            ' A non-grid argument cannot be checked, so it is reported as valid instead of failing
            ' the edit.
            Return True
        End Try

        Try
            Dim ldt_DataTable = New DataTable
            Dim ldt_Aux = New DataTable
            ' The outer call gets a property from as_Cannon and the inner one reads a keyed value
            ' from it. The result is trimmed so it can be compared as text with the dtEnc value
            ' below.
            Dim ls_nu_co_produto = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657470)).ToString.Trim

            ' A new CLS_Book_Document is built on every call from the book returned for a fixed
            ' key, and SetNumDocto(1) is called before dtEnc is inspected.
            Dim lo_CLS_Book_Document As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.GetString(1078657448)))
            lo_CLS_Book_Document.SetNumDocto(1)

            ' Checking Rows.Count first means an absent or empty header leaves the row untouched
            ' and returns True.
            If (lo_CLS_Book_Document.dtEnc IsNot Nothing) AndAlso (lo_CLS_Book_Document.dtEnc.Rows.Count > 0) Then
                If lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078658501)) = ls_nu_co_produto Then
                    If dgvDetails.Columns(StringLookup.GetString(1078658550)).Visible = True Then
                        ' IsNullOrEmpty and the trimmed comparison together require a non-blank
                        ' value in both the received and planned cells before any arithmetic. A
                        ' whitespace-only cell passes the first test but fails the second.
                        If Not String.IsNullOrEmpty(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658550)).Value) Then
                            If dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658550)).Value.ToString.Trim <> String.Empty Then
                                If Not String.IsNullOrEmpty(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value) Then
                                    If dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value.ToString.Trim <> String.Empty Then
                                        Dim ldecQtRecebida As Double = 0
                                        Dim ldecQtPrevista As Double = 0
                                        Dim ldecQtSaldoPrevisto As Double = 0

                                        ldecQtRecebida = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658550)).Value
                                        ' A negative amount is rejected without changing the cell,
                                        ' so the typed value stays for the user to correct.
                                        If ldecQtRecebida < 0 Then
                                            MsgBox(StringLookup.GetString(1078699135))
                                            Return False
                                        Else
                                            ldecQtPrevista = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value
                                            ldecQtSaldoPrevisto = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658445)).Value

                                            ' The limit is inclusive, so a received quantity equal
                                            ' to the balance column passes.
                                            If ldecQtRecebida > ldecQtSaldoPrevisto Then
                                                MsgBox(StringLookup.GetString(1078699012))
                                                ' Restoring the planned quantity into the edited
                                                ' cell keeps an over-balance value from staying in
                                                ' the grid.
                                                dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658550)).Value = ldecQtPrevista
                                                Return False
                                            Else
                                                ' The copy and the remainder are written only for a
                                                ' valid amount. The remainder is planned minus
                                                ' received, e.g. 10 - 4 = 6.
                                                dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078663356)).Value = ldecQtRecebida
                                                dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078663414)).Value = ldecQtPrevista - ldecQtRecebida
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Conversion failures, such as text in a numeric cell, land here. After the message
            ' the function ends with no Return, so the caller gets False, the Boolean default.
            MsgBox(String.Format(StringLookup.GetString(1078700031), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Rejects a zero or negative value in the quantity column of the current row: it shows a
    ''' message, resets the cell to 0 and returns False, so -3 becomes 0. A blank or whitespace cell
    ''' is accepted unchanged, and so is a non-grid argument.
    ''' </summary>
    Private Shared Function ValidateQuantity(as_Cannon As Object, ad_DataGridView As Object) As Boolean
        Dim dgvDetails As DataGridView

        Try
            dgvDetails = CType(ad_DataGridView, DataGridView)
        Catch
            Return True
        End Try

        Try
            If Not String.IsNullOrEmpty(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value) Then
                If dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value.ToString.Trim <> String.Empty Then

                    ' CDbl throws on non-numeric text. Control then goes to the Catch, which
                    ' reports it and leaves the default False as the result.
                    If CDbl(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value) <= 0 Then

                        MsgBox(StringLookup.GetString(1078699916))

                        dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value = 0
                        Return False
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078699854), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Recomputes the current row's line amount and two line values, then sums those columns across
    ''' every grid row. It derives the controlled quantity and the balance from header flags and
    ''' writes the rounded figures and a net amount back to as_Cannon. False comes only from a
    ''' failed ValidateRowLimits2 check or from the Catch. Blank cells or a missing product return
    ''' True and write no header totals.
    ''' </summary>
    Private Shared Function WriteDocumentTotals(as_Cannon As Object, ad_DataGridView As Object) As Boolean
        Dim dgvDetails As DataGridView

        Try
            Try
                dgvDetails = CType(ad_DataGridView, DataGridView)
            Catch
                Return True
            End Try

            Dim lo_CLS_Book_Document As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.GetString(1078657448)))
            lo_CLS_Book_Document.SetNumDocto(1)

            ' The product value read here drives every dtEnc comparison below.
            Dim ls_nu_co_produto = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657470)).ToString.Trim
            Dim ls_nu_talao_vinculado = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657349)).ToString.Trim

            ' An empty product, or one equal to the value also used as the first conclusion case,
            ' stops here with an information box and counts as success, so no totals are written.
            If ls_nu_co_produto = String.Empty Or ls_nu_co_produto = StringLookup.GetString(1078657395) Then
                MessageBox.Show(StringLookup.GetString(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If

            Dim ll_vr_saldo As Double = 0
            Dim ll_vr_total_previsto_geral As Double = 0
            Dim ll_vr_total_geral As Double = 0
            Dim ll_total_recebido_detalhe As Double = 0
            Dim ll_total_previsto_detalhe As Double = 0
            Dim ll_Qt_Total_Recebido As Double = 0
            Dim ll_Qt_Saldo As Double = 0
            Dim ll_qt_total_controlled As Double = 0
            Dim ll_qt_devolvido As Double = 0
            ' The conclusion flag selects how the controlled quantity is derived in the Select
            ' Case further down.
            Dim ls_st_conclusao As String = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699876)).ToString.Trim

            ' Late binding turns the returned object into a string for IsNullOrEmpty. Only a
            ' non-empty value is converted to Double, so a missing field leaves ll_qt_devolvido at
            ' 0.
            If Not String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699792))) Then
                ll_qt_devolvido = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699792))
            End If

            Dim ll_Qt_Recebido As Double = 0
            Dim ll_Qt_Previsto As Double = 0
            Dim ll_qt_total_detalhe As Double = 0

            ' Both quantity cells must be non-blank and not DBNull. Otherwise nothing is
            ' recalculated or written, and True is returned.
            If (Convert.ToString(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value).Trim <> String.Empty) AndAlso (Convert.ToString(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657960)).Value).Trim <> String.Empty) Then
                If (Not IsDBNull(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value)) AndAlso (Not IsDBNull(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657960)).Value)) Then
                    ' A failed limit check returns before any cell or header value is changed.
                    If ValidateRowLimits2(as_Cannon, ad_DataGridView) = False Then
                        Return False
                    End If

                    ' If any of these four header columns equals the product, the received
                    ' quantity comes from the quantity cell. Otherwise a fifth column selects
                    ' another cell, and if nothing matches ll_Qt_Recebido stays 0, which zeroes
                    ' all three line results. With no dtEnc rows, Rows(0) throws and the outer
                    ' Catch handles it.
                    If (lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078658422)) = ls_nu_co_produto) OrElse _
                       (lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078699776)) = ls_nu_co_produto) OrElse _
                       (lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078699829)) = ls_nu_co_produto) OrElse _
                       (lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078699814)) = ls_nu_co_produto) Then
                        ll_Qt_Recebido = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value
                    Else
                        If lo_CLS_Book_Document.dtEnc.Rows(0).Item(StringLookup.GetString(1078657361)) = ls_nu_co_produto Then
                            ll_Qt_Recebido = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657939)).Value
                        End If
                    End If

                    ll_Qt_Previsto = dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657960)).Value
                    Dim ls_st_pagto_parcial As String = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699739)).ToString.Trim

                    Dim ll_qt_anterior As Double
                    ' The keyed value is trimmed text converted implicitly to Double. Empty or
                    ' non-numeric text throws and is taken as 0.
                    Try
                        ll_qt_anterior = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699723)).ToString.Trim
                    Catch
                        ll_qt_anterior = 0
                    End Try

                    Try
                        ' The stored balance is only a starting value, because two of the
                        ' partial-payment cases below replace it.
                        ll_vr_saldo = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699766)).ToString.Trim
                    Catch
                        ll_vr_saldo = 0
                    End Try

                    ' The line amount is the product of the two quantity cells, e.g. 4 * 2.5 = 10.
                    ' It is stored rounded to five decimals, so the row loop sums the rounded
                    ' figure.
                    ll_qt_total_detalhe = ll_Qt_Recebido * ll_Qt_Previsto
                    dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658674)).Value = Math.Round(ll_qt_total_detalhe, 5)

                    Dim ll_vr_unitario As Double = 0
                    Dim ll_vr_unitario_final As Double = 0

                    ' DBNull unit values stay 0. Other values are cast to Double, which throws on
                    ' non-numeric content.
                    If Not IsDBNull(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657594)).Value) Then
                        ll_vr_unitario = CType(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078657594)).Value, Double)
                    End If

                    If Not IsDBNull(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658527)).Value) Then
                        ll_vr_unitario_final = CType(dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658527)).Value, Double)
                    End If

                    ' Unit values are divided by 100 before scaling by the line amount: unit 250
                    ' with amount 10 gives 250 / 100 * 10 = 25.
                    ll_total_recebido_detalhe = Math.Round(ll_vr_unitario / 100 * (ll_Qt_Recebido * ll_Qt_Previsto), 5)
                    ll_total_previsto_detalhe = Math.Round(ll_vr_unitario_final / 100 * (ll_Qt_Recebido * ll_Qt_Previsto), 5)

                    dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658720)).Value = ll_total_recebido_detalhe
                    dgvDetails.CurrentRow.Cells(StringLookup.GetString(1078658643)).Value = ll_total_previsto_detalhe

                    Dim ll_qt_recebido_detalhe As Double
                    Dim ll_vr_total_previsto_detalhe As Double = 0
                    Dim ll_vr_total_detalhe As Double = 0

                    ' Every row is summed, including the current row just updated, so the totals
                    ' reflect the edit at once.
                    For Each dgvRow As DataGridViewRow In dgvDetails.Rows

                        ' A cell that cannot be converted, e.g. DBNull in a row never calculated,
                        ' counts as 0 instead of stopping the totals.
                        Try
                            ll_qt_recebido_detalhe = dgvRow.Cells(StringLookup.GetString(1078658674)).Value
                        Catch
                            ll_qt_recebido_detalhe = 0

                        End Try

                        Try
                            ll_vr_total_previsto_detalhe = dgvRow.Cells(StringLookup.GetString(1078658720)).Value
                        Catch
                            ll_vr_total_previsto_detalhe = 0

                        End Try

                        Try
                            ll_vr_total_detalhe = dgvRow.Cells(StringLookup.GetString(1078658643)).Value
                        Catch
                            ll_vr_total_detalhe = 0

                        End Try


                        ' The accumulators start at 0 on each call, so the sums are rebuilt from
                        ' scratch rather than adjusted.
                        ll_Qt_Total_Recebido = ll_Qt_Total_Recebido + ll_qt_recebido_detalhe
                        ll_vr_total_previsto_geral = ll_vr_total_previsto_geral + ll_vr_total_previsto_detalhe
                        ll_vr_total_geral = ll_vr_total_geral + ll_vr_total_detalhe

                    Next

                    ' Three conclusion values are handled: no control, a percentage of the
                    ' received total, or the header amount as it stands. For the percentage, a
                    ' total of 200 with 10 gives 200 * 10 / 100 = 20. Any other value leaves the
                    ' controlled quantity at 0.
                    Select Case ls_st_conclusao
                        Case StringLookup.GetString(1078657395)
                            ll_qt_total_controlled = 0
                        Case StringLookup.GetString(1078701477)
                            ll_qt_total_controlled = ll_Qt_Total_Recebido * (ll_qt_devolvido / 100)
                        Case StringLookup.GetString(1078701405)
                            ll_qt_total_controlled = ll_qt_devolvido
                    End Select

                    ' The partial-payment flag reuses the percentage and fixed-amount keys. This
                    ' first case takes a percentage of what remains after control, e.g. (200 - 20)
                    ' * 50 / 100 = 90, then calls the second as_Cannon method with the balance
                    ' field key and True.
                    If ls_st_pagto_parcial = StringLookup.GetString(1078701477) Then
                        ll_vr_saldo = (ll_Qt_Total_Recebido - ll_qt_total_controlled) * (ll_qt_anterior / 100)
                        CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), True)
                    End If

                    If ls_st_pagto_parcial = StringLookup.GetString(1078701405) Then
                        ' Here the balance becomes the sum of the first line-value column over all
                        ' rows.
                        ll_vr_saldo = ll_vr_total_previsto_geral
                        CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), True)
                    End If

                    ' This case keeps the balance read from as_Cannon and passes False with the
                    ' same field key. A flag matching none of the three cases keeps that value and
                    ' makes no call.
                    If ls_st_pagto_parcial = StringLookup.GetString(1078701397) Then
                        CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), False)
                    End If

                    ' The balance quantity adds the received total, the balance and the second
                    ' line-value sum, then subtracts the controlled quantity: 200 + 90 - 20 + 50 =
                    ' 320.
                    ll_Qt_Saldo = ll_Qt_Total_Recebido + ll_vr_saldo - ll_qt_total_controlled + ll_vr_total_geral
                    ' Each result is rounded to five decimals and sent as text through the write
                    ' method, so its format follows the current culture's ToString.
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699753), Math.Round(ll_Qt_Total_Recebido, 5).ToString)
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699669), Math.Round(ll_qt_total_controlled, 5).ToString)
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699766), Math.Round(ll_vr_saldo, 5).ToString)
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699711), Math.Round(ll_Qt_Saldo, 5).ToString)
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078658510), Math.Round(ll_vr_total_geral, 5).ToString)

                    ' The gross value is read back under the key just written with the rounded
                    ' balance quantity, so the net amount starts from that stored figure.
                    Dim ll_vr_bruto As Double = CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699711))
                    ' Each of the five deductions counts as 0 when its field is empty. IIf
                    ' evaluates both branches, so the field is read twice either way.
                    Dim ll_vr_abatimento_1 As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699690))), 0, CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699690)))
                    Dim ll_vr_abatimento_2 As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699615))), 0, CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699615)))
                    Dim ll_vr_abatimento_3 As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699600))), 0, CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699600)))
                    Dim ll_vr_abatimento_4 As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699587))), 0, CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699587)))
                    Dim ll_vr_abatimento_5 As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699630))), 0, CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699630)))
                    ' The net value is the gross minus the five deductions, e.g. 320 - 20 - 0 - 0
                    ' - 0 - 0 = 300. It is written without the five-decimal rounding used for the
                    ' other figures.
                    Dim ll_vr_liquido As Double = ll_vr_bruto - ll_vr_abatimento_1 - ll_vr_abatimento_2 - ll_vr_abatimento_3 - ll_vr_abatimento_4 - ll_vr_abatimento_5
                    CallByName(CallByName(as_Cannon, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699549), ll_vr_liquido.ToString)

                End If
            End If

            Return True

        Catch ex As Exception
            ' Any exception ends here, including a dtEnc without rows or a failed conversion.
            ' There is no Return after the message, so the function returns False, the Boolean
            ' default.
            MsgBox(String.Format(StringLookup.GetString(1078699533), ex.Message))
        End Try

    End Function


End Class
