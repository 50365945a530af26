' Recomputes the totals of an invoice-like document whenever the current grid line has the
' required cells filled in. First it checks the line's output unit and stock. Then it derives that
' line's base, discount and tax amounts, writes them back into the grid, and sums those three
' columns over every grid row. It combines the sums with a principal tax and a secondary tax whose
' type codes and percentages are read by name from the object reached through `row`. It writes the
' totals back through that object and finally derives a net TOTAL from stored fields. All access
' to `row` goes through `CallByName`, so member names are resolved at run time from
' `StringLookup.dc` keys.
Imports System.Data.SqlClient
Imports MinetraData.Datos

Partial Public Class xBook


    ''' <summary>
    ''' Returns False only when one of the two validators rejects the line. It returns True when it
    ''' skips work or finishes. After an exception is reported, no Return runs, so the caller gets
    ''' the Boolean default, False.
    ''' </summary>
    Private Shared Function UpdateInvoiceLineTotals(ByVal row As Object, ByVal dgv As Object) As Boolean
        Try

            Dim view As DataGridView

            ' A `dgv` that cannot be cast makes `CType` throw, and the line is treated as needing
            ' no recalculation. A `Nothing` grid passes the cast and later fails on `CurrentRow`,
            ' which the outer Catch reports.
            Try
                view = CType(dgv, DataGridView)
            Catch
                Return True
            End Try

            ' Both cells must be neither blank nor DBNull. Otherwise the method does nothing and
            ' returns True.
            If Convert.ToString(view.CurrentRow.Cells(StringLookup.dc(1078657307)).Value).Trim <> String.Empty AndAlso Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657307)).Value) AndAlso
               Convert.ToString(view.CurrentRow.Cells(StringLookup.dc(1078657314)).Value).Trim <> String.Empty AndAlso Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657314)).Value) Then

                ' The unit check runs before the unit is read, so a False result stops everything
                ' before any cell or total is touched.
                If Not Inventarios_ValidaUnidadSalida(row, dgv) Then
                    Return False
                End If

                Dim UnidadSalida As String = CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString.Trim
                ' An empty unit, or one equal to the code that the tax-type Select also treats as
                ' zero, shows an information message and returns True without recomputing.
                If UnidadSalida = String.Empty Or UnidadSalida = StringLookup.dc(1078657395) Then
                    MessageBox.Show(StringLookup.dc(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return True
                End If

                Dim TotalBase1 As Double = 0
                Dim TotalBase2 As Double = 0
                Dim rowValorRebaja As Double = 0
                Dim rowValorImpuesto As Double = 0
                Dim TotalBase As Double = 0
                Dim TotalImpuesto As Double = 0
                Dim TotalValor As Double = 0
                Dim TotalImpuestoPrincipal As Double = 0

                Dim rowTipoImpuestoPrincipal As String = CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699876)).ToString.Trim

                Dim rowPorcentajeImpuestoPrincipal As Double = 0
                ' A blank stored percentage leaves the principal rate at 0 rather than letting
                ' `CDbl` fail on an empty string.
                If Not String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699792)))) Then
                    rowPorcentajeImpuestoPrincipal = CDbl(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699792)))
                End If

                Dim rowCantidad As Double = 0
                Dim rowValorUnitario As Double = 0
                Dim rowValorBase As Double = 0
                Dim rowPorcentajeImpuesto As Double = 0

                ' This repeats the outer test and adds the unit-value cell, so the stock check and
                ' arithmetic run only when quantity, unit value and the third cell are all
                ' present.
                If Convert.ToString(view.CurrentRow.Cells(StringLookup.dc(1078657307)).Value).Trim <> String.Empty AndAlso Convert.ToString(view.CurrentRow.Cells(StringLookup.dc(1078657960)).Value).Trim <> String.Empty AndAlso
                   Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657307)).Value) AndAlso Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657960)).Value) AndAlso
                   Convert.ToString(view.CurrentRow.Cells(StringLookup.dc(1078657314)).Value).Trim <> String.Empty AndAlso Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657314)).Value) Then

                    If Not ValidateOutputStock(row, dgv) Then
                        Return False
                    End If

                    'CANTIDAD INGRESADA POR EL USUARIO
                    rowCantidad = CDbl(view.CurrentRow.Cells(StringLookup.dc(1078657307)).Value)

                    'VALOR UNITARIO INGRESADO POR EL USUARIO
                    rowValorUnitario = CDbl(view.CurrentRow.Cells(StringLookup.dc(1078657960)).Value)

                    Dim rowTipoImpuesto As String = CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699739)).ToString.Trim

                    ' An unparsable stored percentage is treated as 0.
                    Try
                        rowPorcentajeImpuesto = CDbl(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078705788)).ToString.Trim)
                    Catch
                        rowPorcentajeImpuesto = 0
                    End Try

                    ' The stored tax total seeds `TotalImpuesto`. It survives unchanged when
                    ' `rowTipoImpuesto` matches neither code tested below.
                    Try
                        TotalImpuesto = CDbl(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078705747)).ToString.Trim)
                    Catch
                        TotalImpuesto = 0
                    End Try

                    'VALOR BASE DE CALCULO
                    'CANTIDAD X UNITARIO
                    rowValorBase = rowCantidad * rowValorUnitario
                    ' For example, quantity 3 and unit value 12.5 give 37.5. The rounded value is
                    ' stored in the cell the loop below sums.
                    view.CurrentRow.Cells(StringLookup.dc(1078658674)).Value = Math.Round(rowValorBase, 5)

                    Dim rowBase As Double = 0
                    Dim rowFactura As Double = 0
                    ' DBNull rate cells count as 0%.
                    If Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078657594)).Value) Then
                        rowBase = CDbl(view.CurrentRow.Cells(StringLookup.dc(1078657594)).Value)
                    End If
                    If Not IsDBNull(view.CurrentRow.Cells(StringLookup.dc(1078658527)).Value) Then
                        rowFactura = CDbl(view.CurrentRow.Cells(StringLookup.dc(1078658527)).Value)
                    End If

                    ' Both amounts are percentages of the unrounded quantity × unit product. With
                    ' a base of 37.5, a rate of 10 gives a discount of 3.75, and a rate of 12
                    ' gives 4.5.
                    rowValorRebaja = Math.Round((rowBase / 100) * (rowCantidad * rowValorUnitario), 5)
                    rowValorImpuesto = Math.Round((rowFactura / 100) * (rowCantidad * rowValorUnitario), 5)
                    view.CurrentRow.Cells(StringLookup.dc(1078658720)).Value = rowValorRebaja
                    view.CurrentRow.Cells(StringLookup.dc(1078658643)).Value = rowValorImpuesto


                    'SUMAR TODOS LOS VALORES BASE 
                    'DE CADA UNO DE LOS RENGLONES DE LA FACTURA

                    Dim sumatoriabase1 As Double = 0
                    Dim sumatoriabase2 As Double = 0

                    ' The sum covers every grid row, including the current one whose cells were
                    ' just written above, so the totals reflect the edit.
                    For Each Fila As DataGridViewRow In view.Rows
                        Dim sumatoriabase As Double

                        ' Each column is parsed separately, so a DBNull or non-numeric cell
                        ' contributes 0 without dropping the row's other columns.
                        Try
                            sumatoriabase = CDbl(Fila.Cells(StringLookup.dc(1078658674)).Value)
                        Catch
                            sumatoriabase = 0
                        End Try

                        Try
                            sumatoriabase1 = CDbl(Fila.Cells(StringLookup.dc(1078658720)).Value)
                        Catch
                            sumatoriabase1 = 0
                        End Try

                        Try
                            sumatoriabase2 = CDbl(Fila.Cells(StringLookup.dc(1078658643)).Value)
                        Catch
                            sumatoriabase2 = 0
                        End Try

                        TotalBase += sumatoriabase
                        TotalBase1 += sumatoriabase1
                        TotalBase2 += sumatoriabase2
                    Next

                    ' One code gives no principal tax. Another applies the principal rate to
                    ' `TotalBase`, so 100 at 12 gives 12. The third uses the stored value as a
                    ' fixed amount. An unmatched code leaves 0.
                    Select Case rowTipoImpuestoPrincipal
                        Case StringLookup.dc(1078657395)
                            TotalImpuestoPrincipal = 0
                        Case StringLookup.dc(1078701477)
                            TotalImpuestoPrincipal = TotalBase * (rowPorcentajeImpuestoPrincipal / 100)
                        Case StringLookup.dc(1078701405)
                            TotalImpuestoPrincipal = rowPorcentajeImpuestoPrincipal
                    End Select

                    ' The secondary rate applies to the base net of the principal tax. For
                    ' example, (100 − 12) × 10% = 8.8.
                    If rowTipoImpuesto = StringLookup.dc(1078701477) Then
                        TotalImpuesto = (TotalBase - TotalImpuestoPrincipal) * (rowPorcentajeImpuesto / 100)
                        CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078705747), True)
                    End If

                    ' With this code, the secondary tax is the summed per-line amount from the
                    ' third column read in the loop.
                    If rowTipoImpuesto = StringLookup.dc(1078701405) Then
                        TotalImpuesto = TotalBase1
                    End If

                    ' For example, 100 + 8.8 − 12 + 5 = 101.8, where 5 is the summed second
                    ' per-line column.
                    TotalValor = TotalBase + TotalImpuesto - TotalImpuestoPrincipal + TotalBase2

                    ' Each total is rounded to 5 decimals and passed as a string to a member
                    ' called by name with a field key.
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699753), Math.Round(TotalBase, 5).ToString)
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699669), Math.Round(TotalImpuestoPrincipal, 5).ToString)
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078705747), Math.Round(TotalImpuesto, 5).ToString)
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699711), Math.Round(TotalValor, 5).ToString)
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078658510), Math.Round(TotalBase2, 5).ToString)


                    '######AQUI SE CALCULA EL TOTAL#################

                    Dim totalbasecalculo As Double = CDbl(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699711)))
                    ' `totalbasecalculo` reads back the same key written by the fourth call above,
                    ' so it is the rounded `TotalValor` after its string round trip. `IIf`
                    ' evaluates both branches, so each field is read twice, and an empty value
                    ' becomes 0.
                    Dim totalPIVA As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699690)))), 0, CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699690))))
                    Dim totalComIva As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699615)))), 0, CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699615))))
                    Dim totalRetencionFT As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699600)))), 0, CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699600))))
                    Dim totalIVA As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699587)))), 0, CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699587))))
                    Dim totalRebajaTOTA As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699630)))), 0, CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078699630))))

                    ' Every deduction is subtracted from that value. The result is written below
                    ' without the 5-decimal rounding used for the other totals.
                    Dim TOTAL As Double = totalbasecalculo - totalPIVA - totalComIva - totalRetencionFT - totalIVA - totalRebajaTOTA
                    CallByName(CallByName(row, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078699549), TOTAL.ToString)

                End If


            End If

            ' This point is reached both after a full recalculation and when the outer cell test
            ' fails.
            Return True

        Catch ex As Exception
            ' The exception text is inserted into a looked-up format string and shown to the user
            ' instead of being rethrown.
            MsgBox(String.Format(StringLookup.dc(1078712506), ex.Message))
        End Try
    End Function


End Class
